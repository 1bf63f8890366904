' Handles the keyboard, mouse and closing events of the tool mark entry form, and sends every
' caught exception to errorTrap with the tag "Item". Pressing Enter moves focus along a fixed
' chain of selection controls that ends at the View button, while Delete and Backspace are handled
' in the grid's mark columns, which run from column 5 to colIndex. Closing the form and toggling
' chkAvoidStudents both check the flags flagDelete and valueChanged, then either save through
' btnSave.PerformClick or reload through initSet. Header painting is shifted down 60 pixels and
' redrawn on resize and scroll, and a mouse-up on a mark cell records PasteRow and PasteCol for
' the copy-and-paste menu.
Imports eSSOnline.Common
Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''Copy and paste..

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The prompt appears only when flagDelete is 1 and valueChanged is True; otherwise the
            ' form closes at once, and choosing Cancel matches neither branch, so the form stays
            ' open.
            If flagDelete = 1 And valueChanged = True Then
                Dim result As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If result = Windows.Forms.DialogResult.Yes Then
                    ' PerformClick runs the save button's Click handler before Close is called,
                    ' and Close then raises FormClosing, which tests the same two flags again.
                    btnSave.PerformClick()
                    Me.Close()
                ElseIf result = Windows.Forms.DialogResult.No Then
                    ' Clearing valueChanged before Close makes the FormClosing test false, so the
                    ' user is not asked a second time.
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

    Private Sub dgvToolMarkEntry_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvToolMarkEntry.KeyDown
        Try
            With dgvToolMarkEntry
                ' Only mark columns are handled: indexes above 4 up to colIndex, and only when
                ' entryMethod is "M" and the column is not listed in colGradeIndexList.
                If .CurrentCell.ColumnIndex > 4 And .CurrentCell.ColumnIndex <= colIndex Then
                    If entryMethod = "M" Then
                        If colGradeIndexList.Contains(.CurrentCell.ColumnIndex) = False Then
                            ' Key code 46 is Delete, which clears the mark through this handler.
                            If e.KeyValue = 46 Then
                                ' When dtcolCount has rows, the cell is cleared only if one of
                                ' them has colIndex equal to the current column; when it has none,
                                ' any mark column may be cleared.
                                If dtcolCount.Rows.Count > 0 Then
                                    If dtcolCount.Select("colIndex=" & .CurrentCell.ColumnIndex).Count > 0 Then
                                        .CurrentCell.Value = Nothing
                                        ' For any part other than gcnstPart1Id a mark spans three
                                        ' adjacent columns, so the two cells to its right are
                                        ' cleared with it.
                                        If cboPart.Tag <> gcnstPart1Id Then
                                            .CurrentRow.Cells(.CurrentCell.ColumnIndex + 1).Value = Nothing
                                            .CurrentRow.Cells(.CurrentCell.ColumnIndex + 2).Value = Nothing
                                        End If
                                        ' Totals are recomputed after each clear so the grand
                                        ' total matches the emptied cells.
                                        calculateGrandTotal(0, True, 9999, 9999)
                                    End If
                                Else
                                    .CurrentCell.Value = Nothing
                                    If cboPart.Tag <> gcnstPart1Id Then
                                        .CurrentRow.Cells(.CurrentCell.ColumnIndex + 1).Value = Nothing
                                        .CurrentRow.Cells(.CurrentCell.ColumnIndex + 2).Value = Nothing
                                    End If
                                    calculateGrandTotal(0, True, 9999, 9999)
                                End If
                            ElseIf e.KeyValue = 8 Then
                                e.Handled = True
                            End If
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            ' The reload runs only when the division box itself is the active control, so
            ' selection changes made from code while another control is active do not trigger
            ' initSet.
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    If cboDivision.SelectedValue <> Nothing Then
                        ' initSet reloads the form for the new division; the delete permission is
                        ' then read again and focus is returned to the division box.
                        initSet()
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                        cboDivision.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            ' Key code 13 is Enter. The Enter handlers move focus one step at a time through
            ' course, division, part, subject, option, assessment, term, trial, chkAvoidStudents
            ' and btnView.
            If e.KeyValue = 13 Then
                cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = 13 Then
                ' The part box is skipped when it is disabled, just as the option box is skipped
                ' after subject.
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
    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = 13 Then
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
    Private Sub cboOption_KeyDown(sender As Object, e As KeyEventArgs) Handles cboOption.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = 13 Then
                chkAvoidStudents.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkAvoidStudents_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAvoidStudents.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub frmToolMarkEntry_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The same two flags as in btnClose_Click decide whether to ask; when either is unset,
            ' e.Cancel is left untouched and the form closes.
            If flagDelete = 1 And valueChanged = True Then
                Dim result As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If result = Windows.Forms.DialogResult.Yes Then
                    btnSave.PerformClick()
                    ' After saving, closing is cancelled only when saveSucceeded is False and
                    ' isValidEntry(0) returns True; a successful save, or a failed save with
                    ' isValidEntry(0) False, lets the form close.
                    e.Cancel = Not saveSucceeded AndAlso isValidEntry(0)
                ElseIf result = Windows.Forms.DialogResult.No Then
                    e.Cancel = False
                ElseIf result = Windows.Forms.DialogResult.Cancel Then
                    ' Cancel keeps the form open with its unsaved values.
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkAvoidStudents_CheckedChanged(sender As Object, e As EventArgs) Handles chkAvoidStudents.CheckedChanged
        Try
            ' Unlike closing, this prompt offers no Cancel, so toggling the checkbox always ends
            ' in initSet, after saving on Yes or dropping the edits on No.
            If flagDelete = 1 And valueChanged = True Then
                Dim result As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = Windows.Forms.DialogResult.Yes Then
                    btnSave.PerformClick()
                    initSet()
                ElseIf result = Windows.Forms.DialogResult.No Then
                    initSet()
                End If
            Else
                initSet()
            End If
            ' Focus returns to the checkbox after initSet so that keyboard navigation continues
            ' from it.
            Me.chkAvoidStudents.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvToolMarkEntry_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvToolMarkEntry.CellPainting
        Try
            ' Only column header cells are repainted: RowIndex -1 is the header row, and
            ' ColumnIndex -1 would be the top-left corner cell, which keeps its default painting.
            If e.RowIndex = -1 AndAlso e.ColumnIndex > -1 Then
                ''Get the area of the column header
                Dim rect As Rectangle = e.CellBounds
                ''Get the second row as we want the text to come under the first row
                rect.Y = rect.Y + 60 '' one rows height
                ' For a header cell whose bounds start at Y 0, the background and content are
                ' drawn from Y 60 to 120, and this handler leaves the strip above unpainted.
                rect.Height = 60
                '' Now repaint the background
                e.PaintBackground(rect, True)
                '' Repaint the content
                e.PaintContent(rect)
                '' Set handled to true so that the default processing doesnt happen
                e.Handled = True
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvToolMarkEntry_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvToolMarkEntry.ColumnWidthChanged
        Try
            ' The top 60 pixels of the whole display area are invalidated after a width change, so
            ' the header strip is redrawn across every column and not only the resized one.
            Dim rect As Rectangle = dgvToolMarkEntry.DisplayRectangle
            rect.Height = 60 '' To set this region as invalid
            '' Now invalidate the above rect so that repaint happens
            dgvToolMarkEntry.Invalidate(rect)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvToolMarkEntry_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvToolMarkEntry.Scroll
        Try
            ' Scrolling moves the header cells, so the same 60-pixel strip is invalidated to keep
            ' it current.
            Dim rect As Rectangle = dgvToolMarkEntry.DisplayRectangle
            rect.Height = 60 '' To set this region as invalid
            '' Now invalidate the above rect so that repaint happens
            dgvToolMarkEntry.Invalidate(rect)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Public Sub update(ByVal wMsg As String, ByVal wParam As String, ByVal lParam As String, ByVal sendby As String) Implements IObserver.update
        ' Only the "<TOOLMARKENTRY>" message reloads the form; every other message is ignored.
        Select Case wMsg
            Case "<TOOLMARKENTRY>"
                initSet()
        End Select
    End Sub

    Private Sub dgvToolMarkEntry_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvToolMarkEntry.CellContentClick
        Try
            ' Clicks on the header row (RowIndex -1) are ignored.
            If e.RowIndex <> -1 Then
                Dim des As String = String.Empty
                ' The column at colIndex + 5 opens the description entry for the clicked row.
                If e.ColumnIndex = colIndex + 5 Then
                    ' The admission number is read from column 2 and serves as the key into
                    ' htdesList; an empty description is passed when that key has no entry yet.
                    Dim admissionno As Long = dgvToolMarkEntry.Rows(e.RowIndex).Cells(2).Value
                    If htdesList.ContainsKey(admissionno) = True Then
                        des = htdesList.Item(admissionno)
                    End If
                    frmTrialMarkEntryDescription.des = des
                    frmTrialMarkEntryDescription.admissionNo = admissionno
                    frmTrialMarkEntryDescription.FromForm = "frmToolMarkEntry"
                    ' ShowDialog blocks until the description form closes, so the lookup after it
                    ' sees any entry added to or removed from htdesList in the meantime.
                    frmTrialMarkEntryDescription.ShowDialog()
                    frmTrialMarkEntryDescription.BringToFront()
                    ' Rows with a stored description are shaded lavender and the rest are reset to
                    ' white, so the cell colour shows which students have one.
                    If htdesList.Contains(admissionno) = True Then
                        dgvToolMarkEntry.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.FromArgb(185, 173, 220)
                    Else
                        dgvToolMarkEntry.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.White
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvToolMarkEntry_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvToolMarkEntry.CellMouseUp
        ''Copy and Paste......
        PasteRow = 0
        ' Both paste coordinates are reset on every mouse-up and stay 0 unless a valid mark cell
        ' sets them below.
        PasteCol = 0

        With dgvToolMarkEntry
            If e.RowIndex >= 0 Then
                ' Rows whose column 2 is empty or 0 never get the paste menu; the menu is hidden
                ' and the handler returns.
                If .Rows(e.RowIndex).Cells(2).Value IsNot Nothing Then
                    If .Rows(e.RowIndex).Cells(2).Value = 0 Then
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

                ' For part gcnstPart1Id, every column from 5 to colIndex is a paste target, but
                ' only on a right-click of the current cell while cells are selected.
                If cboPart.Tag = gcnstPart1Id And (e.ColumnIndex > 4 And e.ColumnIndex <= colIndex) Then
                    If e.Button = MouseButtons.Right Then
                        If .SelectedCells.Count > 0 AndAlso (.CurrentCell.RowIndex = e.RowIndex And .CurrentCell.ColumnIndex = e.ColumnIndex) Then
                            PasteRow = e.RowIndex
                            PasteCol = e.ColumnIndex
                            .ContextMenuStrip = Me.ContextMenuStrip1
                            Exit Sub
                        End If
                    End If
                ElseIf cboPart.Tag <> gcnstPart1Id Then
                    Dim m_STOP As Boolean = False
                    ' With entryMethod "M" the loop adds 2 and Next adds 1, so only the first
                    ' column of each three-column group matches: with colIndex 13 it checks 5, 8
                    ' and 11, and a click on column 6 finds no target. Otherwise every column from
                    ' 5 to colIndex matches.
                    For i = 5 To colIndex
                        If e.ColumnIndex = i Then
                            m_STOP = True
                            Exit For
                        ElseIf entryMethod = "M" Then
                            i += 2
                        End If
                    Next
                    If m_STOP = True Then
                        ' This branch does not test the mouse button; any click on the current
                        ' cell in a matching column sets the target and assigns ContextMenuStrip1.
                        If .CurrentCell.RowIndex = e.RowIndex And .CurrentCell.ColumnIndex = e.ColumnIndex Then
                            PasteRow = e.RowIndex
                            PasteCol = e.ColumnIndex
                            .ContextMenuStrip = Me.ContextMenuStrip1
                            Exit Sub
                        End If
                    End If

                End If
            End If

            ' Every path that reaches this point leaves PasteRow and PasteCol at 0; the menu is
            ' only hidden and stays assigned to the grid.
            If .ContextMenuStrip IsNot Nothing Then
                .ContextMenuStrip.Hide()
            End If
        End With


    End Sub

    Private Sub dtpDate_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpDate.KeyDown
        Try
            ' A second Enter chain runs from the date picker to the teacher box and then to
            ' cboCheckedBy.
            If e.KeyValue = 13 Then
                cboTeacher.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTeacher.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
