' Maintains grade rows in USAGradeMaster, each tied to a grading scale in USAGradeTypeMaster,
' through a scale combo, several text boxes and a read-only grid. Load runs init, which lays out
' the grid once and then calls refreshForm; refreshForm reloads the combo and grid and returns the
' form to new mode with gradeId -1 and editmode False. A grade enters edit mode from the grid
' (double-click or Return) through loadGradelist, or from the frmSelect dialog through
' loadGradedetails. Both paths set gradeId and editmode, which save, the validators, isValidDelete
' and delete all read. Saving builds one WHERE condition in btnSave_Click, runs four validators in
' order, writes through saveRecords and refreshes the form.
Imports System.Data.OleDb

Public Class frmGrade

#Region "Local Variables"
    ''' <summary>
    ''' Grid column indexes; they must follow the header order passed in initGrid, because fillGrid,
    ''' loadGradelist and the ReadOnly settings address cells through these constants.
    ''' </summary>
    Private Const cxGradeId As Byte = 0
    Private Const cxGradeSlNo As Byte = 1
    Private Const cxTypeId As Byte = 2
    Private Const cxGradeType As Byte = 3
    Private Const cxGradeName As Byte = 4
    Private Const cxGradePoint As Byte = 5
    Private Const cxMinPer As Byte = 6
    Private Const cxMaxPer As Byte = 7
    Private Const cxGradeRemarks As Byte = 8

    ''' <summary>
    ''' Key of the grade loaded for editing; -1, set by refreshForm, means no record is loaded. Save
    ''' and isValidDelete treat ids of 100 or less as predefined.
    ''' </summary>
    Private gradeId As Long
    ''' <summary>
    ''' Holds the value returned by changeMode: False after refreshForm, True once a grade is loaded
    ''' from the grid or the dialog.
    ''' </summary>
    Private editmode As Boolean
    Private cnstFormCaption As String = "Grade"
    ''' <summary>
    ''' Blank rows fillGrid always adds before writing data, so the grid looks full even when there
    ''' are few grades.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25
#End Region
#Region "User Defined Functions"
#Region "Load"
    ''' <summary>
    ''' The grid layout must exist before refreshForm runs, because fillGrid writes into the columns
    ''' initGrid creates.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call refreshForm()
    End Sub
    Private Sub initForm()
        Call showTitleIcon(Me)
        Call initGrid()
    End Sub
