' Writes the header and student-details block of one student's report card onto an Excel
' worksheet. It starts at the row passed in xrow and advances that row by reference, so the caller
' continues below the block. In order, it draws a coloured band, the school name and address lines
' with optional logos, and the title rows, then a photo and a label, colon and value grid for the
' student and parent or guardian. It reads form controls and shared form state such as
' dtAssessments, address1 to address4, appXL and wbXl, and it overwrites rgbColor, imgNo,
' studentPhotoPath, txtLogoPlaceHolder and txtPhotoHeight. imgNo must keep counting every shape
' added to the sheet, because the student photo is later found by that index.
Imports eSSOnline
Imports System.IO
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.FileIO
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' xrow is ByRef: on return it points at the row just after the last parent or guardian row.
    ''' admNo only builds the photo file path, while admNoActual is the value printed.
    ''' innerBorderEnd is a column letter that closes most merged header and detail ranges, so the
    ''' block's width follows the caller's layout.
    ''' </summary>
    Private Sub studentPersonalDetails(shXL As Microsoft.Office.Interop.Excel.Worksheet, ByRef xrow As Integer, admNo As String, name As String, admNoActual As String,
                                       classs As String, classNo As String, dob As String, relationship As String, gName As String, innerBorderEnd As String,
                                       motherName As String, fatherName As String)

        studentPhotoPath = gDataPath & "linkedFiles/" & admNo
        ' The first row is a thin coloured band 10 points high. The fill below is applied only
        ' when chkShowBorder is ticked.
        shXL.Rows(xrow).RowHeight = 10
        ' The band's last column follows the layout. With grade only ticked, 7 assessments run A
        ' to N and 5 run A to L. The new tabulation gives A to R when single-term classes 9 and 10
        ' apply and A to S otherwise. The older tabulation gives A to Q.
        If dtAssessments.Rows.Count = 7 And chkGradeOnly.Checked = True Then
            If chkShowBorder.Checked = True Then
                Dim innerBorder As Excel.Range = shXL.Range("A" & CStr(xrow), "N" & CStr(xrow))
                innerBorder.Interior.Color = RGB(204, 192, 218)
            End If
        ElseIf dtAssessments.Rows.Count = 5 And chkGradeOnly.Checked = True Then
            If chkShowBorder.Checked = True Then
                Dim innerBorder As Excel.Range = shXL.Range("A" & CStr(xrow), "L" & CStr(xrow))
                innerBorder.Interior.Color = RGB(204, 192, 218)
            End If
        Else
            If newTabulation = True Then
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    If dtAssessments.Rows.Count = 7 And chkGradeOnly.Checked = True Then
                        If chkShowBorder.Checked = True Then
                            Dim innerBorder As Excel.Range = shXL.Range("A" & CStr(xrow), "N" & CStr(xrow))
                            innerBorder.Interior.Color = RGB(204, 192, 218)
                        End If

                    Else
                        If chkShowBorder.Checked = True Then
                            Dim innerBorder As Excel.Range = shXL.Range("A" & CStr(xrow), "R" & CStr(xrow))
                            innerBorder.Interior.Color = RGB(204, 192, 218)
                        End If
                    End If
                Else
                    If chkShowBorder.Checked = True Then
                        Dim innerBorder As Excel.Range = shXL.Range("A" & CStr(xrow), "S" & CStr(xrow))
                        innerBorder.Interior.Color = RGB(204, 192, 218)
                    End If

                End If
            Else
                If chkShowBorder.Checked = True Then
                    Dim innerBorder As Excel.Range = shXL.Range("A" & CStr(xrow), "Q" & CStr(xrow))
                    innerBorder.Interior.Color = RGB(204, 192, 218)
                End If

            End If
        End If
        ' This is a 5.25-point spacer row between the band and the school header.
        xrow += 1
        shXL.Rows(xrow).RowHeight = 5.25

        xrow += 1
        ' A blank placeholder becomes "0", so the CDbl conversion below does not fail on empty
        ' text. Any other non-numeric text still makes CDbl throw.
        If txtLogoPlaceHolder.Text = "" Then
            txtLogoPlaceHolder.Text = 0
        End If
        ' heightPosition keeps the first header row. Both logos are placed relative to column C of
        ' this row, even after xrow has moved down past the address lines.
        Dim heightPosition As Integer = xrow
        ' A non-zero placeholder sets the header row height in centimetres. For example, 2.5
        ' becomes about 70.9 points through CentimetersToPoints. In this branch the fill colour
        ' follows chkShowFillColor; in the zero branch the fill is always applied.
        If Not CDbl(txtLogoPlaceHolder.Text) = 0 Then
            shXL.Cells(xrow, 3).RowHeight = appXL.CentimetersToPoints(CDbl(txtLogoPlaceHolder.Text))
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231, 227, 249"
            End If
            ' The school name alone is merged over two rows. With the address, the name takes one
            ' row and each non-empty address line takes the next row. For example, with only
            ' address1 and address3 set, the name sits at row r, address1 at r+1 and address3 at
            ' r+2, with no gap left.
            If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow + 1), True, True, 18, True, gSchoolFirstName & " " &
                              gSchoolSecondName, True, rgbColor, False)
                shXL.Range("C" & CStr(xrow), "O" & CStr(xrow + 1)).Cells.WrapText = True

            ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 18, True, gSchoolFirstName & " " &
                              gSchoolSecondName, True, rgbColor, False)
                If address1 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address1, True, rgbColor, False)
                End If
                If address2 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address2, True, rgbColor, False)
                End If
                If address3 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address3, True, rgbColor, False)
                End If
                If address4 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address4, True, rgbColor, False)
                End If
                shXL.Range("C" & CStr(xrow), "O" & CStr(xrow + 1)).Cells.WrapText = True

            ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then

                ' With the address only, address1 goes on the current row without advancing. Each
                ' later non-empty line moves down one row first.
                If address1 <> "" Then
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address1, True, rgbColor, False)
                End If
                If address2 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address2, True, rgbColor, False)
                End If
                If address3 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address3, True, rgbColor, False)
                End If
                If address4 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address4, True, rgbColor, False)
                End If

            End If
            ' AddPicture embeds the logo file rather than linking it (LinkToFile false,
            ' SaveWithDocument true). Its left and top are offsets in centimetres from the cell at
            ' heightPosition, column C.
            If chkLogo.Checked = True Then
                ' Left, top, width and height go through Val, which turns blank or non-numeric
                ' text into 0.
                shXL.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(heightPosition, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)),
                                   shXL.Cells(heightPosition, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)),
                                   appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                ' Counting each logo keeps imgNo equal to the number of shapes on the sheet, which
                ' the photo sizing below depends on.
                imgNo += 1
            End If

            ' The second logo follows the same placement scheme with its own offset and size
            ' boxes. It is also counted in imgNo.
            If chkCBSELogo.Checked = True Then
                shXL.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue,
                                       shXL.Cells(heightPosition, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)),
                                       shXL.Cells(heightPosition, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)),
                                       appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                imgNo += 1
            End If
            ' This moves past the last name or address row written.
            xrow += 1

        Else
            ' With a zero placeholder, the row height is left unchanged and the header fill is
            ' always used, whatever chkShowFillColor says.
            rgbColor = "231, 227, 249"

            If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow + 1), True, True, 18, True, gSchoolFirstName & " " &
                              gSchoolSecondName, True, rgbColor, False)
                shXL.Range("C" & CStr(xrow), "O" & CStr(xrow + 1)).Cells.WrapText = True
            ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 18, True, gSchoolFirstName & " " &
                              gSchoolSecondName, True, rgbColor, False)
                If address1 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address1, True, rgbColor, False)
                End If
                If address2 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address2, True, rgbColor, False)
                End If
                If address3 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address3, True, rgbColor, False)
                End If
                If address4 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address4, True, rgbColor, False)
                End If
                shXL.Range("C" & CStr(xrow), "O" & CStr(xrow + 1)).Cells.WrapText = True
            ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                If address1 <> "" Then
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address1, True, rgbColor, False)
                End If
                If address2 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address2, True, rgbColor, False)
                End If
                If address3 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address3, True, rgbColor, False)
                End If
                If address4 <> "" Then
                    xrow += 1
                    setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 12, True, address4, True, rgbColor, False)
                End If

            End If
            ' Wrapping is set on the last header row and the row after it, across C to P.
            shXL.Range("C" & CStr(xrow), "P" & CStr(xrow + 1)).Cells.WrapText = True
            If chkLogo.Checked = True Then
                shXL.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(heightPosition, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)),
                                   shXL.Cells(heightPosition, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)),
                                   appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                imgNo += 1
            End If

            If chkCBSELogo.Checked = True Then
                shXL.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue,
                                       shXL.Cells(heightPosition, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)),
                                       shXL.Cells(heightPosition, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)),
                                       appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                imgNo += 1
            End If
            xrow += 1

        End If

        ' This is another 5.25-point spacer, below the school header.
        shXL.Rows(xrow).RowHeight = 5.25


        xrow += 1

        ' Colours reach setCellValues as "r, g, b" text. This darker shade is the background of
        ' the title rows.
        rgbColor = "100, 76, 128"
        setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CType(xrow, String), True, True, 11, True, "Report Card for Class " &
                      currentClass, False, rgbColor, False)

        With shXL.Range("C" & CStr(xrow), innerBorderEnd & CStr(xrow + 1))
            .Font.Color = ColorTranslator.ToOle(Color.White)
            .RowHeight = 15
        End With


        xrow += 1
        ' The report-name row is written only when the box has text. Otherwise xrow stays on the
        ' row after the title, and that row becomes the 2.25-point spacer.
        If txtReportName.Text <> "" Then
            setCellValues(shXL, "C" & CStr(xrow), innerBorderEnd & CStr(xrow), True, True, 11, True, txtReportName.Text, False, rgbColor, False)

            With shXL.Range("C" & CStr(xrow), innerBorderEnd & CStr(xrow + 1))
                .Font.Color = ColorTranslator.ToOle(Color.White)
                .RowHeight = 15
            End With

            xrow += 1

        End If


        shXL.Rows(xrow).RowHeight = 2.25


        ' This row carries the "Student Details" heading at 16.5 points, with an accent fill in
        ' column C only.
        xrow += 1
        shXL.Rows(xrow).RowHeight = 16.5
        shXL.Cells(xrow, 3).Interior.Color = RGB(226, 107, 10)


        rgbColor = "177, 160, 199"
        ' The photo is added only when the box is ticked and the file exists. A missing file is
        ' skipped without any message.
        If chkStudentPhoto.Checked = True Then
            If System.IO.File.Exists(studentPhotoPath) Then
                ' In manual mode the photo height is forced by relationship: 3.5 cm for father or
                ' mother, 3 cm otherwise. It is written back into txtPhotoHeight, so the box shows
                ' the value used. The photo is then placed relative to column D of this row, with
                ' width and offsets taken from the form.
                If rdbManualHW.Checked Then
                    If relationship.ToUpper() = "FATHER" Then
                        txtPhotoHeight.Text = 3.5
                    ElseIf relationship.ToUpper() = "MOTHER" Then
                        txtPhotoHeight.Text = 3.5
                    Else
                        txtPhotoHeight.Text = 3
                    End If
                    shXL.Shapes.AddPicture(studentPhotoPath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, shXL.Cells(xrow, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), shXL.Cells(xrow, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)),
                                            appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                    imgNo += 1
                Else
                    ' The photo is counted before it is inserted, so Shapes(imgNo) below refers to it.
                    imgNo += 1
                    ' Pictures.Insert places the picture at the selected cell, so column N of this
                    ' row is selected first to anchor the photo there.
                    shXL.Cells(xrow, 14).Select()
                    shXL.Pictures.Insert(studentPhotoPath).Select()
                    ' Locking the aspect ratio lets the branch below set only the height or only
                    ' the width, and the other side scales with it. The photo is found by index
                    ' imgNo, so every shape added to this sheet must raise imgNo, or this line
                    ' resizes the wrong picture.
                    shXL.Shapes(imgNo).LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoTrue
                    ' Only one side is set from txtPhotoHeightWidth, in centimetres. The locked
                    ' aspect ratio scales the other side.
                    If rdbStudentPhotoHeight.Checked Then
                        shXL.Shapes(imgNo).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                    Else
                        shXL.Shapes(imgNo).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                    End If

                End If
            End If
        End If


        ' The heading is merged from D to innerBorderEnd on the accent row, after any photo has
        ' been anchored to that row.
        setCellValues(shXL, "D" & CStr(xrow), innerBorderEnd & CType(xrow, String), True, True, 11, False, "Student Details", False, rgbColor, False)


        xrow += 1

        ' The fill spans seven rows from C to innerBorderEnd. These are name, admission number,
        ' class, class number, date of birth, parent or guardian, and the other parent. When only
        ' a guardian is shown, the seventh row is filled but left empty.
        If chkShowFillColor.Checked = True Then
            Dim innerBorder As Excel.Range = shXL.Range("C" & CStr(xrow), innerBorderEnd & CStr(xrow + 6))
            innerBorder.Interior.Color = RGB(231, 227, 249)
        End If

        ' rgbColor must be reset here, because the heading above left it set to its own shade.
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            rgbColor = "231, 227, 249"
        End If
        ' Each detail row puts the label in D, a colon in E and the value merged from F. Names get
        ' F to J in the 5-assessment grade-only layout, to fit its narrower sheet, and F to L
        ' otherwise.
        setCellValues(shXL, "D" & CType(xrow, String), "D" & CType(xrow, String), False, False, 11, False, "Name", False, rgbColor, False)
        setCellValues(shXL, "E" & CType(xrow, String), "E" & CType(xrow, String), False, False, 11, False, ":", False, rgbColor, False)
        If dtAssessments.Rows.Count = 5 And chkGradeOnly.Checked = True Then
            setCellValues(shXL, "F" & CType(xrow, String), "J" & CType(xrow, String), True, False, 11, False, name, False, rgbColor, False)
        Else
            setCellValues(shXL, "F" & CType(xrow, String), "L" & CType(xrow, String), True, False, 11, False, name, False, rgbColor, False)
        End If

        xrow += 1
        setCellValues(shXL, "D" & CType(xrow, String), "D" & CType(xrow, String), False, False, 11, False, "Adm.No.", False, rgbColor, False)
        setCellValues(shXL, "E" & CType(xrow, String), "E" & CType(xrow, String), False, False, 11, False, ":", False, rgbColor, False)
        ' Short values such as admission number, class, class number and date of birth are merged
        ' over F to H only.
        setCellValues(shXL, "F" & CType(xrow, String), "H" & CType(xrow, String), True, False, 11, False, admNoActual, False, rgbColor, False)

        xrow += 1
        setCellValues(shXL, "D" & CType(xrow, String), "D" & CType(xrow, String), False, False, 11, False, "Class", False, rgbColor, False)
        setCellValues(shXL, "E" & CType(xrow, String), "E" & CType(xrow, String), False, False, 11, False, ":", False, rgbColor, False)
        setCellValues(shXL, "F" & CType(xrow, String), "H" & CType(xrow, String), True, False, 11, False, classs, False, rgbColor, False)

        xrow += 1
        setCellValues(shXL, "D" & CType(xrow, String), "D" & CType(xrow, String), False, False, 11, False, "Class No.", False, rgbColor, False)
        setCellValues(shXL, "E" & CType(xrow, String), "E" & CType(xrow, String), False, False, 11, False, ":", False, rgbColor, False)
        If Not IsDBNull(classNo) Then
            setCellValues(shXL, "F" & CType(xrow, String), "H" & CType(xrow, String), True, False, 11, False, classNo, False, rgbColor, False)
        Else
            setCellValues(shXL, "F" & CType(xrow, String), "H" & CType(xrow, String), True, False, 11, False, "", False, rgbColor, False)
        End If

        xrow += 1
        setCellValues(shXL, "D" & CType(xrow, String), "D" & CType(xrow, String), False, False, 11, False, "D.O.B.", False, rgbColor, False)
        setCellValues(shXL, "E" & CType(xrow, String), "E" & CType(xrow, String), False, False, 11, False, ":", False, rgbColor, False)
        ' The day/month/year format is set before the value is written, so text that Excel reads
        ' as a date shows in this form. Text it does not read as a date is shown as written.
        wbXl.ActiveSheet.Range("F" & CType(xrow, String), "H" & CType(xrow, String)).NumberFormat =
                    "dd/mm/yyyy ;@"
        setCellValues(shXL, "F" & CType(xrow, String), "H" & CType(xrow, String), True, False, 11, False, dob, False, rgbColor, False)

        xrow += 1
        ' The relationship is compared in upper case, so "father" and "Father" both match. Any
        ' other value, including empty text, is labelled Guardian. relationship must not be
        ' Nothing, or ToUpper throws.
        Dim rowSg As String
        If relationship.ToUpper() = "FATHER" Then
            rowSg = "Father"
        ElseIf relationship.ToUpper() = "MOTHER" Then
            rowSg = "Mother"
        Else
            rowSg = "Guardian"
        End If

        ' Names are lowercased before ToTitleCase, because ToTitleCase leaves words that are all
        ' capitals unchanged. For example, "RAVI KUMAR" becomes "Ravi Kumar". A fixed en-US
        ' culture keeps the casing the same on any machine.
        Dim cultureInfo As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")

        setCellValues(shXL, "D" & CType(xrow, String), "D" & CType(xrow, String), False, False, 11, False, rowSg, False, rgbColor, False)

        setCellValues(shXL, "E" & CType(xrow, String), "E" & CType(xrow, String), False, False, 11, False, ":", False, rgbColor, False)
        If dtAssessments.Rows.Count = 5 And chkGradeOnly.Checked = True Then
            setCellValues(shXL, "F" & CType(xrow, String), "J" & CType(xrow, String), True, False, 11, False, cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(gName)), False, rgbColor, False)
        Else
            setCellValues(shXL, "F" & CType(xrow, String), "L" & CType(xrow, String), True, False, 11, False, cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(gName)), False, rgbColor, False)
        End If

        ' When the guardian is the father, a Mother row follows. When it is the mother, a Father
        ' row follows. A guardian gets no extra row, so the block is six rows instead of seven.
        If rowSg = "Father" Then
            xrow += 1
            setCellValues(shXL, "D" & CType(xrow, String), "D" & CType(xrow, String), False, False, 11, False, "Mother", False, rgbColor, False)
            setCellValues(shXL, "E" & CType(xrow, String), "E" & CType(xrow, String), False, False, 11, False, ":", False, rgbColor, False)
            If dtAssessments.Rows.Count = 5 And chkGradeOnly.Checked = True Then
                If Not IsDBNull(motherName) Then
                    setCellValues(shXL, "F" & CType(xrow, String), "J" & CType(xrow, String), True, False, 11, False, cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(motherName)), False, rgbColor, False)
                Else
                    setCellValues(shXL, "F" & CType(xrow, String), "J" & CType(xrow, String), True, False, 11, False, "", False, rgbColor, False)
                End If
            Else
                If Not IsDBNull(motherName) Then
                    setCellValues(shXL, "F" & CType(xrow, String), "L" & CType(xrow, String), True, False, 11, False, cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(motherName)), False, rgbColor, False)
                Else
                    setCellValues(shXL, "F" & CType(xrow, String), "L" & CType(xrow, String), True, False, 11, False, "", False, rgbColor, False)
                End If
            End If
        End If
        If rowSg = "Mother" Then
            xrow += 1
            setCellValues(shXL, "D" & CType(xrow, String), "D" & CType(xrow, String), False, False, 11, False, "Father", False, rgbColor, False)
            setCellValues(shXL, "E" & CType(xrow, String), "E" & CType(xrow, String), False, False, 11, False, ":", False, rgbColor, False)

            If dtAssessments.Rows.Count = 5 And chkGradeOnly.Checked = True Then
                If Not IsDBNull(fatherName) Then
                    setCellValues(shXL, "F" & CType(xrow, String), "J" & CType(xrow, String), True, False, 11, False, cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(fatherName)), False, rgbColor, False)
                Else
                    setCellValues(shXL, "F" & CType(xrow, String), "J" & CType(xrow, String), True, False, 11, False, "", False, rgbColor, False)
                End If
            Else
                If Not IsDBNull(fatherName) Then
                    setCellValues(shXL, "F" & CType(xrow, String), "L" & CType(xrow, String), True, False, 11, False, cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(fatherName)), False, rgbColor, False)
                Else
                    setCellValues(shXL, "F" & CType(xrow, String), "L" & CType(xrow, String), True, False, 11, False, "", False, rgbColor, False)
                End If
            End If
        End If
        ' This leaves xrow on the first row below the details block, ready for the caller's next
        ' section.
        xrow += 1

    End Sub

End Class
