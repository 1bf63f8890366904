' Windows Forms screen that records, for one course, division and term (and optionally one trial),
' how many days each student was present and the resulting percentage. Five cascading combo boxes
' narrow the choice from course down to trial, and View loads the division's students with any
' stored USAAttendanceMaster and USAAttendanceDet rows into the grid. Typed days are turned into
' percentages against the working-days box as the user types. Save writes the master row and then
' one detail row per filled student in one OleDb transaction, Delete removes both inside a
' transaction, and Export writes the grid to a new Excel workbook. The fields attendanceId and
' dtTemp carry state from view to fillGrid, save and delete, while valueChanged and flagView
' control the export check and the save prompts on refresh and close.
Option Explicit On
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Public Class frmAttendance

    ''' <summary>
    ''' Grid column positions. They must match the header order in initGrid.
    ''' </summary>
    Const cxAttendanceDetId As Byte = 0
    Const cxClassNo As Byte = 1
    Const cxAdmissionNo As Byte = 2
    Const cxName As Byte = 3
    Const cxNoofDays As Byte = 4
    Const cxAttPercentage As Byte = 5

    ''' <summary>
    ''' The grid always holds at least this many rows; padding rows carry no admission number, so
    ''' save, delete-on-clear and export skip them.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' Scratch SQL text, rebuilt from scratch each time view runs.
    ''' </summary>
    Dim strQry As String = ""
    ''' <summary>
    ''' Student list for the current selection, read from Students by view and passed to fillGrid to
    ''' fill the grid.
    ''' </summary>
    Dim dtAttendance As New DataTable
    ''' <summary>
    ''' Id of the USAAttendanceMaster row for the current selection, or -1 when none is known; view
    ''' sets it from stored data, saveAttendanceMaster sets it on insert, and initGrid and
    ''' refreshOnDelete reset it. saveDetails, delete and isValidDelete all key off this value.
    ''' </summary>
    Dim attendanceId As Long
    ''' <summary>
    ''' Column-to-value map handed to saveRecords; each save method replaces it with a new Hashtable
    ''' first, because Hashtable.Add throws on a key that is already present.
    ''' </summary>
    Dim ht As New Hashtable
    ''' <summary>
    ''' Besides captioning message boxes, this text is passed to isActionAvailable and
    ''' uMsgBoxDelete, so it is more than display text.
    ''' </summary>
    Dim cnstFormCaption As String = "Attendance Entry"
    ''' <summary>
    ''' Stored attendance rows read by view; fillGrid looks up each student in it, so view must fill
    ''' it before fillGrid runs.
    ''' </summary>
    Dim dtTemp As New DataTable
    ''' <summary>
    ''' Set by any edit of working days, days present or the term, assessment or trial combos;
    ''' Export refuses while it is True and Close, Refresh and FormClosing offer to save.
    ''' </summary>
    Dim valueChanged As Boolean = False
    ''' <summary>
    ''' Becomes 1 after a View; refreshOnDelete resets it, and btnExport_Click refuses to export
    ''' unless it equals 1.
    ''' </summary>
    Dim flagView As Integer
    'Export
    Dim appXL As Excel.Application
    ''' <summary>
    ''' Workbook and sheet are kept in fields so export's Finally block can release them through
    ''' clearExcelObjects.
    ''' </summary>
    Dim wbXl As Excel.Workbook
    Dim wsXl As Excel.Worksheet


