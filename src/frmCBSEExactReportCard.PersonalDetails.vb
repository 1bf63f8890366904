' Builds the header block of one student's report card on an Excel worksheet: a coloured top band,
' the school name and address lines with optional logos, the title banner, a "Student Details"
' heading with an optional photo, and five label/value rows. Each section writes at row xrow and
' then advances it. Because xrow is ByRef, the caller continues from the row after the last detail
' row. Cell output goes through setCellValues, with a fill colour string passed in the shared
' rgbColor field, which each section reassigns before use. Every inserted picture raises the
' shared imgNo counter, and the auto-sized photo path relies on it to find its own shape.
Imports System.IO
Imports Microsoft.Office.Interop
Partial Public Class frmCBSEExactReportCard
    Inherits Form

    ''' <summary>
    ''' xrow enters as the first row to write and returns one past the Class row. For example, with
    ''' xrow = 1, a logo placeholder of 0, school name only and no first title line: row 1 is the
    ''' band, row 2 a spacer, row 3 the school name, row 4 a spacer, row 5 the title, row 6 a thin
    ''' gap, row 7 the heading, rows 8 to 12 the details, and 13 is returned.
    ''' </summary>
    Private Sub studentPersonalDetails(ByVal shXL As Excel.Worksheet, ByRef xrow As Integer, ByVal admNo As String, ByVal name As String, ByVal admNoActual As String, ByVal classs As String, ByVal classNo As String, ByVal dob As String, ByVal relationship As String, ByVal gName As String, ByVal innerBorderEnd As String)

        ' The photo path is the data folder plus the admission number; it is only used if
        ' File.Exists confirms it later.
        studentPhotoPath = gDataPath & "linkedFiles/" & admNo
        shXL.Rows(xrow).RowHeight = 10
        ' The top band is coloured only when borders are shown, and it reaches column S or R
        ' depending on newTabulation.
        If chkShowBorder.Checked Then
            If newTabulation Then
                shXL.Range("A" & xrow, "S" & xrow).Interior.Color = RGB(204, 192, 218)
            Else
                shXL.Range("A" & xrow, "R" & xrow).Interior.Color = RGB(204, 192, 218)
            End If
        End If
        xrow = xrow + 1
        shXL.Rows(xrow).RowHeight = 5.25
        xrow = xrow + 1

        ' A blank placeholder is written back as 0 so that the numeric comparison and the
        ' centimetre conversion below have a number to work with.
        If txtLogoPlaceHolder.Text = "" Then
            txtLogoPlaceHolder.Text = 0
        End If

        ' Remembers the first header row, because logos are placed relative to column C of this
        ' row even after xrow has moved down through address lines.
        Dim tempstickrow = xrow
        ' A non-zero placeholder sets this row's height to that many centimetres, and the fill
        ' colour follows chkShowFillColor. The zero branch below always uses the fill colour.
        If txtLogoPlaceHolder.Text <> 0 Then
            shXL.Cells(xrow, 3).RowHeight = appXL.CentimetersToPoints(txtLogoPlaceHolder.Text)
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231, 227, 249"
            End If

            ' If neither the name nor the address is checked, no text is written, but any checked
            ' logos are still placed.
            If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                ' Without an address, the name is given two rows, xrow and xrow + 1, and xrow is
                ' not advanced for the second one.
                setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow + 1, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                shXL.Range("C" & xrow, "O" & xrow + 1).Cells.WrapText = True
            ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                ' With an address, the name takes one row and each non-empty address line takes
                ' the next row, so empty lines leave no gap.
                setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                If address1 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address1, True, rgbColor)
                End If
                If address2 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address2, True, rgbColor)
                End If
                If address3 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address3, True, rgbColor)
                End If
                If address4 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address4, True, rgbColor)
                End If

                ' Wrapping here always stops at column O, whereas the zero-placeholder branch uses
                ' innerBorderEnd.
                shXL.Range("C" & xrow, "O" & xrow + 1).Cells.WrapText = True

            ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                If address1 <> "" Then
                    ' With no school name, address1 starts on the current row and only the later
                    ' lines advance xrow.
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address1, True, rgbColor)
                End If
                If address2 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address2, True, rgbColor)
                End If
                If address3 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address3, True, rgbColor)
                End If
                If address4 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address4, True, rgbColor)
                End If
            End If

            If chkLogo.Checked Then
                ' The position is the left and top of cell C at tempstickrow, plus offsets
                ' converted from centimetres to points, so "0.5" adds about 14.17 points. Val
                ' gives 0 for blank or non-numeric text, which puts the picture at the cell corner
                ' or gives it a zero size.
                shXL.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(tempstickrow, 3).Left + (appXL.CentimetersToPoints(Val(txtLogoLeft.Text))), shXL.Cells(tempstickrow, 3).Top + (appXL.CentimetersToPoints(Val(txtLogoTop.Text))), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                imgNo += 1
            End If
            If chkCBSELogo.Checked Then
                shXL.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(tempstickrow, 3).Left + (appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text))), shXL.Cells(tempstickrow, 3).Top + (appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text))), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                imgNo += 1
            End If
            ' Steps past the last header row that was written.
            xrow = xrow + 1
        Else
            rgbColor = "231, 227, 249"
            If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow + 1, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                shXL.Range("C" & xrow, "O" & xrow + 1).Cells.WrapText = True
            ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                If address1 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address1, True, rgbColor)
                End If
                If address2 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address2, True, rgbColor)
                End If
                If address3 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address3, True, rgbColor)
                End If
                If address4 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address4, True, rgbColor)
                End If
                shXL.Range("C" & xrow, "O" & xrow + 1).Cells.WrapText = True
            ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                If address1 <> "" Then
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address1, True, rgbColor)
                End If
                If address2 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address2, True, rgbColor)
                End If
                If address3 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address3, True, rgbColor)
                End If
                If address4 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address4, True, rgbColor)
                End If
            End If
            ' Wrapping covers the last written row and the row below it, out to innerBorderEnd.
            shXL.Range("C" & xrow, innerBorderEnd & xrow + 1).Cells.WrapText = True
            If chkLogo.Checked Then
                shXL.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(tempstickrow, 3).Left + (appXL.CentimetersToPoints(Val(txtLogoLeft.Text))), shXL.Cells(tempstickrow, 3).Top + (appXL.CentimetersToPoints(Val(txtLogoTop.Text))), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                imgNo += 1
            End If
            If chkCBSELogo.Checked Then
                shXL.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(tempstickrow, 3).Left + (appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text))), shXL.Cells(tempstickrow, 3).Top + (appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text))), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                imgNo += 1
            End If


            xrow = xrow + 1
        End If

        ' A thin spacer row separates the school block from the title banner.
        shXL.Rows(xrow).RowHeight = 5.25
        xrow = xrow + 1
        rgbColor = "100, 76, 128"

        ' The optional first title line shares the banner colour with white text. Both this row
        ' and the next are set to 15 points before the class title row reuses the next row.
        If txtReportCardName1.Text <> "" Then
            setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 11, True, txtReportCardName1.Text, False, rgbColor, False)
            With shXL.Range("C" & xrow, innerBorderEnd & xrow + 1)
                .Font.Color = ColorTranslator.ToOle(Color.White)
                .RowHeight = 15
            End With
            xrow = xrow + 1
        End If
        ' The title uses currentClass rather than the classs parameter.
        setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 11, True, "Report Card for Class " & currentClass, False, rgbColor, False)

        With shXL.Range("C" & xrow, innerBorderEnd & xrow + 1)
            .Font.Color = ColorTranslator.ToOle(Color.White)
            .RowHeight = 15
        End With
        xrow = xrow + 1
        ' The 2.25-point height replaces the 15 points the With block above gave this row.
        shXL.Rows(xrow).RowHeight = 2.25
        xrow = xrow + 1
        shXL.Rows(xrow).RowHeight = 16.5
        ' Only cell C is shaded orange, as a marker beside the heading that starts in column D.
        shXL.Cells(xrow, 3).Interior.Color = RGB(226, 107, 10)
        rgbColor = "177, 160, 199"

        ' The photo is skipped silently when the checkbox is off or no file exists at
        ' studentPhotoPath.
        If chkStudentPhoto.Checked Then
            If File.Exists(studentPhotoPath) Then
                ' The manual mode takes the position and both dimensions from four boxes, relative
                ' to cell D of the heading row. The other mode inserts at cell N and scales by a
                ' single dimension.
                If rdbManualHW.Checked Then
                    shXL.Shapes.AddPicture(studentPhotoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(xrow, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), shXL.Cells(xrow, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                    imgNo += 1
                Else
                    ' The counter is raised before the photo is read back through Shapes(imgNo),
                    ' so this index depends on every earlier picture having raised imgNo too.
                    imgNo += 1
                    ' Pictures.Insert places the image at the active cell, so cell N must be
                    ' selected first.
                    shXL.Cells(xrow, 14).Select()
                    shXL.Pictures.Insert(studentPhotoPath).Select()
                    ' -1 is msoTrue, so setting only the height or only the width below keeps the
                    ' proportions.
                    shXL.Shapes(imgNo).LockAspectRatio = -1
                    If rdbStudentPhotoHeight.Checked Then
                        shXL.Shapes(imgNo).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                    Else

                        shXL.Shapes(imgNo).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                    End If

                End If
            End If
        End If

        ' The heading begins at D, next to the orange marker in C.
        setCellValues(shXL, "D" & xrow, innerBorderEnd & xrow, True, True, 11, False, "Student Details", False, rgbColor, False)

        xrow = xrow + 1

        ' The fill spans seven rows from xrow: the five detail rows written below and two rows
        ' past them.
        If chkShowFillColor.Checked = True Then
            shXL.Range("C" & xrow, innerBorderEnd & xrow + 6).Interior.Color = RGB(231, 227, 249)
        End If

        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            rgbColor = "231, 227, 249"
        End If

        ' Each detail row has its label in D, a colon in E, and the value merged across F to H or
        ' F to L, with a fixed height of 17 points.
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Roll No.", False, rgbColor)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor)
        If Not IsDBNull(classNo) Then
            setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, classNo, False, rgbColor)
        Else
            setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, "", False, rgbColor)
        End If
        shXL.Rows(xrow).RowHeight = 17
        xrow = xrow + 1
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Student's Name", False, rgbColor)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor)
        setCellValues(shXL, "F" & xrow, "L" & xrow, True, False, 11, False, name, False, rgbColor)
        shXL.Rows(xrow).RowHeight = 17
        xrow = xrow + 1

        Dim relationshipHead As String
        ' The comparison ignores case, and any other value, including an empty string, is labelled
        ' as a guardian.
        If relationship.ToUpper = "FATHER" Then
            relationshipHead = "Father's Name"
        ElseIf relationship.ToUpper = "MOTHER" Then
            relationshipHead = "Mother's Name"
        Else
            relationshipHead = "Guardian's Name"
        End If
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, relationshipHead, False, rgbColor)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor)
        setCellValues(shXL, "F" & xrow, "L" & xrow, True, False, 11, False, gName, False, rgbColor)

        shXL.Rows(xrow).RowHeight = 17

        xrow = xrow + 1
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Date of Birth", False, rgbColor)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor)
        ' The date format is applied through the workbook's active sheet, not shXL, so it reaches
        ' these cells when shXL is the active sheet. It is set before the value is written.
        wbXl.ActiveSheet.Range("F" & xrow, "H" & xrow).NumberFormat = "dd/mm/yyyy ;@"
        setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, dob, False, rgbColor)
        shXL.Rows(xrow).RowHeight = 17
        xrow = xrow + 1
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Class", False, rgbColor)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor)
        setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, classs, False, rgbColor)
        shXL.Rows(xrow).RowHeight = 17
        ' Leaves xrow on the row after Class, where the caller continues.
        xrow = xrow + 1

    End Sub

End Class
