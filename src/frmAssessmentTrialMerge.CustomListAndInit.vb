' Builds and keeps a table of custom subject conditions, works out which course-subject ids the
' current subject choice covers, fills the dependent combo boxes, resets the controls, and saves a
' trial mark entry header before handing off its detail rows. Checked items in lstCustom are
' packed into strarray and counted in index by customOKk. customAdd then joins those ids into
' customSubjectId and adds a "Name IN(...)" row to dsCustom. SelectedSubjectsIds reads
' customSubjectId when the custom entry is chosen and leaves subjectIds and countSub, which
' getDataOfPromTrial puts into its SQL. customok must run before contentDelete or customAdd, and
' customOKk before customAdd, because each relies on state left by the earlier call.
Imports System.Data.OleDb
Partial Public Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form

#Region "Custom Procedure and function"
    'to clear the custom table records
    Private Sub customok()

        ' Rebuilds dsCustom as a single table with the columns Name, Condition and Id;
        ' contentDelete and customAdd index Tables(0) and these column names, so they fail until
        ' this has run.
        dsCustom.Clear()
        dsCustom.Tables.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    'to clear the selected subjectid array
    Private Sub customOKk()

        ' Zeroes the array and restarts the fill position. strarray is grown to hold every
        ' item.
        System.Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        'to get the checked subjectIds
        For J As Integer = 0 To lstCustom.Items.Count - 1
            ' Only checked rows are copied, packed from position 0; index ends as the number of
            ' checked items, which customAdd uses as its loop bound. For example, with four items
            ' where items 1 and 3 are checked, strarray(0) and strarray(1) get their SubItems(1)
            ' texts and index becomes 2.
            If lstCustom.Items(J).Checked = True Then
                strarray(index) = lstCustom.Items(J).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub

    'get the subjectids to show the marks of the trial for the particular subject
    Private Sub SelectedSubjectsIds()

        subjectIds = ""
        ' -9999 selects every subject: the entries from position 2 on are joined with commas, and
        ' the first two entries are neither joined nor counted. For example, five items give
        ' "a,b,c" from items 2 to 4 and countSub = 3; with two or fewer items subjectIds stays
        ' empty.
        If cboSubject.SelectedValue = -9999 Then
            For K As Integer = 2 To cboSubject.Items.Count - 1
                Dim rowView As DataRowView = CType(cboSubject.Items(K), DataRowView)
                If K <> cboSubject.Items.Count - 1 Then
                    subjectIds = subjectIds & rowView("Id") & ","
                Else
                    subjectIds = subjectIds & rowView("Id")
                End If
            Next
            countSub = cboSubject.Items.Count - 2
        ElseIf cboSubject.SelectedValue = -9998 Then
            ' -9998 is the custom choice, which reuses the list that customAdd built; countSub is
            ' the number of comma-separated parts, so an empty string still gives 1.
            subjectIds = customSubjectId
            Dim idArray As String() = customSubjectId.Split(CChar(","))
            countSub = idArray.Count()
        Else
            ' Any other value is a single CourseSubjectId, the value member that fillSubject
            ' binds.
            subjectIds = cboSubject.SelectedValue
            countSub = 1
        End If
    End Sub

    'TO remove the existing contents
    Private Sub contentDelete(ByVal Name As String)

        ' Removes every row whose Name equals the argument, so a later customAdd for that name
        ' starts without its earlier condition.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For J As Integer = dsCustom.Tables(0).Rows.Count - 1 To 0 Step -1

                ' Rows are walked from the end, so a row that Delete removes at once does not shift
                ' the rows still to be checked; AcceptChanges below then removes the marked rows.
                If dsCustom.Tables(0).Rows(J)("Name") = Name Then
                    dsCustom.Tables(0).Rows(J).Delete()
                End If

            Next
            dsCustom.AcceptChanges()
        End If

    End Sub

    'to add the custom dynamic equation
    Private Sub customAdd(ByVal Name As String, ByVal value As Integer())

        Dim Equation As String
        Dim Rows As Integer
        ' Committing first drops any rows still marked deleted, so Rows.Count below equals the
        ' position of the row that gets appended.
        dsCustom.AcceptChanges()
        ' Joins the first index entries of value. For example, value {12, 15} with index 2 gives
        ' customSubjectId "12,15" and, for Name "X", Equation "X IN(12,15) ". When index is 0 the
        ' loop does not run and customSubjectId keeps its earlier value.
        For ii As Integer = 0 To index - 1
            If ii = 0 Then
                customSubjectId = value(ii)
            Else
                customSubjectId = customSubjectId & "," & value(ii)
            End If
        Next
        Equation = Name & " IN(" & customSubjectId & ") "


        ' The count taken before Rows.Add is the index of the new row, and it is used to fill that
        ' row's three columns.
        Rows = dsCustom.Tables(0).Rows.Count()
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(Rows)("Name") = Name
        dsCustom.Tables(0).Rows(Rows)("Condition") = Equation
        dsCustom.Tables(0).Rows(Rows)("Id") = customSubjectId

    End Sub
