' Handles the criteria mark entry form's grid and control events. It checks typed marks against a
' maximum, clears dependent cells and recalculates totals. It runs delete and save inside one
' OleDb transaction on conSchool and then notifies other forms through MainMenu.notify. Enter
' moves focus along the selection controls, and the form prompts to save before closing. Several
' fields are shared between handlers: flagDelete = 1 marks a loaded grid, valueChanged records
' unsaved edits, and CellEditFlag and MouseRightClick carry a right-click from CellMouseDown to
' the text check. saveSucceeded carries the save result to FormClosing.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Variable Summary"
    ''' <summary>
    ''' Reset to False at the start of every save click and set True only after the commit, so
    ''' FormClosing can read the outcome right after PerformClick returns.
    ''' </summary>
    Private saveSucceeded As Boolean

#End Region

#Region "Controls"
#End Region

#Region "Validate Grid"
    ''' <summary>
    ''' Has no Handles clause, so it runs only where it is attached to a text-bearing control;
    ''' sender is late-bound and read through its text property. Non-empty text is converted to
    ''' Decimal and passed with the current row and column to findGrandMarks. A rejected mark is
    ''' wiped. Empty text, or a lone ".", clears the dependent cells instead and recomputes the
    ''' totals.
    ''' </summary>
    Private Sub dgvTxbx_CheckMaxMark(sender As Object, e As EventArgs)
        Try
            ' MouseRightClick is set by CellMouseDown when a right click lands on the cell being
            ' edited in method "M". Resetting it here limits the wipe to the next text change.
            If MouseRightClick Then
                MouseRightClick = False
                sender.text = ""
            Else
                ' A lone "." is let through unchecked, so the user can begin typing a value such
                ' as ".5" without the Decimal conversion failing midway.
                If sender.text <> "" And sender.text <> "." Then
                    valueChanged = True
                    ' Implicit String-to-Decimal conversion. Text that isn't numeric, such as
                    ' "1a", throws and ends up in errorTrap rather than in findGrandMarks.
                    Dim getMark As Decimal = sender.text

                    'continues checking for Max-Mark from here
                    Dim result As Boolean = findGrandMarks(getMark, dgvCriteriaMarkEntry.CurrentRow.Index, dgvCriteriaMarkEntry.CurrentCell.ColumnIndex)

                    ' findGrandMarks returning False means the mark is not accepted for this row
                    ' and column, so the text is cleared and the user is told to check it.
                    If result = False Then
                        uMsgE("Check Mark")
                        sender.text = Nothing
                        ' Reselects the cell so the user stays on the entry that was just
                        ' rejected.
                        dgvCriteriaMarkEntry.CurrentRow.Cells(dgvCriteriaMarkEntry.CurrentCell.ColumnIndex).Selected = True
                    End If
                Else
                    'only for method "M" and NOT "Part_1"
                    If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                        ' When the mark is blanked, the two cells immediately to the right of the
                        ' mark column are emptied too, so they don't keep values tied to a mark
                        ' that no longer exists.
                        dgvCriteriaMarkEntry.CurrentRow.Cells(dgvCriteriaMarkEntry.CurrentCell.ColumnIndex + 1).Value = Nothing
                        dgvCriteriaMarkEntry.CurrentRow.Cells(dgvCriteriaMarkEntry.CurrentCell.ColumnIndex + 2).Value = Nothing
                    End If

                    ' Totals are recomputed after clearing so the row's subtotal and grand total
                    ' no longer count the removed mark.
                    calculateSubTotal(0, True, 9999, 9999)
                    calculateGrandTotal(0, True, 9999, 9999)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Description"
    ''' <summary>
    ''' Opens the description dialog for a pupil when the description column, at colIndex + 5, is
    ''' clicked. The existing text is looked up in htdesList by admission number, and the cell
    ''' colour is refreshed after the dialog closes.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCriteriaMarkEntry.CellContentClick
        Try
            ' A RowIndex of -1 is the header row, which has no pupil behind it.
            If e.RowIndex <> -1 Then
                Dim description As String = String.Empty
                If e.ColumnIndex = colIndex + 5 Then
                    ' The admission number read from the cxAdmissionNo cell is the key used both
                    ' for htdesList and for the dialog.
                    Dim admissionNo As Long = dgvCriteriaMarkEntry.Rows(e.RowIndex).Cells(cxAdmissionNo).Value
                    If htdesList.ContainsKey(admissionNo) Then
                        description = htdesList(admissionNo)
                    End If
                    frmTrialMarkEntryDescription.des = description
                    frmTrialMarkEntryDescription.admissionNo = admissionNo
                    frmTrialMarkEntryDescription.FromForm = "frmCriteriaMarkEntry"
                    ' ShowDialog blocks until the dialog closes, so the colour check below sees
                    ' htdesList as it stands after the user's edit.
                    frmTrialMarkEntryDescription.ShowDialog()
                    frmTrialMarkEntryDescription.BringToFront()

                    ' The cell is shaded purple when htdesList holds an entry for this admission
                    ' number and white otherwise, so pupils with a description stand out.
                    If htdesList.Contains(admissionNo) Then
                        dgvCriteriaMarkEntry.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.FromArgb(185, 173, 220)
                    Else
                        dgvCriteriaMarkEntry.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.White
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Delete Column"
    ''' <summary>
    ''' Delete clears a mark cell outside edit mode. This applies only to method "M", to editable
    ''' columns after the first four fixed ones and up to colIndex.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvCriteriaMarkEntry.KeyDown
        Try
            'for deletion of column value
            With dgvCriteriaMarkEntry
                'only simple-Existing
                If .CurrentCell.ColumnIndex > 3 And .CurrentCell.ColumnIndex <= colIndex And entryMethod = "M" Then
                    If editColIndexList.Contains(.CurrentCell.ColumnIndex) Then
                        ' Delete empties the cell; Backspace is marked handled so the grid does
                        ' nothing with it.
                        If e.KeyValue = Keys.Delete Then
                            'does the column allow only Float-Type value
                            If dtcolCount.Rows.Count > 0 Then
                                ' With rows in dtcolCount, a cell is cleared only when a row's
                                ' colIndex equals the current column. Each matching row repeats
                                ' the clear and the total recalculation.
                                For i As Integer = 0 To dtcolCount.Rows.Count - 1
                                    'If id matches then make the current cell to blank
                                    If dtcolCount.Rows(i)("colIndex") = .CurrentCell.ColumnIndex Then
                                        .CurrentCell.Value = Nothing
                                        'only for method "M" and NOT "Part_1"
                                        If cboPart.Tag <> gcnstPart1Id Then
                                            ' Outside Part 1 the two cells right of the mark are
                                            ' emptied along with it, as in the text check.
                                            .CurrentRow.Cells(.CurrentCell.ColumnIndex + 1).Value = Nothing
                                            .CurrentRow.Cells(.CurrentCell.ColumnIndex + 2).Value = Nothing
                                        End If
                                        calculateSubTotal(0, True, 9999, 9999)
                                        calculateGrandTotal(0, True, 9999, 9999)
                                    End If
                                Next
                            Else
                                ' With no rows in dtcolCount, any eligible column is cleared
                                ' without the lookup.
                                .CurrentCell.Value = Nothing
                                'only for method "M" and NOT "Part_1"
                                If cboPart.Tag <> gcnstPart1Id Then
                                    .CurrentRow.Cells(.CurrentCell.ColumnIndex + 1).Value = Nothing
                                    .CurrentRow.Cells(.CurrentCell.ColumnIndex + 2).Value = Nothing
                                End If
                                calculateSubTotal(0, True, 9999, 9999)
                                calculateGrandTotal(0, True, 9999, 9999)
                            End If
                        ElseIf e.KeyValue = Keys.Back Then
                            e.Handled = True
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Delete"
    ''' <summary>
    ''' Deletes the displayed entry after isValidDelete, the user's confirmation and
    ''' delConversionChecking all pass. delete, deleteConversion and refreshOnDelete share one
    ''' transaction, so either all of their work is committed or it is rolled back together.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim tr As OleDbTransaction
        Dim Tr_Begin As Boolean = False
        Try
            If isValidDelete() Then
                If uMsgBoxDelete(cnstFormCaption, " displayed Criteria Mark Entry") Then
                    If Not delConversionChecking() Then
                        ' Leaves before the cursor changes or a transaction opens, so nothing
                        ' needs undoing.
                        Exit Sub
                    End If
                    Me.Cursor = Cursors.WaitCursor
                    ''--------------------------------------------
                    ''Begin Transaction
                    ''--------------------------------------------
                    tr = conSchool.BeginTransaction
                    ' Tr_Begin tells the Catch block whether there is an open transaction to roll
                    ' back.
                    Tr_Begin = True
                    ''--------------------------------------------
                    ''delete
                    ''--------------------------------------------
                    delete(tr)
                    ''--------------------------------------------
                    ''delete Score Conversion
                    ''--------------------------------------------
                    deleteConversion(tr)
                    ''--------------------------------------------
                    ''refresh
                    ''--------------------------------------------
                    refreshOnDelete(tr)
                    ''--------------------------------------------
                    ''commit
                    ''--------------------------------------------
                    tr.Commit()
                    ' Cleared straight after the commit, so a failure in the notifications below
                    ' doesn't try to roll back a committed transaction.
                    Tr_Begin = False
                    ''--------------------------------------------
                    ''notify Observers
                    ''--------------------------------------------
                    MainMenu.notify("<TRIALMARKENTRY>", "", "", "")
                    ' These notifications go to other forms. This form's own update reacts only to
                    ' "<CRITERIAMARKENTRY>", so these messages don't reset it.
                    MainMenu.notify("<TOOLMARKENTRY>", "", "", "")
                    MainMenu.notify("<ASSESSMENTMERGE>", "", "", "")
                    uMsgI("Deleted Succesfully")
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ' Rollback is attempted only when BeginTransaction succeeded and Commit hasn't run
            ' yet.
            If Tr_Begin Then
                tr.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Key Press"
    ''' <summary>
    ''' Acts only when cboDivision is the active control, so selection changes made in code while
    ''' lists are filled don't reset the form.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboDivision" Then
                If cboDivision.SelectedValue <> Nothing Then
                    ' initSet resets the form for the new division. The delete permission is then
                    ' checked again through isActionAvailable.
                    initSet()
                    cboDivision.Focus()
                    'Delete 
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Saves the loaded grid only after four checks pass in order; AndAlso stops at the first that
    ''' fails. save, deleteConversion and saveRefresh share one transaction. A duplicate-key failure
    ''' is reported as a network failure and the user is asked to save again.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim tr As OleDbTransaction
        Dim Tr_Begin As Boolean = False
        ' Cleared before any check so a save that leaves early still reads as failed to
        ' FormClosing.
        saveSucceeded = False

        ' Compared as exact text against the exception message in the Catch block to recognise a
        ' duplicate-key failure.
        Dim errorNumber As String = "The changes you requested to the table were not successful because they would create duplicate values in the index, primary key, or relationship."
        Try
            If flagDelete = 1 Then
                If Not (isValidSave() AndAlso isValidEntry(1) AndAlso isAllDataEntered() AndAlso checkMarkEntryDone(0)) Then
                    Exit Sub
                End If

                If Not delConversionChecking() Then
                    Exit Sub
                End If
                Me.Cursor = Cursors.WaitCursor
                ''--------------------------------------------
                ''Begin Transaction
                ''--------------------------------------------
                tr = conSchool.BeginTransaction
                ' Set once the transaction exists, so a failure inside save, deleteConversion or
                ' saveRefresh rolls all three back.
                Tr_Begin = True
                ''--------------------------------------------
                ''save
                ''--------------------------------------------
                save(tr)
                ''--------------------------------------------
                ''delete Score Conversion
                ''--------------------------------------------
                deleteConversion(tr)
                ''--------------------------------------------
                ''refresh
                ''--------------------------------------------
                saveRefresh(tr)
                ''--------------------------------------------
                ''commit
                ''--------------------------------------------
                tr.Commit()
                Tr_Begin = False
                ' Marked successful right after the commit. A later failure in saveSystemSettings
                ' or the notifications still counts as a completed save for FormClosing.
                saveSucceeded = True
                ''--------------------------------------------
                ''save System Settings
                ''--------------------------------------------
                saveSystemSettings()
                ''--------------------------------------------
                ''notify Observers
                ''--------------------------------------------
                MainMenu.notify("<TRIALMARKENTRY>", "", "", "")
                MainMenu.notify("<TOOLMARKENTRY>", "", "", "")
                MainMenu.notify("<ASSESSMENTMERGE>", "", "", "")
                uMsgI("Saved Successfully")
                ''--------------------------------------------
                ''init for new
                ''--------------------------------------------
                If userPowerLock = "T" Then
                    initSet()
                End If
                btnSave.Focus()
                Me.Cursor = Cursors.Default
            Else
                ' flagDelete other than 1 means no grid is loaded, so there is nothing to save.
                uMsgE("No data to save")
                btnView.Focus()
            End If
        Catch ex As Exception
            If Tr_Begin Then
                tr.Rollback()
            End If
            ' An exact-text match on the duplicate-key message gets the "save again" advice; every
            ' other error goes to errorTrap.
            If String.Compare(ex.Message, errorNumber) = 0 Then
                uMsgE("Network failure, save again")
            Else
                errorTrap(ex.Message, "Item")
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' The Enter handlers form a focus chain: course, division, part (if enabled), subject, option
    ''' (if enabled), assessment, term, trial, the avoid-students box, then View. A second chain
    ''' runs date, teacher, checked-by, then Save.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboCourse.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivision_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboDivision.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                ' Part is skipped when disabled, so Enter goes straight on to the subject.
                If cboPart.Enabled = True Then
                    cboPart.Focus()
                Else
                    cboSubject.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboPart_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboPart.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubject_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboSubject.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                ' Option is skipped when disabled, so Enter goes straight on to the assessment.
                If cboOption.Enabled = True Then
                    cboOption.Focus()
                Else
                    cboAssessment.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboOption_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboOption.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboAssessment.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboTerm.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboTrial.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                chkAvoidStudents.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub chkAvoidStudents_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles chkAvoidStudents.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub dtpDate_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dtpDate.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                cboTeacher.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTeacher_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboTeacher.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Avoid Students"
    ''' <summary>
    ''' Any toggle resets the form through initSet. If a loaded grid has unsaved edits, the user is
    ''' first offered a save. The dialog has no Cancel, so the toggle itself always stands.
    ''' </summary>
    Private Sub chkAvoidStudents_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAvoidStudents.CheckedChanged
        Try
            If flagDelete = 1 And valueChanged Then
                Dim dr As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If dr = DialogResult.Yes Then
                    ' PerformClick runs btnSave_Click before returning, and initSet follows
                    ' whether or not that save succeeded.
                    btnSave.PerformClick()
                    initSet()
                ElseIf dr = DialogResult.No Then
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
#End Region

#Region "Tool"
    ''' <summary>
    ''' Follows the same pattern as the division combo: it acts only on user changes, resets the
    ''' form, moves on to the trial, and checks the delete permission again.
    ''' </summary>
    Private Sub cboTool_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTool.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTool" Then
                If cboTool.SelectedValue <> Nothing Then
                    initSet()
                    cboTrial.Focus()
                    'Delete 
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "Copy , Paste"
    ''' <summary>
    ''' PasteRow and PasteCol are reset on every mouse-up. They are set only by a right click on the
    ''' current cell of a data row in an editable column, which also shows ContextMenuStrip1. Any
    ''' other mouse-up hides a menu already attached.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvCriteriaMarkEntry.CellMouseUp
        PasteRow = 0
        PasteCol = 0
        With dgvCriteriaMarkEntry
            If e.RowIndex >= 0 AndAlso editColIndexList.Contains(e.ColumnIndex) AndAlso e.Button = Windows.Forms.MouseButtons.Right AndAlso .SelectedCells.Count > 0 AndAlso (.CurrentCell.RowIndex = e.RowIndex And .CurrentCell.ColumnIndex = e.ColumnIndex) Then
                PasteRow = e.RowIndex
                PasteCol = e.ColumnIndex
                .ContextMenuStrip = ContextMenuStrip1
                .ContextMenuStrip.Show()
            ElseIf .ContextMenuStrip IsNot Nothing Then
                .ContextMenuStrip.Hide()
            End If
        End With
    End Sub

    ''' <summary>
    ''' CellEditFlag records whether a cell is in edit mode; CellMouseDown reads it to decide
    ''' whether a right click should cancel the edit.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvCriteriaMarkEntry.CellBeginEdit
        CellEditFlag = True
    End Sub

    Private Sub dgvCriteriaMarkEntry_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCriteriaMarkEntry.CellEndEdit
        CellEditFlag = False
    End Sub

    ''' <summary>
    ''' With a grid loaded, the row held in ColourRow gets its default colour back before
    ''' SetSelectionColor marks the entered row.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCriteriaMarkEntry.RowEnter
        If flagDelete = 1 Then
            rowDefaultColor(ColourRow)
            SetSelectionColor(e.RowIndex)
        End If
    End Sub
#End Region

#Region "Teacher"
    ''' <summary>
    ''' popupPosition tells SelectTeacher which field the pick is for. A gSelectReturnId of -1 means
    ''' nothing was chosen, so the combo is left as it was.
    ''' </summary>
    Private Sub btnPopupTeacher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopupTeacher.Click
        Try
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

#End Region

#Region "Form Closing"
    Private Sub frmCriteriaMarkEntry_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only a loaded grid with changes prompts. Yes saves and lets the form close only if
            ' the save succeeds or no pupil has a mark to lose, and Cancel keeps it open.
            If flagDelete = 1 And valueChanged Then
                Dim dr As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If dr = DialogResult.Yes Then
                    btnSave.PerformClick()
                    ' PerformClick runs the save before returning, so saveSucceeded is current
                    ' here. isValidEntry(0) is evaluated only when the save failed.
                    e.Cancel = Not saveSucceeded AndAlso isValidEntry(0)
                ElseIf dr = DialogResult.No Then
                    e.Cancel = False
                ElseIf dr = DialogResult.Cancel Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ' An exception here leaves e.Cancel as it was, so the close goes on unless a branch
            ' above already cancelled it.
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "EnteredBy-Signature"
    Private Sub cboCheckedBy_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCheckedBy.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCheckedTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles btnCheckedTeacher.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPopupTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles btnPopupTeacher.KeyDown
        'to shift focus to the ctrl1 when "ENTER" key is pressed
        Try
            If e.KeyValue = Keys.Enter Then
                cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same popup flow as the entered-by teacher, with "CheckedBy" as the popup position and the
    ''' result going into cboCheckedBy.
    ''' </summary>
    Private Sub btnCheckedTeacher_Click(sender As Object, e As EventArgs) Handles btnCheckedTeacher.Click
        Try
            popupPosition = "CheckedBy"
            SelectTeacher()
            If gSelectReturnId <> -1 Then
                cboCheckedBy.SelectedValue = CInt(gSelectReturnId)
                cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Keeps focus on the combo after any selection change, including one made by the teacher
    ''' popup.
    ''' </summary>
    Private Sub cboCheckedBy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCheckedBy.SelectedIndexChanged
        cboCheckedBy.Focus()
    End Sub
    Private Sub cboTeacher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTeacher.SelectedIndexChanged
        cboTeacher.Focus()
    End Sub
#End Region

#Region "Import"
    ''' <summary>
    ''' Import needs a loaded grid, and it is blocked when IsRankGeneratedSave(1) is true or
    ''' sub-subject mark entry is already done. It runs only when checkMarkEntryDone(2) allows it.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim wsExcel As Excel.Worksheet
        Try
            If flagDelete = 1 Then
                If IsRankGeneratedSave(1) Then
                    Exit Sub
                End If
                If isSubSubjectSettingsDone() Then
                    uMsgE("Cannot Import; Sub Subject Mark Entry already done")
                    Exit Sub
                End If
                If checkMarkEntryDone(2) Then
                    Import()
                End If
            Else
                uMsgE("No data to import")
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' On failure the shared Excel objects appXL, wbXl and wsXl go to clearExcelObjects,
            ' along with the local wsExcel, before the error is reported.
            clearExcelObjects(appXL, wbXl, wsXl, wsExcel, System.Reflection.Missing.Value, Nothing)
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Observer callback: "&lt;CRITERIAMARKENTRY&gt;" resets the form and reloads its ids through
    ''' getIds(Nothing). Other messages are ignored.
    ''' </summary>
    Public Sub update(ByVal wMsg As String, ByVal wParam As String, ByVal lParam As String, ByVal sendby As String) Implements IObserver.update
        Select Case wMsg

            Case "<CRITERIAMARKENTRY>"
                initSet()
                getIds(Nothing)

        End Select

    End Sub
