' Pastes clipboard text into one column of the mark-entry grid and exports the marks report. The
' paste handler runs only when the current cell equals PasteRow/PasteCol. It then splits the
' clipboard into lines and asks once before replacing existing entries. Each line is checked and
' passed to CheckMaxMark in mark mode or to Check_Grade in grade mode, one grid row per line.
' Before export, the export handler checks flagDelete, the sub-subject settings, the blank-report
' box, the mark-entry state and unsaved changes.
Imports Microsoft.Reporting.WinForms

Imports System.Windows.Forms.DataGridView


Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Pastes one clipboard line per row, starting at the current cell and going down the same
    ''' column. The second half of the method repeats the same steps for a different permission
    ''' case.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Dim inte_count As Integer
        Dim exit_status As Boolean
        Dim exit_deletestatus As Boolean
        Dim main_exit_status As Boolean
        Dim itemArray As String
        Dim cbd As String
        Dim ars() As String
        Dim abvalue As Double
        Dim ik_counter1 As Integer
        Dim ik_counter2 As Integer
        Dim row_index As Integer
        Dim msg_pasteoverwrite As Object
        ' Set to 1 when the current column appears in dtcolCount; this picks which of the two
        ' paste branches runs.
        Dim editflag As Integer

        Dim dgvPaste As DataGridView
        dgvPaste = dgvCriteriaMarkEntry
        editflag = 0

        ' Scans every row of dtcolCount rather than stopping at the first match, though any match
        ' gives the same result.
        For ival = 0 To dtcolCount.Rows.Count - 1
            If dtcolCount.Rows(ival)("colIndex") = dgvPaste.CurrentCell.ColumnIndex Then
                editflag = 1
            End If
        Next

        If editflag > 0 Then
            ik_counter2 = dgvPaste.CurrentCell.ColumnIndex
            ik_counter1 = dgvPaste.CurrentCell.RowIndex
            ' Nothing is pasted unless the current cell is exactly at PasteRow and PasteCol, so
            ' the handler does nothing silently after the user moves away.
            If PasteCol = ik_counter2 And PasteRow = ik_counter1 Then

                cbd = Clipboard.GetText()
                ' Splitting on CRLF turns "45\r\n50\r\n" into {"45","50",""}, and the next step
                ' drops that trailing empty element. The result is one value per row.
                ars = Split(cbd, vbCrLf)

                ' An empty clipboard splits to {""} and is trimmed to an empty array. The cbd
                ' check below then reports "Nothing to paste".
                If ars(ars.Length - 1) = "" Then
                    ars = ars.Take(ars.Length - 1).ToArray()
                End If

                If cbd <> "" Then

                    ' The overwrite prompt only appears for single-column text; text containing a
                    ' tab skips the existing-entry scan and goes straight to the paste loop.
                    If InStr(1, cbd, vbTab) = 0 Then

                        ' Walks the rows the paste will cover and stops at the last grid row. The
                        ' first cell that already holds a value triggers the prompt.
                        For inte_count = ik_counter1 To ik_counter1 + UBound(ars)
                            If inte_count >= dgvPaste.Rows.Count Then Exit For
                            itemArray = ""
                            If dgvPaste.Rows(inte_count).Cells(ik_counter2).Value IsNot Nothing Then
                                If editColIndexList.Contains(ik_counter2) Then
                                    If entryMethod = "M" Then
                                        itemArray = dgvPaste.Rows(inte_count).Cells(ik_counter2).Value.ToString()
                                    Else
                                        ' In grade mode, a cell holding -99999 counts as empty, so
                                        ' it does not trigger the overwrite prompt.
                                        itemArray = IIf(dgvPaste.Rows(inte_count).Cells(ik_counter2).Value.ToString() = -99999, "", dgvPaste.Rows(inte_count).Cells(ik_counter2).Value.ToString())
                                    End If
                                End If
                            End If
                            If itemArray <> "" Then
                                ' Yes sets exit_deletestatus so existing values get replaced. No
                                ' leaves it false, so only empty cells are filled. Cancel jumps to
                                ' escapeIt and nothing is pasted.
                                msg_pasteoverwrite = MsgBox("Some of the cells have score entry. Are you sure you want to replace it.?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                                If msg_pasteoverwrite = MsgBoxResult.Yes Then
                                    exit_deletestatus = 1
                                    Exit For
                                ElseIf msg_pasteoverwrite = MsgBoxResult.No Then
                                    Exit For
                                Else
                                    GoTo escapeIt
                                End If
                            End If
                        Next
                    End If

                    If main_exit_status = 0 Then
                        For inte_count = 0 To ars.Length - 1
                            If inte_count >= IIf(ik_counter1 + ars.Length > dgvPaste.RowCount, dgvPaste.RowCount, ik_counter1 + ars.Length) Then Exit For
                            row_index = ik_counter1 + inte_count
                            ' A row past the end of the grid stops the loop. row_index steps back
                            ' so the selection code below points at the last real row.
                            If row_index < dgvPaste.Rows.Count Then
                                exit_status = 1
                                ' Rows with no value in column 1 are skipped, and the clipboard
                                ' line meant for them is consumed without being written.
                                If dgvPaste.Rows(row_index).Cells(1).Value IsNot Nothing Then
                                    If entryMethod = "M" Then
                                        ' The column's maximum mark is read from grid row 2. With
                                        ' a maximum of 50, "45" passes, while "60", "-1" and "abc"
                                        ' set exit_status to 0. An empty line passes, since
                                        ' Val("") is 0, and is handed on as an empty string.
                                        abvalue = dgvPaste.Rows(2).Cells(ik_counter2).Value
                                        If Trim(ars(inte_count)) <> "" And Not IsNumeric(ars(inte_count)) Then
                                            exit_status = 0
                                        ElseIf Val(ars(inte_count)) > abvalue Or Val(ars(inte_count)) < 0 Then
                                            exit_status = 0
                                        End If
                                        ' After Yes, valid values are written, and any invalid
                                        ' value (non-numeric or out of range) clears the cell by
                                        ' passing Nothing to CheckMaxMark.
                                        If exit_deletestatus Then 'value change, overwrite
                                            If exit_status Then
                                                CheckMaxMark(Trim(ars(inte_count)), row_index, ik_counter2)
                                            ElseIf Not IsNumeric(ars(inte_count)) Or (Not exit_status And IsNumeric(ars(inte_count))) Then
                                                CheckMaxMark(Nothing, row_index, ik_counter2)
                                            End If
                                        ElseIf dgvPaste.Rows(row_index).Cells(ik_counter2).Value Is Nothing Then
                                            If exit_status Then
                                                CheckMaxMark(Trim(ars(inte_count)), row_index, ik_counter2)
                                            ElseIf Not IsNumeric(ars(inte_count)) Then
                                                CheckMaxMark(Nothing, row_index, ik_counter2)
                                            End If
                                        ElseIf dgvPaste.Rows(row_index).Cells(ik_counter2).Value IsNot Nothing And dgvPaste.Rows(row_index).Cells(ik_counter2).Value.ToString() = "" Then
                                            If exit_status Then
                                                CheckMaxMark(Trim(ars(inte_count)), row_index, ik_counter2)
                                            ElseIf Not IsNumeric(ars(inte_count)) Then
                                                CheckMaxMark(Nothing, row_index, ik_counter2)
                                            End If
                                        End If

                                    ElseIf entryMethod = "G" Then
                                        ' Grade mode passes both the overwrite choice and the
                                        ' numeric check result to Check_Grade, which decides what
                                        ' to write.
                                        Check_Grade(Trim(ars(inte_count)), row_index, ik_counter2, exit_deletestatus, exit_status)
                                    End If
                                End If
                            Else
                                row_index = row_index - 1
                                Exit For
                            End If
                        Next
                        ' After a marks paste, the last row written is selected and highlighted by
                        ' SetSelectionColor. If the loop never ran, row_index keeps its default of
                        ' 0.
                        If entryMethod = "M" Then
                            dgvPaste.Rows(row_index).Cells(ik_counter2).Selected = True
                            dgvPaste.CurrentCell.Selected = True
                            dgvPaste.Focus()
                            Call SetSelectionColor(row_index)
                        End If
                    End If
                Else
                    uMsgE("Nothing to paste")
                End If
            End If
        Else
            ' Users whose gLoginUserPowerId is not 1 can paste into a column missing from
            ' dtcolCount. The steps below mirror the first branch line for line.
            If gLoginUserPowerId <> 1 Then
                ik_counter2 = dgvPaste.CurrentCell.ColumnIndex
                ik_counter1 = dgvPaste.CurrentCell.RowIndex
                If PasteCol = ik_counter2 And PasteRow = ik_counter1 Then

                    cbd = Clipboard.GetText()
                    ars = Split(cbd, vbCrLf)

                    If ars(ars.Length - 1) = "" Then
                        ars = ars.Take(ars.Length - 1).ToArray()
                    End If

                    If cbd <> "" Then

                        ' Same overwrite scan as the first branch; tab-separated clipboard text
                        ' skips it.
                        If InStr(1, cbd, vbTab) = 0 Then

                            For inte_count = ik_counter1 To ik_counter1 + UBound(ars)
                                If inte_count >= dgvPaste.Rows.Count Then Exit For
                                itemArray = ""
                                If dgvPaste.Rows(inte_count).Cells(ik_counter2).Value IsNot Nothing Then
                                    If editColIndexList.Contains(ik_counter2) Then
                                        If entryMethod = "M" Then
                                            itemArray = dgvPaste.Rows(inte_count).Cells(ik_counter2).Value.ToString()
                                        Else
                                            itemArray = IIf(dgvPaste.Rows(inte_count).Cells(ik_counter2).Value.ToString() = -99999, "", dgvPaste.Rows(inte_count).Cells(ik_counter2).Value.ToString())
                                        End If
                                    End If
                                End If
                                If itemArray <> "" Then
                                    msg_pasteoverwrite = MsgBox("Some of the cells have score entry. Are you sure you want to replace it.?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                                    If msg_pasteoverwrite = MsgBoxResult.Yes Then
                                        exit_deletestatus = 1
                                        Exit For
                                    ElseIf msg_pasteoverwrite = MsgBoxResult.No Then
                                        Exit For
                                    Else
                                        GoTo escapeIt
                                    End If
                                End If
                            Next
                        End If

                        If main_exit_status = 0 Then
                            ' Same per-row loop as the first branch: one clipboard line per grid
                            ' row, checked against the row 2 maximum in mark mode.
                            For inte_count = 0 To ars.Length - 1
                                If inte_count >= IIf(ik_counter1 + ars.Length > dgvPaste.RowCount, dgvPaste.RowCount, ik_counter1 + ars.Length) Then Exit For
                                row_index = ik_counter1 + inte_count
                                If row_index < dgvPaste.Rows.Count Then
                                    exit_status = 1
                                    If dgvPaste.Rows(row_index).Cells(1).Value IsNot Nothing Then
                                        If entryMethod = "M" Then
                                            ' Maximum mark is taken from grid row 2 of the target
                                            ' column, as in the first branch.
                                            abvalue = dgvPaste.Rows(2).Cells(ik_counter2).Value
                                            If Trim(ars(inte_count)) <> "" And Not IsNumeric(ars(inte_count)) Then
                                                exit_status = 0
                                            ElseIf Val(ars(inte_count)) > abvalue Or Val(ars(inte_count)) < 0 Then
                                                exit_status = 0
                                            End If
                                            ' With overwrite confirmed, valid values replace the
                                            ' cell and invalid ones clear it.
                                            If exit_deletestatus Then 'value change, overwrite
                                                If exit_status Then
                                                    CheckMaxMark(Trim(ars(inte_count)), row_index, ik_counter2)
                                                ElseIf Not IsNumeric(ars(inte_count)) Or (Not exit_status And IsNumeric(ars(inte_count))) Then
                                                    CheckMaxMark(Nothing, row_index, ik_counter2)
                                                End If
                                            ElseIf dgvPaste.Rows(row_index).Cells(ik_counter2).Value Is Nothing Then
                                                If exit_status Then
                                                    CheckMaxMark(Trim(ars(inte_count)), row_index, ik_counter2)
                                                ElseIf Not IsNumeric(ars(inte_count)) Then
                                                    CheckMaxMark(Nothing, row_index, ik_counter2)
                                                End If
                                            ElseIf dgvPaste.Rows(row_index).Cells(ik_counter2).Value IsNot Nothing And dgvPaste.Rows(row_index).Cells(ik_counter2).Value.ToString() = "" Then
                                                If exit_status Then
                                                    CheckMaxMark(Trim(ars(inte_count)), row_index, ik_counter2)
                                                ElseIf Not IsNumeric(ars(inte_count)) Then
                                                    CheckMaxMark(Nothing, row_index, ik_counter2)
                                                End If
                                            End If

                                        ElseIf entryMethod = "G" Then
                                            Check_Grade(Trim(ars(inte_count)), row_index, ik_counter2, exit_deletestatus, exit_status)
                                        End If
                                    End If
                                Else
                                    ' Steps back to the last existing row so the selection below
                                    ' does not index past the grid.
                                    row_index = row_index - 1
                                    Exit For
                                End If
                            Next

                            ' Mark mode selects and highlights the last row handled; grade mode
                            ' leaves the selection alone.
                            If entryMethod = "M" Then
                                dgvPaste.Rows(row_index).Cells(ik_counter2).Selected = True
                                dgvPaste.CurrentCell.Selected = True
                                dgvPaste.Focus()
                                Call SetSelectionColor(row_index)
                            End If
                        End If
                    Else
                        uMsgE("Nothing to paste")
                    End If
                End If
            End If
        End If

        dgvPaste = Nothing
' Cancel in the overwrite prompt lands here directly, skipping the reset of dgvPaste above.
escapeIt:
    End Sub

    ''' <summary>
    ''' Exports only after passing each gate in order. The gates are: data present, sub-subject
    ''' marks not entered, then either a blank report or marks entered with nothing unsaved.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            ' flagDelete must be 1; any other value shows "No data to export".
            If flagDelete = 1 Then
                ' A true result from isSubSubjectSettingsDone blocks the export.
                If Not isSubSubjectSettingsDone() Then
                    ' A blank report skips all mark-entry and save checks.
                    If chkBlankRpt.Checked Then
                        export()
                    Else
                        ' checkMarkEntryDone(1) must pass. getIds(Nothing) is called before
                        ' trialEntryById and valueChanged are read.
                        If checkMarkEntryDone(1) Then
                            getIds(Nothing)
                            ' When trialEntryById is -1, the export goes ahead only if
                            ' isValidEntry(0) is false. Otherwise valueChanged must be false, or
                            ' the user is told to save and focus moves to btnSave.
                            If trialEntryById = -1 And Not isValidEntry(0) Then
                                export()
                            ElseIf trialEntryById <> -1 And Not valueChanged Then
                                export()
                            Else
                                uMsgE("Save changes you have made")
                                btnSave.Focus()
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
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
