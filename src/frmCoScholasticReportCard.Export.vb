' Builds co-scholastic report cards in Excel through COM interop, one block per row of
' dtStudentPersonalDetails, laid out on ws2 by moving the shared row cursor xRow down the sheet.
' Each block has a header with the school name, address and logos, a title band, the student photo
' and personal details. The marks section comes from part2OrPart3_NoGraph or its TermCustom
' variant, which take xRow and return the next free row. Signatures, footer bands, border
' colouring and a page break close the block. With str = "U" each student gets a fresh Excel
' instance that is saved as .xls, exported to PDF, released and handed to toWeb; otherwise all
' students build up on one sheet that is set up and saved once after the loop.
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class frmCoScholasticReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' toPrint is only passed on to xlSave in the combined mode. str = "U" switches to per-student
    ''' PDF output. The form fields xRow, imgNo, rgbColor, appXL and wbXl are shared with the helper
    ''' methods, so they are reset here and again for every new workbook.
    ''' </summary>
    Private Sub export(toPrint As Boolean, str As String)
        xRow = 1
        imgNo = 0

        ' Passed through to clearExcelObjects whenever Excel objects are released.
        Dim misValue As Object = System.Reflection.Missing.Value
        Dim borderStartRow As Integer

        ' Late binding starts a new Excel process. In "U" mode this first instance is released
        ' again when the first student is processed.
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add

        Dim shts As Sheets = wbXl.Worksheets
        ' ws1 is inserted before the first sheet, and ws2 before what is then the second sheet.
        ' ws2 takes the report layout, and ws1 is handed to the section builders.
        Dim ws1 As Worksheet = shts.Add(shts.Item(1),,, )
        Dim ws2 As Worksheet = shts.Add(shts.Item(2),,, )
        ws2.Cells.Font.Name = "Cambria"
        ws2.Columns("G:G").WrapText = True
        Dim AppPath As String = My.Application.Info.DirectoryPath

        ' Eighteen widths, starting at column 1, cover columns A to R. The narrow A and R hold the
        ' border colour, B and Q are gutters, and C to P carry the content.
        xlSetColumnWidth(ws2, 1, {1, 0.42, 1, 15.57, 6.14, 6.14, 6.14, 6.14, 6.14, 4.86, 6.14, 6.14, 6.14, 6.14, 6.14, 6.29, 0.42, 1})

        ' The progress bar jumps in fixed steps (10, 20, 30, 70, 100) for each student, and the
        ' label names the student being processed.
        lblStudCount.Text = ""
        For st = 0 To dtStudentPersonalDetails.Rows.Count - 1
            lblStudCount.Visible = True
            lblProgressPercentage.Visible = True
            pgbTermRC.Visible = True
            setProgressBar(dtStudentPersonalDetails.Rows.Count, st)
            pgbTermRC.Value = 10
            lblProgressPercentage.Text = "10 % of " & dtStudentPersonalDetails.Rows(st)("Name")

            ' Per-student mode rebuilds Excel from scratch so each PDF contains only one student.
            ' On the first pass the instance made before the loop is released, and later instances
            ' are released after their PDF is exported.
            If str = "U" Then
                If st = 0 Then clearExcelObjects(appXL, wbXl, ws2, ws1, misValue)
                appXL = CreateObject("Excel.Application")
                wbXl = appXL.Workbooks.Add
                shts = wbXl.Worksheets
                ws1 = shts.Add(shts.Item(1),,, )
                ws2 = shts.Add(shts.Item(2),,, )
                rgbColor = ""
                AppPath = My.Application.Info.DirectoryPath
                xRow = 1
                xRowRight = 0
                xRowLeft = 0
                borderStartRow = 0
                imgNo = 0
                ws2.Cells.Font.Name = "Cambria"
                ws2.Columns("G:G").WrapText = True
                xlSetColumnWidth(ws2, 1, {1, 0.42, 1, 15.57, 6.14, 6.14, 6.14, 6.14, 6.14, 4.86, 6.14, 6.14, 6.14, 6.14, 6.14, 6.29, 0.42, 1})
            End If

            ' The photo path is the data folder plus the admission number, with no extension
            ' added. File.Exists checks exactly this path before the photo is inserted.
            studentPhotoPath = gDataPath + "linkedFiles/" & dtStudentPersonalDetails.Rows(st)("AdmissionNo")
            ws2.Rows(xRow).RowHeight = 10
            ' Records the first row of this student's block so the border columns can later be
            ' coloured from here down to the block's last row.
            borderStartRow = xRow

            If chkShowBorder.Checked Then ws2.Range("A" & xRow, "R" & xRow).Interior.Color = RGB(204, 192, 218)

            xRow += 1
            ws2.Rows(xRow).RowHeight = 5.25
            xRow += 1

            ' An empty placeholder box is set to 0, which changes the text box itself, so the
            ' numeric comparison below always has a value to test.
            If txtLogoPlaceHolder.Text = "" Then txtLogoPlaceHolder.Text = 0
            Dim startAddressRow As Integer = xRow

            ' A non-zero placeholder sets the first header row to that many centimetres in height,
            ' which leaves room for the logos. The name and address branches are the same in both
            ' arms of this If.
            If txtLogoPlaceHolder.Text <> 0 Then
                ws2.Cells(xRow, 3).RowHeight = appXL.CentimetersToPoints(txtLogoPlaceHolder.Text)
                rgbColor = "231, 227, 249"

                ' Name only: the name is merged over two rows, C to P, at size 18.
                If chkSchoolName.Checked And chkAddress.Checked = False Then
                    setCellValues(ws2, "C" & xRow, "P" & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                    ws2.Range("C" & xRow, "P" & (xRow + 1)).Cells.WrapText = True
                ElseIf chkSchoolName.Checked And chkAddress.Checked Then
                    setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                    If address1 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address1, True, rgbColor)
                    End If
                    If address2 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address2, True, rgbColor)
                    End If
                    If address3 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address3, True, rgbColor)
                    End If
                    If address4 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address4, True, rgbColor)
                    End If
                    ws2.Range("C" & xRow, "P" & (xRow + 1)).Cells.WrapText = True
                ElseIf chkSchoolName.Checked = False And chkAddress.Checked Then
                    If address1 <> "" Then
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address1, True, rgbColor)
                    End If
                    If address2 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address2, True, rgbColor)
                    End If
                    If address3 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address3, True, rgbColor)
                    End If
                    If address4 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address4, True, rgbColor)
                    End If
                End If

                If chkLogo.Checked = True Then
                    ' The logo is placed at offsets from the top-left of column C in
                    ' startAddressRow, so it stays anchored even after xRow has moved past the
                    ' address lines. Val turns non-numeric text into 0, and CentimetersToPoints
                    ' converts the offsets and sizes.
                    ws2.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, ws2.Cells(startAddressRow, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)), ws2.Cells(startAddressRow, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                    ' Each added picture raises imgNo, which the photo code uses as the index into
                    ' ws2.Shapes.
                    imgNo += 1
                End If

                If chkCBSELogo.Checked = True Then
                    ws2.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, ws2.Cells(startAddressRow, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), ws2.Cells(startAddressRow, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                    imgNo += 1
                End If

                ' Moves past the last header row that was written.
                xRow += 1
            Else
                rgbColor = "231, 227, 249"
                If chkSchoolName.Checked And chkAddress.Checked = False Then
                    setCellValues(ws2, "C" & xRow, "P" & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                    ws2.Range("C" & xRow, "P" & (xRow + 1)).Cells.WrapText = True

                ElseIf chkSchoolName.Checked And chkAddress.Checked Then
                    setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                    If address1 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address1, True, rgbColor)
                    End If
                    If address2 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address2, True, rgbColor)
                    End If
                    If address3 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address3, True, rgbColor)
                    End If
                    If address4 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address4, True, rgbColor)
                    End If
                    ws2.Range("C" & xRow, "P" & (xRow + 1)).Cells.WrapText = True

                ElseIf chkSchoolName.Checked = False And chkAddress.Checked Then
                    If address1 <> "" Then
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address1, True, rgbColor)
                    End If
                    If address2 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address2, True, rgbColor)
                    End If
                    If address3 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address3, True, rgbColor)
                    End If
                    If address4 <> "" Then
                        xRow += 1
                        setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 12, True, address4, True, rgbColor)
                    End If
                End If
                ws2.Range("C" & xRow, "P" & (xRow + 1)).Cells.WrapText = True

                If chkLogo.Checked = True Then
                    ws2.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, ws2.Cells(startAddressRow, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)), ws2.Cells(startAddressRow, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                    imgNo += 1
                End If

                If chkCBSELogo.Checked = True Then
                    ws2.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, ws2.Cells(startAddressRow, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), ws2.Cells(startAddressRow, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                    imgNo += 1
                End If
                xRow += 1
            End If

            ' A thin spacer row, then the report title band.
            ws2.Rows(xRow).RowHeight = 5.25
            xRow += 1
            rgbColor = "100, 76, 128"
            ' The title spans C to P with a dark purple colour. The font is then turned white over
            ' C to Q, and the row height is fixed at 15.
            setCellValues(ws2, "C" & xRow, "P" & xRow, True, True, 11, True, txtReportName.Text, False, rgbColor)
            With ws2.Range("C" & xRow, "Q" & xRow)
                .Font.Color = ColorTranslator.ToOle(Color.White)
                .RowHeight = 15
            End With
            xRow += 1
            ws2.Rows(xRow).RowHeight = 2.25

            xRow += 1
            ws2.Rows(xRow).RowHeight = 16.5
            ' Column C of the photo row gets an orange fill, used as a side marker.
            ws2.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)


            rgbColor = "177, 160, 199"
            ' The photo is inserted only when the option is checked and the file exists, so a
            ' missing photo leaves the row empty without an error.
            If chkStudentPhoto.Checked Then
                If System.IO.File.Exists(studentPhotoPath) Then
                    ' Manual mode uses explicit left, top, width and height in centimetres,
                    ' measured from column D of this row.
                    If rdbManualHW.Checked = True Then
                        ws2.Shapes.AddPicture(studentPhotoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, ws2.Cells(xRow, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), ws2.Cells(xRow, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                        imgNo += 1
                    Else
                        ' imgNo is increased before Shapes(imgNo) is read, so the index points to
                        ' the picture just inserted. For example, with both logos added imgNo
                        ' reaches 2, so the photo becomes Shapes(3). This depends on every earlier
                        ' picture on ws2 having been counted.
                        imgNo += 1

                        ' Selecting D first makes Pictures.Insert place the photo at that cell.
                        ws2.Cells(xRow, 4).Select()
                        ws2.Pictures.Insert(studentPhotoPath).Select()
                        ' Because the aspect ratio is locked, setting one dimension scales the
                        ' other with it.
                        ws2.Shapes(imgNo).LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoTrue

                        If rdbStudentPhotoHeight.Checked = True Then
                            ws2.Shapes(imgNo).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                        Else
                            ws2.Shapes(imgNo).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                        End If
                    End If
                End If
            End If

            ' Colours the photo row across D to P.
            setCellValues(ws2, "D" & xRow, "P" & xRow, True, True, 11, False, "",, rgbColor)
            xRow += 1
            ' The fill covers seven rows starting at xRow, which is the block of detail rows
            ' below.
            If chkShowFillColor.Checked Then ws2.Range("C" & xRow, "P" & xRow + 6).Interior.Color = RGB(231, 227, 249)

            ' rgbColor for the detail rows follows the fill option.
            If Not chkShowFillColor.Checked Then
                rgbColor = ""
            Else
                rgbColor = "231, 227, 249"
            End If

            setCellValues(ws2, "D" & xRow, "D" & xRow, False, False, 11, False, "Name",, rgbColor)
            setCellValues(ws2, "E" & xRow, "E" & xRow, False, False, 11, False, ":",, rgbColor)
            setCellValues(ws2, "F" & xRow, "L" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(st)("Name"),, rgbColor)
            xRow += 1

            setCellValues(ws2, "D" & xRow, "D" & xRow, False, False, 11, False, "Roll No.",, rgbColor)
            setCellValues(ws2, "E" & xRow, "E" & xRow, False, False, 11, False, ":",, rgbColor)

            ' AndAlso stops the <> 0 test from running on a DBNull value. A missing or zero RegNo
            ' shows as blank.
            If Not IsDBNull(dtStudentPersonalDetails.Rows(st)("RegNo")) AndAlso dtStudentPersonalDetails.Rows(st)("RegNo") <> 0 Then
                setCellValues(ws2, "F" & xRow, "H" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(st)("RegNo"),, rgbColor)
            Else
                setCellValues(ws2, "F" & xRow, "H" & xRow, True, False, 11, False, "",, rgbColor)
            End If
            xRow += 1

            setCellValues(ws2, "D" & xRow, "D" & xRow, False, False, 11, False, "D.O.B.",, rgbColor)
            setCellValues(ws2, "E" & xRow, "E" & xRow, False, False, 11, False, ":",, rgbColor)
            ' Applies a day/month/year number format to F to H of the active sheet before the DOB
            ' value is written there.
            wbXl.ActiveSheet.Range("F" & xRow, "H" & xRow).NumberFormat = "dd/mm/yyyy ;@"
            setCellValues(ws2, "F" & xRow, "H" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(st)("DOB"),, rgbColor)
            xRow += 1

            Dim relation As String
            ' The relation is compared in upper case, so the check ignores case. Any value other
            ' than father or mother is labelled as the guardian.
            If dtStudentPersonalDetails.Rows(st)("Relation").ToUpper = "FATHER" Then
                relation = "Father's Name"
            ElseIf dtStudentPersonalDetails.Rows(st)("Relation").ToUpper = "MOTHER" Then
                relation = "Mother's Name"
            Else
                relation = "Guardian's Name"
            End If
            setCellValues(ws2, "D" & xRow, "D" & xRow, False, False, 11, False, relation,, rgbColor)
            setCellValues(ws2, "E" & xRow, "E" & xRow, False, False, 11, False, ":",, rgbColor)
            setCellValues(ws2, "F" & xRow, "L" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(st)("GName"),, rgbColor)
            xRow += 1

            pgbTermRC.Value = 20
            lblProgressPercentage.Text = "20 % of " & dtStudentPersonalDetails.Rows(st)("Name")

            ' A 2.25-point spacer row sits between the details and the marks section.
            ws2.Rows(xRow).RowHeight = 2.25

            pgbTermRC.Value = 30
            lblProgressPercentage.Text = "30 % of " & dtStudentPersonalDetails.Rows(st)("Name")
            ' The term combo's Tag is split on commas, and the number of parts picks the builder
            ' variant below.
            Dim strArr() As String = Split(cbocoScholasticTerm.Tag, ",")

            ' Only when the selected value is -9998 or -9999 does the part count matter. Three or
            ' two parts call the custom builder with that count; any other case uses the standard
            ' builder. Each builder returns the next row, which becomes xRow.
            If cbocoScholasticTerm.SelectedValue = -9998 Or cbocoScholasticTerm.SelectedValue = -9999 Then
                If strArr.Length = 3 Then
                    xRow = part2OrPart3_NoGraphTermCustom(ws2, xRow, dtStudentPersonalDetails.Rows(st)("AdmissionNo"), ws1, 3)
                ElseIf strArr.Length = 2 Then
                    xRow = part2OrPart3_NoGraphTermCustom(ws2, xRow, dtStudentPersonalDetails.Rows(st)("AdmissionNo"), ws1, 2)
                Else
                    xRow = part2OrPart3_NoGraph(ws2, xRow, dtStudentPersonalDetails.Rows(st)("AdmissionNo"), ws1)
                End If
            Else
                xRow = part2OrPart3_NoGraph(ws2, xRow, dtStudentPersonalDetails.Rows(st)("AdmissionNo"), ws1)
            End If

            pgbTermRC.Value = 70
            lblProgressPercentage.Text = "70 % of " & dtStudentPersonalDetails.Rows(st)("Name")
            xRow += 1

            rgbColor = "255,255,255"
            ' Signatures are drawn as 100×30-point pictures, the principal's at column M and the
            ' class teacher's at column H. They sit two rows down, and the cursor then moves two
            ' more rows. Without signatures the cursor moves four rows at once, so the signature
            ' labels land on the same relative row either way.
            If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
                xRow += 2
                If chkPrinciSignature.Checked = True Then
                    ws2.Shapes.AddPicture(signaturePath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, ws2.Cells(xRow, 13).Left, ws2.Cells(xRow, 13).Top, 100, 30)
                    imgNo += 1
                End If
                If chkClassTeacherSignature.Checked = True Then
                    ws2.Shapes.AddPicture(classTeacherSignaturePath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, ws2.Cells(xRow, 8).Left, ws2.Cells(xRow, 8).Top, 100, 30)
                    imgNo += 1
                End If
                xRow += 2
            Else
                xRow += 4
            End If

            If Not chkShowFillColor.Checked Then
                rgbColor = ""
            Else
                rgbColor = "255,255,255"
            End If

            ' showDate is compared as the text "True". The plain label is written first, then D:E
            ' is merged and overwritten with the label plus today's short date.
            If showDate = "True" Then
                ws2.Cells(xRow, 4).Value = "Date :"
                With ws2.Range("D" & xRow, "E" & xRow)
                    .Merge()
                    .Value = "Date :" & Date.Now.ToShortDateString
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With
            End If

            ' The captions sit under the signature columns, H to J for the class teacher and L to
            ' O for the principal.
            setCellValues(ws2, "H" & xRow, "J" & xRow, True, True, 10, False, "Sign of Class Teacher",, rgbColor)
            setCellValues(ws2, "L" & xRow, "O" & xRow, True, True, 10, True, "Sign of Principal",, rgbColor)

            xRow += 1
            ' Footer: a lavender band, a small right-aligned text row across M to P, a purple
            ' band, and a final spacer row.
            ws2.Range("C" & xRow, "P" & xRow).Interior.Color = RGB(231, 227, 249)

            xRow += 1
            setCellValues(ws2, "M" & xRow, "P" & xRow, True, False, 8, False, "selveNia",, rgbColor)
            ws2.Range("M" & xRow, "P" & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            xRow += 1
            ws2.Range("C" & xRow, "P" & xRow).Interior.Color = RGB(100, 76, 128)

            xRow += 1
            ws2.Rows(xRow).RowHeight = "9.75"

            ' The border colours columns A and R from borderStartRow down to the current row, plus
            ' the bottom row from A to Q, closing the frame that was started by the top band.
            If chkShowBorder.Checked Then
                ws2.Range("A" & borderStartRow, "A" & xRow).Interior.Color = RGB(204, 192, 218)
                ws2.Range("R" & borderStartRow, "R" & xRow).Interior.Color = RGB(204, 192, 218)
                ws2.Range("A" & xRow, "Q" & xRow).Interior.Color = RGB(204, 192, 218)
            End If

            xRow += 1
            ' The page break above the next row makes each student's block start on a new printed
            ' page in the combined mode.
            ws2.HPageBreaks.Add(ws2.Range("A" & xRow))

            If str = "U" Then
                ' Per-student page setup: zero side margins, 0.5 top and bottom, centred both
                ' ways, landscape, A4 or A5 from the checkbox, and zoom taken from the track bar.
                Dim pgs As PageSetup = ws2.PageSetup
                pgs.RightMargin = 0
                pgs.LeftMargin = 0
                pgs.TopMargin = 0.5
                pgs.BottomMargin = 0.5
                pgs.CenterHorizontally = True
                pgs.CenterVertically = True
                If chkA4.Checked Then
                    pgs.PaperSize = Excel.XlPaperSize.xlPaperA4
                Else
                    pgs.PaperSize = Excel.XlPaperSize.xlPaperA5
                End If
                pgs.Orientation = Excel.XlPageOrientation.xlLandscape
                pgs.PrintGridlines = False
                pgs.Zoom = trackBar.Value
                pgs = Nothing

                ws2.Cells(1, 1).Select()

                Dim sheets As New List(Of String)()
                ' Exit For stops after the first item, so only the first sheet in the collection
                ' is hidden.
                For Each sheet In appXL.Sheets
                    wbXl.Worksheets(sheet.Name).Visible = False
                    Exit For
                Next

                ' The Excel folder is emptied and recreated for every student, so after each pass
                ' it holds only the current student's .xls file.
                If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TermReportCard\Excel") Then
                    FileIO.FileSystem.CreateDirectory("C:\SCPRN\TermReportCard\Excel")
                Else
                    FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TermReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    FileIO.FileSystem.CreateDirectory("C:\SCPRN\TermReportCard\Excel")
                End If
                Dim ExcelFilePath As String = "C:\SCPRN\TermReportCard\Excel"


                ' The PDF folder is also cleared on every pass, so when toWeb is called it holds
                ' only this student's PDF.
                If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard") Then
                    FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard")
                Else
                    FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard")
                End If
                Dim pdfPath As String = "C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard"

                ' These are the settings for ExportAsFixedFormat: PDF at standard quality,
                ' document properties included, print areas ignored, all pages, and the file not
                ' opened afterwards.
                Dim xlsType As XlFixedFormatType = Excel.XlFixedFormatType.xlTypePDF
                Dim xlsQuality As XlFixedFormatQuality = Excel.XlFixedFormatQuality.xlQualityStandard
                Dim openAfterPublish As Boolean = False
                Dim includeDocProperties As Boolean = True
                Dim ignorePrintAreas As Boolean = True
                Dim fromPage As Object = Type.Missing
                Dim toPage As Object = Type.Missing

                ' Deletes any existing file with the same name so SaveAs does not run into an
                ' existing file.
                If Dir(ExcelFilePath & "\Temp_" & dtStudentPersonalDetails.Rows(st)("AdmissionNo") & ".xls") <> "" Then Kill(ExcelFilePath & "\Temp_" & dtStudentPersonalDetails.Rows(st)("AdmissionNo") & ".xls")
                ws2.SaveAs(ExcelFilePath & "\Temp_" & dtStudentPersonalDetails.Rows(st)("AdmissionNo") & ".xls")
                ' The saved .xls is reopened and becomes wbXl, so the PDF is exported from the
                ' file as it was saved.
                wbXl = (appXL.Workbooks.Open(ExcelFilePath & "\Temp_" & dtStudentPersonalDetails.Rows(st)("AdmissionNo") & ".xls", False, False))

                If Dir(pdfPath & "\TermReportCard_" & dtStudentPersonalDetails.Rows(st)("AdmissionNo") & ".pdf") <> "" Then Kill(pdfPath & "\TermReportCard_" & dtStudentPersonalDetails.Rows(st)("AdmissionNo") & ".pdf")
                wbXl.ExportAsFixedFormat(xlsType, pdfPath & "\TermReportCard_" & dtStudentPersonalDetails.Rows(st)("AdmissionNo") & ".pdf", xlsQuality, includeDocProperties, ignorePrintAreas, fromPage, toPage, openAfterPublish)

                ' Excel is released before the upload, and the next student starts a new instance.
                clearExcelObjects(appXL, wbXl, ws2, ws1, misValue)
                toWeb("Term Report Card", pdfPath & "\TermReportCard_" & dtStudentPersonalDetails.Rows(st)("AdmissionNo") & ".pdf")
            End If

            pgbTermRC.Value = 100
            lblProgressPercentage.Text = "100 % of " & dtStudentPersonalDetails.Rows(st)("Name")
            ' The count label shows the number of students completed so far, out of the total row
            ' count.
            lblStudCount.Text = st + 1 & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"
        Next

        ' Combined mode: page setup and saving or previewing happen once, after every student's
        ' block has been written to ws2.
        If str <> "U" Then
            pageSetUpSection(ws2)
            xlSave(appXL, wbXl, ws2, toPrint, "Print Preview", False)
            clearExcelObjects(appXL, wbXl, ws2, ws1, misValue)
        End If
    End Sub
End Class
