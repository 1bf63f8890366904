' Maintains remark records in the USARemarks table, each tied to a category in USARemarksCategory,
' through a grid that lists every remark, a text box, a category combo and Save, Edit and Delete
' buttons. On load, init builds the grid, the in-memory custom-selection table in dsCustom and the
' checkbox list, and then refreshForm resets state and refills the combo and grid. Picking a
' remark from the grid or the select dialog sets remarksId and switches to edit mode, and save and
' delete then act on that id. Choosing combo value -9998 opens pnlCustom, whose checked Ids are
' stored in dsCustom and later joined into cboCategory.Tag by getCategoryId, so that one save can
' insert the remark under several categories. Form fields such as remarksId, editMode, index,
' strarray, ctrl and cmbString carry state between these handlers.
Imports System.Data.OleDb
Public Class frmRemarks
    Private Const cnstFormCaption As String = "Remarks"

    ''' <summary>
    ''' fillGrid always adds at least this many rows, so the grid looks full even with few remarks.
    ''' The padding rows hold Nothing in every cell, and loadRemarks and the CellPainting handler
    ''' both allow for that.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25
    Private editMode As Boolean
    ''' <summary>
    ''' A value of -1 means no record is loaded (new mode), and refreshForm sets it back.
    ''' isValidSave and isValidDelete refuse any id up to 100 other than -1 as a predefined remark.
    ''' </summary>
    Private remarksId As Long = -1

    'grid
    Private Const cxCategoryId As Byte = 0
    ''' <summary>
    ''' Column indexes follow the header order given in initGrid. fillGrid, loadRemarks and the
    ''' painting and formatting handlers read cells through these constants.
    ''' </summary>
    Private Const cxCategory As Byte = 1
    Private Const cxRemarksId As Byte = 2
    Private Const cxRemarks As Byte = 3
    ''' <summary>
    ''' Reused by fillGrid and loadRemarks, and replaced by a new table on each query.
    ''' </summary>
    Private dt As New DataTable
    Dim clscustomarray As New clsCustomArray
    ''' <summary>
    ''' chkLod is a re-entrancy flag: lstCustom_ItemCheck sets it to 1 while it unchecks the
    ''' select-all box, so the box's CheckedChanged handler does not then uncheck every item. index
    ''' holds the number of checked items found by customOKk, and customAdd reads it.
    ''' </summary>
    Private chkLod, index As Integer
    ''' <summary>
    ''' Starts with 51 slots, and customOKk grows it when the list has more items than that.
    ''' </summary>
    Private strarray(50) As Integer
    ''' <summary>
    ''' Records which custom list the panel was opened for. Only clscustomarray.Category is assigned
    ''' in this form.
    ''' </summary>
    Dim cmbString As String
    ''' <summary>
    ''' Holds a single table with Name, Condition and Id columns, created by customok, with at most
    ''' one row per custom list name after contentDelete and customAdd.
    ''' </summary>
    Dim dsCustom As New DataSet
    ''' <summary>
    ''' The combo whose custom panel is open. It is set in cboCategory_SelectedIndexChanged and used
    ''' by the OK and Cancel handlers.
    ''' </summary>
    Private ctrl As ComboBox
    ''' <summary>
    ''' Ids split from the stored dsCustom row, used by listCheck to re-check items when the panel
    ''' is reopened.
    ''' </summary>
    Dim arrayId As Array
    ''' <summary>
    ''' customCourseId is the comma-joined Id list built by customAdd. getCategoryId copies it into
    ''' cboCategory.Tag when the combo value is -9998.
    ''' </summary>
    Dim courseId, customCourseId, showInReport As String
    '====================================================================================================================================================

#Region "Init"
    ''' <summary>
    ''' Order matters here: customok must create dsCustom.Tables(0) before refreshForm calls
    ''' contentDelete, which indexes that table. listLoad must define the list columns before
    ''' listCheck fills them.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call customok()
        Call listLoad()
        Call refreshForm()
    End Sub

    Private Sub initForm()
        Call showTitleIcon(Me)
        Call initGrid()
    End Sub

    Private Sub initGrid()
        Call uDgdfillHeader(dgvRemarks, {"CategoryId", "Category", "RemarksId", "Remarks"})
        Call uDgdSetColumnWidthAuto(dgvRemarks, {0, 2, 0, 6})
        Call udgdColumnAlign(dgvRemarks, DataGridViewContentAlignment.MiddleLeft, {cxRemarks, cxCategory})
        Call udgdColumnNotSortable(dgvRemarks, {cxRemarks, cxCategory})
        With dgvRemarks
            ' With WrapMode True and AllCellsExceptHeaders row sizing below, long remarks wrap in
            ' this fill column and their rows grow taller instead of being cut off.
            .Columns(cxRemarks).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' Both visible columns are read-only, so text changes go through txtRemarks and Save
            ' rather than through the grid.
            .Columns(cxRemarks).ReadOnly = True
            .Columns(cxCategory).ReadOnly = True
            .RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        End With
    End Sub

    ''' <summary>
    ''' Returns the form to new mode. It clears the loaded id, hides the custom panel, drops the
    ''' stored custom category selection and reloads the combo and grid.
    ''' </summary>
    Private Sub refreshForm()
        remarksId = -1
        pnlCustom.Visible = False
        Call uEnableControls(True, txtRemarks, btnSave, btnEdit, btnDelete, dgvRemarks)
        ' With the Category row removed, the next time the custom panel opens no items are
        ' pre-checked.
        Call contentDelete(clscustomarray.Category)
        chkCustomSelectAll.Checked = False
        Call fillCategory()
        Call fillGrid()
        editMode = changeMode(Me, cnstFormCaption, False)
        Call uTxtClear(txtRemarks)
        txtRemarks.Select()


        ' uEnableControls above turns every button on. These permission checks must come after it,
        ' or buttons the user may not use would stay enabled.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' Used in new mode. It fills the combo from the same table and sort as fillEditCategory,
    ''' differing only in the flag arguments.
    ''' </summary>
    Private Sub fillCategory()
        cboCategory.DataSource = Nothing
        Call ucboFillBySort("CategoryId", "CategoryName", "USARemarksCategory ", cboCategory, conSchool, True, True, False, False, False, "1", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Used when an existing remark is loaded, before its category is assigned to SelectedValue.
    ''' </summary>
    Private Sub fillEditCategory()
        cboCategory.DataSource = Nothing
        Call ucboFillBySort("CategoryId", "CategoryName", "USARemarksCategory ", cboCategory, conSchool, False, False, True, False, False, "1", "Asc", "", Nothing)
    End Sub

    Private Sub fillGrid()
        Dim sql As String
        ' Sorting by category and then by remark keeps rows of one category next to each other,
        ' which dgvRemarks_CellPainting relies on to merge the category cells into one block.
        sql = "SELECT RemarksId,Remarks,USARemarks.CategoryId,CategoryName FROM USARemarksCategory INNER JOIN USARemarks ON USARemarksCategory.CategoryId = USARemarks.CategoryId WHERE 1=1 ORDER BY USARemarksCategory.CategoryId,Remarks"
        dt = New DataTable

        dt = getDataTable(sql, Nothing, Nothing)
        With dgvRemarks
            .Rows.Clear()
            ' Rows are added in advance, and the loop adds more only when the data runs past them.
            ' For example, 30 remarks fill rows 0 to 24 and then add rows 25 to 29, giving 30
            ' rows, while 10 remarks leave 15 blank padding rows out of 25.
            .Rows.Add(cnstGridMinRows)

            For i = 0 To dt.Rows.Count - 1
                If i >= .Rows.Count Then .Rows.Add()
                .Rows(i).Cells(cxCategoryId).Value = dt.Rows(i)("CategoryId")
                .Rows(i).Cells(cxCategory).Value = dt.Rows(i)("CategoryName")
                .Rows(i).Cells(cxRemarksId).Value = dt.Rows(i)("RemarksId")
                ' cnstFormCaption, "Remarks", also serves as the name of the text column.
                .Rows(i).Cells(cxRemarks).Value = dt.Rows(i)(cnstFormCaption)
            Next
        End With
        dt.Dispose()
    End Sub

