' Builds an Excel worksheet from the dgvToolMarkEntry grid and hands it to xlSave for print
' preview, and checks a worksheet against the grid. export picks one of three layouts: part 1
' (cboPart.Tag = gcnstPart1Id) with class number, name, attendance and mark columns; mark entry
' (entryMethod "M") with mark columns; otherwise grade columns whose combo values become grade
' names through dt. The Excel objects live in the shared appXL and wbXl and are released by
' clearExcelObjects in the Finally block. validReplace asks before overwriting existing scores,
' and mismatchInStudentName and checkDecimalMark mark bad cells in red and return True when any
' were found.
Option Explicit On
Imports Microsoft.Office.Interop
Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Print"

    Private Sub export()

        ' misValue is only handed to clearExcelObjects at the end.
        Dim misValue As Object = System.Reflection.Missing.Value
        Dim xlsheets As Excel.Sheets
        Dim xlSheet, xlsheet1 As Excel.Worksheet
        ' The application is created before the Try, so if CreateObject fails the Finally cleanup
        ' does not run.
        appXL = CreateObject("Excel.Application")
        Try
        wbXl = appXL.Workbooks.Add

        xlsheets = wbXl.Worksheets
        ' Each Add passes xlsheets(1) as Before, so the sheet is inserted at the front. xlsheet1,
        ' added second, ends up first. All content goes to xlSheet.
        xlSheet = xlsheets.Add(xlsheets(1), , , )
        xlsheet1 = xlsheets.Add(xlsheets(1), , , )

        xlSheet.Cells.Font.Name = "Cambria"

        Dim sFileName As String = My.Application.Info.DirectoryPath

        Dim arrColWidth As List(Of Double)
        xRow = 1
        arrColWidth = New List(Of Double)


        ' Widths for column A (class number) and column B (name). The header section appends one
        ' width per further column, and xlSetColumnWidth applies the list from column 1.
        arrColWidth.Clear()
        arrColWidth.Add(10)
        arrColWidth.Add(48.29)

        If cboPart.Tag = gcnstPart1Id Then
            ' The code uses Alphabet(n) for column n + 1 (checkDecimalMark pairs
            ' Alphabet(intColCnt - 1) with Cells(..., intColCnt)). With maxList.Count = 4, the
            ' marks sit at Alphabet(3) to Alphabet(5), so this title range ends at Alphabet(5),
            ' over the last mark column.
            setCellValues(xlSheet, ("A" & xRow), (Alphabet(maxList.Count + 1) & xRow), True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)

            setCellValues(xlSheet, ("A" & xRow + 1), (Alphabet(maxList.Count + 1) & xRow + 1), True, True, 13, True, cboTrial.Text & " - " & cboSubject.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc, True, False)

            setCellValues(xlSheet, ("A" & xRow + 2), (Alphabet(maxList.Count + 1) & xRow + 2), True, True, 13, True, "", True, False)


        ElseIf entryMethod = "M" Then


            setCellValues(xlSheet, ("A" & xRow), (Alphabet(maxList.Count + 1) & xRow), True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(xlSheet, ("A" & xRow + 1), (Alphabet(maxList.Count + 1) & xRow + 1), True, True, 13, True, cboTrial.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc, True, False)

            setCellValues(xlSheet, ("A" & xRow + 2), (Alphabet(maxList.Count + 1) & xRow + 2), True, True, 13, True, "", True, False)
            ' Fixed widths for this layout. The header step below applies arrColWidth from column
            ' 1 again.
            xlSetColumnWidth(xlSheet, 1, {15.86, 10, 48.29, 14.43, 11.86, 12})


        Else
            ' Grade column for grid column c is Alphabet(c - 3), so the title ends over grid
            ' column colIndex. For example, colIndex = 8 gives an end of Alphabet(5).
            setCellValues(xlSheet, ("A" & xRow), (Alphabet(colIndex - 3) & xRow), True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(xlSheet, ("A" & xRow + 1), (Alphabet(colIndex - 3) & xRow + 1), True, True, 13, True, cboTrial.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc, True, False)
            setCellValues(xlSheet, ("A" & xRow + 2), (Alphabet(colIndex - 3) & xRow + 2), True, True, 13, True, "", True, False)

            xlSetColumnWidth(xlSheet, 1, {15.86, 10, 48.29, 14.43, 12})
            ' Called here because the grade rows below look up GradeName in dt.
            getGrade(Nothing)
        End If


        If cboPart.Tag = gcnstPart1Id Then


            ' The tall row holds the rotated (Orientation 90) labels written in the loop below.
            xlSheet.Rows(xRow + 3).RowHeight = 76.5



            setCellValues(xlSheet, ("A" & xRow + 3), ("A" & xRow + 4), True, True, 11, True, "Class No.", True, False)
            setCellValues(xlSheet, ("B" & xRow + 3), ("B" & xRow + 4), True, True, 11, False, "Name", True, False)
            setCellValues(xlSheet, ("C" & xRow + 3), ("C" & xRow + 4), True, True, 11, True, "Attendance", True, False)

            arrColWidth.Add(13.71)

            ' This gives maxList.Count - 1 mark columns, starting after Class No., Name and
            ' Attendance. The second header row takes the header text of grid column CNT + 5.
            For CNT As Integer = 0 To maxList.Count - 2
                setCellValues(xlSheet, (Alphabet(CNT + 3) & xRow + 3), (Alphabet(CNT + 3) & xRow + 3), True, True, 11, True, maxList(CNT).ToString, True, False)


                setCellValues(xlSheet, (Alphabet(CNT + 3) & xRow + 4), (Alphabet(CNT + 3) & xRow + 4), True, True, 11, True, dgvToolMarkEntry.Columns(CNT + 5).HeaderText, True, False)

                xlSheet.Range(Alphabet(CNT + 3) & xRow + 3).Orientation = 90

                xlSheet.Range(Alphabet(CNT + 3) & xRow + 4).Font.Color = ColorTranslator.ToOle(Color.Blue)

                arrColWidth.Add(18)

            Next

            xlSetColumnWidth(xlSheet, 1, arrColWidth.ToArray)
        ElseIf entryMethod = "M" Then

            xlSheet.Rows(xRow + 3).RowHeight = 76.5


            setCellValues(xlSheet, ("A" & xRow + 3), ("A" & xRow + 4), True, True, 11, True, "Class No.", True, False)
            setCellValues(xlSheet, ("B" & xRow + 3), ("B" & xRow + 4), True, True, 11, False, "Name", True, False)
            For CNT As Integer = 0 To maxList.Count - 1
                setCellValues(xlSheet, (Alphabet(CNT + 2) & xRow + 3), (Alphabet(CNT + 2) & xRow + 3), True, True, 11, True, maxList(CNT).ToString, True, False)

                ' Every mark column shows the same txtMaxMark.Text in the second header row.
                setCellValues(xlSheet, (Alphabet(CNT + 2) & xRow + 4), (Alphabet(CNT + 2) & xRow + 4), True, True, 11, True, txtMaxMark.Text, True, False)

                xlSheet.Range(Alphabet(CNT + 2) & xRow + 3).Orientation = 90
                xlSheet.Range(Alphabet(CNT + 2) & xRow + 4).Font.Color = ColorTranslator.ToOle(Color.Blue)
                arrColWidth.Add(18)

            Next
            xlSetColumnWidth(xlSheet, 1, arrColWidth.ToArray)

        Else

            xlSheet.Rows(xRow + 3).RowHeight = 76.5
            setCellValues(xlSheet, ("A" & xRow + 3), ("A" & xRow + 4), True, True, 11, True, "Class No.", True, False)
            setCellValues(xlSheet, ("B" & xRow + 3), ("B" & xRow + 4), True, True, 11, False, "Name", True, False)

            For CNT As Integer = 5 To colIndex
                ' Grid column CNT goes to Alphabet(CNT - 3), spanning both header rows. Grid
                ' column 5 lands in the third sheet column, right after Name.
                setCellValues(xlSheet, (Alphabet(CNT - 4 - 1 + 2) & xRow + 3), (Alphabet(CNT - 4 - 1 + 2) & xRow + 4), True, True, 11, True, dgvToolMarkEntry.Columns(CNT).HeaderText, True, False)

                xlSheet.Range(Alphabet(CNT - 4 - 1 + 2) & xRow + 3).Orientation = 90
                arrColWidth.Add(18)

            Next
            xlSetColumnWidth(xlSheet, 1, arrColWidth.ToArray)

        End If
        ' Data rows are written at xRow + ROWCNT, so grid row 0 maps to sheet row 4 and grid row 1
        ' to sheet row 5, the header rows. Rows are written only when their Cells(2) is not
        ' Nothing.
        xRow = 4
        For ROWCNT As Integer = 0 To dgvToolMarkEntry.Rows.Count - 1

            If dgvToolMarkEntry.Rows(ROWCNT).Cells(2).Value IsNot Nothing Then
                ' Cells(1) (class number) and Cells(3) (name) are converted with .Value.ToString,
                ' which throws if either is Nothing.
                setCellValues(xlSheet, ("A" & xRow + ROWCNT), ("A" & xRow + ROWCNT), False, False, 11, True, dgvToolMarkEntry.Rows(ROWCNT).Cells(1).Value.ToString, True, False)

                setCellValues(xlSheet, ("B" & xRow + ROWCNT), ("B" & xRow + ROWCNT), False, False, 11, False, dgvToolMarkEntry.Rows(ROWCNT).Cells(3).Value.ToString, True, False)

                ' For a blank report only the class number and name are written, plus "P" in the
                ' Attendance column for part 1.
                If chkBlankRpt.Checked = False Then

                    Dim columncnt As Integer

                    If cboPart.Tag = gcnstPart1Id Then

                        setCellValues(xlSheet, ("C" & xRow + ROWCNT), ("C" & xRow + ROWCNT), False, False, 11, True, dgvToolMarkEntry.Rows(ROWCNT).Cells(4).Value, True, False)

                    End If


                    If cboPart.Tag = gcnstPart1Id Then

                        columncnt = 3
                        ' Only non-empty cells are written, and columncnt moves on for every
                        ' grid column, so an empty grid cell leaves its sheet cell empty.
                        For C As Integer = 5 To colIndex
                            If dgvToolMarkEntry.Rows(ROWCNT).Cells(C).Value IsNot Nothing Then

                                setCellValues(xlSheet, (Alphabet(columncnt) & xRow + ROWCNT), (Alphabet(columncnt) & xRow + ROWCNT), False, False, 11, True, dgvToolMarkEntry.Rows(ROWCNT).Cells(C).Value.ToString, True, False)
                            End If
                            columncnt = columncnt + 1


                        Next

                    ElseIf entryMethod = "M" Then

                        columncnt = 2
                        ' Only every third grid column (5, 8, 11, …) is exported, packed into
                        ' consecutive sheet columns from Alphabet(2). With colIndex = 11, grid
                        ' columns 5, 8 and 11 go to Alphabet(2), Alphabet(3) and Alphabet(4).
                        For C As Integer = 5 To colIndex Step 3
                            If dgvToolMarkEntry.Rows(ROWCNT).Cells(C).Value IsNot Nothing Then

                                setCellValues(xlSheet, (Alphabet(columncnt) & xRow + ROWCNT), (Alphabet(columncnt) & xRow + ROWCNT), False, False, 11, True, dgvToolMarkEntry.Rows(ROWCNT).Cells(C).Value.ToString, True, False)
                            End If
                            columncnt = columncnt + 1


                        Next
                    Else

                        Dim dgvcCombo As New DataGridViewComboBoxCell

                        columncnt = 2
                        For C As Integer = 5 To colIndex

                            ' The assignment casts the grid cell to DataGridViewComboBoxCell. A
                            ' cell of any other type throws here.
                            dgvcCombo = dgvToolMarkEntry.Rows(ROWCNT).Cells(C)
                            ' -99999 means no grade, and the sheet cell is left empty. Otherwise
                            ' the first dt row with that GradeId supplies the name. If there is no
                            ' matching row, the (0) index throws.
                            If dgvcCombo.Value <> -99999 Then

                                setCellValues(xlSheet, (Alphabet(columncnt) & xRow + ROWCNT), (Alphabet(columncnt) & xRow + ROWCNT), False, False, 11, True, dt.Select("GradeId=" & dgvcCombo.Value)(0)("GradeName").ToString, True, False)
                            Else
                                setCellValues(xlSheet, (Alphabet(columncnt) & xRow + ROWCNT), (Alphabet(columncnt) & xRow + ROWCNT), False, False, 11, True, Nothing, True, False)

                            End If
                            columncnt = columncnt + 1


                        Next

                    End If

                ElseIf cboPart.Tag = gcnstPart1Id Then
                    setCellValues(xlSheet, ("C" & xRow + ROWCNT), ("C" & xRow + ROWCNT), False, False, 11, True, "P", True, False)

                End If

            End If
        Next
        If cboPart.Tag = gcnstPart1Id Then
            ' Borders cover sheet rows xRow to xRow + row count - 1 and columns 1 to maxList.Count
            ' + 2. That is the column of Alphabet(maxList.Count + 1), the last title column.
            xlDrawLines(xlSheet, CInt(xRow), CInt(xRow + dgvToolMarkEntry.Rows.Count - 1), 1, maxList.Count + 2, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        ElseIf entryMethod = "M" Then
            xlDrawLines(xlSheet, CInt(xRow), CInt(xRow + dgvToolMarkEntry.Rows.Count - 1), 1, maxList.Count + 2, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        Else
            ' colIndex - 2 is the column of Alphabet(colIndex - 3), the last grade column.
            xlDrawLines(xlSheet, CInt(xRow), CInt(xRow + dgvToolMarkEntry.Rows.Count - 1), 1, colIndex - 2, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        End If

        xlSave(appXL, wbXl, xlSheet, False, "Print Preview", False)

        Finally
            ' Runs even when building the sheet throws, so the Excel objects are released on both
            ' paths.
            clearExcelObjects(appXL, wbXl, xlSheet, xlsheet1, misValue, Nothing)
        End Try

    End Sub
#End Region

#Region "export To Excel"

    ''' <summary>
    ''' Returns True when isValidEntry(0) is false. Otherwise it returns True only if the user
    ''' confirms with Yes.
    ''' </summary>
    Private Function validReplace()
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


    ''' <summary>
    ''' Grid row r is compared with sheet row r + 4, column B, starting from grid row 2 (sheet row
    ''' 6). The loop marks every mismatch instead of stopping at the first.
    ''' </summary>
    Private Function mismatchInStudentName(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim intmismatchflag As Integer = 0
        With xlsheet
            For intRowcnt As Integer = 2 To dgvToolMarkEntry.Rows.Count - 1

                ' Trim and UCase make the comparison ignore surrounding spaces and case. An empty
                ' Excel cell gives Nothing, which CStr/Trim treat as an empty string.
                If UCase(Trim(CStr(dgvToolMarkEntry.Rows(intRowcnt).Cells(3).Value))) <> UCase(Trim(.Cells(intRowcnt + 4, 2).value)) Then
                    intmismatchflag = 1
                    ' A missing name gets a red checker fill, while a differing name gets red bold
                    ' text, so the two cases look different.
                    If String.IsNullOrEmpty(Trim(.Cells(intRowcnt + 4, 2).value)) Then
                        .Range("B" & intRowcnt + 4).Interior.ColorIndex = 3
                        .Range("B" & intRowcnt + 4).Interior.Pattern = Excel.XlPattern.xlPatternChecker

                    Else
                        .Range("B" & intRowcnt + 4).Font.Color = ColorTranslator.ToOle(Color.Red)
                        .Cells(intRowcnt + 4, 2).Font.Bold = True
                    End If

                End If
            Next
        End With
        If intmismatchflag = 1 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Looks at the same sheet rows as mismatchInStudentName and flags any non-empty cell that
    ''' IsNumeric rejects. Layouts other than part 1 and entryMethod "M" are not checked, and the
    ''' function returns False for them.
    ''' </summary>
    Private Function checkDecimalMark(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet)

        Dim intmismatchflag As Integer = 0
        With xlsheet


            If cboPart.Tag = gcnstPart1Id Then
                For intRowcnt As Integer = 2 To dgvToolMarkEntry.Rows.Count - 1
                    ' Part 1 starts at column 4, after Class No., Name and Attendance. The scan
                    ' runs up to UsedRange.Columns.Count.
                    For intColCnt As Integer = 4 To xlsheet.UsedRange.Columns.Count
                        If .Cells(intRowcnt + 4, intColCnt).value IsNot Nothing Then
                            If IsNumeric(.Cells(intRowcnt + 4, intColCnt).value) = False Then
                                .Range(Alphabet(intColCnt - 1) & intRowcnt + 4).Font.Color = ColorTranslator.ToOle(Color.Red)
                                .Cells(intRowcnt + 4, intColCnt).Font.Bold = True
                                intmismatchflag = 1

                            End If
                        End If

                    Next
                Next

            ElseIf entryMethod = "M" Then
                For intRowcnt As Integer = 2 To dgvToolMarkEntry.Rows.Count - 1
                    ' Mark entry has no Attendance column, so the scan starts at column 3.
                    For intColCnt As Integer = 3 To xlsheet.UsedRange.Columns.Count
                        If .Cells(intRowcnt + 4, intColCnt).value IsNot Nothing Then
                            If IsNumeric(.Cells(intRowcnt + 4, intColCnt).value) = False Then
                                .Range(Alphabet(intColCnt - 1) & intRowcnt + 4).Font.Color = ColorTranslator.ToOle(Color.Red)
                                .Cells(intRowcnt + 4, intColCnt).Font.Bold = True
                                intmismatchflag = 1

                            End If
                        End If

                    Next
                Next

            End If

        End With
        If intmismatchflag = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class
