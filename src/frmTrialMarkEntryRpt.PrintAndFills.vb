' Drives a trial-mark report form by refilling a chain of combo boxes (course, part, subject,
' assessment, term), each built from SQL that uses the selections above it. The subject and
' assessment values -9999 and -9998 switch a query from a single id to an IN list taken from the
' combo's Tag. A "Where 1=2" query binds a combo to an empty result. viewPrint copies
' course-subject-trial rows that have no marks into the shared table dt and then opens the report
' window. findGrade maps a percentage to a grade band through getGrade and getPartId, and
' addTotalPerStud writes each student's totals into dt.
Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only when both dtTrial and the grid have rows; otherwise it just shows the message.
    ''' Rows of dtCourseSubjectTrial with no matching mark row are copied out and merged into dt
    ''' before the report opens.
    ''' </summary>
    Private Sub viewPrint()
        Dim iCount As Integer = 0
        ' Reset on each call. If no row qualifies it stays an empty table with no columns, which
        ' is why the merge below is guarded by its row count.
        dtCopyCourseSubjectTrial = New DataTable
        If dtTrial.Rows.Count > 0 And dgvTrialMarkEntryRpt.Rows.Count > 0 Then
            For i = 0 To dtCourseSubjectTrial.Rows.Count - 1
                ' A row qualifies when dtTrial has no row with the same CourseSubjectId,
                ' AssessmentId and trial id. For example, CourseSubjectId 5, AssessmentId 2,
                ' STrialId 7 with no such mark row gets copied.
                If dtTrial.Select(" CourseSubjectId =" & dtCourseSubjectTrial.Rows(i)("CourseSubjectId") & " and AssessmentId=" & dtCourseSubjectTrial.Rows(i)("AssessmentId") & " and Q1.TrialId= " & dtCourseSubjectTrial.Rows(i)("STrialId")).Length = 0 Then
                    ' The schema is cloned only when the first qualifying row is found. iCount
                    ' then serves as the index of the row just added.
                    If iCount = 0 Then
                        dtCopyCourseSubjectTrial = dtCourseSubjectTrial.Clone
                    End If
                    dtCopyCourseSubjectTrial.Rows.Add()
                    ' Only these eleven columns are copied; any other column of the clone stays
                    ' DBNull in the new row.
                    dtCopyCourseSubjectTrial.Rows(iCount)("SlOrder") = dtCourseSubjectTrial.Rows(i)("SlOrder")
                    dtCopyCourseSubjectTrial.Rows(iCount)("CourseSubjectId") = dtCourseSubjectTrial.Rows(i)("CourseSubjectId")
                    dtCopyCourseSubjectTrial.Rows(iCount)("AssessmentId") = dtCourseSubjectTrial.Rows(i)("AssessmentId")
                    dtCopyCourseSubjectTrial.Rows(iCount)("STrialId") = dtCourseSubjectTrial.Rows(i)("STrialId")
                    dtCopyCourseSubjectTrial.Rows(iCount)("SubjectName") = dtCourseSubjectTrial.Rows(i)("SubjectName")
                    dtCopyCourseSubjectTrial.Rows(iCount)("AssessmentShort") = dtCourseSubjectTrial.Rows(i)("AssessmentShort")
                    dtCopyCourseSubjectTrial.Rows(iCount)("TrialName") = dtCourseSubjectTrial.Rows(i)("TrialName")
                    dtCopyCourseSubjectTrial.Rows(iCount)("MaxMark") = dtCourseSubjectTrial.Rows(i)("MaxMark")
                    dtCopyCourseSubjectTrial.Rows(iCount)("Weightage") = dtCourseSubjectTrial.Rows(i)("Weightage")
                    dtCopyCourseSubjectTrial.Rows(iCount)("AssessmentOrder") = dtCourseSubjectTrial.Rows(i)("AssessmentOrder")
                    dtCopyCourseSubjectTrial.Rows(iCount)("TrialOrder") = dtCourseSubjectTrial.Rows(i)("TrialOrder")
                    iCount += 1
                End If
            Next

            ' The radio buttons map to a code pair: weightage gives 3/W, actual mark gives 2/A,
            ' and convert-to-max-mark gives 1/S. If none is checked, ConvertToWeight and
            ' ConvertToVisible keep the values they already held.
            If rbnConToWeightage.Checked = True Then
                ConvertToWeight = 3
                ConvertToVisible = "W"
            ElseIf rbnActualMark.Checked = True Then
                ConvertToWeight = 2
                ConvertToVisible = "A"
            ElseIf rbnConvertToMaxMark.Checked = True Then
                ConvertToVisible = "S"
                ConvertToWeight = 1
            End If

            If dtCopyCourseSubjectTrial.Rows.Count > 0 Then
                ' Appends the copied rows into the shared dt. DefaultView.ToTable hands Merge a
                ' separate table holding the same rows.
                dt.Merge(dtCopyCourseSubjectTrial.DefaultView.ToTable())
            End If
            ' Closing first and setting FrmName before Show opens the report window afresh under
            ' the "AssessmentRpt" name on every print.
            rptTrialMarkEntry.Close()
            rptTrialMarkEntry.FrmName = "AssessmentRpt"
            rptTrialMarkEntry.Show()
            rptTrialMarkEntry.BringToFront()
        Else
            uMsgE("No data to print")
        End If
    End Sub
    ''' <summary>
    ''' Writes the same percentage, grade and total mark into every dt row whose AdmissionNo equals
    ''' Admn. The loop does not stop at the first match, and rows with a null AdmissionNo are
    ''' skipped.
    ''' </summary>
    Private Sub addTotalPerStud(per As String, Admn As String, Grade As String, mark As String)
        For i = 0 To dt.Rows.Count - 1
            If IsDBNull(dt.Rows(i)("AdmissionNo")) = False Then
                If dt.Rows(i)("AdmissionNo") = Admn Then
                    dt.Rows(i)("Tot_Convertmark") = per
                    dt.Rows(i)("TotalGr") = Grade
                    dt.Rows(i)("TotalMark") = mark

                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Returns the GradeTypeId, not the PartId, of the USACoursePart row for the selected part and
    ''' course. If no such row exists it returns 0, because partId keeps its Integer default.
    ''' </summary>
    Private Function getPartId() As Integer
        Dim dataCoursePart As DataTable
        Dim partId As Integer
        dataCoursePart = getDataTable("Select PartId, GradeTypeId, EntryMethod FROM USACoursePart WHERE PartId=" & cboPart.SelectedValue & " And CourseId=" & cboCourse.SelectedValue, conSchool)
        If dataCoursePart.Rows.Count > 0 Then
            partId = dataCoursePart.Rows(0)("GradeTypeId")
        End If
        Return partId
    End Function
    ''' <summary>
    ''' Lists the grade bands for the grade type of the current course and part. When there is no
    ''' matching course part, the query runs with GradeTypeId 0.
    ''' </summary>
    Private Function getGrade() As DataTable
        Dim GradeTypeId As Integer
        GradeTypeId = getPartId()
        Return getDataTable("Select GradeId, USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage  FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & GradeTypeId, conSchool)
    End Function
    ''' <summary>
    ''' Queries the grade bands afresh on every call through getGrade, so the result always reflects
    ''' the current course and part selection.
    ''' </summary>
    Private Function findGrade(percent As String) As String
        Dim dtGrade As DataTable
        Dim foundRows() As DataRow

        dtGrade = getGrade()
        Dim gradeName As String

        ' Both bounds are inclusive. For percent "72.5" the filter reads MinPercentage<=72.5 And
        ' MaxPercentage>=72.5, so a band of 70 to 79 matches. The text is pasted straight into the
        ' filter expression.
        foundRows = dtGrade.Select("MinPercentage<=" & percent + " And MaxPercentage>=" & percent)

        ' When bands overlap, the first matching row wins. When nothing matches, gradeName is
        ' never assigned and Nothing is returned.
        If foundRows.Count > 0 Then

            gradeName = foundRows(0)("GradeName")
        End If
        Return gradeName

    End Function
    ''' <summary>
    ''' Stores the admission-number checkbox as 1 or 0 under this form's name and the key
    ''' SHOW-ADMNNO-FAREPORT. Any exception is passed to errorTrap instead of being raised.
    ''' </summary>
    Private Sub saveForm_Settings()
        Try
            If (chkAdmission.Checked = True) Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 1, conReg)
            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 0, conReg)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the term list from the current course, subject and assessment selections, so it
    ''' depends on those combos already being filled.
    ''' </summary>
    Private Sub fillTerm()

        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' These run before the branches below, which read cboAssessment.Tag and cboSubject.Tag.
        getAssementId()
        getSubjectId()

        ' When the assessment list holds exactly two items, the term list is bound to the
        ' always-false Where 1=2 query and shows no terms.
        If cboAssessment.Items.Count = 2 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
        Else
            ' With a specific course, assessment and subject, terms are limited to trials of that
            ' one course subject and assessment.
            If (cboCourse.SelectedValue <> -99999L And cboAssessment.SelectedValue <> -9999L And cboAssessment.SelectedValue <> -9998L And cboSubject.SelectedValue <> -9999L And cboSubject.SelectedValue <> -9998L) Then

                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN " &
                           "USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On " &
                           "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On " &
                           "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On " &
                           "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " &
                           "Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And " &
                           "USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " &
                           "USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")

            ElseIf (cboSubject.SelectedValue = -9999L Or cboSubject.SelectedValue = -9998L) And (cboAssessment.SelectedValue = -9999L Or cboAssessment.SelectedValue = -9998L) Then
                ' When both subject and assessment hold -9999 or -9998, their Tag texts become IN
                ' lists. For example, an assessment Tag of "3,4" yields AssessmentId In ( 3,4).
                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN " &
           "USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On " &
           "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On " &
           "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On " &
           "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " &
           "Where  USACourseSubjectAssessment.AssessmentId In ( " & cboAssessment.Tag & ") And " &
           "USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " &
         "USACourseSubject.CourseSubjectId in (" & cboSubject.Tag & ")", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")

            ElseIf (cboSubject.SelectedValue <> -9999L Or cboSubject.SelectedValue = -9998L) And (cboAssessment.SelectedValue = -9999L Or cboAssessment.SelectedValue = -9998L) Then
                ' Given the branch above, this is reached only with a specific subject and an
                ' assessment of -9999 or -9998, so only the assessment side uses its Tag list.
                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN " &
           "USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On " &
           "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On " &
           "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On " &
           "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " &
           "Where  USACourseSubjectAssessment.AssessmentId In ( " & cboAssessment.Tag & ") And " &
           "USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " &
           "USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
            ElseIf (cboSubject.SelectedValue = -9999L Or cboSubject.SelectedValue = -9998L) And cboAssessment.SelectedValue <> -9999L And cboAssessment.SelectedValue <> -9998L Then
                ' Here the assessment is specific and the subject is -9999 or -9998, so only the
                ' subject side uses its Tag list.
                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN " &
           "USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On " &
           "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On " &
           "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On " &
           "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " &
           "Where  USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue & " And " &
           "USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " &
           "USACourseSubject.CourseSubjectId in (" & cboSubject.Tag & ")", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")

            Else
                ' Reached when subject and assessment are both specific but the course is -99999,
                ' since no branch above covers that case; the list is left empty.
                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
            End If
        End If
    End Sub
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        ' With a real course, only the part whose id is gcnstPart1Id is loaded, and the combo's
        ' text is then set to gcnstPart1.
        If (cboCourse.SelectedValue <> -99999L) Then
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName",
                           "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId " &
                           "WHERE CourseId=" & cboCourse.SelectedValue & " And " &
                          "USAPartMaster.PartId=" & gcnstPart1Id, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder")
            cboPart.Text = gcnstPart1
        Else
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName",
                           "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId " &
                           "WHERE 1=2" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder")
        End If
    End Sub
    Private Sub fillDivision()
        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()
        ' Divisions load only for a real course. A value of -99999 or an empty selection binds the
        ' always-empty query instead.
        If cboCourse.SelectedValue <> -99999L And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, CboDivison, conSchool, True, True, False, False, False, "2", "Asc", "SlOrder")
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")

        End If
    End Sub
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        ' Needs both a course and a part other than -99999. DISTINCT collapses the duplicate
        ' CourseSubjectId rows the joins can produce.
        If (cboPart.SelectedValue <> -99999L) And (cboCourse.SelectedValue <> -99999L) Then
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName",
                           "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId " & "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " _
                           & "USACoursePart.PartId=" & cboPart.SelectedValue, cboSubject, conSchool, True, True, False, False, False, "2", "Asc", "USACourseSubject.SlOrder")
        Else
            ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName",
                           "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId " & "WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "")

        End If

    End Sub
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ' Runs before the branch test because the second branch reads cboSubject.Tag.
        Call getSubjectId()
        ' A single specific subject under a chosen course and part lists only that course
        ' subject's assessments.
        If (cboCourse.SelectedValue <> -99999L And cboPart.SelectedValue <> -99999L And cboSubject.SelectedValue <> -99999L And cboSubject.SelectedValue <> -9999L And cboSubject.SelectedValue <> -9998L) Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort",
                           " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN " _
                           & "(USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
                           & "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " _
                           & "USACoursePart.PartId=" & cboPart.SelectedValue & " And " _
                           & "USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, True, True, False, False, False, "2", "Asc", "AssessmentOrder")
        ElseIf (cboSubject.SelectedValue = -9999L Or cboSubject.SelectedValue = -9998L) Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort",
                           " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN " _
                           & "(USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
                           & "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " _
                           & "USACoursePart.PartId=" & cboPart.SelectedValue & " And " _
                           & "USACourseSubject.CourseSubjectId In (" & cboSubject.Tag & ") ", cboAssessment, conSchool, True, True, False, False, False, "2", "Asc", "")
        Else
            ' Any other case, such as part -99999 with a specific subject, binds the empty Where
            ' 1=2 query.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort",
                            " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN " _
                            & "(USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
                            & "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub
End Class
