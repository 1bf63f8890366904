' Reads a chosen Excel workbook of trial scores into the dgvTrialMarkEntry grid and flags bad
' cells in that workbook. Import confirms any overwrite through validReplace, opens the second
' sheet, runs checkValidExcel and validImport on it, and then fills each grid row from the
' matching sheet row. How a row is read depends on the mode: cboPart.Tag takes priority, then
' entryMethod decides between mark entry and grade entry. Grades are looked up in the dt table.
' The four checker functions colour offending cells red and return True if any cell was flagged,
' and Import saves the sheet back to the same file when validImport rejects it.
Imports Microsoft.Office.Interop
Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form

    Private Sub Import()
        ' status stays 0 when the user cancels the dialog, declines the replacement or the sheet
        ' fails validation; only a completed grid fill sets it to 1.
        status = 0
        Dim chooseFileOD As New OpenFileDialog
        chooseFileOD.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        chooseFileOD.Filter = "Excel files (*.xlsx)|*.xlsx"
        If chooseFileOD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Declining the replacement exits before Excel is started, so there are no Excel
            ' objects to release on this path.
            If validReplace() = False Then Exit Sub

            Dim newMark As Decimal
            Dim newPercentage As String
            ' appXL, wbXl and wsXl are not declared in this method, and clearExcelObjects receives
            ' them for release at the end.
            appXL = New Excel.Application
            wbXl = appXL.Workbooks.Open(chooseFileOD.FileName)
            Dim w As Excel.Worksheet
            Dim y As Excel.Worksheet
            Dim r() As DataRow
            'initialization for import
            'variables
            Dim i As Integer = 0
            ' The sheet is chosen by position: the loop counts sheets until it reaches the second
            ' one, then looks that sheet up by name in the opened workbook.
            Dim sheet As Object
            For Each sheet In appXL.Sheets
                i = i + 1
                If i = 2 Then
                    wsXl = wbXl.Worksheets(sheet.Name)
                    Exit For
                End If
            Next
            'excel sheet
            If checkValidExcel(wsXl) Then
                If validImport(wsXl) Then
                    ' getGrade(Nothing) runs before the loop and before any of the dt.Select
                    ' lookups below.
                    getGrade(Nothing)
                    With dgvTrialMarkEntry
                        ' Sheet row 5 is the first data row, and sheet row j fills grid row j - 5,
                        ' so sheet row 12 fills grid row 7. The last row read is set by the
                        ' sheet's used range, not by the grid's row count.
                        For j As Integer = 5 To wsXl.UsedRange.Rows.Count
                            If cboPart.Tag = gcnstPart1Id Then
                                ' The raw column C value is written first and is then replaced by
                                ' the normalised "A" or "P" below.
                                .Rows(j - 5).Cells(4).Value = wsXl.Cells(j, 3).value
                                ' Only "A" or "a" counts as absent; any other value, including an
                                ' empty cell, takes the present branch.
                                If wsXl.Cells(j, 3).value = "A" Or wsXl.Cells(j, 3).value = "a" Then
                                    .Rows(j - 5).Cells(4).Value = "A"
                                    .Rows(j - 5).Cells(4).Style.ForeColor = Color.Red
                                    ' For an absent student the mark cell is locked and the mark,
                                    ' percentage, grade id and grade name are all cleared.
                                    .Rows(j - 5).Cells(5).ReadOnly = True
                                    .Rows(j - 5).Cells(5).Value = Nothing
                                    .Rows(j - 5).Cells(6).Value = Nothing
                                    .Rows(j - 5).Cells(8).Value = Nothing
                                    .Rows(j - 5).Cells(7).Value = Nothing
                                Else
                                    .Rows(j - 5).Cells(4).Value = "P"
                                    .Rows(j - 5).Cells(4).Style.ForeColor = Color.Green
                                    .Rows(j - 5).Cells(5).ReadOnly = False
                                    If wsXl.Cells(j, 4).value IsNot Nothing Then
                                        .Rows(j - 5).Cells(5).Value = wsXl.Cells(j, 4).value
                                        ' The percentage is the mark over the maximum mark times
                                        ' 100, rounded by ourRound. For example, a mark of 45 out
                                        ' of 60 gives 75, and that value is placed directly into
                                        ' the filter text below.
                                        newPercentage = ourRound(Convert.ToDecimal(wsXl.Cells(j, 4).value) / txtMaxMark.Text * 100)
                                        .Rows(j - 5).Cells(6).Value = newPercentage
                                        ' Both range bounds are inclusive and only the first
                                        ' matching row is used. When no range matches, columns 7
                                        ' and 8 keep whatever they already held.
                                        r = dt.Select("MinPercentage<=" & newPercentage & " AND MaxPercentage>=" & newPercentage)
                                        If r.Count > 0 Then
                                            .Rows(j - 5).Cells(8).Value = r(0).Item("GradeName")
                                            .Rows(j - 5).Cells(7).Value = r(0).Item("GradeId")
                                        End If
                                    Else
                                        .Rows(j - 5).Cells(5).Value = Nothing
                                        .Rows(j - 5).Cells(6).Value = Nothing
                                        .Rows(j - 5).Cells(8).Value = Nothing
                                        .Rows(j - 5).Cells(7).Value = Nothing
                                    End If
                                End If
                            ElseIf entryMethod = "M" Then 'Mark Entry
                                If wsXl.Cells(j, 3).value IsNot Nothing Then
                                    ' In mark entry the value is read from column C rather than D,
                                    ' and no percentage is stored.
                                    .Rows(j - 5).Cells(5).Value = wsXl.Cells(j, 3).value
                                    .Rows(j - 5).Cells(6).Value = Nothing
                                    newMark = wsXl.Cells(j, 3).value
                                    ' Any fraction is rounded up to the next whole number and zero
                                    ' becomes 1: 3.2 gives 4, 4 stays 4, and 0 gives 1. The result
                                    ' is then matched exactly against GradePoint.
                                    If newMark = 0 Or newMark - Microsoft.VisualBasic.Int(newMark) > 0 Then newMark = Microsoft.VisualBasic.Int(newMark) + 1
                                    r = dt.Select("GradePoint=" & newMark)
                                    If r.Count > 0 Then
                                        .Rows(j - 5).Cells(8).Value = r(0).Item("GradeName")
                                        .Rows(j - 5).Cells(7).Value = r(0).Item("GradeId")
                                    End If
                                Else
                                    .Rows(j - 5).Cells(5).Value = Nothing
                                    .Rows(j - 5).Cells(6).Value = Nothing
                                    .Rows(j - 5).Cells(8).Value = Nothing
                                    .Rows(j - 5).Cells(7).Value = Nothing
                                End If
                            Else 'Grade Entry
                                Dim cb As New DataGridViewComboBoxCell
                                ' cb refers to the grid's own column 8 cell, so setting cb.Value
                                ' changes the grid directly.
                                cb = .Rows(j - 5).Cells(8)
                                If wsXl.Cells(j, 3).value IsNot Nothing Then
                                    .Rows(j - 5).Cells(5).Value = Nothing
                                    .Rows(j - 5).Cells(6).Value = Nothing
                                    ' The grade name from column C is passed through strSQL and
                                    ' must equal GradeName exactly.
                                    r = dt.Select("GradeName=" & strSQL(wsXl.Cells(j, 3).value))
                                    If r.Count > 0 Then
                                        cb.Value = r(0).Item("GradeId")
                                        .Rows(j - 5).Cells(7).Value = r(0).Item("GradeId")
                                    Else
                                        ' -99999 is written to both the combo cell and column 7
                                        ' when no grade name matches; the empty-cell branch below
                                        ' writes the same value.
                                        cb.Value = -99999
                                        .Rows(j - 5).Cells(7).Value = -99999
                                    End If
                                Else
                                    cb.Value = -99999
                                    .Rows(j - 5).Cells(7).Value = -99999
                                End If
                            End If
                        Next
                    End With
                    ' valueChanged marks the grid as altered by the import.
                    valueChanged = True
                    status = 1
                Else
                    ' With alerts off, SaveAs overwrites the existing file without Excel
                    ' prompting.
                    appXL.DisplayAlerts = False
                    On Error GoTo SaveFailed
                    ' Saving to the chosen path keeps in that file the red marks the checker
                    ' functions place on this sheet.
                    wsXl.SaveAs(chooseFileOD.FileName)
                    clearExcelObjects(appXL, wbXl, wsXl, w, System.Reflection.Missing.Value, Nothing)
