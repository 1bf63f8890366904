' Builds the final report card for every student who has mark rows, writing each card top to
' bottom on an Excel worksheet. A shared row cursor, xRow, is advanced by the personal-details,
' scholastic, co-scholastic and grade-description helpers and by the remarks, result, signature
' and footer blocks here. The newTabulation and confirmCourse9Or10 flags pick the column widths
' and the last content column (rightLimit), and the str argument picks the output mode. With str
' "U" each student gets a fresh Excel instance and workbook, which is saved as .xls, reopened,
' exported to PDF, released and handed to toWeb before the next student. In any other mode every
' card is stacked on one sheet with page breaks between them, and the finished workbook goes to
' xlSave for printing or preview and is then released.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO

Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' toPrint is only handed on to xlSave in the non-upload mode. In upload mode the workbook,
    ''' widths and cursors set up here are rebuilt inside the loop for each student.
    ''' </summary>
    Private Sub export(ByVal toPrint As Boolean, ByVal str As String)
        ' These form-level counters must start at row 1 with no pictures placed before the first
        ' card is drawn.
        xRow = 1
        imgNo = 0
        Dim xRowStart As Integer
        ' This is the COM value for an omitted optional argument, and it is only handed on to
        ' clearExcelObjects.
        Dim misValue As Object = System.Reflection.Missing.Value

        'Create Excel Workbook object and assign it to the temp workbook 
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add
        ' get the reference of First sheet. By default it's name is Sheet1. 
        ' store it's refernece to worksheet 
        Dim old_ws As Microsoft.Office.Interop.Excel.Worksheet
        Dim old_ws2 As Microsoft.Office.Interop.Excel.Worksheet
        ' Worksheets.Add with a Before sheet inserts the new sheet in front of it, so old_ws
        ' becomes sheet 1 and old_ws2 sheet 2. Every card is drawn on old_ws2.
        old_ws = wbXl.Worksheets.Add(wbXl.Worksheets(1))
        old_ws2 = wbXl.Worksheets.Add(wbXl.Worksheets(2))
        ' The font and the wrapping in column G are set before any text is written, so all later
        ' output on the sheet picks them up.
        old_ws2.Cells.Font.Name = "Cambria"
        old_ws2.Columns("G:G").WrapText = True

        Dim path As String = My.Application.Info.DirectoryPath

        ' Both chart row cursors start at 1 once for the whole run.
        xChartRowTerm1 = 1
        xChartRowTerm2 = 1

        ' rightLimit is the last column that the section headers, remarks and footer span to. The
        ' two columns after it mirror the narrow B and the border column A on the left.
        Dim rightLimit, centerLimit As String
        If newTabulation = True Then
            If confirmCourse9Or10 = False Then
                ' There are 20 widths from column 1, spanning A to T, so R is the 18th column and
                ' S (0.42) and T (1) form the right gap and border.
                xlSetColumnWidth(old_ws2, 1, {1,
                                 0.42,
                                  1,
                                  16.43,
                                  5,
                                  5,
                                  5,
                                  5,
                                  6.86,
                                  5,
                                  5,
                                  5,
                                  5,
                                  5,
                                  5,
                                  6.86,
                                  5,
                                  5,
                                  0.42,
                                  1
                             })
                rightLimit = "R"
            Else
                ' There are 19 widths spanning A to S, so Q is the last content column and R and S
                ' form the right gap and border.
                xlSetColumnWidth(old_ws2, 1, {1,
                                 0.42,
                                  1,
                                  16.43,
                                  5.57,
                                  5.57,
                                  5.57,
                                  6.14,
                                  6.86,
                                  5.57,
                                  5.57,
                                  5.57,
                                  5.57,
                                  6.14,
                                  6.86,
                                  5.57,
                                  5.57,
                                  0.42,
                                  1
                             })
                rightLimit = "Q"
            End If
        Else
            ' There are 18 widths spanning A to R, so P is the last content column and Q and R
            ' form the right gap and border.
            xlSetColumnWidth(old_ws2, 1, {1,
                                 0.42,
                                  1,
                                  16.43,
                                  5.57,
                                  5.57,
                                  5.57,
                                  6.14,
                                  6.86,
                                  5.57,
                                  5.57,
                                  5.57,
                                  5.57,
                                  6.14,
                                  6.86,
                                  5.57,
                                  0.42,
                                  1
                             })
            rightLimit = "P"

        End If


        ' Upload mode opens a new workbook per student, so the one above is released here.
        If str = "U" Then
            clearExcelObjects(appXL, wbXl, old_ws2, old_ws, misValue)
        End If

        lblStudCount.Text = ""
        ' A student with no row in dtStudentMarkDetails is skipped entirely: that student gets no
        ' card, no page break and no label update.
        For i As Integer = 0 To dtStudentPersonalDetails.Rows.Count - 1
            If dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(i)("AdmissionNo")).Length > 0 Then

                lblStudCount.Visible = True
                lblProgressPercentage.Visible = True
                pgbTermRC.Visible = True

                setProgressBar(dtStudentPersonalDetails.Rows.Count, i)
                ' The bar moves through fixed milestones for the current student: 10 here, then
                ' 80, 90 and 100 as the sections finish.
                pgbTermRC.Value = 10
                lblProgressPercentage.Text = "10 % of " & dtStudentPersonalDetails.Rows(i)("Name")
                If str = "U" Then

                    ' Upload mode repeats the setup from the top of the method, because the
                    ' previous student's Excel objects were released after its PDF export. The
                    ' widths and rightLimit here must stay identical to the first block, or the
                    ' upload and print layouts will differ.
                    appXL = CreateObject("Excel.Application")
                    wbXl = appXL.Workbooks.Add
                    ' get the reference of First sheet. By default it's name is Sheet1. 
                    ' store it's refernece to worksheet 
                    old_ws = wbXl.Worksheets.Add(wbXl.Worksheets(1))
                    old_ws2 = wbXl.Worksheets.Add(wbXl.Worksheets(2))
                    rgbColor = ""
                    path = My.Application.Info.DirectoryPath

                    ' Every cursor restarts, so each PDF card begins on row 1 of its own sheet.
                    xRow = 1
                    xRowRight = 0
                    xRowLeft = 0
                    xRowStart = 0
                    imgNo = 0
                    old_ws2.Cells.Font.Name = "Cambria"
                    old_ws2.Columns("G:G").WrapText = True
                    If newTabulation = True Then
                        If confirmCourse9Or10 = False Then
                            xlSetColumnWidth(old_ws2, 1, {1,
                                             0.42,
                                              1,
                                              16.43,
                                              5,
                                              5,
                                              5,
                                              5,
                                              6.86,
                                              5,
                                              5,
                                              5,
                                              5,
                                              5,
                                              5,
                                              6.86,
                                              5,
                                              5,
                                              0.42,
                                              1
                                         })
                            rightLimit = "R"
                        Else
                            xlSetColumnWidth(old_ws2, 1, {1,
                                             0.42,
                                              1,
                                              16.43,
                                              5.57,
                                              5.57,
                                              5.57,
                                              6.14,
                                              6.86,
                                              5.57,
                                              5.57,
                                              5.57,
                                              5.57,
                                              6.14,
                                              6.86,
                                              5.57,
                                              5.57,
                                              0.42,
                                              1
                                         })
                            rightLimit = "Q"
                        End If
                    Else
                        xlSetColumnWidth(old_ws2, 1, {1,
                                             0.42,
                                              1,
                                              16.43,
                                              5.57,
                                              5.57,
                                              5.57,
                                              6.14,
                                              6.86,
                                              5.57,
                                              5.57,
                                              5.57,
                                              5.57,
                                              6.14,
                                              6.86,
                                              5.57,
                                              0.42,
                                              1
                                         })
                        rightLimit = "P"

                    End If

                End If
                ' The graph tables are emptied per student so that chart rows from one card never
                ' carry into the next.
                dtGraphTerm1.Rows.Clear()
                dtGraphTerm2.Rows.Clear()
                ' xRowStart records the card's first row for the border shading at the end. In
                ' print mode it is the row just after the previous card's page break.
                xRowStart = xRow

                ' A DBNull ClassNo is replaced by an empty string; the other fields are passed
                ' exactly as the row holds them.
                studentPersonalDetails(old_ws2, xRow, dtStudentPersonalDetails.Rows(i)("AdmissionNo"), dtStudentPersonalDetails.Rows(i)("Name"), dtStudentPersonalDetails.Rows(i)("AdmissionNoActual"), dtStudentPersonalDetails.Rows(i)("Class"), IIf(IsDBNull(dtStudentPersonalDetails.Rows(i)("ClassNo")) = True, "", dtStudentPersonalDetails.Rows(i)("ClassNo")), dtStudentPersonalDetails.Rows(i)("DOB"), dtStudentPersonalDetails.Rows(i)("Relation"), dtStudentPersonalDetails.Rows(i)("GName"), rightLimit)

                ' Course 9/10 cards use the ConfirmCourse scholastic table and the single-column
                ' co-scholastic block. Other classes use the two-term table and the double-page
                ' block.
                If confirmCourse9Or10 = True Then
                    term1_term2_Scholastic_ConfirmCourse(old_ws2, dtStudentPersonalDetails.Rows(i)("Name"), dtStudentPersonalDetails.Rows(i)("AdmissionNo"), rightLimit)
                Else
                    term1_term2_Scholastic(old_ws2, dtStudentPersonalDetails.Rows(i)("Name"), dtStudentPersonalDetails.Rows(i)("AdmissionNo"), rightLimit)
                End If

                If confirmCourse9Or10 = True Then
                    ' The co-scholastic block is drawn only when either the part-2 or the part-3
                    ' subject table has rows; otherwise the remarks follow the scholastic table
                    ' directly.
                    If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then ' Co-Scholastic Display
                        part2AndPart3SinglePageSingleColumn(old_ws2, xRow, dtStudentPersonalDetails.Rows(i)("AdmissionNo"))
                    End If
                Else

                    If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then
                        part2AndPart3DoublePage(old_ws2, xRow, dtStudentPersonalDetails.Rows(i)("AdmissionNo"))
                    End If
                End If

                pgbTermRC.Value = 80
                lblProgressPercentage.Text = "80 % of " & dtStudentPersonalDetails.Rows(i)("Name")

                ' Each labelled section follows one pattern: a 2.25-point spacer row, then a
                ' header row with column C filled orange and the title across D to rightLimit on
                ' the header colour, then a body row that starts in column C.
                xRow += 1
                old_ws2.Rows(xRow).RowHeight = 2.25
                xRow += 1
                old_ws2.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                setCellValues(old_ws2, "D" & xRow, rightLimit & xRow, True, True, 10, False, "Class Teacher's Remarks", False, rgbColor)

                xRow += 1
                ' The body fill is used only when chkShowFillColor is ticked; otherwise an empty
                ' rgbColor is passed.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "231,227,249"
                End If
                Dim dr() As DataRow

                pgbTermRC.Value = 90
                lblProgressPercentage.Text = "90 % of " & dtStudentPersonalDetails.Rows(i)("Name")

                ' The remarks row is always written, so the card keeps the same height. It holds
                ' TrialRemarks from the first dtRemarks row matching the student, or an empty
                ' string when remarks are off, the table is empty or nothing matches.
                If chkRemarks.Checked = True Then
                    If dtRemarks.Rows.Count > 0 Then
                        dr = dtRemarks.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(i)("AdmissionNo"))
                        If dr.Length > 0 Then
                            setCellValues(old_ws2, "C" & xRow, rightLimit & xRow, True, False, 10, False, dr(0)("TrialRemarks"), True, rgbColor)
                        Else
                            setCellValues(old_ws2, "C" & xRow, rightLimit & xRow, True, False, 10, False, "", True, rgbColor)
                        End If
                    Else
                        setCellValues(old_ws2, "C" & xRow, rightLimit & xRow, True, False, 10, False, "", True, rgbColor)
                    End If
                Else
                    setCellValues(old_ws2, "C" & xRow, rightLimit & xRow, True, False, 10, False, "", True, rgbColor)
                End If

                Dim StrPromotional As String
                ' The Result section appears only when chkPromotionalRemarks is ticked. Course
                ' 9/10 prints the text from getPromotionalRemarks, while other classes print
                ' "Promoted to Class : " plus the form-level promotedClass, the same for every
                ' student.
                If chkPromotionalRemarks.Checked = True Then
                    StrPromotional = getPromotionalRemarks(dtStudentPersonalDetails.Rows(i)("AdmissionNo"))
                    xRow += 1
                    old_ws2.Rows(xRow).RowHeight = 2.25
                    xRow += 1
                    old_ws2.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                    rgbColor = "177, 160, 199"
                    setCellValues(old_ws2, "D" & xRow, rightLimit & xRow, True, True, 10, False, "Result", False, rgbColor)

                    xRow += 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                    End If
                    If confirmCourse9Or10 = True Then
                        setCellValues(old_ws2, "C" & xRow, rightLimit & xRow, True, False, 10, False, StrPromotional, True, rgbColor)
                    Else
                        setCellValues(old_ws2, "C" & xRow, rightLimit & xRow, True, False, 10, False, "Promoted to Class : " & promotedClass, True, rgbColor)
                    End If
                End If

                xRow += 1
                old_ws2.Rows(xRow).RowHeight = 2.25
                xRow += 1
                old_ws2.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                setCellValues(old_ws2, "D" & xRow, rightLimit & xRow, True, True, 10, False, "Signature of", False, rgbColor)
                ' Both branches advance xRow by 4 in total, so the footer lands at the same offset
                ' with or without signatures. The pictures sit on the middle row of that gap, 100
                ' by 30 points, at the top-left of column J for the principal and column F for the
                ' class teacher.
                If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
                    xRow += 2
                    If chkPrinciSignature.Checked = True Then
                        old_ws2.Shapes.AddPicture(signaturePath, False, True, old_ws2.Cells(xRow, 10).Left, old_ws2.Cells(xRow, 10).Top, 100, 30)
                        imgNo += 1
                    End If
                    If chkClassTeacherSignature.Checked = True Then
                        old_ws2.Shapes.AddPicture(classTeacherSignaturePath, False, True, old_ws2.Cells(xRow, 6).Left, old_ws2.Cells(xRow, 6).Top, 100, 30)
                        imgNo += 1
                    End If
                    xRow += 2
                Else
                    xRow += 4
                End If

                ' With fill on, the footer cells get a white fill; with fill off, they get none.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' The footer row holds the date in C:E, Class Teacher in F:H, Principal in I:K and
                ' Parent in M to rightLimit, leaving column L empty. The date uses the machine's
                ' short date format at the moment of export.
                setCellValues(old_ws2, "C" & xRow, "E" & xRow, True, True, 10, False, "Date :  " & Date.Now.ToShortDateString, False, rgbColor)
                old_ws2.Range("C" & xRow, "C" & xRow).HorizontalAlignment = XlHAlign.xlHAlignLeft
                setCellValues(old_ws2, "F" & xRow, "H" & xRow, True, True, 10, False, "Class Teacher", False, rgbColor)
                old_ws2.Range("F" & xRow, "H" & xRow).HorizontalAlignment = XlHAlign.xlHAlignCenter
                setCellValues(old_ws2, "I" & xRow, "K" & xRow, True, True, 10, False, "Principal", False, rgbColor)
                old_ws2.Range("I" & xRow, "K" & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight
                setCellValues(old_ws2, "M" & xRow, rightLimit & xRow, True, True, 10, False, "Parent", False, rgbColor)
                old_ws2.Range("M" & xRow, "M" & xRow).HorizontalAlignment = XlHAlign.xlHAlignCenter

                xRow += 1
                ' A light band closes the card body, and then a 2-point spacer row comes before
                ' printGradeDescription.
                old_ws2.Range("C" & xRow, rightLimit & xRow).Interior.Color = RGB(231, 227, 249)

                xRow += 1
                old_ws2.Rows(xRow).RowHeight = "2"
                printGradeDescription(old_ws2, rightLimit)

                xRow += 1
                ' A single space is written to D and to the merged D:E, which leaves the left side
                ' blank on the same row as the caption in M to rightLimit.
                old_ws2.Cells(xRow, 4).Value = " "
                With old_ws2.Range("D" & xRow, "E" & xRow)
                    .Merge()
                    .Value = " "
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                End With

                rgbColor = "255,255,255"

                ' When orgId equals currentOrgId the caption cell holds a blank; otherwise it
                ' shows a fixed 8-point caption, right-aligned below.
                If orgId = currentOrgId Then
                    setCellValues(old_ws2, "M" & xRow, rightLimit & xRow, True, False, 8, False, " ", False, rgbColor)
                Else
                    setCellValues(old_ws2, "M" & xRow, rightLimit & xRow, True, False, 8, False, "Northwind Labs", False, rgbColor)
                End If
                old_ws2.Range("M" & xRow, rightLimit & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight

                xRow += 1
                ' A dark band and a 9.75-point spacer row form the card's closing edge.
                old_ws2.Range("C" & xRow, rightLimit & xRow).Interior.Color = RGB(100, 76, 128)

                xRow += 1
                old_ws2.Rows(xRow).RowHeight = "9.75"


                ' Column A and the outermost right column are shaded from xRowStart to the last
                ' row, and the last row is shaded from A across. The right column is T, S or R for
                ' the 20-, 19- and 18-column layouts.
                If chkShowBorder.Checked = True Then
                    old_ws2.Range("A" & xRowStart, "A" & xRow).Interior.Color = RGB(204, 192, 218)
                    If newTabulation = True Then
                        If confirmCourse9Or10 = False Then
                            old_ws2.Range("T" & xRowStart, "T" & xRow).Interior.Color = RGB(204, 192, 218)
                            old_ws2.Range("A" & xRow, "T" & xRow).Interior.Color = RGB(204, 192, 218)
                        Else
                            old_ws2.Range("S" & xRowStart, "S" & xRow).Interior.Color = RGB(204, 192, 218)
                            old_ws2.Range("A" & xRow, "R" & xRow).Interior.Color = RGB(204, 192, 218)
                        End If
                    Else
                        old_ws2.Range("R" & xRowStart, "R" & xRow).Interior.Color = RGB(204, 192, 218)
                        old_ws2.Range("A" & xRow, "Q" & xRow).Interior.Color = RGB(204, 192, 218)
                    End If

                End If

                ' The break goes on the row after the card, so in print mode the next student's
                ' card starts on a new page.
                xRow += 1
                old_ws2.HPageBreaks.Add(old_ws2.Range("A" & xRow))

                If str = "U" Then

                    ' Upload mode sets its own page setup here: zero side margins, 0.5 top and
                    ' bottom, centred on A4, with the zoom taken from the trackBar slider. Print
                    ' mode uses pageSetUpSection instead.
                    With old_ws2.PageSetup
                        .RightMargin = 0
                        .LeftMargin = 0
                        .TopMargin = 0.5
                        .BottomMargin = 0.5
                        .CenterHorizontally = True
                        .CenterVertically = True
                        .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
                        .PrintGridlines = False
                        .Zoom = trackBar.Value
                    End With
                    ' Cell A1 is selected, so the top-left cell is the active cell in the saved
                    ' sheet.
                    old_ws2.Cells(1, 1).Select()
                    Dim al As List(Of String) = New List(Of String)

                    ' The loop exits after the first sheet, so only sheet 1, which is old_ws given
                    ' the Add order above, is hidden; the report sheet stays visible for the
                    ' export.
                    For Each sheet As Object In appXL.Sheets
                        wbXl.Worksheets(sheet.Name).Visible = False
                        Exit For
                    Next

                    ' Both output folders are emptied and recreated on every student's pass. After
                    ' the loop they hold only the last student's files, which is why each PDF is
                    ' handed to toWeb within the same pass.
                    If DirectoryExists("C:\SCPRN\FinalReportCard\Excel") = False Then
                        CreateDirectory("C:\SCPRN\FinalReportCard\Excel")
                    Else
                        DeleteDirectory("C:\SCPRN\FinalReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                        CreateDirectory("C:\SCPRN\FinalReportCard\Excel")
                    End If

                    Dim folderPath As String = "C:\SCPRN\FinalReportCard\Excel"

                    If DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard") = False Then
                        CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard")
                    Else
                        DeleteDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                        CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard")
                    End If

                    Dim folderPathPDF As String = "C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard"

                    Dim fileFormat As XlFixedFormatType = XlFixedFormatType.xlTypePDF
                    Dim fileQuality As XlFixedFormatQuality = XlFixedFormatQuality.xlQualityStandard
                    Dim includeDocProps As Boolean = False
                    Dim ignorePrintAreas As Boolean = True
                    Dim openAfterPublish As Boolean = True
                    Dim fromPage As Object = Type.Missing
                    Dim toPage As Object = Type.Missing

                    ' Any earlier temp file for this admission number is deleted before SaveAs
                    ' writes Temp_ followed by the AdmissionNo and .xls.
                    If Dir(folderPath & "\Temp_" & dtStudentPersonalDetails.Rows(i)("AdmissionNo") & ".xls", FileAttribute.Normal) <> "" Then

                        Kill(folderPath & "\Temp_" & dtStudentPersonalDetails.Rows(i)("AdmissionNo") & ".xls")

                    End If

                    ' Worksheet.SaveAs saves the whole workbook under the temp name. The file is
                    ' then reopened, and that opened workbook is the one exported to PDF.
                    old_ws2.SaveAs(folderPath & "\Temp_" & dtStudentPersonalDetails.Rows(i)("AdmissionNo") & ".xls")

                    wbXl = appXL.Workbooks.Open(folderPath & "\Temp_" & dtStudentPersonalDetails.Rows(i)("AdmissionNo") & ".xls", False, False)

                    If Dir(folderPathPDF & "\Finalreportcard_" & dtStudentPersonalDetails.Rows(i)("AdmissionNo") & ".pdf", FileAttribute.Normal) <> "" Then

                        Kill(folderPathPDF & "\Finalreportcard_" & dtStudentPersonalDetails.Rows(i)("AdmissionNo") & ".pdf")

                    End If

                    ' The PDF is named Finalreportcard_ plus the admission number, so admission
                    ' number 1024 gives Finalreportcard_1024.pdf.
                    wbXl.ExportAsFixedFormat(fileFormat, folderPathPDF & "\Finalreportcard_" & dtStudentPersonalDetails.Rows(i)("AdmissionNo") & ".pdf", fileQuality, _
                                                ignorePrintAreas, openAfterPublish, fromPage, toPage, includeDocProps)

                    ' The Excel objects are released before the upload, so the next student's pass
                    ' starts with a fresh instance.
                    clearExcelObjects(appXL, wbXl, old_ws2, old_ws, misValue)

                    toWeb("Final Report Card", folderPathPDF & "\Finalreportcard_" & dtStudentPersonalDetails.Rows(i)("AdmissionNo") & ".pdf", "")

                End If

                pgbTermRC.Value = 100
                lblProgressPercentage.Text = "100 % of " & dtStudentPersonalDetails.Rows(i)("Name")

                ' i indexes the full personal-details list, so skipped students still count toward
                ' it. For example, if only the 3rd of 10 students has marks, the label reads "3
                ' Student Completed among 10 Students".
                lblStudCount.Text = i + 1 & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"
            End If

        Next
        ' Print mode finishes only once, after all students. The single sheet holding every card
        ' gets its page setup, goes to xlSave with toPrint and the "Print Preview" caption, and is
        ' then released. In upload mode those objects were already released per student.
        If str <> "U" Then

            pageSetUpSection(old_ws2)
            xlSave(appXL, wbXl, old_ws2, toPrint, "Print Preview")
            clearExcelObjects(appXL, wbXl, old_ws2, old_ws, misValue)
        End If

    End Sub

End Class
