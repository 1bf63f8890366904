''' <summary>
''' Maintains the list of grading-scale names stored in USAGradeTypeMaster through one text box and
''' a read-only grid. The grid is reloaded from the table on every refresh, and a row is loaded for
''' editing by double-clicking it, pressing Enter on it, or choosing it in the frmSelect dialog. The
''' fields editMode and gradetypeId carry the current state between these handlers: refreshform
''' returns them to new mode with id -1, and the load routines set them to edit mode with the chosen
''' id. Save and delete validate first, write to the table, and then call refreshform, so the form
''' always goes back to new mode afterwards.
''' </summary>
Public Class frmGradingScale
    Private Const cnstformCaption As String = "Grading Scale"

    ''' <summary>
    ''' The grid always shows at least this many rows; rows without a record keep their cells empty.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' Column indexes into dgvGradeType: hidden-style id, serial number and name, in that order.
    ''' </summary>
    Private Const cxGrandTypeId As Byte = 0
    Private Const cxSlNo As Byte = 1
    Private Const cxGrandType As Byte = 2
    ''' <summary>
    ''' Set only from changeMode; False means a new record will be inserted and True means the
    ''' record named by gradetypeId is being changed.
    ''' </summary>
    Private editMode As Boolean
    ''' <summary>
    ''' -1 means no record is loaded; ids from 0 to 100 are treated as predefined and cannot be
    ''' changed or deleted.
    ''' </summary>
    Private gradetypeId As Long

    Private Sub init()
        initform()
        refreshform()
    End Sub
    ''' <summary>
    ''' Resets to new mode before the grid reloads, so a stale id can never reach save or delete.
    ''' </summary>
    Private Sub refreshform()
        gradetypeId = -1
        fillGrid()
        uTxtClear(txtGradeType)
        txtGradeType.Select()
        editMode = changeMode(Me, cnstformCaption, False)
        btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
    End Sub
    Private Sub initform()
        showTitleIcon(Me)
        initGrid()
    End Sub
    Private Sub initGrid()
        uDgdfillHeader(dgvGradeType, "GradeTypeId", "Sl.No.", cnstformCaption)
        uDgdSetColumnWidthAuto(dgvGradeType, 0, 1, 5)
        udgdColumnAlign(dgvGradeType, DataGridViewContentAlignment.MiddleLeft, 2)
        udgdColumnAlign(dgvGradeType, DataGridViewContentAlignment.MiddleCenter, 1)
        udgdColumnNotSortable(dgvGradeType, 1, 2)
        With dgvGradeType
            .Columns(cxGrandType).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Columns(cxGrandTypeId).ReadOnly = True
            .Columns(cxGrandType).ReadOnly = True
            .Columns(cxSlNo).ReadOnly = True
        End With
    End Sub
    ''' <summary>
    ''' Clears the grid, pre-adds the minimum rows and writes the records over them in name order.
    ''' With 3 records, rows 1 to 3 are filled and 22 filler rows stay blank.
    ''' </summary>
    Private Sub fillGrid()
        Dim sql As String
        Dim Recs As OleDb.OleDbConnection
        Dim dt As New DataTable
        sql = "select GradeTypeId,GradeTypeName from USAGradeTypeMaster where 1=1 order by GradeTypeName"
        Recs = Nothing
        dt = getDataTable(sql, Recs, Nothing)
        With dgvGradeType
            .Rows.Clear()
            .Rows.Add(cnstGridMinRows)
            Dim intI As Integer
            For intI = 0 To dt.Rows.Count - 1
                ' Grows the grid past the minimum. With 30 records, the 25 pre-added rows are
                ' filled first and five more rows are appended for the records at indexes 25 to
                ' 29.
                If intI >= .Rows.Count Then .Rows.Add()
                .Rows(intI).Cells(cxGrandTypeId).Value = dt.Rows(intI).Item("GradeTypeId")
                .Rows(intI).Cells(cxSlNo).Value = intI + 1
                .Rows(intI).Cells(cxGrandType).Value = dt.Rows(intI).Item("GradeTypeName")
            Next
        End With
        dt.Dispose()
    End Sub
    ''' <summary>
    ''' Returns True when another row already has this name, so True here means a duplicate. It runs
    ''' on the shared conSchool connection.
    ''' </summary>
    Private Function isNotExists(ByVal gradeName As String) As Boolean
        Dim sqlText As String
        Dim command As New OleDb.OleDbCommand
        If editMode = False Then
            sqlText = "select 1 from USAGradeTypeMaster where GradeTypeName=" & strSQL(gradeName)
        Else
            ' In edit mode the loaded record's own id is excluded, so saving a record under its
            ' unchanged name is not reported as a duplicate.
            sqlText = "select 1 from USAGradeTypeMaster where GradeTypeName=" & strSQL(gradeName) &
                " and GradeTypeId<>" & gradetypeId
        End If
        command = New OleDb.OleDbCommand(sqlText, conSchool)
        If command.ExecuteScalar = 1 Then
            isNotExists = True
        Else
            isNotExists = False
        End If
    End Function
    ''' <summary>
    ''' Checks for a blank or whitespace-only name first, then for a duplicate; a duplicate also
    ''' clears the text box.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If String.IsNullOrWhiteSpace(txtGradeType.Text) Then
            uMsgE("Enter Grading Scale")
            txtGradeType.Focus()
            Return False
        ElseIf isNotExists(txtGradeType.Text) Then
            uMsgE("Grading Scale already exists")
            txtGradeType.Focus()
            txtGradeType.Clear()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The name is passed through the same strSQL form that the duplicate lookup uses.
    ''' </summary>
    Private Sub save()
        Dim hstValues As New Hashtable
        If editMode = False Then
            ' In new mode the id is fetched here and kept in gradetypeId until the refreshform
            ' that follows resets it.
            gradetypeId = getNewUnreservedId("GradeTypeId", "USAGradeTypeMaster", conSchool, Nothing)
            hstValues.Add("GradeTypeId", gradetypeId)
            hstValues.Add("GradeTypeName", strSQL(txtGradeType.Text))
            saveRecords("USAGradeTypeMaster", hstValues, "", Nothing, Nothing)
        Else
            ' Only ids above 100 can be renamed. For example, id 101 is updated, while id 100 only
            ' shows the message; the caller then refreshes the form either way.
            If gradetypeId > 100 Then
                hstValues.Add("GradeTypeName", strSQL(txtGradeType.Text))
                saveRecords("USAGradeTypeMaster", hstValues, "GradeTypeId=" & gradetypeId, Nothing, Nothing)
            Else
                uMsgE("Modification is not possible for predefined Grading Scale")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Configures the shared frmSelect dialog to list the names from USAGradeTypeMaster and shows
    ''' it modally. The caller reads the chosen id from gSelectReturnId, where -1 means nothing was
    ''' picked.
    ''' </summary>
    Private Sub selectGrandType()
        With frmSelect
            .LoadSelectDet("GradeTypeId", "GradeTypeName", "''", "''", "''", "''", "''",
                           "''", "''", "''", "''")
            .currTable = "USAGradeTypeMaster"
            .currOrderBy = "GradeTypeName"
            .IsExtendedSearch = False
            ' Places the dialog at a fixed offset from this form's position.
            .currLeft = Me.Location.X + 11
            .currTop = Me.Location.Y + 102
            .currConn = conSchool
            .currWhere = "1=1 "
            .currFormHW(235, 490)
            ' The second size call uses the grid's height and width, after the fixed 235 by 490
            ' size set just above.
            .currFormHW(dgvGradeType.Height, dgvGradeType.Width)
            .currCapName1 = cnstformCaption
            .currColWidth(3, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub
    Private Sub loadGrandType()
        ' Filler rows have an empty serial cell, which compares equal to 0. Double-clicking them
        ' loads no record and leaves the mode as it is.
        If dgvGradeType.CurrentRow.Cells(cxSlNo).Value <> 0 Then
            editMode = changeMode(Me, cnstformCaption, True)
            gradetypeId = dgvGradeType.CurrentRow.Cells(cxGrandTypeId).Value
            txtGradeType.Text = dgvGradeType.CurrentRow.Cells(cxGrandType).Value
            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.EditAction)
        End If
        txtGradeType.Focus()
    End Sub
    ''' <summary>
    ''' refreshform runs first so that, if no row matches the id, the form is left in new mode.
    ''' </summary>
    Private Sub loadGrandTypedetails(ByVal Id As Long)
        Dim sql As String
        Dim dt As New DataTable
        refreshform()
        sql = "select GradeTypeName from USAGradeTypeMaster where GradeTypeId=" & Id
        dt = getDataTable(sql, Nothing, Nothing)
        If dt.Rows.Count > 0 Then
            editMode = changeMode(Me, cnstformCaption, True)
            txtGradeType.Text = dt.Rows(0).Item("GradeTypeName")
            ' The id is taken from gSelectReturnId, which holds the same value the caller passed
            ' in as Id.
            gradetypeId = gSelectReturnId
            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.EditAction)
        End If
    End Sub
    ''' <summary>
    ''' Deletion is allowed only in edit mode and only for ids outside 0 to 100. For example, id 50
    ''' is refused and id 150 passes.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If editMode = False Then
            uMsgD("in 'New' Mode")
            Return False
        ElseIf gradetypeId <> -1 And gradetypeId <= 100 Then
            uMsgE("Deletion is not possible for predefined Grading Scale")
            txtGradeType.Focus()
            Return False
        End If
        Return True
    End Function
    Private Sub delete()
        deleteRecords("USAGradeTypeMaster", "GradeTypeId=" & gradetypeId, Nothing, Nothing)
    End Sub
