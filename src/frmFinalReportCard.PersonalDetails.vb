' Writes the header and student-details block of one report card into an Excel worksheet, moving a
' shared row cursor down the sheet as each row is filled. Control goes from a coloured top band to
' the school name and address block with optional logos, then the title bars, then the student
' photo and labelled detail rows. The method reads and updates form-level state (checkboxes, text
' boxes, rgbColor, imgNo, studentPhotoPath, address1 to address4, appXL, wbXl) and writes through
' setCellValues. imgNo counts the pictures already on the sheet and must stay in step with each
' picture added, because the photo in automatic mode is found by that index.
Partial Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xrow is ByRef: it enters as the first row to draw and returns as the row just after the last
    ''' detail row, so the caller continues below. admNo only builds the photo path, while
    ''' admNoActual is the number shown on the card. innerBorderEnd is the column letter that ends
    ''' the merged header ranges.
    ''' </summary>
    Private Sub studentPersonalDetails(shXL As Microsoft.Office.Interop.Excel.Worksheet, ByRef xrow As Integer, admNo As String, name As String, admNoActual As String, classs As String, classNo As String, dob As String, relationship As String, gName As String, innerBorderEnd As String, motherName As String, fatherName As String)
        studentPhotoPath = gDataPath & "linkedFiles/" & admNo
        shXL.Rows(xrow).RowHeight = 10

        ' Only the last column of the coloured top band changes here: R or S in new tabulation,
        ' depending on the class 9/10 single-term flags, and Q otherwise. No colour is applied
        ' unless chkShowBorder is ticked.
        If newTabulation Then
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                If chkShowBorder.Checked Then
                    shXL.Range("A" & xrow, "R" & xrow).Interior.Color = RGB(204, 192, 218)
                End If
            Else
                If chkShowBorder.Checked Then
                    shXL.Range("A" & xrow, "S" & xrow).Interior.Color = RGB(204, 192, 218)
                End If
            End If

        Else
            If chkShowBorder.Checked Then
                shXL.Range("A" & xrow, "Q" & xrow).Interior.Color = RGB(204, 192, 218)
            End If
        End If


        xrow = xrow + 1
        ' Thin spacer row of 5.25 points between the band and the school header.
        shXL.Rows(xrow).RowHeight = 5.25

        xrow = xrow + 1

        ' A blank placeholder becomes 0 so the CDbl below does not fail on empty text; other
        ' non-numeric text still makes CDbl throw.
        If txtLogoPlaceHolder.Text = "" Then
            txtLogoPlaceHolder.Text = 0
        End If

        Dim xrowNext As Integer
        ' xrowNext keeps the first header row so both logos anchor to column C of that row, even
        ' after xrow has moved past the address lines.
        xrowNext = xrow

        If CDbl(txtLogoPlaceHolder.Text) <> 0 Then
            shXL.Cells(xrow, 3).RowHeight = appXL.CentimetersToPoints(CDbl(txtLogoPlaceHolder.Text))


            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231, 227, 249"
            End If

            ' Three cases. Name only uses size 18 across two rows. Name plus address puts the name
            ' on one row, then each non-empty address line on the next row at size 12. Address
            ' only starts address1 on the current row. With neither ticked, nothing is written.
            ' Example: name and address, with only address1 and address3 set, starting at row 12,
            ' gives name on 12, address1 on 13, address3 on 14, and xrow ends at 14.
            If chkSchoolName.Checked And chkAddress.Checked = False Then
                setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor, False)
                shXL.Range("C" & xrow, "O" & xrow + 1).Cells.WrapText = True
            ElseIf chkSchoolName.Checked And chkAddress.Checked Then
                setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor, False)

                ' Empty address lines are skipped, so they take no row.
                If address1 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address1, True, rgbColor, False)
                End If

                If address2 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address2, True, rgbColor, False)
                End If


                If address3 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address3, True, rgbColor, False)
                End If


                If address4 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address4, True, rgbColor, False)
                End If

                shXL.Range("C" & xrow, "O" & xrow + 1).Cells.WrapText = True

            ElseIf chkSchoolName.Checked = False And chkAddress.Checked Then
                ' address1 does not advance xrow. If it is empty but address2 is set, address2
                ' goes on the next row and the first header row stays blank.
                If address1 <> "" Then
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address1, True, rgbColor, False)
                End If

                If address2 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address2, True, rgbColor, False)
                End If


                If address3 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address3, True, rgbColor, False)
                End If


                If address4 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address4, True, rgbColor, False)
                End If

            End If
            ' Logo offsets and sizes are in centimetres, converted to points and added to the
            ' top-left of column C on xrowNext. The first flag makes the image not linked and the
            ' second saves it with the workbook, so it is embedded.
            If chkLogo.Checked Then
                ' Logo left, top, width and height go through Val, which gives 0 for blank or
                ' non-numeric text.
                shXL.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(xrowNext, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)), shXL.Cells(xrowNext, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                ' Each AddPicture adds one shape, so imgNo must rise with it.
                imgNo += 1
            End If

            If chkCBSELogo.Checked Then
                shXL.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(xrowNext, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), shXL.Cells(xrowNext, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                imgNo += 1
            End If

            ' Moves to the row below the last header row written.
            xrow = xrow + 1

        Else
            ' When the placeholder is 0, fill colour is applied whether or not chkShowFillColor is
            ' ticked.
            rgbColor = "231, 227, 249"
            If chkSchoolName.Checked And chkAddress.Checked = False Then
                setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor, False)
                shXL.Range("C" & xrow, "O" & xrow + 1).Cells.WrapText = True
            ElseIf chkSchoolName.Checked And chkAddress.Checked Then
                setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor, False)

                If address1 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 12, True, address1, True, rgbColor, False)
                End If

                If address2 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address2, True, rgbColor, False)
                End If


                If address3 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address3, True, rgbColor, False)
                End If


                If address4 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address4, True, rgbColor, False)
                End If

                shXL.Range("C" & xrow, "O" & xrow + 1).Cells.WrapText = True

            ElseIf chkSchoolName.Checked = False And chkAddress.Checked Then
                If address1 <> "" Then
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address1, True, rgbColor, False)
                End If

                If address2 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address2, True, rgbColor, False)
                End If


                If address3 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address3, True, rgbColor, False)
                End If


                If address4 <> "" Then
                    xrow = xrow + 1
                    setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 12, True, address4, True, rgbColor, False)
                End If

            End If

            shXL.Range("C" & xrow, "P" & xrow + 1).Cells.WrapText = True

            If chkLogo.Checked Then

                shXL.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(xrowNext, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)), shXL.Cells(xrowNext, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                imgNo += 1
            End If

            If chkCBSELogo.Checked Then
                shXL.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(xrowNext, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), shXL.Cells(xrowNext, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                imgNo += 1
            End If
            xrow = xrow + 1

        End If


        ' Spacer row before the title bars.
        shXL.Rows(xrow).RowHeight = 5.25

        xrow = xrow + 1
        rgbColor = "100, 76, 128"

        ' For this customer id the title names the selected course; every other customer gets the
        ' current class.
        If customerId = stIxnenexAcademyCustomerId Then
            setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 11, True, "Report Card for " & cboCourse.Text, False, rgbColor, False)
        Else
            setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 11, True, "Report Card for Class " & currentClass, False, rgbColor, False)
        End If

        shXL.Range("C" & xrow, innerBorderEnd & xrow + 1).Font.Color = ColorTranslator.ToOle(Color.White)
        shXL.Range("C" & xrow, innerBorderEnd & xrow + 1).RowHeight = 15

        xrow = xrow + 1

        ' The report-name bar is optional and takes a row only when the text box is not empty.
        If txtReportName.Text <> "" Then
            setCellValues(shXL, "C" & xrow, innerBorderEnd & (xrow), True, True, 11, True, txtReportName.Text, False, rgbColor, False)
            shXL.Range("C" & xrow, innerBorderEnd & xrow + 1).Font.Color = ColorTranslator.ToOle(Color.White)
            shXL.Range("C" & xrow, innerBorderEnd & xrow + 1).RowHeight = 15
            xrow = xrow + 1
        End If

        shXL.Rows(xrow).RowHeight = 2.25
        xrow = xrow + 1

        shXL.Rows(xrow).RowHeight = 16.5
        ' The student-details heading row has column C coloured orange as a marker; the heading
        ' text starts at D.
        shXL.Cells(xrow, 3).Interior.Color = RGB(226, 107, 10)

        rgbColor = "177, 160, 199"

        ' The photo needs both the checkbox and an existing file; a missing file is skipped with
        ' no message.
        If chkStudentPhoto.Checked Then
            If System.IO.File.Exists(studentPhotoPath) Then

                ' In manual mode the height is chosen from the relationship: 3.5 cm when the
                ' guardian is the father or mother, 3 cm otherwise. It is written back into
                ' txtPhotoHeight and then read by Val. Width and offsets come from their text
                ' boxes, measured from column D of the heading row.
                If rdbManualHW.Checked Then
                    If relationship.ToUpper = "FATHER" Then
                        txtPhotoHeight.Text = 3.5
                    ElseIf relationship.ToUpper = "MOTHER" Then
                        txtPhotoHeight.Text = 3.5
                    Else
                        txtPhotoHeight.Text = 3
                    End If

                    shXL.Shapes.AddPicture(studentPhotoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(xrow, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), shXL.Cells(xrow, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                    imgNo += 1
                Else
                    ' imgNo is raised before the insert because the inserted picture becomes the
                    ' next shape. Selecting column N first places the picture at that cell.
                    imgNo += 1
                    shXL.Cells(xrow, 14).Select()

                    shXL.Pictures.Insert(studentPhotoPath).Select()
                    ' The photo is found by position as imgNo, so imgNo must count every
                    ' picture already added to this sheet. That is why each AddPicture above also
                    ' increments it.
                    shXL.Shapes(imgNo).LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoTrue

                    ' With the aspect ratio locked, setting only height or only width scales the
                    ' other side to match.
                    If rdbStudentPhotoHeight.Checked Then
                        shXL.Shapes(imgNo).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                    Else
                        shXL.Shapes(imgNo).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                    End If

                End If


            End If
        End If

        setCellValues(shXL, "D" & xrow, innerBorderEnd & (xrow), True, True, 11, False, "Student Details", False, rgbColor, False)

        xrow = xrow + 1
        ' Seven rows are filled: name, admission number, class, class number, date of birth,
        ' guardian, and the optional other-parent row.
        If chkShowFillColor.Checked = True Then
            shXL.Range("C" & xrow, innerBorderEnd & xrow + 6).Interior.Color = RGB(231, 227, 249)
        End If

        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            rgbColor = "231, 227, 249"
        End If

        ' Each detail row puts the label in D and a colon in E. The value goes in F to L for names
        ' and F to H for the shorter fields.
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Name", False, rgbColor, False)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor, False)
        setCellValues(shXL, "F" & xrow, "L" & xrow, True, False, 11, False, name, False, rgbColor, False)

        xrow = xrow + 1
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Adm.No.", False, rgbColor, False)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor, False)
        setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, admNoActual, False, rgbColor, False)

        xrow = xrow + 1
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Class", False, rgbColor, False)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor, False)
        setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, classs, False, rgbColor, False)

        xrow = xrow + 1
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Class No.", False, rgbColor, False)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor, False)

        If Not IsDBNull(classNo) Then
            setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, classNo, False, rgbColor, False)
        Else
            setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, "", False, rgbColor, False)
        End If

        xrow = xrow + 1
        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "D.O.B.", False, rgbColor, False)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor, False)

        ' The date format is applied through wbXl.ActiveSheet, not shXL, so it reaches the dob
        ' cells only while shXL is the active sheet. It is set before the value is written.
        wbXl.ActiveSheet.Range("F" & xrow, "H" & xrow).NumberFormat = "dd/mm/yyyy ;@"
        setCellValues(shXL, "F" & xrow, "H" & xrow, True, False, 11, False, dob, False, rgbColor, False)

        xrow = xrow + 1

        Dim relationshipText As String

        ' The relationship is compared case-insensitively, and any value other than father or
        ' mother is labelled Guardian.
        If relationship.ToUpper = "FATHER" Then
            relationshipText = "Father"
        ElseIf relationship.ToUpper = "MOTHER" Then
            relationshipText = "Mother"
        Else
            relationshipText = "Guardian"
        End If

        ' Names are lowercased before ToTitleCase because ToTitleCase leaves all-capital words
        ' unchanged. For example, "JOHN SMITH" becomes "john smith" and then "John Smith".
        Dim myTI As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")

        setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, relationshipText, False, rgbColor, False)
        setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor, False)
        setCellValues(shXL, "F" & xrow, "L" & xrow, True, False, 11, False, myTI.TextInfo.ToTitleCase(myTI.TextInfo.ToLower(gName)), False, rgbColor, False)

        ' A father guardian adds a Mother row and a mother guardian adds a Father row; any other
        ' guardian adds none, so the block has six or seven rows.
        If relationshipText = "Father" Then
            xrow = xrow + 1
            setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Mother", False, rgbColor, False)
            setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor, False)
            If Not IsDBNull(motherName) Then
                setCellValues(shXL, "F" & xrow, "L" & xrow, True, False, 11, False, myTI.TextInfo.ToTitleCase(myTI.TextInfo.ToLower(motherName)), False, rgbColor, False)
            Else
                setCellValues(shXL, "F" & xrow, "L" & xrow, True, False, 11, False, "", False, rgbColor, False)
            End If

        End If

        If relationshipText = "Mother" Then
            xrow = xrow + 1
            setCellValues(shXL, "D" & xrow, "D" & xrow, False, False, 11, False, "Father", False, rgbColor, False)
            setCellValues(shXL, "E" & xrow, "E" & xrow, False, False, 11, False, ":", False, rgbColor, False)
            If Not IsDBNull(fatherName) Then
                setCellValues(shXL, "F" & xrow, "L" & xrow, True, False, 11, False, myTI.TextInfo.ToTitleCase(myTI.TextInfo.ToLower(fatherName)), False, rgbColor, False)
            Else
                setCellValues(shXL, "F" & xrow, "L" & xrow, True, False, 11, False, "", False, rgbColor, False)
            End If
        End If

        ' Leaves xrow on the first free row after the details for the caller.
        xrow = xrow + 1
    End Sub

End Class