#Region "Custom Methods"

    ''' <summary>
    ''' Runs once from Load: icon setup, then a full refresh of combos, grid and button rights.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' The Save and Delete buttons follow the user's rights for this form, checked again each time
    ''' the form is refreshed.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        refreshOnDelete()
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' Clears the entry state (working days, checkbox, grid, change flag, view flag) but keeps the
    ''' combo selections; used after a delete and as part of every refresh.
    ''' </summary>
    Private Sub refreshOnDelete()
        uTxtClear(txtMaxMark)
        chkAvoidStudents.Checked = False
        attendanceId = -1
        initGrid()
        valueChanged = False
        ' Assigning Nothing to an Integer gives 0, so Export is refused until the next View.
        flagView = Nothing
    End Sub

    ''' <summary>
    ''' Order matters: each later fill reads the SelectedValue of the combos filled before it
    ''' (division and term read course, assessment reads term, trial reads assessment).
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        fillAssessment()
        fillTrial()
    End Sub

    ''' <summary>
    ''' DataSource is cleared before Items.Clear because a WinForms ComboBox throws when its Items
    ''' are changed while it is data-bound.
    ''' </summary>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' A course value of -99999 is what isValidView rejects as "Select Course"; the WHERE 1=2
        ' filter matches no rows, so no division rows are loaded.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions " + "WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ' The selected course id is joined straight into the filter text, so only divisions of
            ' that course are listed.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists only terms that have at least one USACourseSubjectTrial row reached through the chosen
    ''' course's parts, subjects and subject assessments; DISTINCT folds the repeats the joins
    ''' produce.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster " + "WHERE 1=2 ", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "TermName", " Courses INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON Courses.CourseId = USACoursePart.CourseId where USACoursePart.CourseId =" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Depends on both course and term; the filter keeps assessments whose subjects belong to the
    ''' course part whose PartId equals gcnstPart1Id and that have a trial in the chosen term.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        If cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("AssessmentId", "AssessmentShort", "USAAssessmentMaster " + "WHERE 1=2 ", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort(" DISTINCT USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort", " ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                                WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ")AND ((USACoursePart.PartId)=" & gcnstPart1Id & ")) ", cboAssessment, conSchool, True, False, False, False, False, "2", "Asc", "AssessmentOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds a comma-separated id list in cboAssessment.Tag for the IN (...) filter in fillTrial:
    ''' all listed assessments when the selection is -9999, otherwise just the selected one.
    ''' </summary>
    Private Sub getAssessmentId()
        cboAssessment.Tag = ""
        If cboAssessment.SelectedValue = -9999 Then
            ' Starts at index 1, so the first item of the list is never added. Example: items 1 to
            ' 3 with Ids 4, 7 and 9 give Tag "4, 7, 9".
            For i = 1 To cboAssessment.Items.Count - 1
                If i = 1 Then
                    Dim drv As DataRowView = cboAssessment.Items(i)
                    cboAssessment.Tag = drv.Item("Id").ToString
                Else
                    Dim drv As DataRowView = cboAssessment.Items(i)
                    cboAssessment.Tag += ", " + drv.Item("Id").ToString
                End If
            Next i
        Else
            cboAssessment.Tag = cboAssessment.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Lists the trials of the chosen course and term whose assessment is in cboAssessment.Tag,
    ''' restricted to the part gcnstPart1Id and ordered by TrialOrder.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' Must run before the branches below because the IN list is read from the Tag it sets.
        getAssessmentId()
        If cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster " + "WHERE 1=2 ", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboAssessment.Tag <> Nothing Then
            ucboFillBySort(" DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", " USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USATrialMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")) AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", cboTrial, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubjectTrial.TrialOrder", Nothing)
        Else
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster " + "WHERE 1=2 ", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid columns and blank padding rows; any combo or checkbox change calls this,
    ''' so stale rows can never be saved against a new selection.
    ''' </summary>
    Private Sub initGrid()
        ' With the id cleared, Delete refuses until a View finds a stored master row again.
        attendanceId = -1
        With dgvAttendance
            .Rows.Clear()
            .Columns.Clear()
            ' Header order must agree with the cx column constants, which every other method uses
            ' to index cells.
            uDgdfillHeader(dgvAttendance, {"AttendanceDetId", "Class No.", "AdmissionNo", "Name", "Days Present", "Percentage"})
            uDgdSetColumnWidthAuto(dgvAttendance, {0, 1.5, 0, 9, 2, 2})
            udgdColumnAlign(dgvAttendance, DataGridViewContentAlignment.MiddleLeft, {cxAttendanceDetId, cxAdmissionNo, cxName})
            udgdColumnAlign(dgvAttendance, DataGridViewContentAlignment.MiddleCenter, {cxClassNo, cxNoofDays, cxAttPercentage})
            ' Sorting is disabled on every column; export and save walk rows by index and rely on
            ' filled rows coming first.
            udgdColumnNotSortable(dgvAttendance, {cxAttendanceDetId, cxAdmissionNo, cxName, cxClassNo, cxNoofDays, cxAttPercentage})
            ' The id column has zero width weight above; only it is given Fill mode.
            .Columns(cxAttendanceDetId).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            ' Every column starts read-only; fillGrid unlocks only the days column once real
            ' students are loaded, so an empty grid cannot be typed into.
            .Columns(cxAttendanceDetId).ReadOnly = True
            .Columns(cxClassNo).ReadOnly = True
            .Columns(cxAdmissionNo).ReadOnly = True
            .Columns(cxName).ReadOnly = True
            .Columns(cxAttPercentage).ReadOnly = True
            .Columns(cxNoofDays).ReadOnly = True
            initGridColor()
        End With
    End Sub

    ''' <summary>
    ''' Adds the padding rows and alternates white and grey row backgrounds; clearing CurrentCell
    ''' leaves no cell highlighted.
    ''' </summary>
    Private Sub initGridColor()
        With dgvAttendance
            .Rows.Add(cnstGridMinRows)
            For cnt = 0 To .Rows.Count - 1
                If cnt Mod 2 = 0 Then
                    .Rows(cnt).DefaultCellStyle.BackColor = Color.White
                Else
                    .Rows(cnt).DefaultCellStyle.BackColor = Color.FromArgb(234, 239, 238)
                End If
            Next
            .ClearSelection()
            .CurrentCell = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Checks the combos top to bottom and stops at the first problem, focusing that combo. A value
    ''' of -99999 in any combo is treated as no selection.
    ''' </summary>
    Private Function isValidView() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            isValidView = False
        ElseIf cboDivision.SelectedValue = -99999 Then
            uMsgE(" Select Division")
            cboDivision.Focus()
            isValidView = False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            isValidView = False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            isValidView = False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            isValidView = False
        ElseIf cboAssessment.SelectedValue <> -9999 Then
            If cboTrial.SelectedValue = -9999 Then
                uMsgE(" Select Single Assessment")
                cboTrial.Focus()
                isValidView = False
            Else
                isValidView = True
            End If
        Else
            isValidView = True
        End If
    End Function

    ''' <summary>
    ''' Val returns 0 for empty or non-numeric text, so a blank working-days box fails here as well
    ''' as zero or negative values.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If Val(txtMaxMark.Text) <= 0 Then
            uMsgE("Enter Total No. of Working Days")
            txtMaxMark.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as one row passes the filled-row test (admission number, days and
    ''' percentage present); isImport = 1 only changes the wording of the failure message for
    ''' export.
    ''' </summary>
    Private Function isValidAttendanceEntry(Optional ByRef isImport As Integer = 0) As Boolean
        With dgvAttendance
            For row As Integer = 0 To .Rows.Count - 1
                ' VB's And evaluates every operand here; the same test is repeated in isValidMark
                ' and, with IsNot Nothing for the admission number, in saveAttendanceDet.
                If Not String.IsNullOrWhiteSpace(.Rows(row).Cells(cxAdmissionNo).Value) And Not IsDBNull(.Rows(row).Cells(cxNoofDays).Value) And
                 Not IsNothing(IsDBNull(.Rows(row).Cells(cxNoofDays).Value)) And Not IsDBNull(.Rows(row).Cells(cxAttPercentage).Value) And
                 Not IsNothing(.Rows(row).Cells(cxAttPercentage).Value) Then
                    Return True
                End If
            Next
            If isImport = 1 Then
                uMsgE("No data to export")
            Else
                uMsgE("No data to save")
            End If
            btnSave.Focus()
            Return False
        End With
    End Function

    ''' <summary>
    ''' Loads the students of the chosen course and division, then the stored attendance for the
    ''' chosen term and trial, sets attendanceId and the working days from the stored master row,
    ''' and hands the student list to fillGrid.
    ''' </summary>
    Private Sub view()
        ' Only ClassNo, AdmissionNo and Name from this query are used by fillGrid; the empty-text
        ' columns give the table the same shape as the attendance query.
        strQry = "SELECT ClassNo, AdmissionNo, Name,'' AS NoofDays,'' AS AttPercentage,'' AS AttendanceDetId,  '' AS AttendanceId,'' AS MaxDays,'' AS TermId,Students.DivisionID FROM Students " +
                " WHERE Students.CourseID=" & cboCourse.SelectedValue &
                " And Students.DivisionID=" & cboDivision.SelectedValue

        ' When the checkbox is ticked, the list keeps only students whose TerminationStatus is
        ' False.
        If chkAvoidStudents.Checked Then
            strQry += " And TerminationStatus=" & False
        End If
        If chkAvoidStudents.Checked Then
            strQry += " AND TerminationStatus=" & False
        End If

        ' The grid order, and therefore the export order, comes from this sort.
        strQry += " ORDER BY ClassNo,AdmissionNoActual,Name "

        dtAttendance = New DataTable
        dtAttendance = getDataTable(strQry, conSchool, Nothing)

        ' A trial of -9999 reads master rows whose TrialId is Null, which is exactly what
        ' saveAttendanceMaster writes in that case; otherwise only master rows of the chosen trial
        ' are read. The Access CSTR/IIF/ISNULL expression turns a null percentage into empty text.
        If cboTrial.SelectedValue = -9999 Then

            strQry = "SELECT ClassNo, Students.AdmissionNo, Name, NoofDays, AttendanceDetId,USAAttendanceMaster.AttendanceId,MaxDays,
                        CSTR(IIF(ISNULL(USAAttendanceDet.AttPercentage),"""",USAAttendanceDet.AttPercentage)) AS AttPercentage,TermId,Students.DivisionID
                        FROM USAAttendanceMaster RIGHT JOIN (Students LEFT JOIN USAAttendanceDet ON Students.AdmissionNo = USAAttendanceDet.AdmissionNo) ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId 
                        WHERE ((USAAttendanceMaster.TrialId) Is Null)" + " AND Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" &
                        cboDivision.SelectedValue & "AND TermId=" & cboTerm.SelectedValue
        Else
            strQry = "SELECT ClassNo, Students.AdmissionNo, Name, NoofDays, AttendanceDetId,USAAttendanceMaster.AttendanceId,MaxDays,
                        CSTR(IIF(ISNULL(USAAttendanceDet.AttPercentage),"""",USAAttendanceDet.AttPercentage)) AS AttPercentage,TermId,Students.DivisionID, USAAttendanceMaster.TrialId
                        FROM USAAttendanceMaster RIGHT JOIN (Students LEFT JOIN USAAttendanceDet ON Students.AdmissionNo = USAAttendanceDet.AdmissionNo) ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId 
                        WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" & cboDivision.SelectedValue & "AND TermId=" & cboTerm.SelectedValue & " AND ((USAAttendanceMaster.TrialId)=" & cboTrial.SelectedValue & ")"
        End If
        dtTemp = New DataTable
        dtTemp = getDataTable(strQry, conSchool, Nothing)
        ' With no students the grid is reset and the user is told; attendanceId stays -1 so Delete
        ' is refused.
        If dtAttendance.Rows.Count > 0 Then
            Dim termId As Long = cboTerm.SelectedValue
            Dim divisionID As Long = cboDivision.SelectedValue
            ' The first stored row for this term and division supplies the master id and its
            ' working days; all rows of one master share these values.
            Dim drr As DataRow() = dtTemp.Select("TermId=" & termId & " AND DivisionID=" & divisionID)
            'get AttendanceId
            If drr.Length > 0 Then
                If IsDBNull(drr(0)("AttendanceId")) Then
                    attendanceId = -1
                Else
                    attendanceId = drr(0)("AttendanceId")
                End If
                'Get Total No. of working days
                If Not IsDBNull(drr(0)("MaxDays")) Then
                    ' MaxDays is shown with a fraction only when it is .5. Example: "12.5" splits
                    ' into "12" and "5", so 12.5 is shown; "12.3" shows 12; "12" has no dot and is
                    ' shown as is.
                    Dim stringArray As String() = Split(drr(0)("MaxDays"), ".")
                    If stringArray.Length > 0 And stringArray.Length = 2 Then
                        If stringArray(1) = 5 Then
                            txtMaxMark.Text = drr(0)("MaxDays")
                        Else
                            txtMaxMark.Text = stringArray(0)
                        End If
                    Else
                        txtMaxMark.Text = drr(0)("MaxDays")
                    End If
                Else
                    txtMaxMark.Text = ""
                End If
            Else
                attendanceId = -1
            End If
            ' fillGrid reads attendanceId, so it must be set above before this call.
            fillGrid(dtAttendance)
        Else
            attendanceId = -1
            initGrid()
            uMsgE("No data for specified condition")
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Writes one grid row per student, matched against dtTemp for stored days and percentage, then
    ''' unlocks the days column and colours it apart from the read-only columns.
    ''' </summary>
    Private Sub fillGrid(dtGrid As DataTable)
        'set value to grid
        Dim termId As Long = cboTerm.SelectedValue
        Dim divisionID As Long = cboDivision.SelectedValue
        With dgvAttendance
            .Rows.Clear()
            ' Padding rows are added first and extra rows only when the class is larger than the
            ' minimum; rows past the student count stay blank.
            .Rows.Add(cnstGridMinRows)
            For rowIndex = 0 To dtGrid.Rows.Count - 1
                If rowIndex >= .Rows.Count Then
                    .Rows.Add()
                End If
                .Rows(rowIndex).Cells(cxClassNo).Value = dtGrid.Rows(rowIndex)("ClassNo").ToString
                .Rows(rowIndex).Cells(cxName).Value = dtGrid.Rows(rowIndex)("Name").ToString
                .Rows(rowIndex).Cells(cxAdmissionNo).Value = dtGrid.Rows(rowIndex)("AdmissionNo")
                ' Matches on term, master id, division and admission number, so a stored row from
                ' another master or division is never shown.
                Dim drr As DataRow() = dtTemp.Select("TermId=" & termId & " And AttendanceId=" & attendanceId & " AND DivisionId=" & divisionID & " AND AdmissionNo=" & dtGrid.Rows(rowIndex)("AdmissionNo"))
                If drr.Length > 0 Then
                    ' A cell id of -1 tells saveAttendanceDet there is no stored detail row to
                    ' delete when the row is left empty.
                    If IsDBNull(drr(0)("AttendanceDetId")) Then
                        .Rows(rowIndex).Cells(cxAttendanceDetId).Value = -1
                    Else
                        .Rows(rowIndex).Cells(cxAttendanceDetId).Value = drr(0)("AttendanceDetId")
                    End If
                    ' Same .5 rule as MaxDays in view: "8.5" stays, "8.0" shows as 8.
                    If Not IsDBNull(drr(0)("NoofDays")) Then
                        Dim stringArray As String() = Split(drr(0)("NoofDays"), ".")
                        If stringArray.Length > 0 And stringArray.Length = 2 Then
                            If stringArray(1) = 5 Then
                                .Rows(rowIndex).Cells(cxNoofDays).Value = drr(0)("NoofDays")
                            Else
                                .Rows(rowIndex).Cells(cxNoofDays).Value = stringArray(0)
                            End If
                        Else
                            .Rows(rowIndex).Cells(cxNoofDays).Value = drr(0)("NoofDays")
                        End If
                    Else
                        ' A stored DBNull is copied as is; the save test rejects DBNull days, so
                        ' such a row is not re-saved.
                        .Rows(rowIndex).Cells(cxNoofDays).Value = drr(0)("NoofDays")
                    End If
                    .Rows(rowIndex).Cells(cxAttPercentage).Value = drr(0)("AttPercentage").ToString
                Else
                    ' Students with no stored row start blank with id -1.
                    .Rows(rowIndex).Cells(cxAttendanceDetId).Value = -1
                    .Rows(rowIndex).Cells(cxNoofDays).Value = Nothing
                    .Rows(rowIndex).Cells(cxAttPercentage).Value = Nothing
                End If
            Next rowIndex
            .Columns(cxNoofDays).ReadOnly = False

            'set color
            For rowIndex = 0 To .Rows.Count - 1
                If rowIndex Mod 2 = 0 Then
                    For columnIndex = 0 To .Columns.Count - 1
                        If columnIndex = cxNoofDays Then
                            .Rows(rowIndex).Cells(columnIndex).Style.BackColor = Color.FromArgb(251, 240, 230)
                        Else
                            .Rows(rowIndex).Cells(columnIndex).Style.BackColor = Color.White
                        End If
                    Next columnIndex
                Else
                    For columnIndex = 0 To .Columns.Count - 1
                        If columnIndex = cxNoofDays Then
                            .Rows(rowIndex).Cells(columnIndex).Style.BackColor = Color.FromArgb(251, 240, 230)
                        Else
                            .Rows(rowIndex).Cells(columnIndex).Style.BackColor = Color.FromArgb(234, 239, 238)
                        End If
                    Next columnIndex
                End If
            Next rowIndex
            .ClearSelection()
            ' Rows(0) always exists because the padding rows were added above; this puts the user
            ' on the first days cell.
            .Rows(0).Cells(cxNoofDays).Selected = True
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' The master must be written first: a new master gets its id in saveAttendanceMaster, and
    ''' saveDetails writes that id into every detail row.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        saveAttendanceMaster(tranObj)
        saveAttendanceDet(tranObj)
    End Sub

    ''' <summary>
    ''' Inserts a new USAAttendanceMaster row when attendanceId is -1 (taking an id from getNewId),
    ''' otherwise updates the existing row by its id; division, working days, term and trial are
    ''' written either way.
    ''' </summary>
    Private Sub saveAttendanceMaster(ByVal tranObj As OleDbTransaction)
        ht = New Hashtable
        ht.Add("DivisionId", cboDivision.SelectedValue)
        ht.Add("MaxDays", Val(txtMaxMark.Text))
        ht.Add("TermId", cboTerm.SelectedValue)
        ' A trial of -9999 is stored as DBNull TrialId, which view and saveDetails query back with
        ' Is Null.
        If cboTrial.SelectedValue = -9999 Then
            ht.Add("TrialId", DBNull.Value)
        Else
            ht.Add("TrialId", cboTrial.SelectedValue)
        End If
        If attendanceId = -1 Then
            attendanceId = getNewId("AttendanceId", "USAAttendanceMaster", conSchool, tranObj)
            ht.Add("AttendanceId", attendanceId)
            saveRecords("USAAttendanceMaster", ht, "", conSchool, tranObj)
        Else
            saveRecords("USAAttendanceMaster", ht, "AttendanceId=" & attendanceId, conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' For each grid row: a filled row is inserted or updated; a row with an admission number but
    ''' no days or percentage deletes its stored detail row if it has one (id not -1). Padding rows
    ''' have no admission number and are skipped.
    ''' </summary>
    Private Sub saveAttendanceDet(ByVal tranObj As OleDbTransaction)
        With dgvAttendance
            For row = 0 To .Rows.Count - 1
                If .Rows(row).Cells(cxAdmissionNo).Value IsNot Nothing And Not IsDBNull(.Rows(row).Cells(cxNoofDays).Value) _
                And Not IsNothing(IsDBNull(.Rows(row).Cells(cxNoofDays).Value)) And Not IsDBNull(.Rows(row).Cells(cxAttPercentage).Value) _
                And Not IsNothing(.Rows(row).Cells(cxAttPercentage).Value) Then
                    saveDetails(row, tranObj)
                Else
                    If .Rows(row).Cells(cxAdmissionNo).Value IsNot Nothing And
                        .Rows(row).Cells(cxAttendanceDetId).Value <> -1 Then
                        deleteRecords("USAAttendanceDet", "AttendanceDetId=" & .Rows(row).Cells(cxAttendanceDetId).Value, conSchool, tranObj)
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes one student's detail row: looks up an existing USAAttendanceDet row for this
    ''' division, term, student, master and trial, then updates it by id, or inserts with a new id
    ''' from getNewId when none is found.
    ''' </summary>
    Private Sub saveDetails(rowIndex As Integer, tranObj As OleDbTransaction)
        Dim sqlString As String = ""
        Dim attendanceDetId As Integer = -1
        Dim attPercentage As Decimal
        Dim cmd As New OleDbCommand
        With dgvAttendance
            ht = New Hashtable
            ht.Add("AttendanceId", attendanceId)
            ht.Add("AdmissionNo", .Rows(rowIndex).Cells(cxAdmissionNo).Value)
            ht.Add("NoofDays", Val(.Rows(rowIndex).Cells(cxNoofDays).Value))
            ' The percentage cell was just recomputed by isValidMark, so it reflects the current
            ' working days.
            attPercentage = .Rows(rowIndex).Cells(cxAttPercentage).Value
            attPercentage = getOneDecimals(attPercentage)
            ht.Add("AttPercentage", attPercentage)
            If cboTrial.SelectedValue = -9999 Then      'Total value
                ' The first selected column is AttendanceDetId, so ExecuteScalar returns that id,
                ' or Nothing when no row matches and attendanceDetId stays -1.
                sqlString = "SELECT USAAttendanceDet.AttendanceDetId, USAAttendanceMaster.DivisionId, USAAttendanceMaster.TermId, USAAttendanceDet.AdmissionNo, USAAttendanceMaster.AttendanceId
                                FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId
                                WHERE (((USAAttendanceMaster.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAAttendanceMaster.TermId)=" & cboTerm.SelectedValue & ")" &
                                " AND ((USAAttendanceDet.AdmissionNo)=" & .Rows(rowIndex).Cells(cxAdmissionNo).Value & ") AND ((USAAttendanceMaster.AttendanceId)=" & attendanceId & ") AND ((USAAttendanceMaster.TrialId) Is Null))"
                cmd = New OleDbCommand(sqlString, conSchool, tranObj)
                If Not cmd.ExecuteScalar Is Nothing Then
                    attendanceDetId = cmd.ExecuteScalar
                End If
                ' Inserting adds the new id to the map; an update keeps the map without it and
                ' selects the row by the id found.
                If attendanceDetId = -1 Then
                    ht.Add("AttendanceDetId", getNewId("AttendanceDetId", "USAAttendanceDet", conSchool, tranObj))
                    saveRecords("USAAttendanceDet", ht, "", conSchool, tranObj)
                Else
                    saveRecords("USAAttendanceDet", ht, "AttendanceDetId=" & attendanceDetId, conSchool, tranObj)
                End If
            Else
                ' Same lookup as above but keyed on the chosen TrialId instead of a Null TrialId.
                sqlString = "SELECT USAAttendanceDet.AttendanceDetId, USAAttendanceMaster.DivisionId, USAAttendanceMaster.TermId, USAAttendanceDet.AdmissionNo, USAAttendanceMaster.AttendanceId
                                FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId
                                WHERE (((USAAttendanceMaster.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAAttendanceMaster.TermId)=" & cboTerm.SelectedValue & ")" &
                                " AND ((USAAttendanceDet.AdmissionNo)=" & .Rows(rowIndex).Cells(cxAdmissionNo).Value & ") AND ((USAAttendanceMaster.AttendanceId)=" & attendanceId & ") AND ((USAAttendanceMaster.TrialId)=" & cboTrial.SelectedValue & "))"
                cmd = New OleDbCommand(sqlString, conSchool, tranObj)
                If Not cmd.ExecuteScalar Is Nothing Then
                    attendanceDetId = cmd.ExecuteScalar
                End If
                If attendanceDetId = -1 Then
                    ht.Add("AttendanceDetId", getNewId("AttendanceDetId", "USAAttendanceDet", conSchool, tranObj))
                    saveRecords("USAAttendanceDet", ht, "", conSchool, tranObj)
                Else
                    saveRecords("USAAttendanceDet", ht, "AttendanceDetId=" & attendanceDetId, conSchool, tranObj)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Delete needs a master row known from View or from a save in this session.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If attendanceId = -1 Then
            uMsgE(" No data is saved to delete")
            btnView.Focus()
            isValidDelete = False
        Else
            isValidDelete = True
        End If
    End Function

    ''' <summary>
    ''' Detail rows go first so no USAAttendanceDet row is left pointing at a master row already
    ''' removed, even within the transaction.
    ''' </summary>
    Private Sub delete(tranObj As OleDbTransaction)
        deleteRecords("USAAttendanceDet", "AttendanceId=" & attendanceId, conSchool, tranObj)
        deleteRecords("USAAttendanceMaster", "AttendanceId=" & attendanceId, conSchool, tranObj)
    End Sub

    ''' <summary>
    ''' Before saving, recomputes every filled row's percentage from its days and the working-days
    ''' box. Example: 18 of 20 days gives 90; 7 of 12 gives 58.33..., which is passed through
    ''' getOneDecimals. The first row whose days exceed the working days is cleared and stops the
    ''' save.
    ''' </summary>
    Private Function isValidMark() As Boolean
        Dim valid As Boolean = True
        With dgvAttendance
            For rowIndex As Integer = 0 To .Rows.Count - 1
                If Not String.IsNullOrWhiteSpace(.Rows(rowIndex).Cells(cxAdmissionNo).Value) And Not IsDBNull(.Rows(rowIndex).Cells(cxNoofDays).Value) _
                    And Not IsNothing(IsDBNull(.Rows(rowIndex).Cells(cxNoofDays).Value)) And Not IsDBNull(.Rows(rowIndex).Cells(cxAttPercentage).Value) _
                    And Not IsNothing(.Rows(rowIndex).Cells(cxAttPercentage).Value) Then

                    Dim attPercentage As Decimal = Nothing
                    ' This catches rows entered before the working-days box was lowered, which the
                    ' per-keystroke check did not see.
                    If Val(.Rows(rowIndex).Cells(cxNoofDays).Value) <= Val(txtMaxMark.Text) Then
                        attPercentage = (Val(.Rows(rowIndex).Cells(cxNoofDays).Value) / Val(txtMaxMark.Text)) * 100
                        attPercentage = getOneDecimals(attPercentage)
                        .Rows(rowIndex).Cells(cxAttPercentage).Value = getOneDecimals(attPercentage)
                        valid = True
                    Else
                        uMsgE("Check Total No. of Working Days")
                        .Rows(rowIndex).Cells(cxNoofDays).Value = Nothing
                        .Rows(rowIndex).Cells(cxAttPercentage).Value = Nothing
                        ' Selecting the cleared cell points the user at the row to fix.
                        .Rows(rowIndex).Cells(cxNoofDays).Selected = True
                        Return False
                    End If
                End If
            Next rowIndex
        End With
        Return valid
    End Function

    ''' <summary>
    ''' Writes one value into a cell or block on the sheet with the given font, alignment and
    ''' wrapping. The rowNum and colNum strings are in fact full cell addresses such as "A1" and
    ''' "D1".
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet,
                               ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer,
                                ByVal HAlign As Integer, ByVal val As String, ByVal wrap As Boolean, Optional ByVal italics As Boolean = False)
        ' The two addresses are joined with a colon into one range, e.g. "A1:D1".
        Dim rng As Microsoft.Office.Interop.Excel.Range = xlsheet.Range(rowNum + ":" + colNum)
        If merge Then rng.Merge()
        If bold Then
            rng.Font.Bold = True
        End If
        If italics Then
            rng.Font.Italic = True
        End If
        rng.Font.Size = fontSize
        ' HAlign 0 centres, 1 aligns left, any other value aligns right.
        If HAlign = 0 Then
            rng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        ElseIf HAlign = 1 Then
            rng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        Else
            rng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
        End If
        rng.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ' Nothing is written as empty text so the cell is cleared rather than left unchanged.
        If val Is Nothing Then
            rng.Value = ""
        Else
            rng.Value = val
        End If
        If wrap Then rng.WrapText = True
    End Sub

    ''' <summary>
    ''' Builds a report sheet from the grid: school and year titles in rows 1-2, course, division,
    ''' working days and term in rows 3-4, the trial in row 5 when one is chosen, a blank merged
    ''' row, a five-row-tall header block, then one row per student. Example: with a trial, the
    ''' blank row is 6, the header 7-11 and data starts at 12; without one, the blank row is 5, the
    ''' header 6-10 and data starts at 11.
    ''' </summary>
    Private Sub export()
        Dim rowCount As Integer = 0
        Dim misValue As Object = System.Reflection.Missing.Value
        Dim xlsheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim obj As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        ' Starts Excel through COM, so Excel must be installed.
        appXL = CreateObject("Excel.Application")
        Try
        wbXl = appXL.Workbooks.Add
        With wbXl.Worksheets
            'Add Dummy Sheet
            obj = .Add(.Item(1), misValue, misValue, misValue)
            xlsheet = .Add(.Item(1))
        End With
        xlsheet.Cells.Font.Name = "Cambria"
        xlsheet.Columns.WrapText = True
        Dim folder As String = My.Application.Info.DirectoryPath
        Dim xlRowCount As Long = 1
        Dim xlRangeStart As Long = 3
        setCellValues(xlsheet, "A" + xlRowCount.ToString, "D" + xlRowCount.ToString, True, True, 13, 0, gSchoolFirstName + " " + gSchoolSecondName, True)
        setCellValues(xlsheet, "A" + (xlRowCount + 1).ToString, "D" + (xlRowCount + 1).ToString, True, True, 13, 0, gAcademicYearDesc, True)
        setCellValues(xlsheet, "A" + xlRangeStart.ToString, "B" + xlRangeStart.ToString, True, True, 12, 1, "Course : " + cboCourse.Text, True)
        setCellValues(xlsheet, "C" + xlRangeStart.ToString, "D" + xlRangeStart.ToString, True, True, 12, 2, "Division : " + cboDivision.Text, True)
        setCellValues(xlsheet, "A" + (xlRangeStart + 1).ToString, "B" + (xlRangeStart + 1).ToString, True, True, 12, 1, "Total Working days : " + txtMaxMark.Text, True)
        setCellValues(xlsheet, "C" + (xlRangeStart + 1).ToString, "D" + (xlRangeStart + 1).ToString, True, True, 12, 2, "Term : " + cboTerm.Text, True)

        ' Widths for columns A to D, starting at column 1.
        xlSetColumnWidth(xlsheet, 1, {10, 48.29, 13.71, 14.43})
        xlRowCount = 5          'Dynamic after above printing
        If cboTrial.SelectedValue <> -9999 Then
            setCellValues(xlsheet, "C" + xlRowCount.ToString, "D" + xlRowCount.ToString, True, True, 12, 2, "Assessment : " + cboTrial.Text, True)
            xlRowCount += 1
        End If
        setCellValues(xlsheet, "A" + xlRowCount.ToString, "D" + xlRowCount.ToString, True, True, 12, 0, "", True)
        xlRowCount += 1
        xlRangeStart = xlRowCount
        ' Each header cell spans five merged rows, from xlRowCount to xlRowCount+4; the leading
        ' apostrophe on "'Days Present" is Excel's prefix for literal text.
        setCellValues(xlsheet, "A" + (xlRowCount + 4).ToString, "A" + xlRowCount.ToString, True, True, 11, 0, "Class No.", True)
        setCellValues(xlsheet, "B" + (xlRowCount + 4).ToString, "B" + xlRowCount.ToString, True, True, 11, 1, "Name", True)
        setCellValues(xlsheet, "C" + (xlRowCount + 4).ToString, "C" + xlRowCount.ToString, True, True, 11, 0, "'Days Present", True)
        setCellValues(xlsheet, "D" + (xlRowCount + 4).ToString, "D" + xlRowCount.ToString, True, True, 11, 0, "Percentage", True)
        xlRowCount += 5
        ' Rows are written at xlRowCount + grid index, which stays gap-free only because fillGrid
        ' fills students from row 0 and the padding rows after them have no admission number.
        For i = 0 To dgvAttendance.Rows.Count - 1
            If dgvAttendance.Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                rowCount += 1
                setCellValues(xlsheet, "A" + (xlRowCount + i).ToString, "A" + (xlRowCount + i).ToString, False, False, 11, 0, dgvAttendance.Rows(i).Cells(cxClassNo).Value.ToString, True)
                setCellValues(xlsheet, "B" + (xlRowCount + i).ToString, "B" + (xlRowCount + i).ToString, False, False, 11, 1, dgvAttendance.Rows(i).Cells(cxName).Value.ToString, True)
                ' A student with no days gets only class number and name; the days and percentage
                ' cells stay empty.
                If dgvAttendance.Rows(i).Cells(cxNoofDays).Value IsNot Nothing Then
                    setCellValues(xlsheet, "C" + (xlRowCount + i).ToString, "C" + (xlRowCount + i).ToString, False, False, 11, 0, dgvAttendance.Rows(i).Cells(cxNoofDays).Value.ToString, True)
                    setCellValues(xlsheet, "D" + (xlRowCount + i).ToString, "D" + (xlRowCount + i).ToString, False, False, 11, 0, dgvAttendance.Rows(i).Cells(cxAttPercentage).Value.ToString, True)
                End If
            End If
        Next i
        ' Borders cover the header block and the data rows: from xlRangeStart to the last written
        ' student row, across columns 1 to 4.
        xlDrawLines(xlsheet, xlRangeStart, xlRowCount + rowCount - 1, 1, 4, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        xlSave(appXL, wbXl, xlsheet, False, "Print Preview", False)
        Finally
        ' Runs even when writing fails, so Excel objects are released either way.
        clearExcelObjects(appXL, wbXl, xlsheet, obj, misValue)
        End Try
    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Button rights are set here and again in refreshForm; any failure during start-up is reported
    ''' through errorTrap and the cursor is restored.
    ''' </summary>
    Private Sub frmAttendance_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            init()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            cboCourse.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Binding a combo's data raises SelectedIndexChanged too; checking the active control's name
    ''' means only a change the user made in this combo starts the cascade. A course change refills
    ''' every dependent combo and clears the grid and working days.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        fillDivision()
                        fillTerm()
                        fillAssessment()
                        fillTrial()
                        initGrid()
                        uTxtClear(txtMaxMark)
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' A division change does not affect terms, so only assessments and trials are refilled, and
    ''' the grid is cleared.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    If cboDivision.SelectedValue <> Nothing Then
                        initGrid()
                        fillAssessment()
                        fillTrial()
                        cboDivision.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' A term change refills assessments and trials, clears the grid and the working days, and
    ''' marks the form as changed.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        fillAssessment()
                        fillTrial()
                        initGrid()
                        valueChanged = True
                        uTxtClear(txtMaxMark)
                        cboTerm.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Only the trial list depends on the assessment choice, so only it is refilled here.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        fillTrial()
                        initGrid()
                        uTxtClear(txtMaxMark)
                        valueChanged = True
                        cboAssessment.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' A new trial means different stored attendance, so the grid and working days are cleared
    ''' until the next View.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> Nothing Then
                        initGrid()
                        valueChanged = True
                        uTxtClear(txtMaxMark)
                        cboTrial.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Key filtering for the working-days box is done by decimalTextBox with the same arguments as
    ''' the grid's days cell.
    ''' </summary>
    Private Sub txtMaxMark_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxMark.KeyPress
        decimalTextBox(sender, False, e, 1, False)
    End Sub

    ''' <summary>
    ''' Keeps only whole numbers or a .5 fraction. Example: "12.3" becomes "12.", "12.5" stays,
    ''' "12." stays while the user types, and "12" stays; any edit marks the form as changed.
    ''' </summary>
    Private Sub txtMaxMark_TextChanged(sender As Object, e As EventArgs) Handles txtMaxMark.TextChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "txtMaxMark" Then
                    Dim stringArray As String() = Split(txtMaxMark.Text, ".")
                    If stringArray.Length > 0 And stringArray.Length = 2 Then
                        If stringArray(1) <> Nothing Then
                            If stringArray(1) = 5 Then
                                txtMaxMark.Text = txtMaxMark.Text
                            Else
                                txtMaxMark.Text = stringArray(0) + "."
                            End If
                        Else
                            txtMaxMark.Text = stringArray(0) + "."
                        End If
                    Else
                        txtMaxMark.Text = stringArray(0)
                    End If
                    valueChanged = True
                    ' Assigning Text moves the caret to the start, so it is put back at the end
                    ' for continued typing.
                    txtMaxMark.SelectionStart = txtMaxMark.TextLength
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Changing the filter makes the loaded student list out of date, so the grid is cleared until
    ''' the next View.
    ''' </summary>
    Private Sub chkAvoidStudents_CheckedChanged(sender As Object, e As EventArgs) Handles chkAvoidStudents.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "chkAvoidStudents" Then
                    initGrid()
                    chkAvoidStudents.Focus()
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The grid rows are cleared before view reloads them; the change flag is reset because the
    ''' grid now matches stored data.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                With dgvAttendance
                    .Rows.Clear()
                    view()
                    flagView = 1
                    valueChanged = False
                End With
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Export is allowed only after a View, with at least one filled row, no unsaved edits and a
    ''' positive working-days value, so the sheet matches what is stored.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            If flagView = 1 Then
                If isValidAttendanceEntry(1) Then
                    If valueChanged = False Then
                        If isValidSave() Then
                            export()
                        End If
                    Else
                        uMsgE("Save changes you have made")
                        btnSave.Focus()
                    End If
                End If
            Else
                uMsgE("No data to export")
                btnSave.Focus()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Validation runs in order (selection, working days, at least one filled row, days not above
    ''' working days) before a transaction is opened; save runs in that one transaction.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim tranObj As OleDb.OleDbTransaction
        ' saveAttendanceMaster may assign a new id inside the transaction; on rollback that row no
        ' longer exists, so the earlier id is restored.
        Dim prevAttendanceId As Long = attendanceId
        Dim tranBegun As Boolean = False
        Try
            If isValidView() Then
                If isValidSave() Then
                    If isValidAttendanceEntry() Then
                        If isValidMark() Then
                            ' tranBegun tells the Catch block whether there is a transaction to
                            ' roll back.
                            tranObj = conSchool.BeginTransaction
                            tranBegun = True
                            save(tranObj)
                            tranObj.Commit()
                            tranBegun = False
                            valueChanged = False
                            uMsgI("Saved Successfully")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If tranBegun Then tranObj.Rollback()
            If tranBegun Then attendanceId = prevAttendanceId
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Removes the master and all detail rows for the loaded master id after the user confirms,
    ''' then clears the entry area while keeping the combos.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim tranBegun As Boolean = False
        Try
            If isValidView() Then
                If isValidDelete() Then
                    If uMsgBoxDelete(cnstFormCaption, "'Attendance of Div:" + cboDivision.Text + "'") Then
                        tranObj = conSchool.BeginTransaction
                        tranBegun = True
                        delete(tranObj)
                        tranObj.Commit()
                        tranBegun = False
                        ' After the commit, refreshOnDelete sets attendanceId to -1, so a second
                        ' Delete is refused.
                        refreshOnDelete()
                        uMsgI("Deleted Succesfully")
                        txtMaxMark.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            If tranBegun Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' With unsaved edits the user can save first (Yes), discard (No) or stay (Cancel); Yes runs
    ''' the Save button's handler, then refreshes regardless of its outcome.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            If valueChanged Then
                Dim option_1 As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If (option_1 = Windows.Forms.DialogResult.Yes) Then
                    btnSave.PerformClick()
                    refreshForm()
                    cboCourse.Focus()
                ElseIf (option_1 = Windows.Forms.DialogResult.No) Then
                    refreshForm()
                    cboCourse.Focus()
                End If
            Else
                refreshForm()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Me.Close raises FormClosing; after a successful save valueChanged is False there, so no
    ''' second prompt appears.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            If valueChanged Then
                Dim option_1 As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If (option_1 = Windows.Forms.DialogResult.Yes) Then
                    btnSave.PerformClick()
                    Me.Close()
                ElseIf (option_1 = Windows.Forms.DialogResult.No) Then
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus along the entry order: course, division, term, assessment, trial, working
    ''' days, checkbox, View, then Save.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                txtMaxMark.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub txtMaxMark_KeyDown(sender As Object, e As KeyEventArgs) Handles txtMaxMark.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                chkAvoidStudents.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub chkAvoidStudents_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAvoidStudents.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub btnView_KeyDown(sender As Object, e As KeyEventArgs) Handles btnView.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Yes saves and lets the form close; Cancel keeps it open.
    ''' </summary>
    Private Sub frmAttendance_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If valueChanged Then
                Dim option_1 As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If (option_1 = Windows.Forms.DialogResult.Yes) Then
                    btnSave.PerformClick()
                ElseIf (option_1 = Windows.Forms.DialogResult.No) Then
                    e.Cancel = False
                ElseIf (option_1 = Windows.Forms.DialogResult.Cancel) Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Column 4 is the days column. The grid reuses one editing TextBox across cells, so handlers
    ''' are removed before being added; otherwise each edit would attach another copy and they would
    ''' run several times per keystroke.
    ''' </summary>
    Private Sub dgvAttendance_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvAttendance.EditingControlShowing
        Try
            If dgvAttendance.CurrentCell.ColumnIndex = 4 Then
                Dim editBox As TextBox = e.Control
                RemoveHandler editBox.KeyPress, AddressOf dgvTxbxMaxMark_Decimal
                RemoveHandler editBox.TextChanged, AddressOf dgvTxbxMaxMark_CheckMaxMark
                RemoveHandler editBox.Leave, AddressOf dgvTxbxMaxMark_CheckDot
                editBox.ReadOnly = False
                AddHandler editBox.KeyPress, AddressOf dgvTxbxMaxMark_Decimal
                AddHandler editBox.TextChanged, AddressOf dgvTxbxMaxMark_CheckMaxMark
                AddHandler editBox.Leave, AddressOf dgvTxbxMaxMark_CheckDot
                ' Five characters leave room for values such as "123.5".
                editBox.MaxLength = 5
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Key filtering for the grid days cell, with the same arguments as the working-days box.
    ''' </summary>
    Private Sub dgvTxbxMaxMark_Decimal(sender As Object, e As KeyPressEventArgs)
        decimalTextBox(sender, False, e, 1, False)
    End Sub

    ''' <summary>
    ''' Recomputes the row's percentage on every keystroke in a days cell and applies the same .5
    ''' rule as the working-days box. Example: with 20 working days, "15" gives 75, "15.5" gives
    ''' 77.5, and "15.3" is cut to "15." and gives 75.
    ''' </summary>
    Private Sub dgvTxbxMaxMark_CheckMaxMark(sender As Object, e As EventArgs)
        Try
            Dim strPercent As String
            Dim txtBoxText As String = sender.text
            ' Empty text compares equal to Nothing in VB, so clearing the cell also clears the
            ' percentage.
            If txtBoxText = Nothing Then
                dgvAttendance.CurrentRow.Cells(cxAttPercentage).Value = Nothing
            ElseIf txtBoxText = "." Then
                dgvAttendance.CurrentRow.Cells(cxAttPercentage).Value = Nothing
            ElseIf txtBoxText = 0 Then
                strPercent = 0
                dgvAttendance.CurrentRow.Cells(cxAttPercentage).Value = strPercent
            Else
                Dim stringArray As String() = Split(txtBoxText, ".")
                If stringArray.Length > 0 And stringArray.Length = 2 Then
                    If stringArray(1) <> Nothing Then
                        If stringArray(1) = 5 Then
                            sender.Text = txtBoxText
                        Else
                            sender.Text = stringArray(0) + "."
                        End If
                    Else
                        sender.Text = stringArray(0) + "."
                    End If
                Else
                    sender.Text = stringArray(0)
                End If
                sender.SelectionStart = sender.TextLength
                ' Val ignores a trailing dot, so "15." counts as 15.
                If Val(sender.text) <= Val(txtMaxMark.Text) Then
                    strPercent = (Val(sender.text) / Val(txtMaxMark.Text)) * 100
                    strPercent = getOneDecimals(strPercent)
                    dgvAttendance.CurrentRow.Cells(cxAttPercentage).Value = strPercent
                Else
                    ' Days above the working days are refused: the text is cleared and the cell
                    ' reselected.
                    uMsgE("Check Total No. of Working Days")
                    sender.text = ""
                    dgvAttendance.CurrentRow.Cells(cxNoofDays).Selected = True
                End If
            End If
            valueChanged = True
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' When the user leaves a cell holding only a dot, the value is cleared so no bare "." is kept
    ''' as days present.
    ''' </summary>
    Private Sub dgvTxbxMaxMark_CheckDot(sender As Object, e As EventArgs)
        Try
            If sender.text = "." Then
                dgvAttendance.CurrentCell.Value = ""
                dgvAttendance.CurrentRow.Cells(cxNoofDays).Value = Nothing
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Delete or Backspace on a days cell that is not being edited clears both days and percentage;
    ''' on save, that row's stored detail row is then deleted.
    ''' </summary>
    Private Sub dgvAttendance_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvAttendance.KeyDown
        Try
            If dgvAttendance.CurrentCell.ColumnIndex = 4 Then
                If e.KeyValue = Keys.Delete Then
                    dgvAttendance.CurrentRow.Cells(cxNoofDays).Value = Nothing
                    dgvAttendance.CurrentRow.Cells(cxAttPercentage).Value = Nothing
                    valueChanged = True
                ElseIf e.KeyValue = Keys.Back Then
                    dgvAttendance.CurrentRow.Cells(cxNoofDays).Value = Nothing
                    dgvAttendance.CurrentRow.Cells(cxAttPercentage).Value = Nothing
                    valueChanged = True
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

#End Region

End Class
