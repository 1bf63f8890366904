' Handles editing in the dgvCourseSubjectTool grid, where each row gets a tool chosen from a
' searchable popup grid, dgvTool, plus max-score and order values, and the row below is unlocked
' once a row is filled in. Typing in a tool cell queries USAToolMaster by name prefix, leaves out
' tools already used on other rows, and shows the matches just under that cell. Enter or a
' double-click in the popup copies the chosen ToolId and ToolName back into the row. CellEndEdit
' records the edited cell in toolGridRowIndex and toolGridColIndex and sets blnSelectionChange,
' and SelectionChanged and the popup handlers later read those fields to move the cursor or fill
' the right row. Row enter and leave events set read-only state and colours, and score edits call
' calc_Total; most handlers pass any exception to errorTrap or uMsgE.
Partial Public Class frmCourseSubSubjectTool
    Inherits System.Windows.Forms.Form


#Region "datagrid"

    Private Sub dgvCourseSubjectTool_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvCourseSubjectTool.KeyDown
        Try
            ' Down arrow moves focus into the open popup and selects its first row, so the user
            ' can pick a tool from the keyboard.
            If e.KeyCode = Keys.Down Then
                If dgvTool.Visible Then
                    dgvTool.Focus()
                    dgvTool.Rows(0).Selected = True
                End If

            ElseIf e.KeyCode = Keys.Enter Then
                ' When the popup is open, Enter goes into the popup instead of moving across the
                ' grid.
                If dgvTool.Visible Then
                    dgvTool.Focus()
                    dgvTool.Rows(0).Selected = True
                Else
                    ' Enter in the cxSlOrder column moves to the next row's cxTool cell. On the
                    ' last row it appends a new row instead, so the user can keep entering tools
                    ' without the mouse.
                    If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then
                        If dgvCourseSubjectTool.CurrentRow.Index = dgvCourseSubjectTool.Rows.Count - 1 Then
                            dgvCourseSubjectTool.Rows.Add()
                        Else
                            dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index + 1).Cells(cxTool).Selected = True
                        End If

                    Else
                        ' In other columns Enter moves one cell right, or two if the next column
                        ' is hidden; for example, from column 3 with column 4 hidden it selects
                        ' column 5.
                        If Not dgvCourseSubjectTool.Columns(dgvCourseSubjectTool.CurrentCell.ColumnIndex + 1).Visible Then
                            dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells(dgvCourseSubjectTool.CurrentCell.ColumnIndex + 2).Selected = True
                        Else
                            dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells(dgvCourseSubjectTool.CurrentCell.ColumnIndex + 1).Selected = True
                        End If
                    End If
                End If
                ' Suppressing the key stops the grid's own Enter handling, which would otherwise
                ' move down a row and undo the move made above.
                e.SuppressKeyPress = True
                e.Handled = True
                MyBase.OnKeyDown(e)

            ElseIf e.KeyCode = Keys.Delete Then 'delete button

                ' Delete on the tool cell removes the whole row and appends a blank one, so the
                ' row count stays the same after a delete.
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                    ' A row with no cxCourseSubToolId is removed straight away; a row that has one
                    ' goes through isValidDelete first.
                    If IsDBNull(dgvCourseSubjectTool.CurrentRow.Cells(cxCourseSubToolId).Value) OrElse dgvCourseSubjectTool.CurrentRow.Cells(cxCourseSubToolId).Value = Nothing Then
                        dgvCourseSubjectTool.Rows.Remove(dgvCourseSubjectTool.CurrentRow)
                        dgvCourseSubjectTool.Rows.Add()
                        updateGridStatus(dgvCourseSubjectTool)
                        ' After the removal, if the row before the current one has both a tool id
                        ' and an order, the current row is painted white so it looks editable.
                        If dgvCourseSubjectTool.CurrentRow.Index <> 0 Then
                            If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxToolId).Value <> Nothing And dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxSlOrder).Value <> Nothing Then
                                For Each selectedCell As DataGridViewCell In dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells
                                    selectedCell.Style.BackColor = Color.White
                                Next
                            End If
                        End If
                        calc_Total()

                    Else
                        If isValidDelete() Then
                            dgvCourseSubjectTool.Rows.Remove(dgvCourseSubjectTool.CurrentRow)
                            dgvCourseSubjectTool.Rows.Add()
                            updateGridStatus(dgvCourseSubjectTool)
                            If dgvCourseSubjectTool.CurrentRow.Index <> 0 Then
                                If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxToolId).Value <> Nothing And dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxSlOrder).Value <> Nothing Then
                                    For Each selectedCell As DataGridViewCell In dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells
                                        selectedCell.Style.BackColor = Color.White
                                    Next
                                End If
                            End If
                            calc_Total()
                        End If
                    End If

                ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                    ' Max score is cleared only when the row's cxExists cell is not the string
                    ' "True", so existing rows keep their score.
                    If dgvCourseSubjectTool.CurrentRow.Cells(cxExists).Value <> "True" Then
                        dgvCourseSubjectTool.CurrentCell.Value = Nothing
                    End If

                ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then  'item desc
                    dgvCourseSubjectTool.CurrentCell.Value = Nothing

                End If

            ElseIf e.KeyCode = Keys.F12 Then 'Open assessment tool

                'check if current column is tool column
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then

                    'check if there is tool selected
                    If dgvCourseSubjectTool.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                        ' F12 opens frmAssessmentTool as a child window of MainMenu, but only when
                        ' the current row has a cxSlNo value.
                        frmAssessmentTool.MdiParent = MainMenu
                        frmAssessmentTool.Show()
                        frmAssessmentTool.BringToFront()
                    End If
                End If

            ElseIf e.KeyCode = Keys.F11 Then
                If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                    If dgvCourseSubjectTool.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                        Dim rect As Rectangle
                        With dgvCourseSubjectTool
                            ' The cell rectangle is relative to the grid, so the grid's own Left
                            ' and Top are added. For example, a cell at Left 120, Top 40, Height
                            ' 22 in a grid at (10, 50) puts the popup at (130, 112), just under
                            ' the cell.
                            rect = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                            dgvTool.Left = rect.Left + .Left
                            dgvTool.Top = rect.Top + rect.Height + .Top
                        End With
                        ' The id column stays in the popup's data for copying back but is hidden,
                        ' and an empty popup is not shown at all.
                        dgvTool.Columns(cxPopToolId).Visible = False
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
                If dgvTool.Visible = True Then
                    dgvTool.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Course Sub Subject Tool")
        End Try
    End Sub


    ''' <summary>
    ''' Decides whether the row below the entered row may be edited. row is the entered row's index
    ''' plus one, so Rows(row - 1) is the entered row and Rows(row) is the one below it; a missing
    ''' row gives IndexOf -1, so row is 0 and the check is skipped.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.RowEnter
        Dim selectedRow As DataGridViewRow
        Dim row As Integer

        Try
            If dgvCourseSubjectTool.Enabled = True Then
                updateGridStatus(dgvCourseSubjectTool)
                selectedRow = sender.CurrentRow
                row = dgvCourseSubjectTool.Rows.IndexOf(selectedRow) + 1

                ' Comparing row with Rows.Count skips the case where the entered row is the last
                ' one, since there is no row below it to style.
                If row <> 0 And row <> -1 And row <> dgvCourseSubjectTool.Rows.Count Then
                    ' The next row is unlocked when the entered row has tool id, order and max
                    ' score and the next row is not marked "True" in cxExists. It is also unlocked
                    ' when it already holds a tool name. Otherwise it is made read-only and given
                    ' gInactiveRowColor.
                    If (dgvCourseSubjectTool.Rows((row - 1)).Cells(cxToolId).Value <> Nothing And dgvCourseSubjectTool.Rows(row - 1).Cells(cxSlOrder).Value <> Nothing And dgvCourseSubjectTool.Rows(row - 1).Cells(cxMaxScore).Value <> Nothing) And dgvCourseSubjectTool.Rows(row).Cells(cxExists).Value <> "True" Then
                        dgvCourseSubjectTool.Rows(row).ReadOnly = False
                        dgvCourseSubjectTool.Rows(row).DefaultCellStyle.BackColor = Color.White
                    ElseIf dgvCourseSubjectTool.Rows(row).Cells(cxTool).Value <> Nothing Then
                        dgvCourseSubjectTool.Rows(row).ReadOnly = False
                        dgvCourseSubjectTool.Rows(row).DefaultCellStyle.BackColor = Color.White
                    Else
                        dgvCourseSubjectTool.Rows(row).ReadOnly = True
                        dgvCourseSubjectTool.Rows(row).DefaultCellStyle.BackColor = gInactiveRowColor
                    End If
                End If

            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Here row is the index of the row being left, not plus one, so Rows(row + 1) is the row below
    ''' it.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.RowLeave
        Dim selectedRow As DataGridViewRow
        Dim row As Integer

        Try
            If dgvCourseSubjectTool.Enabled = True Then
                selectedRow = sender.CurrentRow
                row = dgvCourseSubjectTool.Rows.IndexOf(selectedRow)
                If row <> dgvCourseSubjectTool.Rows.Count - 1 Then
                    ' A completed row unlocks the row below it. The row below is locked again only
                    ' when the grid is not visible; in any other case it keeps its current state.
                    If (dgvCourseSubjectTool.Rows(row).Cells(cxToolId).Value <> Nothing And dgvCourseSubjectTool.Rows(row).Cells(cxSlOrder).Value <> Nothing And dgvCourseSubjectTool.Rows(row).Cells(cxMaxScore).Value <> Nothing) And dgvCourseSubjectTool.Rows(row + 1).Cells(cxExists).Value <> "True" Then
                        dgvCourseSubjectTool.Rows(row + 1).ReadOnly = False
                        dgvCourseSubjectTool.Rows(row + 1).DefaultCellStyle.BackColor = Color.White
                    ElseIf dgvCourseSubjectTool.Visible = False Then
                        dgvCourseSubjectTool.Rows(row + 1).ReadOnly = True
                        dgvCourseSubjectTool.Rows(row + 1).DefaultCellStyle.BackColor = gInactiveRowColor
                    End If
                End If

                updateGridStatus(dgvCourseSubjectTool)


                calc_Total()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub


    Private Sub dgvCourseSubjectTool_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCourseSubjectTool.SelectionChanged
        Try
            ' Acts once after CellEndEdit has set blnSelectionChange, and waits while the popup is
            ' open so the flag survives until the popup closes.
            If blnSelectionChange = True And dgvTool.Visible = False Then

                ' The flag is cleared before CurrentCell is set, because setting CurrentCell
                ' raises SelectionChanged again and would otherwise move the cursor a second time.
                blnSelectionChange = False

                ' After an order edit the cursor goes to the next row's tool cell, and stays put
                ' on the last row. Other edits move one cell right, or two if the next one is
                ' hidden.
                If toolGridColIndex = cxSlOrder Then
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

#End Region

#Region "Tool Code"

    ''' <summary>
    ''' Copies the picked tool into the row recorded by CellEndEdit (toolGridRowIndex), not the
    ''' grid's current row, because focus has been in the popup since the edit.
    ''' </summary>
    Private Sub dgvTool_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTool.CellDoubleClick
        Try
            If Me.dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then


                Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxToolId).Value = Me.dgvTool.CurrentRow.Cells(cxPopToolId).Value
                Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool).Value = Me.dgvTool.CurrentRow.Cells(cxPopTool).Value


                dgvTool.Visible = False
                dgvCourseSubjectTool.ClearSelection()

                ' After a double-click the cursor jumps ahead to max score when that column is
                ' shown, otherwise to order. Enter in the popup keeps it on the tool cell instead.
                If maxScoreVisible Then
                    Me.dgvCourseSubjectTool.CurrentCell = Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxMaxScore)
                Else
                    Me.dgvCourseSubjectTool.CurrentCell = Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxSlOrder)
                End If


                Me.dgvCourseSubjectTool.CurrentCell.Selected = True
                dgvCourseSubjectTool.Focus()

            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvTool_Enter(sender As Object, e As EventArgs) Handles dgvTool.Enter
        Try
            ' An empty result list gives focus straight back to the main grid, so the user is
            ' never left in an empty popup.
            If dgvTool.Rows.Count = 0 Then
                dgvTool.Visible = False
                dgvCourseSubjectTool.Focus()

            Else
                Dim selectedCell As DataGridViewCell
                ' The recorded row is painted white cell by cell while its tool is being chosen.
                For Each selectedCell In dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells
                    selectedCell.Style.BackColor = Color.White
                Next

            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvTool_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dgvTool.KeyPress
        Try
            ' Character codes 48 to 122 cover the range from "0" to "z". Typing one of them in the
            ' popup sends focus back to the recorded tool cell, appends the character and reopens
            ' editing, so the search text keeps growing.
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


    Private Sub dgvTool_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvTool.KeyDown

        Try
            ' Key value 13 is Enter: it copies the selected popup row's id and name into the
            ' recorded row, hides the popup and leaves the cursor on the tool cell.
            If e.KeyValue = 13 Then
                If Me.dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then

                    Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxToolId).Value = Me.dgvTool.CurrentRow.Cells(cxPopToolId).Value
                    Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool).Value = Me.dgvTool.CurrentRow.Cells(cxPopTool).Value
                    dgvTool.Visible = False
                    Me.dgvCourseSubjectTool.CurrentCell = Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool)
                    Me.dgvCourseSubjectTool.CurrentCell.Selected = True
                    dgvCourseSubjectTool.Focus()

                End If

            ElseIf e.KeyValue = 27 Then
                If Me.dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then

                    dgvTool.Visible = False
                    Me.dgvCourseSubjectTool.CurrentCell = Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool)
                    Me.dgvCourseSubjectTool.CurrentCell.Selected = True
                    dgvCourseSubjectTool.Focus()

                End If

            ElseIf e.KeyValue = 38 Then
                If dgvTool.CurrentCell.RowIndex = 0 Then

                    Me.dgvCourseSubjectTool.CurrentCell = Me.dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(toolGridColIndex)
                    dgvTool.CurrentCell.Selected = False
                    Me.dgvCourseSubjectTool.CurrentCell.Selected = True
                    dgvCourseSubjectTool.Focus()

                    dgvCourseSubjectTool.BeginEdit(False)
                    dgvCourseSubjectTool.CurrentCell.Selected = True

                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvTool_Leave(sender As Object, e As EventArgs) Handles dgvTool.Leave
        Try
            ' The popup is hidden whenever it loses focus, so it never stays open over a cell the
            ' user has left.
            dgvTool.Visible = False
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub


    Private Sub dgvCourseSubjectTool_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.CellEndEdit
        Try
            ' Records the cell just edited and sets the flag that SelectionChanged uses to move
            ' the cursor once. The popup handlers also use these indexes to find the target row.
            blnSelectionChange = True
            toolGridColIndex = dgvCourseSubjectTool.CurrentCell.ColumnIndex
            toolGridRowIndex = dgvCourseSubjectTool.CurrentRow.Index
            If dgvTool.Visible = True Then
                dgvTool.Focus()
            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the popup from the text typed in the tool cell, using sender's Text with "%" added
    ''' as a name-prefix pattern.
    ''' </summary>
    Private Sub txtBoxTool_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim rect As Rectangle
            Dim toolDtTable As New DataTable
            Dim toolIdLists As String = ""
            Dim i As Integer
            Dim LastIndex As Integer

            ' The current row is left out of the exclusion list so the tool it already holds can
            ' still be found.
            LastIndex = dgvCourseSubjectTool.CurrentRow.Index

            ' Collects the tool ids of every other row into a comma list. For example, rows with
            ' ids 5, 9, the current row's 7, and an empty row give "5,9".
            For i = 0 To dgvCourseSubjectTool.Rows.Count - 1
                If i <> LastIndex Then
                    If dgvCourseSubjectTool.Rows(i).Cells(cxToolId).Value <> Nothing Then
                        If toolIdLists = "" Then
                            toolIdLists = toolIdLists & dgvCourseSubjectTool.Rows(i).Cells(cxToolId).Value.ToString
                        Else
                            toolIdLists = toolIdLists & "," & dgvCourseSubjectTool.Rows(i).Cells(cxToolId).Value.ToString
                        End If
                    End If
                End If
            Next

            ' When no other row has a tool, the NOT IN clause is left out, since an empty "not in
            ' ()" list would not be valid SQL.
            If toolIdLists = "" Then
                strQry = "SELECT ToolId, ToolName FROM USAToolMaster Where ToolName like " _
                        & strSQL(sender.Text & "%") & " order by ToolName"
            Else
                strQry = "SELECT ToolId, ToolName FROM USAToolMaster Where ToolId not in (" _
                        & toolIdLists & ") and ToolName like " _
                        & strSQL(sender.Text & "%") & " order by ToolName"
            End If

            ' The popup is bound to the query's ToolId and ToolName columns, sorted by name.
            toolDtTable = getDataTable(strQry, conSchool, Nothing)
            dgvTool.DataSource = toolDtTable

            With dgvCourseSubjectTool
                rect = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                dgvTool.Left = rect.Left + .Left
                dgvTool.Top = rect.Top + rect.Height + .Top
            End With

            dgvTool.Columns(cxPopToolId).Visible = False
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
        ' Key value 40 is Down, which selects the first popup row's name cell.
        If e.KeyValue = 40 Then
            If dgvTool.Visible Then
                dgvTool.Rows(0).Cells(cxPopTool).Selected = True

            End If

        ElseIf e.KeyValue = 123 Then  'Invoke F12 Function Key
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
                    Dim rect As Rectangle
                    With dgvCourseSubjectTool
                        rect = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                        dgvTool.Left = rect.Left + .Left
                        dgvTool.Top = rect.Top + rect.Height + .Top

                    End With
                    dgvTool.Columns(cxPopToolId).Visible = False
                    If dgvTool.Rows.Count = 0 Then
                        dgvTool.Visible = False
                    Else
                        dgvTool.Visible = True
                    End If

                    dgvListAutoHeight(dgvCourseSubjectTool)
                    addLastRow()
                End If

            End If

        End If

    End Sub

    Private Sub txtBoxTool_Leave(sender As Object, e As EventArgs)
        Try
            ' Clearing the tool text to blank or whitespace clears both the tool name and its id,
            ' so the row no longer counts as having a tool.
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

#End Region

#Region "MarkScore Numeric"
    Private Sub txtBoxMaxMark_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' The decimalTextBox filter is applied only in the max-score and order columns; other
        ' columns take keys unfiltered.
        If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore _
            Or dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then

            decimalTextBox(sender, True, e, 2, False)

        End If
    End Sub

    Private Sub txtBoxMaxMark_Leave(sender As Object, e As EventArgs)

        Try
            ' Totals are refreshed when the user leaves a max-score edit.
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                calc_Total()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub txtBoxMaxMark_TextChanged(sender As Object, e As EventArgs)
        Try
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                ' CommitEdit writes the text being typed into the cell value on each change,
                ' before calc_Total runs, so the total follows each keystroke.
                dgvCourseSubjectTool.CommitEdit(DataGridViewDataErrorContexts.Commit)
                calc_Total()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Works like the editing-control handlers above, but for txtMaxMark. It still checks the
    ''' grid's current column, and it recalculates without committing a grid edit.
    ''' </summary>
    Private Sub txtMaxMark_TextChanged(sender As Object, e As EventArgs) Handles txtMaxMark.TextChanged
        Try
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                calc_Total()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtMaxMark_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxMark.KeyPress
        If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore _
            Or dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then

            ' The same decimalTextBox filter as the grid editing control, applied only while the
            ' grid's current column is max score or order.
            decimalTextBox(sender, True, e, 2, False)

        End If
    End Sub

    Private Sub txtMaxMark_Leave(sender As Object, e As EventArgs) Handles txtMaxMark.Leave

        Try
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                calc_Total()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
