' Maintains the USAToolMaster list of assessment tool names through one form: a grid lists every
' tool, one text box holds the name being added or edited, and buttons save, delete, refresh or
' open a picker. The fields editMode and toolId carry the current record between calls:
' refreshform returns both to new mode with no id, and a grid double-click, Enter key or the
' picker switches them to edit mode for one row. Saving or deleting always ends with refreshform,
' so the grid is reloaded and the form is back in new mode. Ids up to 100 are refused for change
' and removal.
Imports System.Data.OleDb
Public Class frmAssessmentTool

#Region "Variables"
    Private Const cnstFormCaption As String = "Assessment Tool"
    Private Const cnstGridMinRows As Byte = 25
    '--Column Index
    Private Const cxToolId As Byte = 0
    Private Const cxSlNo As Byte = 1
    Private Const cxToolName As Byte = 2
    ''' <summary>
    ''' True while an existing tool is loaded; changes how isNotExists, saveToolName and
    ''' isValidDelete behave.
    ''' </summary>
    Dim editMode As Boolean
    ''' <summary>
    ''' Id of the loaded tool, or -1 in new mode.
    ''' </summary>
    Dim toolId As Long
#End Region

#Region "Sub Procedures And Functions"
    Private Sub init()
        initform()
        refreshform()
    End Sub

    Private Sub refreshform()
        toolId = -1
        fillGrid()
        uTxtClear(txtToolName)
        txtToolName.Select()
        toolId = -1
        ' changeMode with False gives the new-mode state, and its result is stored in editMode.
        editMode = changeMode(Me, cnstFormCaption, False)
        ' Button states are set again from the user's rights because loading a record for edit
        ' sets Save from the edit right instead.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    Private Sub initform()
        showTitleIcon(Me)
        initGrid()
    End Sub

    Private Sub initGrid()
        ' The header order must match cxToolId, cxSlNo and cxToolName.
        uDgdFillHeader(dgvAssesmentTool, {"ToolId", "Sl.No.", cnstFormCaption})
        uDgdSetColumnWidthAuto(dgvAssesmentTool, {0, 1, 5})
        udgdColumnAlign(dgvAssesmentTool, DataGridViewContentAlignment.MiddleLeft, {cxToolName})
        udgdColumnAlign(dgvAssesmentTool, DataGridViewContentAlignment.MiddleCenter, {cxSlNo})
        udgdColumnNotSortable(dgvAssesmentTool, {cxSlNo, cxToolName})
        With dgvAssesmentTool
            ' The name column takes all width left over from the other two.
            .Columns(cxToolName).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Columns(cxToolId).ReadOnly = True
            .Columns(cxToolName).ReadOnly = True
            .Columns(cxSlNo).ReadOnly = True
        End With
    End Sub

    ''' <summary>
    ''' Reloads the grid from the table ordered by name, always showing at least cnstGridMinRows
    ''' rows.
    ''' </summary>
    Private Sub fillGrid()
        Dim dt As New DataTable
        Dim Strsql As String
        Dim conn As OleDbConnection = Nothing

        Strsql = "select ToolId,ToolName from USAToolMaster where 1=1 order by ToolName"
        dt = getDataTable(Strsql, conn)

        With dgvAssesmentTool
            .Rows.Clear()
            ' The grid is first padded with 25 empty rows, and the loop adds rows only past that
            ' point. With 30 records, rows 25 to 29 are added one at a time, giving 30. With 10
            ' records, rows 10 to 24 stay blank and have no serial number.
            .Rows.Add(cnstGridMinRows)
            For i = 0 To dt.Rows.Count - 1
                If i >= .Rows.Count Then .Rows.Add()
                .Rows(i).Cells(cxToolId).Value = dt.Rows(i)("ToolId")
                ' The serial number is the row position plus one, not the stored id.
                .Rows(i).Cells(cxSlNo).Value = i + 1
                .Rows(i).Cells(cxToolName).Value = dt.Rows(i)("ToolName")
            Next
        End With
        dt.Dispose()

    End Sub

    ''' <summary>
    ''' Returns True when some other row already uses the given name. In edit mode the loaded row is
    ''' left out, so saving a record without renaming it is not counted as a duplicate.
    ''' </summary>
    Private Function isNotExists(toolName As String) As Boolean
        Dim query As String
        Dim cmd As New OleDbCommand
        If Not editMode Then
            query = "select 1 from USAToolMaster where ToolName=" & strSQL(toolName)
        Else
            query = "select 1 from USAToolMaster where ToolName=" & strSQL(toolName) & " and ToolId<>" & toolId
        End If
        cmd = New OleDbCommand(query, conSchool)
        ' A match yields 1. When no row matches, ExecuteScalar returns nothing, so the result is
        ' False.
        If cmd.ExecuteScalar = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Validation runs before any write: a blank name or a duplicate name each show a message, put
    ''' focus back in the text box and stop the save.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If String.IsNullOrWhiteSpace(txtToolName.Text) Then
            uMsgE("Enter Assessment Tool")
            txtToolName.Focus()
            Return False
        ElseIf isNotExists(txtToolName.Text) Then
            uMsgE("Assessment Tool already exists")
            txtToolName.Focus()
            ' The duplicate name is cleared so the user must type a different one.
            txtToolName.Clear()
            Return False
        End If
        Return True
    End Function

    Private Sub saveToolName()
        Dim hshRecValues As New Collections.Hashtable()
        If Not editMode Then
            ' In new mode a fresh id is taken from getNewUnreservedId and stored in toolId before
            ' the insert.
            toolId = getNewUnreservedId("ToolId", "USAToolMaster", conSchool)
            hshRecValues.Add("ToolId", toolId)
            hshRecValues.Add("ToolName", strSQL(txtToolName.Text))
            saveRecords("USAToolMaster", hshRecValues)
        Else
            ' Only tools with an id above 100 are updated. For ids of 100 or less a message is
            ' shown and nothing is written, but btnSave_Click still refreshes the form.
            If toolId > 100 Then
                hshRecValues.Add("ToolName", strSQL(txtToolName.Text))
                saveRecords("USAToolMaster", hshRecValues, "ToolId=" & toolId)
            Else
                uMsgE("Modification is not possible for predefined Assessment Tool")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets up the shared frmSelect picker on USAToolMaster, placed relative to this form, and
    ''' shows it modally. Only the name column is shown. The caller reads the choice from
    ''' gSelectReturnId, where -1 means nothing was chosen.
    ''' </summary>
    Private Sub selectTool()
        With frmSelect
            .LoadSelectDet("ToolId", "ToolName", _
                             "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "USAToolMaster"
            .currOrderBy = "ToolName"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 11
            .currTop = Me.Location.Y + 110
            .currConn = conSchool
            .currWhere = "1=1 "
            .currFormHW(227, 490)
            ' The second size call uses the grid's current size, coming after the fixed 227 by 490
            ' call.
            .currFormHW(dgvAssesmentTool.Height, dgvAssesmentTool.Width)
            .currCapName1 = cnstFormCaption
            .currColWidth(3, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Loads the grid's current row into the text box. Edit mode is switched on even when the row
    ''' is blank padding: a blank serial number compares equal to 0 and the load is skipped.
    ''' </summary>
    Private Sub loadToolName()
        editMode = changeMode(Me, cnstFormCaption, True)
        If Not dgvAssesmentTool.CurrentRow.Cells(cxSlNo).Value = 0 Then
            toolId = dgvAssesmentTool.CurrentRow.Cells(cxToolId).Value
            txtToolName.Text = dgvAssesmentTool.CurrentRow.Cells(cxToolName).Value
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
        txtToolName.Focus()
    End Sub

    ''' <summary>
    ''' Starts from a clean new-mode form, then loads the name by id. If the id is not found, the
    ''' form stays in new mode.
    ''' </summary>
    Private Sub loadTooldetails(Id As Long)
        Dim dt As New DataTable
        Dim Strsql As String
        Dim conn As OleDbConnection = Nothing

        refreshform()
        Strsql = "select ToolName from USAToolMaster where ToolId=" & Id
        dt = getDataTable(Strsql, conn)
        If dt.Rows.Count > 0 Then
            editMode = changeMode(Me, cnstFormCaption, True)
            txtToolName.Text = dt.Rows(0)("ToolName")
            ' toolId is taken from the picker's global result, which is the same value
            ' btnEdit_Click passes as Id.
            toolId = gSelectReturnId
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

    ''' <summary>
    ''' Deleting needs a record loaded for edit, since new mode has no toolId.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If Not editMode Then
            uMsgD("in 'New' Mode")
            Return False
        End If
        Return True
    End Function

    Private Sub delete()
        ' The same id limit as saveToolName: tools with ids of 100 or less are kept and a message
        ' is shown instead.
        If toolId > 100 Then
            deleteRecords("USAToolMaster", "ToolId=" & toolId)
        Else
            uMsgE("Deletion is not possible for predefined Assessment Tool")
        End If
    End Sub

#End Region

#Region "Events"
    Private Sub frmAssessmentTool_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            Init()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If isValidSave() Then
                Cursor = Cursors.WaitCursor
                saveToolName()
                refreshform()
                txtToolName.Focus()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            selectTool()
            ' -1 from the picker means no selection, so the form is left as it is.
            If gSelectReturnId <> -1 Then
                loadTooldetails(gSelectReturnId)
                txtToolName.Focus()
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshform()
            txtToolName.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            If IsValidDelete() Then
                ' The record is removed only after the user confirms.
                If uMsgBoxDelete(cnstFormCaption, cnstFormCaption) Then
                    Cursor = Cursors.WaitCursor
                    delete()
                    refreshform()
                    txtToolName.Focus()
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, cnstFormCaption)
        End Try
    End Sub

    Private Sub dgvAssesmentTool_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAssesmentTool.CellDoubleClick
        Try
            loadToolName()
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub dgvAssesmentTool_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvAssesmentTool.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                loadToolName()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub txtToolName_KeyDown(sender As Object, e As KeyEventArgs) Handles txtToolName.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Enter moves focus to Save rather than saving at once, so the user still presses
                ' Save.
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub
#End Region

End Class
