' Maintains the USAPeriodicAssessment list of periodic assessment groups, each a name plus a Y/N
' promotion flag, through one text box, two radio buttons and a read-only grid. refreshform
' reloads the grid and returns the form to new mode with periodicAssessmentId at -1. Picking a row
' in the grid, or a record through the frmSelect picker, loads that record and switches to edit
' mode. The shared fields editMode and periodicAssessmentId decide whether a save inserts or
' updates and which row a delete removes. Ids of 100 or less are treated as predefined and cannot
' be modified or deleted, and a group referenced from USACoursePeriodicAssessment keeps its
' promotion flag locked.
Imports System.Data.OleDb
Public Class frmPeriodicAssessment
    ''' <summary>
    ''' Used both as the form caption and as the key passed to mdlGeneral.isActionAvailable, so the
    ''' permission checks depend on this exact text.
    ''' </summary>
    Private Const cnstformCaption As String = "Periodic Assessment Group"

    ''' <summary>
    ''' Number of blank rows the grid always shows, so the list looks full even when few groups
    ''' exist.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' Column indexes into dgvPeriodicAssessment; they must stay in the same order as the header
    ''' array built in initGrid.
    ''' </summary>
    Private Const cxPeriodicAssessmentId As Byte = 0
    Private Const cxSlNo As Byte = 1
    Private Const cxPeriodicAssessment As Byte = 2
    Private Const cxPromotionBased As Byte = 3

    ''' <summary>
    ''' True while an existing record is loaded; isNotExists, savePeriodicAssessment and
    ''' isValidDelete all branch on it.
    ''' </summary>
    Private editMode As Boolean
    ''' <summary>
    ''' Id of the loaded record, or -1 in new mode; the predefined-id checks rely on -1 meaning no
    ''' record.
    ''' </summary>
    Private periodicAssessmentId As Long
    ''' <summary>
    ''' Holds the promotion text of the last loaded record: "Yes"/"No" when loaded from the grid,
    ''' "Y"/"N" when loaded from the database.
    ''' </summary>
    Private promotion As String

    '*** Sub Procedures ***
    Private Sub init()
        '************************************************************************************
        'Purpose: Initialize Form - Init Form and Refresh Form
        'Calls: initform, refreshform
        'Called by: frmPeriodicAssessment_Load
        '************************************************************************************
        initform()
        refreshform()
    End Sub

    ''' <summary>
    ''' Puts the form back into new mode; called after every save and delete so the grid shows the
    ''' current table contents.
    ''' </summary>
    Private Sub refreshform()
        '************************************************************************************
        'Purpose: Refresh the form objects
        'Calls: fillGrid, mdlTextbox:uTxtClear, mdlForm:changeMode,
        '       mdlGeneral:isActionAvailable
        'Called by: init, btnRefresh_Click, btnDelete_Click, btnSave_Click, loadPeriodicAssessmentdetails
        '************************************************************************************
        periodicAssessmentId = -1
        'Fill Grid
        fillGrid()

        ' Clearing the name and choosing "No" restores the defaults a new record is saved with;
        ' the checked option is drawn in bold.
        mdlTextbox.uTxtClear(txtPeriodicAssessment)
        gbxConsiderPromotion.Enabled = True
        rbtCPNo.Checked = True
        rbtCPYes.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        rbtCPNo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

        txtPeriodicAssessment.Select()

        periodicAssessmentId = -1

        ' editMode takes whatever changeMode returns for new mode, so later checks read it rather
        ' than assuming False.
        editMode = mdlForm.changeMode(Me, cnstformCaption, False)

        'Action Button Enabling
        btnSave.Enabled = mdlGeneral.isActionAvailable(cnstformCaption, mdlStart.gEnumAction.SaveAction)
        ' Buttons follow the user's permissions for this caption, so a user without DeleteAction
        ' never reaches isValidDelete.
        btnDelete.Enabled = mdlGeneral.isActionAvailable(cnstformCaption, mdlStart.gEnumAction.DeleteAction)
    End Sub

    Private Sub initform()
        '************************************************************************************
        'Purpose: Init Form Objects
        'Calls: mdlForm:showTitleIcon, initGrid
        'Called by: init
        '************************************************************************************
        'Show Title Icon
        mdlForm.showTitleIcon(Me)

        'Fill Grid Header
        initGrid()
    End Sub

    Private Sub initGrid()
        '************************************************************************************
        'Purpose: Init DataGrid - header,column size,alignment
        'Calls:  mdlDataGridView:uDgdfillHeader, mdlDataGridView:uDgdSetColumnWidthAuto,
        '        mdlDataGridView:udgdColumnAlign, mdlDataGridView:udgdColumnNotSortable
        'Called by: initform
        '************************************************************************************
        mdlDataGridView.uDgdfillHeader(dgvPeriodicAssessment, _
                                        New String() {"PeriodicAssessmentId",
                                                       "Sl.No.", cnstformCaption, "Promotion"})

        ' The hidden id column gets 0 in the width array; the name column is then set to Fill
        ' below so it absorbs the remaining width.
        mdlDataGridView.uDgdSetColumnWidthAuto(dgvPeriodicAssessment, _
                                               New Double() {0, 1, 5, 2})

        mdlDataGridView.udgdColumnAlign(dgvPeriodicAssessment, _
                                        DataGridViewContentAlignment.MiddleLeft, New Integer() {2})

        mdlDataGridView.udgdColumnAlign(dgvPeriodicAssessment, _
                                        DataGridViewContentAlignment.MiddleCenter, New Integer() {1})

        ' Only the visible columns 1 to 3 are made unsortable, keeping Sl.No. in step with the
        ' alphabetical order from fillGrid.
        mdlDataGridView.udgdColumnNotSortable(dgvPeriodicAssessment, New Integer() {1, 2, 3})

        With dgvPeriodicAssessment
            .Columns(cxPeriodicAssessment).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            ' All columns are read-only; the grid only selects a record, and editing happens in
            ' the text box.
            .Columns(cxPeriodicAssessmentId).ReadOnly = True
            .Columns(cxPeriodicAssessment).ReadOnly = True
            .Columns(cxPromotionBased).ReadOnly = True
            .Columns(cxSlNo).ReadOnly = True

        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from USAPeriodicAssessment sorted by name, numbering rows from 1 in that
    ''' order.
    ''' </summary>
    Private Sub fillGrid()
        Dim dttPeriodicAssessment As New DataTable
        Dim strSQL As String
        Dim currRow As Integer


        strSQL = "select PeriodicAssessmentId,PeriodicAssessment,PromotionBased " & _
                 "from USAPeriodicAssessment where 1=1 " & _
                 "order by PeriodicAssessment"

        dttPeriodicAssessment = mdlDatabase.getDataTable(strSQL, Nothing, Nothing)

        With dgvPeriodicAssessment
            .Rows.Clear()
            ' 25 empty rows are added first and then overwritten from the top; with 10 records,
            ' rows 10 to 24 stay blank and their Sl.No. cell stays empty.
            .Rows.Add(cnstGridMinRows)

            For currRow = 0 To dttPeriodicAssessment.Rows.Count - 1
                ' Extra rows are only added past the minimum; with 30 records, rows 25 to 29 are
                ' appended one at a time.
                If currRow >= .Rows.Count Then
                    .Rows.Add()
                End If
                .Rows(currRow).Cells(cxPeriodicAssessmentId).Value = dttPeriodicAssessment.Rows(currRow).Item("PeriodicAssessmentId")
                .Rows(currRow).Cells(cxSlNo).Value = currRow + 1
                .Rows(currRow).Cells(cxPeriodicAssessment).Value = dttPeriodicAssessment.Rows(currRow).Item("PeriodicAssessment")
                ' Only "Y" shows as "Yes"; any other stored value, including "N", shows as "No".
                If dttPeriodicAssessment.Rows(currRow).Item("PromotionBased") = "Y" Then
                    .Rows(currRow).Cells(cxPromotionBased).Value = "Yes"
                Else
                    .Rows(currRow).Cells(cxPromotionBased).Value = "No"
                End If
            Next
        End With

        dttPeriodicAssessment.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True when another group already has this name. In edit mode the loaded record's own
    ''' id is excluded, so saving a record under its unchanged name is allowed.
    ''' </summary>
    Private Function isNotExists(PeriodicAssessmentName As String) As Boolean
        Dim cmdPeriodicAssessment As New OleDbCommand
        Dim strSQL As String
        Dim SQLResult As Object

        If editMode = False Then
            strSQL = "select 1 from USAPeriodicAssessment " &
                        "where PeriodicAssessment=" & mdlGeneral.strSQL(PeriodicAssessmentName)
        Else
            strSQL = "select 1 from USAPeriodicAssessment " &
                     "where PeriodicAssessment=" & mdlGeneral.strSQL(PeriodicAssessmentName) & " " &
                     "and PeriodicAssessmentId<>" & periodicAssessmentId

        End If
        cmdPeriodicAssessment = New OleDbCommand(strSQL, mdlConnection.conSchool)
        SQLResult = cmdPeriodicAssessment.ExecuteScalar
        ' When no row matches, ExecuteScalar returns Nothing, the comparison with 1 is False, and
        ' the function returns False.
        If SQLResult = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Generic existence check on any table and condition; the optional transaction is attached so
    ''' the check can run inside a caller's transaction.
    ''' </summary>
    Public Function isExistingRecord(ByVal strTableName As String, _
                              Optional strWhereClause As String = "1=1", _
                              Optional sqlTran As OleDbTransaction = Nothing) As Boolean
        Dim cmdExists As OleDbCommand
        Dim strSQL As String
        Dim SQLResult As Object

        strSQL = "SELECT 1 FROM " & strTableName & " Where " & strWhereClause
        cmdExists = New OleDbCommand(strSQL, mdlConnection.conSchool)
        If Not IsNothing(sqlTran) Then
            cmdExists.Transaction = sqlTran
        End If

        SQLResult = cmdExists.ExecuteScalar

        If SQLResult = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks run in order: empty name, duplicate name, then predefined id; the first failure shows
    ''' its message and stops the save.
    ''' </summary>
    Private Function isValidSave() As Boolean
        '************************************************************************************
        'Purpose: Validate before the Save Record
        'Calls: isNotExists,mdlMsgBox:uMsgE
        'Called by: btnSave_Click
        '************************************************************************************
        If String.IsNullOrWhiteSpace(txtPeriodicAssessment.Text) Then
            mdlMsgBox.uMsgE("Enter Periodic Assessment Group")
            txtPeriodicAssessment.Focus()
            Return False
        End If

        If isNotExists(txtPeriodicAssessment.Text) = True Then
            mdlMsgBox.uMsgE("Periodic Assessment Group already exists")
            txtPeriodicAssessment.Focus()
            ' On a duplicate the text box is cleared as well as focused, so the user must retype
            ' the name.
            txtPeriodicAssessment.Clear()
            Return False
        End If

        ' Blocks saving over ids 0 to 100 while letting new records through: id 57 is refused, id
        ' 101 and a new record at -1 pass.
        If periodicAssessmentId <= 100 And periodicAssessmentId <> -1 Then
            mdlMsgBox.uMsgE("Modification is not possible for predefined Periodic Assessment Group")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Inserts in new mode and updates in edit mode; the caller must run isValidSave first, since
    ''' nothing is checked here.
    ''' </summary>
    Private Sub savePeriodicAssessment()
        '************************************************************************************
        'Purpose: Save PeriodicAssessment
        'Calls: mdlDatabase:getNewUnreservedId, mdlDatabase:saveRecords
        'Called By: btnSave_Click
        '************************************************************************************

        Dim htbPeriodicAssessment As New Hashtable
        If editMode = False Then
            ' A new id is fetched only for inserts; periodicAssessmentId keeps it until
            ' refreshform resets it to -1.
            periodicAssessmentId = mdlDatabase.getNewUnreservedId("PeriodicAssessmentId", "USAPeriodicAssessment", mdlConnection.conSchool, Nothing)
            htbPeriodicAssessment.Add("PeriodicAssessmentId", periodicAssessmentId)
            htbPeriodicAssessment.Add("PeriodicAssessment", mdlGeneral.strSQL(txtPeriodicAssessment.Text))
            ' The flag is passed with its single quotes included, in the same literal form as the
            ' name passed through mdlGeneral.strSQL.
            htbPeriodicAssessment.Add("PromotionBased", IIf(rbtCPYes.Checked = True, "'Y'", "'N'"))

            ' The empty condition string goes with the insert path; the update path below passes
            ' "PeriodicAssessmentId=" plus the loaded id.
            mdlDatabase.saveRecords("USAPeriodicAssessment", htbPeriodicAssessment, "", Nothing, Nothing)
        Else
            ' Updates leave the id column out of the values and change only the name and the flag.
            htbPeriodicAssessment.Add("PeriodicAssessment", mdlGeneral.strSQL(txtPeriodicAssessment.Text))
            htbPeriodicAssessment.Add("PromotionBased", IIf(rbtCPYes.Checked = True, "'Y'", "'N'"))

            mdlDatabase.saveRecords("USAPeriodicAssessment", htbPeriodicAssessment, _
                                    "PeriodicAssessmentId=" & periodicAssessmentId, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Opens frmSelect as a modal picker over this table; btnEdit_Click reads the chosen id from
    ''' mdlStart.gSelectReturnId afterwards, where -1 means nothing was chosen.
    ''' </summary>
    Private Sub selectPeriodicAssessment()
        '************************************************************************************
        'Purpose: Select PeriodicAssessment name
        'Calls: frmSelect
        'Called by: btnEdit_Click
        '************************************************************************************
        With frmSelect
            ' The third column is an SQL Switch expression that turns the stored Y/N into Yes/No
            ' for display; the "''" entries fill the unused column slots.
            .LoadSelectDet("PeriodicAssessmentId", "PeriodicAssessment", "Switch(PromotionBased ='Y','Yes',PromotionBased ='N','No')",
                             "''", "''", "''", "''", "''", "''", "''", "''")   'select name for Combo Box

            .currTable = "USAPeriodicAssessment"
            .currOrderBy = "PeriodicAssessment"
            .IsExtendedSearch = False
            ' Position is offset from this form's location, and the size below is taken from the
            ' grid's height and width, so the picker opens over the grid.
            .currLeft = Me.Location.X + 11
            .currTop = Me.Location.Y + 148
            .currConn = mdlConnection.conSchool
            .currWhere = "1=1 "
            .currFormHW(230, 490)
            .currFormHW(dgvPeriodicAssessment.Height, dgvPeriodicAssessment.Width)
            .currCapName1 = cnstformCaption
            .currCapName2 = "Promotion"
            ' Column widths 3 and 1 match the two displayed columns set by currCols = 2.
            .currColWidth(3, 1, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 2

            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Loads the current grid row into the controls without querying the database, using the values
    ''' fillGrid already placed there.
    ''' </summary>
    Private Sub loadPeriodicAssessmentName()
        '************************************************************************************
        'Purpose: Load Periodic Assessment Group name on controls from the datagridView.
        'Calls: isExistingRecord, mdlForm:changeMode
        'Called by: dgvPeriodicAssessment_KeyDown,dgvPeriodicAssessment_CellDoubleClick
        '************************************************************************************

        If dgvPeriodicAssessment.CurrentRow.Cells(cxSlNo).Value <> 0 Then

            periodicAssessmentId = dgvPeriodicAssessment.CurrentRow.Cells(cxPeriodicAssessmentId).Value
            txtPeriodicAssessment.Text = dgvPeriodicAssessment.CurrentRow.Cells(cxPeriodicAssessment).Value
            promotion = dgvPeriodicAssessment.CurrentRow.Cells(cxPromotionBased).Value
            ' The grid holds "Yes"/"No" rather than the stored Y/N, so this compares against the
            ' display text.
            If promotion = "Yes" Then
                rbtCPYes.Checked = True
                rbtCPYes.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbtCPNo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            Else
                rbtCPNo.Checked = True
                rbtCPYes.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbtCPNo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
            ' When any course assessment uses this group, the promotion choice is disabled so the
            ' flag cannot change under existing data.
            If isExistingRecord("USACoursePeriodicAssessment", "PeriodicAssessmentId=" & periodicAssessmentId, Nothing) Then
                gbxConsiderPromotion.Enabled = False
            Else
                gbxConsiderPromotion.Enabled = True
            End If

            editMode = mdlForm.changeMode(Me, cnstformCaption, True)

                txtPeriodicAssessment.Focus()
                ' In edit mode Save follows the EditAction permission rather than SaveAction.
                btnSave.Enabled = mdlGeneral.isActionAvailable(cnstformCaption, mdlStart.gEnumAction.EditAction)


        End If

    End Sub

    ''' <summary>
    ''' Loads a record chosen in the picker. refreshform runs first so the grid and controls are
    ''' reset before the record's values are applied.
    ''' </summary>
    Private Sub loadPeriodicAssessmentdetails(ByVal Id As Long)

        Dim dttPeriodicAssessment As New DataTable
        Dim strSQL As String

        refreshform()


        strSQL = "select PeriodicAssessment,PromotionBased" &
                 " from USAPeriodicAssessment " &
                  "where PeriodicAssessmentId=" & Id
        dttPeriodicAssessment = mdlDatabase.getDataTable(strSQL, Nothing, Nothing)
        ' If the id no longer exists, nothing below runs and the form stays in the new mode set by
        ' refreshform.
        If dttPeriodicAssessment.Rows.Count > 0 Then


            editMode = mdlForm.changeMode(Me, cnstformCaption, True)
            txtPeriodicAssessment.Text = dttPeriodicAssessment.Rows(0).Item("PeriodicAssessment")
            promotion = dttPeriodicAssessment.Rows(0).Item("PromotionBased")
            ' Unlike loadPeriodicAssessmentName, this reads the stored code, so it compares
            ' against "Y".
            If promotion = "Y" Then
                rbtCPYes.Checked = True
                rbtCPYes.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbtCPNo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            Else
                rbtCPNo.Checked = True
                rbtCPYes.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbtCPNo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
            ' periodicAssessmentId is taken from mdlStart.gSelectReturnId, which btnEdit_Click
            ' also passes in as Id.
            periodicAssessmentId = mdlStart.gSelectReturnId
            If isExistingRecord("USACoursePeriodicAssessment", "PeriodicAssessmentId=" & periodicAssessmentId, Nothing) Then
                gbxConsiderPromotion.Enabled = False
            Else
                gbxConsiderPromotion.Enabled = True
            End If
            btnSave.Enabled = mdlGeneral.isActionAvailable(cnstformCaption, mdlStart.gEnumAction.EditAction)


        End If
    End Sub

    ''' <summary>
    ''' Deletion needs a loaded record, so new mode is refused before the id check, and -1 never
    ''' reaches the predefined test.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        '************************************************************************************
        'Purpose: Check if valid before Delete
        'Calls: mdlMsgBox:uMsgE
        'Called by: btnDelete_Click()
        '************************************************************************************

        If editMode = False Then
            mdlMsgBox.uMsgE("Deletion is not possible in New mode")
            Return False
        End If

        ' Ids of 100 or less are protected: id 100 is refused, id 101 can be deleted.
        If periodicAssessmentId <= 100 Then
            mdlMsgBox.uMsgE("Deletion is not possible for predefined Periodic Assessment Group")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Removes only the row for the loaded id; the caller must run isValidDelete and get the user's
    ''' confirmation first.
    ''' </summary>
    Private Sub delete()
        '************************************************************************************
        'Purpose: Delete PeriodicAssessment Group
        'Calls:  mdlDatabase:deleteRecords
        'Called by: btnDelete_Click
        '************************************************************************************
        mdlDatabase.deleteRecords("USAPeriodicAssessment", "PeriodicAssessmentId=" & periodicAssessmentId, Nothing, Nothing)
    End Sub

    '* Form Events *
    Private Sub frmPeriodicAssessment_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        '************************************************************************************
        'Purpose: Init Form and Refresh Form
        'Calls: init
        'Called By:
        '************************************************************************************
        Try
            Cursor = Cursors.WaitCursor
            ' init ends in refreshform, which already sets these buttons; they are set again here
            ' from the same permissions.
            init()
            'Action Button Enabling
            btnSave.Enabled = mdlGeneral.isActionAvailable(cnstformCaption, mdlStart.gEnumAction.SaveAction)
            btnDelete.Enabled = mdlGeneral.isActionAvailable(cnstformCaption, mdlStart.gEnumAction.DeleteAction)
            Cursor = Cursors.Default

        Catch expError As Exception
            Cursor = Cursors.Default
            ' The Catch returns the cursor to normal before reporting, so a failure during loading
            ' does not leave the wait cursor showing.
            mdlMsgBox.errorTrap(expError.Message, "Item")
        End Try
    End Sub


    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        '************************************************************************************
        'Purpose:Save PeriodicAssessment Group Name
        'Calls: isValidSave,savePeriodicAssessment,refreshform
        'Called By: 
        '************************************************************************************
        Try
            ' After a successful save, refreshform reloads the grid and returns to new mode, so
            ' the saved record is no longer being edited.
            If isValidSave() Then
                Cursor = Cursors.WaitCursor
                savePeriodicAssessment()
                refreshform()
                txtPeriodicAssessment.Focus()
                Cursor = Cursors.Default
            End If
        Catch expError As Exception
            Cursor = Cursors.Default
            mdlMsgBox.errorTrap(expError.Message, "Item")
        End Try
    End Sub

    Private Sub btnEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnEdit.Click
        '************************************************************************************
        'Purpose: Edit PeriodicAssessment Name
        'Calls: selectPeriodicAssessment, loadPeriodicAssessmentdetails
        'Called by: 
        '************************************************************************************
        Try
            selectPeriodicAssessment()
            ' -1 means the picker was closed without a choice, and the form is left as it was.
            If mdlStart.gSelectReturnId <> -1 Then
                loadPeriodicAssessmentdetails(mdlStart.gSelectReturnId)
                txtPeriodicAssessment.Focus()
            End If

        Catch expError As Exception
            Cursor = Cursors.Default
            mdlMsgBox.errorTrap(expError.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        '************************************************************************************
        'Purpose: Delete PeriodicAssessment Details
        'Calls: isValidDelete, delete, refreshform
        'Called by:
        '************************************************************************************
        Try
            If isValidDelete() Then
                ' The record is removed only if the user confirms in the delete prompt; cancelling
                ' leaves the form unchanged.
                If (mdlMsgBox.uMsgBoxDelete(cnstformCaption, cnstformCaption)) Then
                    Cursor = Cursors.WaitCursor
                    delete()
                    ' Refreshing after the delete drops the row from the grid and clears editMode,
                    ' so a second Delete is refused as new mode.
                    refreshform()
                    txtPeriodicAssessment.Focus()
                    Cursor = Cursors.Default
                End If
            End If
        Catch expError As Exception
            Cursor = Cursors.Default
            mdlMsgBox.errorTrap(expError.Message, cnstformCaption)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click
        '************************************************************************************
        'Purpose: Refresh the form and grid
        'Calls: refreshform
        'Called by:
        '************************************************************************************
        Try
            Cursor = Cursors.WaitCursor
            ' Discards any loaded record or typed text and reloads the grid from the database.
            refreshform()
            txtPeriodicAssessment.Focus()
            Cursor = Cursors.Default
        Catch expError As Exception
            Cursor = Cursors.Default
            mdlMsgBox.errorTrap(expError.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        '************************************************************************************
        'Purpose: Close Form
        'Calls: 
        'Called by:
        '************************************************************************************
        Try
            Me.Close()
        Catch expError As Exception
            mdlMsgBox.errorTrap(expError.Message, "Item")
        End Try
    End Sub

    Private Sub dgvPeriodicAssessment_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgvPeriodicAssessment.KeyDown
        '************************************************************************************
        'Purpose: Key Down Event - Load PeriodicAssessment Details
        'Calls: loadPeriodicAssessmentName
        'Called by:
        '************************************************************************************
        If e.KeyValue = Keys.Enter Then
            ' Enter in the grid loads the selected row, the same as a double-click.
            loadPeriodicAssessmentName()
        End If
    End Sub

    Private Sub txtPeriodicAssessment_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtPeriodicAssessment.KeyDown
        '************************************************************************************
        'Purpose: Go to Save button by pressing Enter
        'Calls:
        'Called By:
        '************************************************************************************
        Try
            ' Enter only moves focus to Save; the user still has to press Save to store the
            ' record.
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch expError As Exception
            mdlMsgBox.errorTrap(expError.Message, "Item")
        End Try
    End Sub

    Private Sub dgvPeriodicAssessment_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPeriodicAssessment.CellDoubleClick
        '************************************************************************************
        'Purpose: Double click Event-Load PeriodicAssessment Details
        'Calls: loadPeriodicAssessmentName
        'Called By:
        '************************************************************************************
        Try
            ' A double-click loads whichever row is current, including a blank padding row, which
            ' loadPeriodicAssessmentName then ignores.
            loadPeriodicAssessmentName()
        Catch expError As Exception
            mdlMsgBox.errorTrap(expError.Message, "Item")
        End Try
    End Sub
End Class
