' Handles the control events of the sub-subject tool mark entry form: the save, delete, export,
' import, refresh and close buttons, Enter-key focus chaining across the filter controls, and the
' grid events that toggle attendance, set up cell editors, paint a two-band header and offer a
' right-click paste menu. The handlers share form state: flagDelete = 1 gates work on loaded data,
' valueChanged tracks unsaved edits, colIndex is the last index of the range of columns starting
' at 5, and entryMethod "M" enables editing in that range. Save and delete each run two write
' steps inside one OleDb transaction on conSchool, committing after both and rolling back from the
' Catch. Column 4 holds the A/P attendance value, and marking a student absent locks and clears
' columns 5 through colIndex plus the four columns after them.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.IO.File
Imports System.Reflection

Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

    'excel 

    Private Sub btnPopupTeacher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopupTeacher.Click
        Try
            ' popupPosition is set before SelectTeacher runs, and gSelectReturnId of -1 means no
            ' teacher was picked, so the combo keeps its current value in that case.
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

    ''' <summary>
    ''' Outcome of the latest save, read by btnRefresh_Click after btnSave.PerformClick(), which
    ''' returns nothing itself; it is reset at the start of every save and set True only after the
    ''' transaction commits.
    ''' </summary>
    Private saveSucceeded As Boolean

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim trans As OleDbTransaction = Nothing
        Dim transFlag As Boolean = False
        ' Reset first so a True left by an earlier save cannot make a later failed save look
        ' successful to the refresh handler.
        saveSucceeded = False
        Try
            ' The checks run in order and each must pass; only the conversion check and the
            ' flagDelete check show a message from this method, so the other failed checks end the
            ' click without one here.
            If flagDelete = 1 Then
                If isValidSave() Then
                    If isValidEntry(1) Then
                        If checkMarkEntryDone(0) Then
                            If delConversionChecking() Then
                                If isAllDataEntered() Then
                                    Me.Cursor = Cursors.WaitCursor
                                    ' save and saveRefresh both receive this transaction, so their
                                    ' writes are committed together or rolled back together in the
                                    ' Catch.
                                    trans = conSchool.BeginTransaction
                                    transFlag = True
                                    save(trans)
                                    saveRefresh(trans)
                                    trans.Commit()
                                    ' transFlag is cleared straight after Commit so an exception
                                    ' raised later by saveSystemSettings or the UI steps does not
                                    ' call Rollback on a finished transaction.
                                    transFlag = False
                                    ' Set before the settings save and the message so that a
                                    ' failure in those later steps still leaves the data save
                                    ' counted as done.
                                    saveSucceeded = True
                                    saveSystemSettings()
                                    uMsgI("Saved Successfully")
                                    ' When userPowerLock is "T" the form is reinitialised after a
                                    ' successful save.
                                    If userPowerLock = "T" Then
                                        initSet()
                                    End If
                                    btnSave.Focus()
                                    ' WaitCursor is only set once every check has passed, so the
                                    ' failing-check paths need no reset; the exception path resets
                                    ' it in the Catch.
                                    Me.Cursor = Cursors.Default
                                End If
                            Else
                                uMsgE("Cannot Save; Sub Subject Conversion already done")
                            End If
                        End If
                    End If
                End If
            Else
                uMsgE("No data to save")
                btnView.Focus()
            End If
        Catch ex As Exception
            ' trans stays Nothing until BeginTransaction runs, so the flag both avoids a call on
            ' Nothing and avoids rolling back after Commit.
            If transFlag = True Then trans.Rollback()
            'primary key, forein key 
            Dim cnstErrMsg As String = "The changes you requested to the table were not successful because they would create duplicate values in the index, primary key, or relationship."
            ' An exact, case-sensitive match against the whole duplicate-key message turns that
            ' one error into a request to save again; any other message goes to errorTrap.
            If String.Compare(ex.Message, cnstErrMsg) = 0 Then
                uMsgE("Network failure, save again")
            Else
                errorTrap(ex.Message, "Item")
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim trans As OleDbTransaction = Nothing
        Dim transFlag As Boolean = False
        Try
            ' Unlike save, delete does not test flagDelete here; it relies on isValidDelete, the
            ' conversion check and the user's confirmation in uMsgBoxDelete.
            If isValidDelete() Then
                If delConversionChecking() Then
                    If uMsgBoxDelete(cnstFormCaption, " displayed Sub Subject Tool Mark Entry") Then
                        Me.Cursor = Cursors.WaitCursor
                        trans = conSchool.BeginTransaction
                        transFlag = True
                        ' delete and refreshOnDelete share the transaction, so neither step's
                        ' writes remain if the other throws.
                        delete(trans)
                        refreshOnDelete(trans)
                        trans.Commit()
                        transFlag = False
                        uMsgI("Deleted Succesfully")
                        Me.Cursor = Cursors.Default
                    End If
                Else
                    uMsgE("Cannot Delete; Sub Subject Conversion already done")
                End If
            End If
        Catch ex As Exception
            ' Same guard as in save: Rollback only runs while a transaction is open and not yet
            ' committed.
            If transFlag = True Then trans.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            ' A checked blank-report box exports at once, without the mark-entry check or the
            ' unsaved-change test below.
            If flagDelete = 1 Then
                'save conversion check 
                If delConversionChecking() Then
                    'export blank report
                    If chkBlankRpt.Checked Then
                        export()
                    Else
                        If checkMarkEntryDone(1) Then
                            ' getIds(Nothing) runs first so that SubSubjectTrialEntryById is read
                            ' after it in the test that follows.
                            getIds(Nothing)
                            ' Export goes ahead when the id is -1 and isValidEntry(0) returns
                            ' False, or when the id is not -1 and valueChanged is False; for
                            ' example id -1 with isValidEntry(0) True, or id 42 with valueChanged
                            ' True, asks the user to save first. And does not short-circuit, so
                            ' isValidEntry(0) is called whatever the id.
                            If SubSubjectTrialEntryById = -1 And isValidEntry(0) = False Then
                                export()
                            ElseIf SubSubjectTrialEntryById <> -1 And valueChanged = False Then
                                export()
                            Else
                                uMsgE("Save changes you have made")
                                btnSave.Focus()
                            End If

                        End If
                    End If
                Else
                    uMsgE("Cannot Export; Sub Subject Conversion already done")
                End If
            Else
                uMsgE("No data to export")
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            If flagDelete = 1 Then
                If delConversionChecking() Then
                    ' Import only runs when data is loaded, no conversion has been done and
                    ' checkMarkEntryDone(2) passes.
                    If checkMarkEntryDone(2) Then
                        Import()
                    End If
                Else
                    uMsgE("Cannot Import; Sub Subject Conversion already done")
                End If
            Else
                uMsgE("No data to import")
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' On failure the form's shared Excel application, workbook and sheet references are
            ' handed to clearExcelObjects so a failed import does not leave them held by the form.
            clearExcelObjects(appXL, wbXl, wsXl, Nothing, Missing.Value, Nothing)
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            ' The prompt is only shown when data is loaded and there are unsaved changes;
            ' otherwise the form refreshes straight away.
            If flagDelete = 1 And valueChanged Then
                ' Yes saves and then refreshes, unless the save failed with marks on screen
                ' (btnSave_Click reports its own errors). No discards the changes. Cancel leaves
                ' the form as it is.
                Dim response As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If response = Windows.Forms.DialogResult.Yes Then
                    ' PerformClick runs btnSave_Click to completion before the next line, so
                    ' saveSucceeded holds this save's outcome when it is read below.
                    btnSave.PerformClick()
                    ' Every refresh path re-reads the user's delete permission before calling
                    ' refreshForm.
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    If saveSucceeded OrElse Not isValidEntry(0) Then refreshForm()
                ElseIf response = Windows.Forms.DialogResult.No Then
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

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' A Cancel answer falls through both branches and leaves the form open with its edits.
            If flagDelete = 1 And valueChanged Then
                Dim response As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If response = Windows.Forms.DialogResult.Yes Then
                    ' Close runs after the save attempt; if the save failed, FormClosing asks again.
                    btnSave.PerformClick()
                    Me.Close()
                ElseIf response = Windows.Forms.DialogResult.No Then
                    ' Clearing valueChanged before Close records the discard so the unsaved-change
                    ' flag no longer reads True while the form closes.
                    valueChanged = False
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
            ' Also runs after Close has been called, so the cursor is reset on every path that
            ' does not throw.
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkAvoidStudents_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAvoidStudents.CheckedChanged
        Try
            If flagDelete = 1 And valueChanged Then
                ' Only Yes and No are offered here, since the checkbox has already changed; both
                ' answers end in initSet, and Yes calls it even when the save fails.
                Dim response As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If response = Windows.Forms.DialogResult.Yes Then
                    btnSave.PerformClick()
                    initSet()
                ElseIf response = Windows.Forms.DialogResult.No Then
                    initSet()
                End If
            Else
                initSet()
            End If
            ' Focus goes back to the checkbox after initSet has rebuilt the form.
            chkAvoidStudents.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            ' Enter moves focus along a fixed chain: course, division, subject, sub subject,
            ' assessment, term, trial, the avoid-students checkbox, then View.
            If e.KeyValue = Keys.Enter Then cboDivision.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then cboSubject.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then cboSubSubject.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubSubject_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSubSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then cboAssessment.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then cboTerm.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then cboTrial.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then chkAvoidStudents.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkAvoidStudents_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkAvoidStudents.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then btnView.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dtpDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpDate.KeyDown
        Try
            ' A second chain runs from the date picker to the teacher combo and then to Save.
            If e.KeyValue = Keys.Enter Then cboTeacher.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTeacher_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTeacher.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then btnSave.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvSubSubjectToolMarkEntry.KeyDown
        Try
            With dgvSubSubjectToolMarkEntry
                ' Applies only to manual entry in columns 5 through colIndex that are not listed
                ' in colGradeIndexList; Delete (key 46) clears the cell and recomputes totals, and
                ' Backspace (key 8) is marked handled.
                If .CurrentCell.ColumnIndex > 4 And .CurrentCell.ColumnIndex <= colIndex And entryMethod = "M" Then
                    If colGradeIndexList.Contains(.CurrentCell.ColumnIndex) = False Then
                        If e.KeyValue = 46 Then
                            .CurrentCell.Value = Nothing
                            calculateGrandTotal(0, True, 9999, 9999)
                        ElseIf e.KeyValue = 8 Then
                            e.Handled = True
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles dgvSubSubjectToolMarkEntry.Scroll
        Try
            ' Scrolling can leave the painted header text stale, so the top 60 pixels of the grid,
            ' the band drawn by the Paint handler, are invalidated to force a repaint.
            Dim rect As Rectangle = dgvSubSubjectToolMarkEntry.DisplayRectangle
            rect.Height = 60
            dgvSubSubjectToolMarkEntry.Invalidate(rect)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvSubSubjectToolMarkEntry.ColumnWidthChanged
        Try
            ' Resizing a column moves the header cells, so the same 60-pixel band is repainted to
            ' keep the max-mark text aligned.
            Dim rect As Rectangle = dgvSubSubjectToolMarkEntry.DisplayRectangle
            rect.Height = 60
            dgvSubSubjectToolMarkEntry.Invalidate(rect)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSubSubjectToolMarkEntry.CellContentClick
        Try
            ' Header clicks arrive with row -1 and are ignored; in a data row, a click on column
            ' colIndex + 5 resets that cell's background to white.
            If e.RowIndex <> -1 Then
                If e.ColumnIndex = colIndex + 5 Then
                    Dim subSubjectTTId As Long
                    subSubjectTTId = CLng(dgvSubSubjectToolMarkEntry.Rows(e.RowIndex).Cells(cxAdmissionNo).Value)
                    dgvSubSubjectToolMarkEntry.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.White
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvSubSubjectToolMarkEntry.CellBeginEdit
        ' CellEditFlag stays True while an editor is open and is read by the CellMouseDown
        ' handler.
        CellEditFlag = True
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSubSubjectToolMarkEntry.CellEndEdit
        CellEditFlag = False
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvSubSubjectToolMarkEntry.CellMouseDown
        If flagDelete = 1 Then
            ' Acts only on a right-click on the cell that is being edited, in manual entry mode,
            ' in columns 5 through colIndex.
            If e.RowIndex = dgvSubSubjectToolMarkEntry.CurrentCell.RowIndex And e.ColumnIndex = dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex Then
                If CellEditFlag = True Then
                    If e.Button = MouseButtons.Right Then
                        With dgvSubSubjectToolMarkEntry
                            If entryMethod = "M" Then
                                If .CurrentCell.ColumnIndex > 4 And .CurrentCell.ColumnIndex <= colIndex Then
                                    ' SendKeys sends Esc to the focused editor to cancel the edit,
                                    ' and MouseRightClick records why the edit ended.
                                    SendKeys.Send("{Esc}")
                                    MouseRightClick = True
                                End If
                            End If
                        End With
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles dgvSubSubjectToolMarkEntry.Paint
        Try
            If flagDelete = 1 Then
                Dim markIndexEndCol, gradeIndex, markIndex As Integer
                ' Starts at column 5 and walks to colIndex + 1, pairing each column with maxList
                ' entries from index 0; with colIndex 7, columns 5 to 8 show maxList(0) to
                ' maxList(3), so maxList must hold at least colIndex - 3 entries or the loop
                ' throws into errorTrap.
                markIndex = 5 'indexno column also
                gradeIndex = 0
                markIndexEndCol = colIndex + 1
                If cboPart.Tag <> Nothing Then
                    ' The max-mark row is drawn only when cboPart.Tag equals gcnstPart1Id.
                    If cboPart.Tag = gcnstPart1Id Then
                        'loop for mark column
                        While markIndex <= markIndexEndCol
                            ' Row -1 gives the column header rectangle; it is inset by one pixel
                            ' on the left, top and right and cut to the top 60 pixels, the band
                            ' that CellPainting leaves free.
                            Dim markMaxMarkCellRect As Rectangle = dgvSubSubjectToolMarkEntry.GetCellDisplayRectangle(markIndex, -1, True)
                            markMaxMarkCellRect.X = markMaxMarkCellRect.X + 1
                            markMaxMarkCellRect.Y = markMaxMarkCellRect.Y + 1
                            markMaxMarkCellRect.Width = markMaxMarkCellRect.Width - 2
                            markMaxMarkCellRect.Height = 60
                            Using topBorderPen As New Pen(SystemColors.ActiveBorder)
                                ' A line across the bottom of the 60-pixel band separates the
                                ' max-mark text from the column title painted below it.
                                e.Graphics.DrawLine(topBorderPen, _
                                markMaxMarkCellRect.X, markMaxMarkCellRect.Bottom, _
                                markMaxMarkCellRect.Right, markMaxMarkCellRect.Bottom)
                            End Using
                            Using sf As New StringFormat(), textBrush As New SolidBrush(Me.dgvSubSubjectToolMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor) ' StringFormat
                                sf.Alignment = StringAlignment.Center
                                sf.LineAlignment = StringAlignment.Center
                                e.Graphics.DrawString(maxList(gradeIndex), Me.dgvSubSubjectToolMarkEntry.ColumnHeadersDefaultCellStyle.Font, _
                                       textBrush, _
                                       markMaxMarkCellRect, sf)
                            End Using
                            gradeIndex = gradeIndex + 1
                            markIndex = markIndex + 1
                        End While
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSubSubjectToolMarkEntry.RowLeave
        Try
            ' RowLeave fires before CurrentCell moves, so CurrentCell.RowIndex is still the row
            ' being left when its default colour is restored.
            SetRowDefaultColor(dgvSubSubjectToolMarkEntry.CurrentCell.RowIndex)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSubSubjectToolMarkEntry.CellDoubleClick
        Try
            Dim i, colCount As Integer
            ' A double-click on column 4 in a data row toggles attendance; valueChanged is set
            ' even when the row has no admission number and nothing else changes.
            If e.ColumnIndex = 4 And e.RowIndex >= 0 Then
                valueChanged = True
                With dgvSubSubjectToolMarkEntry
                    i = 0
                    ' Rows without an admission number are left unchanged, which is why this
                    ' branch is empty.
                    If .CurrentRow.Cells(cxAdmissionNo).Value Is Nothing Then
                    Else
                        ' "A" becomes "P" and unlocks columns 5 through colIndex; any other value,
                        ' blank included, becomes "A".
                        If .CurrentCell.Value = "A" Then
                            .CurrentCell.Value = "P"
                            .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Green
                            colCount = 5
                            While colCount <= colIndex
                                i = i + 1
                                ' i runs from 1, so cell 4 + i is column 5 on the first pass and
                                ' colIndex on the last.
                                .CurrentRow.Cells(4 + i).ReadOnly = False
                                colCount = colCount + 1
                            End While
                        Else
                            ' Marking absent locks and empties columns 5 through colIndex and then
                            ' also empties the four columns after them; with colIndex 7 the loop
                            ' leaves i at 3, clearing cells 5 to 7 and then 8 to 11.
                            .CurrentCell.Value = "A"
                            .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Red
                            colCount = 5
                            While colCount <= colIndex
                                i = i + 1
                                .CurrentRow.Cells(4 + i).ReadOnly = True
                                .CurrentRow.Cells(4 + i).Value = Nothing
                                colCount = colCount + 1
                            End While
                            .CurrentRow.Cells(4 + i + 1).Value = Nothing
                            .CurrentRow.Cells(4 + i + 2).Value = Nothing
                            .CurrentRow.Cells(4 + i + 3).Value = Nothing
                            .CurrentRow.Cells(4 + i + 4).Value = Nothing
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSubSubjectToolMarkEntry.RowEnter
        If flagDelete = 1 Then
            ' The previously coloured row, held in ColourRow, gets its default colour back before
            ' the entered row gets the selection colour.
            SetRowDefaultColor(ColourRow)
            SetSelectionColor(e.RowIndex)
        End If
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvSubSubjectToolMarkEntry.EditingControlShowing
        Try
            ' The grid reuses one TextBox editor for every text cell, so each branch removes all
            ' five handlers before adding its own; without that, handlers would stack up on each
            ' edit.
            If dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex = 4 Then
                ' CType throws if the editor is not a TextBox, and that exception ends in
                ' errorTrap.
                Dim markTextbox As TextBox = CType(e.Control, TextBox)
                Dim txt As TextBox = CType(e.Control, TextBox)
                RemoveHandler markTextbox.DoubleClick, AddressOf dgvTxbx_Alphabet
                RemoveHandler markTextbox.KeyDown, AddressOf dgvTxbx_AllowKeys
                RemoveHandler txt.KeyPress, AddressOf dgvTxbx_Decimal
                RemoveHandler txt.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                RemoveHandler txt.Leave, AddressOf dgvTxbx_CheckDot
                ' The attendance editor is read-only with one character; the value changes through
                ' double-click, handled by dgvTxbx_Alphabet, and keys pass through
                ' dgvTxbx_AllowKeys.
                markTextbox.MaxLength = 1
                markTextbox.ReadOnly = True
                AddHandler markTextbox.DoubleClick, AddressOf dgvTxbx_Alphabet
                AddHandler markTextbox.KeyDown, AddressOf dgvTxbx_AllowKeys
            Else
                If (dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex > 4 Or dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex <= colIndex) And _
                entryMethod = "M" Then
                    ' In manual entry mode the editor takes decimal key filtering, a max-mark
                    ' check on each text change, a check on leaving, and a six-character limit.
                    Dim markTextbox As TextBox = CType(e.Control, TextBox)
                    Dim txt As TextBox = CType(e.Control, TextBox)
                    RemoveHandler markTextbox.DoubleClick, AddressOf dgvTxbx_Alphabet
                    RemoveHandler markTextbox.KeyDown, AddressOf dgvTxbx_AllowKeys
                    RemoveHandler txt.KeyPress, AddressOf dgvTxbx_Decimal
                    RemoveHandler txt.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                    RemoveHandler txt.Leave, AddressOf dgvTxbx_CheckDot
                    txt.ReadOnly = False
                    AddHandler txt.KeyPress, AddressOf dgvTxbx_Decimal
                    AddHandler txt.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                    AddHandler txt.Leave, AddressOf dgvTxbx_CheckDot
                    txt.MaxLength = 6
                Else
                    ' The editor reused from the attendance column is freed of its settings.
                    Dim editTextbox As TextBox = TryCast(e.Control, TextBox)
                    If editTextbox IsNot Nothing Then
                        RemoveHandler editTextbox.DoubleClick, AddressOf dgvTxbx_Alphabet
                        RemoveHandler editTextbox.KeyDown, AddressOf dgvTxbx_AllowKeys
                        editTextbox.ReadOnly = False
                        ' MaxLength comes back from the cell's MaxInputLength, undoing the
                        ' one-character limit set for attendance.
                        editTextbox.MaxLength = CType(dgvSubSubjectToolMarkEntry.CurrentCell, DataGridViewTextBoxCell).MaxInputLength
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvSubSubjectToolMarkEntry.CellPainting
        Try
            'For columnheader scrolling problem
            If e.RowIndex = -1 And e.ColumnIndex > -1 Then
                Dim rect As New Rectangle
                rect = e.CellBounds
                ' Header cells are painted into the second 60-pixel band of their bounds, leaving
                ' the top band for the max marks drawn in Paint; with a header 120 pixels high,
                ' the title occupies pixels 60 to 120.
                rect.Y = rect.Y + 60
                rect.Height = 60
                e.PaintBackground(rect, True)
                e.PaintContent(rect)
                ' Handled stops the grid's default header painting from drawing over the two
                ' bands.
                e.Handled = True
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvSubSubjectToolMarkEntry_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvSubSubjectToolMarkEntry.CellMouseUp
        ' PasteRow and PasteCol are cleared on every mouse-up and set again only when the paste
        ' menu is attached below.
        PasteRow = 0
        PasteCol = 0
        With dgvSubSubjectToolMarkEntry
            If e.RowIndex >= 0 Then
                ' Rows whose admission number is Nothing or 0 hide any open menu and exit, so the
                ' paste menu never opens on them.
                If .Rows(e.RowIndex).Cells(cxAdmissionNo).Value IsNot Nothing Then
                    If .Rows(e.RowIndex).Cells(cxAdmissionNo).Value = 0 Then
                        If .ContextMenuStrip IsNot Nothing Then
                            .ContextMenuStrip.Hide()
                        End If
                        Exit Sub
                    End If
                Else
                    If .ContextMenuStrip IsNot Nothing Then
                        .ContextMenuStrip.Hide()
                    End If
                    Exit Sub
                End If
                ' The paste menu is limited to Part 1 and to columns 5 through colIndex.
                If CBool(cboPart.Tag = gcnstPart1Id And (e.ColumnIndex > 4 And e.ColumnIndex <= colIndex)) Then
                    If e.Button = MouseButtons.Right Then
                        If .SelectedCells.Count > 0 Then
                            ' Only a right-click on the current cell attaches ContextMenuStrip1
                            ' and records its row and column as the paste target.
                            If .CurrentCell.RowIndex = e.RowIndex And .CurrentCell.ColumnIndex = e.ColumnIndex Then
                                PasteRow = e.RowIndex
                                PasteCol = e.ColumnIndex
                                .ContextMenuStrip = ContextMenuStrip1
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            ' Every other mouse-up hides the menu if one is attached, but leaves it assigned to
            ' the grid.
            If .ContextMenuStrip IsNot Nothing Then
                .ContextMenuStrip.Hide()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Double-click handler attached to the attendance editor; it applies the same toggle as the
    ''' cell double-click, but writes through the open editor's Text so the editor does not
    ''' overwrite the new value when the edit ends.
    ''' </summary>
    Private Sub dgvTxbx_Alphabet(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cellvalue As String
        valueChanged = True
        With dgvSubSubjectToolMarkEntry
            If .CurrentRow.Cells(cxAdmissionNo).Value Is Nothing Then
            Else
                Dim i, colCount As Integer
                i = 0
                ' The test reads the cell's stored value, not the editor text, so the toggle is
                ' decided by the value as it was before the edit began.
                cellvalue = CStr(.CurrentCell.Value)
                If cellvalue = "A" Then
                    ' sender is typed Object, so setting Text here is a late-bound call on the
                    ' editor TextBox.
                    sender.Text = "P"
                    .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Green
                    colCount = 5
                    While colCount <= colIndex
                        i = i + 1
                        .CurrentRow.Cells(4 + i).ReadOnly = False
                        colCount = colCount + 1
                    End While
                Else
                    ' As in the cell double-click, absence locks and empties columns 5 through
                    ' colIndex and the four after them, then colours the attendance cell red.
                    sender.Text = "A"
                    colCount = 5
                    While colCount <= colIndex
                        i = i + 1
                        .CurrentRow.Cells(4 + i).ReadOnly = True
                        .CurrentRow.Cells(4 + i).Value = Nothing
                        colCount = colCount + 1
                    End While
                    .CurrentRow.Cells(4 + i + 1).Value = Nothing
                    .CurrentRow.Cells(4 + i + 2).Value = Nothing
                    .CurrentRow.Cells(4 + i + 3).Value = Nothing
                    .CurrentRow.Cells(4 + i + 4).Value = Nothing
                    .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Red
                End If
            End If
        End With
    End Sub

End Class