#End Region

#Region "Initialisation of Form"
    'initialsing the form
    Private Sub initForm()

        mdlForm.showTitleIcon(Me)
    End Sub
    'Fill the division combo box based on the course selected
    Private Sub fillDivision()

        cboDivison.DataSource = Nothing
        ' -99999 is the placeholder course. Otherwise divisions of the chosen course are listed in
        ' SlOrder order; the "1=2" query gives an empty but still bound list.
        If (cboCourse.SelectedValue <> -99999) And (cboCourse.SelectedValue <> Nothing) Then
            mdlCombo.ucboFillBySort("DivisionID", "Description", _
                                    "Divisions where CourseID=" & cboCourse.SelectedValue, _
                                     cboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            mdlCombo.ucboFillBySort("DivisionID", "Description", _
                                    "Divisions where 1=2", _
                                     cboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    'Fill the subject combo box based on the course selected and we add All Subjects and Select Custom in getting the subject drop down box
    Private Sub fillSubject()

        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()

        ' With no course chosen the subject list is left empty. Otherwise it lists course subjects
        ' of part gcnstPart1Id for the course, keyed by CourseSubjectId, and it is called with
        ' different flags than the other fills.
        If cboCourse.SelectedValue = -99999 Then
            mdlCombo.ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", _
                                    cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            mdlCombo.ucboFillBySort("CourseSubjectId", "SubjectName", "USACoursePart" & _
                                     " INNER JOIN (" & "USASubjectMaster" & " INNER JOIN " & "USACourseSubject" & " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON " & _
                                     "USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & gcnstPart1Id & " AND CourseId=" & cboCourse.SelectedValue, _
                                    cboSubject, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
    'to fill the option subjects
    Private Sub fillOptionSubject()

        cboOption.DataSource = Nothing

        ' The option list is filled only when the chosen course subject maps to a subject whose
        ' SubjectStatus is 'O'. It then lists the distinct subjects that students chose in
        ' USAStudentOptions for that course subject and enables the mandatory label; every other
        ' case leaves it empty and disabled.
        If cboSubject.SelectedValue = -99999 Or cboSubject.SelectedValue = -9999 Then
            mdlCombo.ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", _
                                    cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboOption.Enabled = False
            lblOptionMandatory.Visible = False
        Else
            If mdlDatabase.isExistingRecord("USASubjectMaster", " USASubjectMaster.SubjectStatus='O' AND" _
                                            & " SubjectId=(SELECT SubjectId FROM USACourseSubject WHERE CourseSubjectId=" & cboSubject.SelectedValue & ")", Nothing) Then
                mdlCombo.ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", _
                                        "USAStudentOptions INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId" & _
                                        " WHERE USAStudentOptions.CourseSubjectId=" & cboSubject.SelectedValue, cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboOption.Enabled = True
                lblOptionMandatory.Visible = True
            Else
                mdlCombo.ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", _
                                       cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboOption.Enabled = False
                lblOptionMandatory.Visible = False
            End If

        End If
    End Sub
    'Refresh The radio button
    Private Sub RefreshRbBrn()

        ' Unchecks and disables the three result choices, hides and clears the best-count input,
        ' and sets each choice back to a regular 10-point font.
        rbBest.Checked = False
        rbtAverage.Checked = False
        rbtAvgofBest.Checked = False
        rbBest.Enabled = False
        rbtAverage.Enabled = False
        rbtAvgofBest.Enabled = False
        lblAvgBest.Visible = False
        txtAvgBest.Enabled = False
        txtAvgBest.Text = ""
        rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
    End Sub
    'Refresh The Part1 Tab After Save
    Private Sub refreshAfterSave(ByVal tranObj As OleDbTransaction)

        ' Keeps the course and subject selections and clears only the per-save state: max mark,
        ' Count and the date, which goes back to gTranDate. It then reloads the trial combo inside
        ' the same transaction and unchecks every trial.
        txtMaxMark.Enabled = False
        txtMaxMark.Text = ""
        MaxMark = 0
        Count = 0
        dtpDate.Value = CDate(gTranDate)
        fillTrialsInCmbo(tranObj)
        For i As Integer = 0 To chklbTrial.Items.Count - 1
            chklbTrial.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub
    'Refreshes the form
    Private Sub refreshForm()

        ' Full reset: besides the controls, it zeroes the shared subjectIds, countSub and student
        ' counters that SelectedSubjectsIds and the save path fill.
        initCombo()
        cboCourse.Select()
        chklbTrial.DataSource = Nothing
        txtMaxMark.Enabled = False
        MarkEntryDoneorNot = "NO"
        txtMaxMark.Text = ""
        MaxMark = 0
        RefreshRbBrn()
        Count = 0
        dtpDate.Value = CDate(gTranDate)
        pnlCustom.Visible = False
        mdlGeneral.uEnableControls(True, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, _
                                   cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, _
                                   rbtAvgofBest, txtAvgBest, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
        lblAvgBest.Visible = False
        txtAvgBest.Enabled = False
        countSub = 0
        subjectIds = ""
        txtMaxMark.Visible = False
        LaMaxMark.Visible = False
        ProgressBar1.Visible = False
        TotalStudCount = 0
        IncstudCnt = 0
        ' Generate is re-enabled only if the current user may perform SaveAction on this form.
        btnGenerate.Enabled = mdlGeneral.isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
    End Sub
#End Region

#Region "Show Custom List box"
    'Shows the custom select listboc at the given location
    Private Sub showSelectCustom(ByVal cbo As ComboBox)

        pnlCustom.Visible = True
        ' The main controls are disabled while the custom panel is open, so the selection cannot
        ' change under it.
        mdlGeneral.uEnableControls(False, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, _
                                   cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, _
                                   cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
        pnlCustom.Focus()
        ' Control coordinates are relative to GroupBox1, so its offset is added to place the panel
        ' just under the combo. For example, a combo at Left 100, Top 40, Height 21 inside a group
        ' box at (10, 20) puts the panel at (110, 81).
        pnlCustom.Location = New Point(cbo.Left + GroupBox1.Left, cbo.Top + _
                                       cbo.Height + GroupBox1.Top)
        pnlCustom.BringToFront()

    End Sub

#End Region

#Region "TrialMarkEntry Insert and Update"

    'Fetches the same TrialEntryId for a given trialid ,subjectid
    Private Function alreadyExistTrialEntryId(ByVal tranObj As OleDbTransaction, _
                                              ByVal Course_SubjectTrialId As Integer) As Long
        Dim strSQL As String
        Dim cmd As New OleDbCommand
        ' -1 means no USATrialMarkEntry row exists for this trial; SaveAll tests for this value to
        ' choose between insert and update.
        alreadyExistTrialEntryId = -1
        strSQL = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry WHERE USATrialMarkEntry.CourseSubjectTrialId=" & Course_SubjectTrialId
        cmd = New OleDbCommand(strSQL, mdlConnection.conSchool, tranObj)
        ' ExecuteScalar returns Nothing when no row matches, so the first call only checks for a
        ' row and the second reads its TrialEntryId.
        If cmd.ExecuteScalar() IsNot Nothing Then
            alreadyExistTrialEntryId = cmd.ExecuteScalar()
        End If
    End Function
    'Sql to get data in string format for checked promotion trials
    Private Function getDataOfPromTrial(ByVal tranObj As OleDbTransaction) As Object
        'Sql to get data in string format for promotion trials only needed at the start of the sessions
        Dim strTrialPromoList As String = ""
        ' Builds the comma list of checked TrialIds for the IN clauses and trims the trailing
        ' comma; for example, trials 3 and 7 give "3,7", and nothing checked gives an empty list.
        For rowCount As Integer = 0 To chklbTrial.CheckedItems.Count - 1
            strTrialPromoList = strTrialPromoList & chklbTrial.CheckedItems(rowCount)("TrialId") & ","
        Next
        strTrialPromoList = strTrialPromoList.TrimEnd(CChar(","))

        Dim strSQL, strSQLUnion As String
        strSQL = ""
        If cboOption.Enabled = True Then strSQL = "And " & "(USATrialEntryBy.SubjectId)=" & cboOption.SelectedValue

        ' The first query gets marks of students whose option row matches the entry-by subject.
        ' The option filter built just above is appended to its outer WHERE, narrowing the rows to
        ' the chosen option subject when the option combo is enabled.
        strSQL = "SELECT A.CourseSubjectTrialId, A.CourseSubjectId, A.AdmissionNo, A.Mark, A.MaxMark, USATrialEntryBy.SubjectId, A.Attendance " & _
                 " FROM (SELECT USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USACourseSubjectTrial.MaxMark, USATrialMarkEntryDet.Attendance, " & _
                 " Students.DivisionID, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USAStudentOptions.SubjectId" & vbCrLf & _
                 " FROM ((((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN " & _
                 " USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN " & _
                 " USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN USAStudentOptions ON (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo)) INNER JOIN " & _
                 " Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo" & vbCrLf & _
                 " WHERE (((Students.DivisionID)=" & cboDivison.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId) In (" & strTrialPromoList & ")) AND " & _
                 " ((USACourseSubject.CourseSubjectId) In (" & subjectIds & "))))  AS A INNER JOIN USATrialEntryBy ON (A.SubjectId = USATrialEntryBy.SubjectId) AND (A.DivisionID = USATrialEntryBy.DivisionId) AND (A.TrialEntryId = USATrialEntryBy.TrialEntryId)" & vbCrLf & _
                 " WHERE ((USATrialEntryBy.SubjectId) Is Not Null " & strSQL & " )"

        ' The second query covers entries whose USATrialEntryBy row has a null SubjectId and does
        ' not join USAStudentOptions, so subjects without options are included.
        strSQLUnion = " SELECT A.CourseSubjectTrialId, A.CourseSubjectId, A.AdmissionNo, A.Mark, A.MaxMark, USATrialEntryBy.SubjectId, A.Attendance" & vbCrLf & _
                      " FROM (SELECT USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USACourseSubjectTrial.MaxMark, " & _
                      "USATrialMarkEntryDet.Attendance, Students.DivisionID, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId" & vbCrLf & _
                      " FROM ((((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN " & _
                      "USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo" & vbCrLf & _
                      " WHERE (((Students.DivisionID)=" & cboDivison.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId IN (" & subjectIds & "))) AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId IN (" & strTrialPromoList & ")))))  AS A " & _
                      "INNER JOIN USATrialEntryBy ON (A.TrialEntryId = USATrialEntryBy.TrialEntryId) AND (A.DivisionID = USATrialEntryBy.DivisionId)" & vbCrLf & _
                      " WHERE (((USATrialEntryBy.SubjectId) Is Null)) "

        ' UNION joins both result sets and drops duplicate rows; the DataTable is returned typed
        ' as Object.
        Return (getDataTable(strSQL & " UNION  " & strSQLUnion, conSchool, tranObj))

    End Function
    'Saves Trial Mark Entry and Trial Mark Entry Det of the selected subject
    Private Sub SaveAll(ByVal dt As System.Data.DataTable, ByVal tranObj As OleDbTransaction, ByVal CourseSubId As Long, ByVal CourseSubjetTrialId As Long)
        ' The trial id is narrowed from Long to Integer for the lookup.
        Dim tempCourseSubjectTrialId As Integer = CourseSubjetTrialId
        Dim TrialEntryId As Long = alreadyExistTrialEntryId(tranObj, tempCourseSubjectTrialId)

        Dim htGVRecord As Hashtable = New Hashtable
        'save to USATrialMarkEntry
        htGVRecord.Add("CourseSubjectTrialId", CourseSubjetTrialId)
        htGVRecord.Add("CourseSubjectId", CourseSubId)
        htGVRecord.Add("TermId", cboTerm.SelectedValue)
        ' The Hashtable keys are column names. A new id is inserted with an empty condition, while
        ' an existing entry is updated through its TrialEntryId condition.
        If (TrialEntryId = -1) Then
            TrialEntryId = mdlDatabase.getNewId("TrialEntryId", "USATrialMarkEntry", conSchool, tranObj)
            htGVRecord.Add("TrialEntryId", TrialEntryId)

            saveRecords("USATrialMarkEntry", htGVRecord, "", conSchool, tranObj)
        Else
            saveRecords("USATrialMarkEntry", htGVRecord, "TrialEntryId" & "=" & TrialEntryId, conSchool, tranObj)
        End If
        'save to USATrialMarkEntryDet
        ''IncstudCnt will tell the total no of students inserted
        IncstudCnt = 0
        ' The detail rows and the entry-by rows both use the TrialEntryId resolved above, and
        ' IncstudCnt is reset just before so it counts only this save.
        saveTrialMarkEntryDet(tranObj, dt, TrialEntryId)
        saveTrialMarkentryBy(tranObj, TrialEntryId, CourseSubId, dt)
    End Sub

#End Region

End Class
