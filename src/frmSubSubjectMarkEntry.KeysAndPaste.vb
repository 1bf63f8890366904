' Handles Enter-key navigation, the Import button and clipboard pasting for the sub-subject mark
' entry form. Pressing Enter moves focus along fixed chains: dtpDate to cboTeacher to cboCheckedBy
' to btnSave; cboCourse to cboDivision to cboPart; and cboSubject to cboSubSubject to
' cboAssessment to cboTerm to cboTrial to chkAvoidStudents. Import runs only after three checks
' pass in order. The paste handler splits clipboard text into lines and writes them down the grid
' from the current cell, into either the mark column (5) or the grade column (8). Every handler
' sends exceptions to errorTrap.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports System.Reflection

Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checks run in a fixed order: flagDelete must be 1, then delConversionChecking must
    ''' return True, then checkMarkEntryDone(3) must return True. If the last check fails, nothing
    ''' is imported and this handler shows no message.
    ''' </summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Try
            If flagDelete = 1 Then
                ' A False result here means the sub-subject conversion has already been done, so
                ' import is refused.
                If delConversionChecking() = True Then
                    If checkMarkEntryDone(3) Then
                        Import()
                    End If
                Else
                    uMsgE("Cannot Import; Sub Subject Conversion already done")
                End If
            Else
                uMsgE("No data to import")
            End If

        Catch ex As Exception
            ' On failure the cursor is reset and the shared Excel objects appXL, wbXl and wsXl are
            ' passed to clearExcelObjects, with Missing.Value, before the error is reported.
            Me.Cursor = Cursors.Default
            Dim missing As Object = System.Reflection.Missing.Value
            clearExcelObjects(appXL, wbXl, wsXl, Nothing, missing, Nothing)
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' KeyValue 13 is the Enter key, and the other KeyDown handlers use the same test. Enter on the
    ''' date picker moves focus to the teacher combo.
    ''' </summary>
    Private Sub dtpDate_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpDate.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboTeacher.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the teacher combo moves to the checked-by combo, which then leads to btnSave.
    ''' </summary>
    Private Sub cboTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTeacher.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboCheckedBy.Focus()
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

    ''' <summary>
    ''' cboTrial is the end of the assessment chain, so focus moves to the avoid-students checkbox.
    ''' </summary>
    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = 13 Then
                chkAvoidStudents.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the course combo moves to the division combo, then to the part combo.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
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
                cboPart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboSubSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Every selection change returns focus to the combo, including the change made in code by
    ''' btnCheckedTeacher_Click.
    ''' </summary>
    Private Sub cboCheckedBy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCheckedBy.SelectedIndexChanged
        Try
            cboCheckedBy.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCheckedBy_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCheckedBy.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCheckedTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles btnCheckedTeacher.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' popupPosition is set before SelectTeacher is called. A gSelectReturnId of -1 leaves the
    ''' checked-by combo unchanged.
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

    Private Sub cboSubSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubSubject.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Pastes clipboard lines into the grid one row at a time, starting at the current cell. Column
    ''' 5 is validated against the max mark and written through CheckMaxMark; column 8 is handed to
    ''' Check_Grade.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Dim iRow As Integer
        Dim vPaste As Boolean
        Dim fullPaste As Boolean
        Dim strClipBoard As String
        Dim arrClipBoard_Complete() As String
        Dim i As Integer
        Dim maxmark As Double
        Dim flagValid As Boolean
        Dim rwIndex As Integer, clIndex As Integer
        Dim ans As Object

        Dim str As String = ""


        With dgvTrialMarkEntry
            clIndex = .CurrentCell.ColumnIndex
            rwIndex = .CurrentCell.RowIndex

            ' The current cell must match PasteCol and PasteRow, or the paste is dropped without a
            ' message.
            If PasteCol <> clIndex Or PasteRow <> rwIndex Then
                Exit Sub
            Else
                strClipBoard = Clipboard.GetText
                ' Text copied from a spreadsheet ends with CRLF, so "10\r\n12\r\n" splits into
                ' "10", "12" and "". The trailing empty element is dropped, leaving two lines to
                ' paste.
                arrClipBoard_Complete = Split(strClipBoard, vbCrLf)

                'Removing the last row ("") from the clipboard array
                If arrClipBoard_Complete(UBound(arrClipBoard_Complete)) = "" Then
                    arrClipBoard_Complete = arrClipBoard_Complete.Take(arrClipBoard_Complete.Length - 1).ToArray()
                End If

                If strClipBoard <> "" Then  'if something is there in clipboard- only then paste
                    'first check if there is values in selected area
                    If InStr(1, strClipBoard, vbTab) = 0 Then  'if there is only 1 colum data to paste
                        For i = rwIndex To rwIndex + UBound(arrClipBoard_Complete)

                            ' Clipboard lines that would fall past the last grid row are not
                            ' checked.
                            If i >= .Rows.Count Then
                                Exit For
                            End If

                            If .Rows(i).Cells(clIndex).Value IsNot Nothing Then
                                If clIndex = 5 Then
                                    str = .Rows(i).Cells(cxMark).Value.ToString
                                ElseIf clIndex = 8 Then
                                    str = IIf(CDbl(.Rows(i).Cells(cxGradeId).Value.ToString) = -99999, "", .Rows(i).Cells(cxGradeId).Value.ToString)
                                End If
                            End If

                            If str <> "" Then
                                ' Yes sets fullPaste so existing scores are overwritten. No leaves
                                ' fullPaste False, so only empty mark cells are filled. Cancel
                                ' abandons the whole paste.
                                ans = MsgBox("Some of the cells have score entry. Are you sure you want to replace it.?", vbYesNoCancel + vbQuestion + vbDefaultButton2, "Confirm " + cnstFormCaption + " Replace ")
                                If ans = vbYes Then  'if Yes is pressed then go ahead
                                    fullPaste = True
                                    Exit For
                                ElseIf ans = vbNo Then  'if No is pressed then cells having score entry are avoided
                                    Exit For
                                Else    'if Cancel is pressed then exit the pasting as whole
                                    Exit Sub
                                End If
                            End If
                        Next
                    End If

                    If flagValid = False Then
                        For i = 0 To UBound(arrClipBoard_Complete)
                            ' The bound is the smaller of RowCount and rwIndex plus the number of
                            ' lines. The row check below also stops writing at the grid end.
                            If i >= IIf(rwIndex + arrClipBoard_Complete.Length > .RowCount, .RowCount, rwIndex + arrClipBoard_Complete.Length) Then
                                Exit For
                            End If

                            iRow = rwIndex + i

                            ' With rwIndex 3, five lines and six rows, i = 3 gives iRow 6. The
                            ' Else branch steps iRow back to 5, the last row, so the final
                            ' selection stays inside the grid.
                            If iRow < .Rows.Count Then
                                vPaste = True

                                ' A row with no admission number is skipped but still uses up its
                                ' clipboard line, so later lines stay aligned with their rows.
                                If .Rows(iRow).Cells(cxAdmissionNo).Value IsNot Nothing Then

                                    If .Rows(iRow).Cells(cxAdmissionNo).Value.ToString <> "" Then

                                        'condition for pasting score, max mark and grade depending on the column details
                                        If clIndex = 5 Then
                                            ' Val returns 0 for non-numeric text, so an empty or
                                            ' invalid max-mark box turns every positive score into
                                            ' a rejection.
                                            maxmark = Val(txtMaxMark.Text)

                                            ' With a max mark of 50, "55", "-1" and "abc" set
                                            ' vPaste False, while "" keeps it True because Val
                                            ' gives 0. A blank line is therefore passed to
                                            ' CheckMaxMark as a valid value.
                                            If Trim(arrClipBoard_Complete(i)) <> "" And Not IsNumeric(arrClipBoard_Complete(i)) Then
                                                vPaste = False
                                            Else
                                                If (Val(arrClipBoard_Complete(i)) > maxmark) Or (Val(arrClipBoard_Complete(i)) < 0) Then
                                                    vPaste = False
                                                End If
                                            End If

                                            ' With fullPaste, a valid line is written and every
                                            ' invalid line clears the cell through
                                            ' CheckMaxMark(Nothing). Without fullPaste, only cells
                                            ' that are Nothing or "" are touched. In those cells,
                                            ' non-numeric text clears the cell, while an
                                            ' out-of-range number such as 55 leaves it as it is.
                                            If fullPaste Then
                                                If vPaste Then
                                                    CheckMaxMark(Trim(arrClipBoard_Complete(i)), iRow)    'set complete process of max mark
                                                ElseIf Not IsNumeric(arrClipBoard_Complete(i)) Or (Not vPaste And IsNumeric(arrClipBoard_Complete(i))) Then
                                                    CheckMaxMark(Nothing, iRow)  'if value is other than number or if the number is more than maxmark, then blank that cell value
                                                End If
                                            Else
                                                If .Rows(iRow).Cells(cxMark).Value Is Nothing Then
                                                    If vPaste Then
                                                        CheckMaxMark(Trim(arrClipBoard_Complete(i)), iRow)    'set complete process of max mark
                                                    ElseIf Not IsNumeric(arrClipBoard_Complete(i)) Then
                                                        CheckMaxMark(Nothing, iRow)  'if value is other than number, then blank that cell value
                                                    End If
                                                ElseIf .Rows(iRow).Cells(cxMark).Value IsNot Nothing And .Rows(iRow).Cells(cxMark).Value.ToString = "" Then
                                                    If vPaste Then
                                                        CheckMaxMark(Trim(arrClipBoard_Complete(i)), iRow)    'set complete process of max mark
                                                    ElseIf Not IsNumeric(arrClipBoard_Complete(i)) Then
                                                        CheckMaxMark(Nothing, iRow)  'if value is other than number, then blank that cell value
                                                    End If
                                                End If
                                            End If

                                        ElseIf clIndex = 8 Then
                                            ' vPaste is always True on this path, because the
                                            ' range check applies only to column 5. Check_Grade
                                            ' receives fullPaste to decide whether existing grades
                                            ' are replaced.
                                            Check_Grade(Trim(arrClipBoard_Complete(i)), iRow, fullPaste, vPaste)
                                        End If

                                    End If
                                End If

                            Else 'to avoid concatination of rows
                                iRow = iRow - 1  'to avoid compressed behaviour
                                Exit For
                            End If
                        Next
                        ' In entry method "M", the last row processed is reselected and focused,
                        ' and SetSelectionColor is applied to it.
                        If entryMethod = "M" Then
                            .Rows(iRow).Cells(clIndex).Selected = True
                            .CurrentCell.Selected = True
                            .Focus()
                            SetSelectionColor(iRow)
                        End If
                    End If
                Else
                    ' This point is reached only when the clipboard holds no text at all.
                    uMsgE("Nothing to paste")
                End If

            End If

        End With

    End Sub


End Class
