' Exports the mark-entry grid to an Excel worksheet as a template, and checks a worksheet laid out
' the same way for shape and content problems. The export writes a title block in rows 1 to 3,
' headers in row 4 and data from row 5, and every check reads that layout: names come from column
' B, and marks come from column D for the Part 1 layout or from column C when entryMethod is "M".
' The content checks colour each bad cell red and make it bold on the sheet, then return True if
' they found any problem. In every method the mark column is chosen by comparing cboPart.Tag with
' gcnstPart1Id and then by entryMethod, so the export and the checks must keep the same layout.
Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form


    Private Sub export()
        Dim rowcount As Integer
        rowcount = 0

        ' Excel is started through late-bound COM; appXL and wbXl are shared with the clean-up
        ' call in the Finally block.
        appXL = CreateObject("Excel.Application")
        Dim xlWorkSheet1, xlWorkSheet2 As Microsoft.Office.Interop.Excel.Worksheet
        Dim oMissing As Object = System.Reflection.Missing.Value
        Try
        wbXl = appXL.Workbooks.Add
        Dim wsheets As Microsoft.Office.Interop.Excel.Sheets = wbXl.Worksheets
        ' Each Add inserts a new sheet before the current first sheet, so xlWorkSheet2, added
        ' second, ends up in front of xlWorkSheet1; only xlWorkSheet1 is filled below.
        xlWorkSheet1 = wsheets.Add(wsheets.Item(1))
        xlWorkSheet2 = wsheets.Add(wsheets.Item(1))

        Dim tmppath As String = My.Application.Info.DirectoryPath
        xlWorkSheet1.Cells.Font.Name = "Cambria"

        xlWorkSheet1.Columns.WrapText = True

        xRow = 1
        ' The Part 1 layout has four columns (class no., name, attendance, mark), so its title
        ' rows span A to D; other parts have three columns and span A to C.
        If cboPart.Tag = gcnstPart1Id Then
            setCellValues(xlWorkSheet1, "A" & xRow, "D" & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName)
            setCellValues(xlWorkSheet1, "A" & xRow + 1, "D" & xRow + 1, True, True, 13, True, cboSubject.Text & " (" & cboSubSubject.Text & ") " & "-" & cboTrial.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc)
            setCellValues(xlWorkSheet1, "A" & xRow + 2, "D" & xRow + 2, True, True, 13, True, "")
            ' The Part 1 width list has one more value than the other branch, for the extra
            ' attendance column.
            xlSetColumnWidth(xlWorkSheet1, 1, 10, 48.29, 13.71, 14.43)

        Else
            setCellValues(xlWorkSheet1, "A" & xRow, "C" & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName)
            setCellValues(xlWorkSheet1, "A" & xRow + 1, "C" & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc)
            setCellValues(xlWorkSheet1, "A" & xRow + 2, "C" & xRow + 2, True, True, 13, True, "")
            xlSetColumnWidth(xlWorkSheet1, 1, 10, 48.29, 14.43)

        End If

        ' checkValidExcel later accepts a sheet only if A4 reads exactly "Class No." and B4 reads
        ' exactly "Name", so these header strings must stay in step with it.
        setCellValues(xlWorkSheet1, "A" & xRow + 3, "A" & xRow + 3, True, True, 11, True, "Class No.")
        setCellValues(xlWorkSheet1, "B" & xRow + 3, "B" & xRow + 3, True, True, 11, False, "Name")
        If cboPart.Tag = gcnstPart1Id Then
            setCellValues(xlWorkSheet1, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Attendance")
            setCellValues(xlWorkSheet1, "D" & xRow + 3, "D" & xRow + 3, True, True, 11, True, "Mark (" & txtMaxMark.Text & ")")
        ElseIf entryMethod = "M" Then
            setCellValues(xlWorkSheet1, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Mark (" & txtMaxMark.Text & ")")
        End If

        ' Grid row i goes to sheet row 5 + i, so grid row 0 lands on row 5 and grid row 3 on row
        ' 8. Rows without an admission number are skipped but still use up their sheet row, while
        ' rowcount counts only the rows that were written.
        xRow = 5
        For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
            If dgvTrialMarkEntry.Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                rowcount = rowcount + 1
                setCellValues(xlWorkSheet1, "A" & xRow + i, "A" & xRow + i, False, False, 11, True, dgvTrialMarkEntry.Rows(i).Cells(cxClassNo).Value.ToString)
                setCellValues(xlWorkSheet1, "B" & xRow + i, "B" & xRow + i, False, False, 11, False, dgvTrialMarkEntry.Rows(i).Cells(cxName).Value.ToString)
                ' With chkBlankRpt checked, marks and grades are left empty so the sheet can serve
                ' as an entry form; Part 1 fills attendance with "P".
                If Not chkBlankRpt.Checked Then

                    If cboPart.Tag = gcnstPart1Id Then
                        setCellValues(xlWorkSheet1, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, dgvTrialMarkEntry.Rows(i).Cells(cxAttendance).Value.ToString)
                        If dgvTrialMarkEntry.Rows(i).Cells(cxMark).Value IsNot Nothing Then
                            setCellValues(xlWorkSheet1, "D" & xRow + i, "D" & xRow + i, False, False, 11, True, dgvTrialMarkEntry.Rows(i).Cells(cxMark).Value.ToString)
                        End If

                    ElseIf entryMethod = "M" Then
                        ' Convert.ToString returns an empty string for a Nothing mark, where
                        ' calling .ToString on it would throw.
                        setCellValues(xlWorkSheet1, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, Convert.ToString(dgvTrialMarkEntry.Rows(i).Cells(cxMark).Value))

                    Else
                        ' In grade mode, a grade value of -99999 means no grade is chosen. Any
                        ' other value is a GradeId, which is looked up in dt so that its GradeName
                        ' can be written.
                        Dim cell As New DataGridViewComboBoxCell
                        cell = dgvTrialMarkEntry.Rows(i).Cells(cxGrade)
                        If cell.Value <> -99999 Then
                            setCellValues(xlWorkSheet1, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, dt.Select("GradeId=" & cell.Value)(0)("GradeName").ToString)
                        Else
                            setCellValues(xlWorkSheet1, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, Nothing)
                        End If
                    End If
                Else
                    If cboPart.Tag = gcnstPart1Id Then
                        setCellValues(xlWorkSheet1, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, "P")
                    End If
                End If

            End If
        Next
        If cboPart.Tag = gcnstPart1Id Then
            ' Borders run from the header row (xRow - 1 = 4) to xRow + rowcount - 1. For example,
            ' 30 written rows give borders on rows 4 to 34, over columns 1 to 4 for Part 1 or 1 to
            ' 3 otherwise.
            xlDrawLines(xlWorkSheet1, xRow - 1, xRow + rowcount - 1, 1, 4, 1, 1, 1, 1, 1, 1, 1, 1, 2, "0, 0, 0")

        Else
            xlDrawLines(xlWorkSheet1, xRow - 1, xRow + rowcount - 1, 1, 3, 1, 1, 1, 1, 1, 1, 1, 1, 2, "0, 0, 0")

        End If

        xlSave(appXL, wbXl, xlWorkSheet1, False, "Print Preview", False)



        Finally
            ' All the Excel objects are passed to clearExcelObjects even when a step above throws.
            clearExcelObjects(appXL, wbXl, xlWorkSheet1, xlWorkSheet2, oMissing)
        End Try


    End Sub

    ''' <summary>
    ''' Returns True when replacing may go ahead. If isValidEntry(0) reports existing scores, the
    ''' user must confirm with Yes; otherwise it returns True without asking.
    ''' </summary>
    Private Function validReplace() As Boolean
        If isValidEntry(0) Then
            If MessageBox.Show("Some of the cells have score entry. Are you sure you want to replace it.?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If

    End Function


    Private Function checkValidExcel(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' The cell addresses are relative to UsedRange, so they match the sheet's A4 and B4 only
        ' when the used range begins at A1, as it does for a sheet written by export.
        If xlSheet.UsedRange.Range("A4").Value() = "Class No." And xlSheet.UsedRange.Range("B4").Value() = "Name" Then
            checkValidExcel = True
        Else
            uMsgE("Invalid excel file")
            checkValidExcel = False
        End If
    End Function

    ''' <summary>
    ''' Returns True on mismatch. The grid's leading filled rows are counted up to the first row
    ''' with no admission number and compared with the used rows minus the four title and header
    ''' rows. For example, a used range of rows 1 to 34 needs 30 filled grid rows.
    ''' </summary>
    Private Function misMatchInRowCount(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim rowCount As Integer
        rowCount = 0
        For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
            If String.IsNullOrEmpty(dgvTrialMarkEntry.Rows(i).Cells(cxAdmissionNo).Value) Then
                Exit For
            End If
            rowCount = rowCount + 1
        Next
        If rowCount <> xlSheet.UsedRange.Rows.Count - 4 Then
            misMatchInRowCount = True
        Else
            misMatchInRowCount = False
        End If

    End Function

    ''' <summary>
    ''' The expected sheet width is the grid's column count minus 6 for Part 1 and minus 7
    ''' otherwise; the difference of one matches the attendance column that only Part 1 exports.
    ''' Returns True on mismatch.
    ''' </summary>
    Private Function misMatchInColumnCount(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        If cboPart.Tag = gcnstPart1Id Then
            If dgvTrialMarkEntry.Columns.Count - 6 <> xlSheet.UsedRange.Columns.Count Then
                misMatchInColumnCount = True
            Else
                misMatchInColumnCount = False
            End If
        Else
            If dgvTrialMarkEntry.Columns.Count - 7 <> xlSheet.UsedRange.Columns.Count Then
                misMatchInColumnCount = True
            Else
                misMatchInColumnCount = False
            End If
        End If

    End Function

    Private Function mismatchInStudentName(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim flg As Integer = 0
        sheet = xlsheet
        For row As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1

            ' Grid row r is compared with sheet row r + 5 in column B, ignoring case and
            ' surrounding spaces.
            If UCase(Trim(dgvTrialMarkEntry.Rows(row).Cells(cxName).Value)) <> UCase(Trim(sheet.Cells(row + 5, 2).value)) Then
                flg = 1
                ' A missing name gets a red checker fill; a name that is present but different
                ' gets red bold text, so the two faults look different.
                If String.IsNullOrEmpty(Trim(sheet.Cells(row + 5, 2).value)) Then

                    ' Color cell background Red.
                    sheet.Range("B" & row + 5).Interior.ColorIndex = 3

                    ' Insert Red-White Checker Pattern.
                    sheet.Range("B" & row + 5).Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternChecker

                Else

                    sheet.Range("B" & row + 5).Font.Color = ColorTranslator.ToOle(Color.Red)
                    sheet.Cells(row + 5, 2).Font.Bold = True
                End If
            End If
        Next
        sheet = Nothing
        ' Returns True if any row differed; every row is still checked and marked, so all
        ' mismatches are shown at once.
        If flg = 1 Then
            mismatchInStudentName = True
        Else
            mismatchInStudentName = False
        End If
    End Function

    Private Function checkDecimalMark(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim flg As Integer = 0
        sheet = xlsheet

        ' In grade mode neither branch runs, so no cells are checked and the function returns
        ' False.
        If cboPart.Tag = gcnstPart1Id Then
            For row As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1

                ' Blank mark cells are skipped; only cells that hold non-numeric content are
                ' marked.
                If sheet.Cells(row + 5, 4).value IsNot Nothing Then
                    If Not IsNumeric(sheet.Cells(row + 5, 4).value) Then

                        sheet.Range("D" & row + 5).Font.Color = ColorTranslator.ToOle(Color.Red)
                        sheet.Cells(row + 5, 4).Font.Bold = True
                        flg = 1
                    End If
                End If
            Next
        ElseIf entryMethod = "M" Then
            For row As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1

                If sheet.Cells(row + 5, 3).value IsNot Nothing Then
                    If Not IsNumeric(sheet.Cells(row + 5, 3).value) Then

                        sheet.Range("C" & row + 5).Font.Color = ColorTranslator.ToOle(Color.Red)
                        sheet.Cells(row + 5, 3).Font.Bold = True
                        flg = 1
                    End If
                End If
            Next
        End If
        sheet = Nothing
        If flg = 1 Then
            checkDecimalMark = True
        Else
            checkDecimalMark = False
        End If
    End Function

    Private Function decimalPlaceGreaterThan2(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim flg As Integer = 0

        sheet = xlSheet
        Dim chars() As String
        If cboPart.Tag = gcnstPart1Id Then
            For row As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
                If sheet.Cells(row + 5, 4).value IsNot Nothing Then
                    ' The cell text is split on '.', so "45.125" gives "45" and "125" and is
                    ' flagged for three decimals. "45" gives one part and "1.2.3" gives three, so
                    ' neither reaches the decimal test.
                    chars = CStr(sheet.Cells(row + 5, 4).value).Split(CChar("."))
                    If chars.Length = 2 Then
                        If chars(1).Length > 2 Then

                            sheet.Range("D" & row + 5).Font.Color = ColorTranslator.ToOle(Color.Red)
                            sheet.Cells(row + 5, 4).Font.Bold = True
                            flg = 1
                        End If
                    End If
                End If
            Next
        ElseIf entryMethod = "M" Then
            For row As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
                If sheet.Cells(row + 5, 3).value IsNot Nothing Then
                    chars = CStr(sheet.Cells(row + 5, 3).value).Split(CChar("."))
                    If chars.Length = 2 Then
                        If chars(1).Length > 2 Then

                            sheet.Range("C" & row + 5).Font.Color = ColorTranslator.ToOle(Color.Red)
                            sheet.Cells(row + 5, 3).Font.Bold = True
                            flg = 1
                        End If
                    End If
                End If
            Next
        End If
        sheet = Nothing
        ' Returns True if any mark cell had more than two digits after the point.
        If flg = 1 Then
            decimalPlaceGreaterThan2 = True
        Else
            decimalPlaceGreaterThan2 = False
        End If
    End Function


    Private Function NegativeValuesChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim sheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim flg As Integer = 0
        sheet = xlSheet

        If cboPart.Tag = gcnstPart1Id Then

            ' This loop walks the sheet's rows, from 5 to UsedRange.Rows.Count, rather than the
            ' grid's rows, so its range follows the sheet.
            For row As Integer = 5 To xlSheet.UsedRange.Rows.Count

                If sheet.Cells(row, 4).value IsNot Nothing Then

                    ' Val reads the leading number in the text, so "-3abc" gives -3 and is
                    ' flagged, while "abc" gives 0 and passes.
                    If Val(sheet.Cells(row, 4).value) < 0 Then
                        sheet.Range("D" & row).Font.Color = ColorTranslator.ToOle(Color.Red)
                        sheet.Cells(row, 4).Font.Bold = True
                        flg = 1

                    End If
                End If
            Next

        ElseIf entryMethod = "M" Then

            For row As Integer = 5 To xlSheet.UsedRange.Rows.Count

                If sheet.Cells(row, 3).value IsNot Nothing Then

                    If Val(sheet.Cells(row, 3).value) < 0 Then
                        sheet.Range("C" & row).Font.Color = ColorTranslator.ToOle(Color.Red)
                        sheet.Cells(row, 3).Font.Bold = True
                        flg = 1

                    End If
                End If
            Next
        End If
        sheet = Nothing
        ' Returns True if any mark cell held a negative value.
        If flg = 1 Then
            NegativeValuesChecking = True
        Else
            NegativeValuesChecking = False
        End If

    End Function

End Class
