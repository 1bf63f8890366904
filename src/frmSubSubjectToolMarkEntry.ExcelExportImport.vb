' Moves the mark-entry grid to and from Excel. export builds a workbook whose second sheet holds a
' titled summary: class number, name, attendance and one column per assessment tool for each
' student. It then hands the workbook to xlSave for print preview. Import opens a user-chosen
' .xlsx, takes its second sheet, checks its header and runs validImport's checks, which also
' colour bad cells red. If the sheet passes, Import copies attendance and marks into the grid and
' recomputes total, percentage and grade; otherwise it saves the marked-up file back. Both use one
' row mapping (grid row r sits on sheet row r+4) and share appXL, wbXl and wsXl, which
' clearExcelObjects releases.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb
Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

    Private Sub export()
        Dim misValue As Object = System.Reflection.Missing.Value
        ' appXL is created before the Try, so the Finally block can release it even if adding the
        ' workbook fails.
        appXL = CreateObject("Excel.Application")
        Dim summarysheet, wsXl As Worksheet
        Try
        wbXl = appXL.Workbooks.Add
        With wbXl.Worksheets
            ' Each Add inserts before the current first sheet, so wsXl ends up first and
            ' summarysheet second; Import reads the second sheet, which is why the summary goes
            ' there.
            summarysheet = .Add(.Item(1))
            wsXl = .Add(.Item(1))
        End With
        summarysheet.Cells.Font.Name = "Cambria"

        Dim path As String = My.Application.Info.DirectoryPath
        ' Widths are applied from column 1: A (class number) 10, B (name) 48.29, C (attendance)
        ' 13.71 added below, then 18 for each tool column.
        Dim ColWidths As New List(Of Double)
        xRow = 1
        ColWidths.Clear()
        ColWidths.Add(10)
        ColWidths.Add(48.29)
        ' Rows 1 to 3 hold the school name, the subject, sub-subject, trial, division and year
        ' line, and a blank spacer, which leaves row 4 for the column titles that Import checks.
        setCellValues(summarysheet, "A" & xRow, Alphabet(maxList.Count + 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
        setCellValues(summarysheet, "A" & xRow + 1, Alphabet(maxList.Count + 1) & xRow + 1, True, True, 13, True, cboSubject.Text & " (" & cboSubSubject.Text & ") -" & cboTrial.Text & "(" & cboDivision.Text & ") " & gAcademicYearDesc, True, False)
        setCellValues(summarysheet, "A" & xRow + 2, Alphabet(maxList.Count + 1) & xRow + 2, True, True, 13, True, "", True, False)

        ' Row 4 is made tall because the tool headings written into it are rotated 90 degrees.
        summarysheet.Rows(xRow + 3).RowHeight = 76.5
        ' checkValidExcel looks for exactly "Class No." in A4 and "Name" in B4, so changing these
        ' labels or their rows makes every exported file fail import.
        setCellValues(summarysheet, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Class No.", True, False)
        setCellValues(summarysheet, "B" & xRow + 3, "B" & xRow + 4, True, True, 11, False, "Name", True, False)
        setCellValues(summarysheet, "C" & xRow + 3, "C" & xRow + 4, True, True, 11, True, "Attendance", True, False)
        ColWidths.Add(13.71)
        Dim categoryIndex As Integer
        Dim i As Integer
        ' Runs maxList.Count - 1 times; for example, a maxList of 4 entries gives 3 tool columns.
        ' Row 4 gets the maxList entry and row 5 gets the header of grid column 5 + i, where the
        ' grid's tool columns begin.
        For i = 0 To maxList.Count - 2
            setCellValues(summarysheet, Alphabet(i + 3) & xRow + 3, Alphabet(i + 3) & xRow + 3, True, True, 11, True, maxList.Item(i).ToString, True, False)
            '15.Display Tools in assessment categories
            setCellValues(summarysheet, Alphabet(i + 3) & xRow + 4, Alphabet(i + 3) & xRow + 4, True, True, 11, True, dgvSubSubjectToolMarkEntry.Columns(5 + i).HeaderText, True, False)
            summarysheet.Range(Alphabet(i + 3) & xRow + 3).Orientation = 90
            summarysheet.Range(Alphabet(i + 3) & xRow + 4).Font.Color = ColorTranslator.ToOle(Color.Blue)
            ColWidths.Add(18)
        Next

        xlSetColumnWidth(summarysheet, 1, ColWidths.ToArray)
        ' With xRow = 4, grid row r lands on sheet row r + 4, the same offset Import and the
        ' validators use (sheet row 6 is grid row 2).
        xRow = 4

        Dim r As Integer
        Dim c As Integer
        For r = 0 To dgvSubSubjectToolMarkEntry.Rows.Count - 1
            ' Rows without an admission number are not written, so they leave no entry on the
            ' sheet.
            If dgvSubSubjectToolMarkEntry.Rows(r).Cells(cxAdmissionNo).Value Is Nothing = False Then
                setCellValues(summarysheet, "A" & xRow + r, "A" & xRow + r, False, False, 11, True, dgvSubSubjectToolMarkEntry.Rows(r).Cells(cxClassNo).Value.ToString, True, False)
                setCellValues(summarysheet, "B" & xRow + r, "B" & xRow + r, False, False, 11, False, dgvSubSubjectToolMarkEntry.Rows(r).Cells(cxName).Value.ToString, True, False)
                ' A blank report marks every student present with "P" and leaves the mark cells
                ' empty for hand entry.
                If chkBlankRpt.Checked = False Then
                    setCellValues(summarysheet, "C" & xRow + r, "C" & xRow + r, False, False, 11, True, dgvSubSubjectToolMarkEntry.Rows(r).Cells(cxAttendance).Value, True, False)
                    categoryIndex = 3
                    ' categoryIndex advances even when a grid cell is empty, so each mark stays
                    ' under its own tool heading.
                    For c = 5 To colIndex
                        If dgvSubSubjectToolMarkEntry.Rows(r).Cells(c).Value Is Nothing = False Then
                            setCellValues(summarysheet, Alphabet(categoryIndex) & xRow + r, Alphabet(categoryIndex) & xRow + r, False, False, 11, True, dgvSubSubjectToolMarkEntry.Rows(r).Cells(c).Value.ToString, True, False)
                        End If
                        categoryIndex = categoryIndex + 1
                    Next
                Else
                    setCellValues(summarysheet, "C" & xRow + r, "C" & xRow + r, False, False, 11, True, "P", True, False)
                End If
            End If
        Next
        ' Borders run from row xRow across every grid row and from column 1 to column
        ' maxList.Count + 2.
        xlDrawLines(summarysheet, xRow, xRow + dgvSubSubjectToolMarkEntry.Rows.Count - 1, 1, maxList.Count + 2, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        xlSave(appXL, wbXl, summarysheet, False, "Print Preview", False)
        Finally
            clearExcelObjects(appXL, wbXl, summarysheet, wsXl, misValue, Nothing)
        End Try
    End Sub


    Private Sub Import()
        Dim xSheet, summarysheet As Excel.Worksheet
        ' status becomes 1 only after the sheet has been copied into the grid.
        status = 0
        Dim dr As OleDbDataReader = Nothing
        Dim dtTool, dtAttn As System.Data.DataTable
        Dim i As Integer
        Dim strSQL As String
        dtTool = New System.Data.DataTable
        dtAttn = New System.Data.DataTable
        strSQL = String.Empty

        getCourseSubSubjectTrialTools(Nothing)
        Dim drSec As DataRow()
        Dim dialog As New OpenFileDialog()
        dialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        dialog.Filter = "Excel files (*.xlsx)|*.xlsx"
        If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' Declining the overwrite prompt returns before Excel is started.
            If validReplace() Then
                appXL = New Excel.Application
                wbXl = appXL.Workbooks.Open(dialog.FileName)
                i = 0
                Dim item As Object
                ' Picks the second sheet, which is where export places the summary.
                For Each item In appXL.Sheets()
                    i = i + 1
                    If i = 2 Then
                        wsXl = CType(wbXl.Worksheets(item.Name), Excel.Worksheet)
                        Exit For
                    End If
                Next item

                ' The header check runs before the full validation; validation also colours
                ' invalid cells so they can be saved back for the user.
                If checkValidExcel(wsXl) Then
                    If validImport(wsXl) Then
                        ' The grade lookup below reads dt's MinPercentage, MaxPercentage, GradeId
                        ' and GradeName columns.
                        getGrade(Nothing)
                        Dim ws As DataGridView
                        Dim c As Integer
                        Dim percentage As String
                        Dim totMark As Decimal
                        Dim tempTotMark As Integer
                        With dgvSubSubjectToolMarkEntry
                            ws = dgvSubSubjectToolMarkEntry
                            tempTotMark = 0
                            ' Sheet row i maps to grid row i - 4, starting at row 6, just past the
                            ' five header rows.
                            For i = 6 To wsXl.UsedRange.Rows.Count
                                ws.Rows(i - 4).Cells(cxAttendance).Value = wsXl.Cells(i, 3).value
                                ' For an absent student, attendance is normalised to a red "A",
                                ' the mark cells are locked and cleared, and the four result cells
                                ' after colIndex (total, percentage, grade id, grade name) are
                                ' emptied.
                                If wsXl.Cells(i, 3).value = "A" Or wsXl.Cells(i, 3).value = "a" Then

                                    ws.Rows(i - 4).Cells(cxAttendance).Value = "A"

                                    ws.Rows(i - 4).Cells(cxAttendance).Style.ForeColor = Color.Red
                                    For c = 5 To colIndex
                                        ws.Rows(i - 4).Cells(c).ReadOnly = True
                                        ws.Rows(i - 4).Cells(c).Value = Nothing
                                    Next
                                    .Rows(i - 4).Cells(colIndex + 1).Value = Nothing
                                    .Rows(i - 4).Cells(colIndex + 2).Value = Nothing
                                    .Rows(i - 4).Cells(colIndex + 3).Value = Nothing
                                    .Rows(i - 4).Cells(colIndex + 4).Value = Nothing
                                Else
                                    ' Any value other than "A" or "a" is stored as "P";
                                    ' validImport's attendance check has already reported values
                                    ' other than P and A.
                                    ws.Rows(i - 4).Cells(cxAttendance).Value = "P"
                                    ws.Rows(i - 4).Cells(cxAttendance).Style.ForeColor = Color.Green
                                    Dim k As Integer
                                    k = 5
                                    totMark = 0
                                    tempTotMark = 0
                                    ' Sheet column c, starting at 4, feeds grid column k, starting
                                    ' at 5; Val turns cell text into a number, and empty cells are
                                    ' cleared without adding to the total.
                                    For c = 4 To wsXl.UsedRange.Columns.Count
                                        ws.Rows(i - 4).Cells(k).ReadOnly = False
                                        If wsXl.Cells(i, c).value() Is Nothing = False Then


                                            ws.Rows(i - 4).Cells(k).Value = Val(wsXl.Cells(i, c).value())

                                            totMark = totMark + Val(wsXl.Cells(i, c).value())
                                            ' tempTotMark records that the row has at least one
                                            ' mark; it is reset for each student.
                                            tempTotMark = 1
                                        Else
                                            ws.Rows(i - 4).Cells(k).Value = Nothing

                                        End If

                                        k = k + 1
                                    Next
                                    ' Example: marks 8 and 9.5 with max mark 20 give total 17.5,
                                    ' and 17.5 / 20 * 100 = 87.5 is passed to ourRound. The first
                                    ' dt row where MinPercentage <= 87.5 <= MaxPercentage supplies
                                    ' the grade; if none matches, the grade cells keep their old
                                    ' values.
                                    If tempTotMark = 1 Then
                                        .Rows(i - 4).Cells(colIndex + 1).Value = getTwoDecimals(totMark)
                                        percentage = ourRound(totMark / CDbl(txtMaxMark.Text) * 100)
                                        .Rows(i - 4).Cells(colIndex + 2).Value = percentage
                                        drSec = dt.Select("MinPercentage<=" & percentage & " AND MaxPercentage>=" & percentage)
                                        If drSec.Count > 0 Then
                                            .Rows(i - 4).Cells(colIndex + 3).Value = drSec(0)("GradeId")
                                            .Rows(i - 4).Cells(colIndex + 4).Value = drSec(0)("GradeName")

                                        End If
                                    Else
                                        ' A row with no marks gets no total or percentage rather
                                        ' than zero percent.
                                        .Rows(i - 4).Cells(colIndex + 1).Value = Nothing
                                        .Rows(i - 4).Cells(colIndex + 2).Value = Nothing
                                        .Rows(i - 4).Cells(colIndex + 3).Value = Nothing
                                        .Rows(i - 4).Cells(colIndex + 4).Value = Nothing
                                    End If


                                End If

                            Next
                        End With
                        valueChanged = True
                        status = 1
                    Else
                        Dim misValue As Object = System.Reflection.Missing.Value
                        ' On failed validation, the workbook with its red markings is saved over
                        ' the chosen file, with Excel's overwrite prompt turned off, so the user
                        ' can open it and see the invalid cells.
                        appXL.DisplayAlerts = False
                        ' An error in the save jumps to lblerror, which skips the
                        ' clearExcelObjects call just below.
                        On Error GoTo lblerror
                        wsXl.SaveAs(dialog.FileName)
                        clearExcelObjects(appXL, wbXl, wsXl, xSheet, misValue, Nothing)
lblerror:
                        ' Error 1004 from the save produces the message asking the user to close
                        ' the file and import again. Err.Number 0 means the save succeeded and the
                        ' objects were already released, so the sub exits before the second
                        ' release.
                        If Err.Number = 1004 Then
                            uMsgE("To list invalid data, close and import file again.")
                        ElseIf Err.Number = 0 Then
                            Exit Sub
                        End If
                    End If
                End If
                ' Reached after a header failure, a successful import or a failed save, and
                ' releases the Excel objects opened above.
                Dim misMark As Object = System.Reflection.Missing.Value
                clearExcelObjects(appXL, wbXl, wsXl, summarysheet, misMark, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' isValidEntry returning true is taken to mean existing scores are present. The result is True
    ''' when there are none or the user answers Yes.
    ''' </summary>
    Private Function validReplace()
        Dim val As Integer
        If isValidEntry(val) Then
            If MessageBox.Show("Some of the cells have score entry. Are you sure you want to replace it.?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                validReplace = True
            Else
                validReplace = False
            End If
        Else
            validReplace = True
        End If
    End Function

    ''' <summary>
    ''' A4 and B4 are addressed within UsedRange and compared with the labels export writes; on
    ''' failure this function shows the error message itself.
    ''' </summary>
    Private Function checkValidExcel(ByVal xlSheet As Worksheet)
        If xlSheet.UsedRange.Range("A4").Value = "Class No." And xlSheet.UsedRange.Range("B4").Value = "Name" Then
            checkValidExcel = True
        Else
            uMsgE("Invalid excel file")
            checkValidExcel = False
        End If
    End Function

    ''' <summary>
    ''' Every check runs even after one fails, so the user sees all problems in one message and each
    ''' check can mark its own cells. strError is a shared field that is reset here.
    ''' </summary>
    Private Function validImport(ByVal xlSheet As Worksheet)
        Dim strError1 As String
        strError1 = "Importing violated "

        strError = String.Empty
        If misMatchInRowCount(xlSheet) Then
            strError = strError & "* Mismatch in Row count " & vbCrLf
        End If
        If misMatchInColumnCount(xlSheet) Then
            strError = strError & "* Mismatch in Column count " & vbCrLf
        End If
        If mismatchInStudentName(xlSheet) Then
            strError = strError & "* Mismatch in student name " & vbCrLf
        End If
        If checkDecimalMark(xlSheet) Then
            strError = strError & "* Non Numeric values not allowed " & vbCrLf
        End If
        If decimalPlaceGreaterThan2(xlSheet) Then
            strError = strError & "* Decimal place must be less than or equal to 2" & vbCrLf
        End If
        If maxMarkChecking(xlSheet) Then
            strError = strError & "* Mark  must be less than or equal to Max Mark of tool" & vbCrLf
        End If
        If NegativeValuesChecking(xlSheet) Then
            strError = strError & "* Negative values not allowed " & vbCrLf
        End If
        If AttendanceChecking(xlSheet) Then
            strError = strError & "* Only 'P' and 'A' values allowed in attendance column " & vbCrLf
        End If
        If misMatchInToolOrder(xlSheet) Then
            strError = strError & "* Tool order different " & vbCrLf
        End If

        If Not String.IsNullOrEmpty(strError) Then
            uMsgE(strError1 & vbCrLf & strError)
            validImport = False
        Else
            validImport = True
        End If
    End Function

    ''' <summary>
    ''' Counts students from grid row 2 up to the first empty admission number; the sheet's used
    ''' rows minus its 5 header rows must equal that count. For example, 30 students need 35 used
    ''' rows.
    ''' </summary>
    Private Function misMatchInRowCount(ByVal xlSheet As Worksheet)
        Dim rowCount As Integer
        rowCount = 0
        Dim r As Integer
        For r = 2 To dgvSubSubjectToolMarkEntry.Rows.Count - 1
            If String.IsNullOrEmpty(dgvSubSubjectToolMarkEntry.Rows(r).Cells(cxAdmissionNo).Value) Then
                Exit For
            End If
            rowCount = rowCount + 1
        Next
        If rowCount <> xlSheet.UsedRange.Rows.Count - 5 Then
            misMatchInRowCount = True
        Else
            misMatchInRowCount = False
        End If
    End Function

    ''' <summary>
    ''' The grid must have six more columns than the sheet's used range; for example, a sheet with 3
    ''' fixed columns plus 4 tools (7 columns) needs a 13-column grid.
    ''' </summary>
    Private Function misMatchInColumnCount(ByVal xlSheet As Worksheet)
        If dgvSubSubjectToolMarkEntry.Columns.Count - 6 <> xlSheet.UsedRange.Columns.Count Then
            misMatchInColumnCount = True
        Else
            misMatchInColumnCount = False
        End If
    End Function

    ''' <summary>
    ''' Grid row i is compared with sheet row i + 4, column B, trimmed and case-insensitive. An
    ''' empty sheet name gets a red checkered fill, a differing name gets red bold text, and any
    ''' mismatch sets the flag.
    ''' </summary>
    Private Function mismatchInStudentName(ByVal xlsheet As Worksheet)
        Dim errorCount As Integer = 0
        With xlsheet
            For i = 2 To dgvSubSubjectToolMarkEntry.Rows.Count - 1
                If UCase(Trim(CStr(dgvSubSubjectToolMarkEntry.Rows(i).Cells(cxName).Value))) <> UCase(Trim(.cells(i + 4, 2).value)) Then
                    errorCount = 1
                    If String.IsNullOrEmpty(Trim(.cells(i + 4, 2).value)) Then
                        xlsheet.range("B" & i + 4).Interior.ColorIndex = 3
                        xlsheet.range("B" & i + 4).Interior.Pattern = Excel.XlPattern.xlPatternChecker
                    Else
                        xlsheet.range("B" & i + 4).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlsheet.cells(i + 4, 2).Font.Bold = True
                    End If
                End If
            Next
        End With
        If errorCount = 1 Then
            mismatchInStudentName = True

        Else
            mismatchInStudentName = False
        End If


    End Function

    ''' <summary>
    ''' Every non-empty cell from column 4 in the student rows that IsNumeric rejects is turned red
    ''' and bold; this reports non-numeric marks, while decimal places are checked separately.
    ''' </summary>
    Private Function checkDecimalMark(ByVal xlsheet As Worksheet)
        Dim errorCount As Integer = 0
        With xlsheet
            For i = 2 To dgvSubSubjectToolMarkEntry.Rows.Count - 1
                For c = 4 To xlsheet.UsedRange.Columns.Count Step 1
                    If .cells(i + 4, c).value Is Nothing = False Then
                        If IsNumeric(.cells(i + 4, c).value()) = False Then
                            xlsheet.range(Alphabet(c - 1) & i + 4).Font.Color = ColorTranslator.ToOle(Color.Red)
                            xlsheet.cells(i + 4, c).Font.Bold = True
                            errorCount = 1
                        End If
                    End If
                Next
            Next
        End With
        If errorCount = 1 Then
            checkDecimalMark = True
        Else
            checkDecimalMark = False
        End If
    End Function
End Class
