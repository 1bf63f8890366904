' Builds and fills the mark-entry grid for a sub-subject trial and looks up the ids and maximum
' mark that go with the current combo-box choices. getPartId reads the part's grade type and entry
' method. getMaxMark then uses those values to decide where the maximum mark comes from, or
' whether it is shown at all. initGrid/fillGrid and initgridMarkEntry/fillGridMarkEntry are two
' layouts of dgvTrialMarkEntry, each paired as "set up columns" then "load rows", and both end by
' highlighting row 0 with SetSelectionColor. The lookups share the form-level dt table and the id
' fields, so each caller must read a result before the next query overwrites dt. The dgvTxbx
' handlers keep the Attendance and Mark cells consistent while the user edits.
Imports System.Data.OleDb
Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills cboPart.Tag, gradeTypeId and entryMethod from the USACoursePart row of the selected
    ''' part; tranObj lets the query run inside a caller's open transaction.
    ''' </summary>
    Private Sub getPartId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        ' All three results are reset first, so when no row matches they stay at blank/-1/empty
        ' instead of keeping the previous part's values.
        cboPart.Tag = ""
        gradeTypeId = -1
        entryMethod = String.Empty
        Dim sqlStr As String = "Select PartId, gradeTypeId, entryMethod FROM USACoursePart WHERE CoursePartId=" & cboPart.SelectedValue
        dt = getDataTable(sqlStr, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            cboPart.Tag = dt.Rows(0).Item("PartId")
            gradeTypeId = dt.Rows(0).Item("GradeTypeId")
            entryMethod = dt.Rows(0).Item("EntryMethod")
        End If
    End Sub
    ''' <summary>
    ''' Sets the maximum-mark textbox for the current selections. The part id picks the source: the
    ''' first part takes MaxScore from the sub-subject trial. Another part with entry method "M"
    ''' takes the highest GradePoint of its grade type. Any other part hides the textbox and label.
    ''' </summary>
    Private Sub getMaxMark()
        ' Must run first, because both branches below depend on cboPart.Tag, gradeTypeId and
        ' entryMethod set here.
        getPartId()
        If cboPart.Tag <> Nothing Then
            Dim sqlStr As String
            If cboPart.Tag = gcnstPart1Id Then
                uVisibleControls(True, txtMaxMark, lblMaxMark)
                ' Matches one sub-subject trial row on all five selections: assessment, term,
                ' trial, course subject and sub-subject.
                sqlStr = "Select USACourseSubSubjectTrial.MaxScore, USACourseSubjectTrial.CourseSubjectAssessmentId, " & _
                        "USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId" & vbCrLf & _
                        "From USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" & vbCrLf & _
                        "WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND " & _
                        "((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND " & _
                        "((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & "))"
                dt = getDataTable(sqlStr, conSchool)
                If dt.Rows.Count > 0 Then
                    ' Only the first matching row's MaxScore is used; when nothing matches the
                    ' textbox is cleared rather than keeping an older value.
                    txtMaxMark.Text = dt.Rows(0)("MaxScore")
                Else
                    uTxtClear(txtMaxMark)
                End If
            Else
                If entryMethod = "M" Then
                    uVisibleControls(True, txtMaxMark, lblMaxMark)
                    ' MAX over a grade type returns a single row even when the grade type has no
                    ' grades, with NULL in it. That is why the check below also tests IsDBNull and
                    ' not just the row count.
                    sqlStr = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
                    dt = getDataTable(sqlStr, conSchool)
                    If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item(0)) Then
                        txtMaxMark.Text = dt.Rows(0).Item(0)
                    Else
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    uVisibleControls(False, txtMaxMark, lblMaxMark)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the CourseSubjectTrialId for the selected assessment, term and trial. When no row
    ''' matches, courseSubjectTrialId is left unchanged from its earlier value.
    ''' </summary>
    Private Sub getCourseSubjectTrialId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim sqlStr As String = "Select USACourseSubjectTrial.CourseSubjectTrialId From USACourseSubjectTrial" & _
                               " Where  USACourseSubjectTrial.CourseSubjectAssessmentId =" & cboAssessment.SelectedValue & _
                               " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & _
                               " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue
        ' With a pending OleDb transaction on the connection, commands must carry that
        ' transaction, so the overload that takes tranObj is used whenever one is supplied.
        If tranObj Is Nothing Then
            dt = getDataTable(sqlStr, conSchool)
        Else
            dt = getDataTable(sqlStr, conSchool, tranObj)
        End If
        If dt.Rows.Count > 0 Then
            courseSubjectTrialId = dt.Rows(0)("CourseSubjectTrialId")
        End If
    End Sub
    ''' <summary>
    ''' Same shape as getCourseSubjectTrialId, but joins to the sub-subject table and filters by
    ''' sub-subject. The course subject is not in this filter, unlike getMaxMark. When no row is
    ''' found, courseSubSubjectTrialId keeps its previous value.
    ''' </summary>
    Private Sub getCourseSubSubjectTrialId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim sqlStr As String = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId" & vbCrLf & _
                               "FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" & vbCrLf & _
                               "WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND " & _
                               "((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND " & _
                               "((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & "))"
        If tranObj Is Nothing Then
            dt = getDataTable(sqlStr, conSchool)
        Else
            dt = getDataTable(sqlStr, conSchool, tranObj)
        End If
        If dt.Rows.Count > 0 Then
            courseSubSubjectTrialId = dt.Rows(0)("CourseSubSubjectTrialId")
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch with ten text columns in the header order given below. The
    ''' column-index constants used later (cx...) must match this order.
    ''' </summary>
    Private Sub initGrid()
        dgvTrialMarkEntry.Rows.Clear()
        dgvTrialMarkEntry.Columns.Clear()
        uDgdfillHeader(dgvTrialMarkEntry, "TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance", "Mark", "Percentage", "GradeId", "Grade", "Description")
        uDgdSetColumnWidthAuto(dgvTrialMarkEntry, 0, 1.5, 0, 9, 2, 2, 2, 0, 2, 0)
        udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleLeft, 0, 2, 3)
        udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleCenter, 1, 4, 7, 8, 9, 5, 6)
        ' Sorting is turned off on every column, so a row's index stays tied to the order in which
        ' fillGrid placed the records.
        udgdColumnNotSortable(dgvTrialMarkEntry, 0, 2, 3, 1, 4, 7, 8, 9, 5, 6)
        udgdSetColumnBold(dgvTrialMarkEntry, "Microsoft Sans Serif", 9.75D, 4)
        With dgvTrialMarkEntry
            .Columns(cxTrialEntryDetId).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            ' Every column except Mark is locked at column level; Attendance is reopened by
            ' fillGrid once rows exist.
            .Columns(cxTrialEntryDetId).ReadOnly = True
            .Columns(cxClassNo).ReadOnly = True
            .Columns(cxAdmissionNo).ReadOnly = True
            .Columns(cxName).ReadOnly = True
            .Columns(cxPercentage).ReadOnly = True
            .Columns(cxGradeId).ReadOnly = True
            .Columns(cxGrade).ReadOnly = True
            .Columns(cxAttendance).ReadOnly = True
            .Columns(cxDescription).ReadOnly = True
        End With
        ' Adds the blank padding rows, so an empty layout still shows a full-height striped grid.
        initGridColor()
    End Sub
    ''' <summary>
    ''' Adds cnstGridMinRows empty rows and stripes them by setting each row's default back colour,
    ''' white on even indexes and the alternate colour on odd ones.
    ''' </summary>
    Private Sub initGridColor()
        Dim rowSizeCount As Integer
        With dgvTrialMarkEntry
            .Rows.Add(cnstGridMinRows)
            For rowSizeCount = 0 To .Rows.Count - 1
                If rowSizeCount Mod 2 = 0 Then
                    .Rows(rowSizeCount).DefaultCellStyle.BackColor = Color.White
                Else
                    .Rows(rowSizeCount).DefaultCellStyle.BackColor = Color.FromArgb(234, 239, 238)
                End If
            Next
            .ClearSelection()
            ' Clearing CurrentCell leaves no cell active, so no editor opens until the user picks
            ' a cell.
            .CurrentCell = Nothing
        End With

    End Sub
    ''' <summary>
    ''' Loads one record per grid row from dtGrid. Padding rows stay in place below the data, and a
    ''' row is added each time the data outnumbers the existing rows. For example, with
    ''' cnstGridMinRows at 20 and 25 records, rows 20 to 24 are added one by one in the loop.
    ''' </summary>
    Private Sub fillGrid(ByVal dtGrid As DataTable)
        ' flagDelete is 0 for the whole rebuild and only returns to 1 at the end, so anything that
        ' reads it can tell a fill is in progress.
        flagDelete = 0
        With dgvTrialMarkEntry
            .Rows.Clear()
            .Rows.Add(cnstGridMinRows)
            For iTrialMark = 0 To (dtGrid.Rows.Count - 1)
                If iTrialMark >= .Rows.Count Then
                    .Rows.Add()
                End If
                ' A blank entry id is written to the grid as -1L; any other value is copied as it
                ' is.
                If dtGrid.Rows(iTrialMark).Item("SubSubjectTrialEntryDetId") = "" Then
                    .Rows(iTrialMark).Cells(cxTrialEntryDetId).Value = -1L
                Else
                    .Rows(iTrialMark).Cells(cxTrialEntryDetId).Value = dtGrid.Rows(iTrialMark).Item("SubSubjectTrialEntryDetId")
                End If
                .Rows(iTrialMark).Cells(cxClassNo).Value = dtGrid.Rows(iTrialMark).Item("ClassNo")
                .Rows(iTrialMark).Cells(cxName).Value = dtGrid.Rows(iTrialMark).Item("Name")
                .Rows(iTrialMark).Cells(cxAdmissionNo).Value = dtGrid.Rows(iTrialMark).Item("AdmissionNo")
                ' A blank attendance shows as "P" in green with Mark editable. "P" behaves the
                ' same way. Any other code shows in red with Mark emptied and locked.
                If dtGrid.Rows(iTrialMark).Item("Attendance") = "" Then
                    .Rows(iTrialMark).Cells(cxAttendance).Value = "P"
                    .Rows(iTrialMark).Cells(cxAttendance).Style.ForeColor = Color.Green
                    .Rows(iTrialMark).Cells(cxMark).ReadOnly = False
                    .Rows(iTrialMark).Cells(cxMark).Value = dtGrid.Rows(iTrialMark).Item("Mark")
                Else
                    .Rows(iTrialMark).Cells(cxAttendance).Value = dtGrid.Rows(iTrialMark).Item("Attendance")
                    If dtGrid.Rows(iTrialMark).Item("Attendance") = "P" Then
                        .Rows(iTrialMark).Cells(cxMark).ReadOnly = False
                        .Rows(iTrialMark).Cells(cxAttendance).Style.ForeColor = Color.Green
                        .Rows(iTrialMark).Cells(cxMark).Value = dtGrid.Rows(iTrialMark).Item("Mark")
                    Else
                        .Rows(iTrialMark).Cells(cxMark).ReadOnly = True
                        .Rows(iTrialMark).Cells(cxAttendance).Style.ForeColor = Color.Red
                        .Rows(iTrialMark).Cells(cxMark).Value = Nothing
                    End If
                End If
                .Rows(iTrialMark).Cells(cxPercentage).Value = dtGrid.Rows(iTrialMark).Item("Percentage")
                .Rows(iTrialMark).Cells(cxGrade).Value = dtGrid.Rows(iTrialMark).Item("Grade")
                .Rows(iTrialMark).Cells(cxGradeId).Value = dtGrid.Rows(iTrialMark).Item("GradeId")
            Next
            ' Attendance is opened at column level here, then locked again cell by cell on the
            ' padding rows below, so only rows holding a record can be edited.
            .Columns(cxAttendance).ReadOnly = False
            For iTrialMark = dtGrid.Rows.Count To .Rows.Count - 1
                .Rows(iTrialMark).Cells(cxAttendance).ReadOnly = True
                .Rows(iTrialMark).Cells(cxMark).ReadOnly = True
            Next
            ' Cell styles override the row default set by initGridColor, so every cell is
            ' recoloured. Indices 4 and 5, Attendance and Mark in the header order, get the entry
            ' tint on both even and odd rows.
            For rowSizeCount = 0 To .Rows.Count - 1
                If rowSizeCount Mod 2 = 0 Then
                    For columnSizeCount = 0 To .Columns.Count - 1
                        If Not columnSizeCount = 4 And Not columnSizeCount = 5 Then
                            .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.White
                        Else : .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.FromArgb(251, 240, 230)
                        End If
                    Next
                Else
                    For columnSizeCount = 0 To .Columns.Count - 1
                        If Not columnSizeCount = 4 And Not columnSizeCount = 5 Then
                            .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.FromArgb(234, 239, 238)
                        Else : .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.FromArgb(251, 240, 230)
                        End If
                    Next
                End If
            Next
            .ClearSelection()
            ' Assumes at least one row exists, which the padding rows added above provide when
            ' cnstGridMinRows is positive.
            .Rows(0).Cells(cxAttendance).Selected = True
            .Focus()
        End With
        flagDelete = 1
        ' Runs after flagDelete is back to 1, so the first row starts highlighted.
        SetSelectionColor(0)
    End Sub
    ''' <summary>
    ''' Highlights the student and entry cells of one row and records that row in ColourRow.
    ''' AdmissionNo and the two id columns keep their colours.
    ''' </summary>
    Private Sub SetSelectionColor(ByVal rowIndex As Integer)
        ColourRow = rowIndex
        With dgvTrialMarkEntry
            .Rows(rowIndex).Cells(cxClassNo).Style.BackColor = Color.FromArgb(174, 242, 229)    '''''highlight-stu detail....
            .Rows(rowIndex).Cells(cxName).Style.BackColor = Color.FromArgb(174, 242, 229)
            .Rows(rowIndex).Cells(cxAttendance).Style.BackColor = Color.FromArgb(174, 242, 229)
            .Rows(rowIndex).Cells(cxGrade).Style.BackColor = Color.FromArgb(174, 242, 229)
            .Rows(rowIndex).Cells(cxMark).Style.BackColor = Color.FromArgb(174, 242, 229)
            .Rows(rowIndex).Cells(cxPercentage).Style.BackColor = Color.FromArgb(174, 242, 229)
            .Rows(rowIndex).Cells(cxDescription).Style.BackColor = Color.FromArgb(174, 242, 229)
        End With
    End Sub
    ''' <summary>
    ''' Alternative layout: nine text columns plus a "Description" button column. Since the button
    ''' column is added after the nine headers, it takes index 9.
    ''' </summary>
    Private Sub initgridMarkEntry()
        dgvTrialMarkEntry.Rows.Clear()
        dgvTrialMarkEntry.Columns.Clear()
        uDgdfillHeader(dgvTrialMarkEntry, "SubSubjectTrialEntryId", "Class No.", "AdmissionNo", "Name", "Attendance", "Mark", "Percentage", "GradeId", "Grade")
        Dim dtTcGenText As New DataGridViewButtonColumn
        dtTcGenText.HeaderText = "Description"
        dtTcGenText.Text = "..."
        ' With UseColumnTextForButtonValue, every button shows "..." whatever value the cell
        ' holds.
        dtTcGenText.UseColumnTextForButtonValue = True
        dtTcGenText.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
        dtTcGenText.FlatStyle = FlatStyle.Standard
        With dtTcGenText
            .CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .DisplayIndex = 9
        End With
        dgvTrialMarkEntry.Columns.Add(dtTcGenText)
        uDgdSetColumnWidthAuto(dgvTrialMarkEntry, 0, 3, 0, 14, 0, 3, 0, 0, 3, 2)
        udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleLeft, 0, 2, 3)
        udgdColumnAlign(dgvTrialMarkEntry, DataGridViewContentAlignment.MiddleCenter, 1, 4, 7, 8, 9, 5, 6)
        udgdColumnNotSortable(dgvTrialMarkEntry, 0, 2, 3, 1, 4, 7, 8, 9, 5, 6)
        With dgvTrialMarkEntry
            .Columns(cxTrialEntryDetId).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .Columns(cxTrialEntryDetId).ReadOnly = True
            .Columns(cxClassNo).ReadOnly = True
            .Columns(cxAdmissionNo).ReadOnly = True
            .Columns(cxName).ReadOnly = True
            .Columns(cxPercentage).ReadOnly = True
            .Columns(cxGradeId).ReadOnly = True
            .Columns(cxGrade).ReadOnly = True
            ' Attendance stays locked at column level in this layout, because fillGridMarkEntry
            ' never reopens it. Only Mark and the Description buttons can be acted on.
            .Columns(cxAttendance).ReadOnly = True
            .Columns(cxDescription).ReadOnly = False
            .ShowCellToolTips = False
        End With
        initGridColor()
    End Sub
    ''' <summary>
    ''' Loads rows for the mark-entry layout. It rebuilds the columns itself through
    ''' initgridMarkEntry, so callers do not call that first. Attendance is always "P" and
    ''' Percentage is always empty.
    ''' </summary>
    Private Sub fillGridMarkEntry(ByVal dtGrid As DataTable)
        flagDelete = 0
        initgridMarkEntry()
        htdesList.Clear()
        With dgvTrialMarkEntry
            ' initgridMarkEntry already added padding rows; they are cleared and added again so
            ' the row count starts from cnstGridMinRows.
            .Rows.Clear()
            .Rows.Add(cnstGridMinRows)
            For iTrialMark = 0 To (dtGrid.Rows.Count - 1)
                If iTrialMark >= .Rows.Count Then
                    .Rows.Add()
                End If
                ' This layout reads SubSubjectTrialEntryId, where fillGrid reads
                ' SubSubjectTrialEntryDetId; a blank value again becomes -1L.
                If dtGrid.Rows(iTrialMark).Item("SubSubjectTrialEntryId") = "" Then
                    .Rows(iTrialMark).Cells(cxTrialEntryDetId).Value = -1L
                Else
                    .Rows(iTrialMark).Cells(cxTrialEntryDetId).Value = dtGrid.Rows(iTrialMark).Item("SubSubjectTrialEntryId")
                End If
                .Rows(iTrialMark).Cells(cxClassNo).Value = dtGrid.Rows(iTrialMark).Item("ClassNo")
                .Rows(iTrialMark).Cells(cxName).Value = dtGrid.Rows(iTrialMark).Item("Name")
                .Rows(iTrialMark).Cells(cxAdmissionNo).Value = dtGrid.Rows(iTrialMark).Item("AdmissionNo")
                .Rows(iTrialMark).Cells(cxAttendance).Value = "P"
                .Rows(iTrialMark).Cells(cxMark).ReadOnly = False
                .Rows(iTrialMark).Cells(cxMark).Value = dtGrid.Rows(iTrialMark).Item("Mark")
                .Rows(iTrialMark).Cells(cxPercentage).Value = Nothing
                .Rows(iTrialMark).Cells(cxGrade).Value = dtGrid.Rows(iTrialMark).Item("Grade")
                .Rows(iTrialMark).Cells(cxGradeId).Value = dtGrid.Rows(iTrialMark).Item("GradeId")

                Dim admissionNumber As Int64 = dtGrid.Rows(iTrialMark).Item("AdmissionNo")
            Next
            ' Same striping as fillGrid, but the tinted columns are 5 (Mark) and 9 (Description).
            ' A Description cell whose row's admission number is in htdesList gets a third colour.
            For rowSizeCount = 0 To .Rows.Count - 1
                If rowSizeCount Mod 2 = 0 Then
                    For columnSizeCount = 0 To .Columns.Count - 1
                        If Not columnSizeCount = 5 And Not columnSizeCount = 9 Then
                            .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.White
                        Else
                            .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.FromArgb(251, 240, 230)
                            If columnSizeCount = 9 Then
                                ' Reads the admission number back from the grid cell, so padding
                                ' rows compare using whatever that empty cell converts to.
                                Dim admissionNumber As Int64 = .Rows(rowSizeCount).Cells(cxAdmissionNo).Value
                                If htdesList.Contains(admissionNumber) Then
                                    .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.FromArgb(185, 173, 220)
                                End If
                            End If
                        End If
                    Next
                Else
                    For columnSizeCount = 0 To .Columns.Count - 1
                        If Not columnSizeCount = 5 And Not columnSizeCount = 9 Then
                            .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.FromArgb(234, 239, 238)
                        Else
                            .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.FromArgb(251, 240, 230)
                            If columnSizeCount = 9 Then
                                Dim admissionNumber As Int64 = .Rows(rowSizeCount).Cells(cxAdmissionNo).Value
                                If htdesList.Contains(admissionNumber) Then
                                    .Rows(rowSizeCount).Cells(columnSizeCount).Style.BackColor = Color.FromArgb(185, 173, 220)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            .ClearSelection()
            ' Focus starts on Mark rather than Attendance, since Attendance is not editable in
            ' this layout.
            .Rows(0).Cells(cxMark).Selected = True
            .Focus()
        End With
        flagDelete = 1
        SetSelectionColor(0)
    End Sub
    ''' <summary>
    ''' Toggles attendance for the current row from the cell's committed value. "A" becomes "P" and
    ''' unlocks Mark. Anything else becomes "A" and clears Mark, Percentage, Grade and GradeId, then
    ''' locks Mark. sender is written through late binding, as the editing control's Text.
    ''' </summary>
    Private Sub dgvTxbx_Alphabet(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' valueChanged is set before the row check, so even a padding row marks the form as
        ' changed.
        valueChanged = True
        With dgvTrialMarkEntry
            ' Padding rows have no admission number and are left untouched.
            If .CurrentRow.Cells(cxAdmissionNo).Value IsNot Nothing Then
                If CStr(.CurrentCell.Value) = "A" Then
                    sender.Text = "P"
                    .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Green
                    .CurrentRow.Cells(cxMark).ReadOnly = False
                Else
                    sender.Text = "A"
                    .CurrentRow.Cells(cxMark).Value = Nothing
                    .CurrentRow.Cells(cxPercentage).Value = Nothing
                    .CurrentRow.Cells(cxGrade).Value = Nothing
                    .CurrentRow.Cells(cxGradeId).Value = Nothing
                    .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Red
                    .CurrentRow.Cells(cxMark).ReadOnly = True
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Key version of the attendance toggle: P and A set the editor text and lock or unlock Mark as
    ''' in dgvTxbx_Alphabet. Any other key changes nothing but valueChanged. There is no
    ''' admission-number check here, unlike dgvTxbx_Alphabet.
    ''' </summary>
    Private Sub dgvTxbx_AllowKeys(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            valueChanged = True
            If e.KeyValue = Keys.P Then
                sender.text = "P"
                dgvTrialMarkEntry.CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Green
                dgvTrialMarkEntry.CurrentRow.Cells(cxMark).ReadOnly = False
            ElseIf e.KeyValue = Keys.A Then
                sender.text = "A"
                dgvTrialMarkEntry.CurrentRow.Cells(cxMark).Value = Nothing
                dgvTrialMarkEntry.CurrentRow.Cells(cxPercentage).Value = Nothing
                dgvTrialMarkEntry.CurrentRow.Cells(cxGrade).Value = Nothing
                dgvTrialMarkEntry.CurrentRow.Cells(cxGradeId).Value = Nothing
                dgvTrialMarkEntry.CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Red
                dgvTrialMarkEntry.CurrentRow.Cells(cxMark).ReadOnly = True
            End If
        Catch ex As Exception
            ' Any exception is passed to errorTrap with the label "Item" instead of propagating to
            ' the grid.
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Hands every key press in the mark editor to decimalTextBox, passing False, 2 and False as
    ''' given.
    ''' </summary>
    Private Sub dgvTxbx_Decimal(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        decimalTextBox(sender, False, e, 2, False)
    End Sub

End Class
