' Handles keyboard, mouse, paste, export, import and closing events for the trial mark grid and
' the selectors above it. The Enter key moves focus through a fixed chain of controls, from the
' course selector down to the save, delete, refresh and close buttons. Grid handlers work on fixed
' columns: 2 holds the admission number, 4 the A/P attendance flag, 5 the mark, 6 to 8 cells
' cleared together with the mark, and 9 a description link. Several handlers share form state.
' flagDelete gates export, import and row colouring, and valueChanged decides whether closing or
' exporting asks for a save. PasteRow and PasteCol must be set by a right-button mouse-up before
' the paste menu item does anything, and CellEditFlag tracks whether a cell is being edited.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.Cursors
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlDVType

Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Acts only when the current cell is in the mark column 5. KeyValue 46 is the Delete key and 8
    ''' is Backspace. If there is no current cell, the resulting exception is passed to errorTrap.
    ''' </summary>
    Private Sub dgvTrialMarkEntry_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvTrialMarkEntry.KeyDown
        Try
            If (Me.dgvTrialMarkEntry.CurrentCell.ColumnIndex = 5) Then
                If (e.KeyValue = 46) Then
                    ' Delete empties the mark and columns 6, 7 and 8 together, the same set that
                    ' marking a student absent clears. It sets valueChanged so that closing or
                    ' exporting will ask for a save.
                    Me.dgvTrialMarkEntry.CurrentRow.Cells.Item(5).Value = Nothing
                    Me.dgvTrialMarkEntry.CurrentRow.Cells.Item(6).Value = Nothing
                    Me.dgvTrialMarkEntry.CurrentRow.Cells.Item(8).Value = Nothing
                    Me.dgvTrialMarkEntry.CurrentRow.Cells.Item(7).Value = Nothing
                    Me.valueChanged = True
                ElseIf (e.KeyValue = 8) Then
                    ' Marking Backspace as handled stops the grid from acting on it in the mark
                    ' column.
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Each Enter handler from here on moves focus one step along the entry order, and every other
    ''' key is ignored. Keys.Enter and the literal 13 used in some handlers are the same key code.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboPart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If (e.KeyValue = 13) Then
                ' When the option selector is disabled it is skipped, and focus goes straight from
                ' the subject to the assessment.
                If Me.cboOption.Enabled Then
                    Me.cboOption.Focus()
                Else
                    Me.cboAssessment.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboOption_KeyDown(sender As Object, e As KeyEventArgs) Handles cboOption.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.chkAvoidStudents.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub chkAvoidStudents_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAvoidStudents.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnView_KeyDown(sender As Object, e As KeyEventArgs) Handles btnView.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.dtpDate.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub dtpDate_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpDate.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboTeacher.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTeacher.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The teacher popup button leads to the checked-by selector, just as the teacher combo does.
    ''' </summary>
    Private Sub btnPopupTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles btnPopupTeacher.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Save, Delete, Refresh and Close form the last steps of the Enter chain.
    ''' </summary>
    Private Sub btnSave_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSave.KeyDown
        Try
            If (e.KeyValue = 13) Then
                Me.btnDelete.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnDelete_KeyDown(sender As Object, e As KeyEventArgs) Handles btnDelete.KeyDown
        Try
            If (e.KeyValue = 13) Then
                Me.btnRefresh.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnRefresh_KeyDown(sender As Object, e As KeyEventArgs) Handles btnRefresh.KeyDown
        Try
            If (e.KeyValue = 13) Then
                Me.btnClose.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The save prompt appears only when a grid is loaded (flagDelete = 1) and something has
    ''' changed. Yes runs Save and lets the form close only if the save succeeds or there are no
    ''' marks to lose. Cancel keeps the form open.
    ''' </summary>
    Private Sub frmTrialMarkEntry_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If flagDelete = 1 And valueChanged Then
                Dim result As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", Me.cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    Me.btnSave.PerformClick()
                    ' saveSucceeded is read immediately after PerformClick, so it depends on the
                    ' save click handler setting it before returning. The form stays open only
                    ' when the save failed and isValidEntry(0) is True. For example, a failed save
                    ' with isValidEntry(0) False lets the form close.
                    e.Cancel = Not saveSucceeded AndAlso isValidEntry(0)
                ElseIf result = DialogResult.No Then
                    e.Cancel = False
                ElseIf result = DialogResult.Cancel Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntry_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntry.CellDoubleClick
        Try
            ' Double-clicking the attendance column 4 of a data row toggles that student between
            ' present and absent. valueChanged is set even when the row has no admission number
            ' and nothing is toggled.
            If e.ColumnIndex = 4 And e.RowIndex >= 0 Then
                Me.valueChanged = True
                With Me.dgvTrialMarkEntry
                    ' Rows without an admission number in column 2 are left alone.
                    If .CurrentRow.Cells(2).Value IsNot Nothing Then
                        ' Only an exact "A" becomes "P". Any other value, including "P" and an
                        ' empty cell, becomes "A", so the first double-click on a blank cell marks
                        ' the student absent.
                        If (.CurrentCell.Value = "A") Then
                            .CurrentCell.Value = "P"
                            .CurrentRow.Cells(4).Style.ForeColor = Color.Green
                            .CurrentRow.Cells(5).ReadOnly = False
                        Else
                            ' Marking absent wipes the mark and its related cells 6 to 8 and locks
                            ' the mark cell read-only. Marking present only unlocks the cell, so
                            ' the mark has to be typed in again.
                            .CurrentCell.Value = "A"
                            .CurrentRow.Cells(5).Value = Nothing
                            .CurrentRow.Cells(6).Value = Nothing
                            .CurrentRow.Cells(8).Value = Nothing
                            .CurrentRow.Cells(7).Value = Nothing
                            .CurrentRow.Cells(4).Style.ForeColor = Color.Red
                            .CurrentRow.Cells(5).ReadOnly = True
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Observer callback. Only the "&lt;TRIALMARKENTRY&gt;" message is acted on, by re-running
    ''' initSet and then getIds(Nothing). The parameters and all other messages are ignored.
    ''' </summary>
    Public Sub update(ByVal wMsg As String, ByVal wParam As String, ByVal lParam As String, ByVal sendby As String) Implements IObserver.update
        Select Case wMsg

            Case "<TRIALMARKENTRY>"
                Me.initSet()

                Me.getIds(Nothing)

        End Select
    End Sub

    Private Sub dgvTrialMarkEntry_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntry.CellContentClick
        Try
            Dim des As String = String.Empty

            ' Clicking the description column 9 opens the description dialog for that row's
            ' student. If column 2 cannot be converted to a Long, the exception goes to errorTrap.
            If e.ColumnIndex = 9 And e.RowIndex >= 0 Then
                Dim studentAdmNo As Long = Me.dgvTrialMarkEntry.Rows.Item(e.RowIndex).Cells(2).Value

                ' An existing description is looked up by admission number, and des stays empty
                ' when the student has none.
                If Me.htdesList.ContainsKey(studentAdmNo) Then
                    des = Me.htdesList.Item(studentAdmNo)
                End If

                ' Inputs are placed on the dialog's fields before it is shown modally, so the
                ' dialog can read them as it opens.
                frmTrialMarkEntryDescription.des = des
                frmTrialMarkEntryDescription.admissionNo = studentAdmNo
                frmTrialMarkEntryDescription.FromForm = "frmTrialMarkEntry"
                frmTrialMarkEntryDescription.ShowDialog()
                frmTrialMarkEntryDescription.BringToFront()

                ' The colour is taken from htdesList after the dialog returns. An entry added or
                ' removed while the dialog was open therefore shows at once: lavender when a
                ' description exists, white otherwise.
                If Me.htdesList.Contains(studentAdmNo) Then
                    Me.dgvTrialMarkEntry.Rows.Item(e.RowIndex).Cells.Item(e.ColumnIndex).Style.BackColor = Color.FromArgb(185, 173, 220)
                Else
                    Me.dgvTrialMarkEntry.Rows.Item(e.RowIndex).Cells.Item(e.ColumnIndex).Style.BackColor = Color.White
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Dim readRow As Integer
        Dim arrClipboard As String()
        Dim tmpClipboard As String
        Dim r As Integer
        Dim c, i As Integer
        Dim changeFlag As Boolean
        Dim replaceFlag As Boolean
        Dim msgRes As Object
        Dim cellValue As String = ""
        Dim pasteTrue As Boolean

        With Me.dgvTrialMarkEntry
            c = .CurrentCell.ColumnIndex
            r = .CurrentCell.RowIndex
            ' Pastes only into the cell that was right-clicked and is still current, as recorded
            ' by CellMouseUp. Otherwise the menu click does nothing.
            If PasteCol = c And PasteRow = r Then
                tmpClipboard = Clipboard.GetText
                ' The clipboard text is split into one value per row. A trailing line break leaves
                ' an empty last element, which is dropped. For example, "12" CRLF "15" CRLF gives
                ' {"12","15",""} and then {"12","15"}.
                arrClipboard = Split(tmpClipboard, vbCrLf)
                If arrClipboard(arrClipboard.Length - 1) = "" Then
                    arrClipboard = arrClipboard.Take(arrClipboard.Length - 1).ToArray
                End If

                If Not tmpClipboard = "" Then
                    ' The overwrite check runs only for text without tabs, that is, a single
                    ' column of values.
                    If InStr(1, tmpClipboard, Chr(9)) = 0 Then
                        For i = r To r + UBound(arrClipboard)
                            If i >= .Rows.Count Then
                                Exit For
                            End If
                            If .Rows(i).Cells(c).Value IsNot Nothing Then
                                If c = 5 Then
                                    cellValue = .Rows(i).Cells(5).Value.ToString()
                                ElseIf c = 8 Then
                                    ' For the column 8 target, the existing value is read from
                                    ' column 7, and -99999 there counts as no entry.
                                    cellValue = IIf(CDbl(.Rows(i).Cells(7).Value.ToString) = -99999, "", .Rows(i).Cells(7).Value.ToString)
                                End If
                            End If
                            If Not cellValue = "" Then
                                ' The style flags add up to Question 32 + AbortRetryIgnore 2 +
                                ' OKCancel 1 + DefaultButton2 256. The button part, 2 + 1 = 3,
                                ' equals YesNoCancel, with No as the default. The first non-empty
                                ' target triggers the prompt. Yes allows overwriting, No pastes
                                ' only into empty cells, and Cancel leaves without pasting
                                ' anything.
                                msgRes = MsgBox("Some of the cells have score entry. Are you sure you want to replace it.?", MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, "Confirm " & Me.cnstFormCaption & " Replace ")
                                If msgRes = MsgBoxResult.Yes Then
                                    replaceFlag = True
                                    Exit For
                                Else
                                    If msgRes = MsgBoxResult.No Then
                                        Exit For
                                    Else
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Next
                    End If

                    If Not changeFlag Then
                        For i = 0 To arrClipboard.Length - 1
                            ' The loop stops at the grid end. When readRow runs past the last row,
                            ' it is stepped back so the later reselection uses a real row.
                            If i >= IIf(r + arrClipboard.Length > .RowCount, .RowCount, r + arrClipboard.Length) Then
                                Exit For
                            Else
                                readRow = r + i
                                If readRow < .Rows.Count Then
                                    pasteTrue = True

                                    ' Rows without an admission number are skipped, so their cells
                                    ' stay untouched.
                                    If Not .Rows.Item(readRow).Cells(2).Value Is Nothing AndAlso .Rows(readRow).Cells(2).Value.ToString <> "" Then
                                        If c = 5 Then
                                            ' A mark value must be blank or numeric and lie
                                            ' between 0 and txtMaxMark. For example, with a
                                            ' maximum of 50, "45" passes while "55", "-1" and "ab"
                                            ' fail. A blank passes because Val("") is 0.
                                            Dim mark As Double = Val(Me.txtMaxMark.Text)
                                            If Trim(arrClipboard(i)) <> "" And Not IsNumeric(arrClipboard(i)) Then
                                                pasteTrue = False
                                            ElseIf Val(arrClipboard(i)) > mark Or Val(arrClipboard(i)) < 0 Then
                                                pasteTrue = False
                                            End If

                                            ' When replacing, a valid value is written through
                                            ' CheckMaxMark and an invalid one clears the cell.
                                            If replaceFlag Then
                                                If pasteTrue Then
                                                    CheckMaxMark(Trim(arrClipboard(i)), readRow)
                                                ElseIf Not IsNumeric(arrClipboard(i)) Or (Not pasteTrue And IsNumeric(arrClipboard(i))) Then
                                                    CheckMaxMark(Nothing, readRow)
                                                End If
                                            ' Without replace permission, only target cells that
                                            ' are Nothing or "" are written. In those cells a
                                            ' valid value is stored and a non-numeric one clears
                                            ' the cell, while a numeric value outside the range
                                            ' leaves the cell as it was.
                                            ElseIf .Rows.Item(readRow).Cells(5).Value Is Nothing Then
                                                If pasteTrue Then
                                                    CheckMaxMark(Trim(arrClipboard(i)), readRow)
                                                ElseIf Not IsNumeric(arrClipboard(i)) Then
                                                    CheckMaxMark(Nothing, readRow)
                                                End If
                                            ElseIf Not .Rows.Item(readRow).Cells(5).Value Is Nothing And .Rows.Item(readRow).Cells(5).Value.ToString = "" Then
                                                If pasteTrue Then
                                                    CheckMaxMark(Trim(arrClipboard(i)), readRow)
                                                ElseIf Not IsNumeric(arrClipboard(i)) Then
                                                    CheckMaxMark(Nothing, readRow)
                                                End If
                                            End If

                                        ElseIf c = 8 Then
                                            ' For the grade column, Check_Grade receives the
                                            ' value, the row, the replace permission and the
                                            ' validity flag, and decides for itself.
                                            Check_Grade(Trim(arrClipboard(i)), readRow, replaceFlag, pasteTrue)
                                        End If
                                    End If
                                Else
                                    readRow = readRow - 1
                                    Exit For
                                End If
                            End If
                        Next
                        ' In mark entry mode, the cell in the last row pasted is reselected and
                        ' highlighted, and the grid regains focus.
                        If Me.entryMethod = "M" Then
                            .Rows.Item(readRow).Cells.Item(c).Selected = True
                            .CurrentCell.Selected = True
                            .Focus()
                            SetSelectionColor(readRow)
                        End If
                    End If
                Else
                    uMsgE("Nothing to paste")
                End If
            End If

        End With

    End Sub

    Private Sub dgvTrialMarkEntry_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvTrialMarkEntry.CellMouseUp
        ' The paste target is cleared on every mouse-up, so a paste can only use a cell armed by
        ' the latest right-click.
        Me.PasteRow = 0
        Me.PasteCol = 0

        With Me.dgvTrialMarkEntry
            If e.RowIndex >= 0 Then
                If Not .Rows(e.RowIndex).Cells(2).Value Is Nothing Then
                    ' Rows with no admission number, or an admission number of 0, never get the
                    ' paste menu.
                    If .Rows(e.RowIndex).Cells(2).Value = 0 Then
                        If Not .ContextMenuStrip Is Nothing Then
                            .ContextMenuStrip.Hide()
                        End If
                        Exit Sub
                    End If
                Else
                    If Not .ContextMenuStrip Is Nothing Then
                        .ContextMenuStrip.Hide()
                    End If
                    Exit Sub
                End If

                ' Pasting is allowed into the mark column 5 for Part 1, into column 5 in mark
                ' entry mode ("M") for other parts, and into the grade column 8 in grade entry
                ' mode ("G") for other parts.
                If ((cboPart.Tag = mdlStart.gcnstPart1Id) And e.ColumnIndex = 5) Or
                    (cboPart.Tag <> mdlStart.gcnstPart1Id And Me.entryMethod = "M" And e.ColumnIndex = 5) Or
                    (cboPart.Tag <> mdlStart.gcnstPart1Id And Me.entryMethod = "G" And e.ColumnIndex = 8) Then
                    If e.Button = MouseButtons.Right Then
                        If .SelectedCells.Count > 0 Then
                            ' A right-click arms the paste only when it lands on the current cell.
                            ' It then attaches ContextMenuStrip1 to the grid and returns before
                            ' the menu is hidden below.
                            If (.CurrentCell.RowIndex = e.RowIndex And .CurrentCell.ColumnIndex = e.ColumnIndex) Then
                                Me.PasteRow = e.RowIndex
                                Me.PasteCol = e.ColumnIndex
                                .ContextMenuStrip = Me.ContextMenuStrip1
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            If Not .ContextMenuStrip Is Nothing Then
                .ContextMenuStrip.Hide()
            End If
        End With
    End Sub

    Private Sub dgvTrialMarkEntry_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvTrialMarkEntry.CellBeginEdit
        ' CellEditFlag is True from the start of a cell edit until the edit ends, and
        ' CellMouseDown reads it.
        Me.CellEditFlag = True
    End Sub

    Private Sub dgvTrialMarkEntry_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntry.CellEndEdit
        Me.CellEditFlag = False
    End Sub

    Private Sub dgvTrialMarkEntry_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvTrialMarkEntry.CellMouseDown
        ' A right-click on a paste column while a cell is being edited sends Esc, which cancels
        ' the edit and discards uncommitted text, so the cell is out of edit mode before the paste
        ' is armed. MouseRightClick records that this happened.
        If (((cboPart.Tag = mdlStart.gcnstPart1Id) And e.ColumnIndex = 5) Or
           (cboPart.Tag <> mdlStart.gcnstPart1Id And Me.entryMethod = "M" And e.ColumnIndex = 5) Or
            (cboPart.Tag <> mdlStart.gcnstPart1Id And Me.entryMethod = "G" And e.ColumnIndex = 8)) AndAlso Me.CellEditFlag And e.Button = MouseButtons.Right Then
            SendKeys.Send("{Esc}")
            Me.MouseRightClick = True
        End If
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            ' Export needs a loaded grid and no sub-subject mark entry. A blank report is exported
            ' without any save checks.
            If Me.flagDelete = 1 Then
                If Not Me.isSubSubjectSettingsDone Then
                    If Me.chkBlankRpt.Checked Then
                        Me.export()
                    Else
                        If Me.checkMarkEntryDone(1) Then
                            ' getIds refreshes trialEntryById first. Export then goes ahead when
                            ' nothing is saved yet (-1) and isValidEntry(0) is False, or when an
                            ' entry is saved and nothing has changed. In every other case the user
                            ' is sent to Save.
                            Me.getIds(Nothing)
                            If (Me.trialEntryById = -1 And Not Me.isValidEntry(0)) Then
                                Me.export()
                            ElseIf Not Me.trialEntryById = -1 And Not Me.valueChanged Then
                                Me.export()
                            Else
                                uMsgE("Save changes you have made")
                                Me.btnSave.Focus()
                            End If
                        End If
                    End If
                Else
                    uMsgE("Cannot Export; Sub Subject Mark Entry already done")
                End If
            Else
                uMsgE("No data to export")
            End If
        Catch ex As Exception
            ' The default cursor is restored here in case it was changed before the failure.
            Cursor = Windows.Forms.Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCheckedBy_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboCheckedBy.SelectedIndexChanged
        Try
            Me.cboCheckedBy.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCheckedTeacher_Click(sender As Object, e As EventArgs) Handles btnCheckedTeacher.Click
        Try
            ' popupPosition is set before SelectTeacher runs. Only a result other than -1 is
            ' written into the checked-by selector.
            Me.popupPosition = "CheckedBy"

            Me.SelectTeacher()

            If (gSelectReturnId <> -1) Then
                Me.cboCheckedBy.SelectedValue = CInt(gSelectReturnId)
                Me.cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCheckedBy_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCheckedBy.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnCheckedTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles btnCheckedTeacher.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim xWkSheet As Excel.Worksheet
        Try
            If Me.flagDelete = 1 Then
                ' Import needs a loaded grid, IsRankGeneratedSave(1) False, no sub-subject mark
                ' entry, and checkMarkEntryDone(2) True. When IsRankGeneratedSave(1) is True, no
                ' message is shown from this method.
                If Not IsRankGeneratedSave(1) Then
                    If Not Me.isSubSubjectSettingsDone Then
                        If Me.checkMarkEntryDone(2) Then
                            Me.Import()
                        End If
                    Else
                        uMsgE("Cannot Import; Sub Subject Mark Entry already done")
                    End If
                End If
            Else
                uMsgE("No data to import")
            End If
        Catch ex As Exception
            Cursor = Windows.Forms.Cursors.Default
            ' After a failure, the Excel application, workbook and sheet held in the form fields
            ' are released through clearExcelObjects, along with the local xWkSheet, which this
            ' method does not assign.
            clearExcelObjects(Me.appXL, Me.wbXl, Me.wsXl, xWkSheet, System.Reflection.Missing.Value, Nothing)
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntry_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntry.RowEnter
        Try
            ' Only for a loaded grid: the row named by ColourRow is reset to the default colour
            ' and the newly entered row is highlighted.
            If Me.flagDelete = 1 Then
                SetRowDefaultColor(ColourRow)
                SetSelectionColor(e.RowIndex)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


End Class
