' Handles keyboard and mouse events for a course sub-subject entry grid and a pop-up subject list
' that appears beneath it. Typing or pressing F11 in the Subject column of the main grid places
' the pop-up under the current cell; Enter, a double-click, Escape or Up in the pop-up send the
' chosen id and name back to the main grid row held in the shared toolGridRowIndex. Rows are
' locked and greyed until the row before them holds a subject and a max score, and calc_Total sums
' the max scores into txtSubSubjectMaxMark whenever a score or row changes. Further handlers move
' focus through the selection combo boxes on Enter, cancel the custom panel, and delete or refresh
' records.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class frmCourseSubSubject
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles keys typed in the main grid's Subject edit box; it has no Handles clause, so it runs
    ''' only where it is attached with AddHandler. Down moves selection into the first pop-up row,
    ''' F12 opens the subject form, and F11 re-opens the pop-up under the cell.
    ''' </summary>
    Private Sub txtBoxTool_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Down Then
            If dgvsub.Visible = True Then
                ' Row 0 must exist here; the pop-up is made visible only when it has rows.
                dgvsub.Rows(0).Cells(cxPopTool).Selected = True
            End If
        ElseIf e.KeyValue = Keys.F12 Then
            If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                ' Only rows with a serial number react, so blank trailing rows cannot open the
                ' subject form or the pop-up.
                If dgvCourseSubSubject.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                    ' Opens frmSubject as an MDI child of MainMenu and raises it so it is not
                    ' hidden behind this form.
                    frmSubject.MdiParent = MainMenu
                    frmSubject.Show()
                    frmSubject.BringToFront()
                End If
            End If
        ElseIf e.KeyCode = Keys.F11 Then
            If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                If dgvCourseSubSubject.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                    With dgvCourseSubSubject
                        ' The cell rectangle is relative to the grid, so the grid's own Left and
                        ' Top are added to get form coordinates. Example: a cell at Left 120, Top
                        ' 44, Height 22 in a grid at 10,80 puts the pop-up at Left 130, Top 146,
                        ' just below the cell.
                        Dim rect As Rectangle = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                        dgvsub.Left = rect.Left + .Left
                        dgvsub.Top = rect.Top + rect.Height + .Top
                    End With
                    ' The id column stays hidden; it is read back when a choice is made.
                    dgvsub.Columns(cxPopToolId).Visible = False
                    If dgvsub.Rows.Count = 0 Then
                        dgvsub.Visible = False
                    Else
                        dgvsub.Visible = True
                    End If
                    dgvListAutoHeight(dgvCourseSubSubject)
                    addLastRow()
                End If
            End If
        End If
    End Sub
    Private Sub txtBoxTool_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' A blank Subject box clears both name and id, so calc_Total, which sums only rows
            ' with a SubjectId, drops this row.
            If String.IsNullOrWhiteSpace(sender.text) = True Then
                If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                    dgvCourseSubSubject.CurrentRow.Cells(cxSubject).Value = Nothing
                    dgvCourseSubSubject.CurrentRow.Cells(cxSubjectId).Value = Nothing
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub txtBoxMaxMark_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Commits the edit on every keystroke so the cell Value holds the text being typed;
            ' without it calc_Total would still read the old value.
            If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxMaxScore Then
                dgvCourseSubSubject.CommitEdit(DataGridViewDataErrorContexts.Commit)
                calc_Total()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Sums the MaxScore column over rows that have a SubjectId. Val returns 0 for empty or
    ''' non-numeric text. Example: scores 40 and 35.5 with ids plus 20 on a row without an id give
    ''' 75.5.
    ''' </summary>
    Private Sub calc_Total()
        Dim tmp_total As Decimal
        For Each dr As DataGridViewRow In dgvCourseSubSubject.Rows
            If dr.Cells(cxSubjectId).Value <> Nothing Then
                tmp_total += Val(dr.Cells(cxMaxScore).Value)
            End If
        Next
        txtSubSubjectMaxMark.Text = tmp_total
    End Sub
    ''' <summary>
    ''' Recalculates when the max score editor loses focus, catching values that TextChanged did not
    ''' see.
    ''' </summary>
    Private Sub txtBoxMaxMark_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxMaxScore Then
                calc_Total()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtBoxMaxMark_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Filters keystrokes through decimalTextBox only in the MaxScore and SlOrder columns;
        ' other columns accept any key.
        If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxMaxScore Or dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSlOrder Then
            decimalTextBox(sender, True, e, 2, False)
        End If
    End Sub
    ''' <summary>
    ''' Main grid key handling. Enter moves to the pop-up or the next editable cell, Delete clears a
    ''' row or cell, F12 and F11 act as in the edit box, and Escape hides the pop-up.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvCourseSubSubject.KeyDown
        Try
            If e.KeyCode = Keys.Down Then
                If dgvsub.Visible = True Then
                    dgvsub.Focus()
                    dgvsub.Rows(0).Selected = True
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                ' While the pop-up is showing, Enter moves focus into it rather than moving along
                ' the grid.
                If dgvsub.Visible = True Then
                    dgvsub.Focus()
                    dgvsub.Rows(0).Selected = True
                Else
                    If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxMaxScore Then
                        ' Enter on MaxScore in the last row adds a fresh row; otherwise it jumps
                        ' to the Subject cell of the next row.
                        If dgvCourseSubSubject.CurrentRow.Index = (dgvCourseSubSubject.Rows.Count() - 1) Then
                            dgvCourseSubSubject.Rows.Add()
                        Else
                            dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index + 1).Cells(cxSubject).Selected = True
                        End If
                    Else
                        ' The column to the right is taken if visible, otherwise the one after it,
                        ' so a single hidden column is skipped.
                        If dgvCourseSubSubject.Columns(dgvCourseSubSubject.CurrentCell.ColumnIndex + 1).Visible = True Then
                            dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index).Cells(dgvCourseSubSubject.CurrentCell.ColumnIndex + 1).Selected = True
                        Else
                            dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index).Cells(dgvCourseSubSubject.CurrentCell.ColumnIndex + 2).Selected = True
                        End If
                    End If
                End If
                ' Suppressing the key stops the grid's own Enter behaviour, which would move down
                ' a row and undo the cell chosen above.
                e.SuppressKeyPress = True
                e.Handled = True
                MyBase.OnKeyDown(e)
            ElseIf e.KeyCode = Keys.Delete Then
                If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                    ' A row with no trial id is removed at once; a row that has one is removed
                    ' only if isValidDelete agrees.
                    If (IsDBNull(dgvCourseSubSubject.CurrentRow.Cells(cxCourseSubSubjectTrialId).Value)) OrElse (dgvCourseSubSubject.CurrentRow.Cells(cxCourseSubSubjectTrialId).Value = Nothing) Then
                        dgvCourseSubSubject.Rows.Remove(dgvCourseSubSubject.CurrentRow)
                        ' A blank row is added for each one removed, so the row count stays the
                        ' same.
                        dgvCourseSubSubject.Rows.Add()
                        updateGridStatus(dgvCourseSubSubject)
                        ' The current row is whitened only when the row above holds both a
                        ' SubjectId and an SlOrder, which is the same rule that unlocks rows for
                        ' entry.
                        If dgvCourseSubSubject.CurrentRow.Index <> 0 AndAlso _
                            (dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index - 1).Cells(cxSubjectId).Value <> Nothing _
                             And dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index - 1).Cells(cxSlOrder).Value <> Nothing) Then
                            For Each Cell As DataGridViewCell In dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index).Cells
                                Cell.Style.BackColor() = Color.White
                            Next
                        End If
                        calc_Total()
                    ElseIf isValidDelete() = True Then
                        dgvCourseSubSubject.Rows.Remove(dgvCourseSubSubject.CurrentRow)
                        dgvCourseSubSubject.Rows.Add()
                        updateGridStatus(dgvCourseSubSubject)
                        If dgvCourseSubSubject.CurrentRow.Index <> 0 AndAlso _
                            (dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index - 1).Cells(cxSubjectId).Value <> Nothing _
                             And dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index - 1).Cells(cxSlOrder).Value <> Nothing) Then
                            For Each Cell As DataGridViewCell In dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index).Cells
                                Cell.Style.BackColor() = Color.White
                            Next
                        End If
                        calc_Total()
                    End If
                ElseIf dgvCourseSubSubject.CurrentCell.ColumnIndex = cxMaxScore Then
                    ' A max score on a row whose Exists cell is the string "True" cannot be
                    ' cleared with Delete.
                    If dgvCourseSubSubject.CurrentRow.Cells(cxExists).Value <> "True" Then
                        dgvCourseSubSubject.CurrentCell.Value = Nothing
                    End If
                ElseIf dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSlOrder Then
                    dgvCourseSubSubject.CurrentCell.Value = Nothing
                End If
            ElseIf e.KeyCode = Keys.F12 Then
                If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                    If dgvCourseSubSubject.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                        frmSubject.MdiParent = MainMenu
                        frmSubject.Show()
                        frmSubject.BringToFront()
                    End If
                End If
            ElseIf e.KeyCode = Keys.F11 Then
                If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                    If dgvCourseSubSubject.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                        With dgvCourseSubSubject
                            Dim rect As Rectangle = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                            dgvsub.Left = rect.Left + .Left
                            dgvsub.Top = rect.Top + rect.Height + .Top
                        End With
                        dgvsub.Columns(cxPopToolId).Visible = False
                        If dgvsub.Rows.Count = 0 Then
                            dgvsub.Visible = False
                        Else
                            dgvsub.Visible = True
                        End If
                        dgvListAutoHeight(dgvCourseSubSubject)
                        addLastRow()
                    End If
                End If
            ElseIf e.KeyCode = Keys.Escape Then
                If dgvsub.Visible = True Then
                    dgvsub.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Course Sub Subject")
        End Try
    End Sub
    ''' <summary>
    ''' Decides whether the row below the entered row may be edited. row_ind is the entered row's
    ''' index plus one, so it points to the next row; when the entered row is the last, row_ind
    ''' equals Rows.Count and nothing changes.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubSubject.RowEnter
        Try
            If dgvCourseSubSubject.Enabled = True Then
                updateGridStatus(dgvCourseSubSubject)
                Dim row_Current As DataGridViewRow = sender.CurrentRow
                Dim row_ind As Integer = dgvCourseSubSubject.Rows.IndexOf(row_Current) + 1
                If row_ind = 0 Or row_ind = -1 Then

                ElseIf row_ind = dgvCourseSubSubject.Rows.Count Then
                Else
                    ' The next row is unlocked and whitened if this row has a SubjectId and a
                    ' MaxScore and the next row is not marked Exists. It also stays open if it
                    ' already holds a subject. Otherwise it is made read-only and shown in
                    ' gInactiveRowColor.
                    If (dgvCourseSubSubject.Rows(row_ind - 1).Cells(cxSubjectId).Value <> Nothing And dgvCourseSubSubject.Rows(row_ind - 1).Cells(cxMaxScore).Value <> Nothing) And (dgvCourseSubSubject.Rows(row_ind).Cells(cxExists).Value <> "True") Then
                        dgvCourseSubSubject.Rows(row_ind).ReadOnly = False
                        dgvCourseSubSubject.Rows(row_ind).DefaultCellStyle.BackColor = Color.White
                    ElseIf dgvCourseSubSubject.Rows(row_ind).Cells(cxSubject).Value <> Nothing Then
                        dgvCourseSubSubject.Rows(row_ind).ReadOnly = False
                        dgvCourseSubSubject.Rows(row_ind).DefaultCellStyle.BackColor = Color.White
                    Else
                        dgvCourseSubSubject.Rows(row_ind).ReadOnly = True
                        dgvCourseSubSubject.Rows(row_ind).DefaultCellStyle.BackColor = gInactiveRowColor
                    End If
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' On leaving a row that is not the last, the row below is unlocked once the left row has a
    ''' SubjectId and a MaxScore. The total is then recalculated, so a score edited in that row is
    ''' counted.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubSubject.RowLeave
        Try
            If dgvCourseSubSubject.Enabled = True Then
                Dim row_Current As DataGridViewRow = sender.CurrentRow
                Dim row_ind As Integer = dgvCourseSubSubject.Rows.IndexOf(row_Current)
                If row_ind = dgvCourseSubSubject.Rows.Count - 1 Then
                Else
                    If dgvCourseSubSubject.Rows(row_ind).Cells(cxSubjectId).Value <> Nothing And dgvCourseSubSubject.Rows(row_ind).Cells(cxMaxScore).Value <> Nothing And dgvCourseSubSubject.Rows(row_ind + 1).Cells(cxExists).Value <> "True" Then
                        dgvCourseSubSubject.Rows(row_ind + 1).ReadOnly = False
                        dgvCourseSubSubject.Rows(row_ind + 1).DefaultCellStyle.BackColor = Color.White
                    ElseIf dgvCourseSubSubject.Visible = False Then
                        dgvCourseSubSubject.Rows(row_ind + 1).ReadOnly = True
                        dgvCourseSubSubject.Rows(row_ind + 1).DefaultCellStyle.BackColor = gInactiveRowColor
                    End If
                End If
                updateGridStatus(dgvCourseSubSubject)
                calc_Total()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Consumes the one-shot blnSelectionChange flag to move the current cell after an edit, but
    ''' only while the pop-up is hidden. From MaxScore it goes to the next row's Subject cell unless
    ''' this is the last row; from other columns it goes to the cell on the right if visible.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCourseSubSubject.SelectionChanged
        Try
            If blnSelectionChange = True And dgvsub.Visible = False Then
                blnSelectionChange = False
                If toolGridColIndex = cxMaxScore Then
                    If toolGridRowIndex < dgvCourseSubSubject.Rows.Count - 1 Then
                        dgvCourseSubSubject.CurrentCell = dgvCourseSubSubject.Rows(toolGridRowIndex + 1).Cells(cxSubject)
                        dgvCourseSubSubject.CurrentCell.Selected = True
                    End If
                Else
                    If dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(toolGridColIndex + 1).Visible = True Then
                        dgvCourseSubSubject.CurrentCell = dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(toolGridColIndex + 1)
                        dgvCourseSubSubject.CurrentCell.Selected = True
                    End If
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A double-click in the pop-up copies the chosen id and name into the row at toolGridRowIndex,
    ''' not the grid's current row. It then hides the list and moves to MaxScore, or to SlOrder when
    ''' maxScoreVisible is False.
    ''' </summary>
    Private Sub dgvTool_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvsub.CellDoubleClick
        Try
            If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubjectId).Value = dgvsub.CurrentRow.Cells(cxPopToolId).Value
                dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubject).Value = dgvsub.CurrentRow.Cells(cxPopTool).Value

                dgvsub.Visible = False
                ' Clears the old selection first so only the target cell is left selected.
                dgvCourseSubSubject.ClearSelection()

                If maxScoreVisible = True Then
                    dgvCourseSubSubject.CurrentCell = dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxMaxScore)
                Else
                    dgvCourseSubSubject.CurrentCell = dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSlOrder)
                End If
                dgvCourseSubSubject.CurrentCell.Selected = True
                dgvCourseSubSubject.Focus()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the custom panel and re-enables the selection controls. It then checks whether
    ''' cmbString appears in the first column of dsCustom's first table, with value set to 1 on a
    ''' match.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False

        uEnableControls(True, cboCourse, cboSubject, cboTerm, cboAssessment, cboTrial, btnView, btnRefresh)

        Dim value As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1 Step 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    value = 1
                End If
            Next
        Else
            ' An empty table sets cboTrial to -9999; value stays 0, so the reset below also runs.
            cboTrial.SelectedValue = -9999
        End If

        ' When cmbString was not found, ctrl takes focus. For Assessment or Trial with nothing
        ' selected, contentDelete is called for that type. ctrl is then set to -9999.
        If value = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Assessment Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Assessment)
                End If
            ElseIf cmbString = clscustomarray.Trial Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Trial)
                End If
            End If
            ctrl.SelectedValue = -9999
        End If
        chkCustomSelectAll.Checked = False
    End Sub

    ''' <summary>
    ''' Deletes the record inside a transaction on conSchool after validation and user confirmation.
    ''' isTrnBegun makes the catch roll back only a transaction that was begun and not yet
    ''' committed.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim sqlTRN As OleDbTransaction
        Dim isTrnBegun As Boolean = False

        Try
            If isValidDelete() = True AndAlso uMsgBoxDelete(cnstFormCaption, "Course Sub Subject") = True Then
                Me.Cursor = Cursors.WaitCursor
                sqlTRN = conSchool.BeginTransaction
                isTrnBegun = True
                Call delete(sqlTRN)
                sqlTRN.Commit()
                isTrnBegun = False
                ' The form is refreshed only after a successful commit, and focus returns to the
                ' first combo box.
                refreshForm()
                cboSection.Focus()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If isTrnBegun = True Then sqlTRN.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Course Sub Subject")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            ' Clears the mark-entry status flag before controls are disabled and the form
            ' reloaded.
            isExistinTrialMarkEntryStatus = False
            DisableControls()
            refreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCloseTool_Click(sender As Object, e As EventArgs) Handles btnCloseTool.Click
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' This and the following combo handlers chain Enter through Section, Course, Subject,
    ''' Assessment, Term and Trial to the View button.
    ''' </summary>
    Private Sub cboSection_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSection.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' If the pop-up gets focus while empty, it hides and hands focus back to the main grid.
    ''' Otherwise the target row's cells are whitened so the row being filled is no longer shown as
    ''' inactive.
    ''' </summary>
    Private Sub dgvTool_Enter(sender As Object, e As EventArgs) Handles dgvsub.Enter
        Try
            If dgvsub.Rows.Count = 0 Then
                dgvsub.Visible = False
                dgvCourseSubSubject.Focus()
            Else
                For Each cell_gridCourseSub As DataGridViewCell In dgvCourseSubSubject.Rows(toolGridRowIndex).Cells
                    cell_gridCourseSub.Style.BackColor = Color.White
                Next
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvTool_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvsub.KeyDown
        Try
            ' Enter copies the chosen id and name like a double-click, but keeps the current cell
            ' on Subject rather than moving to MaxScore.
            If e.KeyValue = Keys.Enter Then
                If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                    dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubjectId).Value = dgvsub.CurrentRow.Cells(cxPopToolId).Value
                    dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubject).Value = dgvsub.CurrentRow.Cells(cxPopTool).Value

                    dgvsub.Visible = False

                    dgvCourseSubSubject.CurrentCell = dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubject)
                    dgvCourseSubSubject.CurrentCell.Selected = True
                    dgvCourseSubSubject.Focus()
                End If
            ElseIf e.KeyValue = Keys.Escape Then
                If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                    dgvsub.Visible = False
                    dgvCourseSubSubject.CurrentCell = dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubject)
                    dgvCourseSubSubject.CurrentCell.Selected = True
                    dgvCourseSubSubject.Focus()
                End If
            ElseIf e.KeyValue = Keys.Up Then
                ' Up on the first pop-up row returns to the main grid cell saved in
                ' toolGridRowIndex and toolGridColIndex and reopens its editor. The pop-up
                ' selection is cleared so it is not left highlighted.
                If dgvsub.CurrentCell.RowIndex = 0 Then
                    dgvCourseSubSubject.CurrentCell = dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(toolGridColIndex)
                    dgvsub.CurrentCell.Selected = False
                    dgvCourseSubSubject.CurrentCell.Selected = True
                    dgvCourseSubSubject.Focus()
                    dgvCourseSubSubject.BeginEdit(False)
                    dgvCourseSubSubject.CurrentCell.Selected = True

                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub dgvTool_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgvsub.KeyPress
        Try
            ' Characters with codes 48 to 122 ('0' to 'z') go back to the saved main grid cell.
            ' They are appended to its value and its editor is opened, so typing continues in the
            ' main grid.
            If Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 122 Then
                dgvCourseSubSubject.CurrentCell = dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(toolGridColIndex)
                dgvCourseSubSubject.CurrentCell.Selected = True
                dgvCourseSubSubject.CurrentCell.Value += e.KeyChar
                dgvCourseSubSubject.BeginEdit(False)
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The pop-up hides whenever it loses focus, so it never stays open over the grid after focus
    ''' moves elsewhere.
    ''' </summary>
    Private Sub dgvTool_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvsub.Leave
        Try
            dgvsub.Visible = False
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
End Class
