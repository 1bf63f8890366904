' Handles pasting clipboard text into the tool mark grid, plus the grid's edit, mouse, paint and
' row events and the export, import and teacher-selection buttons. A paste reads the clipboard as
' one value per CRLF line, asks at most once whether existing entries may be overwritten, then
' writes line by line down the current column. In mark mode ("M") each line goes through
' CheckMaxMark, and in grade mode ("G") through Check_Grade. The handlers share form state:
' flagDelete = 1 gates most actions on a loaded grid, CellEditFlag is set by the edit events and
' read by the mouse handler, and entryMethod and colIndex choose which columns hold marks.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.Drawing

Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver


    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        With dgvToolMarkEntry
            ' Columns listed in dtcolCount (a DataTable.Select filter on colIndex) can be pasted
            ' into by any user; any other column falls to the ElseIf branch below, which only
            ' users with gLoginUserPowerId 1 reach.
            If dtcolCount.Select("colIndex=" & .CurrentCell.ColumnIndex).Count > 0 Then
                Dim curColIndex As Integer = .CurrentCell.ColumnIndex
                Dim rowindex As Integer = .CurrentCell.RowIndex

                Dim confReplace As Boolean
                Dim msgbox_conf As Object

                Dim lastrowindex As Integer
                Dim maxmark As Double

                Dim flagValid As Boolean

                ' The paste only proceeds when the current cell still matches the PasteCol and
                ' PasteRow values held on the form; otherwise the handler does nothing.
                If PasteCol = curColIndex And PasteRow = rowindex Then

                    Dim s = Clipboard.GetText()
                    Dim lines As String() = Split(s, vbCr & vbLf)
                    ' A clipboard ending in CRLF splits with a trailing empty entry, e.g. "12"
                    ' CRLF "15" CRLF gives "12", "15", "", which is trimmed here to two lines so
                    ' no extra row is touched.
                    If lines(lines.Length - 1) = "" Then  'if last line is blank then decrease the array by 1
                        lines = lines.Take(lines.Length - 1).ToArray
                    End If
                    'Multiline clipboard is used as delimiter
                    If s <> "" Then
                        ' Only text without a tab gets the overwrite check; text holding a tab
                        ' skips it, with confReplace left False, and is still pasted line by line
                        ' below.
                        If InStr(1, s, Chr(9)) = 0 Then
                            'Checking for rows which contains marks in the grid

                            For rowcount = rowindex To rowindex + UBound(lines)
                                ' The check covers the rows the paste will reach, from the current
                                ' row down, and stops at the grid's last row.
                                If rowcount >= .Rows.Count Then
                                    Exit For
                                Else
                                    Dim cellValue As String = ""
                                    If Not .Rows(rowcount).Cells(curColIndex).Value Is Nothing Then
                                        If entryMethod = "M" Then
                                            ' In mark mode only columns 5 through colIndex count
                                            ' as holding an existing mark; other columns leave
                                            ' cellValue empty and never prompt.
                                            If (curColIndex > 4) And (curColIndex <= colIndex) Then
                                                cellValue = .Rows(rowcount).Cells(curColIndex).Value.ToString
                                            End If
                                        Else
                                            ' In other modes a cell holding -99999, the value the
                                            ' right-click handler writes in grade mode, is treated
                                            ' as empty so it does not trigger the prompt.
                                            cellValue = IIf(.Rows(rowcount).Cells(curColIndex).Value.ToString = -99999, "", .Rows(rowcount).Cells(curColIndex).Value.ToString)
                                        End If
                                    End If
                                    If cellValue <> "" Then
                                        ' The first filled cell found raises one prompt. Yes sets
                                        ' confReplace so every pasted cell may be overwritten, No
                                        ' pastes only into blank cells, and Cancel leaves the
                                        ' whole paste undone.
                                        msgbox_conf = MsgBox("Some of the cells have score entry. Are you sure you want to replace it.?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                                        If msgbox_conf = vbYes Then
                                            confReplace = True
                                            Exit For
                                        ElseIf msgbox_conf = vbNo Then
                                            Exit For
                                        Else
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Next 'End Checking for rows which contains marks in the grid
                        End If

                        'Pasting
                        If Not flagValid Then
                            ' flagValid still holds its default False when the check above ends,
                            ' so this loop runs whenever the clipboard holds text.
                            For i = 0 To lines.Length - 1
                                ' The bound mixes an offset with a row count, so the row check at
                                ' the next step is what really stops the loop. Example: rowindex
                                ' 8, 5 lines, 10 rows gives a bound of 10, yet at i = 2
                                ' lastrowindex reaches 10 and the Else branch ends the loop.
                                If i >= IIf(rowindex + lines.Length > .RowCount, .RowCount, rowindex + lines.Length) Then
                                    Exit For
                                End If

                                lastrowindex = rowindex + i

                                If lastrowindex < .Rows.Count Then
                                    flagValid = True
                                    ' Rows whose column 2 is Nothing or empty are skipped without
                                    ' writing anything, though lastrowindex still advances past
                                    ' them.
                                    If Not .Rows(lastrowindex).Cells(2).Value Is Nothing Then
                                        If .Rows(lastrowindex).Cells(2).Value.ToString <> "" Then
                                            If entryMethod = "M" Then
                                                ' A line is valid when it is blank, or numeric
                                                ' between 0 and the max mark. With a max of 50, "55"
                                                ' and "abc" are invalid, and "" passes because
                                                ' Val("") is 0.
                                                maxmark = Val(txtMaxMark.Text)
                                                If Trim(lines(i)) <> "" And Not IsNumeric(lines(i)) Then
                                                    flagValid = False
                                                ElseIf Val(lines(i)) > maxmark Or Val(lines(i)) < 0 Then
                                                    flagValid = False
                                                End If

                                                ' With replacement confirmed, valid lines are
                                                ' written through CheckMaxMark, and an invalid line
                                                ' makes it receive Nothing for that cell.
                                                If confReplace Then
                                                    If flagValid Then
                                                        CheckMaxMark(Trim(lines(i)), lastrowindex, curColIndex)
                                                    Else
                                                        ' flagValid is False in this branch, so the
                                                        ' condition holds for any line and CheckMaxMark
                                                        ' always receives Nothing here.
                                                        If Not IsNumeric(lines(i)) Or (Not flagValid And IsNumeric(lines(i))) Then CheckMaxMark(Nothing, lastrowindex, curColIndex)

                                                    End If

                                                Else
                                                    ' Without replacement only cells that are Nothing or
                                                    ' hold an empty string receive the line. A
                                                    ' non-numeric line passes Nothing to them, while a
                                                    ' numeric out-of-range line leaves them untouched,
                                                    ' and filled cells keep their value.
                                                    If .Rows(lastrowindex).Cells(curColIndex).Value Is Nothing Then
                                                        If flagValid Then
                                                            CheckMaxMark(Trim(lines(i)), lastrowindex, curColIndex)
                                                        Else
                                                            If Not IsNumeric(lines(i)) Then CheckMaxMark(Nothing, lastrowindex, curColIndex)
                                                        End If
                                                    ElseIf Not .Rows(lastrowindex).Cells(curColIndex).Value Is Nothing And .Rows(lastrowindex).Cells(curColIndex).Value.ToString = "" Then
                                                        If flagValid Then
                                                            CheckMaxMark(Trim(lines(i)), lastrowindex, curColIndex)
                                                        Else
                                                            If Not IsNumeric(lines(i)) Then CheckMaxMark(Nothing, lastrowindex, curColIndex)
                                                        End If
                                                    End If
                                                End If
                                            ElseIf entryMethod = "G" Then
                                                ' Grade mode hands the trimmed line, the target
                                                ' cell, the replace choice and flagValid (True at
                                                ' this point) to Check_Grade, which decides what is
                                                ' written.
                                                Check_Grade(Trim(lines(i)), lastrowindex, curColIndex, confReplace, flagValid)
                                            End If
                                        End If
                                    End If


                                Else    'if no more rows then paste to select row index
                                    ' Past the grid's last row, lastrowindex steps back one so the
                                    ' selection below lands on the final row that exists.
                                    lastrowindex = lastrowindex - 1
                                    Exit For
                                End If

                            Next
                            ' After a mark paste the last target cell is selected, the grid takes
                            ' focus and SetSelectionColor highlights that row.
                            If entryMethod = "M" Then
                                .Rows(lastrowindex).Cells(curColIndex).Selected = True
                                .CurrentCell.Selected = True

                                .Focus()
                                SetSelectionColor(lastrowindex)
                            End If

                        End If
                    Else
                        ' Reached when the clipboard holds no text.
                        uMsgE("Nothing to paste")
                    End If
                End If
            ElseIf gLoginUserPowerId = 1 Then


                ' This branch repeats the paste above step for step, for columns outside
                ' dtcolCount, and is reached only by users with gLoginUserPowerId 1.
                Dim curColIndex As Integer = .CurrentCell.ColumnIndex
                Dim rowindex As Integer = .CurrentCell.RowIndex

                Dim confReplace As Boolean
                Dim msgbox_conf As Object

                Dim lastrowindex As Integer
                Dim maxmark As Double

                Dim flagValid As Boolean

                If PasteCol = curColIndex And PasteRow = rowindex Then

                    Dim s = Clipboard.GetText()
                    Dim lines As String() = Split(s, vbCr & vbLf)
                    If lines(lines.Length - 1) = "" Then  'if last line is blank then decrease the array by 1
                        lines = lines.Take(lines.Length - 1).ToArray
                    End If
                    'Multiline clipboard is used as delimiter
                    If s <> "" Then
                        If InStr(1, s, Chr(9)) = 0 Then
                            'Checking for rows which contains marks in the grid

                            For rowcount = rowindex To rowindex + UBound(lines)
                                If rowcount >= .Rows.Count Then
                                    Exit For
                                Else
                                    Dim cellValue As String = ""
                                    If Not .Rows(rowcount).Cells(curColIndex).Value Is Nothing Then
                                        If entryMethod = "M" Then
                                            If (curColIndex > 4) And (curColIndex <= colIndex) Then
                                                cellValue = .Rows(rowcount).Cells(curColIndex).Value.ToString
                                            End If
                                        Else
                                            cellValue = IIf(.Rows(rowcount).Cells(curColIndex).Value.ToString = -99999, "", .Rows(rowcount).Cells(curColIndex).Value.ToString)
                                        End If
                                    End If
                                    If cellValue <> "" Then
                                        msgbox_conf = MsgBox("Some of the cells have score entry. Are you sure you want to replace it.?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                                        If msgbox_conf = vbYes Then
                                            confReplace = True
                                            Exit For
                                        ElseIf msgbox_conf = vbNo Then
                                            Exit For
                                        Else
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Next 'End Checking for rows which contains marks in the grid
                        End If

                        'Pasting
                        If Not flagValid Then
                            For i = 0 To lines.Length - 1
                                If i >= IIf(rowindex + lines.Length > .RowCount, .RowCount, rowindex + lines.Length) Then
                                    Exit For
                                End If

                                lastrowindex = rowindex + i

                                If lastrowindex < .Rows.Count Then
                                    flagValid = True
                                    If Not .Rows(lastrowindex).Cells(2).Value Is Nothing Then
                                        If .Rows(lastrowindex).Cells(2).Value.ToString <> "" Then
                                            If entryMethod = "M" Then
                                                maxmark = Val(txtMaxMark.Text)
                                                If Trim(lines(i)) <> "" And Not IsNumeric(lines(i)) Then
                                                    flagValid = False
                                                ElseIf Val(lines(i)) > maxmark Or Val(lines(i)) < 0 Then
                                                    flagValid = False
                                                End If

                                                If confReplace Then
                                                    If flagValid Then
                                                        CheckMaxMark(Trim(lines(i)), lastrowindex, curColIndex)
                                                    Else
                                                        If Not IsNumeric(lines(i)) Or (Not flagValid And IsNumeric(lines(i))) Then CheckMaxMark(Nothing, lastrowindex, curColIndex)

                                                    End If

                                                Else
                                                    If .Rows(lastrowindex).Cells(curColIndex).Value Is Nothing Then
                                                        If flagValid Then
                                                            CheckMaxMark(Trim(lines(i)), lastrowindex, curColIndex)
                                                        Else
                                                            If Not IsNumeric(lines(i)) Then CheckMaxMark(Nothing, lastrowindex, curColIndex)
                                                        End If
                                                    ElseIf Not .Rows(lastrowindex).Cells(curColIndex).Value Is Nothing And .Rows(lastrowindex).Cells(curColIndex).Value.ToString = "" Then
                                                        If flagValid Then
                                                            CheckMaxMark(Trim(lines(i)), lastrowindex, curColIndex)
                                                        Else
                                                            If Not IsNumeric(lines(i)) Then CheckMaxMark(Nothing, lastrowindex, curColIndex)
                                                        End If
                                                    End If
                                                End If
                                            ElseIf entryMethod = "G" Then
                                                Check_Grade(Trim(lines(i)), lastrowindex, curColIndex, confReplace, flagValid)
                                            End If
                                        End If
                                    End If


                                Else    'if no more rows then paste to select row index
                                    lastrowindex = lastrowindex - 1
                                    Exit For
                                End If

                            Next
                            If entryMethod = "M" Then
                                .Rows(lastrowindex).Cells(curColIndex).Selected = True
                                .CurrentCell.Selected = True

                                .Focus()
                                SetSelectionColor(lastrowindex)
                            End If

                        End If
                    Else
                        uMsgE("Nothing to paste")
                    End If
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' CellEditFlag stays True while a cell is in edit mode; CellMouseDown reads it to react only
    ''' to right-clicks on the cell being edited.
    ''' </summary>
    Private Sub dgvToolMarkEntry_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvToolMarkEntry.CellBeginEdit
        CellEditFlag = True
    End Sub

    Private Sub dgvToolMarkEntry_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvToolMarkEntry.CellEndEdit
        CellEditFlag = False
    End Sub

    ''' <summary>
    ''' A right-click on the cell being edited, in mark columns 5 through colIndex, sends Esc to
    ''' cancel the edit. In mark mode it then sets MouseRightClick for other code to read. In grade
    ''' mode it writes -99999, which the paste check treats as blank, and recalculates with
    ''' CalculateGrade(0, 0).
    ''' </summary>
    Private Sub dgvToolMarkEntry_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvToolMarkEntry.CellMouseDown
        If flagDelete = 1 Then
            If (e.RowIndex = dgvToolMarkEntry.CurrentCell.RowIndex) And (e.ColumnIndex = dgvToolMarkEntry.CurrentCell.ColumnIndex) Then
                If CellEditFlag And e.Button = Windows.Forms.MouseButtons.Right Then
                    If entryMethod = "M" Then
                        If (dgvToolMarkEntry.CurrentCell.ColumnIndex > 4) And (dgvToolMarkEntry.CurrentCell.ColumnIndex <= colIndex) Then
                            SendKeys.Send("{Esc}")
                            MouseRightClick = True
                        End If

                    End If
                End If

                If CellEditFlag And entryMethod = "G" And e.Button = Windows.Forms.MouseButtons.Right Then
                    If (dgvToolMarkEntry.CurrentCell.ColumnIndex > 4) And (dgvToolMarkEntry.CurrentCell.ColumnIndex <= colIndex) Then
                        SendKeys.Send("{Esc}")

                        dgvToolMarkEntry.CurrentRow.Cells(dgvToolMarkEntry.CurrentCell.ColumnIndex).Value = -99999


                        CalculateGrade(0, 0)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The blank-report option exports without further checks. Otherwise checkMarkEntryDone(1) must
    ''' pass and getIds must run first, because trialEntryById is tested right after it. Export then
    ''' needs either no saved entry (-1) with isValidEntry(0) False, or a saved entry with
    ''' valueChanged False, so unsaved edits are never exported. Everything is refused once
    ''' sub-subject settings are done.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            If flagDelete = 1 Then
                If Not isSubSubjectSettingsDone() Then
                    If chkBlankRpt.Checked Then
                        export()
                    Else
                        If checkMarkEntryDone(1) Then
                            getIds(Nothing)

                            ' When neither condition holds, the user is sent to Save and the
                            ' export stops.
                            If (trialEntryById = -1 And Not isValidEntry(0)) Then
                                export()
                            ElseIf (trialEntryById <> -1 And Not valueChanged) Then
                                export()
                            Else
                                uMsgE("Save changes you have made")
                                btnSave.Focus()
                                Exit Sub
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
            ' The cursor is reset before the error is reported, since export may have left it
            ' changed.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Draws an extra band over the column headers with the values from maxList; a row index of -1
    ''' in GetCellDisplayRectangle returns a column's header rectangle.
    ''' </summary>
    Private Sub dgvToolMarkEntry_Paint(sender As Object, e As PaintEventArgs) Handles dgvToolMarkEntry.Paint
        Dim parts As Integer
        Dim count As Integer
        Dim i As Integer
        Try
            If flagDelete = 1 Then
                ' Mark columns start at index 5, and parts sets the last column reached; with
                ' colIndex 10, parts is 11.
                parts = colIndex + 1
                count = 0
                i = 5
                If cboPart.Tag <> Nothing Then
                    ' For Part 1 each column from 5 to parts gets its own 60-pixel label with no
                    ' background fill. With parts 11 that is columns 5 to 11, using maxList items
                    ' 0 to 6, so maxList needs that many items.
                    If cboPart.Tag = gcnstPart1Id Then

                        Do While i <= parts
                            Dim r1 As Rectangle = dgvToolMarkEntry.GetCellDisplayRectangle(i, -1, True)

                            r1.X = r1.X + 1
                            r1.Y = r1.Y + 1
                            r1.Width = r1.Width - 2
                            r1.Height = 60

                            Using p As New Pen(SystemColors.ActiveBorder)

                                e.Graphics.DrawLine(p, r1.X, r1.Bottom, r1.Right, r1.Bottom)
                            End Using

                            Using format As StringFormat = New StringFormat, textBrush As New SolidBrush(dgvToolMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor)
                                format.Alignment = StringAlignment.Center
                                format.LineAlignment = StringAlignment.Center

                                e.Graphics.DrawString(maxList.Item(count), dgvToolMarkEntry.ColumnHeadersDefaultCellStyle.Font, textBrush, r1, format)
                            End Using

                            count += 1
                            i += 1
                        Loop
                    ElseIf entryMethod = "M" Then
                        ' Otherwise, in mark mode, each label spans two adjacent columns, is 40
                        ' pixels high over a filled background, and the loop steps three columns
                        ' at a time. With parts 11 labels cover columns 5-6 and 8-9 using maxList
                        ' items 0 and 1.
                        Do While i < parts
                            Dim r1 As Rectangle = dgvToolMarkEntry.GetCellDisplayRectangle(i, -1, True)
                            ' The next column's width is added so the label spans both columns of
                            ' the pair.
                            Dim w2 As Integer = dgvToolMarkEntry.GetCellDisplayRectangle(i + 1, -1, True).Width
                            r1.X = r1.X + 1
                            r1.Y = r1.Y + 1
                            r1.Width = r1.Width + w2 - 2
                            r1.Height = 40

                            Using p As New Pen(SystemColors.ActiveBorder)

                                e.Graphics.DrawLine(p, r1.X, r1.Bottom, r1.Right, r1.Bottom)
                            End Using
                            Using backBrush As New SolidBrush(dgvToolMarkEntry.ColumnHeadersDefaultCellStyle.BackColor)
                                e.Graphics.FillRectangle(backBrush, r1)
                            End Using
                            Using format As StringFormat = New StringFormat, textBrush As New SolidBrush(dgvToolMarkEntry.ColumnHeadersDefaultCellStyle.ForeColor)
                                format.Alignment = StringAlignment.Center
                                format.LineAlignment = StringAlignment.Center

                                e.Graphics.DrawString(maxList.Item(count), dgvToolMarkEntry.ColumnHeadersDefaultCellStyle.Font, textBrush, r1, format)
                            End Using
                            count += 1
                            i += 3
                        Loop
                    End If
                End If

            End If
            Exit Sub
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' SelectTeacher opens the teacher picker for the "CheckedBy" position and returns its choice
    ''' in gSelectReturnId, where -1 means nothing was chosen and the combo stays as it was.
    ''' </summary>
    Private Sub btnCheckedTeacher_Click(sender As Object, e As EventArgs) Handles btnCheckedTeacher.Click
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

    Private Sub cboCheckedBy_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCheckedBy.KeyDown
        Try
            ' Pressing Enter moves focus on to Save.
            If e.KeyValue = Keys.Enter Then btnSave.Focus()

            Exit Sub
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCheckedTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles btnCheckedTeacher.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then btnSave.Focus()

            Exit Sub
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPopupTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles btnPopupTeacher.KeyDown
        Try
            ' Enter moves focus along the chain from the teacher popup button to the checked-by
            ' combo, whose own Enter handler goes on to Save.
            If e.KeyValue = Keys.Enter Then cboCheckedBy.Focus()

            Exit Sub
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTeacher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTeacher.SelectedIndexChanged
        ' Focus is returned to the combo after a selection change, which may be set from code as
        ' in the teacher picker above.
        cboTeacher.Focus()
    End Sub

    Private Sub cboCheckedBy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCheckedBy.SelectedIndexChanged
        cboCheckedBy.Focus()
    End Sub

    ''' <summary>
    ''' The previously highlighted row, tracked in ColourRow, is restored to its default colour
    ''' before the entered row is highlighted, so only one row carries the selection colour.
    ''' </summary>
    Private Sub dgvToolMarkEntry_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvToolMarkEntry.RowEnter
        If flagDelete = 1 Then
            SetRowDefaultColor(ColourRow)
            SetSelectionColor(e.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Import needs a loaded grid, IsRankGeneratedSave(1) returning False, sub-subject settings not
    ''' yet done and checkMarkEntryDone(2) passing, in that order.
    ''' </summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Dim importSheet As Microsoft.Office.Interop.Excel.Worksheet
        Try
            If flagDelete = 1 Then
                If Not IsRankGeneratedSave(1) Then
                    If Not isSubSubjectSettingsDone() Then
                        If checkMarkEntryDone(2) Then
                            Import()
                        End If
                    Else
                        uMsgE("Cannot Import; Sub Subject Mark Entry already done")
                    End If
                End If
            Else
                uMsgE("No data to import")
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' On failure the form's Excel application, workbook and worksheet objects are released
            ' through clearExcelObjects before the error is reported.
            clearExcelObjects(appXL, wbXl, wsXl, importSheet, System.Reflection.Missing.Value, Nothing)
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
