' Backs the tool-wise mark entry form: it fills a chain of filter combos, resets the mark grid,
' looks up the trial and entry records for the chosen filters, and decides whether the user may
' view them. refreshForm runs initCombo, which fills Course, Division, Part, Subject, Option,
' Assessment, Term and Trial in that order, because each fill reads the SelectedValue of the combo
' before it. A value of -99999 in any of these combos means nothing is chosen; the fills then load
' an empty list, and isValidView reports it. The IDs trialEntryId, trialEntryById and
' courseSubjectTrialId, along with the shared DataTable dt, are form-level state. initSet resets
' the IDs to -1, and getIds and getCourseSubjectTrialId fill them in again.
Imports System.Data.OleDb
Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    Private Sub init()
        initForm()

        ' initForm only sets the title icon, so all data loading happens in refreshForm. That lets
        ' refreshForm be called again later without redoing the window setup.
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    Private Sub refreshForm()
        ' The combos are filled before initSet clears the grid and IDs, so the form starts with
        ' every filter reset and no entry loaded.
        initCombo()

        dtpDate.Value = gTranDate

        uTxtClear(txtMaxMark)

        initSet()

        cboCourse.Select()

        '*AVOID_TERMINATE_STUDENTS
        If getFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", conReg, Nothing) = 1 Then
            chkAvoidStudents.Checked = True
        Else
            chkAvoidStudents.Checked = False
        End If

        ' Save and Delete are enabled only when the user's permissions allow these actions for
        ' this form caption, so a user without rights can still view but not change data.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    Private Sub initSet()
        ' Every ID is reset to -1, meaning "not found yet". getIds and the save and delete logic
        ' compare against this value, so leaving an old ID here would point them at the previous
        ' selection's records.
        flagDelete = 0
        initGrid()
        trialEntryId = -1
        trialEntryById = -1
        courseSubjectTrialId = -1
        valueChanged = False
        userPowerLock = String.Empty
    End Sub

    Private Sub initGrid()
        ' Columns are removed and rebuilt on every reset. Any tool columns added for the last view
        ' are dropped, and the grid returns to the five fixed columns.
        dgvToolMarkEntry.Rows.Clear()
        dgvToolMarkEntry.Columns.Clear()

        uDgdfillHeader(dgvToolMarkEntry, {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance"})

        uDgdSetColumnWidthAuto(dgvToolMarkEntry, {0, 1, 0, 9, 2})

        udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, {2, 3})
        udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, {1, 4})

        udgdColumnNotSortable(dgvToolMarkEntry, {0, 2, 3, 1, 4})
        udgdSetColumnBold(dgvToolMarkEntry, "Microsoft Sans Serif", 9.75D, {4})

        With dgvToolMarkEntry
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            ' Columns 1 to 4 hold student data and attendance and cannot be edited. Column 0,
            ' which holds the detail ID, is left with its default setting.
            .Columns(1).ReadOnly = True
            .Columns(2).ReadOnly = True
            .Columns(3).ReadOnly = True
            .Columns(4).ReadOnly = True

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .ColumnHeadersHeight = 18
        End With

        initGridColor()
    End Sub

    Private Sub initGridColor()
        With dgvToolMarkEntry
            ' Twenty-five blank rows are added so the empty grid looks like a striped sheet. Even
            ' rows are white and odd rows are tinted, so row 0 is white and row 1 is grey-green.
            .Rows.Add(25)
            For i = 0 To .Rows.Count - 1
                If i Mod 2 = 0 Then
                    .Rows(i).DefaultCellStyle.BackColor = Color.White
                Else
                    .Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(234, 239, 238)
                End If
            Next
            ' Clearing the selection and the current cell keeps the first blank cell from showing
            ' as selected after the rebuild.
            .ClearSelection()
            .CurrentCell = Nothing
        End With
    End Sub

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

    Private Sub refreshOnDelete(ByVal tranObj As OleDb.OleDbTransaction)
        ' The grid is reloaded inside the caller's delete transaction, so the reread sees the rows
        ' that transaction has already removed.
        viewDetails(tranObj)

        dtpDate.Value = gTranDate

        valueChanged = False
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()

        ' With no course chosen, the "1=2" condition loads an empty division list instead of every
        ' division.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        Dim cmdStr As String = String.Empty
        Dim cmd As New OleDbCommand

        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboPart.Enabled = True
        Else
            ucboFillBySort("CoursePartId", "PartName", " USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            ' When the course's part query fills the combo with exactly two entries, the first
            ' CoursePartId for the course is selected directly and the combo is locked. The user
            ' then cannot switch the part away from that course's part.
            If cboPart.Items.Count = 2 Then
                cmdStr = "SELECT CoursePartId FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE CourseID=" & cboCourse.SelectedValue
                cmd = New OleDbCommand(cmdStr, conSchool)
                cboPart.SelectedValue = cmd.ExecuteScalar
                cboPart.Enabled = False
            Else
                cboPart.Enabled = True
            End If
        End If
    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing

        If cboPart.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Only subjects of the chosen part that have at least one assessment linked to a trial
            ' are listed. Subjects with nothing to enter marks for never appear.
            ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE CoursePartId=" & cboPart.SelectedValue & " And CourseSubjectId IN (SELECT USACourseSubjectAssessment.CourseSubjectId
                            From USACourseSubjectAssessment INNER Join USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillOptionSubject()
        cboOption.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboOption.Enabled = False
            lblOptionMandatory.Visible = False
        Else
            ' A subject whose master status is 'O' needs an option subject. Its choices come from
            ' the student options stored for that course subject. Enabling the combo also makes
            ' isValidOption require a choice and makes getIds filter by the chosen option.
            If isExistingRecord("USASubjectMaster", " USASubjectMaster.SubjectStatus='O' AND SubjectId=(SELECT SubjectId FROM USACourseSubject WHERE CourseSubjectId=" & cboSubject.SelectedValue & ")", Nothing) Then
                ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USAStudentOptions INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId WHERE USAStudentOptions.CourseSubjectId=" & cboSubject.SelectedValue, cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboOption.Enabled = True
                lblOptionMandatory.Visible = True
            Else
                ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboOption.Enabled = False
                lblOptionMandatory.Visible = False
            End If
        End If
    End Sub

    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()

        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("CourseSubjectAssessmentId", "AssessmentShort", " USACourseSubjectAssessment INNER JOIN USAAssessmentMaster ON USACourseSubjectAssessment.AssessmentId = USAAssessmentMaster.AssessmentId WHERE CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        If cboAssessment.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Only terms that have a trial defined for the selected assessment are listed, and
            ' they are ordered by TermOrder.
            ucboFillBySort("DISTINCT TermId", "TermName", "USATermMaster WHERE TermId IN (SELECT TermId FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & ")", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
    End Sub

    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()

        If cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Trials are narrowed by both the assessment and the term, so changing either combo
            ' has to be followed by fillTrial again.
            ucboFillBySort("DISTINCT TrialId", "TrialName", "USATrialMaster WHERE TrialId IN (SELECT TrialId FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillTeacher()
        cboTeacher.DataSource = Nothing
        cboTeacher.Items.Clear()

        ' The same list of teaching staff fills both the entered-by and checked-by combos.
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboTeacher, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        cboCheckedBy.DataSource = Nothing
        cboCheckedBy.Items.Clear()

        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboCheckedBy, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

    Private Sub getPartId(Optional ByVal tranObj As OleDb.OleDbTransaction = Nothing)
        ' The Tag, grade type and entry method are cleared first, so a part with no USACoursePart
        ' row does not keep the values of the part chosen before it.
        cboPart.Tag = ""
        gradeTypeId = -1
        entryMethod = String.Empty
        dt = New DataTable

        Dim str As String = "SELECT PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE CoursePartId=" & cboPart.SelectedValue

        dt = getDataTable(str, conSchool, tranObj)

        If dt.Rows.Count > 0 Then
            cboPart.Tag = dt.Rows(0)("PartId")
            gradeTypeId = dt.Rows(0)("GradeTypeId")
            entryMethod = dt.Rows(0)("EntryMethod")
        End If
    End Sub

    Private Sub getMaxMark()
        getPartId(Nothing)
        ' Tag starts as an empty string, and VB string comparison treats that as equal to Nothing.
        ' If getPartId found no row, the whole max-mark logic is skipped.
        If cboPart.Tag <> Nothing Then

            Dim str As String

            ' For Part 1 the maximum mark comes from the trial definition. For example, a trial
            ' row with MaxMark 50 puts 50 in the box, and no matching row leaves the box empty.
            If cboPart.Tag = gcnstPart1Id Then
                '*Part=1 then
                uVisibleControls(True, txtMaxMark, lblMaxMark)

                str = "Select MaxMark FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue

                dt = getDataTable(str, conSchool, Nothing)

                If dt.Rows.Count > 0 Then
                    txtMaxMark.Text = dt.Rows(0)("MaxMark")
                Else
                    uTxtClear(txtMaxMark)
                End If
            Else
                '*Part not equal to 1
                If entryMethod = "M" Then
                    uVisibleControls(True, txtMaxMark, lblMaxMark)

                    str = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId

                    dt = getDataTable(str, conSchool, Nothing)

                    ' MAX returns one row even when the grade type has no grades, so its value is
                    ' checked for DBNull before it is shown.
                    If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)(0)) Then
                        txtMaxMark.Text = dt.Rows(0)(0)
                    Else
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    uVisibleControls(False, txtMaxMark, lblMaxMark)
                End If
            End If
        End If
    End Sub

    Private Sub SelectTeacher()
        With frmSelect
            .LoadSelectDet("StaffID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Staffs"
            .currOrderBy = "Name"
            .IsExtendedSearch = False

            ' popupPosition decides where the picker opens and what its caption says. "EnteredBy"
            ' puts it 350 pixels from the form's left edge, and any other value puts it 605 pixels
            ' across, under the checked-by field.
            If popupPosition = "EnteredBy" Then
                .currLeft = Location.X + 350
            Else
                .currLeft = Location.X + 605
            End If
            .currTop = Location.Y + 360
            .currConn = conSchool
            .currWhere = "TeachingStaff<>0"
            .currFormHW(295, 350)
            If popupPosition = "EnteredBy" Then
                .currCapName1 = "Entered By"
            Else
                .currCapName1 = "Checked By"
            End If

            .currColWidth(8, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1

            ' The picker is shown modally, so the caller reads the chosen staff only after the
            ' dialog closes.
            .ShowDialog()
        End With
    End Sub

    Private Sub getCourseSubjectTrialId(Optional ByVal transObj As OleDb.OleDbTransaction = Nothing)
        Dim str As String = _
            "SELECT USACourseSubjectTrial.CourseSubjectTrialId " & _
            "From USACourseSubjectTrial " & _
            "Where  USACourseSubjectTrial.CourseSubjectAssessmentId =" & cboAssessment.SelectedValue & " " & _
            "And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " " & _
            "And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue

        ' The lookup runs inside the caller's transaction when one is given, so it can see rows
        ' that transaction has not committed yet.
        If transObj Is Nothing Then
            dt = getDataTable(str, conSchool, Nothing)
        Else
            dt = getDataTable(str, conSchool, transObj)
        End If

        ' If no trial matches the assessment, term and trial, courseSubjectTrialId keeps whatever
        ' value it already had. Only initSet sets it back to -1.
        If dt.Rows.Count > 0 Then
            courseSubjectTrialId = dt.Rows(0)("CourseSubjectTrialId")
        End If
    End Sub

    Private Sub getIds(Optional ByVal transObj As OleDb.OleDbTransaction = Nothing)
        Dim str As String
        Dim cmd As New OleDbCommand

        ' Both entry IDs are reset before each lookup. A combination with no saved marks therefore
        ' leaves them at -1, and callers treat that as a new entry.
        trialEntryId = -1
        trialEntryById = -1

        getCourseSubjectTrialId(transObj)

        str = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId

        If transObj Is Nothing Then
            cmd = New OleDbCommand(str, conSchool)
        Else
            cmd = New OleDbCommand(str, conSchool, transObj)
        End If

        ' The header entry is looked up by trial alone. The entered-by record is then narrowed to
        ' the chosen division, and also to the option subject when the option combo is enabled.
        ' Each division or option gets its own trialEntryById under one trialEntryId.
        If cmd.ExecuteScalar IsNot Nothing Then
            trialEntryId = cmd.ExecuteScalar

            str = "Select USATrialEntryBy.TrialEntryById FROM USATrialEntryBy WHERE USATrialEntryBy.TrialEntryId=" & trialEntryId & " And USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue

            If cboOption.Enabled = True Then
                str = str & " And USATrialEntryBy.SubjectId =" & cboOption.SelectedValue
            End If

            If transObj Is Nothing Then
                cmd = New OleDbCommand(str, conSchool)
            Else
                cmd = New OleDbCommand(str, conSchool, transObj)
            End If

            If cmd.ExecuteScalar IsNot Nothing Then
                trialEntryById = cmd.ExecuteScalar
            End If
        End If
    End Sub

    Private Function getCourseSubjectTrialTools(Optional ByVal transObj As OleDb.OleDbTransaction = Nothing, Optional ByVal tool As String = "") As DataTable
        Dim str As String = String.Empty

        getCourseSubjectTrialId(transObj)

        ' tool is a comma-separated list of ToolIds placed inside IN(...). An empty string returns
        ' every tool of the trial. Either way, rows are ordered by ToolOrder and then by tool
        ' name, and that order fixes the column order of the tools.
        If tool = "" Then
            str = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark  FROM USACourseSubjectTrialTool INNER JOIN USAToolMaster ON USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId  WHERE USACourseSubjectTrialTool.CourseSubjectTrialId=" & courseSubjectTrialId & " ORDER BY USACourseSubjectTrialTool.ToolOrder,ToolName"
        Else
            str = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark  FROM USACourseSubjectTrialTool INNER JOIN USAToolMaster ON USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId  WHERE USACourseSubjectTrialTool.CourseSubjectTrialId=" & courseSubjectTrialId & " AND USACourseSubjectTrialTool.ToolId IN(" & tool & ") ORDER BY USACourseSubjectTrialTool.ToolOrder,ToolName"
        End If

        If transObj Is Nothing Then
            dt = getDataTable(str, conSchool, Nothing)
        Else
            dt = getDataTable(str, conSchool, transObj)
        End If

        ' The result is the shared dt field itself, so a later lookup that fills dt replaces what
        ' the caller is holding.
        Return dt
    End Function

    Private Function isValidOption() As Boolean
        ' A True result means the option is missing. The option combo is enabled for this subject,
        ' but nothing has been chosen in it.
        If cboOption.Enabled Then
            If cboOption.SelectedValue = -99999 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function isValidView() As Boolean
        ' The checks follow the combo cascade, and the first missing choice gets focus and a
        ' message. The tool, lock and grading-scale checks run only after every filter has been
        ' chosen.
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivision.SelectedValue = -99999 Then
            uMsgE(" Select Division")
            cboDivision.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf isValidOption() Then
            uMsgE(" Select Option")
            cboOption.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf isValidTool() Then
            initSet()
            btnView.Focus()
            Return False
        ElseIf isLocked() Then
            btnView.Focus()
            Return False
        ElseIf isValidGradingScale() Then
            uMsgE("Set Grading scale of Min% and Max % using Grade")
            btnView.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Function isValidGradingScale() As Boolean
        ' Only Part 1 needs a percentage grading scale. It passes when at least one grade of the
        ' part's grade type has both a minimum and a maximum percentage, and every other part
        ' always passes.
        If cboPart.Tag = gcnstPart1Id Then
            Dim str As String = "SELECT 1 From USAGradeMaster Where (((USAGradeMaster.MinPercentage) Is Not Null) And ((USAGradeMaster.MaxPercentage) Is Not Null) And ((USAGradeMaster.GradeTypeId) =" & gradeTypeId & ")) "
            Dim cmd As New OleDbCommand
            cmd = New OleDbCommand(str, conSchool)
            If cmd.ExecuteScalar Is Nothing Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function

    Private Function isLocked() As Boolean
        ' The last lock condition blocks only when tempFinalId is not -1. Resetting it here means
        ' only a value set during this run of the checks can trigger that block.
        tempFinalId = -1

        ' Power ID 1 skips every lock check. Other users are blocked by the first check that
        ' fails: allotment, mark-entry lock, date lock, then date-and-user lock. "And" evaluates
        ' both sides of the last condition, so checkDateAndUserLock is always called whenever that
        ' branch is reached.
        If gLoginUserPowerId <> 1 Then

            If checkMarkEntryAllot() Then
                uMsgE("User has no power to view this data")
                Return True
            ElseIf checkMarkEntryLock() Then
                uMsgE("User has no power to view this data")
                Return True
            ElseIf checkDateEntryLock() Then
                uMsgE("User has no power to view this data")
                Return True
            ElseIf checkDateAndUserLock() And tempFinalId <> -1 Then
                uMsgE("User has no power to view this data")
                Return True
            Else
                Return False
            End If

        Else

            Return False

        End If
    End Function

End Class