#Region "Form Events"
    Private Sub frmGradeType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            init()
            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Validation runs before the wait cursor is set, so the cursor stays unchanged when validation
    ''' fails.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If isValidSave() = False Then Exit Sub
            Cursor = Cursors.WaitCursor
            save()
            refreshform()
            txtGradeType.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' An early exit when gSelectReturnId is -1 leaves the current form contents as they were.
    ''' </summary>
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            selectGrandType()
            If gSelectReturnId = -1 Then Exit Sub
            loadGrandTypedetails(gSelectReturnId)
            txtGradeType.Focus()
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            If isValidDelete() = False Then Exit Sub
            ' The user must confirm before the record is removed; declining leaves the form in
            ' edit mode.
            If uMsgBoxDelete(cnstformCaption, cnstformCaption) = False Then Exit Sub
            Cursor = Cursors.WaitCursor
            delete()
            refreshform()
            txtGradeType.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, cnstformCaption)
        End Try
    End Sub
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshform()
            txtGradeType.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub dgvGradeType_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvGradeType.CellDoubleClick
        Try
            loadGrandType()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Enter on the grid loads the current row, the same as a double-click does.
    ''' </summary>
    Private Sub dgvGradeType_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvGradeType.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                loadGrandType()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Enter in the name box only moves focus to Save, so a second Enter or a click is still needed
    ''' to save.
    ''' </summary>
    Private Sub txtGradeType_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGradeType.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
End Class
