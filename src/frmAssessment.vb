Imports System.Data.OleDb
Public Class frmAssessment

    Private Const cnstFormCaption = "Assessment Type"
    ''' <summary>
    ''' The grid is always padded to this many rows, so short lists still fill the view; the padding
    ''' rows keep empty cells, and loadAssessments skips them by their Sl.No.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' Column indexes into dgvAssessment, in the same order as the headers passed in initGrid;
    ''' every grid read and write goes through these rather than literal numbers.
    ''' </summary>
    Private Const cxAssId As Byte = 0
    Private Const cxSlNo As Byte = 1
    Private Const cxAssName As Byte = 2
    Private Const cxAssShort As Byte = 3
    Private Const cxAssType As Byte = 4

    ''' <summary>
    ''' Holds whatever changeMode returns: False after refreshForm, True once a record is loaded
    ''' from the grid or the select dialog; validation, save and delete all branch on it.
    ''' </summary>
    Private editMode As Boolean
    ''' <summary>
    ''' -1 means no record is loaded; ids of 100 or below are treated as predefined types, which
    ''' cannot be deleted and whose name and type are locked by checkUnReservedId.
    ''' </summary>
    Private assId As Int64 = -1
    Private assType As String

    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        Call showTitleIcon(Me)
        Call initGrid()
        txtAssName.Select()
    End Sub

    Private Sub initGrid()
        ' The hidden id column leads the headers so row cells line up with the cx constants; the
        ' last header is blank although the column shows the type label.
        Call uDgdfillHeader(dgvAssessment, {"AssessmentId", "Sl.No.", cnstFormCaption, "Short Name", ""})
        ' The id column is given width 0; the other numbers size the visible columns, and the name
        ' column is later set to fill what space remains.
        Call uDgdSetColumnWidthAuto(dgvAssessment, {0, 1, 3, 2, 2})
        Call udgdColumnAlign(dgvAssessment, DataGridViewContentAlignment.MiddleCenter, {cxSlNo})
        Call udgdColumnAlign(dgvAssessment, DataGridViewContentAlignment.MiddleLeft, {cxAssName, cxAssShort, cxAssType})
        Call udgdColumnNotSortable(dgvAssessment, {cxSlNo, cxAssName, cxAssShort, cxAssType})
        With dgvAssessment
            .Columns(cxAssName).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' All visible columns are read-only because edits go through the text boxes and radio
            ' buttons, never the grid itself.
            .Columns(cxSlNo).ReadOnly = True
            .Columns(cxAssName).ReadOnly = True
            .Columns(cxAssShort).ReadOnly = True
            .Columns(cxAssType).ReadOnly = True
        End With
    End Sub

    Private Sub refreshForm()
        ' Resetting assId before anything else puts the form back in the new-record state, so a
        ' later save takes the insert branch and asks for a fresh id.
        assId = -1
        Call fillGrid()
        editMode = changeMode(Me, cnstFormCaption, False)
        Call uTxtClear(txtAssName, txtAssShort)
        rdbAssInternal.Checked = True
        rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        ' Controls are re-enabled here because checkUnReservedId may have disabled them for a
        ' predefined record loaded earlier.
        Call uEnableControls(True, txtAssName, txtAssShort, rdbAssInternal, rdbAssExternal)
        txtAssName.Focus()
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    Private Sub fillGrid()
        Dim dtbTemp As New DataTable
        ' Switch turns the stored code into a label, 'I' to Internal and 'E' to Terminal; another
        ' code would give a null Type, and the where 1=1 adds no filter.
        Dim strSql As String = "SELECT USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentShort, 
                Switch(AssessmentType ='I','Internal',AssessmentType ='E','Terminal' ) AS Type FROM USAAssessmentMaster" & " where 1=1 order by AssessmentName"
        dtbTemp = getDataTable(strSql)
        With dgvAssessment
            .Rows.Clear()
            ' Starting from a fixed set of blank rows means records are written into existing
            ' rows; with 30 records, rows 0 to 24 are reused and the check below adds rows 25 to
            ' 29 one at a time.
            .Rows.Add(cnstGridMinRows)
            For i = 0 To dtbTemp.Rows.Count - 1
                If (i >= .Rows.Count) Then .Rows.Add()
                .Rows(i).Cells(cxAssId).Value = dtbTemp.Rows(i).Item("AssessmentId")
                ' Sl.No. is the position in name order, not the id, so it changes as records are
                ' added or removed.
                .Rows(i).Cells(cxSlNo).Value = i + 1
                .Rows(i).Cells(cxAssName).Value = dtbTemp.Rows(i).Item("AssessmentName")
                .Rows(i).Cells(cxAssShort).Value = dtbTemp.Rows(i).Item("AssessmentShort")
                .Rows(i).Cells(cxAssType).Value = dtbTemp.Rows(i).Item("Type")
            Next
            dtbTemp.Dispose()
        End With
    End Sub

    Private Function isValidSave() As Boolean
        ' Checks run in order and stop at the first failure, which is reported, and focus goes to
        ' the field concerned; the uniqueness checks query the database, so they run only after
        ' both fields are filled.
        If (String.IsNullOrWhiteSpace(txtAssName.Text)) Then
            uMsgE(" Enter Assessment Type")
            txtAssName.Focus()
            Return False
        ElseIf (String.IsNullOrWhiteSpace(txtAssShort.Text)) Then
            uMsgE(" Enter Short Name")
            txtAssShort.Focus()
            Return False
        ElseIf (isExistingAssessment("USAAssessmentMaster", "AssessmentName=" & strSQL(txtAssName.Text))) Then
            uMsgExists(cnstFormCaption)
            txtAssName.Clear()
            txtAssName.Focus()
            Return False
        ElseIf (isExistingAssessment("USAAssessmentMaster", "AssessmentShort=" & strSQL(txtAssShort.Text))) Then
            uMsgExists("Short Name")
            txtAssShort.Clear()
            txtAssShort.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Public Function isExistingAssessment(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1") As Boolean
        Dim cmdCheck As OleDbCommand
        ' In edit mode the current record is excluded, so saving a record without changing its
        ' name does not clash with itself; editing id 205 adds AND AssessmentId<>205 to the
        ' condition.
        If (Not editMode) Then
            strWhereClause = strWhereClause
        Else
            strWhereClause = strWhereClause & " AND AssessmentId<>" & assId
        End If
        ' The table name and condition are joined straight into the SQL text, so callers must pass
        ' a condition that is already valid SQL, with quoted values.
        Dim strSql As String = "SELECT 1 FROM " & strTableName & " Where " & strWhereClause
        cmdCheck = New OleDbCommand(strSql, conSchool)
        Try
            ' ExecuteScalar returns the 1 selected from the first matching row; when nothing
            ' matches it returns no value, and the comparison comes out False.
            If (cmdCheck.ExecuteScalar = 1) Then
                isExistingAssessment = True
            Else
                isExistingAssessment = False
            End If
        Finally
            cmdCheck.Dispose()
        End Try
    End Function

    Private Sub save()
        Dim hstabAssData As New Hashtable
        ' A new record needs an id from getNewUnreservedId before the insert; assId is set here as
        ' well, although refreshForm resets it after the save.
        If (Not editMode) Then
            assId = getNewUnreservedId("AssessmentId", "USAAssessmentMaster", conSchool)
            hstabAssData.Add("AssessmentId", assId)
            hstabAssData.Add("AssessmentName", strSQL(txtAssName.Text))
            hstabAssData.Add("AssessmentShort", strSQL(txtAssShort.Text))
            ' The type code is passed as a ready-quoted SQL literal, 'I' for the Internal radio
            ' and 'E' otherwise, and saveRecords receives it alongside the other values.
            hstabAssData.Add("AssessmentType", IIf(rdbAssInternal.Checked, "'I'", "'E'"))
            saveRecords("USAAssessmentMaster", hstabAssData)
        Else
            hstabAssData.Add("AssessmentName", strSQL(txtAssName.Text))
            hstabAssData.Add("AssessmentShort", strSQL(txtAssShort.Text))
            hstabAssData.Add("AssessmentType", IIf(rdbAssInternal.Checked, "'I'", "'E'"))
            ' Updates leave AssessmentId out of the value list and pick the row through the
            ' condition, so an existing record's id never changes.
            saveRecords("USAAssessmentMaster", hstabAssData, "AssessmentId=" & assId)
        End If
    End Sub

    Private Sub loadAssessments()
        ' Padding rows have an empty Sl.No., which compares as 0 here, so double-clicking or
        ' pressing Enter on a blank row does nothing.
        If (dgvAssessment.CurrentRow.Cells(cxSlNo).Value <> 0) Then
            assId = dgvAssessment.CurrentRow.Cells(cxAssId).Value
            txtAssName.Text = dgvAssessment.CurrentRow.Cells(cxAssName).Value
            txtAssShort.Text = dgvAssessment.CurrentRow.Cells(cxAssShort).Value
            assType = dgvAssessment.CurrentRow.Cells(cxAssType).Value
            ' The grid holds the label, not the code, so anything other than Internal, including
            ' Terminal, selects the external radio button, and a later save writes 'E'.
            If (assType = "Internal") Then
                rdbAssInternal.Checked = True
                rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
                rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            Else
                rdbAssExternal.Checked = True
                rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
                rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            End If
            editMode = changeMode(Me, cnstFormCaption, True)
            ' Must follow the assignment of assId, because checkUnReservedId decides which
            ' controls to lock from it.
            Call checkUnReservedId()
            txtAssName.Focus()
            ' In edit mode the save button follows the edit permission instead of the save
            ' permission set by refreshForm.
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

    Private Sub selectAssessment()
        With frmSelect
            ' The same Switch expression as fillGrid, so the dialog shows the same type labels as
            ' the grid.
            Call .LoadSelectDet("AssessmentId", "AssessmentName", "AssessmentShort", "Switch(AssessmentType ='I','Internal',AssessmentType ='E','Terminal')")
            .currTable = "USAAssessmentMaster"
            .currOrderBy = "AssessmentName"
            .IsExtendedSearch = True
            ' The dialog is placed at a fixed offset from this form and sized to the grid, so it
            ' opens over the list.
            .currLeft = Me.Location.X + 11
            .currTop = Me.Location.Y + 135
            .currConn = conSchool
            .currWhere = "1=1 "
            .currFormHW(dgvAssessment.Height, Me.dgvAssessment.Width)
            .currCapName1 = cnstFormCaption
            .currCapName2 = "Short Name"
            .currCapName3 = ""
            .currColWidth(3.5, 3, 2.8)
            .currCols = 3
            ' The dialog is modal, and its choice comes back through gSelectReturnId, which
            ' btnEdit_Click checks for -1 before loading.
            .ShowDialog()
        End With
    End Sub

    Private Sub loadAssessmentDetails(ByVal id As Long)
        Dim dtbTemp As New DataTable
        ' Resetting first clears any previous record and reloads the grid, so if the id is no
        ' longer found the form is left in new mode.
        refreshForm()
        Dim strSql As String = "SELECT USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentShort,
                  AssessmentType FROM USAAssessmentMaster WHERE AssessmentId=" & id
        dtbTemp = getDataTable(strSql)
        If (dtbTemp.Rows.Count > 0) Then
            editMode = changeMode(Me, cnstFormCaption, True)
            txtAssName.Text = dtbTemp.Rows(0).Item("AssessmentName")
            txtAssShort.Text = dtbTemp.Rows(0).Item("AssessmentShort")
            assType = dtbTemp.Rows(0).Item("AssessmentType")
            If (assType = "I") Then
                rdbAssInternal.Checked = True
                rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
                rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            Else
                rdbAssExternal.Checked = True
                rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
                rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            End If
            ' The id comes from gSelectReturnId, which btnEdit_Click also passes in as id, and it
            ' must be set before checkUnReservedId runs.
            assId = gSelectReturnId
            Call checkUnReservedId()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

    Private Function isValidDelete() As Boolean
        If (Not editMode) Then
            uMsgD("in 'New' Mode")
            isValidDelete = False
        ElseIf (Not assId = -1) And (assId <= 100) Then
            uMsgE("Deletion is not possible for predefined Assessment Type")
            txtAssName.Focus()
            isValidDelete = False
        Else
            isValidDelete = True
        End If
    End Function

    Private Sub delete()
        ' Deletes whichever record assId points to; btnDelete_Click reaches this only after
        ' isValidDelete passed, so the form is in edit mode.
        deleteRecords("USAAssessmentMaster", "AssessmentId=" & assId)
    End Sub

    Private Sub checkUnReservedId()
        ' Everything is enabled first, so that moving from a predefined record to a user record
        ' does not leave fields locked.
        Call uEnableControls(True, txtAssName, txtAssShort, rdbAssInternal, rdbAssExternal)
        If (assId <= 100) Then
            ' For a predefined record only the short name stays editable; an id of 57 locks the
            ' name and both radio buttons, while 101 leaves all of them open.
            Call uEnableControls(False, txtAssName, rdbAssInternal, rdbAssExternal)
        End If
    End Sub

    Private Sub frmAssessment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            Call init()
            ' Repeats the permission checks refreshForm has already made during init, so the
            ' buttons end up the same either way.
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            ' Validation runs before the wait cursor is set, so a failed check leaves the normal
            ' cursor showing.
            If (Not isValidSave()) Then
                Exit Sub
            End If
            Cursor = Cursors.WaitCursor
            Call save()
            ' Other parts of the program are told through MainMenu, with the <ASSESSMENT> tag,
            ' that the list changed; refreshForm then returns the form to new mode.
            Call MainMenu.notify("<ASSESSMENT>")
            Call refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            Cursor = Cursors.WaitCursor
            Call selectAssessment()
            ' -1 means the dialog closed without a choice, and the form is left as it was.
            If (gSelectReturnId <> -1) Then
                Call loadAssessmentDetails(gSelectReturnId)
                txtAssName.Focus()
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' AndAlso means the confirmation box is shown only after isValidDelete has passed.
            If (isValidDelete() AndAlso uMsgBoxDelete(cnstFormCaption, " Assessment Type")) Then
                Cursor = Cursors.WaitCursor
                Call delete()
                Call MainMenu.notify("<ASSESSMENT>")
                Call refreshForm()
                txtAssName.Focus()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, cnstFormCaption)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            Call refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvAssessment_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAssessment.CellDoubleClick
        Try
            Call loadAssessments()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtAssName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAssName.KeyDown
        Try
            ' Enter steps through the entry fields in order: name, short name, a type radio
            ' button, then the save button.
            If (e.KeyValue = Keys.Enter) Then
                txtAssShort.Focus()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtAssShort_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAssShort.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                rdbAssInternal.Focus()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rdbAssInternal_KeyDown(sender As Object, e As KeyEventArgs) Handles rdbAssInternal.KeyDown
        If (e.KeyValue = Keys.Enter) Then
            btnSave.Focus()
        End If
    End Sub

    Private Sub rdbAssExternal_KeyDown(sender As Object, e As KeyEventArgs) Handles rdbAssExternal.KeyDown
        If (e.KeyValue = Keys.Enter) Then
            btnSave.Focus()
        End If
    End Sub

    Private Sub dgvAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvAssessment.KeyDown
        ' Enter on the grid loads the current row, the same as a double-click.
        If (e.KeyValue = Keys.Enter) Then
            Call loadAssessments()
        End If
    End Sub

    ''' <summary>
    ''' Both radio buttons run the same font logic, so the checked option is shown in bold whichever
    ''' one raised the event.
    ''' </summary>
    Private Sub rdbAssExternal_CheckedChanged(sender As Object, e As EventArgs) Handles rdbAssExternal.CheckedChanged
        If (rdbAssInternal.Checked) Then
            rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        Else
            rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        End If
    End Sub

    Private Sub rdbAssInternal_CheckedChanged(sender As Object, e As EventArgs) Handles rdbAssInternal.CheckedChanged
        If (rdbAssInternal.Checked) Then
            rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        Else
            rdbAssInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            rdbAssExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        End If
    End Sub

End Class