#End Region
#Region "Refresh"
    Private Sub refreshForm()
        ' Clearing gradeId first puts the form back in add mode, so the next save inserts a record
        ' instead of updating the previous one.
        gradeId = -1
        Call fillCombo()
        Call fillGrid()
        editmode = changeMode(Me, cnstFormCaption, False)

        Call uTxtClear(txtGrade, txtPoint, txtMinPer, txtMaxPer, txtRemarks, txtOrder)

        ' -99999 is the value isValidSave and cboType_SelectedIndexChanged test for "no scale
        ' chosen", so the combo starts in that state.
        cboType.SelectedValue = -99999
        ' Save starts with the SaveAction permission; loading a record switches it to the
        ' EditAction permission.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub
    Private Sub fillCombo()
        ' The data source is detached before ucboFillBySort binds the combo again, so repeated
        ' refreshes start from an empty combo.
        cboType.DataSource = Nothing
        Call ucboFillBySort("GradeTypeId", "GradeTypeName", "USAGradeTypeMaster", cboType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub initGrid()
        ' The nine headers follow the cx constants; the widths, alignments and non-sortable
        ' settings after this line refer to the same column positions.
        Call uDgdfillHeader(gvGradeList, "GradeId", "Order", "GradeTypeId", "Grading Scale", "Grade", "Point", "Min%", "Max%", "Remarks")
        Call uDgdSetColumnWidthAuto(gvGradeList, 0, 2, 0, 4, 2, 2, 2, 2, 5)
        Call udgdColumnAlign(gvGradeList, DataGridViewContentAlignment.MiddleCenter, 1, 4, 5, 6, 7)
        Call udgdColumnAlign(gvGradeList, DataGridViewContentAlignment.MiddleLeft, 8, 3)
        Call udgdColumnNotSortable(gvGradeList, 0, 4, 5, 6, 7, 8, 3, 1)
        With gvGradeList
            .Columns(cxGradeId).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            ' The scale column stays white because gvGradeList_CellFormatting skips column 3 when
            ' it bands the rows, so a merged block of scale names has one colour.
            .Columns(cxGradeType).DefaultCellStyle.BackColor = Color.White

            ' Every column is read-only: the grid is only for viewing and picking a grade, and all
            ' edits go through the text boxes.
            .Columns(cxGradeId).ReadOnly = True
            .Columns(cxGradeSlNo).ReadOnly = True
            .Columns(cxGradeName).ReadOnly = True
            .Columns(cxGradePoint).ReadOnly = True
            .Columns(cxGradeRemarks).ReadOnly = True
            .Columns(cxGradeType).ReadOnly = True
            .Columns(cxMaxPer).ReadOnly = True
            .Columns(cxMinPer).ReadOnly = True
            .Columns(cxTypeId).ReadOnly = True
        End With

    End Sub

    Private Sub fillGrid()
        Dim M_DataTable_PA As New DataTable
        ' The inner join leaves out grades whose GradeTypeId has no scale row. Ordering by scale
        ' and then GradeSlNo keeps each scale's rows next to each other, which the merged painting
        ' of column 3 depends on.
        Dim msSQL_PA As String = "SELECT GradeId,GradeSlNo,GradeName,GradePoint,MinPercentage,MaxPercentage,GradeRemarks,GradeTypeName,USAGradeMaster.GradeTypeId " &
                                 " FROM USAGradeTypeMaster INNER JOIN USAGradeMaster ON USAGradeTypeMaster.GradeTypeId = USAGradeMaster.GradeTypeId" &
                                 " ORDER BY USAGradeMaster.GradeTypeId,GradeSlNo"
        M_DataTable_PA = getDataTable(msSQL_PA, Nothing, Nothing)

        With gvGradeList
            .Rows.Clear()
            ' The loop fills the padding rows and adds a row only once the index passes the
            ' current count. With 30 records, rows 0–24 are reused and 5 are added; with 10
            ' records, 15 blank rows remain and their cells hold Nothing.
            .Rows.Add(cnstGridMinRows)

            For iRowIndex As Integer = 0 To M_DataTable_PA.Rows.Count - 1
                If iRowIndex >= .Rows.Count Then .Rows.Add()

                .Rows(iRowIndex).Cells(cxGradeId).Value = M_DataTable_PA.Rows(iRowIndex)("GradeId")
                .Rows(iRowIndex).Cells(cxGradeSlNo).Value = M_DataTable_PA.Rows(iRowIndex)("GradeSlNo")
                .Rows(iRowIndex).Cells(cxTypeId).Value = M_DataTable_PA.Rows(iRowIndex)("GradeTypeId")
                .Rows(iRowIndex).Cells(cxGradeType).Value = M_DataTable_PA.Rows(iRowIndex)("GradeTypeName")
                .Rows(iRowIndex).Cells(cxGradeName).Value = M_DataTable_PA.Rows(iRowIndex)("GradeName")
                .Rows(iRowIndex).Cells(cxGradePoint).Value = M_DataTable_PA.Rows(iRowIndex)("GradePoint")
                .Rows(iRowIndex).Cells(cxMinPer).Value = M_DataTable_PA.Rows(iRowIndex)("MinPercentage")
                .Rows(iRowIndex).Cells(cxMaxPer).Value = M_DataTable_PA.Rows(iRowIndex)("MaxPercentage")
                .Rows(iRowIndex).Cells(cxGradeRemarks).Value = M_DataTable_PA.Rows(iRowIndex)("GradeRemarks")
            Next
        End With
    End Sub
#End Region
#Region "Save"
    ''' <summary>
    ''' condition comes from btnSave_Click and limits each check to the chosen scale, leaving out
    ''' the current record in edit mode. The checks run in order: a scale is selected, the grade is
    ''' not blank, and the name is unique in that scale.
    ''' </summary>
    Private Function isValidSave(ByVal condition As String) As Boolean
        If cboType.SelectedValue = -99999L Then
            Call uMsgE("Select Grading Scale")
            cboType.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtGrade.Text) Then
            Call uMsgE("Enter Grade")
            txtGrade.Focus()
            Return False
        ElseIf isExistingRecord("USAGradeMaster", condition & " AND GradeName=" & strSQL(txtGrade.Text), Nothing) Then
            Call uMsgExists("Grade")
            txtGrade.Clear()
            txtGrade.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A blank Max passes. A filled Max needs a Min as well, must be 100 or less, and must differ
    ''' from every other row's MaxPercentage in the same scale.
    ''' </summary>
    Private Function validMaxPer(condition) As Boolean
        If Not String.IsNullOrWhiteSpace(txtMaxPer.Text) Then
            If String.IsNullOrWhiteSpace(txtMinPer.Text) Then
                Call uMsgE("Enter Min %")
                txtMinPer.Focus()
                Return False
            ElseIf CDbl(txtMaxPer.Text) > 100 Then
                Call uMsgE("Max percentage should not be greater than 100")
                txtMaxPer.Focus()
                Return False
            ElseIf isExistingRecord("USAGradeMaster", condition & " AND MaxPercentage=" & CDbl(txtMaxPer.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), Nothing) Then
                Call uMsgE("Already exists Max %")
                txtMaxPer.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Mirrors validMaxPer for the lower bound: a blank Min passes, and a filled Min needs a Max, a
    ''' value of 100 or less, and no equal MinPercentage elsewhere in the scale.
    ''' </summary>
    Private Function validMinPer(condition) As Boolean
        If Not String.IsNullOrWhiteSpace(txtMinPer.Text) Then
            If String.IsNullOrWhiteSpace(txtMaxPer.Text) Then
                Call uMsgE("Enter Max %")
                txtMaxPer.Focus()
                Return False
            ElseIf CDbl(txtMinPer.Text) > 100 Then
                Call uMsgE("Min percentage should not be greater than 100")
                txtMinPer.Focus()
                Return False
            ElseIf isExistingRecord("USAGradeMaster", condition & " AND MinPercentage=" & CDbl(txtMinPer.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), Nothing) Then
                Call uMsgE("Already exists Min %")
                txtMinPer.Focus()
                Return False
            End If
        End If
        Return True

    End Function


    ''' <summary>
    ''' Order is required and must be unique in the scale. After that, when a percentage is present,
    ''' Max must be strictly greater than Min.
    ''' </summary>
    Private Function ValidOthers(condition) As Boolean
        If String.IsNullOrWhiteSpace(txtOrder.Text) Then
            Call uMsgE("Enter Order")
            txtOrder.Focus()
            Return False
        ElseIf isExistingRecord("USAGradeMaster", condition & " AND GradeSlNo=" & CDbl(txtOrder.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), Nothing) Then
            Call uMsgE("Already exists Order")
            txtOrder.Focus()
            Return False
        ElseIf Not (String.IsNullOrWhiteSpace(txtMinPer.Text) And String.IsNullOrWhiteSpace(txtMaxPer.Text)) Then
            If Val(txtMaxPer.Text) <= Val(txtMinPer.Text) Then
                Call uMsgE("Max percentage should be greater than Minimum percentage")
                txtMaxPer.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Add mode takes a new key from getNewUnreservedId and writes every field. Edit mode updates
    ''' the row matching gradeId. Grade and remarks go through strSQL, while the numeric boxes are
    ''' passed as text.
    ''' </summary>
    Private Sub save()
        Dim htSave As New Hashtable

        If editmode = False Then 'add mode
            htSave.Add("GradeId", getNewUnreservedId("GradeId", "USAGradeMaster", conSchool, Nothing))
            htSave.Add("GradeSlNo", txtOrder.Text)
            htSave.Add("GradeName", strSQL(txtGrade.Text))
            htSave.Add("GradeTypeId", cboType.SelectedValue)
            htSave.Add("GradePoint", txtPoint.Text)
            htSave.Add("MinPercentage", txtMinPer.Text)
            htSave.Add("MaxPercentage", txtMaxPer.Text)
            htSave.Add("GradeRemarks", strSQL(txtRemarks.Text))
            Call saveRecords("USAGradeMaster", htSave, "", conSchool, Nothing)
        Else ' edit mode
            ' For a predefined grade (id 100 or less, excluding the -1 no-record marker), only the
            ' remarks are written, and the other fields typed in the form are ignored.
            If gradeId <= 100 And gradeId <> -1 Then
                htSave.Add("GradeRemarks", strSQL(txtRemarks.Text))
                Call saveRecords("USAGradeMaster", htSave, "GradeId=" & gradeId, conSchool, Nothing)
            Else
                htSave.Add("GradeSlNo", txtOrder.Text)
                htSave.Add("GradeName", strSQL(txtGrade.Text))
                htSave.Add("GradeTypeId", cboType.SelectedValue)
                htSave.Add("GradePoint", txtPoint.Text)
                htSave.Add("MinPercentage", txtMinPer.Text)
                htSave.Add("MaxPercentage", txtMaxPer.Text)
                htSave.Add("GradeRemarks", strSQL(txtRemarks.Text))
                Call saveRecords("USAGradeMaster", htSave, "GradeId=" & gradeId, conSchool, Nothing)
            End If
        End If
    End Sub
#End Region
#Region "Edit"
    ''' <summary>
    ''' Sets up the shared frmSelect dialog to list grades joined to their scales with six captioned
    ''' columns, then shows it modally. The chosen key comes back through gSelectReturnId, which
    ''' btnEdit_Click reads afterwards.
    ''' </summary>
    Private Sub SelectGrade()
        With frmSelect
            Call .LoadSelectDet("GradeId", "GradeSlNo", "USAGradeTypeMaster.GradeTypeName", "GradeName", "GradePoint", "MinPercentage", "MaxPercentage", "''", "''", "''", "''")
            .currTable = "USAGradeTypeMaster INNER JOIN USAGradeMaster ON USAGradeTypeMaster.GradeTypeId = USAGradeMaster.GradeTypeId "
            .currOrderBy = "USAGradeMaster.GradeTypeId,GradeSlNo"
            .IsExtendedSearch = False
            ' The dialog opens at an offset from this form's position, and its height and width
            ' are taken from the grid.
            .currLeft = Me.Location.X + 10
            .currTop = Me.Location.Y + 160
            .currConn = conSchool
            .currWhere = "1=1 "
            .currFormHW(gvGradeList.Height, gvGradeList.Width)
            .currCapName1 = "Order"
            .currCapName2 = "Grading Scale"
            .currCapName3 = "Grade"
            .currCapName4 = "Point"
            .currCapName5 = "Min %"
            .currCapName6 = "Max %"
            .currColWidth(1, 3, 2, 2, 2, 2, 0, 0, 0, 0)
            .currCols = 6
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' refreshForm runs first, so any field whose database value is DBNull keeps the blank left by
    ''' uTxtClear. If no row matches Id, the form stays in new mode.
    ''' </summary>
    Private Sub loadGradedetails(ByVal Id As Long)
        Dim dtGradeDetails As DataTable = New DataTable
        refreshForm()
        Dim sSQL As String = "select GradeId,GradeSlNo,GradeName,GradePoint,MinPercentage,MaxPercentage,GradeRemarks,GradeTypeName,USAGradeMaster.GradeTypeId " &
                            " from USAGradeMaster INNER JOIN USAGradeTypeMaster ON USAGradeMaster.GradeTypeId=USAGradeTypeMaster.GradeTypeId where GradeId=" & Id

        dtGradeDetails = getDataTable(sSQL, Nothing, Nothing)
        If dtGradeDetails.Rows.Count > 0 Then
            editmode = changeMode(Me, cnstFormCaption, True)
            cboType.SelectedValue = dtGradeDetails.Rows(0)("GradeTypeId")
            txtGrade.Text = dtGradeDetails.Rows(0)("GradeName")

            ' Each nullable column is checked for DBNull before it is assigned to Text; a skipped
            ' field stays blank from the refresh.
            If dtGradeDetails.Rows(0)("GradePoint") IsNot DBNull.Value Then
                txtPoint.Text = dtGradeDetails.Rows(0)("GradePoint")
            End If

            If dtGradeDetails.Rows(0)("GradeRemarks") IsNot DBNull.Value Then
                txtRemarks.Text = dtGradeDetails.Rows(0)("GradeRemarks")
            End If

            If dtGradeDetails.Rows(0)("MinPercentage") IsNot DBNull.Value Then
                txtMinPer.Text = dtGradeDetails.Rows(0)("MinPercentage")
            End If

            If dtGradeDetails.Rows(0)("MaxPercentage") IsNot DBNull.Value Then
                txtMaxPer.Text = dtGradeDetails.Rows(0)("MaxPercentage")
            End If

            txtOrder.Text = dtGradeDetails.Rows(0)("GradeSlNo")
            ' The key comes from gSelectReturnId rather than Id; btnEdit_Click passes that same
            ' value, so the two agree.
            gradeId = gSelectReturnId
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If

    End Sub
#End Region
#Region "Delete"
    ''' <summary>
    ''' Deleting is allowed only in edit mode and only for ids above 100; new mode and predefined
    ''' grades are refused with a message.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If editmode = False Then
            Call uMsgE("Deletion is not possible in New mode")
            Return False
        ElseIf gradeId <= 100 Then '<=100 Predefined
            Call uMsgE("Deletion is not possible for predefined Grade")
            Return False
        End If
        Return True
    End Function
    Private Sub delete()
        Call deleteRecords("USAGradeMaster", "GradeId=" & gradeId, Nothing, Nothing)
    End Sub
#End Region
#Region "Select"
    ''' <summary>
    ''' Padding rows hold Nothing in GradeId, and Nothing &lt;&gt; 0 evaluates to False, so clicking
    ''' a blank row loads nothing. This path does not refresh the form first, so each DBNull field
    ''' is cleared explicitly; otherwise the previous grade's value would remain.
    ''' </summary>
    Private Sub loadGradelist()
        If gvGradeList.CurrentRow.Cells(cxGradeId).Value <> 0 Then
            editmode = changeMode(Me, cnstFormCaption, True)
            gradeId = gvGradeList.CurrentRow.Cells(cxGradeId).Value
            cboType.SelectedValue = gvGradeList.CurrentRow.Cells(cxTypeId).Value
            txtGrade.Text = gvGradeList.CurrentRow.Cells(cxGradeName).Value

            If gvGradeList.CurrentRow.Cells(cxGradePoint).Value IsNot DBNull.Value Then
                txtPoint.Text = gvGradeList.CurrentRow.Cells(cxGradePoint).Value
            Else
                Call uTxtClear(txtPoint)
            End If

            If gvGradeList.CurrentRow.Cells(cxGradeRemarks).Value IsNot DBNull.Value Then
                txtRemarks.Text = gvGradeList.CurrentRow.Cells(cxGradeRemarks).Value
            Else
                Call uTxtClear(txtRemarks)
            End If

            If gvGradeList.CurrentRow.Cells(cxMinPer).Value IsNot DBNull.Value Then
                txtMinPer.Text = gvGradeList.CurrentRow.Cells(cxMinPer).Value
            Else
                Call uTxtClear(txtMinPer)
            End If

            If gvGradeList.CurrentRow.Cells(cxMaxPer).Value IsNot DBNull.Value Then
                txtMaxPer.Text = gvGradeList.CurrentRow.Cells(cxMaxPer).Value
            Else
                Call uTxtClear(txtMaxPer)
            End If

            txtOrder.Text = gvGradeList.CurrentRow.Cells(cxGradeSlNo).Value
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If

        ' Focus moves to the combo even when a blank row was chosen.
        cboType.Focus()
    End Sub

    ''' <summary>
    ''' Suggests the next order in the chosen scale as the highest GradeSlNo plus one. For orders 1,
    ''' 2 and 5, the result is 6. A scale with no grades gives NULL from MAX, which becomes 1.
    ''' </summary>
    Private Sub loadOrder()
        Dim dtDetails As DataTable = New DataTable
        Dim sSQL As String = "SELECT MAX(GradeSlNo)+1 AS orderNo FROM USAGradeMaster WHERE GradeTypeId=" & cboType.SelectedValue
        dtDetails = getDataTable(sSQL, Nothing, Nothing)

        If dtDetails.Rows.Count > 0 Then
            If IsDBNull(dtDetails.Rows(0)("orderNo")) Then
                txtOrder.Text = 1
            Else
                txtOrder.Text = dtDetails.Rows(0)("orderNo")
            End If
        Else
            txtOrder.Text = 1
        End If
    End Sub
#End Region
#End Region
#Region "Form Event"
    ''' <summary>
    ''' init already sets both buttons through refreshForm; they are set again here from the same
    ''' permission checks.
    ''' </summary>
    Private Sub frmGrade_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            Call init()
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
            Dim cond As String
            ' In edit mode the record itself is left out, so its own unchanged values do not count
            ' as duplicates. For example, editing grade 150 in scale 3 gives " GradeTypeId=3 AND
            ' GradeId<>150".
            If editmode = True Then
                cond = " GradeTypeId=" & cboType.SelectedValue & " AND GradeId<>" & gradeId
            Else
                cond = " GradeTypeId=" & cboType.SelectedValue
            End If

            ' AndAlso stops at the first failed validator, so only one message is shown and focus
            ' goes to that field.
            If isValidSave(cond) AndAlso validMinPer(cond) AndAlso validMaxPer(cond) AndAlso ValidOthers(cond) Then
                Cursor = Cursors.WaitCursor
                save()
                refreshForm()
                cboType.Focus()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Call SelectGrade()
        ' The grade is loaded only when the dialog returned an id other than -1.
        If gSelectReturnId <> -1 Then
            Call loadGradedetails(gSelectReturnId)
            cboType.Focus()
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' The delete confirmation is shown only after isValidDelete passes; both must succeed
            ' before the row is removed and the form is refreshed.
            If isValidDelete() AndAlso uMsgBoxDelete(cnstFormCaption, "the Grade") Then
                Cursor = Cursors.WaitCursor
                Call delete()
                Call refreshForm()
                cboType.Focus()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            Call refreshForm()
            cboType.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
#Region "GridEvents"

    Private Sub gvGradeList_DoubleClick(sender As Object, e As EventArgs) Handles gvGradeList.DoubleClick
        Try
            Call loadGradelist()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub gvGradeList_KeyDown(sender As Object, e As KeyEventArgs) Handles gvGradeList.KeyDown
        Try
            If e.KeyValue = Keys.Return Then Call loadGradelist()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboType_KeyDown(sender As Object, e As KeyEventArgs) Handles cboType.KeyDown
        Try
            If e.KeyValue = Keys.Return Then txtGrade.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtGrade_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGrade.KeyDown
        Try
            If e.KeyValue = Keys.Return Then txtPoint.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtPoint_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPoint.KeyDown
        Try
            If e.KeyValue = Keys.Return Then txtMinPer.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtRemarks_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRemarks.KeyDown
        Try
            If e.KeyValue = Keys.Return Then btnSave.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtMinPer_KeyDown(sender As Object, e As KeyEventArgs) Handles txtMinPer.KeyDown
        Try
            If e.KeyValue = Keys.Return Then txtMaxPer.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtMaxPer_KeyDown(sender As Object, e As KeyEventArgs) Handles txtMaxPer.KeyDown
        Try
            If e.KeyValue = Keys.Return Then txtOrder.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtOrder_KeyDown(sender As Object, e As KeyEventArgs) Handles txtOrder.KeyDown
        Try
            If e.KeyValue = Keys.Return Then txtRemarks.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboType.SelectedIndexChanged
        Try
            ' The order is recalculated only while the combo itself has focus. This way, values
            ' set in code by refreshForm or loadGradelist, while focus is elsewhere, do not
            ' overwrite txtOrder.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboType" Then
                    If Not cboType.SelectedValue = -99999L Then
                        Call loadOrder()
                    Else
                        Call uTxtClear(txtOrder)
                    End If
                End If
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtMinPer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMinPer.KeyPress
        ' The four numeric boxes share the same decimalTextBox settings, so Order and Point accept
        ' the same keys as the percentages.
        Call decimalTextBox(sender, True, e, 2, False)
    End Sub
    Private Sub txtMaxPer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxPer.KeyPress
        Call decimalTextBox(sender, True, e, 2, False)
    End Sub
    Private Sub txtOrder_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtOrder.KeyPress
        Call decimalTextBox(sender, True, e, 2, False)
    End Sub
    Private Sub txtPoint_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPoint.KeyPress
        Call decimalTextBox(sender, True, e, 2, False)
    End Sub

    ''' <summary>
    ''' Paints column 3 by hand so repeated scale names look merged. The bottom line is drawn only
    ''' where the next row's name differs, the next row is blank, or the row is last. Text is drawn
    ''' only where the name differs from the previous row. For rows "A", "A", "B", row 0 shows text
    ''' with no line, row 1 shows a line with no text, and row 2 shows text. Setting e.Handled stops
    ''' the default painting.
    ''' </summary>
    Private Sub gvGradeList_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles gvGradeList.CellPainting
        If e.ColumnIndex = 3 AndAlso e.RowIndex <> -1 Then
            Using gridBrush As Brush = New SolidBrush(Me.gvGradeList.GridColor),
                backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                Using gridLinePen As Pen = New Pen(gridBrush)
                    ' Erase the cell.
                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                    ' Draw the grid lines (only the bottom line
                    ' and right line are drawn).
                    If e.RowIndex <> Me.gvGradeList.Rows.Count - 1 Then
                        ' Padding rows hold Nothing, so a closing line is drawn under the last
                        ' grade of the final scale.
                        If Me.gvGradeList.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                            If e.RowIndex < Me.gvGradeList.Rows.Count - 1 AndAlso
                                Me.gvGradeList.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                            End If
                        Else
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                    Else
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    End If
                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)

                    ' Draw the text content of the cell
                    If e.Value IsNot Nothing Then
                        ' When the previous row holds the same name, nothing is drawn, leaving the
                        ' cell blank beneath the first occurrence.
                        If e.RowIndex > 0 AndAlso
                                Me.gvGradeList.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString = e.Value.ToString() Then
                        Else
                            ' The text is drawn in black at a small offset inside the cell, using
                            ' the cell's font.
                            e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)

                        End If
                    End If
                    e.Handled = True
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Bands every column except 3 in alternating white and grey by row parity, so the merged scale
    ''' column keeps the plain white set in initGrid.
    ''' </summary>
    Private Sub gvGradeList_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles gvGradeList.CellFormatting
        If e.ColumnIndex <> 3 Then
            With gvGradeList
                If e.RowIndex Mod 2 = 0 Then
                    e.CellStyle.BackColor = Color.White
                Else
                    e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                End If
            End With
        End If
    End Sub
#End Region
End Class
