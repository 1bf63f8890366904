' Handles the edit-time events of the tool mark entry form: a chain of filter combos (subject,
' option, assessment, term, trial), the mark grid and the save, delete and refresh buttons. Each
' combo handler acts only when its own combo has focus, resets the form through initSet and then
' looks up the next level. The grid's editing control gets handlers chosen by column: column 4
' toggles a row between "P" and "A", mark columns take decimal input checked against a maximum,
' and combo cells recompute a grade. Columns 5 to colIndex hold marks, and the four cells after
' colIndex hold derived values that are cleared when a row turns "A". Save and delete run their
' steps inside one OleDb transaction on conSchool, roll back on an exception and then notify other
' forms through MainMenu.notify.
#Region "Imports"
Imports System.Data.OleDb

#End Region

Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            ' Reacts only when the user has focus on this combo, so values set from code while the
            ' lists load do not start the cascade again.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSubject" Then
                If cboSubject.SelectedValue <> Nothing Then
                    ' Unlike the lower levels, a subject change first refills the option list,
                    ' then resets, clears the max mark and looks up assessments.
                    fillOptionSubject()
                    initSet()
                    uTxtClear(txtMaxMark)
                    existAssessmentId()
                    ' Delete availability is checked again from the permission rules for this form
                    ' caption after every filter change.
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboSubject.Focus()
                End If
            End If
        Catch ex As Exception
            ' Every handler in this file reports a caught exception through errorTrap with the
            ' same "Item" tag instead of letting it reach the form.
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboOption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOption.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboOption" Then
                If cboOption.SelectedValue <> Nothing Then
                    ' An option change only resets the form and leaves the max mark and the lower
                    ' combos as they are.
                    initSet()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboOption.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessment" Then
                If cboAssessment.SelectedValue <> Nothing Then
                    initSet()
                    uTxtClear(txtMaxMark)
                    ' Assessment, term and trial form a chain: each level clears the max mark and
                    ' looks up the level below it (existTerm, then existTrial).
                    existTerm()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboAssessment.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" Then
                If cboTerm.SelectedValue <> Nothing Then
                    initSet()
                    uTxtClear(txtMaxMark)
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    existTrial()
                    cboTerm.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTrial" Then
                If cboTrial.SelectedValue <> Nothing Then
                    ' The trial is the last level, so the max mark is loaded here, before initSet
                    ' runs.
                    getMaxMark()
                    initSet()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboTrial.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPopupTeacher_Click(sender As Object, e As EventArgs) Handles btnPopupTeacher.Click
        Try
            ' popupPosition is set before the popup opens; gSelectReturnId stays -1 when nothing
            ' was picked, and then the combo is left unchanged.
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

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                ' Old rows are removed and statusTool is set back to 0 before viewDetails refills
                ' the grid, so no rows from the last view remain.
                dgvToolMarkEntry.Rows.Clear()
                statusTool = 0
                viewDetails(Nothing)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntry_SelectionChanged(sender As Object, e As EventArgs) Handles dgvToolMarkEntry.SelectionChanged
    End Sub

    Private Sub dgvTrialMarkEntry_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvToolMarkEntry.RowLeave
        Try
            ' Restores the normal colour of the row being left, found by the current cell's row
            ' index.
            SetRowDefaultColor(dgvToolMarkEntry.CurrentCell.RowIndex) 'need to be careful as no of trial columns may vary
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntry_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvToolMarkEntry.CellDoubleClick
        Try
            ' Column 4 holds the attendance flag. A double-click on a data row flips it between
            ' "A" and "P".
            If e.ColumnIndex = 4 And e.RowIndex >= 0 Then
                valueChanged = True
                With dgvToolMarkEntry
                    Dim iCtr As Integer = 0
                    ' Rows with no value in cell 2 are left alone.
                    If .CurrentRow.Cells(2).Value IsNot Nothing Then
                        ' Turning "A" into "P" makes mark cells 5 to colIndex editable again. Any
                        ' other value, empty included, becomes "A".
                        If .CurrentCell.Value = "A" Then
                            .CurrentCell.Value = "P"
                            .CurrentRow.Cells(4).Style.ForeColor = Color.Green
                            ' iCtr counts from 1, so cell 4 + iCtr walks columns 5 through
                            ' colIndex.
                            For index = 5 To colIndex
                                iCtr += 1
                                .CurrentRow.Cells(4 + iCtr).ReadOnly = False
                            Next
                        Else
                            .CurrentCell.Value = "A"
                            .CurrentRow.Cells(4).Style.ForeColor = Color.Red
                            For index = 5 To colIndex
                                iCtr += 1
                                .CurrentRow.Cells(4 + iCtr).ReadOnly = True
                                .CurrentRow.Cells(4 + iCtr).Value = Nothing
                            Next
                            ' After the loop 4 + iCtr equals colIndex, so these four lines clear
                            ' colIndex+1 to colIndex+4. For example, with colIndex 7 the loop
                            ' clears 5 to 7 and then 8 to 11.
                            .CurrentRow.Cells(4 + iCtr + 1).Value = Nothing
                            .CurrentRow.Cells(4 + iCtr + 2).Value = Nothing
                            .CurrentRow.Cells(4 + iCtr + 3).Value = Nothing
                            .CurrentRow.Cells(4 + iCtr + 4).Value = Nothing
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntry_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvToolMarkEntry.EditingControlShowing
        Dim dd As ComboBox
        Dim tb As TextBox
        Dim tb1 As TextBox
        Dim dr() As DataRow
        Try
            ' The grid reuses one editing control for many cells, so every handler is removed
            ' before the right ones are added. Without this, handlers would pile up and run many
            ' times per key.
            If dgvToolMarkEntry.CurrentCell.ColumnIndex = 4 Then
                tb = e.Control
                tb1 = e.Control
                RemoveHandler tb.DoubleClick, AddressOf dgvTxbx_Alphabet
                RemoveHandler tb.KeyDown, AddressOf dgvTxbx_AllowKeys
                RemoveHandler tb1.KeyPress, AddressOf dgvTxbx_Decimal
                RemoveHandler tb1.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                RemoveHandler tb1.Leave, AddressOf dgvTxbx_CheckDot
                ' The attendance text box is read-only with room for one character, so its value
                ' changes only through the double-click and P/A key handlers.
                tb.MaxLength = 1
                tb.ReadOnly = True
                AddHandler tb.DoubleClick, AddressOf dgvTxbx_Alphabet
                AddHandler tb.KeyDown, AddressOf dgvTxbx_AllowKeys
            ElseIf (dgvToolMarkEntry.CurrentCell.ColumnIndex > 4 Or dgvToolMarkEntry.CurrentCell.ColumnIndex <= colIndex) And entryMethod = "M" Then
                tb = e.Control
                tb1 = e.Control
                RemoveHandler tb.DoubleClick, AddressOf dgvTxbx_Alphabet
                RemoveHandler tb.KeyDown, AddressOf dgvTxbx_AllowKeys
                RemoveHandler tb1.KeyPress, AddressOf dgvTxbx_Decimal
                RemoveHandler tb1.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                RemoveHandler tb1.Leave, AddressOf dgvTxbx_CheckDot
                ' dtcolCount lists the column indexes that may be edited. A cell is writable only
                ' if its index is in that table. When the table is empty, every cell here is
                ' writable.
                If dtcolCount.Rows.Count > 0 Then
                    dr = dtcolCount.Select("colIndex=" & dgvToolMarkEntry.CurrentCell.ColumnIndex)
                    If dr.Count > 0 Then
                        tb1.ReadOnly = False
                    Else
                        tb1.ReadOnly = True
                    End If
                Else
                    tb1.ReadOnly = False
                End If
                AddHandler tb1.KeyPress, AddressOf dgvTxbx_Decimal
                AddHandler tb1.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                AddHandler tb1.Leave, AddressOf dgvTxbx_CheckDot
                ' Six characters leave room for a value such as "100.00".
                tb1.MaxLength = 6
            Else
                ' In any other column, a combo editor is switched to drop-down-list style and
                ' wired to recompute the row's grade each time its selection changes.
                If TypeOf e.Control Is ComboBox Then
                    dd = New ComboBox
                    dd = e.Control
                    dd.Name = "Grade"
                    dd.DropDownStyle = ComboBoxStyle.DropDownList
                    RemoveHandler dd.SelectedIndexChanged, AddressOf EditingComboTax_SelectedIndexChanged
                    dd.DropDownStyle = ComboBoxStyle.DropDownList
                    AddHandler dd.SelectedIndexChanged, AddressOf EditingComboTax_SelectedIndexChanged
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Averages grade points over columns 5 to colIndex and writes the matching grade to colIndex+3
    ''' (id) and colIndex+4 (name). The current cell is skipped, and tot carries in its new points
    ''' from the caller. countFlag counts every column, the current one included.
    ''' </summary>
    Private Sub CalculateGrade(Optional tot As Integer = 0, Optional countFlag As Integer = 0)
        Dim dt1 As DataTable
        Dim dd As ComboBox
        Dim c As DataGridViewComboBoxCell
        Dim grandTotalGrade As Integer
        Dim oRow() As DataRow
        Dim grandTotal As Decimal
        dd = New ComboBox
        c = New DataGridViewComboBoxCell
        ' The lookups below read the field dt, which the caller has just filled from getGrade; dt1
        ' is not read after this line.
        dt1 = getGrade(Nothing)
        With dgvToolMarkEntry
            For iCtr = 5 To colIndex
                If iCtr = .CurrentCell.ColumnIndex Then
                Else
                    grandTotalGrade = CType(CType(.CurrentRow.Cells(iCtr), DataGridViewComboBoxCell).Value, Integer)
                    ' -99999 marks a cell with no grade, and such a cell adds no points. It is
                    ' still counted in countFlag.
                    If grandTotalGrade <> -99999 Then
                        oRow = dt.Select("GradeId=" + CStr(grandTotalGrade))
                        If oRow.Count > 0 Then
                            tot = tot + oRow(0)("GradePoint")
                        End If
                    End If
                End If
                countFlag += 1
            Next
            If tot <> 0 Then
                ' The average is rounded up to the next whole point. For example, tot 7 over 3
                ' columns gives 2.33, which becomes 3, while 6 over 3 stays 2. A result of exactly
                ' 0 becomes 1.
                grandTotal = tot / countFlag
                If grandTotal = 0 Or grandTotal - Int(grandTotal) > 0 Then
                    grandTotal = Int(grandTotal) + 1
                End If
                ' The rounded average must equal some GradePoint exactly. If none matches, the two
                ' result cells keep their old values.
                oRow = dt.Select("GradePoint=" + CStr(grandTotal))
                If oRow.Count > 0 Then
                    .CurrentRow.Cells(colIndex + 3).Value = oRow(0)("GradeId")
                    .CurrentRow.Cells(colIndex + 4).Value = oRow(0)("GradeName")
                End If
            Else
                ' When no points were found, both result cells are cleared rather than left
                ' showing an old grade.
                .CurrentRow.Cells(colIndex + 3).Value = Nothing
                .CurrentRow.Cells(colIndex + 4).Value = Nothing
            End If
        End With
    End Sub

    Private Sub EditingComboTax_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim total As Integer = 0
        Dim countFlag As Integer = 0

        With dgvToolMarkEntry
            If Not IsNothing(CType(sender, ComboBox).SelectedValue) Then
                dt = getGrade(Nothing)
                ' A DataRowView value occurs while the combo is still binding its list, and then
                ' no recalculation is done.
                If TypeOf CType(sender, ComboBox).SelectedValue Is DataRowView = False Then
                    If Not CType(sender, ComboBox).SelectedValue = -99999 Then
                        Dim ds As DataRow() = dt.Select("GradeId=" & CType(sender, ComboBox).SelectedValue)
                        If ds.Count > 0 Then
                            total += ds(0)("GradePoint")
                        End If
                    End If
                    ' The new selection's points go in as the starting total, so CalculateGrade
                    ' can skip the current cell, whose committed value is still the old one.
                    CalculateGrade(total, countFlag)
                    valueChanged = True
                End If
            End If
        End With
    End Sub

    Private Sub dgvTxbx_Alphabet(sender As Object, e As EventArgs)
        valueChanged = True
        With dgvToolMarkEntry
            ' Same P/A toggle as the double-click handler, but it writes to the editing text box
            ' and decides from the cell's committed value.
            If .CurrentRow.Cells(2).Value IsNot Nothing Then 'mmToolEntryId
                Dim tmp As String = .CurrentCell.Value
                Dim iCtr As Integer = 0
                If tmp = "A" Then
                    sender.Text = "P"
                    .CurrentRow.Cells(4).Style.ForeColor = Color.Green
                    For index = 5 To colIndex
                        iCtr += 1
                        .CurrentRow.Cells(4 + iCtr).ReadOnly = False
                    Next
                Else
                    ' As with the double-click handler, the mark cells are locked and cleared,
                    ' along with the four result cells after colIndex.
                    sender.Text = "A"
                    For index = 5 To colIndex
                        iCtr += 1
                        .CurrentRow.Cells(4 + iCtr).ReadOnly = True
                        .CurrentRow.Cells(4 + iCtr).Value = Nothing
                    Next
                    .CurrentRow.Cells(4 + iCtr + 1).Value = Nothing
                    .CurrentRow.Cells(4 + iCtr + 2).Value = Nothing
                    .CurrentRow.Cells(4 + iCtr + 3).Value = Nothing
                    .CurrentRow.Cells(4 + iCtr + 4).Value = Nothing
                    .CurrentRow.Cells(4).Style.ForeColor = Color.Red
                End If
            End If
        End With
    End Sub

    Private Sub dgvTxbx_CheckDot(sender As Object, e As EventArgs)
        Try
            ' A lone "." left in a mark cell is cleared when the editor loses focus, so no bare
            ' dot is kept as a mark.
            If sender.text = "." Then
                dgvToolMarkEntry.CurrentCell.Value = Nothing
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTxbx_AllowKeys(sender As Object, e As KeyEventArgs)
        Try
            ' valueChanged is set for any key press, even keys other than P and A, which change
            ' nothing else.
            valueChanged = True
            With dgvToolMarkEntry
                Dim iCtr As Integer = 0
                If e.KeyValue = Keys.P Then
                    sender.text = "P"
                    .CurrentRow.Cells(4).Style.ForeColor = Color.Green
                    For index = 5 To colIndex
                        iCtr += 1
                        .CurrentRow.Cells(4 + iCtr).ReadOnly = False
                    Next
                ElseIf e.KeyValue = Keys.A Then
                    sender.text = "A"
                    For index = 5 To colIndex
                        iCtr += 1
                        .CurrentRow.Cells(4 + iCtr).ReadOnly = True
                        .CurrentRow.Cells(4 + iCtr).Value = Nothing
                    Next
                    ' The four result cells after colIndex are cleared, as in the other two
                    ' toggles.
                    .CurrentRow.Cells(4 + iCtr + 1).Value = Nothing
                    .CurrentRow.Cells(4 + iCtr + 2).Value = Nothing
                    .CurrentRow.Cells(4 + iCtr + 3).Value = Nothing
                    .CurrentRow.Cells(4 + iCtr + 4).Value = Nothing
                    .CurrentRow.Cells(4).Style.ForeColor = Color.Red
                End If
            End With
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTxbx_CheckMaxMark(sender As Object, e As EventArgs)
        Try
            ' MouseRightClick is a one-shot flag. The next text change after it clears the text
            ' and resets the flag.
            If MouseRightClick = True Then
                MouseRightClick = False
                sender.text = ""
                Exit Sub
            End If
            ' The attendance letters pass through without checks, because this handler can stay
            ' attached to the reused editing control.
            If sender.text <> "P" AndAlso sender.text <> "A" Then
                If sender.text <> "" And sender.text <> "." Then
                    valueChanged = True
                    ' findGrandMarks checks the typed value for this row and column. On failure
                    ' the text is cleared and the cell is selected again for re-entry.
                    If findGrandMarks(sender.text, dgvToolMarkEntry.CurrentCell.RowIndex, dgvToolMarkEntry.CurrentCell.ColumnIndex) = False Then
                        uMsgE("Check Mark")
                        sender.text = Nothing
                        dgvToolMarkEntry.CurrentRow.Cells(dgvToolMarkEntry.CurrentCell.ColumnIndex).Selected = True
                    End If
                Else
                    ' An empty or lone-dot entry clears the two cells to its right only when the
                    ' part is not part 1 and entryMethod is "M". The grand total is recalculated
                    ' in both cases.
                    If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                        dgvToolMarkEntry.CurrentRow.Cells(dgvToolMarkEntry.CurrentCell.ColumnIndex + 1).Value = Nothing
                        dgvToolMarkEntry.CurrentRow.Cells(dgvToolMarkEntry.CurrentCell.ColumnIndex + 2).Value = Nothing
                    End If
                    calculateGrandTotal(0, True, 9999, 9999)
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTxbx_Decimal(sender As Object, e As KeyPressEventArgs)
        ' Key filtering is passed to the shared decimalTextBox helper with a value of 2.
        decimalTextBox(sender, False, e, 2, False)
    End Sub

    ''' <summary>
    ''' Set to False when each save starts and to True only after the transaction commits.
    ''' </summary>
    Private saveSucceeded As Boolean

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim thisTransaction As OleDbTransaction
        Dim beginTrans As Boolean = False
        Dim msg As String
        saveSucceeded = False
        Try
            ' flagDelete = 1 shows that data is loaded. Validation, completeness, entry-done and
            ' conversion checks must then all pass before anything is written.
            If flagDelete = 1 Then
                If isValidSave() = True Then
                    If isValidEntry(1) Then
                        If isAllDataEntered() = True Then
                            If checkMarkEntryDone(0) = True Then
                                If delConversionChecking() = True Then
                                    Me.Cursor = Cursors.WaitCursor
                                    ' The save, the conversion delete and the save refresh share
                                    ' one transaction, so either all of them commit or all of them
                                    ' roll back.
                                    thisTransaction = conSchool.BeginTransaction 'begin the transaction
                                    beginTrans = True
                                    save(thisTransaction) 'save the tool entry information
                                    deleteConversion(thisTransaction)
                                    saveRefresh(thisTransaction) 'to support save refresh
                                    thisTransaction.Commit() 'commit changes
                                    ' beginTrans is cleared right after the commit, so an
                                    ' exception in the steps that follow does not try to roll back
                                    ' a committed transaction.
                                    beginTrans = False
                                    saveSucceeded = True
                                    ' System settings and the notices to other forms come after
                                    ' the commit and are not part of the transaction.
                                    saveSystemSettings()
                                    MainMenu.notify("<TRIALMARKENTRY>", "", "", "")
                                    MainMenu.notify("<ASSESSMENTMERGE>", "", "", "")
                                    MainMenu.notify("<CRITERIAMARKENTRY>", "", "", "")
                                    uMsgI("Saved Successfully")
                                    ' The form is reset after saving only when userPowerLock is
                                    ' "T".
                                    If userPowerLock = "T" Then
                                        initSet()
                                    End If
                                    btnSave.Focus()
                                    Me.Cursor = Cursors.Default
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                uMsgE("No data to save")
                btnView.Focus()
            End If
        Catch ex As Exception
            If beginTrans = True Then
                thisTransaction.Rollback()
            End If
            ' An exception whose message is exactly this duplicate-key text is shown as a network
            ' failure asking to save again. Any other exception goes to errorTrap.
            msg = "The changes you requested to the table were not successful because they would create duplicate values in the index, primary key, or relationship."
            If String.Compare(ex.Message, msg) = 0 Then
                uMsgE("Network failure, save again")
            Else
                errorTrap(ex.Message, "Item")
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim beginTrans As Boolean = False
        Dim thisTransaction As OleDbTransaction
        Try
            ' Deleting needs a valid delete, the user's confirmation and a passed conversion check
            ' before the transaction starts.
            If isValidDelete() = True Then
                If uMsgBoxDelete(cnstFormCaption, " displayed Tool Mark Entry") = True Then
                    If delConversionChecking() = True Then
                        Me.Cursor = Cursors.WaitCursor
                        thisTransaction = conSchool.BeginTransaction 'begin the transaction
                        beginTrans = True
                        Me.delete(thisTransaction)
                        deleteConversion(thisTransaction)
                        ' refreshOnDelete runs inside the same transaction as the delete, so a
                        ' failure there also undoes the delete.
                        refreshOnDelete(thisTransaction) 'indirect delete process has to be done on refresh
                        thisTransaction.Commit() 'commit changes
                        beginTrans = False
                        ' Only two forms are notified here, and the assessment merge notice sent
                        ' after a save is not sent.
                        MainMenu.notify("<TRIALMARKENTRY>", "", "", "")
                        MainMenu.notify("<CRITERIAMARKENTRY>", "", "", "")
                        uMsgI("Deleted Succesfully")
                        Me.Cursor = Cursors.Default
                    End If
                End If
            End If
        Catch ex As Exception
            If beginTrans = True Then
                thisTransaction.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Dim dr As DialogResult
        Try
            ' The save prompt appears only when data is loaded and something was edited. Cancel
            ' leaves the form as it is.
            If flagDelete = 1 And valueChanged = True Then
                dr = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If dr = Windows.Forms.DialogResult.Yes Then
                    ' Yes runs the save handler and then refreshes even if saveSucceeded stayed
                    ' False.
                    btnSave.PerformClick()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    refreshForm()
                ElseIf dr = Windows.Forms.DialogResult.No Then
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    refreshForm()
                End If
            Else
                btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                refreshForm()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
