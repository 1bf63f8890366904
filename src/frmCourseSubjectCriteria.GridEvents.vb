' Handles the pop-up custom selection panel and the keyboard and editing behaviour of the criteria
' grid. The OK and Cancel buttons close the panel, rebuild or clear the Trial content, and
' re-enable the form. The shared chkLod flag stops the select-all check box and the list's item
' checks from setting each other off in a loop. On the grid, CellLeave records the cell being left
' in dgvItemRowIndex and dgvItemColIndex. CellEnter and SelectionChanged read that position, and
' CellEndEdit sets blnSelectionChange so that the next SelectionChanged moves the cursor one step
' forward. CellEnter also unlocks rows one at a time, in order.
Partial Public Class frmCourseSubjectCriteria
    Inherits System.Windows.Forms.Form

    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            ' The selection is saved first, so the branches below act on what the user has just
            ' confirmed.
            customOKSave()
            ' The Trial content is rebuilt from strarray only when index is positive and the panel
            ' was opened for the Trial list. For any other list this branch changes nothing.
            If index > 0 Then
                If cmbString = clscustomarray.Trial Then
                    contentDelete(clscustomarray.Trial)

                    customAdd(clscustomarray.Trial, strarray)

                    fillTool()
                End If
            Else
                ' In this branch the combo gets a fixed sentinel value and the Trial content is
                ' deleted, whatever list cmbString names.
                ctrl.SelectedValue = -9999
                contentDelete(clscustomarray.Trial)
                fillTool()
            End If

            ' This runs after the branches above, so with select-all ticked the combo ends with
            ' this second sentinel and the tool list is filled a second time.
            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
                fillTool()
            End If

            ctrl.Focus()
            PnlCustom.Visible = False
            ' The bulk enable comes first and the permission checks come after it, so
            ' isActionAvailable alone decides whether Save and Delete end up enabled.
            uEnableControls(True, dgvCourseSubjectCriteria, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, cboTerm, cboTrial, cboTool, txtMaxMark, txtCriteriaMaxmark, btnShow, btnSave, btnDelete)
            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        PnlCustom.Visible = False
        uEnableControls(True, dgvCourseSubjectCriteria, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, cboTerm, cboTrial, cboTool, txtMaxMark, txtCriteriaMaxmark, btnShow, btnSave, btnDelete)
        btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)

        ' count is a found flag. It starts at 0 and becomes 1 if any row's first column equals
        ' cmbString. The loop does not stop at the first match.
        Dim count As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For cou As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(cou).Item(0) = cmbString Then
                    count = 1
                End If
            Next
        Else
            cboTrial.SelectedValue = -9999
        End If
        ' When cmbString was not found, the Trial content is deleted only if the panel was for
        ' Trial and the combo has no selected item.
        If count = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Trial AndAlso ctrl.SelectedIndex = -1 Then
                contentDelete(clscustomarray.Trial)
            End If
        End If
        ' If the box was ticked, clearing it raises CheckedChanged with chkLod at 0, which unticks
        ' every list item.
        chkCustomSelectAll.Checked = False
    End Sub
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            ' chkLod is 1 only while lstCustom_ItemCheck is changing this box. In that case the
            ' items are left as they are, so one item's change does not reset the whole list.
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    ' Each item change raises lstCustom_ItemCheck, which may set this box again.
                    ' The chkLod guard it uses keeps that nested change from starting another pass
                    ' over the items.
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items.Item(i).Checked = True
                    Next
                Else
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items.Item(i).Checked = False
                    Next
                End If
            End If
            ' The flag is cleared on every path, so the next change made by the user is handled
            ' normally.
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' ItemCheck fires before the item's state changes. The item being changed is therefore judged
    ''' by e.NewValue and every other item by its current Checked value. Example: with three items,
    ''' items 0 and 1 ticked, and item 2 being ticked, no unchecked item is found and select-all
    ''' becomes ticked.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For i As Integer = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    ' A NewValue of 0 is CheckState.Unchecked. Select-all is cleared with chkLod
                    ' at 1, so its handler does not untick every item.
                    If e.NewValue = 0 Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If lstCustom.Items(i).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next
            ' This is reached only when every item will be checked. chkLod is 0 here, so
            ' CheckedChanged checks all items, and they are already checked.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Adds up the max-score cells of rows that have a criteria id. Val turns blank or non-numeric
    ''' text into 0. Example: scores 10 and 15, plus a row with score 5 but no id, give 25.
    ''' </summary>
    Private Sub calc_Total()
        Dim AnotherPoints As Decimal
        For Each row As DataGridViewRow In dgvCourseSubjectCriteria.Rows
            If row.Cells(cxAssessmentCriteriaId).Value <> Nothing Then
                AnotherPoints = AnotherPoints + Val(row.Cells(cxMaxScore).Value)
            End If
        Next
        txtCriteriaMaxmark.Text = CStr(AnotherPoints)
    End Sub
    ''' <summary>
    ''' The grid reuses one editing control across cells. Handlers are therefore removed before the
    ''' ones for the current column are added; otherwise they would pile up and fire more than once,
    ''' or in the wrong column.
    ''' </summary>
    Private Sub dgvCourseSubjectCriteria_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvCourseSubjectCriteria.EditingControlShowing
        Try

            dgvList.Visible = False
            ' All three variables point to the same TextBox. An editing control that is not a
            ' TextBox fails this conversion and ends in the Catch.
            Dim i As TextBox = e.Control
            Dim score As TextBox = e.Control
            Dim slOrder As TextBox = e.Control

            RemoveHandler i.TextChanged, AddressOf dgvTxbxCriteria_TextChanged
            RemoveHandler i.KeyDown, AddressOf dgvTxbxCriteria_KeyDown
            RemoveHandler i.Leave, AddressOf dgvTxbxCriteria_Leave

            RemoveHandler score.TextChanged, AddressOf dgvTxbxMaxScore_TextChanged
            RemoveHandler score.KeyPress, AddressOf dgvTxbxMaxScore_KeyPress
            RemoveHandler score.Leave, AddressOf dgvTxbxMaxScore_Leave

            RemoveHandler slOrder.KeyPress, AddressOf dgvTxbxSlOrder_KeyPress

            If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                AddHandler i.TextChanged, AddressOf dgvTxbxCriteria_TextChanged
                AddHandler i.KeyDown, AddressOf dgvTxbxCriteria_KeyDown
                AddHandler i.Leave, AddressOf dgvTxbxCriteria_Leave

            ElseIf dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxMaxScore Then
                score.ReadOnly = False
                ' Max score is limited to three characters, and the order column below to two.
                score.MaxLength = 3
                AddHandler score.TextChanged, AddressOf dgvTxbxMaxScore_TextChanged
                AddHandler score.KeyPress, AddressOf dgvTxbxMaxScore_KeyPress
                AddHandler score.Leave, AddressOf dgvTxbxMaxScore_Leave

            ElseIf dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxCriteriaOrder Then
                ' score and slOrder are the same control, so this clears ReadOnly on the order
                ' editor.
                score.ReadOnly = False
                slOrder.MaxLength = 2
                AddHandler slOrder.KeyPress, AddressOf dgvTxbxSlOrder_KeyPress

            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub dgvCourseSubjectCriteria_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvCourseSubjectCriteria.KeyDown
        Try
            If e.KeyCode = Keys.Down Then
                If dgvList.Visible = True Then
                    dgvList.Focus()
                    dgvList.Rows(0).Selected = True
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                If dgvList.Visible = True Then
                    dgvList.Focus()
                    dgvList.Rows(0).Selected = True
                Else
                    If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxCriteriaOrder Then
                        If dgvCourseSubjectCriteria.CurrentRow.Index = dgvCourseSubjectCriteria.Rows.Count - 1 Then
                            dgvCourseSubjectCriteria.Rows.Add()
                        Else
                            dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index + 1).Cells(cxAssessmentCriteria).Selected = True
                        End If
                    Else
                        If dgvCourseSubjectCriteria.Columns(dgvCourseSubjectCriteria.CurrentCell.ColumnIndex + 1).Visible = True Then
                            dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index).Cells(dgvCourseSubjectCriteria.CurrentCell.ColumnIndex + 1).Selected = True
                        Else
                            dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index).Cells(dgvCourseSubjectCriteria.CurrentCell.ColumnIndex + 2).Selected = True
                        End If
                    End If
                End If
                ' Suppressing the key stops the grid's own Enter move down, so only the move
                ' chosen above takes place.
                e.SuppressKeyPress = True
                e.Handled = True
                MyBase.OnKeyDown(e)
            ElseIf e.KeyCode = Keys.Delete Then

                If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then

                    ' A row with no tool-criteria id has not been saved, so it is only removed
                    ' from the grid. Saved rows go through isValidDelete and a confirmation before
                    ' the database delete.
                    If IsDBNull(dgvCourseSubjectCriteria.CurrentRow.Cells(cxCourseSubjectToolCriteriaId).Value) OrElse dgvCourseSubjectCriteria.CurrentRow.Cells(cxCourseSubjectToolCriteriaId).Value = Nothing Then
                        dgvCourseSubjectCriteria.Rows.Remove(dgvCourseSubjectCriteria.CurrentRow)
                        ' A blank row is appended after each removal so the grid keeps its row
                        ' count.
                        dgvCourseSubjectCriteria.Rows.Add()
                        updateGridStatus(dgvCourseSubjectCriteria)
                        ' After the removal the current row is the one that moved up. It is
                        ' painted white when the row above has both an id and an order.
                        If Not dgvCourseSubjectCriteria.CurrentRow.Index = 0 Then
                            If dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index - 1).Cells(cxAssessmentCriteriaId).Value <> Nothing And dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index - 1).Cells(cxCriteriaOrder).Value <> Nothing Then
                                For Each cel As DataGridViewCell In dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index).Cells
                                    cel.Style.BackColor = Color.White
                                Next
                            End If
                        End If
                        calc_Total()
                    Else
                        If isValidDelete() Then
                            If uMsgBoxDelete(cnstformCaption, " Course Subject Criteria") Then
                                deleteRecords("USACourseSubjectToolCriteria", "CourseSubjectToolCriteriaId=" & CLng(dgvCourseSubjectCriteria.CurrentRow.Cells(cxCourseSubjectToolCriteriaId).Value), conSchool, Nothing)
                                dgvCourseSubjectCriteria.Rows.Remove(dgvCourseSubjectCriteria.CurrentRow)
                                dgvCourseSubjectCriteria.Rows.Add()
                                updateGridStatus(dgvCourseSubjectCriteria)
                                If Not dgvCourseSubjectCriteria.CurrentRow.Index = 0 Then
                                    If dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index - 1).Cells(cxAssessmentCriteriaId).Value <> Nothing And dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index - 1).Cells(cxCriteriaOrder).Value <> Nothing Then
                                        For Each cel As DataGridViewCell In dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index).Cells
                                            cel.Style.BackColor = Color.White
                                        Next
                                    End If
                                End If
                                calc_Total()
                            End If
                        End If
                    End If

                ElseIf dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxMaxScore Then
                    ' Max score can be cleared only on rows whose existing-criteria cell is not
                    ' the string "True". The order can always be cleared.
                    If dgvCourseSubjectCriteria.CurrentRow.Cells(cxExistCriteria).Value <> "True" Then
                        dgvCourseSubjectCriteria.CurrentCell.Value = Nothing
                    End If

                ElseIf dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxCriteriaOrder Then
                    dgvCourseSubjectCriteria.CurrentCell.Value = Nothing
                End If

            ElseIf e.KeyCode = Keys.F12 Then
                If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                    If dgvCourseSubjectCriteria.CurrentRow.Cells(cxSlno).Value <> Nothing Then
                        ' F12 opens the criteria form as an MDI child, but only when the current
                        ' row has a serial number.
                        frmAssessmentCriteria.MdiParent = MainMenu
                        frmAssessmentCriteria.Show()
                        frmAssessmentCriteria.BringToFront()
                    End If
                End If
            ElseIf e.KeyCode = Keys.F11 Then
                If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                    If dgvCourseSubjectCriteria.CurrentRow.Cells(cxSlno).Value <> Nothing Then
                        Dim rec As Rectangle
                        With dgvCourseSubjectCriteria
                            ' The cell rectangle is relative to the grid. Adding the grid's Left
                            ' and Top places the list just below the cell in the grid's parent.
                            rec = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                            dgvList.Left = rec.Left + .Left
                            dgvList.Top = rec.Top + rec.Height + .Top
                        End With
                        dgvList.Columns(0).Visible = False

                        ' The list is shown only when it has rows, so Down and Enter above select
                        ' row 0 only when one exists.
                        If dgvList.Rows.Count = 0 Then
                            dgvList.Visible = False
                        Else
                            dgvList.Visible = True
                        End If

                        dgvListAutoHeight(dgvCourseSubjectCriteria)
                        addLastRow()
                    End If
                End If
            ElseIf e.KeyCode = Keys.Escape Then
                If dgvList.Visible = True Then
                    dgvList.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, cnstformCaption)
        End Try
    End Sub
    Private Sub dgvCourseSubjectCriteria_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectCriteria.CellLeave
        Try
            Dim cnt As String
            ' cnt is a String, so it holds "0". If the max query below throws, for example with no
            ' orders at all, the fallback still gives order 1.
            cnt = 0

            ' This saved position is what CellEnter and SelectionChanged compare against;
            ' CellLeave fires before the next cell's CellEnter.
            dgvItemRowIndex = dgvCourseSubjectCriteria.CurrentRow.Index
            dgvItemColIndex = dgvCourseSubjectCriteria.CurrentCell.ColumnIndex
            If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                ' Text typed without choosing a criteria leaves no id. The name and order are then
                ' wiped, so no unresolved name stays in the row.
                If dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteriaId).Value Is Nothing Or dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteriaId).Value Is DBNull.Value Then
                    dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteria).Value = Nothing
                    dgvCourseSubjectCriteria.CurrentRow.Cells(cxCriteriaOrder).Value = Nothing
                Else
                    ' OleDb binds parameters by position to the ?, so the parameter name is
                    ' ignored.
                    strQry = "Select CriteriaName from USACriteriaMaster Where CriteriaId=?"
                    omd = New OleDb.OleDbCommand(strQry, conSchool)
                    omd.Parameters.AddWithValue("@CriteriaId", dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteriaId).Value)
                    dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteria).Value = omd.ExecuteScalar

                    If dgvCourseSubjectCriteria.CurrentRow.Cells(cxCriteriaOrder).Value = Nothing Then
                        Try
                            ' The next order is one more than the largest order in the grid.
                            ' Example: orders 1, 2 and 5 give 6. Max on an empty sequence throws,
                            ' and the Catch then uses cnt "0" to give 1.
                            cnt = (From row As DataGridViewRow In dgvCourseSubjectCriteria.Rows
                                   Where row.Cells(cxCriteriaOrder).FormattedValue.ToString() <> String.Empty
                                   Select Convert.ToInt32(row.Cells(cxCriteriaOrder).FormattedValue)).Max.ToString()

                            dgvCourseSubjectCriteria.CurrentRow.Cells(cxCriteriaOrder).Value = CDbl(cnt) + 1
                        Catch ctd As Exception
                            dgvCourseSubjectCriteria.CurrentRow.Cells(cxCriteriaOrder).Value = CDbl(cnt) + 1
                        End Try
                    End If

                    ' isExistCriteria is passed this row's index, so a match found elsewhere
                    ' clears this row's id, name and order and puts the selection back on its
                    ' criteria cell.
                    If isExistCriteria(dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteriaId).Value, dgvCourseSubjectCriteria.CurrentRow.Index) = True Then
                        uMsgE("Criteria already added")

                        dgvCourseSubjectCriteria.ClearSelection()
                        dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteria).Selected = True
                        dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteria).Value = Nothing
                        dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteriaId).Value = Nothing
                        dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxCriteriaOrder).Value = Nothing
                        dgvCourseSubjectCriteria.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvCourseSubjectCriteria_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectCriteria.CellEnter

        Try
            ' A row after the first becomes editable only when the row above has a criteria id.
            ' Its serial number is the one above plus one; example: 3 above gives 4.
            If dgvCourseSubjectCriteria.CurrentRow.Index <> 0 Then
                If dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index - 1).Cells(cxAssessmentCriteriaId).Value <> Nothing Then
                    If dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index).Cells(cxExistCriteria).Value <> "True" Then
                        dgvCourseSubjectCriteria.CurrentRow.DefaultCellStyle.BackColor = Color.White
                        dgvCourseSubjectCriteria.CurrentRow.Cells(cxSlno).Value = Val(dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index - 1).Cells(cxSlno).Value) + 1
                        dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteria).ReadOnly = False
                        dgvCourseSubjectCriteria.CurrentRow.Cells(cxMaxScore).ReadOnly = False
                        dgvCourseSubjectCriteria.CurrentRow.Cells(cxCriteriaOrder).ReadOnly = False
                    Else
                        ' Rows that already exist are greyed, and their criteria and score cells
                        ' are locked. Only their order stays editable.
                        dgvCourseSubjectCriteria.CurrentRow.DefaultCellStyle.BackColor = gInactiveRowColor
                        dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteria).ReadOnly = True
                        dgvCourseSubjectCriteria.CurrentRow.Cells(cxMaxScore).ReadOnly = True
                        dgvCourseSubjectCriteria.CurrentRow.Cells(cxCriteriaOrder).ReadOnly = False
                        dgvCourseSubjectCriteria.CurrentRow.Cells(cxSlno).Value = Val(dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index - 1).Cells(cxSlno).Value) + 1
                    End If
                End If
            End If

            If dgvCourseSubjectCriteria.CurrentRow.Index <> (dgvCourseSubjectCriteria.RowCount - 1) Then
                ' The next row is locked and greyed while it has no id, so rows can only be filled
                ' in sequence.
                If dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index + 1).Cells(cxAssessmentCriteriaId).Value = Nothing Then
                    dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index + 1).ReadOnly = True
                    dgvCourseSubjectCriteria.Rows(dgvCourseSubjectCriteria.CurrentRow.Index + 1).DefaultCellStyle.BackColor = gInactiveRowColor
                End If
            End If

            If dgvCourseSubjectCriteria.CurrentRow.Cells(cxExistCriteria).Value = "True" Then
                dgvCourseSubjectCriteria.CurrentRow.ReadOnly = True
                dgvCourseSubjectCriteria.CurrentRow.Cells(cxCriteriaOrder).ReadOnly = False
            End If

            ' Moving up from the last row left, or into another column, hides the pop-up list.
            If dgvCourseSubjectCriteria.CurrentRow.Index < dgvItemRowIndex Then
                dgvList.Visible = False
                dgvCourseSubjectCriteria.Focus()
            ElseIf dgvCourseSubjectCriteria.CurrentCell.ColumnIndex <> dgvItemColIndex Then
                dgvList.Visible = False
                dgvCourseSubjectCriteria.Focus()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub dgvCourseSubjectCriteria_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectCriteria.CellEndEdit
        Try
            ' The flag makes the next SelectionChanged move the cursor forward from the position
            ' saved here.
            blnSelectionChange = True
            dgvItemColIndex = dgvCourseSubjectCriteria.CurrentCell.ColumnIndex
            dgvItemRowIndex = dgvCourseSubjectCriteria.CurrentRow.Index
            If dgvList.Visible = True Then
                dgvList.Focus()
            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvCourseSubjectCriteria_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCourseSubjectCriteria.SelectionChanged
        Try
            ' The flag is used once and only while the pop-up list is hidden. If the list is
            ' shown, CellEndEdit has sent focus to it and the cursor stays where it is.
            If blnSelectionChange = True And dgvList.Visible = False Then
                blnSelectionChange = False
                ' Column index 6 is treated as the row's last stop, so the move goes to the next
                ' row's criteria cell when such a row exists. Otherwise the move goes to the next
                ' column, or the one after it if the next is hidden; example: column 3 with column
                ' 4 hidden goes to column 5.
                If dgvItemColIndex = 6 Then
                    If dgvItemRowIndex < dgvCourseSubjectCriteria.Rows.Count - 1 Then
                        dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex + 1).Cells(cxAssessmentCriteria)
                        dgvCourseSubjectCriteria.CurrentCell.Selected = True
                    End If
                ElseIf dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(dgvItemColIndex + 1).Visible = True Then
                    dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(dgvItemColIndex + 1)
                    dgvCourseSubjectCriteria.CurrentCell.Selected = True
                Else
                    dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(dgvItemColIndex + 2)
                    dgvCourseSubjectCriteria.CurrentCell.Selected = True
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
End Class
