' Handles row locking, criteria lookup and score entry for the course subject criteria grid.
' Entering or leaving a row unlocks the row below only when the current row has a criteria id, an
' order and a max score, and the row below is not flagged in cxExistCriteria; otherwise that row
' may be greyed out with gInactiveRowColor. Typing in the criteria cell queries USACriteriaMaster
' for names that start with the typed text, leaves out ids already used in other rows, and shows
' the matches in dgvList just under the cell. Picking a match with a double-click or Enter writes
' its id and name into the row held in dgvItemRowIndex. Edits to the max score commit the cell and
' call calc_Total, so the total follows each keystroke.
Partial Public Class frmCourseSubjectCriteria
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Decides whether the row after the current one can be edited, so rows can only be filled in
    ''' order, one after another.
    ''' </summary>
    Private Sub dgvCourseSubjectCriteria_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectCriteria.RowEnter
        Try
            If dgvCourseSubjectCriteria.Enabled = True Then
                updateGridStatus(dgvCourseSubjectCriteria)

                Dim currentRow As DataGridViewRow = sender.CurrentRow
                ' The index is shifted by one so that it points at the following row. For example,
                ' with 5 rows and the current row at index 2, indexRow is 3: row 2 is checked as
                ' complete and row 3 is unlocked or locked.
                Dim indexRow As Integer = dgvCourseSubjectCriteria.Rows.IndexOf(currentRow) + 1

                ' A value of 0 means IndexOf found no current row (-1 + 1). A value equal to
                ' Rows.Count means the current row is the last one, so there is no following row
                ' to change.
                If indexRow = 0 Or indexRow = -1 Or indexRow = dgvCourseSubjectCriteria.Rows.Count Then Exit Sub

                'EnableRow
                If dgvCourseSubjectCriteria.Rows(indexRow - 1).Cells(cxAssessmentCriteriaId).Value <> Nothing And dgvCourseSubjectCriteria.Rows(indexRow - 1).Cells(cxCriteriaOrder).Value <> Nothing And dgvCourseSubjectCriteria.Rows(indexRow - 1).Cells(cxMaxScore).Value <> Nothing And
                        dgvCourseSubjectCriteria.Rows(indexRow).Cells(cxExistCriteria).Value <> "True" Then
                    dgvCourseSubjectCriteria.Rows(indexRow).ReadOnly = False
                    dgvCourseSubjectCriteria.Rows(indexRow).DefaultCellStyle.BackColor = Color.White
                Else
                    ' A following row that already has a criteria name stays editable even when
                    ' the row above is incomplete, so filled rows are never locked.
                    If dgvCourseSubjectCriteria.Rows(indexRow).Cells(cxAssessmentCriteria).Value <> Nothing Then
                        dgvCourseSubjectCriteria.Rows(indexRow).ReadOnly = False
                        dgvCourseSubjectCriteria.Rows(indexRow).DefaultCellStyle.BackColor = Color.White
                    Else
                        dgvCourseSubjectCriteria.Rows(indexRow).ReadOnly = True
                        dgvCourseSubjectCriteria.Rows(indexRow).DefaultCellStyle.BackColor = gInactiveRowColor
                    End If

                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same unlock check as RowEnter, from the row being left, and then refreshes the grid
    ''' status and the total.
    ''' </summary>
    Private Sub dgvCourseSubjectCriteria_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectCriteria.RowLeave
        Try
            If dgvCourseSubjectCriteria.Enabled = True Then
                Dim currentRow As DataGridViewRow = sender.CurrentRow

                Dim indexRow As Integer = dgvCourseSubjectCriteria.Rows.IndexOf(currentRow)
                ' The last row has no row after it, so the indexRow + 1 lookups are skipped for
                ' it.
                If indexRow <> dgvCourseSubjectCriteria.Rows.Count - 1 Then
                    If dgvCourseSubjectCriteria.Rows(indexRow).Cells(cxAssessmentCriteriaId).Value <> Nothing And dgvCourseSubjectCriteria.Rows(indexRow).Cells(cxCriteriaOrder).Value <> Nothing And dgvCourseSubjectCriteria.Rows(indexRow).Cells(cxMaxScore).Value <> Nothing And
                     dgvCourseSubjectCriteria.Rows(indexRow + 1).Cells(cxExistCriteria).Value <> "True" Then

                        dgvCourseSubjectCriteria.Rows(indexRow + 1).ReadOnly = False
                        dgvCourseSubjectCriteria.Rows(indexRow + 1).DefaultCellStyle.BackColor = Color.White

                    Else
                        ' A row is only re-locked while the grid is hidden. While the grid is
                        ' visible, an incomplete row leaves the next row in whatever state
                        ' RowEnter gave it.
                        If Not dgvCourseSubjectCriteria.Visible Then
                            dgvCourseSubjectCriteria.Rows(indexRow + 1).ReadOnly = True
                            dgvCourseSubjectCriteria.Rows(indexRow + 1).DefaultCellStyle.BackColor = gInactiveRowColor
                        End If

                    End If
                End If
                ' These run after the lock change so that the status and total reflect the row
                ' just left, including a max score that was just committed.
                updateGridStatus(dgvCourseSubjectCriteria)
                calc_Total()

            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the lookup list each time the criteria text changes.
    ''' </summary>
    Private Sub dgvTxbxCriteria_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim dr As New Rectangle
            Dim dt As New DataTable
            Dim strDeclaredCriteria As String

            strDeclaredCriteria = ""
            Dim currentRowIndex As Integer = dgvCourseSubjectCriteria.CurrentRow.Index

            ' Collects the criteria ids of every other row, passed through strSQL and joined with
            ' commas. The query can then leave them out, so a criterion cannot be picked twice;
            ' the current row is skipped so its own choice can be replaced.
            For i As Integer = 0 To dgvCourseSubjectCriteria.Rows.Count - 1 Step 1
                If i <> currentRowIndex AndAlso dgvCourseSubjectCriteria.Rows(i).Cells(cxAssessmentCriteriaId).Value <> Nothing Then
                    If strDeclaredCriteria = "" Then
                        strDeclaredCriteria = strDeclaredCriteria & strSQL(dgvCourseSubjectCriteria.Rows(i).Cells(cxAssessmentCriteriaId).Value.ToString)
                    Else
                        strDeclaredCriteria = strDeclaredCriteria & "," & strSQL(dgvCourseSubjectCriteria.Rows(i).Cells(cxAssessmentCriteriaId).Value.ToString)
                    End If
                End If
            Next

            ' With no other ids the NOT IN clause is dropped, because an empty list would not form
            ' a valid IN clause. Names are matched by prefix, so typing "Pr" lists every name that
            ' begins with "Pr", in name order.
            If strDeclaredCriteria = "" Then
                strQry = "SELECT CriteriaId, CriteriaName FROM USACriteriaMaster Where CriteriaName like " & strSQL(sender.Text & "%") & " order by CriteriaName"
            Else
                strQry = "SELECT CriteriaId, CriteriaName FROM USACriteriaMaster Where CriteriaId not in (" & strDeclaredCriteria & ") and CriteriaName like " & strSQL(sender.Text & "%") & " order by CriteriaName"
            End If

            dt = getDataTable(strQry, conSchool, Nothing)
            dgvList.DataSource = dt

            With dgvCourseSubjectCriteria
                ' GetCellDisplayRectangle is relative to the grid, so the grid's own Left and Top
                ' are added. This places the list directly beneath the edited cell.
                dr = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                dgvList.Left = dr.Left + .Left
                dgvList.Top = dr.Top + dr.Height + .Top
            End With

            ' Column 0 holds CriteriaId; only the name is shown, but the id is still read from
            ' column 0 when a match is chosen.
            dgvList.Columns(0).Visible = False

            If dt.Rows.Count = 0 Then
                dgvList.Visible = False
            Else
                dgvList.Visible = True
            End If

            dgvListAutoHeight(dgvCourseSubjectCriteria)
            addLastRow()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Keyboard handling for the criteria editing textbox. Down moves into the list, F12 opens the
    ''' criteria master form, and F11 shows the list again.
    ''' </summary>
    Private Sub dgvTxbxCriteria_KeyDown(sender As Object, e As KeyEventArgs)

        If e.KeyValue = Keys.Down Then
            If dgvList.Visible Then
                ' Selects cell 1, the name column, because column 0 is hidden.
                dgvList.Rows(0).Cells(1).Selected = True
            End If
        ElseIf e.KeyValue = Keys.F12 Then
            If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                ' Opens frmAssessmentCriteria as a child window of MainMenu, so new criteria can
                ' be added without leaving this form.
                frmAssessmentCriteria.MdiParent = MainMenu
                frmAssessmentCriteria.Show()
                frmAssessmentCriteria.BringToFront()
            End If
        ElseIf e.KeyCode = Keys.F11 Then
            If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                ' F11 reuses whatever rows dgvList already holds and does not query again. It only
                ' acts on rows that have a cxSlno value.
                If dgvCourseSubjectCriteria.CurrentRow.Cells(cxSlno).Value <> Nothing Then

                    With dgvCourseSubjectCriteria
                        Dim dr As Rectangle = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                        dgvList.Left = dr.Left + .Left
                        dgvList.Top = dr.Top + dr.Height + .Top
                    End With

                    dgvList.Columns(0).Visible = False

                    If dgvList.Rows.Count = 0 Then
                        dgvList.Visible = False
                    Else
                        dgvList.Visible = True
                    End If

                    dgvListAutoHeight(dgvCourseSubjectCriteria)
                    addLastRow()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' When the criteria text is left blank, both the name and the id are cleared. Otherwise a
    ''' stale id would still be left out of the lookup and would still count as complete in the row
    ''' unlock checks.
    ''' </summary>
    Private Sub dgvTxbxCriteria_Leave(sender As Object, e As EventArgs)
        Try
            'clear Original value if no lookup value
            If String.IsNullOrWhiteSpace(sender.text) Then
                If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                    dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteria).Value = Nothing
                    dgvCourseSubjectCriteria.CurrentRow.Cells(cxAssessmentCriteriaId).Value = Nothing
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The editing textbox is shared by the grid's text columns, so the decimalTextBox keystroke
    ''' filter is applied only while the max score column is being edited.
    ''' </summary>
    Private Sub dgvTxbxMaxScore_KeyPress(sender As Object, e As KeyPressEventArgs)
        If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxMaxScore Then
            decimalTextBox(sender, True, e, 2, False)
        End If
    End Sub

    Private Sub dgvTxbxMaxScore_TextChanged(sender As Object, e As EventArgs)
        Try
            If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxMaxScore Then
                ' Committing on every change writes the typed text into the cell value, so
                ' calc_Total sees the new score before the cell is left.
                dgvCourseSubjectCriteria.CommitEdit(DataGridViewDataErrorContexts.Commit)
                calc_Total()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub dgvTxbxMaxScore_Leave(sender As Object, e As EventArgs)
        Try
            If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxMaxScore Then
                ' Recalculates once more when editing ends, to cover a final value that
                ' TextChanged did not commit.
                calc_Total()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same decimalTextBox filter to the criteria order column.
    ''' </summary>
    Private Sub dgvTxbxSlOrder_KeyPress(sender As Object, e As KeyPressEventArgs)
        If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxCriteriaOrder Then
            decimalTextBox(sender, True, e, 2, False)
        End If
    End Sub

    Private Sub dgvList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        Try
            If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                ' Copies the hidden id (column 0) and the name (column 1) into the row held in
                ' dgvItemRowIndex, not into the current row. This is because the current cell can
                ' differ once focus has moved to the list.
                dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteriaId).Value = dgvList.CurrentRow.Cells(0).Value
                dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteria).Value = dgvList.CurrentRow.Cells(1).Value
                dgvList.Visible = False
                dgvCourseSubjectCriteria.ClearSelection()

                ' Moves on to the next field to fill in: max score when it is shown, otherwise the
                ' criteria order.
                If maxScoreVisible Then
                    dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxMaxScore)
                Else
                    dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxCriteriaOrder)
                End If

                dgvCourseSubjectCriteria.CurrentCell.Selected = True
                dgvCourseSubjectCriteria.Focus()
            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvList_Enter(sender As Object, e As EventArgs) Handles dgvList.Enter
        Try
            ' An empty list is hidden and focus is sent back, so the user is never left inside a
            ' blank list.
            If dgvList.Rows.Count = 0 Then
                dgvList.Visible = False
                dgvCourseSubjectCriteria.Focus()
            Else
                ' Per-cell back colors override the row's DefaultCellStyle, so the target row
                ' shows as white, and editable, while a choice is made.
                For Each cell As DataGridViewCell In dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells
                    cell.Style.BackColor = Color.White
                Next
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub dgvList_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvList.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                    dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteriaId).Value = dgvList.CurrentRow.Cells(0).Value
                    dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteria).Value = dgvList.CurrentRow.Cells(1).Value
                    dgvList.Visible = False
                    ' Unlike a double-click, Enter keeps focus on the criteria cell instead of
                    ' moving to the next field.
                    dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteria)
                    dgvCourseSubjectCriteria.CurrentCell.Selected = True
                    dgvCourseSubjectCriteria.Focus()
                End If
            ElseIf e.KeyValue = Keys.Escape Then
                If dgvCourseSubjectCriteria.CurrentCell.ColumnIndex = cxAssessmentCriteria Then
                    dgvList.Visible = False
                    dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(cxAssessmentCriteria)
                    dgvCourseSubjectCriteria.CurrentCell.Selected = True
                    dgvCourseSubjectCriteria.Focus()
                End If
            ElseIf e.KeyValue = Keys.Up Then
                ' Pressing Up on the first list row returns to the cell being edited.
                ' BeginEdit(False) restarts editing without selecting all the text, so typing
                ' continues at the end.
                If dgvList.CurrentCell.RowIndex = 0 Then
                    dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(dgvItemColIndex)
                    dgvList.CurrentCell.Selected = False
                    dgvCourseSubjectCriteria.CurrentCell.Selected = True
                    dgvCourseSubjectCriteria.Focus()
                    dgvCourseSubjectCriteria.BeginEdit(False)
                    dgvCourseSubjectCriteria.CurrentCell.Selected = True
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvList_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dgvList.KeyPress
        Try
            ' Character codes 48 to 122 cover '0' through 'z'. Such a key typed while the list has
            ' focus is added to the edited cell's value, and editing resumes there, so typing is
            ' not lost.
            If Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 122 Then
                dgvCourseSubjectCriteria.CurrentCell = dgvCourseSubjectCriteria.Rows(dgvItemRowIndex).Cells(dgvItemColIndex)
                dgvCourseSubjectCriteria.CurrentCell.Selected = True
                dgvCourseSubjectCriteria.CurrentCell.Value += e.KeyChar
                dgvCourseSubjectCriteria.BeginEdit(False)
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub dgvList_Leave(sender As Object, e As EventArgs) Handles dgvList.Leave
        Try
            ' Hides the list whenever focus leaves it, so it does not stay floating over the grid.
            dgvList.Visible = False
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
End Class
