' Drives a form that picks a section, course, part, subject, assessment, term and trial through a
' chain of combo boxes, and lets the user edit a grid of tools with max scores and an order
' number. Every combo change handler acts only when that combo is the active control, refills the
' next level (or, for term and trial, reloads the max mark), blanks the levels below, clears both
' max-mark boxes, reinitialises the grid and sets blView to False. In the grid,
' EditingControlShowing wires text-box handlers by column, and max-score typing keeps
' txtToolMaxMark summed through calc_Total. CellLeave records the cell being left in
' toolGridRowIndex and toolGridColIndex, and CellEnter compares the new cell against those to
' decide whether dgvTool stays visible. CellLeave also looks up the tool name, assigns the next
' order number and rejects a tool already present in another row.
Imports System.Data.OleDb
Partial Public Class frmCourseSubjectTool
    Inherits System.Windows.Forms.Form
    Implements IObserver

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' The existing-entry flag is reset before DisableControls and refreshForm run, so the
        ' reload sees it as False.
        Try
            isExistinToolMarkEntryStatus = False
            DisableControls()
            refreshForm() 'ApplicationFiles.frmCourseSubjectTool.vb
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    Private Sub btnCloseTool_Click(sender As Object, e As EventArgs) Handles btnCloseTool.Click
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' A section change invalidates everything chosen below it, so the course list is rebuilt and
    ''' part, subject, assessment, term and trial are all emptied.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then 'to avoid cascading effect in source form when code from source form is executing
                If Me.ActiveControl.Name = "cboSection" And cboSection.SelectedValue <> Nothing Then
                    ' The data source is detached first because a ComboBox does not allow its
                    ' Items collection to be cleared while DataSource is set.
                    cboCourse.DataSource = Nothing
                    cboCourse.Items.Clear()
                    fillCourse() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                    fillEmptyPart() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                    fillEmptySubject()
                    fillEmptyAssessment()
                    fillEmptyTerm()
                    fillEmptyTrial()
                    txtMaxMark.Text = ""
                    initGrid()
                    blView = False
                    txtToolMaxMark.Text = ""
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' A course change refills the parts and empties subject and every level after it; the section
    ''' choice is kept.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then 'to avoid cascading effect in source form when code from source form is executing
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        fillPart() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        fillEmptySubject()
                        fillEmptyAssessment()
                        fillEmptyTerm()
                        fillEmptyTrial()
                        txtMaxMark.Text = ""
                        initGrid()
                        blView = False
                        txtToolMaxMark.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' Besides refilling subjects, a part change decides whether the max-mark fields apply, and
    ''' records that in maxScoreVisible.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then 'to avoid cascading effect in source form when code from source form is executing
                If Me.ActiveControl.Name = "cboPart" Then
                    If cboPart.SelectedValue <> Nothing Then
                        fillSubject() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        fillEmptyAssessment()
                        fillEmptyTerm()
                        fillEmptyTrial()
                        ' Either of the two part constants hides both max-mark labels and boxes;
                        ' any other part text shows them again.
                        If cboPart.Text = gcnstPart2 Or cboPart.Text = gcnstPart3 Then
                            lblMaxMark.Visible = False
                            txtMaxMark.Visible = False

                            lblToolMaxMark.Visible = False
                            txtToolMaxMark.Visible = False
                            maxScoreVisible = False
                        Else
                            lblMaxMark.Visible = True
                            txtMaxMark.Visible = True

                            lblToolMaxMark.Visible = True
                            txtToolMaxMark.Visible = True
                            maxScoreVisible = True
                        End If
                        txtMaxMark.Text = ""
                        initGrid()
                        blView = False
                        txtToolMaxMark.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' A subject change refills assessments; for the two special parts it also picks the first
    ''' assessment and trial after index 0 on the user's behalf.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then 'to avoid cascading effect in source form when code from source form is executing
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        fillAssessment() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        fillEmptyTerm()
                        fillEmptyTrial()
                        If cboPart.Text = gcnstPart2 Or cboPart.Text = gcnstPart3 Then
                            ' The Count > 1 guard means index 1 is only selected when the list
                            ' holds something beyond index 0; a list of 3 items ends with index 1
                            ' selected.
                            If cboAssessment.Items.Count > 1 Then
                                ' Setting SelectedIndex in code raises
                                ' cboAssessment_SelectedIndexChanged, but the active control is
                                ' still cboSubject so that handler does nothing; hence fillTerm,
                                ' getTermId and fillTrial are called directly here.
                                cboAssessment.SelectedIndex = 1
                                fillTerm() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                                getTermId() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                                fillTrial() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                                If cboTrial.Items.Count > 1 Then cboTrial.SelectedIndex = 1
                            End If
                        End If
                        txtMaxMark.Text = ""
                        initGrid()
                        blView = False
                        txtToolMaxMark.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' An assessment change refills terms and trials; as in the other handlers, getTermId runs
    ''' after fillTerm and before fillTrial, and that order is kept throughout.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then 'to avoid cascading effect in source form when code from source form is executing
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        fillTerm() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        getTermId() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        fillTrial() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        txtMaxMark.Text = ""
                        initGrid()
                        blView = False
                        txtToolMaxMark.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' A term change refills the trials for the new term and then reloads the max mark, after
    ''' blanking txtMaxMark so the old figure is not kept.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then 'to avoid cascading effect in source form when code from source form is executing
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        getTermId() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        fillTrial() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        txtMaxMark.Text = ""
                        getMaxMarkSubTrial() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        initGrid()
                        blView = False
                        txtToolMaxMark.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' Trial is the last level, so nothing below is emptied; only the max mark is reloaded and the
    ''' grid reset.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then 'to avoid cascading effect in source form when code from source form is executing
                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> Nothing Then
                        txtMaxMark.Text = ""
                        getMaxMarkSubTrial() 'Function in ApplicationFiles.frmCourseSubjectTool.vb
                        initGrid()
                        blView = False
                        txtToolMaxMark.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus down the same chain the change handlers follow: section, course, part,
    ''' subject, assessment, term, trial, then the View button.
    ''' </summary>
    Private Sub cboSection_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSection.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboPart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' Adds up the max score of every row that has a tool id; rows without one are skipped even if
    ''' they hold a score. Val turns non-numeric text into 0, so scores 10, 15 and "abc" on three
    ''' tool rows give 25.
    ''' </summary>
    Private Sub calc_Total()
        Dim total As Decimal
        For Each row As DataGridViewRow In dgvCourseSubjectTool.Rows
            If row.Cells(cxToolId).Value <> Nothing Then
                total += Val(row.Cells(cxMaxScore).Value)
            End If
        Next row
        txtToolMaxMark.Text = total
    End Sub

    ''' <summary>
    ''' Scans every row except the one at index and returns True at the first other row holding the
    ''' same tool id. With tool 7 in rows 0 and 3, a call for row 3 returns True; with 7 only in row
    ''' 3 it returns False.
    ''' </summary>
    Private Function isExistsTool(ByVal toolId As Integer, ByVal index As Integer) As Boolean
        Dim rFlag As Boolean = False
        For count = 0 To dgvCourseSubjectTool.RowCount - 1
            If Not (dgvCourseSubjectTool.Rows(count).Cells(cxToolId).Value = Nothing) Then
                If count <> index Then
                    If toolId = dgvCourseSubjectTool.Rows(count).Cells(cxToolId).Value Then
                        rFlag = True
                        Exit For
                    End If
                End If
            End If
        Next count
        If Not rFlag Then
            rFlag = False
        End If
        Return rFlag
    End Function

    ''' <summary>
    ''' The grid reuses one TextBox editing control for all its text cells, so all three variables
    ''' point to the same control; every handler is removed first and only the current column's set
    ''' re-added, so handlers neither pile up nor leak into other columns.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvCourseSubjectTool.EditingControlShowing
        Try
            ' The tool lookup grid is hidden whenever a cell starts editing.
            dgvTool.Visible = False
            Dim colToolDescrption As System.Windows.Forms.TextBox = DirectCast(e.Control, TextBox)
            Dim colMaxMark As System.Windows.Forms.TextBox = DirectCast(e.Control, TextBox)
            Dim colItemNumber As System.Windows.Forms.TextBox = DirectCast(e.Control, TextBox)

            RemoveHandler colToolDescrption.TextChanged, AddressOf txtBoxTool_TextChanged
            RemoveHandler colToolDescrption.KeyDown, AddressOf txtBoxTool_KeyDown
            RemoveHandler colToolDescrption.Leave, AddressOf txtBoxTool_Leave

            RemoveHandler colMaxMark.KeyPress, AddressOf txtBoxMaxMark_KeyPress
            RemoveHandler colMaxMark.Leave, AddressOf txtBoxMaxMark_Leave
            RemoveHandler colMaxMark.TextChanged, AddressOf txtBoxMaxMark_TextChanged

            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                AddHandler colToolDescrption.TextChanged, AddressOf txtBoxTool_TextChanged
                AddHandler colToolDescrption.KeyDown, AddressOf txtBoxTool_KeyDown
                AddHandler colToolDescrption.Leave, AddressOf txtBoxTool_Leave
            ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                colMaxMark.ReadOnly = False
                ' Max score is limited to three characters, so at most 999.
                colMaxMark.MaxLength = 3
                AddHandler colMaxMark.KeyPress, AddressOf txtBoxMaxMark_KeyPress
                AddHandler colMaxMark.TextChanged, AddressOf txtBoxMaxMark_TextChanged
                AddHandler colMaxMark.Leave, AddressOf txtBoxMaxMark_Leave
            ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then
                colMaxMark.ReadOnly = False
                ' Order numbers are limited to two characters, so at most 99.
                colMaxMark.MaxLength = 2
                AddHandler colMaxMark.KeyPress, AddressOf txtBoxMaxMark_KeyPress
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' Committing on each keystroke pushes the typed text into the cell Value, which calc_Total
    ''' reads; without it the total would lag one edit behind.
    ''' </summary>
    Private Sub txtBoxMaxMark_TextChanged(sender As Object, e As EventArgs)
        Try
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                dgvCourseSubjectTool.CommitEdit(DataGridViewDataErrorContexts.Commit)
                calc_Total()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the total once more when the max-score editor loses focus.
    ''' </summary>
    Private Sub txtBoxMaxMark_Leave(sender As Object, e As EventArgs)
        Try
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                calc_Total()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

    ''' <summary>
    ''' The key filter only applies while the current cell is max score or order; in any other
    ''' column keystrokes pass through unchanged.
    ''' </summary>
    Private Sub txtBoxMaxMark_KeyPress(sender As Object, e As KeyPressEventArgs)
        If (dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore) Or dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then
            decimalTextBox(sender, True, e, 2, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets up the entered row. For any row after the first whose previous row has a tool, the
    ''' serial number becomes the previous one plus 1 (previous 4 gives 5); a new row is white and
    ''' fully editable, while a row marked as existing is greyed with tool and max score locked.
    ''' </summary>
    Private Sub dgvCourseSubjectTool_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.CellEnter
        Try
            If dgvCourseSubjectTool.CurrentRow.Index <> 0 Then
                If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxToolId).Value <> Nothing Then
                    If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells(cxExists).Value <> "True" Then
                        dgvCourseSubjectTool.CurrentRow.DefaultCellStyle.BackColor = Color.White
                        dgvCourseSubjectTool.CurrentRow.Cells(cxSlNo).Value = Val(dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxSlNo).Value) + 1
                        dgvCourseSubjectTool.CurrentRow.Cells(cxMaxScore).ReadOnly = False
                        dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).ReadOnly = False
                        dgvCourseSubjectTool.CurrentRow.Cells(cxTool).ReadOnly = False
                    Else
                        dgvCourseSubjectTool.CurrentRow.DefaultCellStyle.BackColor = gInactiveRowColor
                        dgvCourseSubjectTool.CurrentRow.Cells(cxTool).ReadOnly = True
                        dgvCourseSubjectTool.CurrentRow.Cells(cxMaxScore).ReadOnly = True
                        dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).ReadOnly = False
                        dgvCourseSubjectTool.CurrentRow.Cells(cxSlNo).Value = Val(dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index - 1).Cells(cxSlNo).Value) + 1
                    End If
                End If
            End If
            ' The row after the current one is locked and greyed while it has no tool id, so rows
            ' can only be filled one after another.
            If dgvCourseSubjectTool.CurrentRow.Index <> dgvCourseSubjectTool.RowCount - 1 Then 'its not a last row
                If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index + 1).Cells(cxToolId).Value = Nothing Then
                    dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index + 1).ReadOnly = True
                    dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index + 1).DefaultCellStyle.BackColor = gInactiveRowColor
                End If
            End If
            ' An existing row is locked as a whole and then its order cell reopened, so of a saved
            ' row only the order can be changed.
            If dgvCourseSubjectTool.CurrentRow.Cells(cxExists).Value = "True" Then
                dgvCourseSubjectTool.CurrentRow.ReadOnly = True
                dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).ReadOnly = False
            End If

            ' toolGridRowIndex and toolGridColIndex hold the cell last left (set in CellLeave);
            ' dgvTool is hidden when the user moves to an earlier row or to a different column,
            ' and stays up only for the same column at the same or a later row.
            If dgvCourseSubjectTool.CurrentRow.Index < toolGridRowIndex Then
                dgvTool.Visible = False
                dgvCourseSubjectTool.Focus()
            ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex <> toolGridColIndex Then
                dgvTool.Visible = False
                dgvCourseSubjectTool.Focus()
            End If
        Catch ex As Exception
            ' Unlike the other handlers, errors here are shown through uMsgE rather than
            ' errorTrap.
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvCourseSubjectTool_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.CellLeave
        Try
            Dim Cmd As New OleDbCommand
            Dim itemNumber As String = 0
            ' The position is recorded before anything else so CellEnter and the duplicate
            ' clean-up below both refer to the cell being left.
            toolGridRowIndex = dgvCourseSubjectTool.CurrentRow.Index
            toolGridColIndex = dgvCourseSubjectTool.CurrentCell.ColumnIndex

            If dgvCourseSubjectTool.CurrentRow.Index <> 0 Then
                If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells(cxToolId).Value = Nothing Then
                End If
            End If
            ' Only leaving the tool column triggers the lookup; a row with no tool id, whether
            ' Nothing or DBNull, gets its name and order cleared.
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                If dgvCourseSubjectTool.CurrentRow.Cells(cxToolId).Value Is Nothing Or dgvCourseSubjectTool.CurrentRow.Cells(cxToolId).Value Is DBNull.Value Then
                    dgvCourseSubjectTool.CurrentRow.Cells(cxTool).Value = Nothing
                    dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).Value = Nothing
                Else
                    ' Parameterised lookup of the tool name on conSchool; if no row matches,
                    ' ExecuteScalar returns Nothing and the name cell is left empty.
                    strQry = "Select ToolName from USAToolMaster Where ToolId=?"
                    Cmd = New OleDbCommand(strQry, conSchool)
                    Cmd.Parameters.AddWithValue("@ToolId", dgvCourseSubjectTool.CurrentRow.Cells(cxToolId).Value)
                    dgvCourseSubjectTool.CurrentRow.Cells(cxTool).Value = Cmd.ExecuteScalar
                    ' An order number is only assigned when the row has none, so a number the user
                    ' typed is kept.
                    If dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).Value = Nothing Then
                        Try
                            ' Takes the largest non-empty order number in the grid as text; orders
                            ' 1, 2 and 5 give "5", so the row gets 6.
                            itemNumber = dgvCourseSubjectTool.Rows.Cast(Of Object)() _
                            .Select(Function(row) CType(row, DataGridViewRow)) _
                            .Where(Function(row) row.Cells(cxSlOrder).FormattedValue.ToString() <> String.Empty) _
                            .Select(Function(row) Convert.ToInt32(row.Cells(cxSlOrder).FormattedValue)) _
                            .Max().ToString()
                            dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).Value = CDbl(itemNumber) + 1
                        Catch ex As Exception
                            ' If no row has an order yet, Max on the empty sequence throws and
                            ' itemNumber still holds its starting "0", so the row gets 1.
                            dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).Value = CDbl(itemNumber) + 1
                        End Try
                    End If
                    ' A duplicate tool is rejected by clearing the tool, tool id and order of the
                    ' row just left and reselecting its tool cell, so the user picks again in the
                    ' same place.
                    If isExistsTool(dgvCourseSubjectTool.CurrentRow.Cells(cxToolId).Value, dgvCourseSubjectTool.CurrentRow.Index) = True Then
                        uMsgE("Tool already added")
                        dgvCourseSubjectTool.ClearSelection()
                        dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool).Selected = True
                        dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxTool).Value = Nothing
                        dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxToolId).Value = Nothing
                        dgvCourseSubjectTool.Rows(toolGridRowIndex).Cells(cxSlOrder).Value = Nothing
                        dgvCourseSubjectTool.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item") 'ApplicationFiles.mdlMsgBox.vb
        End Try
    End Sub

End Class