#End Region

#Region "Save"

    ''' <summary>
    ''' Checks run in order, and the first failure shows its message, focuses the field and returns
    ''' False. The duplicate check therefore runs before the predefined-id check.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If String.IsNullOrWhiteSpace(txtRemarks.Text) Then
            Call uMsgE("Enter Remarks")
            txtRemarks.Focus()
            Return False
        ElseIf cboCategory.SelectedValue = -99999 Then
            Call uMsgE("Select Category")
            cboCategory.Focus()
            Return False
        ElseIf isExistRemarks() Then
            Call uMsgExists(cnstFormCaption)
            txtRemarks.Focus()
            Return False
        ElseIf remarksId <> -1 And remarksId <= 100 Then
            Call uMsgE("Modification is not possible for predefined Remarks")
            txtRemarks.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True only when a row with the same text exists in the single selected category. For
    ''' -9999 and -9998, which cover several categories, it returns False, and save filters
    ''' duplicates per category instead. ExecuteScalar gives Nothing when no row matches, so the
    ''' comparison with 1 is False.
    ''' </summary>
    Private Function isExistRemarks() As Boolean
        Dim cmd As New OleDbCommand
        Dim sql As String
        Dim editExample As String
        If cboCategory.SelectedValue <> -9999 And cboCategory.SelectedValue <> -9998 Then

            If editMode Then
                ' In edit mode the loaded row is excluded, so saving it with unchanged text is not
                ' counted as a duplicate. For example, editing id 120 appends " AND
                ' RemarksId<>120".
                editExample = " AND RemarksId<>" & remarksId
            Else
                editExample = " AND 1=1"
            End If
            sql = "SELECT 1 From USARemarksCategory INNER JOIN USARemarks ON USARemarksCategory.CategoryId = USARemarks.CategoryId
                  Where Remarks=" & strSQL(txtRemarks.Text) & "And USARemarks.CategoryId = " & cboCategory.SelectedValue & editExample

            cmd = New OleDbCommand(sql, conSchool)
            If cmd.ExecuteScalar() = 1 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function



    ''' <summary>
    ''' Runs inside the caller's transaction. It resolves the target categories into
    ''' cboCategory.Tag, reads those categories and all remarks once, and then loops over the
    ''' categories. In new mode it inserts one row per category that lacks the same text. In edit
    ''' mode it updates the loaded row with the first category that has no conflict and stops, or
    ''' shows the exists message and stops.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDb.OleDbTransaction)
        Call getCategoryId()
        Dim cmd As New OleDbCommand
        Dim dtRemarksCategory As New DataTable
        Dim dtRemarks As New DataTable
        Dim htFlds As New Hashtable

        ' Tag holds a comma list, so "3,5,7" becomes IN (3,5,7) and a single category 4 becomes IN
        ' (4).
        dtRemarksCategory = getDataTable("SELECT CategoryId FROM USARemarksCategory where CategoryId in (" & cboCategory.Tag & ")", conSchool, tranObj)
        ' All remarks are read once and then filtered in memory with DataTable.Select for each
        ' category, instead of running one query per category.
        dtRemarks = getDataTable("SELECT CategoryId,RemarksId,Remarks From USARemarks ", conSchool, tranObj)

        Dim drRemarks() As DataRow

        For i = 0 To dtRemarksCategory.Rows.Count - 1
            If editMode = False Then
                'check if record already exist
                drRemarks = dtRemarks.Select("CategoryId=" & dtRemarksCategory.Rows(i)("CategoryId") & " And Remarks=" & strSQL(txtRemarks.Text))
            Else
                drRemarks = dtRemarks.Select("CategoryId=" & dtRemarksCategory.Rows(i)("CategoryId") & " And Remarks=" & strSQL(txtRemarks.Text) & "And RemarksId <> " & remarksId)
                'edit case, if no other record exists with same remarks and category combination then update, else show error
                If drRemarks.Count = 0 Then
                    htFlds = New Hashtable
                    htFlds.Add("CategoryId", dtRemarksCategory.Rows(i)("CategoryId"))
                    htFlds.Add(cnstFormCaption, strSQL(txtRemarks.Text))
                    saveRecords("USARemarks", htFlds, "RemarksId=" & remarksId, conSchool, tranObj)
                    ' Exit For means edit mode updates only one row, even when Tag lists several
                    ' categories.
                    Exit For
                End If
            End If

            'insert case, if not record exist with both combinations then insert 
            If editMode = False Then
                ' In new mode, categories that already hold the text are skipped without a
                ' message. For example, with Tag "3,5" and the text already under 5, only category
                ' 3 gets a new row.
                If drRemarks.Count <= 0 Then
                    htFlds = New Hashtable
                    htFlds.Add("CategoryId", dtRemarksCategory.Rows(i)("CategoryId"))
                    ' Each inserted row gets its own id. remarksId ends up holding the last one
                    ' until refreshForm resets it after the commit.
                    remarksId = getNewUnreservedId("RemarksId", "USARemarks", conSchool, tranObj)
                    htFlds.Add("RemarksId", remarksId)
                    htFlds.Add(cnstFormCaption, strSQL(txtRemarks.Text))
                    saveRecords("USARemarks", htFlds, "", conSchool, tranObj)
                End If
            Else
                ' Reached only in edit mode, when another row with the same text and category
                ' exists.
                uMsgExists(cnstFormCaption)
                Exit For
            End If
        Next
    End Sub
#End Region

#Region "Load"
    ''' <summary>
    ''' Sets up the shared frmSelect dialog to list category and remark from the same join and order
    ''' as the grid, then shows it modally. The chosen id comes back through gSelectReturnId, which
    ''' btnEdit_Click reads.
    ''' </summary>
    Private Sub selectRemarks()
        With frmSelect
            Call .LoadSelectDet("RemarksId", "CategoryName", cnstFormCaption,
                            "''",
                            "''",
                            "''",
                            "''",
                            "''",
                            "''",
                            "''",
                            "''")
            .currTable = "USARemarksCategory INNER JOIN USARemarks ON USARemarksCategory.CategoryId = USARemarks.CategoryId"
            .currOrderBy = "USARemarksCategory.CategoryId,Remarks"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 11
            .currTop = Me.Location.Y + 168
            .currConn = conSchool
            .currWhere = "1=1 "
            .currFormHW(270, 490)
            .currFormHW(dgvRemarks.Height, dgvRemarks.Width)
            .currCapName1 = "Category"
            .currCapName2 = cnstFormCaption
            Call .currColWidth(2, 6, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 2
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' Calls refreshForm first to clear any earlier state, then loads the one remark by id. If a
    ''' row is found, it switches to edit mode and fills the text box and combo. remarksId is taken
    ''' from gSelectReturnId, which equals id when called from btnEdit_Click.
    ''' </summary>
    Private Sub loadRemarks(ByVal id As Long)
        Call refreshForm()
        Dim sql As String
        sql = "SELECT RemarksId,Remarks,USARemarks.CategoryId,CategoryName FROM USARemarksCategory INNER JOIN USARemarks ON USARemarksCategory.CategoryId = USARemarks.CategoryId WHERE RemarksId=" & id
        dt = New DataTable

        dt = getDataTable(sql, Nothing, Nothing)

        If dt.Rows.Count > 0 Then
            editMode = changeMode(Me, cnstFormCaption, True)
            txtRemarks.Text = dt.Rows(0)(cnstFormCaption)
            Call fillEditCategory()
            ' The edit list is filled first so that this category value exists among the combo
            ' items when it is selected.
            cboCategory.SelectedValue = dt.Rows(0)("CategoryId")
            remarksId = gSelectReturnId
            ' In edit mode Save follows the edit permission rather than the save permission.
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

#End Region

#Region "Delete"

    ''' <summary>
    ''' Deletion needs a loaded record (edit mode) whose id is not in the predefined range.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If editMode = False Then
            Call uMsgD("in 'New' Mode")
            Return False
        ElseIf remarksId <> -1 And remarksId <= 100 Then
            Call uMsgE("Deletion is not possible for predefined Remarks")
            txtRemarks.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub delete()
        ' Deletes the single row matching the id loaded in edit mode.
        deleteRecords("USARemarks", "RemarksId=" & remarksId, Nothing, Nothing)
    End Sub

#End Region

    ''' <summary>
    ''' Loads from the current grid row's cells instead of the database. Blank padding rows hold
    ''' Nothing, which Visual Basic compares as 0, so they are ignored. Unlike the overload taking
    ''' an id, it does not call refreshForm first.
    ''' </summary>
    Private Sub loadRemarks()
        If dgvRemarks.CurrentRow.Cells(cxRemarksId).Value <> 0 Then
            remarksId = dgvRemarks.CurrentRow.Cells(cxRemarksId).Value
            txtRemarks.Text = dgvRemarks.CurrentRow.Cells(cxRemarks).Value
            Call fillEditCategory()
            cboCategory.SelectedValue = dgvRemarks.CurrentRow.Cells(cxCategoryId).Value
            editMode = changeMode(Me, cnstFormCaption, True)
            txtRemarks.Focus()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

    ''' <summary>
    ''' Writes the target category Ids as a comma list into cboCategory.Tag for save. For -9999 it
    ''' joins the Id of every combo item from index 2 onward, skipping the first two items as
    ''' listCheck also does. If items 2 to 4 have Ids 3, 5 and 7, Tag becomes "3,5,7".
    ''' </summary>
    Private Sub getCategoryId()
        cboCategory.Tag = ""
        If cboCategory.SelectedValue = -9999 Then
            For i = 2 To cboCategory.Items.Count - 1
                If i = 2 Then
                    Dim rowView As DataRowView = cboCategory.Items(i)
                    cboCategory.Tag = rowView("Id").ToString()
                Else
                    Dim rowView As DataRowView = cboCategory.Items(i)
                    cboCategory.Tag += "," & rowView("Id").ToString()
                End If
            Next
        ElseIf cboCategory.SelectedValue = -9998 Then
            cboCategory.Tag = customCourseId
        Else
            cboCategory.Tag = cboCategory.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Joins the first index entries of value into customCourseId and appends a dsCustom row
    ''' holding Name, an IN condition and that Id list. With index 2 and value starting {4, 9}, Id
    ''' is "4,9" and Condition is Name &amp; " IN(4,9) ". The caller removes the old row for the
    ''' name first.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)

        dsCustom.AcceptChanges()

        Dim str As String, rowIndex As Integer


        For i As Integer = 0 To index - 1
            If (i = 0) Then
                customCourseId = value(i)
            Else
                customCourseId = customCourseId & "," & value(i)
            End If

        Next

        str = Name & " IN(" & customCourseId & ") "

        rowIndex = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(rowIndex).Item("Name") = Name
        dsCustom.Tables(0).Rows(rowIndex).Item("Condition") = str
        dsCustom.Tables(0).Rows(rowIndex).Item("Id") = customCourseId
    End Sub

    ''' <summary>
    ''' Rebuilds lstCustom from the combo items from index 2 onward, then re-checks the items whose
    ''' Id appears in the stored dsCustom row for Name. The panel therefore reopens with the
    ''' previous selection.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If IsNothing(arrayId) = False Then Array.Clear(arrayId, 0, arrayId.Length)


        lstCustom.Items.Clear()
        If cbo.Name = cboCategory.Name Then
            For i As Integer = 2 To cbo.Items.Count - 1
                Dim lstItem As New ListViewItem
                ' A new ListViewItem already has an empty SubItems(0), so these become SubItems(1)
                ' and (2), matching the hidden Id and visible Name columns that listLoad defines.
                lstItem.SubItems.Add(cbo.Items(i)(0))
                lstItem.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lstItem)
            Next
        Else

            For i As Integer = 2 To cbo.Items.Count - 1

                Dim lstItem As New ListViewItem
                lstItem.SubItems.Add(cbo.Items(i)(0))
                lstItem.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lstItem)

            Next

        End If

        For x As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1

            If dsCustom.Tables(0).Rows(x).Item("Name") = Name Then
                ' If several rows carried the same Name the last would win, but contentDelete
                ' before customAdd leaves at most one.
                arrayId = Split(dsCustom.Tables(0).Rows(x).Item("Id"), ",")
            End If

        Next


        If IsNothing(arrayId) = False Then

            For y = 0 To arrayId.Length - 1
                For z = 0 To lstCustom.Items.Count - 1
                    ' Ids are compared as text. Each item checked here raises lstCustom_ItemCheck,
                    ' which keeps the select-all box in step.
                    If arrayId(y) = lstCustom.Items(z).SubItems(1).Text Then
                        lstCustom.Items(z).Checked = True
                    End If

                Next
            Next

        End If

        Exit Sub


    End Sub

    ''' <summary>
    ''' Places the panel directly below the combo. The group box offsets are added because the
    ''' combo's position is relative to grpRemarks. Main controls are disabled while the panel is
    ''' open.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        uEnableControls(False, txtRemarks, btnSave, btnEdit, btnDelete, dgvRemarks)
        pnlCustom.Focus()

        pnlCustom.Location = New Point(cbo.Left + grpRemarks.Left, cbo.Top + cbo.Height + grpRemarks.Top)
        pnlCustom.BringToFront()

    End Sub

    ''' <summary>
    ''' Three columns: a narrow checkbox column, the Id column at width 0 so it is hidden but
    ''' readable by listCheck and customOKk, and the visible Name column. Headers are hidden.
    ''' </summary>
    Private Sub listLoad()

        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)

        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)

        lstCustom.GridLines = False
        lstCustom.MultiSelect = False

        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None

    End Sub

    ''' <summary>
    ''' Delete only marks rows. They are removed at AcceptChanges after the loop, so the row indexes
    ''' stay valid while looping.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If

            Next
            dsCustom.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' Copies the Id of each checked item into the next free slot of strarray and leaves the count
    ''' in index. For example, with five items where the 2nd and 4th are checked, strarray(0) and
    ''' (1) receive their Ids and index ends at 2.
    ''' </summary>
    Private Sub customOKk()

        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i As Integer = 0 To lstCustom.Items.Count - 1

            If lstCustom.Items(i).Checked Then
                ' strarray is grown above to a slot for every list item. The Id text is converted
                ' to Integer on assignment.
                strarray(index) = (lstCustom.Items(i).SubItems(1).Text)
                index = index + 1

            End If
        Next

        Return

    End Sub
    ''' <summary>
    ''' Creates dsCustom's only table and its columns. It is called once from init, before any
    ''' contentDelete or customAdd.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()

        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub

    ''' <summary>
    ''' When chkLod is 0 the box's new state is copied to every item. When ItemCheck unchecks the
    ''' box it sets chkLod to 1 first, so the other items keep their checks.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged

        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item changes, so e.NewValue is used for the clicked item and
    ''' Checked for the rest. If any item would end unchecked, the select-all box is cleared under
    ''' chkLod = 1. If all would be checked, it is set.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck

        Try
            For i As Integer = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue = CheckState.Unchecked Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If Not lstCustom.Items(i).Checked Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next

            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try


    End Sub


    ''' <summary>
    ''' Collects the checked Ids. If any are checked and the panel was opened for Category, the
    ''' stored row is replaced. If none are checked, the combo goes to -9999 and the stored row is
    ''' removed. Setting SelectedValue here raises SelectedIndexChanged, but that handler acts only
    ''' while cboCategory is the active control.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            Call customOKk()

            If index > 0 Then
                If cmbString = clscustomarray.Category Then
                    Call contentDelete(clscustomarray.Category)
                    Call customAdd(clscustomarray.Category, strarray)

                End If

            Else
                ctrl.SelectedValue = -9999
                Call contentDelete(clscustomarray.Category)
            End If

            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
            End If
            ctrl.Focus()
            pnlCustom.Visible = False
            Call uEnableControls(True, txtRemarks, btnSave, btnEdit, btnDelete, dgvRemarks)

            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the panel and re-enables the controls. When dsCustom has no rows, the combo is set to
    ''' -9999. Lodchk stays 0 when no stored row matches cmbString, and then focus returns to the
    ''' combo.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False
        Call uEnableControls(True, txtRemarks, cboCategory, btnSave, btnEdit, btnDelete, dgvRemarks)

        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Dim Lodchk As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then

            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    Lodchk = 1
                End If
            Next
        Else
            cboCategory.SelectedValue = -9999
        End If

        If Lodchk = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Course AndAlso ctrl.SelectedIndex = -1 Then
                Call contentDelete(clscustomarray.Course)
            End If
        End If

        chkCustomSelectAll.Checked = False
    End Sub
#Region "control"

    ''' <summary>
    ''' Permissions are applied again after init, and the cursor is reset on both the success and
    ''' error paths.
    ''' </summary>
    Private Sub frmRemarks_Load(sender As Object, e As EventArgs) Handles Me.Load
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

    ''' <summary>
    ''' Enter moves the focus from the text box to the combo, and the combo's handler below moves it
    ''' on to Save.
    ''' </summary>
    Private Sub txtRemarks_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRemarks.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboCategory.Focus()
        End If
    End Sub

    Private Sub cboCategory_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCategory.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSave.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when cboCategory itself is the active control, so value changes made by fill calls
    ''' or by the panel buttons elsewhere pass through. Value -9998 opens the custom panel with the
    ''' earlier selection restored, and any other value hides the panel and drops the stored custom
    ''' selection.
    ''' </summary>
    Private Sub cboCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCategory.SelectedIndexChanged

        Try
            Cursor = Cursors.WaitCursor
            If IsNothing(Me.ActiveControl) = False Then

                If Me.ActiveControl.Name = "cboCategory" Then

                    If cboCategory.SelectedValue <> Nothing Then


                        ' Values -9998 and -99999 leave the select-all box as it is, and any other
                        ' value clears it.
                        If cboCategory.SelectedValue <> -9998 AndAlso cboCategory.SelectedValue <> -99999 Then
                            chkCustomSelectAll.Checked = False
                        End If
                        ctrl = cboCategory
                        If cboCategory.SelectedValue = -9998 Then
                            Call listCheck(clscustomarray.Category, cboCategory)
                            Call showSelectCustom(cboCategory)
                            cmbString = clscustomarray.Category
                            cboCategory.Focus()
                        Else
                            If IsNothing(arrayId) = False Then Array.Clear(arrayId, 0, arrayId.Length)
                            pnlCustom.Visible = False
                            Call uEnableControls(True, txtRemarks, btnSave, btnEdit, btnDelete, dgvRemarks)
                            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                            Call contentDelete(clscustomarray.Category)
                            cboCategory.Focus()
                        End If

                    End If
                End If
            End If
            Cursor = Cursors.Default

        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Validation runs before the transaction starts. tranFlag makes Rollback run only between
    ''' BeginTransaction and Commit, so an exception from refreshForm after the commit does not try
    ''' to roll back.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim trObj As OleDbTransaction
        Dim tranFlag As Boolean = False
        Try
            If isValidSave() Then
                Cursor = Cursors.WaitCursor
                trObj = conSchool.BeginTransaction()
                tranFlag = True
                Call save(trObj)
                trObj.Commit()
                tranFlag = False
                Call refreshForm()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If tranFlag Then trObj.Rollback()
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the select dialog, and loads a remark only when the dialog returns an id other than
    ''' -1.
    ''' </summary>
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            Cursor = Cursors.WaitCursor
            Call selectRemarks()
            If gSelectReturnId <> -1 Then
                Call loadRemarks(gSelectReturnId)
                txtRemarks.Focus()
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' AndAlso means the delete confirmation is shown only after isValidDelete passes.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            If isValidDelete() AndAlso uMsgBoxDelete(cnstFormCaption, " Remarks") Then
                Cursor = Cursors.WaitCursor
                Call delete()
                Call refreshForm()
                txtRemarks.Focus()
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
            Me.Close()
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Double-click and the Enter key below both load the current grid row into the edit fields.
    ''' </summary>
    Private Sub dgvRemarks_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRemarks.CellDoubleClick
        Try
            Call loadRemarks()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvRemarks_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvRemarks.KeyDown
        If e.KeyValue = Keys.Enter Then
            Call loadRemarks()
        End If
    End Sub
    ''' <summary>
    ''' Merges runs of equal category values into one block. A bottom line is drawn only where the
    ''' next row differs, is blank or does not exist, and the text only in a run's first row. For
    ''' categories A, A, B: row 0 shows A with no line, row 1 shows nothing but gets a line, and row
    ''' 2 shows B.
    ''' </summary>
    Private Sub dgvRemarks_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvRemarks.CellPainting

        If e.ColumnIndex = cxCategory AndAlso e.RowIndex <> -1 Then

            Using gridBrush As Brush = New SolidBrush(Me.dgvRemarks.GridColor), backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                Using gridLinePen As Pen = New Pen(gridBrush)

                    ' Clear cell.
                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                    ' Draw bottom grid line.
                    If e.RowIndex <> dgvRemarks.Rows.Count - 1 Then
                        ' Padding rows hold Nothing, so a line is always drawn under the last data
                        ' row.
                        If dgvRemarks.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                            If e.RowIndex < dgvRemarks.Rows.Count - 1 AndAlso dgvRemarks.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                            End If
                        Else
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                    Else
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    End If


                    ' Draw right grid line.
                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, _
                        e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)

                    ' Draw inherited content.
                    If e.Value IsNot Nothing Then
                        ' OrElse stops row 0 from reading row -1, and blank padding rows skip the
                        ' text because e.Value is Nothing.
                        If e.RowIndex <= 0 OrElse dgvRemarks.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                            e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, _
                                Brushes.Black, e.CellBounds.X + 2, _
                                e.CellBounds.Y + 5, StringFormat.GenericDefault)
                        End If
                    End If

                    ' Marks the cell as painted so the grid does not draw its default content over
                    ' the merged block.
                    e.Handled = True
                End Using
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Alternates white and gray by row index in every column except Category, which keeps its
    ''' default back color so the merged blocks painted above look continuous. For example, row 0 is
    ''' white and row 1 gray (224,224,224).
    ''' </summary>
    Private Sub dgvRemarks_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvRemarks.CellFormatting
        If e.ColumnIndex <> cxCategory AndAlso e.RowIndex Mod 2 = 0 Then
            e.CellStyle.BackColor = Color.White
        ElseIf e.ColumnIndex <> cxCategory AndAlso Not e.RowIndex Mod 2 = 0 Then
            e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
        End If
    End Sub

#End Region


End Class
