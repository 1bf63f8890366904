' Handles the user events of the sub-subject mark entry form: the chain of selection combos, the
' mark grid, and the save, delete, refresh, close and export buttons. Every selection combo
' handler acts only when that combo is the active control, so values set from code don't reset the
' form. The handlers share form state: flagDelete = 1 means marks are on screen, valueChanged
' tracks unsaved edits, and CellEditFlag, MouseRightClick, PasteRow and PasteCol carry right-click
' paste state between grid events. Save and delete run their writes inside one OleDb transaction
' on conSchool and notify other screens through MainMenu.notify only after commit.
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms

Partial Public Class frmSubSubjectMarkEntry

#Region "Control events"

#Region "Area Combo Events"
    ''' <summary>
    ''' Checking ActiveControl limits the reset to a real user pick; a SelectedValue of Nothing (a
    ''' cleared combo) is ignored. After initSet, focus is set back on this combo.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try

            If IsNothing(Me.ActiveControl) = False Then

                If Me.ActiveControl.Name = "cboDivision" Then

                    If cboDivision.SelectedValue <> Nothing Then
                        initSet()
                        cboDivision.Focus()
                    End If

                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A new subject resets the form, empties the max mark box and calls existSubSubject for that
    ''' subject. Focus then moves on to cboCourse instead of staying here.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then

                If Me.ActiveControl.Name = "cboSubject" Then

                    If cboSubject.SelectedValue <> Nothing Then
                        initSet()
                        uTxtClear(txtMaxMark)
                        existSubSubject()

                        cboCourse.Focus()

                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub


    ''' <summary>
    ''' A new sub-subject resets the entry state and then calls existAssesment, so the assessment
    ''' step follows the chosen sub-subject.
    ''' </summary>
    Private Sub cboSubSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSubSubject.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then

                If Me.ActiveControl.Name = "cboSubSubject" Then
                    If cboSubSubject.SelectedValue <> Nothing Then
                        initSet()
                        existAssesment()
                        cboSubSubject.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' fillTerm and fillTrial run before initSet and existTerm, and the max mark box is emptied,
    ''' because an assessment change makes any previously shown maximum stale.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        fillTerm()
                        fillTrial()
                        initSet()
                        uTxtClear(txtMaxMark)
                        existTerm()
                        cboAssessment.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A new term resets the form, empties the max mark box and calls existTrial for the chosen
    ''' term.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        initSet()
                        uTxtClear(txtMaxMark)
                        existTrial()
                        cboTerm.Focus()
                    End If

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other combos, this calls getMaxMark first and does not empty txtMaxMark, so the
    ''' trial's maximum mark is fetched before initSet runs.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> Nothing Then
                        getMaxMark()
                        initSet()
                        cboTrial.Focus()

                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region " Button and others Events"

    ''' <summary>
    ''' The grid is cleared before view(Nothing) fills it, so rows from an earlier view never mix
    ''' with the new ones; nothing happens if isValidView fails.
    ''' </summary>
    Private Sub btnView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnView.Click

        Try
            If isValidView() = True Then
                dgvTrialMarkEntry.Rows.Clear()
                view(Nothing)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

#End Region

#Region "dgv Subject Mark Events"

    ''' <summary>
    ''' CellEditFlag stays True from here until CellEndEdit; CellMouseDown reads it to tell a
    ''' right-click during editing apart from one on an idle cell.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles dgvTrialMarkEntry.CellBeginEdit
        CellEditFlag = True
    End Sub

    ''' <summary>
    ''' Column 9 opens the description dialog for the row's admission number, seeded with any text
    ''' already in htdesList. The dialog is modal, so the colour check below runs after it closes.
    ''' The cell turns lavender when htdesList now holds an entry for that student and white when it
    ''' doesn't.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntry.CellContentClick
        Try
            Dim des As String = String.Empty
            If e.ColumnIndex = 9 And e.RowIndex >= 0 Then
                Dim admissionNo As Long
                admissionNo = CLng(dgvTrialMarkEntry.Rows(e.RowIndex).Cells(cxAdmissionNo).Value)
                If htdesList.ContainsKey(admissionNo) Then des = CStr(htdesList.Item(admissionNo))
                frmTrialMarkEntryDescription.des = des
                frmTrialMarkEntryDescription.admissionNo = CStr(admissionNo)
                frmTrialMarkEntryDescription.FromForm = "frmSubSubjectMarkEntry"
                frmTrialMarkEntryDescription.ShowDialog()
                frmTrialMarkEntryDescription.BringToFront()
                If htdesList.Contains(admissionNo) Then
                    dgvTrialMarkEntry.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.FromArgb(185, 173, 220)
                Else
                    dgvTrialMarkEntry.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.White
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Double-clicking the attendance column (4) toggles it. "A" becomes "P", shown green, with the
    ''' mark cell made editable. Any other value, including an empty cell, becomes "A": mark,
    ''' percentage, grade and grade id are cleared, the text turns red and the mark cell is locked.
    ''' Rows without an admission number are left untouched.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntry.CellDoubleClick
        Try
            If e.ColumnIndex = 4 And e.RowIndex >= 0 Then
                valueChanged = True
                With dgvTrialMarkEntry
                    If .CurrentRow.Cells(cxAdmissionNo).Value IsNot Nothing Then
                        If .CurrentCell.Value = "A" Then
                            .CurrentCell.Value = "P"
                            .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Green
                            .CurrentRow.Cells(cxMark).ReadOnly = False
                        Else
                            .CurrentCell.Value = "A"
                            .CurrentRow.Cells(cxMark).Value = Nothing
                            .CurrentRow.Cells(cxPercentage).Value = Nothing
                            .CurrentRow.Cells(cxGrade).Value = Nothing
                            .CurrentRow.Cells(cxGradeId).Value = Nothing
                            .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Red
                            .CurrentRow.Cells(cxMark).ReadOnly = True
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntry_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntry.CellEndEdit
        CellEditFlag = False
    End Sub


    ''' <summary>
    ''' The paste target is column 5 for part 1 or for mark entry ("M"), and column 8 for grade
    ''' entry ("G"). A right-click there while a cell is being edited sends Esc to cancel the edit
    ''' and records MouseRightClick.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvTrialMarkEntry.CellMouseDown
        If ((cboPart.Tag = gcnstPart1Id And e.ColumnIndex = 5) Or
         (cboPart.Tag <> gcnstPart1Id And entryMethod = "M" And e.ColumnIndex = 5) Or
          (cboPart.Tag <> gcnstPart1Id And entryMethod = "G" And e.ColumnIndex = 8)) _
         AndAlso CellEditFlag = True And e.Button = MouseButtons.Right Then
            SendKeys.Send("{Esc}")
            MouseRightClick = True
        End If
    End Sub

    ''' <summary>
    ''' PasteRow and PasteCol are reset to 0 on every mouse-up, so they hold a target only when this
    ''' handler sets them. Rows with no admission number, or with admission number 0, hide the menu.
    ''' Example: part 1, current cell at row 3 column 5, right-click on that cell gives PasteRow =
    ''' 3, PasteCol = 5 and attaches ContextMenuStrip1. Any other click hides the menu.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_CellMouseUp(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvTrialMarkEntry.CellMouseUp
        PasteRow = 0
        PasteCol = 0
        With dgvTrialMarkEntry
            If e.RowIndex >= 0 Then
                If .Rows(e.RowIndex).Cells(cxAdmissionNo).Value IsNot Nothing Then
                    If .Rows(e.RowIndex).Cells(cxAdmissionNo).Value = 0 Then
                        .ContextMenuStrip.Hide()
                        Exit Sub
                    End If
                Else
                    If .ContextMenuStrip IsNot Nothing Then .ContextMenuStrip.Hide()
                    Exit Sub
                End If
                If ((cboPart.Tag = gcnstPart1Id And e.ColumnIndex = 5) Or
                    (cboPart.Tag <> gcnstPart1Id And entryMethod = "M" And e.ColumnIndex = 5) Or
                     (cboPart.Tag <> gcnstPart1Id And entryMethod = "G" And e.ColumnIndex = 8)) _
                  AndAlso e.Button = MouseButtons.Right Then
                    If .SelectedCells.Count > 0 Then
                        If .CurrentCell.RowIndex = e.RowIndex And .CurrentCell.ColumnIndex = e.ColumnIndex Then
                            PasteRow = e.RowIndex
                            PasteCol = e.ColumnIndex
                            .ContextMenuStrip = ContextMenuStrip1
                            Exit Sub
                        End If
                    End If
                End If
            End If
            If .ContextMenuStrip IsNot Nothing Then .ContextMenuStrip.Hide()
        End With
    End Sub

    ''' <summary>
    ''' The grid reuses one editing TextBox across cells, so every handler is removed before any is
    ''' added again. Without this, handlers would stack up on each edit, and the attendance handlers
    ''' would stay attached in the mark column and the reverse. Both local variables refer to the
    ''' same control.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgvTrialMarkEntry.EditingControlShowing
        Try

            If dgvTrialMarkEntry.CurrentCell.ColumnIndex = 4 Then
                Dim dgvEditTxtBxCol5 As TextBox = CType(e.Control, TextBox)
                Dim dgvEditTxtBxCol As TextBox = CType(e.Control, TextBox)
                RemoveHandler dgvEditTxtBxCol5.DoubleClick, AddressOf dgvTxbx_Alphabet
                RemoveHandler dgvEditTxtBxCol.KeyDown, AddressOf dgvTxbx_AllowKeys
                RemoveHandler dgvEditTxtBxCol.KeyPress, AddressOf dgvTxbx_Decimal
                RemoveHandler dgvEditTxtBxCol.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                RemoveHandler dgvEditTxtBxCol.Leave, AddressOf dgvTxbx_CheckDot
                ' The attendance cell takes no typing: it is read-only with one character, and
                ' changes only through the double-click and key handlers.
                dgvEditTxtBxCol5.MaxLength = 1
                dgvEditTxtBxCol5.ReadOnly = True
                AddHandler dgvEditTxtBxCol5.DoubleClick, AddressOf dgvTxbx_Alphabet
                AddHandler dgvEditTxtBxCol.KeyDown, AddressOf dgvTxbx_AllowKeys
            ElseIf dgvTrialMarkEntry.CurrentCell.ColumnIndex = 5 Then
                Dim dgvEditTxtBxCol5 As TextBox = CType(e.Control, TextBox)
                Dim dgvEditTxtBxCol As TextBox = CType(e.Control, TextBox)
                RemoveHandler dgvEditTxtBxCol5.DoubleClick, AddressOf dgvTxbx_Alphabet
                RemoveHandler dgvEditTxtBxCol.KeyDown, AddressOf dgvTxbx_AllowKeys
                RemoveHandler dgvEditTxtBxCol.KeyPress, AddressOf dgvTxbx_Decimal
                RemoveHandler dgvEditTxtBxCol.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                RemoveHandler dgvEditTxtBxCol.Leave, AddressOf dgvTxbx_CheckDot
                ' The mark cell accepts up to 6 characters, filtered by dgvTxbx_Decimal, checked
                ' against the maximum on each change and checked for a trailing dot when it loses
                ' focus.
                dgvEditTxtBxCol.ReadOnly = False
                AddHandler dgvEditTxtBxCol.KeyPress, AddressOf dgvTxbx_Decimal
                AddHandler dgvEditTxtBxCol.TextChanged, AddressOf dgvTxbx_CheckMaxMark
                AddHandler dgvEditTxtBxCol.Leave, AddressOf dgvTxbx_CheckDot
                dgvEditTxtBxCol.MaxLength = 6
            ElseIf TypeOf e.Control Is ComboBox Then
                Dim cmb As New ComboBox
                cmb = CType(e.Control, ComboBox)
                cmb.Name = "Grade"
                cmb.DropDownStyle = ComboBoxStyle.DropDownList
                RemoveHandler cmb.SelectedIndexChanged, AddressOf EditingComboTax_SelectedIndexChanged
                cmb.DropDownStyle = ComboBoxStyle.DropDownList
                AddHandler cmb.SelectedIndexChanged, AddressOf EditingComboTax_SelectedIndexChanged
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' In the mark column, Delete clears the mark together with its derived percentage, grade and
    ''' grade id and flags the change; Backspace is swallowed so the grid itself does nothing with
    ''' it.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvTrialMarkEntry.KeyDown
        Try
            If dgvTrialMarkEntry.CurrentCell.ColumnIndex = 5 Then
                If e.KeyValue = Keys.Delete Then

                    dgvTrialMarkEntry.CurrentRow.Cells(cxMark).Value = Nothing
                    dgvTrialMarkEntry.CurrentRow.Cells(cxPercentage).Value = Nothing
                    dgvTrialMarkEntry.CurrentRow.Cells(cxGrade).Value = Nothing
                    dgvTrialMarkEntry.CurrentRow.Cells(cxGradeId).Value = Nothing
                    valueChanged = True

                ElseIf e.KeyValue = Keys.Back Then

                    e.Handled = True

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try


    End Sub

    ''' <summary>
    ''' When marks are displayed, the previously coloured row ColourRow gets its default colour back
    ''' before the entered row is highlighted.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_RowEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntry.RowEnter
        Try
            If flagDelete = 1 Then
                SetRowDefaultColor(ColourRow)
                SetSelectionColor(e.RowIndex)
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub dgvTrialMarkEntry_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvTrialMarkEntry.SelectionChanged

    End Sub


#End Region

#Region "Button Events"
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        Try
            ' Yes saves and then refreshes, unless the save failed with marks on screen; Cancel
            ' leaves the form and its unsaved changes as they are.
            If flagDelete = 1 And valueChanged = True Then
                Dim disp As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If disp = Windows.Forms.DialogResult.Yes Then
                    btnSave.PerformClick()
                    If saveSucceeded OrElse Not isValidEntry(0) Then refreshForm()
                ElseIf disp = Windows.Forms.DialogResult.No Then
                    refreshForm()
                End If
            Else
                refreshForm()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Yes saves and closes whatever the save's outcome; No clears valueChanged before closing;
    ''' Cancel leaves the form open. The wait cursor is restored on every path.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If flagDelete = 1 And valueChanged = True Then
                Dim disp As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If disp = Windows.Forms.DialogResult.Yes Then
                    btnSave.PerformClick()
                    Me.Close()
                ElseIf disp = Windows.Forms.DialogResult.No Then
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

    ''' <summary>
    ''' Only Yes and No are offered, so toggling the box always ends in initSet, which runs after
    ''' the save attempt whatever its outcome.
    ''' </summary>
    Private Sub chkAvoidStudents_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAvoidStudents.CheckedChanged
        Try
            If flagDelete = 1 And valueChanged = True Then
                Dim disp As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If disp = Windows.Forms.DialogResult.Yes Then
                    btnSave.PerformClick()
                    initSet()
                ElseIf disp = Windows.Forms.DialogResult.No Then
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

    ''' <summary>
    ''' Set False at the start of each save and True only after the commit; btnRefresh_Click reads
    ''' it after PerformClick to decide whether to refresh.
    ''' </summary>
    Private saveSucceeded As Boolean

    ''' <summary>
    ''' A save needs marks on screen and then passes isValidEntry(1), isValidSave,
    ''' delConversionChecking (False means conversion is already done), checkMarkEntryDone(0) and
    ''' isAllDataEntered, in that order. A failed check stops the save, mostly with no message from
    ''' this method.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim trSave As OleDbTransaction
        Dim trFlag As Boolean = False
        saveSucceeded = False
        Try
            If flagDelete = 1 Then
                If isValidEntry(1) = True Then
                    If isValidSave() = True Then
                        If delConversionChecking() Then
                            If checkMarkEntryDone(0) Then
                                If isAllDataEntered() Then
                                    Me.Cursor = Cursors.WaitCursor
                                    ' save and saveRefresh share one transaction, so both commit
                                    ' or neither does; trFlag is True only while it is open, so
                                    ' the handler below rolls back only an uncommitted
                                    ' transaction.
                                    trSave = conSchool.BeginTransaction
                                    trFlag = True
                                    save(trSave)
                                    saveRefresh(trSave)

                                    trSave.Commit()
                                    trFlag = False
                                    saveSucceeded = True
                                    ' saveSystemSettings and the notifications run after commit;
                                    ' an error here reaches the handler with trFlag already False,
                                    ' so nothing is rolled back and saveSucceeded stays True.
                                    saveSystemSettings()
                                    MainMenu.notify("<TOOLMARKENTRY>", "", "", "")
                                    MainMenu.notify("<ASSESSMENTMERGE>", "", "", "")
                                    MainMenu.notify("<CRITERIAMARKENTRY>", "", "", "")

                                    uMsgI("Saved Successfully")
                                    ' When userPowerLock is "T", the form is reset right after a
                                    ' successful save.
                                    If userPowerLock = "T" Then
                                        initSet()
                                    End If
                                    btnSave.Focus()
                                    Me.Cursor = Cursors.Default
                                End If
                            End If
                        Else
                            uMsgE("Cannot Save; Sub Subject Conversion already done")
                        End If

                    End If
                End If
            Else
                uMsgE("No data to save")
                btnView.Focus()
            End If
        Catch ex As Exception
            If trFlag = True Then trSave.Rollback()
            ' The exception message is compared exactly with this duplicate-key text; on a match
            ' the user is told to save again, and any other message goes to errorTrap.
            Dim str As String = "The changes you requested to the table were not successful because they would create duplicate values in the index, primary key, or relationship."
            If String.Compare(ex.Message, str) = 0 Then
                uMsgE("Network failure, save again")
            Else
                errorTrap(ex.Message, "Item")
            End If

            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnSave_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnSave.KeyDown
        Try
            ' Enter (key code 13) moves focus along the button chain: Save, then Delete, Refresh
            ' and Close.
            If e.KeyValue = 13 Then
                btnDelete.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnView.KeyDown
        Try
            ' Enter on View moves focus to the date picker.
            If e.KeyValue = 13 Then
                dtpDate.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPopupTeacher_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPopupTeacher.Click
        Try
            ' popupPosition is set before SelectTeacher opens the picker; gSelectReturnId comes
            ' back as -1 when no teacher was chosen, and the combo is left unchanged.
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

    Private Sub btnPopupTeacher_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnPopupTeacher.KeyDown
        Try
            ' Enter on the teacher popup button moves focus to cboCheckedBy.
            If e.KeyValue = 13 Then
                cboCheckedBy.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' A delete needs isValidDelete, delConversionChecking, checkMarkEntryDone(2) and the user's
    ''' confirmation. delete and refreshOnDelete then share one transaction, rolled back if either
    ''' throws. Only the tool and criteria screens are notified, not the assessment merge one that
    ''' save also notifies.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        Dim trDelete As OleDbTransaction
        Dim trFlag As Boolean = False
        Try
            If isValidDelete() = True Then
                If delConversionChecking() Then
                    If checkMarkEntryDone(2) Then
                        If uMsgBoxDelete(cnstFormCaption, " displayed Sub Subject Mark Entry") = True Then
                            Me.Cursor = Cursors.WaitCursor
                            trDelete = conSchool.BeginTransaction
                            trFlag = True
                            delete(trDelete)
                            refreshOnDelete(trDelete)
                            trDelete.Commit()
                            trFlag = False
                            MainMenu.notify("<TOOLMARKENTRY>", "", "", "")
                            MainMenu.notify("<CRITERIAMARKENTRY>", "", "", "")
                            uMsgI("Deleted Succesfully")
                            Me.Cursor = Cursors.Default
                        End If
                    End If
                Else
                    uMsgE("Cannot Delete; Sub Subject Conversion already done")
                End If
            End If
        Catch ex As Exception
            If trFlag = True Then trDelete.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTeacher_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTeacher.SelectedIndexChanged
        Try
            cboTeacher.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnRefresh.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnClose.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnDelete.KeyDown
        Try
            ' Enter on Delete moves focus to Refresh, continuing the button chain.
            If e.KeyValue = 13 Then
                btnRefresh.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkAvoidStudents_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles chkAvoidStudents.KeyDown

        Try
            ' Enter on the avoid-students box moves focus to View.
            If e.KeyValue = 13 Then
                btnView.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Export needs marks on screen and no conversion. A blank report skips all other checks.
    ''' Otherwise getIds sets SubSubjectTrialEntryById, and export runs when there is no saved entry
    ''' and isValidEntry(0) is False, or when a saved entry exists and valueChanged is False.
    ''' Example: saved entry id 12 with valueChanged True asks the user to save first.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click
        Try
            If flagDelete = 1 Then
                If delConversionChecking() Then
                    If chkBlankRpt.Checked = True Then
                        export()
                    Else
                        If checkMarkEntryDone(1) Then
                            getIds(Nothing)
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

#End Region

#End Region


End Class
