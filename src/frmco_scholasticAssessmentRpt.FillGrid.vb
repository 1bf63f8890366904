' Builds a per-student mark and grade report in a grid for the chosen course, division, term,
' assessment, subject, trial and part. FillGrid composes one SQL query that left-joins every
' student of the division to their trial mark entries. It lays out a fixed block of identity
' columns, then one mark column and one grade column per course subject trial. It then walks the
' result rows and starts a new grid row whenever the admission number changes. A hashtable filled
' while the headers are built maps each trial id to its mark column, with the grade in the column
' after it, and the admission-number choice is saved at the end.
Partial Public Class frmco_scholasticAssessmentRpt
    Inherits System.Windows.Forms.Form

#Region "getHeader Names"

#End Region

#Region "ShowHeaderNames"
    ''' <summary>
    ''' Clears dt, dtCoursesubjectId and hashTable first because each run rebuilds columns from
    ''' scratch; hashTable.Add would throw on a trial id left over from a previous run.
    ''' </summary>
    Private Sub FillGrid()
        Dim strSQLArr() As String = New String(50) {}
        Dim strStudents, strSubCourseSubjectId As String
        Dim arrMaxMark As New List(Of Double)
        Dim arrColumn1 As New List(Of Integer)
        Dim CoursesubjectId As Integer
        Dim ss As Integer
        ' Starting with " AND 1=1" lets every filter below be appended with a leading AND,
        ' whichever branches run.
        Dim strCondition As String = " AND 1=1"
        Dim hasTableforMaxmark As New Hashtable
        dt.Clear()
        chkSelectAll.Checked = False

        dtCoursesubjectId.Clear()

        hashTable.Clear()
        ShowHeaders = False
        getSubjectId()
        getTrialId()

        ' The absent character is used twice: inside the SQL to replace marks and grades of
        ' students with Attendance "A", and in the fill loop to colour those cells red.
        Dim AbsentChar As String = mdlDatabase.getParams("USA_ABSENT_CHARACTER", mdlConnection.conReg, Nothing)

        ' -9999 marks the "all" choice, in which case the comma list held in the combo's Tag is
        ' used instead; e.g. with Tag "3,5" the condition gains " AND
        ' USACourseSubject.CourseSubjectId in (3,5)".
        If cboSubject.SelectedValue <> -9999 Then
            strCondition = strCondition & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        Else
            strCondition = strCondition & " AND USACourseSubject.CourseSubjectId in (" & cboSubject.Tag & ")"
        End If
        If cboTrial.SelectedValue <> -9999 Then
            strCondition = strCondition & " AND USACourseSubjectTrial.TrialId= " & cboTrial.SelectedValue
        Else
            strCondition = strCondition & " AND USACourseSubjectTrial.TrialId in ( " & cboTrial.Tag & ")"
        End If

        If cboPart.SelectedValue <> -9999 Then
            strCondition = strCondition & " AND USACoursePart.PartId=" & cboPart.SelectedValue
        Else
            ' With no specific part chosen, only the two part constants are included.
            strCondition = strCondition & " AND USACoursePart.PartId in (" & gcnstPart3Id & "," & gcnstPart2Id & ")"
        End If

        ' Q1 lists each matching course subject trial with its max mark; Q2 lists the division's
        ' mark entries, turning a null Mark into an empty string. The LEFT JOIN keeps trials that
        ' have no entries.
        strSubCourseSubjectId = "SELECT * FROM ( SELECT USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.ShortName,USACourseSubject.SlOrder , USACourseSubjectTrial.MaxMark, USACourseSubject.CourseSubjectId as CourseSubjectId1, USACourseSubjectAssessment.AssessmentId FROM USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & strCondition & "  AND USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " ) AS Q1 LEFT JOIN" &
                  " (SELECT Students.Name, Students.AdmissionNo,Students.ClassNo, USATrialMarkEntry.TrialEntryId, Students.AdmissionNoActual,Students.GName," &
                  " USATrialMarkEntryDet.GradeId,IIf([Attendance]=""A""," & strSQL(AbsentChar) & ",CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark))) as Mark ," &
                  " IIf([Attendance]=""A""," & strSQL(AbsentChar) & ",[MarkInPer]) AS MarkInPer, IIf([Attendance]=""A""," & strSQL(AbsentChar) & ",[GradeName]) AS GradeName, USATrialMarkEntry.CourseSubjectTrialId," &
                  " USATrialMarkEntry.CourseSubjectId" &
                  " FROM USATrialMarkEntry INNER JOIN (USAGradeMaster RIGHT JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" &
                  " WHERE Students.DivisionID=" & CboDivison.SelectedValue & " ) AS Q2 ON Q1.CourseSubjectTrialId = Q2.CourseSubjectTrialId" &
                  " ORDER BY Q2.ClassNo, Q2.AdmissionNoActual, Q2.Name"

        ' Driving the query from Students of the course and division keeps students with no marks,
        ' as one row with null trial fields. The ORDER BY keeps each student's rows adjacent,
        ' which the row-break test in the fill loop depends on.
        strStudents = "SELECT P1.AdmissionNo As AdmissionNo, P1.ClassNo As ClassNo, P1.Name As Name, P1.AdmissionNoActual As AdmissionNoActual,* FROM (SELECT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.AdmissionNoActual FROM Students WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID)=" & CboDivison.SelectedValue & "))) 
        P1 LEFT JOIN (" & strSubCourseSubjectId & ") P2 ON P1.AdmissionNo=P2.AdmissionNo ORDER BY P1.ClassNo, P1.AdmissionNoActual, P1.Name"

        dt = getDataTable(strStudents, conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            ShowHeaders = True
            dgvTrialMarkEntryRpt.Columns.Clear()
            ' The checkbox occupies column 0, so every fixed column and every width entry below is
            ' shifted by one.
            Dim oDGVCheckbox As New DataGridViewCheckBoxColumn

            dgvTrialMarkEntryRpt.Columns.Insert(0, oDGVCheckbox)
            oDGVCheckbox.HeaderText = ""

            udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 0)

            If chkAdmission.Checked Then
                StrAdmissionNo = "YES"
            Else
                StrAdmissionNo = "NO"
            End If

            ' Grades are shown when the grade box is ticked or the form's entry method is "G".
            If chkGrade.Checked Or entryMethod = "G" Then
                StrGrade = "YES"
            Else
                StrGrade = "NO"
            End If

            StrAssessement = cboAssessment.Text
            StrDivision = CboDivison.Text
            StrCourse = cboCourse.Text
            StrTerm = cboTerm.Text
            StrTrail = cboTrial.Text
            StrPart = cboPart.Text
            ' With all subjects selected, StrSubject keeps whatever value it already had.
            If cboSubject.SelectedValue <> -9999 Then
                StrSubject = cboSubject.Text
            End If

            dgvTrialMarkEntryRpt.Columns(cxCheckBox).Visible = True
            With dgvTrialMarkEntryRpt

                ' arrMaxMark holds one width weight per grid column, in the same order as the
                ' columns; its first entry belongs to the checkbox column, so it runs one ahead of
                ' HeaderList.
                arrMaxMark.Clear()
                arrMaxMark.Add(0.25)

                arrMaxMark.Add(0)
                arrMaxMark.Add(0.25)

                HeaderList.Clear()
                HeaderList.Add("TrailEnryId")
                HeaderList.Add("Cl No.")

                arrColumn1.Clear()
                ' A zero weight hides the admission number column's width when the box is
                ' unticked.
                If chkAdmission.Checked Then
                    arrMaxMark.Add(0.5)
                Else
                    arrMaxMark.Add(0)
                End If

                arrMaxMark.Add(1.49)

                arrMaxMark.Add(0)
                arrMaxMark.Add(0)

                Information3List.Clear()
                Information3List_Entry.Clear()
                HeaderList.Add("Admn No.")
                HeaderList.Add("Name")
                HeaderList.Add("Admn No.Primary")
                HeaderList.Add("GName")

                ' The first mark column is 7: the checkbox plus six fixed columns. Each trial
                ' takes columns ss and ss+1; with three trials, marks land in 7, 9 and 11, grades
                ' in 8, 10 and 12, and ss ends at 13.
                ss = 6

                ss = ss + 1
                dtCoursesubjectId = fillCourseSubject()
                For cc = 0 To dtCoursesubjectId.Rows.Count - 1
                    ' Hashtable.Add throws if fillCourseSubject returns the same
                    ' CourseSubjectTrialId twice.
                    hashTable.Add(dtCoursesubjectId.Rows(cc)("CourseSubjectTrialId"), ss)

                    ' The GradePoint stored here is later written into dt's MaxMark and also
                    ' serves as the mark column's header text.
                    hasTableforMaxmark.Add(dtCoursesubjectId.Rows(cc)("CourseSubjectTrialId"), dtCoursesubjectId.Rows(cc)("GradePoint"))
                    Information3List.Add(dtCoursesubjectId.Rows(cc)("ShortName"))
                    Information3List_Entry.Add(dtCoursesubjectId.Rows(cc)("EntryMethod"))

                    arrColumn1.Add(dtCoursesubjectId.Rows(cc)("CourseSubjectTrialId"))

                    ' Grade-only subjects get a zero-width mark column.
                    If chkGrade.Checked Or dtCoursesubjectId.Rows(cc)("EntryMethod") = "G" Then
                        arrMaxMark.Add(0)
                    Else
                        arrMaxMark.Add(0.4)
                    End If
                    HeaderList.Add(dtCoursesubjectId.Rows(cc)("GradePoint"))
                    HeaderList.Add("Gr.")
                    arrMaxMark.Add(0.25)
                    CoursesubjectId = CoursesubjectId + 1

                    ss = ss + 2
                Next

                Dim Header() As String = HeaderList.ToArray
                Dim Header1() As Double = arrMaxMark.ToArray
                uDgdfillHeader(dgvTrialMarkEntryRpt, Header)
                uDgdSetColumnWidthAuto(dgvTrialMarkEntryRpt, Header1)
                udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, 4)
                udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 2, 3)
                udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 1)

                ' Loops over every mark and grade column built above, from 7 up to the last one at
                ' ss-1.
                For col = 7 To ss - 1
                    .Columns(col).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Columns(col).SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns(col).ReadOnly = True
                Next
                dgvTrialMarkEntryRpt.Columns(cxTrailEnryId).ReadOnly = True
                dgvTrialMarkEntryRpt.Columns(cxClassNo).ReadOnly = True
                dgvTrialMarkEntryRpt.Columns(cxName).ReadOnly = True
                dgvTrialMarkEntryRpt.Columns(cxAdmissionNo).ReadOnly = True
                dgvTrialMarkEntryRpt.Columns(cxAdmissionNoPrimary).ReadOnly = True
                dgvTrialMarkEntryRpt.Columns(cxGuardianName).ReadOnly = True
                udgdColumnNotSortable(dgvTrialMarkEntryRpt, 2, 4, 3)
                dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font = New Font(DefaultFont, FontStyle.Bold)

                ' Invalidates the top half of the header band so it is repainted after the header
                ' style changes.
                Dim area As Rectangle
                area = dgvTrialMarkEntryRpt.DisplayRectangle
                area.Height = dgvTrialMarkEntryRpt.ColumnHeadersHeight / 2
                dgvTrialMarkEntryRpt.Invalidate(area)
                dgvTrialMarkEntryRpt.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                If dgvTrialMarkEntryRpt.Rows.Count > 0 Then dgvTrialMarkEntryRpt.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToFirstHeader)
                dgvTrialMarkEntryRpt.ColumnHeadersHeight = 35
                dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter


                '----------------------logic1--------------------------------
                .Rows.Clear()
                ' k is the grid row currently being filled; one row is added up front since dt has
                ' at least one row here.
                Dim k As Integer
                k = 0
                dgvTrialMarkEntryRpt.Rows.Add()
                For h = 0 To dt.Rows.Count - 1
                    ' Replaces the query's MaxMark with the GradePoint for the same trial id from
                    ' the map built earlier.
                    If Not IsDBNull(dt.Rows(h)("Q1.CourseSubjectTrialId")) Then
                        dt.Rows(h)("MaxMark") = hasTableforMaxmark(dt.Rows(h)("Q1.CourseSubjectTrialId"))
                    End If
                    If Not IsDBNull(dt.Rows(h)("AdmissionNo")) Then
                        .Rows(k).Cells(cxTrailEnryId).Value = dt.Rows(h)("TrialEntryId")


                        .Rows(k).Cells(cxAdmissionNoPrimary).Value = dt.Rows(h)("AdmissionNo")

                        .Rows(k).Cells(cxClassNo).Value = dt.Rows(h)("ClassNo")
                        .Rows(k).Cells(cxAdmissionNo).Value = dt.Rows(h)("AdmissionNoActual")
                        .Rows(k).Cells(cxName).Value = dt.Rows(h)("Name")
                        .Rows(k).Cells(cxGuardianName).Value = dt.Rows(h)("GName")

                        ' A student with no matching trial keeps only the identity cells filled.
                        If Not IsDBNull(dt.Rows(h)("Q1.CourseSubjectTrialId")) Then
                            If IsDBNull(dt.Rows(h)("Mark")) Then
                                ' DBNull marks are written unchanged; marks equal to the absent
                                ' character are shown in red.
                                .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId"))).Value = dt.Rows(h)("Mark")
                            ElseIf dt.Rows(h)("Mark") = AbsentChar Then
                                .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId"))).Style.ForeColor = Color.Red
                                .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId"))).Value = dt.Rows(h)("Mark")
                            Else
                                .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId"))).Value = dt.Rows(h)("Mark")
                            End If
                            ' The grade goes one column to the right of the mark column looked up
                            ' in hashTable.
                            If IsDBNull(dt.Rows(h)("GradeName")) Then
                                .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(h)("GradeName")
                            Else
                                If dt.Rows(h)("GradeName") = AbsentChar Then
                                    .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId")) + 1).Style.ForeColor = Color.Red
                                    .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(h)("GradeName")
                                Else
                                    .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId"))).Style.ForeColor = Color.Black
                                    .Rows(k).Cells(hashTable(dt.Rows(h)("Q1.CourseSubjectTrialId")) + 1).Value = dt.Rows(h)("GradeName")
                                End If


                            End If
                        End If


                        ' A new grid row is added only when the next result row belongs to a
                        ' different admission number; e.g. rows for A, A, B fill row 0 twice, then
                        ' add row 1 for B. The last result row never adds a trailing empty row.
                        If (h <> dt.Rows.Count - 1) Then
                            If (dt.Rows(h)("AdmissionNo") <> dt.Rows(h + 1)("AdmissionNo")) Then
                                k = k + 1
                                dgvTrialMarkEntryRpt.Rows.Add()
                            End If
                        End If
                    End If
                Next

            End With

            ' The select-all box is shown only when the grid has rows.
            If dgvTrialMarkEntryRpt.Rows.Count <> 0 Then
                chkSelectAll.Visible = True
            Else
                chkSelectAll.Visible = False
            End If
        Else
            ' With no students, the grid is reset and the user is told nothing matched.
            ShowHeaders = False
            initGrid()
            refreshGrid()
            dt.Clear()
            uMsgE("No Data For Specified Condition")
        End If
        ' Runs on both the filled and the empty path.
        saveForm_Settings()
    End Sub
    ''' <summary>
    ''' Stores 1 or 0 for the admission-number box under this form's name. Errors go to errorTrap,
    ''' so a failed save does not surface from FillGrid.
    ''' </summary>
    Private Sub saveForm_Settings()
        Try
            If chkAdmission.Checked Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 1, conReg, Nothing)
            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 0, conReg, Nothing)
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
End Class
