' Sets up the trial mark entry form: it resets the record state, builds the mark grid in one of
' three layouts and fills the chain of selection combo boxes from the school database. refreshForm
' fills the combos through initCombo, resets the date and max mark, then calls initSet, which
' clears the ids and rebuilds the grid. Each combo after the course is filtered by the selected
' value of the one before it, and -99999 marks the unselected case, which runs an empty WHERE 1=2
' query instead. All three grid builders clear rows and columns, lay out columns by fixed index,
' then call initGridColor to add 25 striped blank rows. existAssessmentId runs when the subject
' changes: it keeps the same kind of assessment, term and trial where the new subject also has
' them, and otherwise refills the lists below it and clears the max mark.
Imports System.Data.OleDb

Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the form once, then loads it through the same refresh path that is used to reset it
    ''' later.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Combos are filled before initSet so the grid is rebuilt against fresh selections; focus then
    ''' goes to the course combo, which heads the cascade.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        dtpDate.Value = gTranDate
        uTxtClear(txtMaxMark)
        initSet()
        cboCourse.Select()
        ' Only a stored setting of 1 checks the box; any other returned value leaves it unchecked.
        If getFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", conReg) = 1 Then
            chkAvoidStudents.Checked = True
        Else
            chkAvoidStudents.Checked = False
        End If

        ' Save and Delete follow the user's rights for this form caption, so they can stay
        ' disabled even while a record is loaded.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' An id of -1 means no trial entry is loaded. The grid is rebuilt first, so no old rows remain
    ''' while the ids are reset.
    ''' </summary>
    Private Sub initSet()
        initGrid()
        flagDelete = 0
        trialEntryId = -1
        trialEntryById = -1
        courseSubjectTrialId = -1
        valueChanged = False
        userPowerLock = String.Empty
    End Sub

    ''' <summary>
    ''' Default layout with ten plain text columns. Every column except Mark (index 5) is set
    ''' read-only, so Mark is the only cell a user can type into.
    ''' </summary>
    Private Sub initGrid()
        With dgvTrialMarkEntry
            .Rows.Clear()
            .Columns.Clear()

            ' The column order fixes the indexes used by every call below: 0 id, 1 class no, 2
            ' admission no, 3 name, 4 attendance, 5 mark, 6 percentage, 7 grade id, 8 grade, 9
            ' description.
            uDgdfillHeader(dgvTrialMarkEntry, {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance", "Mark", "Percentage", "GradeId", "Grade", "Description"})

            ' Width weights line up with the header indexes above; the id, admission no, grade id
            ' and description columns get weight 0.
            uDgdSetColumnWidthAuto(dgvTrialMarkEntry, {0, 1.5, 0, 9, 2, 2, 2, 0, 2, 0})

            udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleLeft, {0, 2, 3})
            udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleCenter, {1, 4, 7, 8, 9, 5, 6})
            udgdColumnNotSortable(dgvTrialMarkEntry, {0, 2, 3, 1, 4, 7, 8, 9, 5, 6})
            ' Only the Attendance column is bold.
            udgdSetColumnBold(dgvTrialMarkEntry, "Microsoft Sans Serif", 9.75D, {4})
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True
            .Columns(2).ReadOnly = True
            .Columns(3).ReadOnly = True
            .Columns(6).ReadOnly = True
            .Columns(7).ReadOnly = True
            .Columns(8).ReadOnly = True
            .Columns(4).ReadOnly = True
            .Columns(9).ReadOnly = True
        End With

        initGridColor()
    End Sub

    ''' <summary>
    ''' Mark entry layout: the first nine columns are text, and Description becomes a "..." button
    ''' column. Column 9 is left editable so the button can take clicks, and Mark stays editable
    ''' because it is never set read-only.
    ''' </summary>
    Private Sub initgridMarkEntry()
        With dgvTrialMarkEntry
            .Rows.Clear()
            .Columns.Clear()
            uDgdfillHeader(dgvTrialMarkEntry, {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance", "Mark", "Percentage", "GradeId", "Grade"})

            Dim dg6 As New DataGridViewButtonColumn
            With dg6
                .HeaderText = "Description"
                .Text = "..."
                .UseColumnTextForButtonValue = True
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                .FlatStyle = FlatStyle.Standard
                With .CellTemplate
                    .Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    .Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                End With
                ' Keeps the button column in tenth position so it matches index 9 used below.
                .DisplayIndex = 9
            End With

            dgvTrialMarkEntry.Columns.Add(dg6)
            ' Here Attendance gets weight 0, unlike in initGrid, and Grade keeps a width.
            uDgdSetColumnWidthAuto(dgvTrialMarkEntry, {0, 3, 0, 14, 0, 3, 0, 0, 3, 2})
            udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleLeft, {0, 2, 3})
            udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleCenter, {1, 4, 7, 8, 9, 5, 6})
            udgdColumnNotSortable(dgvTrialMarkEntry, {0, 2, 3, 1, 4, 7, 8, 9, 5, 6})
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True
            .Columns(2).ReadOnly = True
            .Columns(3).ReadOnly = True
            .Columns(6).ReadOnly = True
            .Columns(7).ReadOnly = True
            .Columns(8).ReadOnly = True
            .Columns(4).ReadOnly = True
            .Columns(9).ReadOnly = False
            .ShowCellToolTips = False
        End With
        initGridColor()
    End Sub


    ''' <summary>
    ''' Grade entry layout: Grade is a combo bound to the grade list, and both it and the
    ''' Description button are editable. tranObj is handed to getGrade so the grade lookup can run
    ''' inside the caller's open transaction.
    ''' </summary>
    Private Sub initGradeEntry(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim dtGrade As New DataTable()
        With dgvTrialMarkEntry
            .Rows.Clear()
            .Columns.Clear()
            uDgdfillHeader(dgvTrialMarkEntry, {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance", "Mark", "Percentage", "GradeId"})
            getGrade(tranObj)
            Dim dg1 As New DataGridViewComboBoxColumn
            With dg1
                ' Reads the form-level dt after getGrade, taking distinct GradeId and GradeName
                ' pairs, so it depends on getGrade leaving the grade rows in dt.
                dtGrade = dt.DefaultView.ToTable(True, {"GradeId", "GradeName"})
                ' Appends a "--SELECT--" row with GradeId -99999, the same placeholder value the
                ' combos use for no choice.
                dtGrade.Rows.Add()
                dtGrade.Rows(dtGrade.Rows.Count - 1)("GradeId") = -99999
                dtGrade.Rows(dtGrade.Rows.Count - 1)("GradeName") = "--SELECT--"

                Dim dv As DataView = New DataView(dtGrade)
                ' Sorting by GradeId puts the placeholder first whenever real ids are larger; for
                ' example ids 3, 1, 2 plus -99999 sort to -99999, 1, 2, 3.
                dv.Sort = "GradeId,GradeName"
                dtGrade = dv.ToTable()

                .Items.Clear()
                .DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                .HeaderText = "Grade"
                .Name = "Grade"
                .MaxDropDownItems = 10
                ' Cell values are stored as GradeId while GradeName is displayed. The data source
                ' is a copy, so later changes to dtGrade do not reach the column.
                .DataPropertyName = "GradeId"
                .DisplayMember = "GradeName"
                .ValueMember = "GradeId"
                .DataSource = dtGrade.Copy()
                .DisplayIndex = 8
            End With

            ' Eight text columns (0 to 7) plus this combo make Grade index 8, and the button added
            ' next becomes index 9, matching the index-based settings below.
            dgvTrialMarkEntry.Columns.Add(dg1)

            '------ Added datagridviewbutton column
            Dim dg6 As New DataGridViewButtonColumn
            With dg6
                .HeaderText = "Description"
                .Text = "..."
                .UseColumnTextForButtonValue = True
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                .FlatStyle = FlatStyle.Standard
                With .CellTemplate
                    .Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    .Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                End With
                .DisplayIndex = 9
            End With

            dgvTrialMarkEntry.Columns.Add(dg6)
            '--------end

            uDgdSetColumnWidthAuto(dgvTrialMarkEntry, {0, 3, 0, 18, 0, 0, 0, 0, 3, 2})

            udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleLeft, {0, 2, 3, 8})
            udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleCenter, {1, 4, 7, 9, 5, 6})
            udgdColumnNotSortable(dgvTrialMarkEntry, {0, 2, 3, 1, 4, 7, 8, 9, 5, 6})
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True
            .Columns(2).ReadOnly = True
            .Columns(3).ReadOnly = True
            .Columns(6).ReadOnly = True
            .Columns(7).ReadOnly = True
            .Columns(8).ReadOnly = False
            .Columns(4).ReadOnly = True
            .Columns(9).ReadOnly = False
            .ShowCellToolTips = False
        End With
        initGridColor()
    End Sub

    ''' <summary>
    ''' Always appends 25 empty rows, whatever data will follow, then stripes every row: even
    ''' indexes white, odd indexes light grey-green. Clearing the selection and the current cell
    ''' leaves no cell focused after a rebuild.
    ''' </summary>
    Private Sub initGridColor()
        With dgvTrialMarkEntry
            .Rows.Add(25)
            For i As Integer = 0 To .Rows.Count - 1
                If i Mod 2 = 0 Then
                    .Rows(i).DefaultCellStyle.BackColor = Color.White
                Else
                    .Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(234, 239, 238)
                End If
            Next
            .ClearSelection()
            .CurrentCell = Nothing
        End With
    End Sub

    ''' <summary>
    ''' The order matters: division, part, option and assessment read the course, part or subject
    ''' already chosen; term reads the assessment; and trial reads both the assessment and the term.
    ''' The teacher lists depend on nothing else.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillPart()
        fillSubject()
        fillOptionSubject()

        fillAssessment()
        fillTerm()
        fillTrial()
        fillTeacher()
    End Sub

    ''' <summary>
    ''' Reloads through view with the same transaction the delete used, so the reload sees that
    ''' transaction's changes, then clears the unsaved-change flag.
    ''' </summary>
    Private Sub refreshOnDelete(ByVal tranObj As OleDbTransaction)
        view(tranObj)
        dtpDate.Value = gTranDate
        valueChanged = False
    End Sub

    Private Sub fillCourse()
        ' DataSource is cleared before Items.Clear because a combo box will not let its Items be
        ' changed while a DataSource is bound.
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' With no course chosen, WHERE 1=2 returns no rows, so the division list holds no real
        ' divisions.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If
    End Sub

    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()

        Dim qry As String = String.Empty
        Dim cmd As New OleDbCommand
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ' The value member is CoursePartId, not PartId, and fillSubject filters on it.
            ucboFillBySort("CoursePartId", "PartName", " USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder")
        End If
    End Sub

    ''' <summary>
    ''' Lists only course subjects for the chosen part that have at least one trial set up through
    ''' an assessment, using the IN subquery that joins assessments to trials.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        If cboPart.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE CoursePartId=" & cboPart.SelectedValue & " And CourseSubjectId IN (SELECT USACourseSubjectAssessment.CourseSubjectId
                            From USACourseSubjectAssessment INNER Join USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If
    End Sub

    ''' <summary>
    ''' If the selected course subject's master subject has SubjectStatus 'O', the option combo
    ''' lists the distinct subjects students hold in USAStudentOptions for that course subject, and
    ''' the mandatory label is shown. Otherwise the option combo is emptied and disabled.
    ''' </summary>
    Private Sub fillOptionSubject()
        cboOption.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True, False, False, "2", "Asc")
            cboOption.Enabled = False
            lblOptionMandatory.Visible = False
            ' Leaves early, so no lookup runs with the placeholder id.
            Exit Sub
        End If
        If isExistingRecord("USASubjectMaster", " USASubjectMaster.SubjectStatus='O' AND SubjectId=(SELECT SubjectId FROM USACourseSubject WHERE CourseSubjectId=" & cboSubject.SelectedValue & ")") = True Then
            ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USAStudentOptions INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId WHERE USAStudentOptions.CourseSubjectId=" & cboSubject.SelectedValue, cboOption, conSchool, False, False, True, False, False, "2", "Asc")
            cboOption.Enabled = True
            lblOptionMandatory.Visible = True
        Else
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True, False, False, "2", "Asc")
            cboOption.Enabled = False
            lblOptionMandatory.Visible = False
        End If
    End Sub

    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ' The value member is CourseSubjectAssessmentId; fillTerm, fillTrial and
            ' existAssessmentId all filter on it.
            ucboFillBySort("CourseSubjectAssessmentId", "AssessmentShort", " USACourseSubjectAssessment INNER JOIN USAAssessmentMaster ON USACourseSubjectAssessment.AssessmentId = USAAssessmentMaster.AssessmentId WHERE CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc")
        End If
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboAssessment.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ' DISTINCT is needed because one term can hold several trial rows for the same
            ' assessment; terms are ordered by TermOrder.
            ucboFillBySort("DISTINCT TermId", "TermName", "USATermMaster WHERE TermId IN (SELECT TermId FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & ")", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder")
        End If
    End Sub

    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        If cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ' Filters on both the assessment and the term, so the trial list is only correct once
            ' both of those combos are filled.
            ucboFillBySort("DISTINCT TrialId", "TrialName", "USATrialMaster WHERE TrialId IN (SELECT TrialId FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc")
        End If
    End Sub

    ''' <summary>
    ''' The teacher and checked-by combos get the same list: staff with TeachingStaff not equal to
    ''' 0.
    ''' </summary>
    Private Sub fillTeacher()
        cboTeacher.DataSource = Nothing
        cboTeacher.Items.Clear()
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboTeacher, conSchool, False, False, True, False, False, "2", "Asc")

        cboCheckedBy.DataSource = Nothing
        cboCheckedBy.Items.Clear()
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboCheckedBy, conSchool, False, False, True, False, False, "2", "Asc")
    End Sub

    ''' <summary>
    ''' Joins the first-column value of every real item in the subject combo into an IN list,
    ''' skipping -99999; for example items -99999, 12, 15 give "12,15". The result is stored in the
    ''' form-level dt, replacing whatever it held before.
    ''' </summary>
    Private Function getSubjectDetails() As DataTable
        Dim cSubjectList As String = String.Empty
        Dim squery As String
        For i As Integer = 0 To cboSubject.Items.Count - 1
            If cboSubject.Items(i)(0) <> -99999 Then
                cSubjectList = cSubjectList & cboSubject.Items(i)(0) & ","
            End If
        Next
        cSubjectList = cSubjectList.TrimEnd(",")
        squery = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, TermId, TrialId, MaxMark, CourseSubjectTrialId FROM " _
        & " USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " _
        & " WHERE CourseSubjectId In(" & cSubjectList & ")"
        dt = getDataTable(squery, conSchool)
        Return dt
    End Function

    ''' <summary>
    ''' Runs when the subject changes. It finds the AssessmentId behind the current assessment
    ''' selection and looks for the new subject's row with the same AssessmentId. It then keeps the
    ''' term if that assessment still uses it, and keeps the trial if it is still valid too. For
    ''' example, if assessment 40 (AssessmentId 3) maps to 52 under the new subject, the selection
    ''' moves to 52.
    ''' </summary>
    Private Sub existAssessmentId()
        Dim dtSubDetails As New DataTable
        Dim drSelect As DataRow()
        ' Only runs when the subject combo has more than one item.
        If cboSubject.Items.Count > 1 Then
            dtSubDetails = getSubjectDetails()
            If dtSubDetails.Rows.Count > 0 Then
                ' The assessment combo still holds the previous subject's selection at this point,
                ' so this finds the old assessment row.
                drSelect = dtSubDetails.Select("CourseSubjectAssessmentId=" & cboAssessment.SelectedValue)
                If drSelect.Count > 0 Then
                    Dim drAssessment() As DataRow = dtSubDetails.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & drSelect(0).Item("AssessmentId"))
                    If drAssessment.Count > 0 Then
                        ' The assessment list is refilled for the new subject before SelectedValue
                        ' is set, so the matching id is in the list.
                        fillAssessment()
                        cboAssessment.SelectedValue = drAssessment(0).Item("CourseSubjectAssessmentId")
                        If dtSubDetails.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & drAssessment(0).Item("CourseSubjectAssessmentId") & " AND TermId=" & cboTerm.SelectedValue).Count > 0 Then
                            If dtSubDetails.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & drAssessment(0).Item("CourseSubjectAssessmentId") & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count > 0 Then
                                ' The whole assessment, term and trial combination exists for the
                                ' new subject, so the max mark is looked up again instead of being
                                ' cleared.
                                getMaxMark()
                            Else
                                fillTrial()
                                uTxtClear(txtMaxMark)
                            End If
                        Else
                            fillTerm()
                            fillTrial()
                            uTxtClear(txtMaxMark)
                        End If
                    Else
                        ' The new subject has no assessment of the same kind, so every list below
                        ' the subject is rebuilt and the max mark is cleared.
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    ' The current assessment value matched no row, so the lists are reset just as
                    ' in the branch above.
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            End If
        End If
    End Sub


End Class
