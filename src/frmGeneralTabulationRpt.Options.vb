' Fills the report grid with student marks and loads the chain of filter combos (section, course,
' division, term and assessment) that select what the grid shows. FillGridRows takes one group of
' rows, optionally moves unranked rows after the ranked ones, writes one grid row per admission
' number, and appends the group to dtDEMOFINAL while advancing the shared counters Slno and
' SlnoPrint. FillTermSection adds a block of term columns to HeaderList and ColumnWidth and
' records its positions in hash tables that FillGridRows later uses to place values. The combo
' loaders clear their combo, build a WHERE clause from the current selections, skipping the values
' -9999 and -99999, and call ucboFillBySort. Filling courses or divisions goes through
' EnableShowOption, which can reload the assessment combo.
#Region "Options"
Option Explicit On
#End Region

Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the rows of one group into the grid starting at row index i and returns the next free
    ''' index, so consecutive calls can stack groups. Rows with the same AdmissionNo are merged into
    ''' one grid row only when they are adjacent, so drgrid must arrive grouped by admission number.
    ''' </summary>
    Private Function FillGridRows(ByVal drgrid() As DataRow, ByVal Heading As String, ByVal i As Integer) As Integer
        Dim PrevAdmNo As Double = 0.0
        Dim intSNO As Integer
        Dim dtSorted As New DataTable
        ' Cleared on every call and set again only when Heading is empty.
        Str_Max_Rank = ""
        With dgvTrialMarkEntryRpt
            If drgrid.Count > 0 Then
                Dim drDWSort(), drDWSort1() As DataRow
                Dim dttemp As DataTable
                Dim imp As Integer
                Dim DWImp As Integer

                dttemp = New DataTable
                ' The Count check matters because CopyToDataTable throws on an empty array; with
                ' no input, dtSorted stays an empty table and the later loops add nothing.
                dtSorted = drgrid.CopyToDataTable

                ' Outside student-wise mode, rows are ordered by Rank, and rows with no rank are
                ' moved to the end in descending Score order.
                If Not ChkStudentswise.Checked Then
                    dtSorted.DefaultView.Sort = "Rank ASC"
                    dtSorted = dtSorted.DefaultView.ToTable()
                    drDWSort = dtSorted.Select("Rank IS NULL", "Score DESC")
                    If drDWSort.Count > 0 Then
                        ' RemoveAt below detaches the unranked rows from dtSorted, so they are
                        ' copied to dttemp first to keep their data.
                        dttemp = drDWSort.CopyToDataTable

                        ' Walks backwards so that each removal doesn't shift the indexes of rows
                        ' still to be checked.
                        For imp = dtSorted.Rows.Count - 1 To 0 Step -1
                            If IsDBNull(dtSorted.Rows(imp)("Rank")) Then
                                dtSorted.Rows.RemoveAt(imp)
                            End If
                        Next

                        ' Example: ranks 2, null (score 40), 1, null (score 70) end up as 1, 2,
                        ' the score-70 row, then the score-40 row.
                        drDWSort1 = dttemp.Select("Rank IS NULL", "Score DESC")

                        dtSorted.AcceptChanges()

                        For DWImp = 0 To drDWSort1.Count - 1
                            ' ImportRow appends at the end, which places the unranked rows after
                            ' every ranked row.
                            dtSorted.ImportRow(drDWSort1(DWImp))
                        Next
                    End If
                    dtSorted.AcceptChanges()
                End If
            End If

            ' With a heading, a red bold title row is added above the students and uses up one
            ' grid index. Without a heading, only the rank caption text is set.
            If Heading <> "" Then
                If drgrid.Length <> 0 Then
                    dgvTrialMarkEntryRpt.Rows.Add()
                    If ChkStudentswise.Checked Then
                        ' In student-wise mode the input has one row per student per subject, so
                        ' the student count is the row count divided by the number of subjects;
                        ' for example, 90 rows over 3 subjects gives 30.
                        Heading = Heading & vbNewLine & "(Total Students-" & ourRound(drgrid.Length / hashTableSubj.Count) & ")"
                    Else
                        Heading = Heading & vbNewLine & "(Total Students-" & drgrid.Length & ")"
                    End If
                    ' Cell 5 holds the heading text, and the cell 0 of the title row is made
                    ' read-only.
                    .Rows.Item(i).Cells(0).ReadOnly = True
                    .Rows.Item(i).Cells(5).Value = Heading
                    .Rows.Item(i).Cells(5).Style.ForeColor = Color.Red
                    .Rows.Item(i).Cells(5).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 9, FontStyle.Bold)
                    i = i + 1
                End If
            Else
                If drgrid.Length <> 0 Then
                    If (ChkStudentswise.Checked) Then
                        Str_Max_Rank = "Rank based on " & ourRound(drgrid.Length / hashTableSubj.Count) & " students"
                    Else
                        Str_Max_Rank = "Rank based on " & drgrid.Length & " students"
                    End If

                End If
            End If


            If drgrid.Count > 0 Then
                For e = 0 To dtSorted.Rows.Count - 1
                    ' A change of admission number starts a new grid row. Slno is the running
                    ' serial across all groups, while intSNO counts only within this call.
                    If dtSorted.Rows(e).Item("AdmissionNo") <> PrevAdmNo Then
                        dgvTrialMarkEntryRpt.Rows.Add()
                        Slno = Slno + 1
                        intSNO = intSNO + 1
                        PrevAdmNo = CType(dtSorted.Rows(e).Item("AdmissionNo"), Double)
                        .Rows.Item(i).Cells(1).Value = Slno
                        .Rows.Item(i).Cells(2).Value = dtSorted.Rows(e).Item("AdmissionNo")
                        .Rows.Item(i).Cells(3).Value = dtSorted.Rows(e).Item("AdmissionNoActual")
                        .Rows.Item(i).Cells(4).Value = dtSorted.Rows(e).Item("ClassNo")
                        .Rows.Item(i).Cells(5).Value = dtSorted.Rows(e).Item("Name")
                        .Rows.Item(i).Cells(6).Value = dtSorted.Rows(e).Item("GName")
                        .Rows.Item(i).Cells(7).Value = dtSorted.Rows(e).Item("Division")
                        .Rows.Item(i).Cells(8).Value = ""

                        ' In student-wise mode, hashTable maps a CourseSubjectId to the first of
                        ' its three adjacent columns, which hold score, percentage and rank. Blank
                        ' scores leave those cells empty.
                        If ChkStudentswise.Checked Then
                            If Not IsDBNull(dtSorted.Rows(e).Item("Score")) Then
                                .Rows.Item(i).Cells(hashTable(dtSorted.Rows(e).Item("CourseSubjectId"))).Value = dtSorted.Rows(e).Item("Score")
                                .Rows.Item(i).Cells(hashTable(dtSorted.Rows(e).Item("CourseSubjectId")) + 1).Value = dtSorted.Rows(e).Item("Perc")
                                .Rows.Item(i).Cells(hashTable(dtSorted.Rows(e).Item("CourseSubjectId")) + 2).Value = dtSorted.Rows(e).Item("Rank")
                            End If
                        Else
                            ' Otherwise the values go in the fixed columns 10 to 12. Cell 8 shows
                            ' the subject id only in subject-wise mode.
                            If chkSubjectwise.Checked Then
                                .Rows.Item(i).Cells(8).Value = dtSorted.Rows(e).Item("CourseSubjectId")
                            End If
                            .Rows.Item(i).Cells(10).Value = dtSorted.Rows(e).Item("Score")
                            If Not IsDBNull(dtSorted.Rows(e).Item("Score")) Then
                                .Rows.Item(i).Cells(11).Value = dtSorted.Rows(e).Item("Perc")
                            Else
                                ' A percentage is shown only when a score exists, so unscored rows
                                ' show an empty string.
                                .Rows.Item(i).Cells(11).Value = ""
                            End If

                            .Rows.Item(i).Cells(12).Value = dtSorted.Rows(e).Item("Rank")
                        End If
                        i = i + 1
                    Else

                        ' Another subject row for the same student, so its values go into the row
                        ' just written (i - 1) rather than a new one.
                        If Not IsDBNull(dtSorted.Rows(e).Item("Score")) Then
                            .Rows.Item(i - 1).Cells(hashTable(dtSorted.Rows(e).Item("CourseSubjectId"))).Value = dtSorted.Rows(e).Item("Score")
                            .Rows.Item(i - 1).Cells(hashTable(dtSorted.Rows(e).Item("CourseSubjectId")) + 1).Value = dtSorted.Rows(e).Item("Perc")
                            .Rows.Item(i - 1).Cells(hashTable(dtSorted.Rows(e).Item("CourseSubjectId")) + 2).Value = dtSorted.Rows(e).Item("Rank")
                        End If
                    End If
                    ' Each row is stamped with its serial number and grouping keys. Without a
                    ' heading, rows are grouped by admission number and subject name; with a
                    ' heading, by the heading and the constant "Subject".
                    dtSorted.Rows(e).Item("Slno") = Slno
                    If Heading = "" Then
                        dtSorted.Rows(e).Item("RowGroup") = PrevAdmNo
                        dtSorted.Rows(e).Item("ColumnGroup") = dtSorted.Rows(e).Item("SubjectName")
                    Else
                        dtSorted.Rows(e).Item("RowGroup") = Heading
                        dtSorted.Rows(e).Item("ColumnGroup") = "Subject"
                    End If
                Next
            End If
            PrevAdmNo = 0
            ' Stamps the same fields onto the caller's rows, in drgrid's own order and with the
            ' separate counter SlnoPrint. Because it does not follow the reordered sequence, these
            ' numbers can differ from the grid's Slno.
            For Each dr As DataRow In drgrid
                If dr.Item("AdmissionNo") <> PrevAdmNo Then
                    SlnoPrint = SlnoPrint + 1
                    PrevAdmNo = CType(dr.Item("AdmissionNo"), Double)
                End If
                dr.SetField("Slno", SlnoPrint)
                ' IIf evaluates both branches, which is harmless here because neither branch has
                ' side effects.
                dr.SetField("RowGroup", IIf(Heading = "", PrevAdmNo, Heading))
                dr.SetField("ColumnGroup", IIf(Heading = "", dr.Item("SubjectName"), "Subject"))
            Next

            If dtSorted.Rows.Count > 0 Then
                ' The schema is cloned from the first non-empty group; after that, every group's
                ' rows are appended to the same table.
                If dtDEMOFINAL.Rows.Count = 0 Then
                    dtDEMOFINAL = dtSorted.Clone
                End If
                For r As Integer = 0 To dtSorted.Rows.Count - 1
                    dtDEMOFINAL.ImportRow(dtSorted.Rows(r))
                Next
            End If

        End With
        ' The returned index lets the next call continue below the rows written here.
        Return i
    End Function

    ''' <summary>
    ''' Closes the column block of the previous subject: its keys are PrevCourseSubjectId, PrevSub,
    ''' strCol and colnoforpaint, not the argument. Hashtable.Add throws on a duplicate key, so each
    ''' previous subject may be closed only once.
    ''' </summary>
    Private Sub FillTermSection(ByVal CourseSubjectId As Integer)
        ' strCol, the column where the term block starts, is recorded before it is advanced.
        hashTableTerm.Add(PrevCourseSubjectId, strCol)
        ' HeaderList and ColumnWidth are parallel lists, so each header is added together with its
        ' width.
        HeaderList.Add("Term Total")
        HeaderList.Add("Term Perc.")
        ColumnWidth.Add(50)
        ColumnWidth.Add(50)
        strCol = strCol + 2
        colnoforpaint = colnoforpaint + 2
        ' Grade columns depend on StrGrade: "P" and "T" add one column, "B" adds two, and any
        ' other value adds none. For example, with "B", strCol and colnoforpaint each grow by 4.
        If StrGrade = "P" Then
            HeaderList.Add("Promotion Grade")
            ColumnWidth.Add(70)
            strCol = strCol + 1
            colnoforpaint = colnoforpaint + 1
        ElseIf StrGrade = "T" Then
            HeaderList.Add("Term Grade")
            ColumnWidth.Add(50)
            strCol = strCol + 1
            colnoforpaint = colnoforpaint + 1
        ElseIf StrGrade = "B" Then
            HeaderList.Add("Term Grade")
            ColumnWidth.Add(50)

            HeaderList.Add("Promotion Grade")
            ColumnWidth.Add(70)
            strCol = strCol + 2
            colnoforpaint = colnoforpaint + 2
        End If
        hashTableSubj.Add(PrevCourseSubjectId, PrevSub)
        ' Stores the number of columns this subject used, then resets the count so the next
        ' subject starts from zero.
        hashTableSubjId.Add(PrevCourseSubjectId, colnoforpaint)
        colnoforpaint = 0
    End Sub

    ''' <summary>
    ''' Persists the subject-wise checkbox as 1 or 0 under the form's name. Failures are reported
    ''' through errorTrap and not passed on.
    ''' </summary>
    Private Sub saveForm_Settings()
        Try
            If chkSubjectwise.Checked Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 1, conReg, Nothing)
            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 0, conReg, Nothing)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the assessment combo from the current course, term, subject and section choices; it
    ''' also empties hashTableTerm.
    ''' </summary>
    Private Sub FillOptionCombo()
        Dim strWhere As String

        hashTableTerm.Clear()
        CboAssessType.DataSource = Nothing
        CboAssessType.Items.Clear()

        strWhere = "1=1"
        Dim strQuery As String = ""

        ' The course value -99999 loads a query that returns no rows, then exits without applying
        ' the other filters.
        If cboCourse.SelectedValue = -99999 Then
            strQuery = "USATrialMaster WHERE 1=2"
            ucboFillBySort("USATrialMaster.TrialId", "USATrialMaster.TrialName", strQuery, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "USATrialMaster.TrialName", Nothing)
            Exit Sub
        End If

        ' In assessment mode the list comes from trials reachable through the course-part,
        ' subject, assessment and term joins, filtered only by the selections that are not -9999
        ' or -99999.
        If rbnAssess.Checked Then
            If cboTerm.SelectedValue <> -9999 And cboTerm.SelectedValue <> -99999 Then
                strWhere = strWhere & " And USACourseSubjectTrial.TermId = " & CLng(cboTerm.SelectedValue)
            End If
            If cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -99999 Then
                strWhere = strWhere & " And USACoursePart.CourseId = " & CLng(cboCourse.SelectedValue)
            End If
            If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -99999 Then
                strWhere = strWhere & " And USACourseSubjectAssessment.CourseSubjectID = " & CLng(cboSubject.SelectedValue)
            End If

            strQuery = "USATrialMaster INNER JOIN (USATermMaster 
                    INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                    INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId 
                    WHERE Partid = 1 And " & strWhere

            ' DISTINCT is needed because the joins return one row per subject assessment for the
            ' same trial.
            ucboFillBySort("DISTINCT USATrialMaster.TrialId", "USATrialMaster.TrialName", strQuery, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        ElseIf rbnPeriAssess.Checked Then
            If cboSection.SelectedValue <> -9999 And cboSection.SelectedValue <> -99999 Then
                strWhere = strWhere & " And SectionId = " & CLng(cboSection.SelectedValue)
            End If
            If cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -99999 Then
                strWhere = strWhere & " And B.CourseID = " & CLng(cboCourse.SelectedValue)
            End If
            If cboTerm.SelectedValue <> -9999 And cboTerm.SelectedValue <> -99999 Then
                strWhere = strWhere & " And B.TermId = " & CLng(cboTerm.SelectedValue)
            End If
            strQuery = "(USAPeriodicAssessment AS A INNER JOIN USACoursePeriodicAssessment AS B ON A.PeriodicAssessmentId = B.PeriodicAssessmentId) INNER JOIN Courses ON B.CourseId = Courses.CourseID
                where " & strWhere & " GROUP BY A.PeriodicAssessmentId, A.PeriodicAssessment, A.PeriodicAssessment"

            ucboFillBySort("A.PeriodicAssessmentId", "A.PeriodicAssessment", strQuery, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "A.PeriodicAssessmentId", Nothing)
        Else
            ' With neither option chosen, the combo is loaded with an always-false query and ends
            ' up empty.
            ucboFillBySort("USAPeriodicAssessment.PeriodicAssessmentId", "USAPeriodicAssessment.PeriodicAssessment", " USAPeriodicAssessment where 1 =2 ", CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "USAPeriodicAssessment.PeriodicAssessment", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Loads the terms that have trials for the chosen course; a course of -9999 leaves the course
    ''' unfiltered.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        Dim strWhere As String = "1=1"

        If cboCourse.SelectedValue <> -99999 Then
            If cboCourse.SelectedValue <> -9999 Then
                strWhere = strWhere & " And USACoursePart.CourseId=" & CLng(cboCourse.SelectedValue)
            End If

            ' The two branches run the same query and differ only in the flag arguments passed to
            ' ucboFillBySort.
            If rbnTerm.Checked Then
                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
                Where " & strWhere, cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
            Else
                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
                Where " & strWhere, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
            End If
        Else
            ' For the course value -99999, the query contains 1=2 and returns no terms.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId 
              Where 1=2  ", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Courses are loaded only after loading has finished (LoadFlag False) and only when a section
    ''' is chosen; otherwise the combo gets an always-false query.
    ''' </summary>
    Private Sub fillCourse()
        Dim strWhere As String = "1=1"
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        If LoadFlag = False Then
            If cboSection.SelectedValue <> -99999 And cboSection.SelectedValue <> Nothing Then
                strWhere = strWhere & " And SectionID=" & CLng(cboSection.SelectedValue)
                ucboFillBySort("CourseID", "Description", "Courses Where " & strWhere, cboCourse, conSchool, True, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
                ' Filling courses then enables rbnCourse and reloads the assessment combo through
                ' EnableShowOption.
                EnableShowOption(cboCourse)
            Else
                ucboFillBySort("CourseID", "Description", "Courses Where 1=2", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
            End If
        Else
            ucboFillBySort("CourseID", "Description", "Courses Where 1=2", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Acts by the combo's Name, so renaming either control would silently stop this logic.
    ''' </summary>
    Private Sub EnableShowOption(ByVal cbo As ComboBox)

        If cbo.Name = "CboDivison" Then
            ' The division value -9999 enables both view options and selects division. Any other
            ' value disables and unchecks both.
            If CboDivison.SelectedValue = -9999 Then
                rbnDivision.Enabled = True
                rbnDivision.Checked = True
                rbnCourse.Enabled = True
            Else
                rbnDivision.Enabled = False
                rbnDivision.Checked = False
                rbnCourse.Enabled = False
                rbnCourse.Checked = False
            End If
        End If

        If cbo.Name = "cboCourse" Then
            rbnCourse.Enabled = True
            ' Changing the course list also rebuilds the assessment list.
            FillOptionCombo()
        End If
    End Sub

    ''' <summary>
    ''' Loads divisions for the chosen course. For the course value -9999 it lists the divisions of
    ''' every course in the section, ordered by course; for a specific course they are ordered by
    ''' SlOrder.
    ''' </summary>
    Private Sub fillDivision()
        Dim strWhere As String = "1=1"
        Dim strOrder As String = "1"
        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()
        Dim blnShowAll, blnShowSelect As Boolean
        ' No course, or the course value -99999, gives an always-false filter, so the combo holds
        ' no divisions.
        If cboCourse.SelectedValue = Nothing Then
            strWhere = " 1 = 2 "
            blnShowAll = True
        ElseIf cboCourse.SelectedValue = -99999 Then
            strWhere = " 1 = 2 "
            blnShowAll = True
        ElseIf cboCourse.SelectedValue = -9999 Then
            strWhere = strWhere & " And B.SectionId=" & CLng(cboSection.SelectedValue)
            strOrder = " A.CourseId"
            blnShowSelect = True
        Else
            strWhere = strWhere & " And B.CourseID=" & CLng(cboCourse.SelectedValue)
            strOrder = " A.SlOrder"
            blnShowSelect = True
            ' Runs while CboDivison has just been cleared and not yet refilled, so it reads the
            ' cleared selection.
            EnableShowOption(CboDivison)
        End If
        ucboFillBySort("A.DivisionID", "A.Description", "divisions A inner Join courses B on A.Courseid = B.CourseId where " & strWhere, CboDivison, conSchool, blnShowSelect, False, blnShowAll, False, False, "2", "Asc", strOrder, Nothing)

    End Sub

End Class
