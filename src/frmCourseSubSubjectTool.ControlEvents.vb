' Event handlers for the course sub-subject tool form, working over the shared connection
' conSchool. Save and Delete validate first, then run save or delete inside one OleDb transaction,
' commit, and refresh the form; on any error they roll back and report through errorTrap. The
' selection combos form a chain: section, course, subject, sub subject, assessment, term, trial. A
' change in one reloads or checks the links below it and calls initGrid, and pressing Enter moves
' focus one step down the chain to btnView. The grid handlers share toolGridRowIndex and
' toolGridColIndex: CellLeave records them and the following CellEnter reads them to decide
' whether dgvTool stays visible.
Option Explicit On
Imports System.Data.OleDb

Partial Public Class frmCourseSubSubjectTool
    Inherits System.Windows.Forms.Form

    'Added on 29-04-2013'
    'End'

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' inTran is True only between BeginTransaction and Commit, so the Catch rolls back only a
        ' transaction that is open and not yet committed.
        Dim tran As OleDbTransaction
        Dim inTran As Boolean = False
        Try
            ' The tool table and the sub-subject trial id are loaded on every click, before
            ' isValidSave runs, even when validation then fails.
            dtSubjectToolId = getSubTrialTool()
            getCourseSubSubTrialId()

            If isValidSave() = True Then
                Me.Cursor = Cursors.WaitCursor
                ' save does all its work in this one transaction, so if it throws partway nothing
                ' is committed and the Catch undoes the rest.
                tran = conSchool.BeginTransaction
                inTran = True
                save(tran)
                tran.Commit()
                ' The flag is cleared right after Commit, so an error in saverefresh leads to no
                ' Rollback of a transaction that is already committed.
                inTran = False
                saverefresh()
                Me.Cursor = Cursors.Default
            End If
            ' The flag is tested whether or not validation passed, and it is set back to False
            ' before DisableControls, so it is used once per click.
            If isExistinToolMarkEntryStatus = True Then
                isExistinToolMarkEntryStatus = False
                DisableControls()
            End If
        Catch ex As Exception
            If inTran Then tran.Rollback()
            ' The error path also clears the flag and disables controls, but unlike the success
            ' path it refreshes the whole form too.
            If isExistinToolMarkEntryStatus = True Then
                isExistinToolMarkEntryStatus = False
                DisableControls()
                refreshForm()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Order is validation, confirmation box, then a transactional delete; after the commit the
    ''' form is reset and focus goes back to the section combo, the top of the chain.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim tran As OleDbTransaction
        Dim inTran As Boolean = False
        Try
            If isValidDelete() = True Then
                If uMsgBoxDelete(cnstFormCaption, " Course Sub Subject Tool") = True Then
                    Me.Cursor = Cursors.WaitCursor
                    tran = conSchool.BeginTransaction
                    inTran = True
                    delete(tran)
                    tran.Commit()
                    ' Cleared after Commit for the same reason as in Save: a failure in
                    ' refreshForm must not reach Rollback.
                    inTran = False
                    refreshForm()
                    cboSection.Focus()
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            If inTran Then tran.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Course Sub Subject Tool")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the flag and disables controls before the refresh, the same order as the Save error
    ''' path.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            isExistinToolMarkEntryStatus = False
            DisableControls()
            refreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCloseTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseTool.Click
        MyBase.Dispose()
        Me.Close()
    End Sub

    Private Sub cboSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            ' The cascade runs only when the user is on this combo. When fill routines repopulate
            ' other combos in code, the active control is still the one the user changed, so those
            ' combos' handlers do nothing. A Nothing ActiveControl also skips the cascade.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSection" Then
                    ' With no selected value, for example after a list is cleared, nothing is
                    ' reloaded.
                    If cboSection.SelectedValue <> Nothing Then
                        ' getCoursePartId runs before the fills. Every list below the section is
                        ' then rebuilt from the top down, and the grid is reset last.
                        getCoursePartId()
                        fillCourse()
                        fillSubject()
                        fillSubSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initGrid()
                        cboSection.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' Same cascade as the section handler without fillCourse, because the course
                    ' list itself is the one that changed.
                    If cboCourse.SelectedValue <> Nothing Then
                        getCoursePartId()
                        fillSubject()
                        fillSubSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initGrid()
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        ' A subject change refills no combo here; it calls existSubSubject and
                        ' resets the grid.
                        existSubSubject()
                        initGrid()
                        cboSubject.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubSubject" Then
                    If cboSubSubject.SelectedValue <> Nothing Then
                        ' A sub-subject change calls existAssesment and resets the grid; the lists
                        ' below it are not refilled here.
                        existAssesment()
                        initGrid()
                        cboSubSubject.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        ' Term and trial are refilled and the max mark box is emptied before
                        ' existTerm runs, so no mark from the previous assessment stays on screen.
                        fillTerm()
                        fillTrial()
                        uTxtClear(txtMaxMark)
                        existTerm()
                        initGrid()
                        cboAssessment.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        ' The max mark is cleared before existTrial so a value from the previous
                        ' term cannot remain.
                        uTxtClear(txtMaxMark)
                        existTrial()
                        initGrid()
                        cboTerm.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then

                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> Nothing Then
                        ' The box is emptied before getMaxMarkSubSubjectTrial runs, so it shows
                        ' only what that call fills in for the new trial. blView and the tool max
                        ' mark are reset together with the grid.
                        txtMaxMark.Text = ""
                        getMaxMarkSubSubjectTrial()
                        initGrid()
                        blView = False
                        txtToolMaxMark.Text = ""
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSection_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
        Try
            ' The Enter handlers only move focus down the chain; the reloading happens in the
            ' SelectedIndexChanged handlers.
            If e.KeyValue = Keys.Enter Then
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubSubject_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSubSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Trial is the last combo, so Enter moves on to btnView.
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub dgvCourseSubjectTool_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvCourseSubjectTool.EditingControlShowing
        Try
            ' The tool picker grid is hidden whenever a cell editor opens.
            dgvTool.Visible = False
            ' All three names refer to the same editing control cast to TextBox. If the editor is
            ' not a TextBox the cast throws and the Catch reports it.
            Dim txtEdited As TextBox = CType(e.Control, TextBox) ' Tool Name
            Dim txtNumeric As TextBox = CType(e.Control, TextBox) ' Max Mark
            Dim txtMark As TextBox = CType(e.Control, TextBox) ' Tool Max mark

            ' DataGridView reuses one editing TextBox for many cells, so every handler is removed
            ' first. Otherwise a box used for the Tool column would keep its tool handlers when
            ' reused for a numeric column, and adding them again would stack duplicates.
            RemoveHandler txtEdited.TextChanged, AddressOf txtBoxTool_TextChanged
            RemoveHandler txtEdited.KeyDown, AddressOf txtBoxTool_KeyDown
            RemoveHandler txtEdited.Leave, AddressOf txtBoxTool_Leave
            RemoveHandler txtNumeric.KeyPress, AddressOf txtBoxMaxMark_KeyPress
            RemoveHandler txtNumeric.Leave, AddressOf txtBoxMaxMark_Leave
            RemoveHandler txtNumeric.TextChanged, AddressOf txtBoxMaxMark_TextChanged

            ' The handler set depends on the column. Tool gets the tool text handlers, max score
            ' gets all three numeric handlers, and slot order gets only the KeyPress filter.
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                AddHandler txtEdited.TextChanged, AddressOf txtBoxTool_TextChanged
                AddHandler txtEdited.KeyDown, AddressOf txtBoxTool_KeyDown
                AddHandler txtEdited.Leave, AddressOf txtBoxTool_Leave
            ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxMaxScore Then
                txtNumeric.ReadOnly = False
                ' A limit of three characters caps typed max scores at 999.
                txtNumeric.MaxLength = 3
                AddHandler txtNumeric.KeyPress, AddressOf txtBoxMaxMark_KeyPress
                AddHandler txtNumeric.TextChanged, AddressOf txtBoxMaxMark_TextChanged
                AddHandler txtNumeric.Leave, AddressOf txtBoxMaxMark_Leave
            ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxSlOrder Then
                txtNumeric.ReadOnly = False
                ' A limit of two characters caps typed slot orders at 99.
                txtNumeric.MaxLength = 2
                AddHandler txtNumeric.KeyPress, AddressOf txtBoxMaxMark_KeyPress
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvCourseSubjectTool_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.CellEnter
        Try
            ' These checks apply from the second row on, and only when the row above already has a
            ' tool id. A new row (cxExists not the string "True") is made white and fully
            ' editable. An existing row is greyed and keeps only slot order editable. Both get
            ' serial number previous plus one: a previous cxSlNo of 4 gives 5, and an empty one
            ' gives 1 through Val.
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
            ' If the next row has no tool id yet, it is locked and greyed, so rows can only be
            ' filled one after another.
            If dgvCourseSubjectTool.CurrentRow.Index <> dgvCourseSubjectTool.RowCount - 1 Then
                If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index + 1).Cells(cxToolId).Value = Nothing Then
                    dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index + 1).ReadOnly = True
                    dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index + 1).DefaultCellStyle.BackColor = gInactiveRowColor
                End If
            End If
            ' Existing rows stay locked whatever the path above did, except slot order, which
            ' stays editable.
            If dgvCourseSubjectTool.CurrentRow.Cells(cxExists).Value = "True" Then
                dgvCourseSubjectTool.CurrentRow.ReadOnly = True
                dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).ReadOnly = False
            End If

            'Added on 12-06-2013
            If dgvCourseSubjectTool.CurrentRow.Index < toolGridRowIndex Then
                dgvTool.Visible = False
                dgvCourseSubjectTool.Focus()
            ElseIf dgvCourseSubjectTool.CurrentCell.ColumnIndex <> toolGridColIndex Then
                dgvTool.Visible = False
                dgvCourseSubjectTool.Focus()
            End If
            'End'
        Catch ex As Exception
            ' Errors here are shown with uMsgE rather than errorTrap.
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvCourseSubjectTool_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCourseSubjectTool.CellLeave
        Try
            Dim cmd As New OleDbCommand
            Dim strMaxMark As String = 0
            ' The position is recorded first. The next CellEnter reads it, and the duplicate-tool
            ' reset below uses it.
            toolGridRowIndex = dgvCourseSubjectTool.CurrentRow.Index
            toolGridColIndex = dgvCourseSubjectTool.CurrentCell.ColumnIndex
            If dgvCourseSubjectTool.CurrentRow.Index <> 0 Then
                If dgvCourseSubjectTool.Rows(dgvCourseSubjectTool.CurrentRow.Index).Cells(cxToolId).Value = Nothing Then
                End If
            End If
            If dgvCourseSubjectTool.CurrentCell.ColumnIndex = cxTool Then
                ' With no tool id (Nothing or DBNull), the typed tool text and slot order are
                ' cleared, so a row never keeps a name without an id.
                If (dgvCourseSubjectTool.CurrentRow.Cells(cxToolId).Value Is Nothing) Or (dgvCourseSubjectTool.CurrentRow.Cells(cxToolId).Value Is DBNull.Value) Then
                    dgvCourseSubjectTool.CurrentRow.Cells(cxTool).Value = Nothing
                    dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).Value = Nothing
                Else
                    ' OleDb binds ? markers by position, so the name "@ToolId" is only a label.
                    strQry = "Select ToolName from USAToolMaster Where ToolId=?"
                    cmd = New OleDbCommand(strQry, conSchool)
                    cmd.Parameters.AddWithValue("@ToolId", dgvCourseSubjectTool.CurrentRow.Cells(cxToolId).Value)
                    ' The cell text is replaced with the master name for the id.
                    dgvCourseSubjectTool.CurrentRow.Cells(cxTool).Value = cmd.ExecuteScalar

                    If dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).Value = Nothing Then
                        Try
                            ' The next slot order is the highest non-empty slot order in the grid
                            ' plus one; orders 1, 2 and 5 give 6. If no row has one, Max on the
                            ' empty sequence throws, and the Catch uses strMaxMark, still 0, which
                            ' gives 1. A non-numeric value also ends in that Catch.
                            strMaxMark = (From row As DataGridViewRow In dgvCourseSubjectTool.Rows.Cast(Of Object)()
                                          Where row.Cells(cxSlOrder).FormattedValue.ToString() <> String.Empty
                                          Select Convert.ToInt32(row.Cells(cxSlOrder).FormattedValue)).Max.ToString
                            dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).Value = CDbl(strMaxMark) + 1
                        Catch ex As Exception
                            dgvCourseSubjectTool.CurrentRow.Cells(cxSlOrder).Value = CDbl(strMaxMark) + 1
                        End Try
                    End If

                    ' If isExistsTool reports the tool as already present for this id and row, the
                    ' row's tool, tool id and slot order are cleared, its tool cell is selected
                    ' and focus goes back to the grid.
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
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
