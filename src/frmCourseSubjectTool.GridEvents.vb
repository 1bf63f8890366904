' Drives keyboard and mouse editing of a grid of course-subject tools, together with a pop-up
' lookup grid (dgvTool) that lists tools from USAToolMaster. Typing in a tool cell queries tools
' whose names start with the typed text, leaving out tools already chosen in other rows, and shows
' the list just below the cell. Enter or a double-click in the list copies the tool's id and name
' back into the row saved in toolGridRowIndex. CellEndEdit records the edited cell in
' toolGridRowIndex and toolGridColIndex and sets blnSelectionChange, so SelectionChanged and the
' lookup handlers depend on an edit having ended first. RowEnter and RowLeave unlock or grey out
' the next row depending on whether a row has its tool, order and max score filled, and update
' reloads the whole tool list when the observer message "<TOOL>" arrives.
Partial Public Class frmCourseSubjectTool
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Down and Enter hand focus to the lookup list's first row while it is open. Otherwise Enter
    ''' moves the cursor forward itself: from the order column it goes to the tool cell of the next
    ''' row, and on the last row it first appends a new row.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvCourseSubjectTool.KeyDown
        Try
            If e.KeyCode = Keys.Down Then
                If dgvTool.Visible Then
                    dgvTool.Focus()
                    ' Rows(0) relies on the list never being visible while empty, because every
                    ' handler that shows it hides it when it has zero rows.
                    dgvTool.Rows(0).Selected = True
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                If dgvTool.Visible Then
                    dgvTool.Focus()
                    dgvTool.Rows(0).Selected = True
                Else
                    If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then
                        If dgvCourseSubjectTool.CurrentRow.Index = dgvCourseSubjectTool.Rows.Count - 1 Then
                            dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.Rows.Add()).Cells(cxTool).Selected = True
                        Else
                            dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index + 1).Cells(cxTool).Selected = True
                        End If
                    Else
                        ' Only one hidden column is stepped over. For example, from column 3 with
                        ' column 4 hidden, the selection lands on column 5.
                        If dgvCourseSubjectTool.Columns(dgvCourseSubjectTool.CurrentCell.ColumnIndex + 1).Visible Then
                            dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells(dgvCourseSubjectTool.CurrentCell.ColumnIndex + 1).Selected = True
                        Else
                            dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells(dgvCourseSubjectTool.CurrentCell.ColumnIndex + 2).Selected = True
                        End If
                    End If
                End If
                ' Marking the key handled and suppressed stops the grid's own Enter behaviour of
                ' moving down a row, so only the move chosen above takes effect.
                e.SuppressKeyPress = True
                e.Handled = True
                MyBase.OnKeyDown(e)
            ElseIf e.KeyCode = Keys.Delete Then
                ' Delete in the tool column removes the whole row. A row with no
                ' CourseSubjectTrialToolId has never been stored, so it is only dropped from the
                ' grid. A stored row is deleted from USACourseSubjectTrialTool, but only after
                ' isValidDelete passes and the user confirms.
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                    If IsDBNull(dgvCourseSubjectTool.CurrentRow.Cells(cxCourseSubToolId).Value) OrElse dgvCourseSubjectTool.CurrentRow.Cells(cxCourseSubToolId).Value = Nothing Then
                        dgvCourseSubjectTool.Rows.Remove(dgvCourseSubjectTool.CurrentRow)
                        ' A blank row is appended after each removal, so the row count stays the
                        ' same and an empty entry row remains.
                        dgvCourseSubjectTool.Rows.Add()
                        updateGridStatus(dgvCourseSubjectTool)
                        ' If the row above has both a tool id and an order, the current row's
                        ' cells are painted white, which matches the unlock rule used in RowEnter.
                        If dgvCourseSubjectTool.CurrentRow.Index <> 0 Then
                            If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxToolId).Value <> Nothing And dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxSlOrder).Value <> Nothing Then
                                For Each td As DataGridViewCell In dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells
                                    td.Style.BackColor = Color.White
                                Next
                            End If
                        End If
                        ' The totals are recalculated because the removed row may have carried a
                        ' max score.
                        calc_Total()
                    Else
                        If isValidDelete() AndAlso uMsgBoxDelete(cnstFormCaption, " Course Subject Tool") Then
                            ' The stored row's id becomes the filter text passed to deleteRecords,
                            ' and the database delete happens before the grid row is removed.
                            deleteRecords("USACourseSubjectTrialTool", "CourseSubjectTrialToolId=" & dgvCourseSubjectTool.CurrentRow.Cells(cxCourseSubToolId).Value, conSchool, Nothing)
                            dgvCourseSubjectTool.Rows.Remove(dgvCourseSubjectTool.CurrentRow)
                            dgvCourseSubjectTool.Rows.Add()
                            updateGridStatus(dgvCourseSubjectTool)
                            If dgvCourseSubjectTool.CurrentRow.Index <> 0 Then
                                If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxToolId).Value <> Nothing And dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxSlOrder).Value <> Nothing Then
                                    For Each td As DataGridViewCell In dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells
                                        td.Style.BackColor = Color.White
                                    Next
                                End If
                            End If
                            calc_Total()
                        End If
                    End If
                ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                    ' The max score is cleared only when the row's cxExists cell is not the string
                    ' "True"; rows flagged that way keep their score.
                    If dgvCourseSubjectTool.CurrentRow.Cells(cxExists).Value <> "True" Then
                        dgvCourseSubjectTool.CurrentCell.Value = Nothing
                    End If
                ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then
                    dgvCourseSubjectTool.CurrentCell.Value = Nothing
                End If
            ElseIf e.KeyCode = Keys.F12 Then
                ' F12 on a tool cell whose row has a serial number opens the assessment-tool form
                ' as an MDI child of MainMenu.
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                    If dgvCourseSubjectTool.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                        frmAssessmentTool.MdiParent = MainMenu
                        frmAssessmentTool.Show()
                        frmAssessmentTool.BringToFront()
                    End If
                End If
            ElseIf e.KeyCode = Keys.F11 Then
                ' F11 re-shows the lookup list under the current cell with whatever rows it
                ' already holds; no new query is run here.
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                    If dgvCourseSubjectTool.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                        With dgvCourseSubjectTool
                            Dim rect As Rectangle = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                            dgvTool.Left = rect.Left + .Left
                            dgvTool.Top = rect.Top + rect.Height + .Top
                        End With
                        dgvTool.Columns(0).Visible = False
                        If dgvTool.Rows.Count = 0 Then
                            dgvTool.Visible = False
                        Else
                            dgvTool.Visible = True
                        End If
                        dgvListAutoHeight(dgvCourseSubjectTool)
                        addLastRow()
                    End If
                End If
            ElseIf e.KeyCode = Keys.Escape Then
                ' Escape only closes the lookup list, and leaves any cell edit to the grid.
                If dgvTool.Visible Then
                    dgvTool.Visible = False
                End If
            ElseIf e.KeyCode = Keys.Add Then
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Course Subject Tool")
        End Try
    End Sub


    ''' <summary>
    ''' Sets whether the row after the grid's CurrentRow (as seen when the event fires) can be
    ''' edited. For example, with CurrentRow at index 2 of 5, Index is 3: the code checks row 2's
    ''' tool id, order and max score, and row 3's cxExists flag.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.RowEnter
        Try
            If dgvCourseSubjectTool.Enabled Then
                updateGridStatus(dgvCourseSubjectTool)
                Dim currentRow As DataGridViewRow = sender.CurrentRow
                Dim Index As Integer = dgvCourseSubjectTool.Rows.IndexOf(currentRow) + 1
                ' IndexOf gives -1 for a missing row, which makes Index 0, and Index equal to
                ' Count means the current row is the last one. In both cases there is no next row
                ' to change.
                If Index <> 0 And Index <> -1 And Index <> dgvCourseSubjectTool.Rows.Count Then
                    ' The next row is unlocked when the row before it is complete and it is not
                    ' flagged as existing, or when it already holds a tool. Otherwise it becomes
                    ' read-only and is greyed with gInactiveRowColor, so rows open up one at a
                    ' time as each earlier row is filled.
                    If dgvCourseSubjectTool.Rows(Index - 1).Cells(cxToolId).Value <> Nothing And dgvCourseSubjectTool.Rows(Index - 1).Cells(cxSlOrder).Value <> Nothing And dgvCourseSubjectTool.Rows(Index - 1).Cells(cxMaxScore).Value <> Nothing And dgvCourseSubjectTool.Rows(Index).Cells(cxExists).Value <> "True" Then
                        With dgvCourseSubjectTool.Rows(Index)
                            .ReadOnly = False
                            .DefaultCellStyle.BackColor = Color.White
                        End With
                    ElseIf dgvCourseSubjectTool.Rows(Index).Cells(cxTool).Value <> Nothing Then
                        With dgvCourseSubjectTool.Rows(Index)
                            .ReadOnly = False
                            .DefaultCellStyle.BackColor = Color.White
                        End With
                    Else
                        With dgvCourseSubjectTool.Rows(Index)
                            .ReadOnly = True
                            .DefaultCellStyle.BackColor = gInactiveRowColor
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same completeness test to the row being left and sets up the row after it. The
    ''' re-lock branch runs only while the grid is not visible, so leaving an incomplete row on a
    ''' shown grid never locks the next row again.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.RowLeave
        Try
            If dgvCourseSubjectTool.Enabled Then
                Dim currentRow As DataGridViewRow = sender.CurrentRow
                Dim index As Integer = dgvCourseSubjectTool.Rows.IndexOf(currentRow)
                ' The last row is skipped because it has no following row to change.
                If index <> dgvCourseSubjectTool.Rows.Count - 1 Then
                    If dgvCourseSubjectTool.Rows(index).Cells(cxToolId).Value <> Nothing And dgvCourseSubjectTool.Rows(index).Cells(cxSlOrder).Value <> Nothing And dgvCourseSubjectTool.Rows(index).Cells(cxMaxScore).Value <> Nothing And dgvCourseSubjectTool.Rows(index + 1).Cells(cxExists).Value <> "True" Then
                        With dgvCourseSubjectTool.Rows(index + 1)
                            .ReadOnly = False
                            .DefaultCellStyle.BackColor = Color.White
                        End With
                    Else
                        If dgvCourseSubjectTool.Visible = False Then
                            With dgvCourseSubjectTool.Rows(index + 1)
                                .ReadOnly = True
                                .DefaultCellStyle.BackColor = gInactiveRowColor
                            End With
                        End If
                    End If
                End If
                ' Status and totals are refreshed on every row leave, even when the last row is
                ' left.
                updateGridStatus(dgvCourseSubjectTool)
                calc_Total()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Works with CellEndEdit. After an edit is committed, this handler overrides the grid's own
    ''' selection move once and places the cursor on the cell after the edited one. It does nothing
    ''' while the lookup list is open.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCourseSubjectTool.SelectionChanged
        Try
            If blnSelectionChange And dgvTool.Visible = False Then
                ' The flag is cleared first because the CurrentCell assignments below raise
                ' SelectionChanged again, and that call must fall through.
                blnSelectionChange = False
                ' Column number 5 is treated as the end of the row, so the cursor wraps to the
                ' next row's tool cell, but only when a next row exists.
                If toolGridColIndex = 5 Then
                    If toolGridRowIndex < dgvCourseSubjectTool.Rows.Count - 1 Then
                        dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex + 1).Cells(cxTool)
                        dgvCourseSubjectTool.CurrentCell.Selected = True
                    End If
                Else
                    If dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(toolGridColIndex + 1).Visible Then
                        dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(toolGridColIndex + 1)
                        dgvCourseSubjectTool.CurrentCell.Selected = True
                    Else
                        dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(toolGridColIndex + 2)
                        dgvCourseSubjectTool.CurrentCell.Selected = True
                    End If
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a comma-separated list of the tool ids used in every other row, so that a tool is not
    ''' offered twice. The current row is skipped so its own tool stays selectable. For example, if
    ''' rows 0 and 2 hold ids 4 and 9 and row 1 is being edited, str becomes "4,9".
    ''' </summary>
    Private Sub txtBoxTool_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim dt As New DataTable, str As String = ""
            Dim curRowIndex As Integer = dgvCourseSubjectTool.CurrentRow.Index
            For r As Integer = 0 To dgvCourseSubjectTool.Rows.Count - 1
                If r <> curRowIndex Then
                    If dgvCourseSubjectTool.Rows(r).Cells(cxToolId).Value <> Nothing Then
                        If str = "" Then
                            str += dgvCourseSubjectTool.Rows(r).Cells(cxToolId).Value.ToString
                        Else
                            str += "," & dgvCourseSubjectTool.Rows(r).Cells(cxToolId).Value.ToString
                        End If
                    End If
                End If
            Next

            ' With no other ids the NOT IN clause is left out entirely, because an empty "not in
            ' ()" list is not valid SQL.
            If str = "" Then
                ' The typed text followed by a % wildcard is passed through strSQL to form the
                ' LIKE pattern, so only names starting with the text match, sorted by name.
                strQry = "SELECT ToolId, ToolName FROM USAToolMaster Where ToolName like " & strSQL(sender.Text & "%") & " order by ToolName"

            Else
                strQry = "SELECT ToolId, ToolName FROM USAToolMaster Where ToolId not in (" & str & ") and ToolName like " & strSQL(sender.Text & "%") & " order by ToolName"

            End If
            dt = getDataTable(strQry, conSchool, Nothing)

            ' Column 0 of the result is ToolId and column 1 is ToolName. The hidden first column
            ' and the copy-back code in the list handlers rely on this order.
            dgvTool.DataSource = dt

            ' The list is placed at the cell's left edge, just below the cell, offset by the
            ' grid's own position. For example, a cell rectangle at Left 120, Top 40, Height 22 in
            ' a grid at (10, 60) puts the list at Left 130, Top 122.
            With dgvCourseSubjectTool
                Dim rect As Rectangle = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                dgvTool.Left = rect.Left + .Left
                dgvTool.Top = rect.Top + rect.Height + .Top
            End With
            dgvTool.Columns(0).Visible = False
            ' An empty result hides the list, which keeps every later Rows(0) access valid.
            If dgvTool.Rows.Count = 0 Then
                dgvTool.Visible = False
            Else
                dgvTool.Visible = True
            End If
            dgvListAutoHeight(dgvCourseSubjectTool)
            addLastRow()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtBoxTool_KeyDown(sender As Object, e As KeyEventArgs)
        ' Key value 40 is Down, which selects the first list row's name cell without moving focus.
        ' Key value 123 is F12, and the F11 branch repeats the grid's KeyDown behaviour for the
        ' editor.
        If e.KeyValue = 40 Then
            If dgvTool.Visible AndAlso dgvTool.Rows.Count > 0 Then
                dgvTool.Rows(0).Cells(1).Selected = True
            End If
        ElseIf e.KeyValue = 123 Then
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                If dgvCourseSubjectTool.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                    frmAssessmentTool.MdiParent = MainMenu
                    frmAssessmentTool.Show()
                    frmAssessmentTool.BringToFront()
                End If
            End If
        ElseIf e.KeyCode = Keys.F11 Then
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                If dgvCourseSubjectTool.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                    With dgvCourseSubjectTool
                        Dim rect As Rectangle = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                        dgvTool.Left = rect.Left + .Left
                        dgvTool.Top = rect.Top + rect.Height + .Top
                    End With
                    dgvTool.Columns(0).Visible = False
                    If dgvTool.Rows.Count = 0 Then
                        dgvTool.Visible = False
                    Else
                        dgvTool.Visible = True
                    End If
                    dgvListAutoHeight(dgvCourseSubjectTool)
                    addLastRow()
                End If
            End If
        ElseIf e.KeyCode = Keys.Add Then
        End If
    End Sub

    Private Sub txtBoxTool_Leave(sender As Object, e As EventArgs)
        Try
            ' Leaving the editor with blank text clears both the name and the id, so an erased
            ' tool does not keep an id that would still exclude it from other rows' lookups.
            If String.IsNullOrWhiteSpace(sender.text) Then
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                    dgvCourseSubjectTool.CurrentRow.Cells(cxTool).Value = Nothing
                    dgvCourseSubjectTool.CurrentRow.Cells(cxToolId).Value = Nothing
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The pick is written to toolGridRowIndex, the row saved by CellEndEdit, rather than the
    ''' current row, because focus is now in the list. The cursor then moves to the max score cell
    ''' when maxScoreVisible is set, and to the order cell otherwise.
    ''' </summary>
    Private Sub dgvTool_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTool.CellDoubleClick
        Try
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxToolId).Value = dgvTool.CurrentRow.Cells(0).Value
                dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool).Value = dgvTool.CurrentRow.Cells(1).Value
                dgvTool.Visible = False
                dgvCourseSubjectTool.ClearSelection()

                If maxScoreVisible Then
                    dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxMaxScore)
                Else
                    dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxSlOrder)
                End If
                dgvCourseSubjectTool.CurrentCell.Selected = True
                dgvCourseSubjectTool.Focus()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvTool_Enter(sender As Object, e As EventArgs) Handles dgvTool.Enter
        Try
            ' An empty list cannot be used, so entering it sends focus straight back to the main
            ' grid. Otherwise the target row's cells are painted white.
            If dgvTool.Rows.Count = 0 Then
                dgvTool.Visible = False
                dgvCourseSubjectTool.Focus()
            Else
                For Each td As DataGridViewCell In dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells
                    td.Style.BackColor = Color.White
                Next
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvTool_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvTool.KeyDown
        Try
            ' Enter (13) copies the highlighted tool the same way a double-click does but leaves
            ' the cursor on the tool cell. Escape (27) returns to that cell with no change.
            If e.KeyValue = 13 Then
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                    dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxToolId).Value = dgvTool.CurrentRow.Cells(0).Value
                    dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool).Value = dgvTool.CurrentRow.Cells(1).Value
                    dgvTool.Visible = False
                    dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool)
                    dgvCourseSubjectTool.CurrentCell.Selected = True
                    dgvCourseSubjectTool.Focus()
                End If
            ElseIf e.KeyValue = 27 Then
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                    dgvTool.Visible = False
                    dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool)
                    dgvCourseSubjectTool.CurrentCell.Selected = True
                    dgvCourseSubjectTool.Focus()
                End If
            ElseIf e.KeyValue = 38 Then
                If dgvTool.CurrentCell.RowIndex = 0 Then
                    dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(toolGridColIndex)
                    dgvTool.CurrentCell.Selected = False
                    dgvCourseSubjectTool.CurrentCell.Selected = True
                    dgvCourseSubjectTool.Focus()
                    dgvCourseSubjectTool.BeginEdit(False)
                    dgvCourseSubjectTool.CurrentCell.Selected = True
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvTool_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dgvTool.KeyPress
        Try
            ' Typing a character from '0' to 'z' while in the list appends it to the saved cell's
            ' value and reopens editing, which lets the user keep narrowing the search.
            If Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 122 Then
                dgvCourseSubjectTool.CurrentCell = dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(toolGridColIndex)
                dgvCourseSubjectTool.CurrentCell.Selected = True
                dgvCourseSubjectTool.CurrentCell.Value += e.KeyChar
                dgvCourseSubjectTool.BeginEdit(False)
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvTool_Leave(sender As Object, e As EventArgs) Handles dgvTool.Leave

        Try

            ' The list is hidden whenever focus leaves it, whatever caused the focus to move.
            dgvTool.Visible = False
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the position of the cell that was just edited, which SelectionChanged, the list
    ''' handlers and the Enter flow read later. If the lookup list is showing, focus goes to it so a
    ''' tool can be picked with the keys.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.CellEndEdit
        Try
            blnSelectionChange = True
            toolGridColIndex = dgvCourseSubjectTool.CurrentCell.ColumnIndex
            toolGridRowIndex = dgvCourseSubjectTool.CurrentRow.Index

            If dgvTool.Visible Then
                dgvTool.Focus()
            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Observer callback. Only "&lt;TOOL&gt;" is handled: it reloads every tool, with no filter,
    ''' into the lookup list. Other messages are ignored, and so are wParam, lParam and sendby.
    ''' </summary>
    Public Sub update(ByVal wMsg As String, ByVal wParam As String, ByVal lParam As String, ByVal sendby As String) Implements IObserver.update

        Select Case wMsg
            Case "<TOOL>"
                Dim dt As New DataTable

                strQry = "SELECT ToolId, ToolName FROM USAToolMaster order by ToolName"
                dt = getDataTable(strQry, conSchool, Nothing)
                dgvTool.DataSource = dt
        End Select
    End Sub
End Class
