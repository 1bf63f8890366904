' Handles the trial mark entry form's user events. Combo changes reset the entry state and move on
' to the next dependent list. The buttons view, save, delete, refresh and close. Grid edit events
' check attendance and marks row by row. Save and delete run their steps in one transaction on
' conSchool, commit only when every step succeeds, roll back on any exception, and then notify
' other forms through MainMenu. Shared flags decide whether save may run (flagDelete = 1) and
' whether unsaved edits prompt the user (valueChanged). Grid column 4 holds P/A, 5 the mark, 6 the
' percentage, 7 the grade id and 8 the grade combo.
Imports System.Data.OleDb
Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver


#Region "Variables"
    ''' <summary>
    ''' Set to False at the start of every save attempt and to True only after commit, so btnRefresh
    ''' can read it after PerformClick to see whether the save really happened.
    ''' </summary>
    Private saveSucceeded As Boolean
#End Region

#Region "Controls"
#End Region

#Region "Events"

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            ' Acting only when this combo is the active control keeps code-driven rebinding done
            ' while focus is elsewhere from starting the reset cascade; an empty SelectedValue is
            ' also ignored.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSubject" AndAlso cboSubject.SelectedValue <> Nothing Then
                fillOptionSubject()
                initSet()
                ' txtMaxMark is cleared on subject, assessment and term changes, and only the
                ' trial handler calls getMaxMark. A maximum read for an earlier selection
                ' therefore never stays as the limit used by the mark checks.
                uTxtClear(txtMaxMark)
                existAssessmentId()
                ' Focus is put back on the combo after the called routines, so ActiveControl still
                ' names it for the next change.
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboOption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOption.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboOption" AndAlso cboOption.SelectedValue <> Nothing Then
                initSet()
                cboOption.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessment" AndAlso cboAssessment.SelectedValue <> Nothing Then
                initSet()
                uTxtClear(txtMaxMark)
                existTerm()
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" AndAlso cboTerm.SelectedValue <> Nothing Then
                initSet()
                uTxtClear(txtMaxMark)
                existTrial()
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTrial" AndAlso cboTrial.SelectedValue <> Nothing Then
                ' Unlike the other combo handlers, this one loads the maximum mark for the chosen
                ' trial rather than clearing it.
                getMaxMark()
                initSet()
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                ' Old rows are cleared first so the reloaded rows replace the grid instead of
                ' adding to it.
                dgvTrialMarkEntry.Rows.Clear()
                view(Nothing)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim oleDbTransaction As OleDbTransaction
        Dim transBegun As Boolean = False
        saveSucceeded = False
        Try
            If flagDelete = 1 Then
                ' AndAlso short-circuits, so each check runs only if the ones before it passed,
                ' and nothing is written unless every check returns True.
                If isValidEntry(1) AndAlso isValidSave() AndAlso isAllDataEntered() AndAlso checkMarkEntryDone(0) AndAlso delConversionChecking() Then

                    Me.Cursor = Cursors.WaitCursor
                    oleDbTransaction = conSchool.BeginTransaction()
                    transBegun = True

                    ' save, deleteConversion and saveRefresh share one transaction, so their
                    ' writes commit together or are all rolled back.
                    save(oleDbTransaction)
                    deleteConversion(oleDbTransaction)
                    saveRefresh(oleDbTransaction)
                    oleDbTransaction.Commit()
                    ' Cleared right after Commit so that an exception from the settings, notify or
                    ' message steps below does not call Rollback on a committed transaction.
                    transBegun = False
                    saveSucceeded = True

                    ' Runs after the commit and outside the transaction, so a failure here does
                    ' not undo the saved marks.
                    saveSystemSettings()

                    ' Other open forms are notified by tag string after a save; the save path
                    ' sends three tags, the delete path two.
                    MainMenu.notify("<TOOLMARKENTRY>", "", "", "")

                    MainMenu.notify("<ASSESSMENTMERGE>", "", "", "")

                    MainMenu.notify("<CRITERIAMARKENTRY>", "", "", "")

                    uMsgI("Saved Successfully")

                    ' The form is reset after saving only when userPowerLock is "T"; otherwise the
                    ' saved entries stay on screen.
                    If userPowerLock = "T" Then initSet()

                    btnSave.Focus()
                    Me.Cursor = Cursors.Default
                End If
            Else
                ' Reached whenever flagDelete is not 1, whatever the grid holds.
                uMsgE("No data to save")
                btnView.Focus()
            End If
        Catch ex As Exception
            If transBegun Then
                oleDbTransaction.Rollback()
            End If
            ' The provider's duplicate-key message is matched by exact text and reported as a
            ' network failure asking the user to save again. Every other error goes to errorTrap.
            ' Rollback has already run in both cases.
            If String.Compare(ex.Message, "The changes you requested to the table were not successful because they would create duplicate values in the index, primary key, or relationship.") = 0 Then
                uMsgE("Network failure, save again")
            Else
                errorTrap(ex.Message, "Item")
            End If

            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim oleDbTransaction As OleDbTransaction
        Dim transBegun As Boolean = False
        Try
            ' Delete needs the validation, a confirmation from the user and delConversionChecking,
            ' in that order, before any transaction starts.
            If isValidDelete() AndAlso uMsgBoxDelete(cnstFormCaption, " displayed Assessment Mark Entry") AndAlso delConversionChecking() Then
                Me.Cursor = Cursors.WaitCursor
                oleDbTransaction = conSchool.BeginTransaction()
                transBegun = True
                ' delete, deleteConversion and refreshOnDelete share one transaction, with the
                ' same rollback rule as save.
                delete(oleDbTransaction)
                deleteConversion(oleDbTransaction)
                refreshOnDelete(oleDbTransaction)
                oleDbTransaction.Commit()
                transBegun = False

                MainMenu.notify("<TOOLMARKENTRY>", "", "", "")

                MainMenu.notify("<CRITERIAMARKENTRY>", "", "", "")

                uMsgI("Deleted Succesfully")
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If transBegun Then
                oleDbTransaction.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            ' The save prompt appears only when flagDelete is 1 and an edit has set valueChanged;
            ' otherwise the form refreshes straight away.
            If flagDelete = 1 And valueChanged Then
                Dim result As DialogResult
                result = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If result = System.Windows.Forms.DialogResult.Yes Then
                    ' PerformClick runs the save handler synchronously, so saveSucceeded is
                    ' already set when the next line reads it.
                    btnSave.PerformClick()
                    ' Refreshes after a successful save, or when isValidEntry(0) fails. Otherwise
                    ' the form is left as it is, and Cancel also leaves it unchanged.
                    If saveSucceeded OrElse Not isValidEntry(0) Then refreshForm()
                ElseIf result = System.Windows.Forms.DialogResult.No Then
                    refreshForm()
                End If
            Else
                refreshForm()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If flagDelete = 1 And valueChanged Then
                Dim result As DialogResult
                result = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If result = System.Windows.Forms.DialogResult.Yes Then
                    ' The form closes after Yes whatever the save result was.
                    btnSave.PerformClick()
                    Me.Close()
                ElseIf result = System.Windows.Forms.DialogResult.No Then
                    ' valueChanged is cleared before Close when the user throws the edits away;
                    ' Cancel leaves the form open.
                    valueChanged = False
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTxbx_Decimal(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        ' Keystroke filtering for the mark cell. It is attached only while a column 5 cell is
        ' being edited.
        decimalTextBox(sender, False, e, 2, False)
    End Sub


    ''' <summary>
    ''' The grid can reuse one editing TextBox for different cells, so every custom handler is
    ''' removed first and only the ones for the current column are added back. Without this,
    ''' handlers would pile up and fire more than once, and attendance handlers would act on mark
    ''' edits.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvTrialMarkEntry.EditingControlShowing
        Try
            If dgvTrialMarkEntry.CurrentCell.ColumnIndex = 4 Then
                Dim txtBox1 As TextBox = CType(e.Control, TextBox)
                Dim txtBox As TextBox = CType(e.Control, TextBox)
                RemoveHandler txtBox1.DoubleClick, AddressOf dgvTxbx_Alphabet
                RemoveHandler txtBox.KeyDown, AddressOf dgvTxbx_AllowKeys
                RemoveHandler txtBox.KeyPress, AddressOf dgvTxbx_Decimal
                RemoveHandler txtBox.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                RemoveHandler txtBox.Leave, AddressOf dgvTxbx_CheckDot

                ' The attendance cell cannot be typed into; its text changes only through the
                ' double-click toggle or the P and A keys in dgvTxbx_AllowKeys.
                txtBox1.MaxLength = 1
                txtBox1.ReadOnly = True
                AddHandler txtBox1.DoubleClick, AddressOf dgvTxbx_Alphabet
                AddHandler txtBox.KeyDown, AddressOf dgvTxbx_AllowKeys

            ElseIf dgvTrialMarkEntry.CurrentCell.ColumnIndex = 5 Then

                Dim txtBox2 As TextBox = CType(e.Control, TextBox)
                Dim txtBox As TextBox = CType(e.Control, TextBox)
                RemoveHandler txtBox2.DoubleClick, AddressOf dgvTxbx_Alphabet
                RemoveHandler txtBox.KeyDown, AddressOf dgvTxbx_AllowKeys
                RemoveHandler txtBox.KeyPress, AddressOf dgvTxbx_Decimal
                RemoveHandler txtBox.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                RemoveHandler txtBox.Leave, AddressOf dgvTxbx_CheckDot

                ' ReadOnly is reset because the reused TextBox may still carry the read-only
                ' setting from an attendance cell.
                txtBox.ReadOnly = False
                AddHandler txtBox.KeyPress, AddressOf dgvTxbx_Decimal
                AddHandler txtBox.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                AddHandler txtBox.Leave, AddressOf dgvTxbx_CheckDot

                ' Six characters allows a mark such as "100.00".
                txtBox.MaxLength = 6

            ElseIf TypeOf e.Control Is ComboBox Then
                Dim newComboBox As New ComboBox

                Dim cbo As ComboBox = CType(e.Control, ComboBox)
                cbo.Name = "Grade"
                cbo.DropDownStyle = ComboBoxStyle.DropDownList
                ' The handler is removed before it is added so that it stays attached once,
                ' however many times the combo editor is shown.
                RemoveHandler cbo.SelectedIndexChanged, AddressOf EditingComboTax_SelectedIndexChanged
                cbo.DropDownStyle = ComboBoxStyle.DropDownList
                AddHandler cbo.SelectedIndexChanged, AddressOf EditingComboTax_SelectedIndexChanged
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the chosen grade id from the combo into column 7 and marks the grid as edited.
    ''' </summary>
    Private Sub EditingComboTax_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        Try
            With Me.dgvTrialMarkEntry
                If Not IsNothing(DirectCast(sender, ComboBox).SelectedValue) Then
                    ' While the list is binding, SelectedValue can be a DataRowView and not an id;
                    ' such values are skipped so column 7 only receives ids.
                    If Not TypeOf DirectCast(sender, ComboBox).SelectedValue Is DataRowView Then
                        .CurrentRow.Cells(7).Value = DirectCast(sender, ComboBox).SelectedValue
                        valueChanged = True
                    End If
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dgvTxbx_Alphabet(sender As Object, e As EventArgs)
        valueChanged = True
        With Me.dgvTrialMarkEntry
            ' The toggle acts only on rows whose column 2 holds a value.
            If Not (.CurrentRow.Cells(2).Value Is Nothing) Then
                ' Reads the committed cell value, not the editor text. Any value other than "A"
                ' (including empty) switches the row to "A".
                If CStr(.CurrentCell.Value) = "A" Then
                    sender.Text = "P"
                    .CurrentRow.Cells(4).Style.ForeColor = Color.Green
                    .CurrentRow.Cells(5).ReadOnly = False
                Else
                    ' Marking a row absent clears the mark, percentage, grade id and grade combo,
                    ' and locks the mark cell, so an absent row never keeps a grade.
                    sender.Text = "A"
                    .CurrentRow.Cells(5).Value = Nothing
                    .CurrentRow.Cells(6).Value = Nothing
                    .CurrentRow.Cells(8).Value = Nothing
                    .CurrentRow.Cells(7).Value = Nothing

                    .CurrentRow.Cells(4).Style.ForeColor = Color.Red
                    .CurrentRow.Cells(5).ReadOnly = True
                End If
            End If
        End With
    End Sub

    Private Sub dgvTxbx_CheckDot(sender As Object, e As EventArgs)
        Try


            ' A lone "." left in the mark cell on leaving is stored as an empty value.
            If sender.text = "." Then
                dgvTrialMarkEntry.CurrentCell.Value = ""
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTxbx_AllowKeys(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)
        Try
            ' Any key sets valueChanged, but only P and A change the text, because the attendance
            ' editor is read-only.
            valueChanged = True
            If e.KeyValue = Keys.P Then
                sender.text = "P"
                dgvTrialMarkEntry.CurrentRow.Cells(4).Style.ForeColor = Color.Green
                dgvTrialMarkEntry.CurrentRow.Cells(5).ReadOnly = False
            ElseIf e.KeyValue = Keys.A Then
                sender.text = "A"
                dgvTrialMarkEntry.CurrentRow.Cells(5).Value = Nothing
                dgvTrialMarkEntry.CurrentRow.Cells(6).Value = Nothing
                dgvTrialMarkEntry.CurrentRow.Cells(8).Value = Nothing
                dgvTrialMarkEntry.CurrentRow.Cells(7).Value = Nothing

                dgvTrialMarkEntry.CurrentRow.Cells(4).Style.ForeColor = Color.Red
                dgvTrialMarkEntry.CurrentRow.Cells(5).ReadOnly = True
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Sets row R's grade id (column 7) and grade combo (column 8) from a grade name looked up in
    ''' dt after getGrade(Nothing). With Replace True, a pastable name that matches is written, and
    ''' anything else writes the marker -99999 to both. With Replace False, the row changes only if
    ''' column 7 already holds -99999 and a pastable match exists. Example: Replace True, isPastable
    ''' True, "B" matching GradeId 3 gives column 7 = 3 and combo = 3.
    ''' </summary>
    Private Sub Check_Grade(Grade As String, R As Integer, Replace As Boolean, isPastable As Boolean)
        Dim iResult() As DataRow
        Dim cbc As New DataGridViewComboBoxCell
        cbc = dgvTrialMarkEntry.Rows(R).Cells(8)
        getGrade(Nothing)
        ' A missing or empty grade table jumps to the end and leaves the row unchanged.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then GoTo pt
        iResult = dt.Select("GradeName = '" & Grade & "'")
        If Replace = True Then
            If isPastable = True And iResult.Length <> 0 Then
                dgvTrialMarkEntry.Rows(R).Cells(7).Value = iResult(0)("GradeId")
                Dim id As Integer = CType(iResult(0)("GradeId"), Integer)
                cbc.Value = id
            Else
                dgvTrialMarkEntry.Rows(R).Cells(7).Value = -99999L
                Dim id As Integer = -99999
                cbc.Value = id
            End If
        Else
            If (dgvTrialMarkEntry.Rows(R).Cells(7).Value = -99999L) Then
                If isPastable = True And iResult.Length <> 0 Then
                    dgvTrialMarkEntry.Rows(R).Cells(7).Value = iResult(0)("GradeId")
                    Dim id As Integer = CType(iResult(0)("GradeId"), Integer)
                    cbc.Value = id
                End If
            End If
        End If
pt:
    End Sub

    ''' <summary>
    ''' Applies a mark string to row Rowno. An empty string clears columns 5–8. "." keeps the mark
    ''' but clears the percentage and grade. Zero sets percentage 0 and attendance P. A mark within
    ''' the maximum is rounded to two decimals and the row is set to P. In Part 1 the percentage is
    ''' mark / max × 100 passed through ourRound (45 of 60 gives 75). When entryMethod is "M", the
    ''' grade is set from the mark itself. A mark above the maximum changes nothing.
    ''' </summary>
    Private Sub CheckMaxMark(ByVal Mark As String, ByVal Rowno As Integer)
        Dim per As Decimal
        With dgvTrialMarkEntry

            valueChanged = True
            If Mark = vbNullString Then
                .Rows(Rowno).Cells(5).Value = Nothing
                .Rows(Rowno).Cells(6).Value = Nothing
                .Rows(Rowno).Cells(8).Value = Nothing
                .Rows(Rowno).Cells(7).Value = Nothing

            ElseIf Mark = "." Then
                .Rows(Rowno).Cells(6).Value = Nothing
                .Rows(Rowno).Cells(8).Value = Nothing
                .Rows(Rowno).Cells(7).Value = Nothing
            ElseIf CDbl(Mark) = 0 Then
                per = 0
                .Rows(Rowno).Cells(5).Value = Mark
                .Rows(Rowno).Cells(6).Value = per
                setGrade(per, Rowno)

                .Rows(Rowno).Cells(4).Value = "P"
                .Rows(Rowno).Cells(4).Style.ForeColor = Color.Green
            ElseIf Val(Mark) <= Val(txtMaxMark.Text) Then
                ' Non-numeric text is kept as it is; only numeric text is rounded to two decimals.
                Mark = IIf(IsNumeric(Mark), getTwoDecimals(CDec(Mark)), Mark)
                .Rows(Rowno).Cells(4).Value = "P"
                .Rows(Rowno).Cells(4).Style.ForeColor = Color.Green
                If cboPart.Tag = gcnstPart1Id Then
                    per = Val(Mark) / Val(txtMaxMark.Text) * 100
                    per = ourRound(per)
                    .Rows(Rowno).Cells(5).Value = Mark
                    .Rows(Rowno).Cells(6).Value = per
                    setGrade(per, Rowno)
                ElseIf entryMethod = "M" Then
                    .Rows(Rowno).Cells(5).Value = Mark
                    setGrade(Mark, Rowno)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Checks the mark while it is typed and updates the current row's percentage and grade as the
    ''' text changes.
    ''' </summary>
    Private Sub dgvTxbx_CheckMaxMark(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim per As Decimal
            ' The MouseRightClick flag skips exactly one text change and is then reset.
            If MouseRightClick Then
                MouseRightClick = False
                Exit Sub
            End If
            ' Text equal to "P" or "A" is skipped so attendance letters are never treated as
            ' marks.
            If sender.text <> "P" AndAlso sender.text <> "A" Then
                valueChanged = True
                If sender.text = vbNullString Then
                    dgvTrialMarkEntry.CurrentRow.Cells(5).Value = Nothing
                    dgvTrialMarkEntry.CurrentRow.Cells(6).Value = Nothing
                    dgvTrialMarkEntry.CurrentRow.Cells(8).Value = Nothing
                    dgvTrialMarkEntry.CurrentRow.Cells(7).Value = Nothing
                ElseIf sender.text = "." Then
                    dgvTrialMarkEntry.CurrentRow.Cells(6).Value = Nothing
                    dgvTrialMarkEntry.CurrentRow.Cells(8).Value = Nothing
                    dgvTrialMarkEntry.CurrentRow.Cells(7).Value = Nothing
                ElseIf Val(sender.text) = 0 Then
                    per = 0
                    dgvTrialMarkEntry.CurrentRow.Cells(6).Value = per
                    setGrade(per, 0)
                ElseIf Val(sender.text) <= Val(txtMaxMark.Text) Then
                    If cboPart.Tag = gcnstPart1Id Then
                        per = Val(sender.text) / Val(txtMaxMark.Text) * 100
                        per = ourRound(per)
                        dgvTrialMarkEntry.CurrentRow.Cells(6).Value = per
                        setGrade(per, 0)
                    ElseIf entryMethod = "M" Then
                        setGrade(sender.text, 0)
                    End If
                Else
                    ' Clearing the text raises TextChanged again, and the empty-text branch then
                    ' clears columns 5–8 for the row.
                    uMsgE("Check Mark")
                    sender.text = ""
                    dgvTrialMarkEntry.CurrentRow.Cells(5).Selected = True
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboDivision" AndAlso cboDivision.SelectedValue <> Nothing Then
                initSet()
                cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkAvoidStudents_CheckedChanged(sender As Object, e As EventArgs) Handles chkAvoidStudents.CheckedChanged
        Try
            ' This prompt offers only Yes or No. Both answers end in initSet, and after Yes it
            ' runs whatever the save result was.
            If flagDelete = 1 And valueChanged Then
                Dim result As DialogResult
                result = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = System.Windows.Forms.DialogResult.Yes Then
                    btnSave.PerformClick()
                    initSet()
                ElseIf result = System.Windows.Forms.DialogResult.No Then
                    initSet()
                End If
            Else
                initSet()
            End If
            chkAvoidStudents.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPopupTeacher_Click(sender As Object, e As EventArgs) Handles btnPopupTeacher.Click
        Try
            ' popupPosition is set before SelectTeacher opens the picker. A gSelectReturnId of -1
            ' means nothing was chosen, and the teacher combo is then left unchanged.
            popupPosition = "EnteredBy"
            SelectTeacher()

            If gSelectReturnId <> -1 Then
                cboTeacher.SelectedValue = CInt(gSelectReturnId)
                cboTeacher.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub cboTeacher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTeacher.SelectedIndexChanged
        Try
            cboTeacher.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub dgvTrialMarkEntry_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTrialMarkEntry.SelectionChanged

    End Sub


#End Region

End Class
