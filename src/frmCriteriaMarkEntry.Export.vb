' Builds an Excel copy of the criteria mark-entry grid and hands it to xlSave as a "Print
' Preview". The export method first sizes the title from dtTools and dtCriterias. It then writes
' three title rows and header rows 4 to 6 in one of three layouts, chosen by cboPart.Tag and
' entryMethod. The grid rows are copied from sheet row 7, borders are drawn, and the Excel objects
' are released in Finally. It reuses the shared fields appXL, wbXl, xRow and xCol, resetting xRow
' and xCol itself, so their earlier values don't matter.
Imports Microsoft.Office.Interop
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Transfer
Imports Amazon.S3.Model

Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' The header rows are built in the same tool order as the data loop's editable grid columns,
    ''' so sheet column xIndex lines up with the header written at the same position.
    ''' </summary>
    Private Sub export()
        ' colCount is the number of sheet columns, used to span the title rows; a tool whose
        ' CourseSubjectTrialToolId is -1 adds no columns here.
        Dim colCount As Integer = 0
        For i As Integer = 0 To dtTools.Rows.Count - 1
            If dtTools.Rows(i).Item("CourseSubjectTrialToolId") <> -1L Then
                Dim BrRows() As DataRow
                ' The filter is built by concatenation, so the id must be numeric for
                ' DataTable.Select to parse it.
                BrRows = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(i).Item("CourseSubjectTrialToolId"))
                If BrRows.Count > 0 Then
                    ' Count - 1 matches the header loops below, which give one criteria row per
                    ' tool no column of its own (the last row, or the row whose criteria id is
                    ' -1). Example: a tool with 4 criteria rows and one with none give 3 + 1 = 4.
                    colCount += BrRows.Count - 1
                Else
                    ' A tool without criteria still takes one column for its own name and mark.
                    colCount += 1
                End If
            End If
        Next
        ' Adds the Class No. and Name columns; with the example above colCount is 6, and the title
        ' spans A to Alphabet.Chars(5).
        colCount += 2

        ' noValue is only passed on to the cleanup call.
        Dim noValue As Object = System.Reflection.Missing.Value
        Dim xlWorkSheet1 As Excel.Worksheet = Nothing
        Dim xlWorkSheet2 As Excel.Worksheet = Nothing
        ' Created outside the Try, so the Finally cleanup does not run if CreateObject itself
        ' fails.
        appXL = CreateObject("Excel.Application")
        Try
        wbXl = appXL.Workbooks.Add
        Dim oSheets As Excel.Sheets = wbXl.Worksheets
        ' Both sheets are inserted before the current first sheet, so the second Add puts
        ' xlWorkSheet2 ahead of xlWorkSheet1; only xlWorkSheet1 is filled.
        xlWorkSheet1 = oSheets.Add(oSheets(1))
        xlWorkSheet2 = oSheets.Add(oSheets(1))
        xlWorkSheet1.Cells.Font.Name = "Cambria"

        Dim strLogoFile As String = My.Application.Info.DirectoryPath
        Dim colArray As List(Of Double)
        colArray = New List(Of Double)

        ' Fill in data.
        xRow = 1
        ' xCol uses the same indexing as Alphabet.Chars, and 2 is the first column after Class No.
        ' and Name; each header branch moves it past every column it writes.
        xCol = 2
        colArray.Clear()
        ' The widths for Class No. and Name come first; one 18 is appended for each mark column,
        ' and the list is applied once the headers are built.
        colArray.Add(10)
        colArray.Add(48.29)

        If cboPart.Tag = gcnstPart1Id Then
            ' The title rows are merged from A to the last column: the school name, then the
            ' trial, subject for Part 1 only, division and academic year, then a blank row.
            setCellValues(xlWorkSheet1, "A" & xRow, Alphabet.Chars(colCount - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(xlWorkSheet1, "A" & xRow + 1, Alphabet.Chars(colCount - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & cboSubject.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc, True, False)
            setCellValues(xlWorkSheet1, "A" & xRow + 2, Alphabet.Chars(colCount - 1) & xRow + 2, True, True, 13, True, "", True, False)

        ElseIf entryMethod = "M" Then

            setCellValues(xlWorkSheet1, "A" & xRow, Alphabet.Chars(colCount - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(xlWorkSheet1, "A" & xRow + 1, Alphabet.Chars(colCount - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc, True, False)
            setCellValues(xlWorkSheet1, "A" & xRow + 2, Alphabet.Chars(colCount - 1) & xRow + 2, True, True, 13, True, "", True, False)
            ' This fixed width list is overwritten later by the colArray call, which also starts
            ' at column 1.
            xlSetColumnWidth(xlWorkSheet1, 1,
                   New Double() {15.86, 10, 48.29, 14.43, 11.86, 12})
        Else
            setCellValues(xlWorkSheet1, "A" & xRow, Alphabet.Chars(colCount - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(xlWorkSheet1, "A" & xRow + 1, Alphabet.Chars(colCount - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc, True, False)
            setCellValues(xlWorkSheet1, "A" & xRow + 2, Alphabet.Chars(colCount - 1) & xRow + 2, True, True, 13, True, "", True, False)
            xlSetColumnWidth(xlWorkSheet1, 1,
                   New Double() {15.86, 10, 48.29, 14.43, 12})

            ' Runs only in the grade layout, before the data loop reads GradeName from dt.
            getGrade(Nothing)
        End If

        If cboPart.Tag = gcnstPart1Id Then
            ' The tall row and the 90-degree orientation set on each header cell in this row keep
            ' long tool and criteria names readable.
            xlWorkSheet1.Rows(xRow + 3).RowHeight = 76.5
            ' Class No. and Name are merged down all three header rows, 4 to 6.
            setCellValues(xlWorkSheet1, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True, False)
            setCellValues(xlWorkSheet1, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True, False)

            For i As Integer = 0 To dtTools.Rows.Count - 1
                If dtTools.Rows(i).Item("CourseSubjectTrialToolId") <> -1L Then
                    Dim BrRows() As DataRow
                    BrRows = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(i).Item("CourseSubjectTrialToolId"))
                    If BrRows.Count > 0 Then
                        ' In the Part 1 layout the tool name spans NoOfColumns - 1 columns taken
                        ' from dtTools, not from the criteria count. Example: with xCol = 2 and
                        ' NoOfColumns = 4 it covers positions 2 to 4.
                        setCellValues(xlWorkSheet1, Alphabet.Chars(xCol) & xRow + 3, Alphabet.Chars(xCol + dtTools.Rows(i).Item("NoOfColumns") - 2) & xRow + 3, True, True, 11, True, dtTools.Rows(i).Item("ToolName"), True, False)

                        For j As Integer = 0 To BrRows.Count - 1
                            ' A criteria row whose id is -1 gets no header, but its j still counts
                            ' toward the column offset.
                            If BrRows(j).Item("CourseSubjectToolCriteriaId") <> -1L Then
                                setCellValues(xlWorkSheet1, Alphabet.Chars(xCol + j) & xRow + 4, Alphabet.Chars(xCol + j) & xRow + 4, True, True, 11, True, BrRows(j).Item("CriteriaName"), True, False)
                                ' Row 6 holds the maximum mark (CMark) under each criteria name in
                                ' row 5.
                                setCellValues(xlWorkSheet1, Alphabet.Chars(xCol + j) & xRow + 5, Alphabet.Chars(xCol + j) & xRow + 5, True, True, 11, True, BrRows(j).Item("CMark"), True, False)
                                colArray.Add(18)
                                xlWorkSheet1.Range(Alphabet.Chars(xCol + j) & xRow + 3).Orientation = 90
                            End If
                        Next
                        ' xCol advances by NoOfColumns - 1 to stay in step with the tool-name span
                        ' above.
                        xCol = xCol + dtTools.Rows(i).Item("NoOfColumns") - 1
                    Else
                        ' A tool without criteria has its name merged over rows 4 and 5 and its
                        ' TMark in row 6.
                        setCellValues(xlWorkSheet1, Alphabet.Chars(xCol) & xRow + 3, Alphabet.Chars(xCol) & xRow + 4, True, True, 11, True, dtTools.Rows(i).Item("ToolName"), True, False)
                        setCellValues(xlWorkSheet1, Alphabet.Chars(xCol) & xRow + 5, Alphabet.Chars(xCol) & xRow + 5, True, True, 11, True, dtTools.Rows(i).Item("TMark"), True, False)
                        xlWorkSheet1.Range(Alphabet.Chars(xCol) & xRow + 3).Orientation = 90
                        colArray.Add(18)
                        xCol = xCol + 1
                    End If
                End If
            Next

            xlSetColumnWidth(xlWorkSheet1, 1, colArray.ToArray)

        ElseIf entryMethod = "M" Then

            xlWorkSheet1.Rows(xRow + 3).RowHeight = 76.5
            setCellValues(xlWorkSheet1, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True, False)
            setCellValues(xlWorkSheet1, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True, False)

            For i As Integer = 0 To dtTools.Rows.Count - 1
                Dim BrRows() As DataRow
                BrRows = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(i).Item("CourseSubjectTrialToolId"))
                If BrRows.Count > 0 Then
                    ' In this layout the span and the loop use BrRows.Count instead, so the last
                    ' criteria row of each tool is left out.
                    setCellValues(xlWorkSheet1, Alphabet.Chars(xCol) & xRow + 3, Alphabet.Chars(xCol + BrRows.Count - 2) & xRow + 3, True, True, 11, True, dtTools.Rows(i).Item("ToolName"), True, False)

                    For j As Integer = 0 To BrRows.Count - 2
                        setCellValues(xlWorkSheet1, Alphabet.Chars(xCol + j) & xRow + 4, Alphabet.Chars(xCol + j) & xRow + 4, True, True, 11, True, BrRows(j).Item("CriteriaName"), True, False)
                        setCellValues(xlWorkSheet1, Alphabet.Chars(xCol + j) & xRow + 5, Alphabet.Chars(xCol + j) & xRow + 5, True, True, 11, True, BrRows(j).Item("CMark"), True, False)
                        colArray.Add(18)
                        xlWorkSheet1.Range(Alphabet.Chars(xCol + j) & xRow + 3).Orientation = 90
                    Next
                    ' xCol moves past exactly the Count - 1 columns written by the loop above.
                    xCol = xCol + BrRows.Count - 1
                Else
                    setCellValues(xlWorkSheet1, Alphabet.Chars(xCol) & xRow + 3, Alphabet.Chars(xCol) & xRow + 4, True, True, 11, True, dtTools.Rows(i).Item("ToolName"), True, False)
                    setCellValues(xlWorkSheet1, Alphabet.Chars(xCol) & xRow + 5, Alphabet.Chars(xCol) & xRow + 5, True, True, 11, True, dtTools.Rows(i).Item("TMark"), True, False)
                    xlWorkSheet1.Range(Alphabet.Chars(xCol) & xRow + 3).Orientation = 90
                    colArray.Add(18)
                    xCol = xCol + 1
                End If
            Next

            xlSetColumnWidth(xlWorkSheet1, 1, colArray.ToArray)
        Else
            xlWorkSheet1.Rows(xRow + 3).RowHeight = 76.5
            setCellValues(xlWorkSheet1, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True, False)
            setCellValues(xlWorkSheet1, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True, False)

            For i As Integer = 0 To dtTools.Rows.Count - 1
                Dim BrRows() As DataRow
                BrRows = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(i).Item("CourseSubjectTrialToolId"))
                If BrRows.Count > 0 Then
                    setCellValues(xlWorkSheet1, Alphabet.Chars(xCol) & xRow + 3, Alphabet.Chars(xCol + BrRows.Count - 2) & xRow + 3, True, True, 11, True, dtTools.Rows(i).Item("ToolName"), True, False)

                    For j As Integer = 0 To BrRows.Count - 2
                        ' Grade entry has no maximum marks, so each criteria name fills rows 5 and
                        ' 6.
                        setCellValues(xlWorkSheet1, Alphabet.Chars(xCol + j) & xRow + 4, Alphabet.Chars(xCol + j) & xRow + 5, True, True, 11, True, BrRows(j).Item("CriteriaName"), True, False)
                        colArray.Add(18)
                        xlWorkSheet1.Range(Alphabet.Chars(xCol + j) & xRow + 3).Orientation = 90
                    Next
                    xCol = xCol + BrRows.Count - 1
                Else
                    ' A tool without criteria has its name merged over all three header rows.
                    setCellValues(xlWorkSheet1, Alphabet.Chars(xCol) & xRow + 3, Alphabet.Chars(xCol) & xRow + 5, True, True, 11, True, dtTools.Rows(i).Item("ToolName"), True, False)
                    xlWorkSheet1.Range(Alphabet.Chars(xCol) & xRow + 3).Orientation = 90
                    colArray.Add(18)
                    xCol = xCol + 1
                End If
            Next

            xlSetColumnWidth(xlWorkSheet1, 1, colArray.ToArray)
        End If

        ' Data starts at row 7, right below header rows 4 to 6.
        xRow = 7
        ' Grid rows 0 to 2 are not exported, and a row without an admission number is skipped
        ' without using a sheet row, so no blank lines appear.
        For i As Integer = 3 To dgvCriteriaMarkEntry.Rows.Count - 1
            If dgvCriteriaMarkEntry.Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                setCellValues(xlWorkSheet1, "A" & xRow, "A" & xRow, False, False, 11, True, dgvCriteriaMarkEntry.Rows(i).Cells(cxClassNo).Value.ToString, True, False)
                setCellValues(xlWorkSheet1, "B" & xRow, "B" & xRow, False, False, 11, False, dgvCriteriaMarkEntry.Rows(i).Cells(cxName).Value.ToString, True, False)

                ' For a blank report only Class No. and Name are filled in, leaving the mark cells
                ' empty for writing in by hand.
                If chkBlankRpt.Checked = False Then
                    If cboPart.Tag = gcnstPart1Id Then
                        Dim xIndex As Integer = 2
                        For j As Integer = 4 To colIndex
                            If editColIndexList.Contains(j) Then
                                If dgvCriteriaMarkEntry.Rows(i).Cells(j).Value IsNot Nothing Then
                                    setCellValues(xlWorkSheet1, Alphabet.Chars(xIndex) & xRow, Alphabet.Chars(xIndex) & xRow, False, False, 11, True, dgvCriteriaMarkEntry.Rows(i).Cells(j).Value.ToString, True, False)
                                End If
                                ' xIndex advances even when the cell is empty, so later values
                                ' stay under their own headers.
                                xIndex = xIndex + 1
                            End If
                        Next

                    Else
                        If entryMethod = "M" Then
                            Dim xIndex As Integer = 2
                            ' Only every third grid column from 4 is checked (4, 7, 10, ...), and
                            ' then only if it is in editColIndexList.
                            For j As Integer = 4 To colIndex Step 3
                                If editColIndexList.Contains(j) Then
                                    If dgvCriteriaMarkEntry.Rows(i).Cells(j).Value IsNot Nothing Then
                                        setCellValues(xlWorkSheet1, Alphabet.Chars(xIndex) & xRow, Alphabet.Chars(xIndex) & xRow, False, False, 11, True, dgvCriteriaMarkEntry.Rows(i).Cells(j).Value.ToString, True, False)
                                    End If
                                    xIndex = xIndex + 1
                                End If
                            Next
                        Else
                            ' This first instance is replaced by each grid cell assigned in the
                            ' loop.
                            Dim mCell As New DataGridViewComboBoxCell
                            Dim xIndex As Integer = 2
                            For j As Integer = 4 To colIndex
                                If editColIndexList.Contains(j) Then
                                    mCell = dgvCriteriaMarkEntry.Rows(i).Cells(j)
                                    ' The value -99999 marks a cell with no grade chosen, which is
                                    ' written as an empty cell.
                                    If mCell.Value <> -99999 Then
                                        ' The cell value is a GradeId looked up in dt; the first
                                        ' match's GradeName is written.
                                        setCellValues(xlWorkSheet1, Alphabet.Chars(xIndex) & xRow, Alphabet.Chars(xIndex) & xRow, False, False, 11, True, dt.Select("GradeId=" & mCell.Value)(0).Item("GradeName").ToString, True, False)
                                    Else
                                        setCellValues(xlWorkSheet1, Alphabet.Chars(xIndex) & xRow, Alphabet.Chars(xIndex) & xRow, False, False, 11, True, Nothing, True, False)
                                    End If
                                    xIndex = xIndex + 1
                                End If
                            Next
                        End If
                    End If
                End If

                ' xRow moves only for exported rows, so after the loop it is one past the last
                ' data row.
                xRow = xRow + 1
            End If
        Next

        ' Borders run from header row 4 to the last data row (xRow - 1), and from column 1 to
        ' xCol, the position just past the last header column.
        xlDrawLines(xlWorkSheet1, 4, xRow - 1, 1, xCol,
                       1, True, True, True, True, True, True, True,
                       2, "0, 0, 0")

        xlSave(appXL, wbXl, xlWorkSheet1, False, "Print Preview", False)
        Finally
        ' Runs on success or failure, releasing the Excel application, workbook and both sheets.
        clearExcelObjects(appXL, wbXl, xlWorkSheet1, xlWorkSheet2, noValue, Nothing)
        End Try
    End Sub

End Class