#End Region

#Region "Grid Cell Mouse Down"
    ''' <summary>
    ''' A right click on the cell being edited cancels the edit by sending Esc. In method "M" it
    ''' also sets MouseRightClick, so the text check wipes the entry. In method "G" it writes -99999
    ''' into the cell instead.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvCriteriaMarkEntry.CellMouseDown
        'If right mouse click once then and also already cell in edit mode the cancel the edit mode of that cell
        If flagDelete = 1 AndAlso (e.RowIndex = dgvCriteriaMarkEntry.CurrentCell.RowIndex And e.ColumnIndex = dgvCriteriaMarkEntry.CurrentCell.ColumnIndex) Then
            If CellEditFlag And e.Button = Windows.Forms.MouseButtons.Right Then
                If entryMethod = "M" And editColIndexList.Contains(e.ColumnIndex) Then
                    ' SendKeys.Send doesn't wait for Esc to be handled, so MouseRightClick is
                    ' already set when the editing control's text changes.
                    SendKeys.Send("{Esc}")
                    MouseRightClick = True
                End If
            End If

            If CellEditFlag And entryMethod = "G" And e.Button = Windows.Forms.MouseButtons.Right Then
                If editColIndexList.Contains(e.ColumnIndex) Then
                    SendKeys.Send("{Esc}")
                    ' The -99999 goes into the current row's cell directly, alongside the Esc that
                    ' ends the edit.
                    dgvCriteriaMarkEntry.CurrentRow.Cells(dgvCriteriaMarkEntry.CurrentCell.ColumnIndex).Value = -99999
                End If
            End If
        End If
    End Sub
#End Region

End Class