SaveFailed:
                    ' After a successful save Err.Number is 0, so the sub exits here. The message
                    ' appears only when SaveAs raises error 1004; any other error releases the
                    ' Excel objects and exits silently.
                    If Err.Number <> 1004 Then
                        If Err.Number <> 0 Then clearExcelObjects(appXL, wbXl, wsXl, y, System.Reflection.Missing.Value, Nothing)
                        Exit Sub
                    End If
                    ' Reached only when SaveAs raised error 1004.
                    uMsgE("To list invalid data, close and import file again.")
                End If
            End If
            ' This releases the Excel objects after a completed import, after a checkValidExcel
            ' failure, and after the 1004 message.
            clearExcelObjects(appXL, wbXl, wsXl, y, System.Reflection.Missing.Value, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when isValidEntry(0) is True and the user answers No; in every other case
    ''' the import may proceed.
    ''' </summary>
    Private Function validReplace() As Boolean
        If isValidEntry(0) = True Then
            If MessageBox.Show("Some of the cells have score entry. Are you sure you want to replace it.?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Return True
            Else
                Return False
            End If
        End If

        Return True
    End Function
    '--------------------------------------------------------------------------------------------------------------------------------
    Private Function mismatchInStudentName(ByVal xlsheet As Excel.Worksheet)
        ' count works as a flag: it is set to 1 on the first mismatch and never reset, so every
        ' row is still scanned and marked.
        Dim count As Integer = 0
        With xlsheet
            For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
                ' Names are compared after trimming and upper-casing, so "  smith " in the grid
                ' matches "SMITH" in column B of the same row.
                If UCase(Trim(dgvTrialMarkEntry.Rows(i).Cells(3).Value)) <> UCase(Trim(.Cells(i + 5, 2).value)) Then
                    count = 1
                    ' A blank name cell gets a red interior with a checker pattern, while a wrong
                    ' name gets a bold red font, so the two cases look different in the saved
                    ' sheet.
                    If String.IsNullOrEmpty(Trim(.Cells(i + 5, 2).value)) Then 'empty cell colored
                        .Range("B" & i + 5).Interior.ColorIndex = 3
                        .Range("B" & i + 5).Interior.Pattern = Excel.XlPattern.xlPatternChecker
                    Else
                        .Range("B" & CStr(i + 5)).Font.Color = ColorTranslator.ToOle(Color.Red)
                        .Cells(i + 5, 2).Font.Bold = True
                    End If
                End If
            Next
        End With
        If count = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    '--------------------------------------------------------------------------------------------------------------------------------
    Private Function checkDecimalMark(ByVal xlsheet As Excel.Worksheet)
        'mark should be dot and not other elements likes comma in amount field
        Dim count As Integer = 0
        ' Only the column used by the current mode is checked: D for the part-one mode and C for
        ' mark entry. Grade entry checks nothing and returns False.
        With xlsheet
            If cboPart.Tag = gcnstPart1Id Then
                For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
                    If .Cells(i + 5, 4).value IsNot Nothing Then
                        ' Empty cells are skipped, so a blank score is never flagged here.
                        If Not IsNumeric(.Cells(i + 5, 4).value) Then
                            .Range("D" & CStr(i + 5)).Font.Color = ColorTranslator.ToOle(Color.Red)
                            .Cells(i + 5, 4).Font.Bold = True
                            count = 1
                        End If
                    End If
                Next
            ElseIf entryMethod = "M" Then
                For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
                    If .Cells(i + 5, 3).value IsNot Nothing Then
                        If Not IsNumeric(.Cells(i + 5, 3).value) Then
                            .Range("C" & CStr(i + 5)).Font.Color = ColorTranslator.ToOle(Color.Red)
                            .Cells(i + 5, 3).Font.Bold = True
                            count = 1
                        End If
                    End If
                Next
            End If
        End With
        If count = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    '--------------------------------------------------------------------------------------------------------------------------------
    Private Function decimalPlaceGreaterThan2(ByVal xlSheet As Excel.Worksheet)
        ' Flags scores with more than two digits after the decimal point, using the same column
        ' per mode as checkDecimalMark.
        Dim count As Integer = 0
        With xlSheet
            Dim s() As String
            If cboPart.Tag = gcnstPart1Id Then
                For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
                    If .Cells(i + 5, 4).value IsNot Nothing Then
                        ' The cell text is split on ".", so "12.345" gives "12" and "345" and is
                        ' flagged, while "12.5" and "12" pass. Text with no dot or with more than
                        ' one dot is not flagged here.
                        s = CStr(.Cells(i + 5, 4).value).Split(".")
                        If s.Length = 2 Then
                            If s(1).Length > 2 Then
                                .Range("D" & CStr(i + 5)).Font.Color = ColorTranslator.ToOle(Color.Red)
                                .Cells(i + 5, 4).Font.Bold = True
                                count = 1
                            End If
                        End If
                    End If
                Next
            ElseIf entryMethod = "M" Then
                For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
                    If .Cells(i + 5, 3).value IsNot Nothing Then
                        s = CStr(.Cells(i + 5, 3).value).Split(".")
                        If s.Length = 2 Then
                            If s(1).Length > 2 Then
                                .Range("C" & CStr(i + 5)).Font.Color = ColorTranslator.ToOle(Color.Red)
                                .Cells(i + 5, 3).Font.Bold = True
                                count = 1
                            End If
                        End If
                    End If
                Next
            End If
        End With
        If count = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    '--------------------------------------------------------------------------------------------------------------------------------
    Private Function maxMarkChecking(ByVal xlSheet As Excel.Worksheet)
        ' Unlike the other checkers, this scan runs from sheet row 5 to the used range's row count
        ' instead of following the grid's row count.
        Dim count As Integer = 0
        With xlSheet
            If cboPart.Tag = gcnstPart1Id Then
                For i As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    If .Cells(i, 4).value IsNot Nothing Then
                        ' Val reads the leading number on both sides, so with a maximum of 50 a
                        ' cell holding 55 is flagged and 50 passes.
                        If Val(.Cells(i, 4).value) > Val(txtMaxMark.Text) Then
                            .Range("D" & CStr(i)).Font.Color = ColorTranslator.ToOle(Color.Red)
                            .Cells(i, 4).Font.Bold = True
                            count = 1
                        End If
                    End If
                Next
            ElseIf entryMethod = "M" Then
                For i As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    If .Cells(i, 3).value IsNot Nothing Then
                        If Val(.Cells(i, 3).value) > Val(txtMaxMark.Text) Then
                            .Range("C" & CStr(i)).Font.Color = ColorTranslator.ToOle(Color.Red)
                            .Cells(i, 3).Font.Bold = True
                            count = 1
                        End If
                    End If
                Next
            End If
        End With
        ' Any flagged cell makes this return True, even though all later rows are still marked.
        If count = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    '--------------------------------------------------------------------------------------------------------------------------------
End Class
