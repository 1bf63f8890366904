' Checks and fills marks in the dgvSubSubjectToolMarkEntry grid, handles picking the checking
' teacher, asks before closing with unsaved changes, and pastes a clipboard column of marks into
' the grid. The grid editor handlers set attendance with the P and A keys, enabling or clearing
' the mark columns 5 through colIndex, and pass typed marks to findGrandMarks or recalculate
' totals through calculateGrandTotal. They share the form fields valueChanged and MouseRightClick:
' the key and edit handlers set valueChanged, and the closing handler reads it to decide whether
' to prompt. The paste item writes each clipboard line into successive rows through CheckMaxMark.
Imports System.Threading.Thread


Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form


#Region "Dgv Validate Code"

    ''' <summary>
    ''' A lone decimal point is not a mark, so the cell's value is emptied instead of being kept as
    ''' ".".
    ''' </summary>
    Private Sub dgvTxbx_CheckDot(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If sender.text = "." Then
                dgvSubSubjectToolMarkEntry.CurrentCell.Value = Nothing
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Every key pressed in the editor, including navigation keys, sets valueChanged, so the close
    ''' prompt can appear even when no mark was altered.
    ''' </summary>
    Private Sub dgvTxbx_AllowKeys(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            valueChanged = True

            With dgvSubSubjectToolMarkEntry
                Dim iCol As Integer = 0
                ' The loop runs iCol from 1 to colIndex - 4 and so touches cells 5 through
                ' colIndex. For example, colIndex 8 unlocks cells 5 to 8; if colIndex is below 5,
                ' no cell is touched.
                If e.KeyValue = Keys.P Then
                    sender.text = "P"
                    .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Green

                    For iColumnIndex = 5 To colIndex
                        iCol = iCol + 1
                        .CurrentRow.Cells(4 + iCol).ReadOnly = False
                    Next

                ElseIf e.KeyValue = Keys.A Then
                    sender.text = "A"
                    For iColumnIndex = 5 To colIndex
                        iCol = iCol + 1
                        .CurrentRow.Cells(4 + iCol).ReadOnly = True

                        .CurrentRow.Cells(4 + iCol).Value = Nothing
                    Next

                    ' After the loop iCol equals colIndex - 4, so these lines clear the four cells
                    ' colIndex + 1 to colIndex + 4 (9 to 12 when colIndex is 8). If those columns
                    ' do not exist, errorTrap reports the exception.
                    .CurrentRow.Cells(4 + iCol + 1).Value = Nothing
                    .CurrentRow.Cells(4 + iCol + 2).Value = Nothing
                    .CurrentRow.Cells(4 + iCol + 3).Value = Nothing
                    .CurrentRow.Cells(4 + iCol + 4).Value = Nothing
                    .CurrentRow.Cells(cxAttendance).Style.ForeColor = Color.Red


                End If

            End With
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub dgvTxbx_CheckMaxMark(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' A right-click edit is discarded: the text is blanked, the flag is reset for the next
            ' edit, and no check or total update runs.
            If MouseRightClick = True Then
                MouseRightClick = False
                sender.text = ""
                Exit Sub
            End If

            ' The attendance letters P and A are left to dgvTxbx_AllowKeys and are not checked as
            ' marks.
            If sender.text <> "P" AndAlso sender.text <> "A" Then
                If (sender.text <> "" And sender.text <> ".") Then
                    valueChanged = True
                    ' findGrandMarks receives the typed text with the current row and column. When
                    ' it returns False, the text is cleared and the same cell is selected again so
                    ' the user can re-enter it.
                    If Not findGrandMarks(sender.text, dgvSubSubjectToolMarkEntry.CurrentCell.RowIndex, dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex) Then

                        uMsgE("Check Mark")
                        sender.text = Nothing
                        dgvSubSubjectToolMarkEntry.CurrentRow.Cells(dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex).Selected = True

                        Exit Sub
                    End If
                Else
                    ' An empty or "." entry also blanks the two cells to its right, but only when
                    ' the part is not gcnstPart1Id and the entry method is "M". Grand totals are
                    ' then recalculated in either case.
                    If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then

                        dgvSubSubjectToolMarkEntry.CurrentRow.Cells(dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex + 1).Value = Nothing
                        dgvSubSubjectToolMarkEntry.CurrentRow.Cells(dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex + 2).Value = Nothing
                    End If

                    calculateGrandTotal(0, True, 9999, 9999)
                End If


            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub dgvTxbx_Decimal(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Key filtering is done entirely by decimalTextBox; this handler only forwards the event.
        Call decimalTextBox(sender, False, e, 2, False)
    End Sub

#End Region

#Region "Cbo Event Code"

    Private Sub cboTeacher_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTeacher.SelectedIndexChanged
        cboTeacher.Focus()
    End Sub

    Private Sub cboCheckedBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCheckedBy.SelectedIndexChanged
        cboCheckedBy.Focus()
    End Sub

#End Region

#Region "Teacher Code"

    ''' <summary>
    ''' popupPosition must be set before SelectTeacher runs, and gSelectReturnId is read after it
    ''' returns. A value of -1 leaves cboCheckedBy unchanged.
    ''' </summary>
    Private Sub btnCheckedTeacher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckedTeacher.Click
        Try
            popupPosition = "CheckedBy"
            SelectTeacher()

            If gSelectReturnId <> -1 Then
                cboCheckedBy.SelectedValue = CInt(gSelectReturnId)
                cboCheckedBy.Focus()
            End If

            Exit Sub
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub


#End Region

    Private Sub frmSubSubjectToolMarkEntry_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The prompt appears only when flagDelete is 1 and a change was made. Yes saves and
            ' lets the close go on only if the save succeeds or there are no marks to lose, while
            ' Cancel keeps the form open.
            If flagDelete = 1 And valueChanged Then

                Dim intReply As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If intReply = System.Windows.Forms.DialogResult.Yes Then
                    ' PerformClick raises the save button's Click synchronously, so saveSucceeded
                    ' is already updated when the next line reads it.
                    btnSave.PerformClick()
                    e.Cancel = Not saveSucceeded AndAlso isValidEntry(0)
                ElseIf intReply = System.Windows.Forms.DialogResult.No Then
                    e.Cancel = False
                ElseIf intReply = System.Windows.Forms.DialogResult.Cancel Then
                    e.Cancel = True

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Only users whose gLoginUserPowerId is 1 can paste, and only when the current cell is the one
    ''' recorded in PasteCol and PasteRow.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click

        With dgvSubSubjectToolMarkEntry
            Dim cRow As Integer
            Dim validate, isCtrlKey As Boolean
            If gLoginUserPowerId <> 1 Then Exit Sub

            Dim intColumn = .CurrentCell.ColumnIndex
            Dim intRow = .CurrentCell.RowIndex

            If PasteCol <> intColumn Or PasteRow <> intRow Then Exit Sub
            Dim strv As String = Clipboard.GetText()
            Dim array() As String = Split(strv, vbCrLf)

            ' Copied columns usually end with a line break, which leaves an empty last element.
            ' Dropping it stops a blank value from being pasted into the row after the block.
            If array(array.Length - 1) = "" Then array = array.Take(array.Length - 1).ToArray()

            If strv <> "" Then

                ' Text without tabs is treated as one column. The rows it will cover are scanned,
                ' and the first non-empty cell in a mark column (5 through colIndex) triggers a
                ' single prompt.
                If InStr(1, strv, vbTab) = 0 Then
                    For er As Integer = intRow To intRow + UBound(array) Step 1
                        If er >= .Rows.Count Then Exit For

                        Dim Cells As String = ""
                        If .Rows(er).Cells(intColumn).Value IsNot Nothing Then

                            If intColumn > 4 And intColumn <= Me.colIndex Then
                                Cells = .Rows(er).Cells(intColumn).Value.ToString()
                            End If
                        End If


                        If Cells <> "" Then

                            ' OkCancel Or AbortRetryIgnore gives the YesNoCancel buttons. Yes
                            ' overwrites existing marks, No fills only empty cells, and Cancel
                            ' abandons the paste.
                            Dim msgval = MsgBox("Some of the cells have score entry. Are you sure you want to replace it.?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")

                            If msgval = MsgBoxResult.Yes Then
                                isCtrlKey = True
                                Exit For
                            ElseIf msgval = MsgBoxResult.No Then
                                Exit For
                            Else
                                Exit Sub
                            End If
                        End If
                    Next
                End If

                If validate = False Then

                    For ea As Integer = 0 To array.Length - 1 Step 1
                        If ea >= IIf(intRow + array.Length > .RowCount, .RowCount, intRow + array.Length) Then
                            Exit For
                        Else
                            cRow = intRow + ea

                            If cRow < .Rows.Count Then
                                Dim isDblVal As Boolean = True
                                ' Rows with no admission number are skipped, but they still use up
                                ' their clipboard line.
                                If .Rows(cRow).Cells(cxAdmissionNo).Value IsNot Nothing Then
                                    If .Rows(cRow).Cells(cxAdmissionNo).Value.ToString() <> "" Then
                                        Dim maxMark As Double = Val(Me.txtMaxMark.Text)

                                        ' A line is accepted when it is blank or numeric from 0 to
                                        ' the value in txtMaxMark. For example, with a maximum of
                                        ' 50, "45" and "" pass, while "55" and "abc" fail.
                                        If Trim(array(ea)) <> "" And IsNumeric(array(ea)) = False Then
                                            isDblVal = False
                                        ElseIf Val(array(ea)) > maxMark Or Val(array(ea)) < 0 Then
                                            isDblVal = False
                                        End If

                                        ' In overwrite mode every rejected line clears the cell,
                                        ' so a value that is out of range replaces an existing
                                        ' mark with Nothing.
                                        If isCtrlKey Then
                                            If isDblVal Then
                                                CheckMaxMark(Trim(array(ea)), cRow, intColumn)
                                            ElseIf Not IsNumeric(array(ea)) Or Not isDblVal And IsNumeric(array(ea)) Then
                                                CheckMaxMark(Nothing, cRow, intColumn)
                                            End If
                                        Else
                                            ' Without overwrite, only cells that are Nothing or
                                            ' empty are written. A non-numeric line clears them,
                                            ' while a numeric line that is out of range leaves
                                            ' them as they are.
                                            If .Rows(cRow).Cells(intColumn).Value Is Nothing Then
                                                If isDblVal Then
                                                    CheckMaxMark(Trim(array(ea)), cRow, intColumn)
                                                ElseIf Not IsNumeric(array(ea)) Then
                                                    CheckMaxMark(Nothing, cRow, intColumn)
                                                End If

                                            ElseIf Not .Rows(cRow).Cells(intColumn).Value Is Nothing And .Rows(cRow).Cells(intColumn).Value.ToString() = "" Then
                                                If isDblVal Then
                                                    CheckMaxMark(Trim(array(ea)), cRow, intColumn)
                                                ElseIf Not IsNumeric(array(ea)) Then
                                                    CheckMaxMark(Nothing, cRow, intColumn)
                                                End If
                                            End If
                                        End If

                                    End If
                                End If
                            Else
                                ' The last real row is kept so that the selection after the loop
                                ' points at an existing row.
                                cRow = cRow - 1
                                Exit For
                            End If
                        End If

                    Next
                    ' In entry method "M", the selection and highlight move to the last row
                    ' reached by the paste.
                    If entryMethod = "M" Then
                        .Rows(cRow).Cells(intColumn).Selected = True
                        .CurrentCell.Selected = True
                        .Focus()
                        SetSelectionColor(cRow)
                    End If
                End If
            Else
                ' This message is shown only when the clipboard held no text.
                uMsgE("Nothing to paste")
            End If
        End With
    End Sub


End Class
