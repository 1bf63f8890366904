' Builds a one-page assessment report card for each student in Excel through COM automation.
' Depending on the mode string, it exports each card to PDF, uploads it, stages it for online
' publishing, saves one combined workbook or opens a print preview. The single method walks
' dtStudentPersonalDetails and keeps three row cursors: one for the page frame, one for the left
' details panel and one for the right marks panel. It reconciles them before the lower sections.
' Form controls decide which sections, logos and columns appear. A second worksheet holds each
' student's chart source rows, and dtGraph is filled during the subject loop and cleared after
' each student.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Globalization

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' str selects the output. U, Pdf and eSSOnline give each student a fresh workbook exported as
    ''' a PDF. E stacks every student on one sheet and saves it to saveFileDlg.FileName. P stacks
    ''' them and shows a print preview. Any other value only lays out and formats the sheet. appXL
    ''' and wbXl are shared form fields, and clearExcelObjects releases them together with both
    ''' worksheets.
    ''' </summary>
    Private Sub exportBothConvertedAndActual(ByVal str As String)

        ' strPdf is the staging folder for the per-student .xls copies and tempLoc is the folder
        ' that receives the PDFs. Both stay empty in the E and P modes, where no per-student file
        ' is written.
        Dim strPdf As String = ""
        Dim tempLoc As String = ""
        Dim miss As Object = System.Reflection.Missing.Value

        ' This first workbook is the one the E and P modes fill with all students. In the
        ' per-student modes it is released straight away, because each student gets a new workbook
        ' inside the loop.
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add

        Dim xlSheets As Excel.Sheets = wbXl.Worksheets

        ' Adding before sheet 1 and then before sheet 2 leaves xlWorkSheet1 (the chart source
        ' data) first and xlWorkSheet2 (the visible card) second. The per-student export later
        ' hides the first sheet by position, so this order matters.
        Dim xlWorkSheet1 As Excel.Worksheet = xlSheets.Add(xlSheets(1))
        Dim xlWorkSheet2 As Excel.Worksheet = xlSheets.Add(xlSheets(2))

        Dim path As String = My.Application.Info.DirectoryPath
        Dim strSpace As String = ""
        ' ur is the running row on the card sheet, ur2 the right-hand marks panel, divCount the
        ' left-hand details panel, rCntStart the first row of the current card's frame, cnt the
        ' next free row on the chart data sheet and logoCount the number of shapes placed on the
        ' card sheet. Per-student modes reset all of these for every student. E and P keep them
        ' running so that cards stack down one sheet.
        Dim ur As Long = 1
        Dim ur2, divCount As Long
        Dim rCntStart As Integer
        Dim cnt As Long = 1
        Dim logoCount As Integer = 0

        xlWorkSheet2.Cells.Font.Name = "Cambria"

        Dim c As Integer = 1
        ' Seventeen widths, one per column starting at column 1, matching the A to Q span the
        ' frame is painted across. Columns A and Q become the coloured side borders at the end of
        ' each card.
        xlSetColumnWidth(xlWorkSheet2, 1, {1, 0.42, 1.86, 8, 1.14, 13.57, 4.57, 2.14, 0.42, 1.86, 17.86, 9.43, 9, 9.57, 6.57, 0.42, 1})

        ' In the per-student modes the output folders are prepared once, before the loop.
        If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
            ' Releasing the workbook here means appXL, wbXl and both sheet variables are assigned
            ' afresh for each student inside the loop.
            clearExcelObjects(appXL, wbXl, xlWorkSheet2, xlWorkSheet1, miss)
            ' An existing staging folder is deleted with all its contents and recreated, so Temp_
            ' files from an earlier run do not remain. The same wipe is done for the upload folder
            ' in U mode.
            If Not DirectoryExists("C:\SCPRN\AssessmentReportCard\Excel") Then
                CreateDirectory("C:\SCPRN\AssessmentReportCard\Excel")
            Else
                DeleteDirectory("C:\SCPRN\AssessmentReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                CreateDirectory("C:\SCPRN\AssessmentReportCard\Excel")
            End If
            strPdf = "C:\SCPRN\AssessmentReportCard\Excel"
            If str = "U" Then
                If Not DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard") Then
                    CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard")
                Else
                    DeleteDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard")
                End If
                tempLoc = "C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard"
            ElseIf str = "eSSOnline" Then
                ' eSSOnline writes into a folder keyed by the INSTALLATION-ID parameter read
                ' through conReg. CreateDirectory does nothing if the folder already exists, so
                ' files already there are kept, unlike in the other two modes.
                installationId = getParams("INSTALLATION-ID", conReg)
                tempLoc = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
                My.Computer.FileSystem.CreateDirectory(tempLoc)
            Else
                ' Pdf mode writes next to the file chosen in saveFileDlg. The text after the last
                ' backslash or slash is dropped, so C:\Out\cards.pdf gives C:\Out.
                tempLoc = (saveFileDlg.FileName)
                tempLoc = tempLoc.Remove(tempLoc.LastIndexOfAny({"\"c, "/"c}))
            End If
        End If

        ' Each row of dtStudentPersonalDetails is one candidate card. DoEvents at the end of every
        ' pass lets the progress controls repaint during the long COM work.
        For i As Integer = 0 To dtStudentPersonalDetails.Rows.Count - 1

            ' Students with no row in dtStudentMarkDetails are skipped entirely: no card, no page
            ' break, and the counter c is not advanced.
            If dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo")).Length > 0 Then
                ' No extension is added to the photo path. The photo is used only if File.Exists
                ' finds a file with exactly this name.
                studentPhotoPath = gDataPath & "linkedFiles/" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo")
                lblStudPer.Visible = True
                pgBarAssessment.Visible = True
                pgBarAssessment.Value = 10
                lblStudPer.Text = "10% of " & dtStudentPersonalDetails.Rows(i).Item("Name")

                ' Per-student modes rebuild the workbook and reset every cursor, so each card
                ' starts at row 1 of an empty sheet. logoCount must restart at zero because
                ' Shapes(logoCount) further down depends on it.
                If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then

                    'Begin a New Application .. 
                    appXL = CreateObject("Excel.Application")
                    wbXl = appXL.Workbooks.Add
                    'Added on 14/02/2020
                    'To Prevent Format issue Creating separate worksheet for every student
                    Dim xlSheets2 As Excel.Sheets = wbXl.Worksheets
                    xlWorkSheet1 = xlSheets2.Add(xlSheets2(1))
                    xlWorkSheet2 = xlSheets2.Add(xlSheets2(2))

                    strSpace = ""
                    path = My.Application.Info.DirectoryPath
                    ur = 1
                    ur2 = 0
                    divCount = 0
                    rCntStart = 0
                    cnt = 1
                    logoCount = 0

                    xlWorkSheet2.Cells.Font.Name = "Cambria"

                    xlSetColumnWidth(xlWorkSheet2, 1, {1, 0.42, 1.86, 8, 1.14, 13.57, 4.57, 2.14, 0.42, 1.86, 17.86, 9.43, 9, 9.57, 6.57, 0.42, 1})

                End If

                ' The card header starts with a 10-point spacer, then a lilac band across A to Q
                ' forming the top border, then another spacer. rCntStart records the band row so
                ' the side borders can be painted down from it once the card's height is known.
                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 10

                rCntStart = ur
                xlWorkSheet2.Range("A" & ur, "Q" & ur).Interior.Color = RGB(204, 192, 218)
                ur = ur + 1
                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 10
                ur = ur + 1

                pgBarAssessment.Value = 20
                lblStudPer.Text = "20% of " & dtStudentPersonalDetails.Rows(i).Item("Name")

                'Align Schoollogo depending on Height
                'Added on 11 Sep 2020
                If txtLogoPlaceHolder.Text = "" Then
                    ' A blank logo placeholder is stored back as 0. Otherwise the numeric
                    ' comparison on the next condition would have to convert an empty string,
                    ' which VB cannot do.
                    txtLogoPlaceHolder.Text = 0
                End If

                ' RowsCount keeps the first header row as the anchor for every logo, even though
                ' ur moves down while address lines are written.
                Dim RowsCount As Integer = ur
                ' With a non-zero placeholder, the first header row is made that many centimetres
                ' tall, so logos placed relative to it sit in reserved space. For example, 2.5
                ' becomes about 70.9 points.
                If txtLogoPlaceHolder.Text <> 0 Then
                    xlWorkSheet2.Cells(ur, 3).RowHeight = appXL.CentimetersToPoints(txtLogoPlaceHolder.Text)

                    strSpace = "231, 227, 249"

                    ' Name only: the name spans two merged rows with wrapping, so a long name can
                    ' break onto the second line. Name and address: the name takes one row and
                    ' each non-blank address line takes the next row, with blanks skipped and no
                    ' gaps left. Address only: the first line stays on the current row.
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(xlWorkSheet2, "C" & ur, "O" & ur + 1, True, True, 18, True, gSchoolFirstName + " " + gSchoolSecondName, True, strSpace)
                        xlWorkSheet2.Range("C" & ur, "O" & ur + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 18, True, gSchoolFirstName + " " + gSchoolSecondName, True, strSpace)
                        If address1 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address1, True, strSpace)
                        End If
                        If address2 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address2, True, strSpace)
                        End If
                        If address3 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address3, True, strSpace)
                        End If
                        If address4 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address4, True, strSpace)
                        End If
                        ' Wrapping is set on the last row written and the one below it.
                        xlWorkSheet2.Range("C" & ur, "O" & ur + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        If address1 <> "" Then
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address1, True, strSpace)
                        End If
                        If address2 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address2, True, strSpace)
                        End If
                        If address3 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address3, True, strSpace)
                        End If
                        If address4 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address4, True, strSpace)
                        End If
                    End If

                    ' Logo offsets and size come from the text boxes, in centimetres, measured
                    ' from the top-left of column C on RowsCount. The school logo's left and width
                    ' are converted without Val, so those two boxes must hold numbers. Each
                    ' picture raises logoCount to keep the shape index in step.
                    If chkLogo.Checked = True Then
                        xlWorkSheet2.Shapes.AddPicture(schoolLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, _
                                                       xlWorkSheet2.Cells(RowsCount, 3).Left + appXL.CentimetersToPoints(txtLogoLeft.Text), _
                                                       xlWorkSheet2.Cells(RowsCount, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), _
                                                       appXL.CentimetersToPoints(txtLogoWidth.Text), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))

                        logoCount = logoCount + 1
                    End If

                    If chkCBSELogo.Checked = True Then
                        xlWorkSheet2.Shapes.AddPicture(CbscLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, _
                                            xlWorkSheet2.Cells(RowsCount, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), _
                                            xlWorkSheet2.Cells(RowsCount, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), _
                                            appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))

                        logoCount = logoCount + 1
                    End If

                    ' Steps past the last header row written.
                    ur = ur + 1

                Else
                    'Fix for Schoolname with address

                    strSpace = "231, 227, 249"
                    ' Without a placeholder, the header rows keep their default height. The layout
                    ' matches the branch above, except that wrapping on the final row is applied
                    ' for every checkbox combination, including when neither name nor address is
                    ' chosen.
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(xlWorkSheet2, "C" & ur, "O" & ur + 1, True, True, 18, True, gSchoolFirstName + " " + gSchoolSecondName, True, strSpace)
                        xlWorkSheet2.Range("C" & ur, "O" & ur + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 18, True, gSchoolFirstName + " " + gSchoolSecondName, True, strSpace)
                        If address1 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address1, True, strSpace)
                        End If
                        If address2 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address2, True, strSpace)
                        End If
                        If address3 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address3, True, strSpace)
                        End If
                        If address4 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address4, True, strSpace)
                        End If
                        xlWorkSheet2.Range("C" & ur, "O" & ur + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        If address1 <> "" Then
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address1, True, strSpace)
                        End If
                        If address2 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address2, True, strSpace)
                        End If
                        If address3 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address3, True, strSpace)
                        End If
                        If address4 <> "" Then
                            ur = ur + 1
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 12, True, address4, True, strSpace)
                        End If
                    End If

                    xlWorkSheet2.Range("C" & ur, "O" & ur + 1).Cells.WrapText = True

                    If chkLogo.Checked = True Then
                        xlWorkSheet2.Shapes.AddPicture(schoolLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, _
                                                      xlWorkSheet2.Cells(RowsCount, 3).Left + appXL.CentimetersToPoints(txtLogoLeft.Text), _
                                                      xlWorkSheet2.Cells(RowsCount, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), _
                                                      appXL.CentimetersToPoints(txtLogoWidth.Text), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))

                        logoCount = logoCount + 1
                    End If

                    If chkCBSELogo.Checked = True Then
                        xlWorkSheet2.Shapes.AddPicture(CbscLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, _
                                            xlWorkSheet2.Cells(RowsCount, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), _
                                            xlWorkSheet2.Cells(RowsCount, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), _
                                            appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))

                        logoCount = logoCount + 1
                    End If

                    ur = ur + 1
                End If

                pgBarAssessment.Value = 30
                lblStudPer.Text = "30% of " & dtStudentPersonalDetails.Rows(i).Item("Name")
                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 10
                ur = ur + 1
                ' Title band with the session description, drawn with the dark purple colour
                ' string passed to setCellValues. The font is then set to white for contrast, at a
                ' fixed 15-point row height.
                setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, True, 11, True, "Assessment Report Card" & " - Session " & gAcademicYearDesc, False, "100, 76, 128")
                With xlWorkSheet2.Range("C" & ur, "O" & ur)
                    .Font.Color = ColorTranslator.ToOle(Color.White)
                    .RowHeight = 15
                End With
                ur = ur + 1

                ' Section headings follow one pattern down the card: a thin spacer row, an orange
                ' accent cell in column C or J, and a lilac band holding the heading text. Student
                ' Details sits in D to H and Scholastic Area in K to O on the same row, starting
                ' the two side-by-side panels.
                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 3
                ur = ur + 1
                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 16.5
                xlWorkSheet2.Cells(ur, 3).Interior.Color = RGB(226, 107, 10)

                strSpace = "177, 160, 199"
                setCellValues(xlWorkSheet2, "D" & ur, "H" & ur, True, True, 11, False, "Student Details", False, strSpace)

                xlWorkSheet2.Cells(ur, 10).Interior.Color = RGB(226, 107, 10)

                strSpace = "177, 160, 199"
                setCellValues(xlWorkSheet2, "K" & ur, "O" & ur, True, True, 11, False, "Scholastic Area", False, strSpace)
                ur = ur + 1
                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 4.5

                ' Both panels begin on the row after the 4.5-point spacer. divCount walks the left
                ' details panel and, further down, ur2 walks the right marks panel, while ur stays
                ' at the heading until they are reconciled. brRowsCount keeps the start row for
                ' the background shading.
                divCount = ur + 1
                Dim brRowsCount As Integer = divCount
                If chkStudentPhoto.Checked = True Then
                    If System.IO.File.Exists(studentPhotoPath) Then
                        ' Manual mode places the photo at centimetre offsets from column D of the
                        ' first panel row. Otherwise the target cell is selected and
                        ' Pictures.Insert drops the picture at the selection, so no position is
                        ' computed. logoCount is raised first so that Shapes(logoCount) names the
                        ' picture just inserted. This holds only while every earlier shape on the
                        ' sheet was counted.
                        If rdbManualHW.Checked Then
                            xlWorkSheet2.Shapes.AddPicture(studentPhotoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, _
                                                      xlWorkSheet2.Cells(divCount, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), _
                                                      xlWorkSheet2.Cells(divCount, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), _
                                                      appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                            logoCount = logoCount + 1

                        Else
                            logoCount = logoCount + 1
                            xlWorkSheet2.Cells(divCount, studPhotoColNo).Select()

                            '15 FEB 2020 .. Shape Directly on Selected cell ..No need to manually set Top and Left of Shape
                            xlWorkSheet2.Pictures.Insert(studentPhotoPath).Select()

                            ' The aspect ratio is locked before resizing, so setting only the
                            ' height or only the width scales the other side to match.
                            xlWorkSheet2.Shapes(logoCount).LockAspectRatio = True

                            If rdbStudentPhotoHeight.Checked = True Then
                                xlWorkSheet2.Shapes(logoCount).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            Else
                                xlWorkSheet2.Shapes(logoCount).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            End If
                        End If
                    End If
                End If

                ' Seven rows are left for the photo area, and the student name goes on the panel
                ' row brRowsCount + 7.
                divCount = divCount + 7
                strSpace = " 231, 227, 249"
                setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, True, 10, True, dtStudentPersonalDetails.Rows(i).Item("Name"), False, strSpace)

                ' The rank row is added whenever either box is ticked. The rank table is looked up
                ' by admission number, and the radio button chooses the course-wise or
                ' division-wise columns. For example, CourseRank 3, studentCount 40 and
                ' CoursePercRank 92.5 with both boxes ticked give "Rank : 3/40 , Percentile Rank :
                ' 92.5". A null rank writes an empty cell, and no matching row leaves the row
                ' blank.
                If chkShowRank.Checked = True Or chkPercentileRank.Checked = True Then
                    divCount = divCount + 1
                    xlWorkSheet2.Rows(divCount, Type.Missing).RowHeight = 15
                    Dim drRank() As DataRow = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo"))
                    If drRank.Length > 0 Then
                        If rdbCourseWiseRank.Checked = True Then
                            If Not IsDBNull(drRank(0).Item("CourseRank")) Then
                                If chkPercentileRank.Checked = True And chkShowRank.Checked = True Then
                                    setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, False, 10, False, "Rank : " & drRank(0).Item("CourseRank") & "/" & studentCount & " , Percentile Rank : " & drRank(0).Item("CoursePercRank"), True, strSpace)
                                End If
                                If chkShowRank.Checked = True And chkPercentileRank.Checked = False Then
                                    setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, True, 10, True, "Rank : " & drRank(0).Item("CourseRank") & "/" & studentCount, True, strSpace)
                                End If
                                If chkPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                    setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, True, 10, True, "Percentile Rank : " & drRank(0).Item("CoursePercRank"), True, strSpace)
                                End If
                            Else
                                setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, True, 10, True, "", True, strSpace)
                            End If
                        Else
                            If Not IsDBNull(drRank(0).Item("DivisionRank")) Then
                                If chkPercentileRank.Checked = True And chkShowRank.Checked = True Then
                                    setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, True, 10, False, "Rank : " & drRank(0).Item("DivisionRank") & "/" & studentCount & " , Percentile Rank : " & drRank(0).Item("DivisionPercRank"), True, strSpace)
                                End If
                                If chkShowRank.Checked = True And chkPercentileRank.Checked = False Then
                                    setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, True, 10, True, "Rank : " & drRank(0).Item("DivisionRank") & "/" & studentCount, True, strSpace)
                                End If
                                If chkPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                    setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, True, 10, True, "Percentile Rank : " & drRank(0).Item("DivisionPercRank"), True, strSpace)
                                End If
                            Else
                                setCellValues(xlWorkSheet2, "C" & divCount, "H" & divCount, True, True, 10, True, "", True, strSpace)
                            End If
                        End If
                    End If
                End If
                ' Fixed detail rows follow, one per 15-point row: a label merged across C and D, a
                ' colon in E, and the value in F, aligned left.
                divCount = divCount + 1
                xlWorkSheet2.Rows(divCount, Type.Missing).RowHeight = 15
                xlWorkSheet2.Range("C" & divCount, "D" & divCount).Merge()
                xlWorkSheet2.Cells(divCount, 3).Value = "Adm.No."
                xlWorkSheet2.Cells(divCount, 5).Value = ":"
                xlWorkSheet2.Cells(divCount, 6).Value = dtStudentPersonalDetails.Rows(i).Item("AdmissionNoActual")
                xlWorkSheet2.Cells(divCount, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                divCount = divCount + 1
                xlWorkSheet2.Rows(divCount, Type.Missing).RowHeight = 15

                xlWorkSheet2.Range("C" & divCount, "D" & divCount).Merge()
                xlWorkSheet2.Cells(divCount, 3).Value = "Class"
                xlWorkSheet2.Cells(divCount, 5).Value = ":"

                xlWorkSheet2.Cells(divCount, 6).Value = dtStudentPersonalDetails.Rows(i).Item("Class")
                xlWorkSheet2.Cells(divCount, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'Added on 09 May 2020
                divCount = divCount + 1
                xlWorkSheet2.Rows(divCount, Type.Missing).RowHeight = 15

                xlWorkSheet2.Range("C" & divCount, "D" & divCount).Merge()
                xlWorkSheet2.Cells(divCount, 3).Value = "Class No."
                xlWorkSheet2.Cells(divCount, 5).Value = ":"

                ' A DBNull class number is shown as an empty cell.
                xlWorkSheet2.Cells(divCount, 6).Value = IIf(IsDBNull(dtStudentPersonalDetails.Rows(i).Item("ClassNo")), "", dtStudentPersonalDetails.Rows(i).Item("ClassNo"))
                xlWorkSheet2.Cells(divCount, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                divCount = divCount + 1
                xlWorkSheet2.Rows(divCount, Type.Missing).RowHeight = 15

                xlWorkSheet2.Range("C" & divCount, "D" & divCount).Merge()
                xlWorkSheet2.Cells(divCount, 3).Value = "D.O.B."
                xlWorkSheet2.Cells(divCount, 4).Font.Size = 10
                xlWorkSheet2.Cells(divCount, 5).Value = ":"

                'Added on 17 April 2020
                wbXl.ActiveSheet.Range("F" & divCount, "G" & divCount).NumberFormat = "dd/mm/yyyy ;@"

                ' The date format set on the active sheet just above is applied to F:G before the
                ' DOB goes in, so it displays as day/month/year. This relies on the card sheet
                ' being the active one.
                setCellValues(xlWorkSheet2, "F" & divCount, "G" & divCount, True, False, 10, False, dtStudentPersonalDetails.Rows(i).Item("DOB"), False, strSpace)
                xlWorkSheet2.Cells(divCount, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                divCount = divCount + 1
                xlWorkSheet2.Rows(divCount, Type.Missing).RowHeight = 15

                xlWorkSheet2.Range("C" & divCount, "D" & divCount).Merge()
                Dim gRelation As String
                ' Relation is matched case-insensitively by upper-casing it. Any value other than
                ' father or mother is labelled Guardian, and only the two parent cases add a line
                ' for the other parent below.
                If dtStudentPersonalDetails.Rows(i).Item("Relation").ToUpper = "FATHER" Then
                    gRelation = "Father"
                ElseIf dtStudentPersonalDetails.Rows(i).Item("Relation").ToUpper = "MOTHER" Then
                    gRelation = "Mother"
                Else
                    gRelation = "Guardian"
                End If

                'Changed on 11 Sep 2020 for fixing Proper preposition issue while capitalising guardian name
                Dim ti As TextInfo = New CultureInfo("en-US").TextInfo
                xlWorkSheet2.Cells(divCount, 3).Value = gRelation
                xlWorkSheet2.Cells(divCount, 5).Value = ":"
                ' Names are lower-cased before ToTitleCase because ToTitleCase leaves words
                ' written entirely in capitals unchanged. For example, NORTH STAR becomes North
                ' Star only after lowering.
                xlWorkSheet2.Cells(divCount, 6).Value = ti.ToTitleCase(ti.ToLower(dtStudentPersonalDetails.Rows(i).Item("GName")))
                ' F to H are merged without wrapping, so a long name stays on one line.
                xlWorkSheet2.Range("F" & divCount, "H" & divCount).Merge()
                xlWorkSheet2.Range("F" & divCount, "H" & divCount).WrapText = False
                xlWorkSheet2.Cells(divCount, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                If gRelation = "Father" Then
                    divCount = divCount + 1
                    xlWorkSheet2.Rows(divCount, Type.Missing).RowHeight = 15

                    xlWorkSheet2.Range("C" & divCount, "D" & divCount).Merge()
                    xlWorkSheet2.Cells(divCount, 3).Value = "Mother"
                    xlWorkSheet2.Cells(divCount, 5).Value = ":"

                    ' A missing name writes an empty value instead of passing DBNull to the text
                    ' functions.
                    If IsDBNull(dtStudentPersonalDetails.Rows(i).Item("MotherName")) = True Then
                        xlWorkSheet2.Cells(divCount, 6).Value = ""
                    Else
                        xlWorkSheet2.Cells(divCount, 6).Value = ti.ToTitleCase(ti.ToLower(dtStudentPersonalDetails.Rows(i).Item("MotherName")))
                    End If
                    xlWorkSheet2.Range("F" & divCount, "H" & divCount).Merge()
                    xlWorkSheet2.Range("F" & divCount, "H" & divCount).WrapText = False

                End If

                If gRelation = "Mother" Then
                    divCount = divCount + 1
                    xlWorkSheet2.Rows(divCount, Type.Missing).RowHeight = 15

                    xlWorkSheet2.Range("C" & divCount, "D" & divCount).Merge()
                    xlWorkSheet2.Cells(divCount, 3).Value = "Father"
                    xlWorkSheet2.Cells(divCount, 5).Value = ":"

                    If IsDBNull(dtStudentPersonalDetails.Rows(i).Item("FatherName")) = True Then
                        xlWorkSheet2.Cells(divCount, 6).Value = ""
                    Else
                        xlWorkSheet2.Cells(divCount, 6).Value = ti.ToTitleCase(ti.ToLower(dtStudentPersonalDetails.Rows(i).Item("FatherName")))
                    End If
                    xlWorkSheet2.Range("F" & divCount, "H" & divCount).Merge()
                    xlWorkSheet2.Range("F" & divCount, "H" & divCount).WrapText = False

                End If
                ' The lilac background spans both panels from brRowsCount. With the extra
                ' other-parent row it runs 14 rows down, otherwise 13; from row 8, for example,
                ' that is to row 22 or to row 21. Any extra height the marks panel needs is shaded
                ' later, when the panels are reconciled.
                If gRelation = "Father" Or gRelation = "Mother" Then

                    xlWorkSheet2.Range("C" & brRowsCount, "H" & brRowsCount + 14).Interior.Color = RGB(231, 227, 249)
                    xlWorkSheet2.Range("J" & brRowsCount, "O" & brRowsCount + 14).Interior.Color = RGB(231, 227, 249)
                Else
                    xlWorkSheet2.Range("C" & brRowsCount, "H" & brRowsCount + 13).Interior.Color = RGB(231, 227, 249)
                    xlWorkSheet2.Range("J" & brRowsCount, "O" & brRowsCount + 13).Interior.Color = RGB(231, 227, 249)
                End If

                pgBarAssessment.Value = 40
                lblStudPer.Text = "40% of " & dtStudentPersonalDetails.Rows(i).Item("Name")
                Dim dataRow() As DataRow
                Dim drGraphVal() As DataRow
                ' totConvMaxMark sums converted marks. totConvMarkIn sums raw marks and is shown
                ' only when there is a single maximum. These are reset for every student because a
                ' Dim with an initialiser runs again on each pass of the loop.
                Dim xConvVal As Integer = 0
                Dim totConvMaxMark As Decimal = 0
                Dim mrkIn As Decimal = 0
                Dim markIn As Decimal
                Dim totMark As String = ""
                Dim totConvMarkIn As Decimal = 0
                Dim MaxMarkInTbl As Integer
                Dim MaxMarkEqual As Boolean = False

                Dim PromotedMaxMark As System.Data.DataTable = New DataTable

                ' ToTable(True, "MaxMark") returns the distinct MaxMark values. Exactly one value
                ' means every assessment shares one maximum, so headers can show it once and raw
                ' marks can be summed into a total. Two or more values switch each cell to
                ' mark/max text and leave the raw total blank.
                PromotedMaxMark = dtCoursesWiseAss.DefaultView.ToTable(True, "MaxMark")

                If PromotedMaxMark.Rows.Count = 1 Then
                    MaxMarkInTbl = PromotedMaxMark.Rows(0).Item("MaxMark")
                    MaxMarkEqual = True
                End If

                ' Marks layout: subject in J:K, raw mark or mark/max in L, converted mark in M,
                ' percentage in N and grade in O. With mark-only ticked, M to O merge into one
                ' converted-mark cell and the grade is dropped. The header takes two rows, with
                ' the subject heading merged down both.
                If chkShowOnlyGrade.Checked = False Then
                    ur2 = ur + 1
                    strSpace = "204, 192, 218"

                    setCellValues(xlWorkSheet2, "J" & ur2, "K" & ur2 + 1, True, True, 10, False, "SUBJECT", False, strSpace)

                    setCellValues(xlWorkSheet2, "L" & ur2, "O" & ur2, True, True, 10, True, txtAssessment.Text, False, strSpace)

                    ur2 = ur2 + 1
                    If MaxMarkEqual = True Then
                        setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, True, 10, True, "Marks" & vbNewLine & "(" & MaxMarkInTbl & ")", False, strSpace)
                    Else
                        setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, True, 10, True, "Marks", False, strSpace)
                    End If

                    ' The converted-mark header shows the target maximum from lblConvertedVal, for
                    ' example Marks (20).
                    If chkShowMarkOnly.Checked = True Then
                        setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, True, 10, True, "Marks" & vbNewLine & "(" & lblConvertedVal.Text & ")", False, strSpace)
                    Else
                        setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, True, 10, True, "Marks" & vbCrLf & " (" + lblConvertedVal.Text + ")", False, strSpace)
                        setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, True, 10, True, "%", False, strSpace)
                        setCellValues(xlWorkSheet2, "O" & ur2, "O" & ur2, False, True, 10, True, "Grade", False, strSpace)
                    End If

                    ur2 = ur2 + 1
                    Dim conMark As Decimal = 0
                    Dim lineCount As Integer = ur2
                    ' Column L is set to text format for the subject rows plus the total row.
                    ' Entries such as 36/50 are then stored as typed, and Excel does not read them
                    ' as a date or fraction.
                    xlWorkSheet2.Range("L" & ur2, "L" & ur2 + dtPromotedSubject.Rows.Count + 1).Cells.NumberFormat = "@"

                    ' Rows alternate lilac and white by even and odd index. strSpace carries the
                    ' same colour into setCellValues so merged cells match the row shading.
                    For j As Integer = 0 To dtPromotedSubject.Rows.Count - 1
                        If j Mod 2 = 0 Then
                            strSpace = "231, 227, 249"
                            xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(231, 227, 249)
                        Else
                            strSpace = "255, 255, 255"
                            xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(255, 255, 255)
                        End If

                        ' An elective entry in dtStudentOptionDetails for this student and course
                        ' subject supplies the subject name actually taken and the keys used to
                        ' find class statistics. Without one, the promoted subject's own name is
                        ' used for both.
                        Dim drStudentOpt() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtPromotedSubject.Rows(j).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo"))
                        If drStudentOpt.Length > 0 Then
                            setCellValues(xlWorkSheet2, "J" & ur2, "K" & ur2, True, False, 11, False, drStudentOpt(0).Item("SubjectName"), False, strSpace)
                            drGraphVal = dtGraphValues.Select("CourseSubjectId=" & strSQL(drStudentOpt(0).Item("CourseSubjectId")) & " And SubjectId=" & strSQL(drStudentOpt(0).Item("SubjectId")))
                        Else
                            setCellValues(xlWorkSheet2, "J" & ur2, "K" & ur2, True, False, 11, False, dtPromotedSubject.Rows(j).Item("SubjectName"), False, strSpace)
                            drGraphVal = dtGraphValues.Select("SubjectName=" & strSQL(dtPromotedSubject.Rows(j).Item("SubjectName")))
                        End If

                        dataRow = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & " and CourseSubjectId=" & dtPromotedSubject.Rows(j).Item("CourseSubjectId"))
                        ' Each promoted subject adds one dtGraph row, even without marks. The row
                        ' holds the short name, the class top and average percentages when
                        ' dtGraphValues has them (otherwise empty strings), and the student's
                        ' MarkInPer. Each of these rows becomes one chart category.
                        dtGraph.Rows.Add()
                        Dim nGraphRow As Integer = dtGraph.Rows.Count - 1
                        If drGraphVal.Length > 0 Then
                            dtGraph.Rows(nGraphRow).Item("SubjectName") = drGraphVal(0).Item("ShortName")
                            dtGraph.Rows(nGraphRow).Item("MaxPer") = drGraphVal(0).Item("MaxOfMarkInPer")
                            dtGraph.Rows(nGraphRow).Item("AvgPer") = drGraphVal(0).Item("AvgOfMarkInPer")
                        Else
                            If drStudentOpt.Length > 0 Then
                                dtGraph.Rows(nGraphRow).Item("SubjectName") = drStudentOpt(0).Item("ShortName")
                            Else
                                dtGraph.Rows(nGraphRow).Item("SubjectName") = dtPromotedSubject.Rows(j).Item("ShortName")

                            End If
                            dtGraph.Rows(nGraphRow).Item("MaxPer") = ""
                            dtGraph.Rows(nGraphRow).Item("AvgPer") = ""
                        End If

                        If dataRow.Length > 0 Then
                            ' If a subject has several mark rows, each writes into the same cells,
                            ' so the values from the last row are the ones that remain.
                            For k As Integer = 0 To dataRow.Length - 1
                                dtGraph.Rows(nGraphRow).Item("MarkInPer") = dataRow(k).Item("MarkInPer")

                                ' Attendance A marks the student absent. The abValue text fills
                                ' every mark column and nothing is added to the converted total,
                                ' but the subject still counts in the total's denominator.
                                If dataRow(k).Item("Attendance") = "A" Then
                                    setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, False, 11, True, abValue, False, strSpace)
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, False, 11, True, abValue, False, strSpace)
                                        setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, False, 11, True, abValue, False, strSpace)
                                    Else
                                        setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, abValue, False, strSpace)
                                    End If
                                ElseIf Not IsDBNull(dataRow(k).Item("Mark")) Then
                                    ' With one common maximum, the value from getTwoDecimals is
                                    ' shown and added to totConvMarkIn. Otherwise the cell shows
                                    ' it as mark/max, for example 36/50.
                                    markIn = getTwoDecimals(dataRow(k).Item("Mark"))
                                    totMark = markIn & "/" & dataRow(k).Item("MaxMark")
                                    If MaxMarkEqual = True Then
                                        setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, False, 11, True, markIn, False, strSpace)
                                        totConvMarkIn += markIn
                                    Else
                                        setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, False, 11, True, totMark, False, strSpace)
                                    End If
                                Else
                                    setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, False, 11, True, "", False, strSpace)
                                End If

                                If dataRow(k).Item("Attendance") = "A" Then
                                    totConvMaxMark = totConvMaxMark + 0.0
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, False, 11, True, abValue, False, strSpace)
                                        setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, False, 11, True, abValue, False, strSpace)
                                    Else
                                        setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, False, False, 11, True, abValue, False, strSpace)
                                    End If
                                Else

                                    ' Conversion scales the mark to the chosen maximum in
                                    ' lblConvertedVal. For example, 36 of 50 converted to 20 gives
                                    ' 14.4, and the percentage 14.4 / 20 * 100 = 72 is passed
                                    ' through ourRound. The percentage comes from the unrounded
                                    ' converted mark; twoDecimal is applied afterwards for display
                                    ' and for the running total.
                                    conMark = Val(dataRow(k).Item("Mark")) / Val(dataRow(k).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                    markIn = ourRound(CDec(conMark / Val(lblConvertedVal.Text) * 100))
                                    conMark = twoDecimal(conMark)

                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, False, 11, True, conMark, False, strSpace)
                                        setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, False, 11, True, markIn, False, strSpace)
                                    Else
                                        setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, conMark, False, strSpace)
                                    End If
                                    totConvMaxMark = totConvMaxMark + conMark

                                End If
                                ' The grade comes from GradeName on the mark row. An absent
                                ' student shows abValue and a null grade shows an empty cell.
                                ' Mark-only mode writes no grade.
                                If chkShowMarkOnly.Checked = False Then
                                    If dataRow(k).Item("Attendance") = "A" Then
                                        setCellValues(xlWorkSheet2, "O" & ur2, "O" & ur2, False, False, 11, True, abValue, False, strSpace)
                                    ElseIf Not IsDBNull(dataRow(k).Item("GradeName")) Then
                                        setCellValues(xlWorkSheet2, "O" & ur2, "O" & ur2, False, False, 11, True, dataRow(k).Item("GradeName"), False, strSpace)
                                    Else
                                        setCellValues(xlWorkSheet2, "O" & ur2, "O" & ur2, False, False, 11, True, "", False, strSpace)
                                    End If
                                End If
                            Next
                        Else
                            dtGraph.Rows(nGraphRow).Item("MarkInPer") = ""
                        End If
                        ur2 = ur2 + 1
                    Next
                    Dim lineCount1 As Integer = ur2
                    ' The denominator is the number of promoted subjects times the converted
                    ' maximum, regardless of attendance. For example, with 3 subjects converted to
                    ' 20, xConvVal is 60, and converted marks of 14.4, 18 and 0 (absent) give
                    ' 32.4, which is 54 percent, graded through getGrade. A zero converted value
                    ' gives a TOTAL row with empty cells and no division.
                    If chkShowTotal.Checked = True Then
                        strSpace = "204, 192, 218"
                        xConvVal = (dtPromotedSubject.Rows.Count * Val(lblConvertedVal.Text))
                        If xConvVal <> 0 Then
                            mrkIn = ((totConvMaxMark / xConvVal) * 100)
                            Dim roundVal As Decimal = ourRound(mrkIn)
                            totConvMaxMark = twoDecimal(totConvMaxMark)
                            setCellValues(xlWorkSheet2, "J" & ur2, "K" & ur2, True, True, 11, False, "TOTAL", False, strSpace)

                            If MaxMarkEqual = True Then
                                setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, True, 11, True, totConvMarkIn, False, strSpace)
                            Else
                                setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, True, 11, True, "", False, strSpace)
                            End If

                            If chkShowMarkOnly.Checked = False Then
                                setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, True, 11, True, totConvMaxMark, False, strSpace)
                                setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, True, 11, True, roundVal, False, strSpace)
                                ' The grade uses the unrounded percentage mrkIn, while the N cell
                                ' shows the ourRound value.
                                totMark = getGrade(mrkIn)
                                setCellValues(xlWorkSheet2, "O" & ur2, "O" & ur2, False, True, 11, True, totMark, False, strSpace)
                            Else
                                setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, True, 11, True, totConvMaxMark, False, strSpace)
                            End If
                        Else
                            setCellValues(xlWorkSheet2, "J" & ur2, "K" & ur2, True, True, 11, False, "TOTAL", False, strSpace)
                            setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, True, 11, True, "", False, strSpace)

                            If chkShowMarkOnly.Checked = False Then
                                setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, True, 11, True, "", False, strSpace)
                                setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, True, 11, True, "", False, strSpace)
                            Else
                                setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, True, 11, True, "", False, strSpace)
                            End If
                        End If
                    End If

                    pgBarAssessment.Value = 50
                    lblStudPer.Text = "50% of " & dtStudentPersonalDetails.Rows(i).Item("Name")
                    ' Additional subjects get their own heading and rows after the total. Their
                    ' converted marks are still added to totConvMaxMark, but TOTAL has already
                    ' been written, so they do not appear in it. They add no dtGraph rows, so they
                    ' stay out of the chart.
                    If dtNotPromotedSubject.Rows.Count > 0 Then
                        ur2 = ur2 + 1
                        xlWorkSheet2.Cells(ur2, 10).Interior.Color = RGB(226, 107, 10)

                        strSpace = "177, 160, 199"
                        setCellValues(xlWorkSheet2, "K" & ur2, "O" & ur2, True, True, 11, False, "Additional Subjects", False, strSpace)
                        If dtNotPromotedSubject.Rows.Count > 0 Then
                            ' Text format again covers the additional rows plus one, so mark/max
                            ' entries keep their written form.
                            xlWorkSheet2.Range("L" & ur2, "L" & (ur2 + dtNotPromotedSubject.Rows.Count + 1)).Cells.NumberFormat = "@"
                            For j As Integer = 0 To dtNotPromotedSubject.Rows.Count - 1
                                ur2 = ur2 + 1
                                If j Mod 2 = 0 Then
                                    strSpace = "231, 227, 249"
                                    xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(231, 227, 249)
                                Else
                                    strSpace = "255, 255, 255"
                                    xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(255, 255, 255)
                                End If
                                Dim drStudentOpt() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtNotPromotedSubject.Rows(j).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo"))
                                If drStudentOpt.Length > 0 Then
                                    setCellValues(xlWorkSheet2, "J" & ur2, "K" & ur2, True, False, 11, False, drStudentOpt(0).Item("SubjectName"), False, strSpace)
                                Else
                                    setCellValues(xlWorkSheet2, "J" & ur2, "K" & ur2, True, False, 11, False, dtNotPromotedSubject.Rows(j).Item("SubjectName"), False, strSpace)
                                End If
                                dataRow = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & " and CourseSubjectId=" & dtNotPromotedSubject.Rows(j).Item("CourseSubjectId"))

                                If dataRow.Length > 0 Then
                                    For k As Integer = 0 To dataRow.Length - 1
                                        If dataRow(k).Item("Attendance") = "A" Then
                                            setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, False, 11, True, abValue, False, strSpace)
                                            If chkShowMarkOnly.Checked = False Then
                                                setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, False, 11, True, abValue, False, strSpace)
                                                setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, False, 11, True, abValue, False, strSpace)
                                            Else
                                                setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, abValue, False, strSpace)
                                            End If
                                        ElseIf Not IsDBNull(dataRow(k).Item("Mark")) Then
                                            ' Unlike promoted subjects, the raw cell here always
                                            ' shows mark/max, even when all maxima are equal.
                                            totMark = getTwoDecimals(dataRow(k).Item("Mark")) & "/" & dataRow(k).Item("MaxMark")
                                            setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, False, 11, True, totMark, False, strSpace)
                                        Else
                                            setCellValues(xlWorkSheet2, "L" & ur2, "L" & ur2, False, False, 11, True, "", False, strSpace)
                                        End If
                                        If dataRow(k).Item("Attendance") = "A" Then
                                            totConvMaxMark = totConvMaxMark + 0.0
                                            If chkShowMarkOnly.Checked = False Then
                                                setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, False, 11, True, abValue, False, strSpace)
                                                setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, False, 11, True, abValue, False, strSpace)
                                            Else
                                                setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, abValue, False, strSpace)
                                            End If
                                        Else
                                            conMark = Val(dataRow(k).Item("Mark")) / Val(dataRow(k).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                            markIn = ourRound(CDec(conMark / Val(lblConvertedVal.Text) * 100))
                                            conMark = twoDecimal(conMark)
                                            If chkShowMarkOnly.Checked = False Then
                                                setCellValues(xlWorkSheet2, "M" & ur2, "M" & ur2, False, False, 11, True, conMark, False, strSpace)
                                                setCellValues(xlWorkSheet2, "N" & ur2, "N" & ur2, False, False, 11, True, markIn, False, strSpace)
                                            Else
                                                setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, conMark, False, strSpace)
                                            End If
                                            totConvMaxMark = totConvMaxMark + conMark
                                        End If
                                        If dataRow(k).Item("Attendance") = "A" Then
                                            If chkShowMarkOnly.Checked = False Then
                                                setCellValues(xlWorkSheet2, "O" & ur2, "O" & ur2, False, False, 11, True, abValue, False, strSpace)
                                            End If
                                        Else
                                            If chkShowMarkOnly.Checked = False Then
                                                If Not IsDBNull(dataRow(k).Item("GradeName")) Then
                                                    setCellValues(xlWorkSheet2, "O" & ur2, "O" & ur2, False, False, 11, True, dataRow(k).Item("GradeName"), False, strSpace)
                                                Else
                                                    setCellValues(xlWorkSheet2, "O" & ur2, "O" & ur2, False, False, 11, True, "", False, strSpace)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                Else
                    ' Grade-only layout: the subject runs across J to L and a merged grade across
                    ' M to O, with no mark columns. Converted marks are still accumulated, but
                    ' only when rdbConvertedTo is set, so the total row can be graded.
                    ur2 = ur + 1
                    strSpace = "204, 192, 218"
                    setCellValues(xlWorkSheet2, "J" & ur2, "L" & ur2 + 1, True, True, 10, False, "SUBJECT", False, strSpace)
                    setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, True, 10, True, txtAssessment.Text, False, strSpace)
                    ur2 = ur2 + 1
                    setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, True, 10, True, "Grade", False, strSpace)
                    ur2 = ur2 + 1
                    Dim conMark As Decimal = 0
                    For j As Integer = 0 To dtPromotedSubject.Rows.Count - 1
                        If j Mod 2 = 0 Then
                            strSpace = "231, 227, 249"
                            xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(231, 227, 249)
                        Else
                            strSpace = "255, 255, 255"
                            xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(255, 255, 255)
                        End If
                        Dim drStudentOpt() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtPromotedSubject.Rows(j).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo"))
                        If drStudentOpt.Length > 0 Then
                            setCellValues(xlWorkSheet2, "J" & ur2, "L" & ur2, True, False, 11, False, drStudentOpt(0).Item("SubjectName"), False, strSpace)
                            drGraphVal = dtGraphValues.Select("CourseSubjectId=" & strSQL(drStudentOpt(0).Item("CourseSubjectId")) & " And SubjectId=" & strSQL(drStudentOpt(0).Item("SubjectId")))
                        Else
                            setCellValues(xlWorkSheet2, "J" & ur2, "L" & ur2, True, False, 11, False, dtPromotedSubject.Rows(j).Item("SubjectName"), False, strSpace)
                            drGraphVal = dtGraphValues.Select("SubjectName=" & strSQL(dtPromotedSubject.Rows(j).Item("SubjectName")))
                        End If

                        dataRow = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & " and CourseSubjectId=" & dtPromotedSubject.Rows(j).Item("CourseSubjectId"))

                        dtGraph.Rows.Add()
                        Dim nGraphRow As Integer = dtGraph.Rows.Count - 1

                        If drGraphVal.Length > 0 Then
                            dtGraph.Rows(nGraphRow).Item("SubjectName") = drGraphVal(0).Item("ShortName")
                            dtGraph.Rows(nGraphRow).Item("MaxPer") = drGraphVal(0).Item("MaxOfMarkInPer")
                            dtGraph.Rows(nGraphRow).Item("AvgPer") = drGraphVal(0).Item("AvgOfMarkInPer")
                        Else
                            If drStudentOpt.Length > 0 Then
                                dtGraph.Rows(nGraphRow).Item("SubjectName") = drStudentOpt(0).Item("ShortName")
                            Else
                                dtGraph.Rows(nGraphRow).Item("SubjectName") = dtPromotedSubject.Rows(j).Item("ShortName")

                            End If
                            dtGraph.Rows(nGraphRow).Item("MaxPer") = ""
                            dtGraph.Rows(nGraphRow).Item("AvgPer") = ""
                        End If

                        If dataRow.Length > 0 Then
                            For k As Integer = 0 To dataRow.Length - 1
                                dtGraph.Rows(nGraphRow).Item("MarkInPer") = dataRow(k).Item("MarkInPer")

                                ' Here the denominator grows by the converted maximum for each
                                ' mark row actually found, so a subject without marks does not
                                ' count. In the marks layout, by contrast, every promoted subject
                                ' counts.
                                If rdbConvertedTo.Checked Then
                                    xConvVal = xConvVal + lblConvertedVal.Text
                                    If dataRow(k).Item("Attendance") = "A" Then
                                        totConvMaxMark = totConvMaxMark + 0.0
                                    Else
                                        conMark = Val(dataRow(k).Item("Mark")) / Val(dataRow(k).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                        markIn = ourRound(CDec(conMark / Val(lblConvertedVal.Text) * 100))
                                        totConvMaxMark = totConvMaxMark + conMark
                                    End If
                                End If

                                If dataRow(k).Item("Attendance") = "A" Then
                                    setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, abValue, False, strSpace)
                                ElseIf Not IsDBNull(dataRow(k).Item("GradeName")) Then
                                    setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, dataRow(k).Item("GradeName"), False, strSpace)
                                Else
                                    setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, "", False, strSpace)
                                End If
                            Next
                        Else
                            dtGraph.Rows(nGraphRow).Item("MarkInPer") = ""
                        End If
                        ur2 = ur2 + 1
                    Next
                    strSpace = "204, 192, 218"
                    ' With conversion on, the total row's grade is getGrade of the accumulated
                    ' percentage; for example, 45 of 60 gives 75. With conversion off, the total
                    ' row is only shaded and holds no text.
                    If chkShowTotal.Checked = True Then
                        If rdbConvertedTo.Checked Then
                            mrkIn = ((totConvMaxMark / xConvVal) * 100)
                            Dim roundVal As Decimal = ourRound(mrkIn)

                            setCellValues(xlWorkSheet2, "J" & ur2, "L" & ur2, True, True, 11, False, "TOTAL", False, strSpace)
                            totMark = getGrade(mrkIn)
                            setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, True, 11, True, totMark, False, strSpace)

                        Else
                            setCellValues(xlWorkSheet2, "J" & ur2, "K" & ur2, True, True, 11, True, "", False, strSpace)
                            xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(204, 192, 218)
                        End If

                    End If

                    pgBarAssessment.Value = 50
                    lblStudPer.Text = "50% of " & dtStudentPersonalDetails.Rows(i).Item("Name")
                    If dtNotPromotedSubject.Rows.Count > 0 Then
                        ur2 = ur2 + 1
                        xlWorkSheet2.Cells(ur2, 10).Interior.Color = RGB(226, 107, 10)

                        strSpace = "177, 160, 199"
                        setCellValues(xlWorkSheet2, "K" & ur2, "O" & ur2, True, True, 11, False, "Additional Subjects", False, strSpace)

                        For j As Integer = 0 To dtNotPromotedSubject.Rows.Count - 1
                            ur2 = ur2 + 1
                            If j Mod 2 = 0 Then
                                strSpace = "231, 227, 249"
                                xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(231, 227, 249)
                            Else
                                strSpace = "255, 255, 255"
                                xlWorkSheet2.Range("J" & ur2, "O" & ur2).Interior.Color = RGB(255, 255, 255)
                            End If
                            Dim drStudentOpt() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtNotPromotedSubject.Rows(j).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo"))
                            If drStudentOpt.Length > 0 Then
                                setCellValues(xlWorkSheet2, "J" & ur2, "L" & ur2, True, False, 11, False, drStudentOpt(0).Item("SubjectName"), False, strSpace)
                            Else
                                setCellValues(xlWorkSheet2, "J" & ur2, "L" & ur2, True, False, 11, False, dtNotPromotedSubject.Rows(j).Item("SubjectName"), False, strSpace)
                            End If
                            dataRow = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & " and CourseSubjectId=" & dtNotPromotedSubject.Rows(j).Item("CourseSubjectId"))

                            If dataRow.Length > 0 Then
                                For k As Integer = 0 To dataRow.Length - 1
                                    ' Additional subjects' marks also feed both accumulators,
                                    ' after the total row has been written.
                                    If rdbConvertedTo.Checked Then
                                        xConvVal = xConvVal + lblConvertedVal.Text
                                        If dataRow(k).Item("Attendance") = "A" Then
                                            totConvMaxMark = totConvMaxMark + 0.0
                                        Else
                                            conMark = Val(dataRow(k).Item("Mark")) / Val(dataRow(k).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                            markIn = ourRound(CDec(conMark / Val(lblConvertedVal.Text) * 100))
                                            totConvMaxMark = totConvMaxMark + conMark
                                        End If
                                    End If

                                    If dataRow(k).Item("Attendance") = "A" Then
                                        setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, abValue, False, strSpace)
                                    ElseIf Not IsDBNull(dataRow(k).Item("GradeName")) Then
                                        setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, dataRow(k).Item("GradeName"), False, strSpace)
                                    Else
                                        setCellValues(xlWorkSheet2, "M" & ur2, "O" & ur2, True, False, 11, True, "", False, strSpace)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If

                pgBarAssessment.Value = 60
                lblStudPer.Text = "60% of " & dtStudentPersonalDetails.Rows(i).Item("Name")

                ' Reconciles the two panels so later sections start below both. If the marks panel
                ' ran further, the left panel's shading is extended to match: divCount 22 and ur2
                ' 30 shade C22:H30 and divCount becomes 30. If the details panel is longer, ur2 is
                ' raised. ur then continues from the taller panel.
                If ur2 > divCount Then
                    Dim val2 As Integer = ur2 - divCount
                    xlWorkSheet2.Range("C" & divCount, "H" & divCount + val2).Interior.Color = RGB(231, 227, 249)
                    divCount = divCount + val2
                ElseIf divCount > ur2 Then
                    ur2 = ur2 + (divCount - ur2)
                End If
                ur = divCount

                ' Attendance is shown only when assessmentCount is 1. getStudentAttendance is
                ' called with the admission number, and the first row of dtAttendance supplies
                ' working days, days present and the percentage, each through getTwoDecimals.
                If assessmentCount = 1 Then
                    getStudentAttendance(dtStudentPersonalDetails.Rows(i).Item("AdmissionNo"))
                    If dtAttendance.Rows.Count > 0 Then
                        ur = ur + 1
                        xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 2
                        ur = ur + 1
                        xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 14.25
                        xlWorkSheet2.Cells(ur, 3).Interior.Color = RGB(226, 107, 10)
                        strSpace = "177, 160, 199"
                        setCellValues(xlWorkSheet2, "D" & ur, "O" & ur, True, True, 11, False, "Attendance", False, strSpace)
                        ur = ur + 1
                        strSpace = "231, 227, 249"
                        xlWorkSheet2.Range("C" & ur, "O" & ur).Interior.Color = RGB(231, 227, 249)
                        setCellValues(xlWorkSheet2, "D" & ur, "F" & ur, True, False, 10, False, "Working Days : " & getTwoDecimals(dtAttendance.Rows(0).Item("MaxDays")), True, strSpace, True)
                        setCellValues(xlWorkSheet2, "G" & ur, "K" & ur, True, False, 10, False, "Days Present : " & getTwoDecimals(dtAttendance.Rows(0).Item("NoofDays")) & " (" & getTwoDecimals(dtAttendance.Rows(0).Item("AttPercentage")) & "%)", True, strSpace, True)
                    End If
                End If
                ' Grade Description heading. In mark-only mode its row is hidden, since that
                ' layout shows no grades.
                ur = ur + 1
                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 3
                ur = ur + 1
                xlWorkSheet2.Cells(ur, 3).Interior.Color = RGB(226, 107, 10)

                strSpace = "177, 160, 199"
                setCellValues(xlWorkSheet2, "D" & ur, "O" & ur, True, True, 11, False, "Grade Description", False, strSpace)
                If chkShowMarkOnly.Checked = True Then
                    xlWorkSheet2.Range("D" & ur, "O" & ur).EntireRow.Hidden = True
                End If
                ur = ur + 1

                ' The grade scale is joined into one line from dtGradeDetails in table order, for
                ' example "A : 91-100, B : 81-90", with no comma after the last entry. It fills
                ' three merged rows when the graph is shown and five when it is not. In mark-only
                ' mode it is hidden rather than removed.
                Dim strGradeDesc As String = ""

                If dtGradeDetails.Rows.Count > 0 Then
                    For j As Integer = 0 To dtGradeDetails.Rows.Count - 1
                        strGradeDesc = strGradeDesc + (dtGradeDetails.Rows(j).Item("GradeName") & " : " & dtGradeDetails.Rows(j).Item("MinPercentage") & "-" & dtGradeDetails.Rows(j).Item("MaxPercentage"))
                        If j <> dtGradeDetails.Rows.Count - 1 Then
                            strGradeDesc = strGradeDesc & ", "
                        End If
                    Next
                    strSpace = "231, 227, 249"
                    If chkGraph.Checked = True Then
                        setCellValues(xlWorkSheet2, "C" & ur, "O" & ur + 2, True, False, 10, True, strGradeDesc, True, strSpace)
                        xlWorkSheet2.Range("C" & ur, "O" & ur + 2).WrapText = True
                        If chkShowMarkOnly.Checked = True Then
                            xlWorkSheet2.Range("C" & ur, "O" & ur + 2).EntireRow.Hidden = True
                        End If
                    Else

                        If chkShowMarkOnly.Checked = False Then
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur + 4, True, False, 10, True, strGradeDesc, True, strSpace)
                            xlWorkSheet2.Range("C" & ur, "O" & ur + 4).WrapText = True
                        Else
                            xlWorkSheet2.Range("C" & ur, "O" & ur + 4).EntireRow.Hidden = True
                        End If

                    End If

                End If
                ' In both layouts, ur moves three rows past the first description row. When no
                ' graph is shown, the signature section adds two further rows.
                ur = ur + 2

                ur = ur + 1

                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 3
                ' Comparison Graph: one row is made the placeholder height in centimetres and the
                ' chart is placed at its top. The chart is a shape on the sheet, so logoCount is
                ' raised to keep the photo index rule true for later students on the same sheet.
                If chkGraph.Checked = True Then
                    ur = ur + 1
                    xlWorkSheet2.Cells(ur, 3).Interior.Color = RGB(226, 107, 10)
                    strSpace = "177, 160, 199"
                    setCellValues(xlWorkSheet2, "D" & ur, "O" & ur, True, True, 11, False, "Comparison Graph", False, strSpace)
                    ur = ur + 1

                    '31 JAN 2020 ..For adjusting Graph height
                    xlWorkSheet2.Cells(ur, 3).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))
                    logoCount = logoCount + 1

                    ' Chart source rows go on xlWorkSheet1 starting at cnt. A header row holds the
                    ' three series names in B to D, with column A left empty for categories. Then
                    ' comes one row per dtGraph entry with the short name, class average, class
                    ' top and student percentage.
                    Dim dc As Long = cnt

                    xlWorkSheet1.Cells(cnt, 2).Value = "Class Avg. %"
                    xlWorkSheet1.Cells(cnt, 3).Value = "Class Top %"
                    xlWorkSheet1.Cells(cnt, 4).Value = "Student %"

                    Dim dc2 As Long
                    For j As Integer = 0 To dtGraph.Rows.Count - 1
                        cnt = cnt + 1
                        xlWorkSheet1.Cells(cnt, 1).Value = dtGraph.Rows(j).Item("SubjectName")
                        xlWorkSheet1.Cells(cnt, 2).Value = dtGraph.Rows(j).Item("AvgPer")
                        xlWorkSheet1.Cells(cnt, 3).Value = dtGraph.Rows(j).Item("MaxPer")
                        xlWorkSheet1.Cells(cnt, 4).Value = dtGraph.Rows(j).Item("MarkInPer")
                    Next

                    ' Fewer than five subjects are padded with blank rows so the chart has six
                    ' category slots. For 2 subjects, patternCount is 1, the loop runs 1 to 4 and
                    ' adds 4 blanks, giving 6 rows. For 4 subjects it adds 2 blanks, again 6. Five
                    ' or more subjects are not padded.
                    Dim patternCount As Integer = dtGraph.Rows.Count - 1
                    If patternCount < 4 Then
                        For j As Integer = patternCount To 4
                            cnt = cnt + 1
                            xlWorkSheet1.Cells(cnt, 1).Value = ""
                            xlWorkSheet1.Cells(cnt, 2).Value = ""
                            xlWorkSheet1.Cells(cnt, 3).Value = ""
                            xlWorkSheet1.Cells(cnt, 4).Value = ""
                        Next
                    End If

                    ' dc2 is the last data row of this student's block, and cnt skips one blank
                    ' row. Each student's chart therefore reads only its own block, even when
                    ' students stack on one sheet.
                    dc2 = cnt
                    cnt = cnt + 1
                    ' Left, width and height come from centimetre text boxes, with left measured
                    ' from the sheet's left edge; top is the placeholder row's top.
                    Dim oChartObject1 As Excel.ChartObject = CType(xlWorkSheet2.ChartObjects, Excel.ChartObjects).Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), xlWorkSheet2.Cells(ur, 3).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                    Dim oChart1 As Excel.Chart = oChartObject1.Chart

                    Dim secRange As Excel.Range
                    secRange = xlWorkSheet1.Range("A" & dc, "D" & dc2)

                    oChart1.SetSourceData(secRange)
                    oChart1.ChartType = Excel.XlChartType.xlColumnClustered

                    ' The value axis is pinned to 0 through 100, so percentages are drawn on the
                    ' same scale for every student.
                    Dim objAxis As Excel.Axis = oChartObject1.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                    objAxis.MinimumScale = 0
                    objAxis.MaximumScale = 100

                    ' Pattern mode gives the three series the same dark colour with different
                    ' hatch patterns, so they can be told apart without colour.
                    If rdbPattern.Checked = True Then

                        oChart1.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                        oChart1.SeriesCollection(1).Interior.Pattern = Excel.XlPattern.xlPatternLightUp
                        oChart1.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                        oChart1.SeriesCollection(2).Interior.Pattern = Excel.XlPattern.xlPatternLightVertical
                        oChart1.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                        oChart1.SeriesCollection(3).Interior.Pattern = Excel.XlPattern.xlPatternSemiGray75
                    End If

                    pgBarAssessment.Value = 70
                    lblStudPer.Text = "70% of " & dtStudentPersonalDetails.Rows(i).Item("Name")
                End If

                ' Remarks block, shown when showRemarks is set. The text row is 2 cm tall unless
                ' txtRemarksHeight gives another height. Text comes from TrialRemarks for this
                ' admission number, but only when chkRemarks is ticked; otherwise an empty lilac
                ' box is drawn.
                If showRemarks Then
                    ur = ur + 1
                    xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 3
                    ur = ur + 1
                    xlWorkSheet2.Cells(ur, 3).Interior.Color = RGB(226, 107, 10)

                    strSpace = " 177, 160, 199"
                    setCellValues(xlWorkSheet2, "D" & ur, "O" & ur, True, True, 11, False, "Remarks", False, strSpace)

                    ur = ur + 1

                    strSpace = "231, 227, 249"
                    If txtRemarksHeight.Text = "" Then
                        xlWorkSheet2.Range("C" & ur, "O" & ur).RowHeight = appXL.CentimetersToPoints(2)
                    Else
                        xlWorkSheet2.Range("C" & ur, "O" & ur).RowHeight = appXL.CentimetersToPoints(txtRemarksHeight.Text)
                    End If

                    If chkRemarks.Checked = True Then
                        Dim drRemark() As DataRow = dtRemarks.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo"))
                        If drRemark.Length > 0 Then

                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, False, 10, False, drRemark(0).Item("TrialRemarks"), False, strSpace)
                        Else
                            setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, False, 10, False, "", False, strSpace)
                        End If
                    Else
                        setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, False, 10, False, "", False, strSpace)
                    End If
                End If

                ur = ur + 1
                xlWorkSheet2.Rows(ur, Type.Missing).RowHeight = 3

                ur = ur + 1

                pgBarAssessment.Value = 80
                lblStudPer.Text = "80% of " & dtStudentPersonalDetails.Rows(i).Item("Name")

                xlWorkSheet2.Cells(ur, 3).Interior.Color = RGB(226, 107, 10)

                strSpace = "177, 160, 199"
                setCellValues(xlWorkSheet2, "D" & ur, "O" & ur, True, True, 11, False, "Signature of", False, strSpace)

                ' Without a graph, two extra rows are skipped below the heading.
                If chkGraph.Checked = False Then
                    ur = ur + 2
                End If

                ' Signature images are 100 by 30 points: the principal's at column M and the class
                ' teacher's at column D, two rows below the heading. Both branches advance ur by
                ' four in total, so the labels land on the same row with or without images.
                If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
                    ur = ur + 2

                    If chkPrinciSignature.Checked = True Then
                        xlWorkSheet2.Shapes.AddPicture(signaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, _
                                                          xlWorkSheet2.Cells(ur, 13).Left, xlWorkSheet2.Cells(ur, 13).Top, _
                                                           100, 30)
                        logoCount = logoCount + 1
                    End If
                    If chkClassTeacherSignature.Checked = True Then
                        xlWorkSheet2.Shapes.AddPicture(classTeacherSignaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, _
                                                              xlWorkSheet2.Cells(ur, 4).Left, xlWorkSheet2.Cells(ur, 4).Top, _
                                                               100, 30)
                        logoCount = logoCount + 1
                    End If

                    ur = ur + 2
                Else
                    ur = ur + 4
                End If

                ' Labels under the signature space: Class Teacher, Parent, and the configured
                ' headoftheInstitution text.
                strSpace = " 255, 255, 255"
                setCellValues(xlWorkSheet2, "D" & ur, "F" & ur, True, True, 10, False, "Class Teacher", False, strSpace)
                setCellValues(xlWorkSheet2, "K" & ur, "K" & ur, True, True, 10, False, "Parent", False, strSpace)
                setCellValues(xlWorkSheet2, "M" & ur, "N" & ur, True, True, 10, False, headoftheInstitution, False, strSpace)

                ur = ur + 3
                xlWorkSheet2.Range("C" & ur, "O" & ur).Interior.Color = RGB(231, 227, 249)

                ' showdate is compared as the text True. The date uses the current culture's short
                ' date format.
                If showdate = "True" Then
                    With xlWorkSheet2.Range("D" & ur, "G" & ur)
                        .Merge()
                        .Value = "Date : " & DateTime.Now.ToShortDateString()
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    End With
                End If

                ' Footer: a dark band row, then a small right-aligned credit line.
                ur = ur + 2
                strSpace = " 100, 76, 128"
                setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, False, 10, True, "", True, strSpace)
                ur = ur + 1
                pgBarAssessment.Value = 90
                lblStudPer.Text = "90% of " & dtStudentPersonalDetails.Rows(i).Item("Name")
                strSpace = "255, 255, 255"
                setCellValues(xlWorkSheet2, "C" & ur, "O" & ur, True, False, 8, False, "Example EduSoft", False, strSpace)
                xlWorkSheet2.Range("C" & ur, "O" & ur).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ur = ur + 1
                ' Side borders are painted in columns A and Q from the header band row down to
                ' this bottom row, with the bottom border across A to Q, closing the frame around
                ' the card.
                xlWorkSheet2.Range("A" & rCntStart, "A" & ur).Interior.Color = RGB(204, 192, 218)
                xlWorkSheet2.Range("Q" & rCntStart, "Q" & ur).Interior.Color = RGB(204, 192, 218)
                xlWorkSheet2.Range("A" & ur, "Q" & ur).Interior.Color = RGB(204, 192, 218)

                ' dtGraph is emptied so the next student's chart holds only that student's
                ' subjects.
                dtGraph.Rows.Clear()

                ur = ur + 1

                ' A page break before the next free row puts each card on its own printed page.
                ' This matters when E or P mode stacks all students on one sheet.
                xlWorkSheet2.HPageBreaks.Add(Before:=xlWorkSheet2.Range("A" & ur, Type.Missing))

                ' Per-student export: page setup is applied to this card, with the zoom percentage
                ' taken from trackBar.
                If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
                    With xlWorkSheet2.PageSetup
                        .RightMargin = 0
                        .LeftMargin = 0.5
                        .TopMargin = 0.75
                        .BottomMargin = 0.75
                        .CenterHorizontally = True
                        .CenterVertically = True
                        .PaperSize = Excel.XlPaperSize.xlPaperA4
                        .PrintGridlines = False
                        .Zoom = trackBar.Value
                    End With

                    xlWorkSheet2.Cells(1, 1).Select()

                    Dim arrList As New List(Of String)

                    ' Only the first sheet is hidden. It is the chart data sheet, because it was
                    ' inserted before all others, so the card sheet stays visible for the export.
                    For Each wSheet As Object In appXL.Sheets
                        wbXl.Worksheets(wSheet.Name).Visible = False
                        Exit For
                    Next

                    '31 May 2019
                    Dim qaFixedFormatType As Excel.XlFixedFormatType = Excel.XlFixedFormatType.xlTypePDF
                    Dim qixedFormatQuality As Excel.XlFixedFormatQuality = Excel.XlFixedFormatQuality.xlQualityStandard
                    Dim booLOpenAfterPublish As Boolean = False
                    Dim booLIncludeDocProperties As Boolean = True
                    Dim booLIgnorePrintAreas As Boolean = True
                    Dim objFromPage As Object = Type.Missing
                    Dim objToPage As Object = Type.Missing

                    ' Any earlier Temp_ file for this admission number is deleted before SaveAs
                    ' writes the workbook under that name. The saved copy is then opened again and
                    ' used for the export.
                    If Dir(strPdf & "\Temp_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".xls") <> "" Then
                        Kill(strPdf & "\Temp_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".xls")
                    End If

                    xlWorkSheet2.SaveAs(strPdf & "\Temp_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".xls")
                    wbXl = appXL.Workbooks.Open(strPdf & "\Temp_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".xls", False, False)

                    ' uploadStatus is reset for each student; only U mode assigns it, from the
                    ' upload result.
                    uploadStatus = 0

                    If str = "U" Or str = "eSSOnline" Then

                        If str = "U" Then

                            ' U mode names the PDF AssessmentReportCard_ plus the admission
                            ' number. Excel objects are released before uploadFilestoAmazonS3
                            ' sends the file with a key built from the admission number.
                            If Dir(tempLoc & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".pdf") <> "" Then
                                Kill(tempLoc & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".pdf")
                            End If

                            wbXl.ExportAsFixedFormat(qaFixedFormatType, tempLoc & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".pdf", qixedFormatQuality, _
                                                       booLIncludeDocProperties, booLIgnorePrintAreas, objFromPage, objToPage, booLOpenAfterPublish)

                            'Aug 5 2020
                            clearExcelObjects(appXL, wbXl, xlWorkSheet2, xlWorkSheet1, miss)

                            uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Assessment Report Card", tempLoc & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".pdf", dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & "_AssessmentReportCard")

                        End If
                        If str = "eSSOnline" Then

                            ' eSSOnline runs saveReportCardDetails for this admission number
                            ' first. The PDF then goes to tempLoc plus the shared strFileName;
                            ' tempLoc already ends with a backslash, so no separator is added.
                            saveReportCardDetails(dtStudentPersonalDetails.Rows(i).Item("AdmissionNo"))
                            If Dir(tempLoc & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".pdf") <> "" Then
                                Kill(tempLoc & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNo") & ".pdf")
                            End If

                            wbXl.ExportAsFixedFormat(qaFixedFormatType, tempLoc & strFileName & ".pdf", qixedFormatQuality, _
                                                        booLIncludeDocProperties, booLIgnorePrintAreas, objFromPage, objToPage, booLOpenAfterPublish)

                            'Aug 5 2020
                            clearExcelObjects(appXL, wbXl, xlWorkSheet2, xlWorkSheet1, miss)

                        End If
                    Else

                        ' Pdf mode names the file after the student name and the displayed
                        ' admission number, replacing any existing file with that name.
                        If Dir(tempLoc & "\" & dtStudentPersonalDetails.Rows(i).Item("Name") & "_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNoActual") & ".pdf") <> "" Then
                            Kill(tempLoc & "\" & dtStudentPersonalDetails.Rows(i).Item("Name") & "_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNoActual") & ".pdf")
                        End If

                        wbXl.ExportAsFixedFormat(qaFixedFormatType, tempLoc & "\" & dtStudentPersonalDetails.Rows(i).Item("Name") & "_" & dtStudentPersonalDetails.Rows(i).Item("AdmissionNoActual") & ".pdf", qixedFormatQuality, _
                                                       booLIncludeDocProperties, booLIgnorePrintAreas, objFromPage, objToPage, booLOpenAfterPublish)
                        'May 29 2019
                        clearExcelObjects(appXL, wbXl, xlWorkSheet2, xlWorkSheet1, miss)

                    End If
                End If

                ' c counts only students for whom a card was produced, so the status reads, for
                ' example, "Pdf Creation of 3 Student Completed among 40 Students".
                pgBarAssessment.Value = 100
                lblStudPer.Text = "100% of " & dtStudentPersonalDetails.Rows(i).Item("Name")
                lblStudCount.Visible = True
                lblStudCount.Text = "Pdf Creation of " & c & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"
                c = c + 1
            End If

            Windows.Forms.Application.DoEvents()
        Next

        ' After all cards are built, eSSOnline mode calls generate_Json_ReportCard.
        If str = "eSSOnline" Then
            lblStudPer.Visible = True
            lblStudPer.Text = "Uploading Reportcards in progress.."
            generate_Json_ReportCard()
        End If

        ' E and P modes: page setup is applied once, after the loop, to the shared sheet holding
        ' every card.
        If str <> "U" And str <> "Pdf" And str <> "eSSOnline" Then
            With xlWorkSheet2.PageSetup
                .RightMargin = 0
                .LeftMargin = 0.5
                .TopMargin = 0.75
                .BottomMargin = 0.75
                .CenterHorizontally = True
                .CenterVertically = True
                .PaperSize = Excel.XlPaperSize.xlPaperA4
                .PrintGridlines = False
                .Zoom = trackBar.Value
            End With
            xlWorkSheet2.Cells(1, 1).Select()
        End If

        ' E mode saves the combined workbook to the file chosen in saveFileDlg.
        If str = "E" Then
            wbXl.SaveAs(saveFileDlg.FileName)
        End If

        ' Excel is made visible for the preview and hidden again once PrintPreview returns.
        If str = "P" Then
            appXL.Visible = True
            wbXl.PrintPreview(True)
            'Aug 5 2020
            appXL.Visible = False
        End If

        ' In E and P modes the combined workbook is released only here; per-student modes already
        ' released each workbook after its export.
        If str <> "U" And str <> "Pdf" And str <> "eSSOnline" Then
            clearExcelObjects(appXL, wbXl, xlWorkSheet2, xlWorkSheet1, miss)
        End If

    End Sub
End Class
