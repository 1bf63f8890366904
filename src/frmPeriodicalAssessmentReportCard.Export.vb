' Builds periodic assessment report cards in Excel through COM interop. A card is made for each
' student who has marks for the assessment selected in cboPeriodicalAssessment. The export routine
' first picks a column layout from the grade/mark check boxes and the tabulation radio buttons. It
' then writes each card from top to bottom, using the shared row counters xRow, xRowLeft and
' xGraphRow to track where the next block goes. Helper methods draw the subject tables, the graph
' and the closing sections; each takes the current row and returns the next free one, so their
' calls must stay in the order shown. The str argument picks the result: "U" builds one workbook
' per student, saves it as a PDF and uploads it, "E" saves through xlSave, "P" shows a print
' preview, and every mode except "U" stacks all cards on one worksheet.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Security.AccessControl
Imports Microsoft.Reporting.WinForms
Imports System.Globalization
Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every later step reads the layout variables set below (currencyColumn, f2, the second and
    ''' third column ranges, lastColumnCount and lastRowcount). Any new layout option must therefore
    ''' assign all of them together. toPrint is read only when str is "E".
    ''' </summary>
    Private Sub export(ByVal toPrint As Boolean, ByVal str As String)
        ' targetFolder and targetuploadFolder stay empty unless str is "U", and only the "U" path
        ' reads them.
        Dim targetFolder As String = ""
        Dim targetuploadFolder As String = ""
        ' currencyColumn is the rightmost column letter of the card body: the header, headings and
        ' shaded blocks all end there. f2 is always the letter two columns to its right, where the
        ' top colour band ends (J gives L, K gives M, M gives O, P gives R).
        Dim currencyColumn, f2 As String
        Dim lastColumnCount, secondColumnFrom, secondColumnTo, thirdColumnFrom, thirdColumnTo, lastRowcount As Integer
        ' Missing.Value is the COM placeholder for an omitted optional argument; here it is only
        ' passed on to clearExcelObjects.
        Dim missing As Object = System.Reflection.Missing.Value
        Dim path As String
        ' appXL and wbXl are form-level fields shared with the helper methods, so this instance is
        ' the one they write into until it is released.
        appXL = New Excel.Application

        wbXl = appXL.Workbooks.Add()
        Dim wsXl As Excel.Sheets = wbXl.Worksheets
        ' Sheets.Add inserts the new sheet before the sheet it is given. After these three calls,
        ' xlWorkSheet1 is first, xlWorkSheet2 second and xlWorkSheet, the card itself, third. The
        ' "U" path depends on this order when it hides the first two sheets.
        Dim xlWorkSheet1 As Excel.Worksheet = CType(wsXl.Add(wsXl.Item(1)), Excel.Worksheet)
        Dim xlWorkSheet2 As Excel.Worksheet = CType(wsXl.Add(wsXl.Item(2)), Excel.Worksheet)
        Dim xlWorkSheet As Excel.Worksheet = CType(wsXl.Add(wsXl.Item(3)), Excel.Worksheet)
        ' Font and wrapping are set on the whole sheet before anything is written, so every cell
        ' filled later takes them on.
        xlWorkSheet.Cells.Font.Name = "Cambria"
        xlWorkSheet.Columns("G:G").wraptext = True


        path = My.Application.Info.DirectoryPath

        ' The row counters start at 1 for the first card. Outside "U" mode they are not reset
        ' inside the student loop, so each later card continues below the previous one on this
        ' same sheet.
        xRow = 1
        Dim firstRowValue, firstGraphRow, lastGraphRow, lastGraphColumn As Integer
        Dim picXValue As Long = 1
        ' imgNo counts the pictures placed on the card sheet. The student-photo code reaches its
        ' picture through Shapes(imgNo), so every AddPicture below must also increase this count.
        imgNo = 0
        xGraphRow = 1
        ' The layout comes from the display mode (grade only, marks only, or the final Else when
        ' neither box is ticked) combined with newTabulation and the tabulation radio buttons.
        ' Each case passes xlSetColumnWidth a run of equal widths whose length grows with
        ' currencyColumn: four for J, five for K, six for L, seven for M and ten for P. Example:
        ' grade only, old tabulation and rdbPtOrNbOrSe checked gives four 18-wide columns, with
        ' the body ending at J and the colour band at L.
        If chkShowOnlyGrade.Checked = True Then
            If newTabulation = False Then
                ' Because the conditions are joined with Or, unticking chkSeperatePass alone
                ' selects this layout whatever radio button is set.
                If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Or rdbPtAndNbAndSe.Checked = True Then
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 18, 18, 18, 18, 0.42, 1)
                    currencyColumn = "J"
                    f2 = "L"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 8
                    thirdColumnTo = 8
                    lastColumnCount = 10
                    lastRowcount = 10
                ElseIf rdbPtAndNbOrSe.Checked = True Then
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 14, 14, 14, 14, 14, 0.42, 1)
                    currencyColumn = "K"
                    f2 = "M"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 8
                    thirdColumnTo = 8
                    lastColumnCount = 10
                    lastrowcount = 10
                End If
            Else
                ' In the new tabulation with separate pass marks and rdbPPTorMAorPForSE clear, a
                ' sixth 12-wide column is added and the body extends to L.
                If rdbPPTorMAorPForSE.Checked = True Or chkSeperatePass.Checked = False Then
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 15, 15, 15, 15, 15, 0.42, 1)
                    currencyColumn = "K"
                    f2 = "M"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 8
                    thirdColumnTo = 8
                    lastColumnCount = 10
                    lastrowcount = 10
                Else
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 12, 12, 12, 12, 12, 12, 0.42, 1)
                    currencyColumn = "L"
                    f2 = "N"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 8
                    thirdColumnTo = 8
                    lastColumnCount = 10
                    lastrowcount = 10
                End If

            End If
        ElseIf chkShowMarkOnly.Checked = True Then
            If newTabulation = True Then
                ' With chkSeperatePass checked and rdbPPTorMAorPForSE unchecked the Else branch
                ' uses the same layout.
                If chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7.5, 11.5, 11.5, 11.5, 11.5, 11.5, 11.5, 0.42, 1)
                    currencyColumn = "L"
                    f2 = "N"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    ' Mark-only layouts in the new tabulation move the third column range to
                    ' column 9 and raise lastColumnCount to 11 and lastRowcount to 12. These
                    ' values go straight to the end-section helpers.
                    thirdColumnFrom = 9
                    thirdColumnTo = 9
                    lastColumnCount = 11
                    lastrowcount = 12
                Else
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7.5, 11.5, 11.5, 11.5, 11.5, 11.5, 11.5, 0.42, 1)
                    currencyColumn = "L"
                    f2 = "N"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 9
                    thirdColumnTo = 9
                    lastColumnCount = 11
                    lastrowcount = 12
                End If
            Else
                ' Both arms here assign the same values, so old-tabulation mark-only cards always
                ' use the five-column layout ending at K.
                If chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7.5, 14.43, 14.43, 14.43, 14.43, 14.43, 0.42, 1)
                    currencyColumn = "K"
                    f2 = "M"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 8
                    thirdColumnTo = 8
                    lastColumnCount = 10
                    lastrowcount = 10
                Else
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7.5, 14.43, 14.43, 14.43, 14.43, 14.43, 0.42, 1)
                    currencyColumn = "K"
                    f2 = "M"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 8
                    thirdColumnTo = 8
                    lastColumnCount = 10
                    lastrowcount = 10
                End If
            End If

        Else
            ' The layouts with both grades and marks are the widest. The split-pass old-tabulation
            ' case uses ten 7-wide columns ending at P and narrows column G to 5.14 to make room
            ' for them.
            If newTabulation = False Then
                If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Then
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 11.71, 11.71, 11.71, 11.71, 11.71, 11.71, 0.42, 1)
                    currencyColumn = "L"
                    f2 = "N"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 8
                    ' Here thirdColumnTo is one past thirdColumnFrom, giving a two-column third
                    ' range. In every grade-only and mark-only layout that range is a single
                    ' column.
                    thirdColumnTo = 9
                    lastColumnCount = 11
                    lastrowcount = 12
                Else
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 5.14, 7, 7, 7, 7, 7, 7, 7, 7, 7, 7, 0.42, 1)
                    currencyColumn = "P"
                    f2 = "R"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 10
                    thirdColumnTo = 10
                    lastColumnCount = 14
                    lastrowcount = 15
                End If

            Else
                If chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 10.14, 10.14, 10.14, 10.14, 10.14, 10.14, 10.14, 0.42, 1)
                    currencyColumn = "M"
                    f2 = "O"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 8
                    thirdColumnTo = 9
                    lastColumnCount = 12
                    lastrowcount = 13
                Else
                    xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 7, 7, 7, 7, 7, 7, 7, 7, 7, 7, 0.42, 1)
                    currencyColumn = "P"
                    f2 = "R"
                    secondColumnFrom = 4
                    secondColumnTo = 6
                    thirdColumnFrom = 9
                    thirdColumnTo = 10
                    lastColumnCount = 13
                    lastrowcount = 14
                End If
            End If
        End If
        ' lblStudCount is blanked at the start and refilled after each finished card.
        lblStudCount.Text = ""

        ' Making Directory to save Temp. excel file created
        If str = "U" Then
            ' For "U" both working folders are deleted with all their contents and recreated
            ' empty. No PDF or temporary workbook from an earlier run is then left to be reused or
            ' uploaded.
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\PeriodicAssessmentReportCard\Excel") = False Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\PeriodicAssessmentReportCard\Excel")
            Else
                FileIO.FileSystem.DeleteDirectory("C:\SCPRN\PeriodicAssessmentReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\PeriodicAssessmentReportCard\Excel")
            End If
            ' The temporary .xls copies go under targetFolder, and the PDFs that are uploaded go
            ' under targetuploadFolder.
            targetFolder = "C:\SCPRN\PeriodicAssessmentReportCard\Excel"

            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadPeriodicAssessmentReportcard") = False Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadPeriodicAssessmentReportcard")
            Else
                FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadPeriodicAssessmentReportcard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadPeriodicAssessmentReportcard")
            End If
            targetuploadFolder = "C:\SCPRN\TOWEB\RALLEREL\uploadPeriodicAssessmentReportcard"
            ' Each student gets a new workbook below, so the one made above is released here.
            clearExcelObjects(appXL, wbXl, xlWorkSheet, xlWorkSheet2, missing, xlWorkSheet1)
        End If

        ' Students are taken in the row order of dtStudentPersonalDetails. A student with no mark
        ' row for the chosen assessment gets no card and moves no row counter.
        For stud As Integer = 0 To dtStudentPersonalDetails.Rows.Count - 1
            ' The filter is a DataTable expression with both values inserted without quotes, so
            ' they are compared as numbers. For example, admission number 1205 and assessment 3
            ' give "AdmissionNo=1205 And PeriodicAssessmentId=3". This expects both keys to be
            ' numeric.
            If dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & " And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue).Length > 0 Then

                ' xGraphCol restarts at 2 for every card. xGraphRow is reset only in the "U"
                ' branch below, so on the shared sheet it carries over from one student to the
                ' next.
                xGraphCol = 2
                lblStudCount.Visible = True
                lblProgressPercentage.Visible = True
                pgbTermRC.Visible = True
                ' The progress bar values (10, 20, 25, 28, 100) mark stages within one student's
                ' card. lblStudCount shows progress through the class.
                pgbTermRC.Value = 10
                lblProgressPercentage.Text = "10 % of " & dtStudentPersonalDetails.Rows(stud)("Name")

                ' The photo path is the admission number inside gDataPath's linkedFiles folder,
                ' with no extension added. The photo is skipped when no file exists at exactly
                ' that path.
                studentPhotoPath = gDataPath & "linkedFiles/" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo")

                If str = "U" Then
                    ' In "U" mode the workbook setup, counter reset and layout choice are repeated
                    ' because each student gets a fresh Excel instance with default column widths.
                    ' This block must stay identical to the one at the top of the method, or the
                    ' uploaded PDF cards will differ from the saved and previewed ones.
                    appXL = New Excel.Application

                    wbXl = appXL.Workbooks.Add()
                    Dim wsXl3 As Excel.Sheets = wbXl.Worksheets
                    xlWorkSheet1 = CType(wsXl3.Add(wsXl3.Item(1)), Excel.Worksheet)
                    xlWorkSheet2 = CType(wsXl3.Add(wsXl3.Item(2)), Excel.Worksheet)
                    xlWorkSheet = CType(wsXl3.Add(wsXl3.Item(3)), Excel.Worksheet)
                    xlWorkSheet.Cells.Font.Name = "Cambria"
                    xlWorkSheet.Columns("G:G").wraptext = True

                    firstRowValue = 0
                    firstGraphRow = 0
                    lastGraphRow = 0
                    lastGraphColumn = 0
                    path = My.Application.Info.DirectoryPath

                    xRow = 1
                    picXValue = 1
                    imgNo = 0
                    xGraphRow = 1

                    If chkShowOnlyGrade.Checked = True Then
                        If newTabulation = False Then
                            If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Or rdbPtAndNbAndSe.Checked = True Then
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 18, 18, 18, 18, 0.42, 1)
                                currencyColumn = "J"
                                f2 = "L"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 8
                                thirdColumnTo = 8
                                lastColumnCount = 10
                                lastrowcount = 10
                            ElseIf rdbPtAndNbOrSe.Checked = True Then
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 14, 14, 14, 14, 14, 0.42, 1)
                                currencyColumn = "K"
                                f2 = "M"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 8
                                thirdColumnTo = 8
                                lastColumnCount = 10
                                lastrowcount = 10
                            End If
                        Else
                            If rdbPPTorMAorPForSE.Checked = True Or chkSeperatePass.Checked = False Then
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 15, 15, 15, 15, 15, 0.42, 1)
                                currencyColumn = "K"
                                f2 = "M"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 8
                                thirdColumnTo = 8
                                lastColumnCount = 10
                                lastrowcount = 10
                            Else
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 12, 12, 12, 12, 12, 12, 0.42, 1)
                                currencyColumn = "L"
                                f2 = "N"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 8
                                thirdColumnTo = 8
                                lastColumnCount = 10
                                lastrowcount = 10
                            End If

                        End If
                    ElseIf chkShowMarkOnly.Checked = True Then
                        If newTabulation = True Then
                            If chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7.5, 11.5, 11.5, 11.5, 11.5, 11.5, 11.5, 0.42, 1)
                                currencyColumn = "L"
                                f2 = "N"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 9
                                thirdColumnTo = 9
                                lastColumnCount = 11
                                lastrowcount = 12
                            Else
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7.5, 11.5, 11.5, 11.5, 11.5, 11.5, 11.5, 0.42, 1)
                                currencyColumn = "L"
                                f2 = "N"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 9
                                thirdColumnTo = 9
                                lastColumnCount = 11
                                lastrowcount = 12
                            End If
                        Else
                            If chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7.5, 14.43, 14.43, 14.43, 14.43, 14.43, 0.42, 1)
                                currencyColumn = "K"
                                f2 = "M"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 8
                                thirdColumnTo = 8
                                lastColumnCount = 10
                                lastrowcount = 10
                            Else
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7.5, 14.43, 14.43, 14.43, 14.43, 14.43, 0.42, 1)
                                currencyColumn = "K"
                                f2 = "M"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 8
                                thirdColumnTo = 8
                                lastColumnCount = 10
                                lastrowcount = 10
                            End If
                        End If

                    Else
                        If newTabulation = False Then
                            If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Then
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 11.71, 11.71, 11.71, 11.71, 11.71, 11.71, 0.42, 1)
                                currencyColumn = "L"
                                f2 = "N"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 8
                                thirdColumnTo = 9
                                lastColumnCount = 11
                                lastrowcount = 12
                            Else
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 5.14, 7, 7, 7, 7, 7, 7, 7, 7, 7, 7, 0.42, 1)
                                currencyColumn = "P"
                                f2 = "R"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 10
                                thirdColumnTo = 10
                                lastColumnCount = 14
                                lastrowcount = 15
                            End If

                        Else
                            If chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 10.14, 10.14, 10.14, 10.14, 10.14, 10.14, 10.14, 0.42, 1)
                                currencyColumn = "M"
                                f2 = "O"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 8
                                thirdColumnTo = 9
                                lastColumnCount = 12
                                lastrowcount = 13
                            Else
                                xlSetColumnWidth(xlWorkSheet, 1, 1, 0.42, 1.86, 5.86, 0.92, 7, 7, 7, 7, 7, 7, 7, 7, 7, 7, 7, 0.42, 1)
                                currencyColumn = "P"
                                f2 = "R"
                                secondColumnFrom = 4
                                secondColumnTo = 6
                                thirdColumnFrom = 9
                                thirdColumnTo = 10
                                lastColumnCount = 13
                                lastrowcount = 14
                            End If
                        End If
                    End If

                End If

                pgbTermRC.Value = 20
                lblProgressPercentage.Text = "20 % of " & dtStudentPersonalDetails.Rows(stud)("Name")

                ' dtGraph is emptied at the start of every card, so rows added while building this
                ' card start from an empty table.
                dtGraph.Rows.Clear()

                ' Each card opens with a 10-point band running from column A to f2. Its row number
                ' is kept in xRowBorderValue as the card's first row.
                xlWorkSheet.Rows(xRow).RowHeight = 10
                xRowBorderValue = xRow
                xlWorkSheet.Range("A" & xRow, f2 & xRow).Interior.Color = RGB(204, 192, 218)
                xRow += 1

                ' A thin 3.75-point spacer row separates the band from the school header.
                xlWorkSheet.Rows(xRow).RowHeight = 3.75
                xRow += 1
                ' The text is compared with 0 as a number, so text that is not a number makes this
                ' test throw. A value such as "2.5" sets the header row to 2.5 cm, converted to
                ' points. When the box holds 0, the row keeps Excel's default height.
                If Not txtLogoPlaceHolder.Text = 0 Then
                    xlWorksheet.Cells(xRow, 3).rowHeight = appXL.CentimetersToPoints(CDbl(txtLogoPlaceHolder.Text))
                    rgbColor = "231, 227, 249"
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        ' The header text is merged over two rows, from C to currencyColumn. If
                        ' neither school name nor address is ticked, no header text is written,
                        ' but the rows are still used.
                        setCellValues(xlWorkSheet, "C" & xRow, currencyColumn & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                        xlWorkSheet.Range("C" & xRow, currencyColumn & (xRow + 1)).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(xlWorkSheet, "C" & xRow, currencyColumn & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName & " " & address1, True, rgbColor)
                        xlWorkSheet.Range("C" & xRow, currencyColumn & (xRow + 1)).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        setCellValues(xlWorkSheet, "C" & xRow, currencyColumn & (xRow + 1), True, True, 18, True, address1, True, rgbColor)
                        xlWorkSheet.Range("C" & xRow, currencyColumn & (xRow + 1)).Cells.WrapText = True
                    End If
                    ' Logo offsets and sizes are entered in centimetres, measured from the
                    ' top-left of column C on the header row. They are converted to points for
                    ' AddPicture in the order left, top, width, height, the same for both logos.
                    If chkLogo.Checked = True Then
                        ' Val returns 0 for blank or non-numeric text and reads leading digits
                        ' ("1.5 cm" gives 1.5), so an empty box places the logo with 0.
                        xlWorksheet.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, xlWorksheet.Cells(xRow, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)), xlWorksheet.Cells(xRow, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                        imgNo += 1
                    End If
                    If chkCBSELogo.Checked = True Then
                        xlWorksheet.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, xlWorksheet.Cells(xRow, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), xlWorksheet.Cells(xRow, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                        imgNo += 1
                        ' With chkCBSELogo ticked, xRow advances two rows in total instead of one.
                        ' Trace: the header on row 3 covers rows 3–4. Without that logo xRow
                        ' becomes 4, so the header's second row gets the 2.25 height below and the
                        ' report name lands on row 5. With it, xRow becomes 5 and the report name
                        ' lands on row 6.
                        xRow += 1
                    End If
                    xRow += 1
                Else
                    ' This branch draws the same header without a custom row height. Here WrapText
                    ' is applied even when no header text was written.
                    rgbColor = "231, 227, 249"
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(xlWorkSheet, "C" & xRow, currencyColumn & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(xlWorkSheet, "C" & xRow, currencyColumn & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName & " " & address1, True, rgbColor)
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        setCellValues(xlWorkSheet, "C" & xRow, currencyColumn & (xRow + 1), True, True, 18, True, address1, True, rgbColor)
                    End If
                    xlWorkSheet.Range("C" & xRow, currencyColumn & (xRow + 1)).Cells.WrapText = True
                    If chkLogo.Checked = True Then
                        xlWorksheet.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, xlWorksheet.Cells(xRow, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)), xlWorksheet.Cells(xRow, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                        imgNo += 1
                    End If
                    If chkCBSELogo.Checked = True Then
                        xlWorksheet.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, xlWorksheet.Cells(xRow, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), xlWorksheet.Cells(xRow, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                        imgNo += 1
                        xRow += 1
                    End If
                    xRow += 1
                End If

                xlWorkSheet.Rows(xRow).RowHeight = 2.25
                xRow += 1
                rgbColor = "100, 76, 128"
                ' The title from txtReportName spans C to currencyColumn. The white font and
                ' 15-point height are applied after setCellValues, so they take effect over
                ' whatever that call set.
                setCellValues(xlWorkSheet, "C" & xRow, currencyColumn & xRow, True, True, 11, True, txtReportName.Text, , rgbColor)
                With xlWorkSheet.Range("C" & xRow, currencyColumn & xRow)
                    .Font.Color = ColorTranslator.ToOle(Color.White)
                    .RowHeight = 15
                End With
                xRow += 1
                xlWorkSheet.Rows(xRow).RowHeight = 2.25
                xRow += 1

                xlWorkSheet.Rows(xRow).RowHeight = 16.5
                xlWorksheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                setCellValues(xlWorkSheet, "D" & xRow, "H" & xRow, True, True, 11, , "Student Details", , rgbColor)
                xlWorksheet.Cells(xRow, 9).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                setCellValues(xlWorkSheet, "I" & xRow, currencyColumn & xRow, True, True, 11, True, "Graphical Representation", , rgbColor)
                xRow += 1
                xlWorkSheet.Rows(xRow).RowHeight = 2.25


                pgbTermRC.Value = 25
                lblProgressPercentage.Text = "25 % of " & dtStudentPersonalDetails.Rows(stud)("Name")
                ' xRowLeft moves down the details side while xRow stays on the heading row.
                ' firstRowValue keeps the first row of the block and is passed to insertGraph.
                xRowLeft = xRow + 1
                firstRowValue = xRowLeft
                ' Fourteen rows are shaded. The addition is done before the string join, so with
                ' xRowLeft 10 and currencyColumn "J" the range is C10:J23.
                xlWorkSheet.Range("C" & xRowLeft, currencyColumn & xRowLeft + 13).Interior.Color = RGB(231, 227, 249)

                'adding student photo
                If chkStudentPhoto.Checked = True Then
                    If System.IO.File.Exists(studentPhotoPath) Then

                        ' Manual mode places the photo at explicit centimetre offsets from column
                        ' D. The other mode uses Pictures.Insert, which places the picture at the
                        ' active cell, so F is selected first. It then sizes the picture by either
                        ' height or width, with the aspect ratio locked so the other side scales
                        ' to match.
                        If rdbManualHW.Checked = True Then
                            xlWorksheet.Shapes.AddPicture(studentPhotoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, xlWorksheet.Cells(xRowLeft, 4).left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), xlWorksheet.Cells(xRowLeft, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                            imgNo += 1
                        Else
                            ' imgNo is increased before the insert so that Shapes(imgNo) names the
                            ' picture just added. This holds only while every earlier shape on the
                            ' sheet has been counted.
                            imgNo += 1
                            xlWorksheet.Cells(xRowLeft, 6).select()
                            xlWorksheet.Pictures.Insert(studentPhotoPath).select()
                            xlWorksheet.Shapes(imgNo).LockAspectRatio = True
                            If rdbStudentPhotoHeight.Checked = True Then
                                xlWorksheet.Shapes(imgNo).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            Else
                                xlWorksheet.Shapes(imgNo).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            End If
                        End If

                    End If
                End If

                ' Seven rows of the shaded block are kept for the photo whether or not one is
                ' placed. The name goes on the eighth row.
                xRowLeft += 7
                rgbColor = " 231, 227, 249"
                ' The name spans C–G when rdbPtOrNbOrSe is set, pass marks are not kept separate,
                ' or only grades are shown. In every other case it spans C–H.
                If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Or chkShowOnlyGrade.Checked = True Then
                    setCellValues(xlWorkSheet, "C" & xRowLeft, "G" & xRowLeft, True, True, 10, , dtStudentPersonalDetails.Rows(stud)("Name"), , rgbColor)
                Else
                    setCellValues(xlWorkSheet, "C" & xRowLeft, "H" & xRowLeft, True, True, 10, , dtStudentPersonalDetails.Rows(stud)("Name"), , rgbColor)
                End If
                xRowLeft += 1

                'RANK & PERCENTILE RANK
                If chkShowRank.Checked = True Or chkShowPercentileRank.Checked = True Then
                    ' Only the first matching dtRank row is used, and rdbCourseWiseRank picks the
                    ' course or division columns. studentCount is the denominator, so rank 3 in a
                    ' class of 42 shows "Rank : 3/42". A null rank writes an empty cell, and a
                    ' student missing from dtRank leaves the row untouched.
                    Dim ranks() As DataRow = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(stud)("AdmissionNo"))
                    If ranks.Length > 0 Then
                        If rdbCourseWiseRank.Checked = True Then
                            If Not IsDBNull(ranks(0)("CourseRank")) Then
                                ' With both rank and percentile shown, the longer text spans C–H
                                ' at size 10. A single value spans C–G at size 11.
                                If chkShowPercentileRank.Checked = True And chkShowRank.Checked = True Then
                                    setCellValues(xlWorkSheet, "C" & xRowLeft, "H" & xRowLeft, True, True, 10, , "Rank : " & ranks(0)("CourseRank") & "/" & studentCount & ", Percentile Rank : " & ranks(0)("CoursePercRank"), True, rgbColor)
                                End If
                                If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                                    setCellValues(xlWorkSheet, "C" & xRowLeft, "G" & xRowLeft, True, True, 11, , "Rank : " & ranks(0)("CourseRank") & "/" & studentCount, True, rgbColor)
                                End If
                                If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                    setCellValues(xlWorkSheet, "C" & xRowLeft, "G" & xRowLeft, True, True, 11, , "Percentile Rank : " & ranks(0)("CoursePercRank"), True, rgbColor)
                                End If
                            Else
                                setCellValues(xlWorkSheet, "C" & xRowLeft, "G" & xRowLeft, True, True, 11, , "", True, rgbColor)
                            End If
                        Else
                            If Not IsDBNull(ranks(0)("DivisionRank")) Then
                                If chkShowPercentileRank.Checked = True And chkShowRank.Checked = True Then
                                    setCellValues(xlWorkSheet, "C" & xRowLeft, "H" & xRowLeft, True, True, 10, , "Rank : " & ranks(0)("DivisionRank") & "/" & studentCount & ",Percentile Rank : " & ranks(0)("DivisionPercRank"), True, rgbColor)
                                End If
                                If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                                    setCellValues(xlWorkSheet, "C" & xRowLeft, "G" & xRowLeft, True, True, 11, , "Rank : " & ranks(0)("DivisionRank") & "/" & studentCount, True, rgbColor)
                                End If
                                If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                    setCellValues(xlWorkSheet, "C" & xRowLeft, "G" & xRowLeft, True, True, 11, , "Percentile Rank : " & ranks(0)("DivisionPercRank"), True, rgbColor)
                                End If
                            Else
                                setCellValues(xlWorkSheet, "C" & xRowLeft, "G" & xRowLeft, True, True, 11, True, "", True, rgbColor)
                            End If
                        End If
                    End If
                End If
                ' This row is used up even when no rank is shown, so the details rows below keep
                ' fixed places inside the shaded block.
                xRowLeft += 1

                'ADMISSION NO
                xlWorkSheet.Rows(xRowLeft).RowHeight = 15
                ' Each details row has its label merged over C–D, a colon in E and the value from
                ' F. The admission number, D.O.B. and parent rows merge F–G, while Class and Class
                ' No. write only into F.
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Value = "Adm.No."
                xlWorksheet.Cells(xRowLeft, 5).Value = ":"
                xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).Merge()
                ' The card shows AdmissionNoActual, while AdmissionNo is the key used for lookups,
                ' file names and the upload name.
                xlWorksheet.Cells(xRowLeft, 6).Value = dtStudentPersonalDetails.Rows(stud)("AdmissionNoActual")
                xlWorksheet.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                xRowLeft += 1

                'CLASS
                xlWorkSheet.Rows(xRowLeft).RowHeight = 15
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Value = "Class"
                xlWorksheet.Cells(xRowLeft, 5).Value = ":"
                xlWorksheet.Cells(xRowLeft, 6).Value = dtStudentPersonalDetails.Rows(stud)("Class")
                xlWorksheet.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                xRowLeft += 1

                'CLASS NO.
                xlWorkSheet.Rows(xRowLeft).RowHeight = 15
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Value = "Class No."
                xlWorksheet.Cells(xRowLeft, 5).Value = ":"
                xlWorksheet.Cells(xRowLeft, 6).Value = dtStudentPersonalDetails.Rows(stud)("ClassNo")
                xlWorksheet.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                xRowLeft += 1

                'DOB
                xlWorkSheet.Rows(xRowLeft).RowHeight = 15
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Value = "D.O.B."
                xlWorksheet.Cells(xRowLeft, 4).Font.Size = 10
                xlWorksheet.Cells(xRowLeft, 5).Value = ":"
                xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).Merge()
                xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).Value = dtStudentPersonalDetails.Rows(stud)("DOB")
                xlWorkSheet.Cells(xRowLeft, 6).Font.Size = 10
                xlWorkSheet.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                xRowLeft += 1

                'FATHERS NAME
                xlWorkSheet.Rows(xRowLeft).RowHeight = 15
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Merge()

                Dim guardianType As String
                ' Relation is upper-cased before comparing, so "father" and "FATHER" both give
                ' "Father". Any other value, including empty text, labels the row "Guardian".
                ' ToUpper is called late-bound, so the field must hold a string.
                If dtStudentPersonalDetails.Rows(stud)("Relation").ToUpper = "FATHER" Then
                    guardianType = "Father"
                ElseIf dtStudentPersonalDetails.Rows(stud)("Relation").ToUpper = "MOTHER" Then
                    guardianType = "Mother"
                Else
                    guardianType = "Guardian"
                End If
                ' The name is lower-cased first because ToTitleCase leaves words written wholly in
                ' capitals unchanged. For example, "ABC DEF" becomes "Abc Def". The fixed en-US
                ' culture keeps the casing the same on every machine.
                Dim d2 = New CultureInfo("en-US")
                xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Value = guardianType
                xlWorkSheet.Cells(xRowLeft, 5).Value = ":"
                xlWorkSheet.Cells(xRowLeft, 6).Value = d2.Textinfo.ToTitleCase(d2.TextInfo.ToLower(dtStudentPersonalDetails.Rows(stud)("GName")))
                xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).Merge()
                ' WrapText is turned off on the merged F–G cell so a long name stays on a single
                ' 15-point row.
                xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).WrapText = False
                xlWorkSheet.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' When the guardian is the father, a Mother row is added, and when it is the
                ' mother, a Father row is added. Each is left blank when that parent's name is
                ' null. A "Guardian" adds no extra row.
                If guardianType = "Father" Then
                    xRowLeft += 1
                    xlWorkSheet.Rows(xRowLeft).RowHeight = 15
                    xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
                    xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Value = "Mother"
                    xlWorksheet.Cells(xRowLeft, 5).Value = ":"
                    If Not IsDBNull(dtStudentPersonalDetails.Rows(stud)("MotherName")) Then
                        xlWorksheet.Cells(xRowLeft, 6).value = d2.Textinfo.ToTitleCase(d2.TextInfo.ToLower(dtStudentPersonalDetails.Rows(stud)("MotherName")))
                    Else
                        xlWorksheet.Cells(xRowLeft, 6).value = ""
                    End If

                    xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).Merge()
                    xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).WrapText = False
                    xlWorkSheet.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End If

                If guardianType = "Mother" Then
                    xRowLeft += 1
                    xlWorkSheet.Rows(xRowLeft).RowHeight = 15
                    xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Merge()
                    xlWorkSheet.Range("C" & xRowLeft, "D" & xRowLeft).Value = "Father"
                    xlWorksheet.Cells(xRowLeft, 5).Value = ":"
                    If Not IsDBNull(dtStudentPersonalDetails.Rows(stud)("FatherName")) Then
                        xlWorksheet.Cells(xRowLeft, 6).value = d2.Textinfo.ToTitleCase(d2.TextInfo.ToLower(dtStudentPersonalDetails.Rows(stud)("FatherName")))
                    Else
                        xlWorksheet.Cells(xRowLeft, 6).value = ""
                    End If

                    xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).Merge()
                    xlWorkSheet.Range("F" & xRowLeft, "G" & xRowLeft).WrapText = False
                    xlWorkSheet.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End If

                ' The extra parent row is one past the 14 rows shaded at the start, so it gets its
                ' own fill here. Example: a block starting at row 10 is shaded through row 23, and
                ' the guardian sits on row 23, so the Mother or Father row on 24 is filled here.
                If guardianType = "Father" Or guardianType = "Mother" Then
                    xlWorkSheet.Range("C" & xRowLeft, currencyColumn & xRowLeft).Interior.Color = RGB(231, 227, 249)
                End If

                ' xRow jumps to the last details row, so the scholastic section starts below the
                ' details block.
                xRow = xRowLeft


                pgbTermRC.Value = 28
                lblProgressPercentage.Text = "28 % of " & dtStudentPersonalDetails.Rows(stud)("Name")
                xRow += 1
                xlWorkSheet.Rows(xRow).RowHeight = 2.25
                xRow += 1

                ' The "Scholastic Area" heading has an orange marker in C and spans D to
                ' currencyColumn, with thin spacer rows above and below.
                xlWorksheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177,160,199"
                setCellValues(xlWorkSheet, "D" & xRow, currencyColumn & xRow, True, True, 11, , "Scholastic Area", , rgbColor)
                xRow += 1
                xlWorkSheet.Rows(xRow).RowHeight = 2.25
                xRow += 1
                'for graph
                firstGraphRow = xGraphRow
                lastGraphRow = xGraphRow + dtSubjects.Rows.Count
                lastGraphColumn = dtAssessment.Rows.Count + 1

                ' Each table helper takes the current row and returns the next free one. It also
                ' receives xlWorkSheet2, which is then passed to insertGraph. insertGraph returns
                ' picXValue, which is passed back in on the next call, so it carries across
                ' students on the shared sheet.
                If chkShowOnlyGrade.Checked = True Then
                    If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                        xRow = PTOrNBOrSE_Grade_Table(xlWorkSheet, xRow, currencyColumn, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    ElseIf rdbPtAndNbOrSe.Checked = True Then
                        xRow = PTAndNBOrSE_Grade_Table(xlWorkSheet, xRow, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    ElseIf rdbPtAndNbAndSe.Checked = True Then
                        xRow = PTAndNBAndSE_Grade_Table(xlWorkSheet, xRow, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    ElseIf rdbPPTandMAorPForSE.Checked = True Then
                        xRow = PPTAndMAOrPFOrSE_Grade_Table(xlWorkSheet, xRow, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    End If
                    picXValue = insertGraph(xlWorkSheet, xlWorkSheet2, xlWorkSheet1, picXValue, firstGraphRow, lastGraphRow, lastGraphColumn, firstRowValue, dtStudentPersonalDetails.Rows(stud)("Name"))
                    ' chkShowCo_Scholastic_Subjects chooses exportPart2And3EndSection over
                    ' exportPart1EndSection. Both get the layout values chosen at the top and
                    ' return the row after the card.
                    If chkShowCo_Scholastic_Subjects.Checked = True Then
                        xRow = exportPart2And3EndSection(xlWorkSheet, xRow, currencyColumn, f2, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), dtStudentPersonalDetails.Rows(stud)("Name"), secondColumnFrom, secondColumnTo, thirdColumnFrom, thirdColumnTo, lastColumnCount, lastRowcount)
                    Else
                        xRow = exportPart1EndSection(xlWorkSheet, xRow, currencyColumn, f2, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), dtStudentPersonalDetails.Rows(stud)("Name"), secondColumnFrom, secondColumnTo, thirdColumnFrom, thirdColumnTo, lastColumnCount, lastRowcount)
                    End If

                ElseIf chkShowMarkOnly.Checked = True Then
                    ' Mark-only mode has a single table helper. When its condition fails, no table
                    ' is written, but the graph and end section are still added.
                    If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                        xRow = PTOrNBOrSE_Mark_Only_Table(xlWorkSheet, xRow, currencyColumn, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    End If
                    picXValue = insertGraph(xlWorkSheet, xlWorkSheet2, xlWorkSheet1, picXValue, firstGraphRow, lastGraphRow, lastGraphColumn, firstRowValue, dtStudentPersonalDetails.Rows(stud)("Name"))
                    If chkShowCo_Scholastic_Subjects.Checked = True Then
                        xRow = exportPart2And3EndSection(xlWorkSheet, xRow, currencyColumn, f2, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), dtStudentPersonalDetails.Rows(stud)("Name"), secondColumnFrom, secondColumnTo, thirdColumnFrom, thirdColumnTo, lastColumnCount, lastRowcount)
                    Else
                        xRow = exportPart1EndSection(xlWorkSheet, xRow, currencyColumn, f2, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), dtStudentPersonalDetails.Rows(stud)("Name"), secondColumnFrom, secondColumnTo, thirdColumnFrom, thirdColumnTo, lastColumnCount, lastRowcount)
                    End If

                Else
                    If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Or rdbPPTorMAorPForSE.Checked = True Then
                        xRow = PTOrNBOrSE_Mark_Table(xlWorkSheet, xRow, currencyColumn, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    ElseIf rdbPtAndNbOrSe.Checked = True Then
                        xRow = PTAndNBOrSE_Mark_Table(xlWorkSheet, xRow, currencyColumn, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    ElseIf rdbPtAndNbAndSe.Checked = True Then
                        xRow = PTAndNBAndSE_Mark_Table(xlWorkSheet, xRow, currencyColumn, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    ElseIf rdbPPTandMAorPForSE.Checked = True Then
                        xRow = PPTAndMAOrPFOrSE_Mark_Table(xlWorkSheet, xRow, currencyColumn, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), xlWorkSheet2, dtStudentPersonalDetails.Rows(stud)("Name"))
                    End If
                    picXValue = insertGraph(xlWorkSheet, xlWorkSheet2, xlWorkSheet1, picXValue, firstGraphRow, lastGraphRow, lastGraphColumn, firstRowValue, dtStudentPersonalDetails.Rows(stud)("Name"))
                    If chkShowCo_Scholastic_Subjects.Checked = True Then
                        xRow = exportPart2And3EndSection(xlWorkSheet, xRow, currencyColumn, f2, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), dtStudentPersonalDetails.Rows(stud)("Name"), secondColumnFrom, secondColumnTo, thirdColumnFrom, thirdColumnTo, lastColumnCount, lastRowcount)
                    Else
                        xRow = exportPart1EndSection(xlWorkSheet, xRow, currencyColumn, f2, dtStudentPersonalDetails.Rows(stud)("AdmissionNo"), dtStudentPersonalDetails.Rows(stud)("Name"), secondColumnFrom, secondColumnTo, thirdColumnFrom, thirdColumnTo, lastColumnCount, lastRowcount)
                    End If
                End If

                ' In "U" mode each student's workbook is finished here: page setup is applied, the
                ' two helper sheets are hidden, and the workbook is saved as .xls, reopened and
                ' exported to PDF.
                If str = "U" Then
                    pageSetUpSection(xlWorkSheet)


                    'rearrange sheets for printing
                    Dim j As Integer = 0
                    ' appXL.Sheets lists the active workbook's sheets in tab order. Given the
                    ' insertion order above, the first two are xlWorkSheet1 and xlWorkSheet2, so
                    ' hiding them keeps those helper sheets out of the PDF.
                    For Each item In appXL.Sheets
                        wbXl.Worksheets(item.Name).Visible = False
                        j += 1
                        If j = 2 Then
                            Exit For
                        End If
                    Next
                    Dim exportFromat As Excel.XlFixedFormatType = Excel.XlFixedFormatType.xlTypePDF
                    Dim exportQuality As Excel.XlFixedFormatQuality = Excel.XlFixedFormatQuality.xlQualityStandard
                    Dim includeDocProperties As Boolean = True
                    ' With ignorePrintAreas set to True, ExportAsFixedFormat ignores any print
                    ' areas set on the sheets.
                    Dim ignorePrintAreas As Boolean = True
                    Dim openAfterPublish As Boolean = False

                    ' Export to PDF
                    Dim fileNameFrom As Object = System.Type.Missing
                    Dim fileNameTo As Object = System.Type.Missing

                    'Removing Temp excel file if any
                    If Dir(targetFolder & "\Temp_" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & ".xls", FileAttribute.Normal) <> "" Then
                        Kill(targetFolder & "\Temp_" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & ".xls")
                    End If

                    ' Worksheet.SaveAs saves the whole workbook under the temporary name. The
                    ' reopened copy is the one exported, and wbXl now points to it.
                    xlWorkSheet.SaveAs(targetFolder & "\Temp_" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & ".xls")

                    ' Open Temp Generated Excel File And Save It as .PDF
                    wbXl = appXL.Workbooks.Open(targetFolder & "\Temp_" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & ".xls", False, False)
                    If Dir(targetuploadFolder & "\PeriodicalAssessmentReportCard_" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & ".pdf", FileAttribute.Normal) <> "" Then
                        Kill(targetuploadFolder & "\PeriodicalAssessmentReportCard_" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & ".pdf")
                    End If
                    ' The PDF is named after AdmissionNo, so an equal number gives the same file
                    ' name and the same upload name.
                    wbXl.ExportAsFixedFormat(exportFromat, targetuploadFolder & "\PeriodicalAssessmentReportCard_" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & ".pdf", exportQuality, includeDocProperties,
                                        ignorePrintAreas, fileNameFrom, fileNameTo, openAfterPublish)

                    ' clearExcelObjects is called before the upload, because the upload reads only
                    ' the PDF on disk.
                    clearExcelObjects(appXL, wbXl, xlWorkSheet, xlWorkSheet2, missing, xlWorkSheet1)
                    ' uploadStatus is set to 0 and then holds the result of uploadFilestoAmazonS3
                    ' for this student only; the next student overwrites it. The third argument is
                    ' a name built from the admission number.
                    uploadStatus = 0
                    uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Periodic Assessment Report Card", targetuploadFolder & "\PeriodicalAssessmentReportCard_" & dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & ".pdf", dtStudentPersonalDetails.Rows(stud)("AdmissionNo") & "_PeriodicalAssessmentReportCard")
                End If
                pgbTermRC.Value = 100
                lblProgressPercentage.Text = "100 % of " & dtStudentPersonalDetails.Rows(stud)("Name")
                ' + binds more tightly than &, so row index 4 in a table of 40 shows "5 Student
                ' Completed among 40 Students". The count follows the row index, so skipped
                ' students are counted too.
                lblStudCount.Text = stud + 1 & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"
            End If

            ' DoEvents runs for every row, skipped ones included. It lets the form repaint the
            ' progress controls and handle other UI events while the loop runs.
            Application.DoEvents()

        Next
        'END: LOOP TO DISPLAY DATA

        If str <> "U" Then
            ' In the single-sheet modes, page setup is applied once, after all cards are stacked.
            pageSetUpSection(xlWorkSheet)
        End If
        If str = "E" Then
            ' The finished workbook and the toPrint flag are handed to xlSave.
            xlSave(appXL, wbXl, xlWorkSheet, toPrint, "Print Preview", False)
        End If
        If str = "P" Then
            ' Excel is shown only while the preview is up and is hidden again afterwards.
            ' PrintPreview(True) allows page changes from within the preview.
            appXL.Visible = True
            wbXl.PrintPreview(True)
            appXL.Visible = False
        End If

        If str <> "U" Then
            ' Outside "U" mode the single workbook is released here. The "U" path released the
            ' first workbook before the loop and releases each student's workbook inside it.
            clearExcelObjects(appXL, wbXl, xlWorkSheet, xlWorkSheet2, missing, xlWorkSheet1)
        End If
    End Sub
End Class
