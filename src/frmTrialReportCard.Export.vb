' Builds one Excel report card for each student who has marks. It either gathers all the cards on
' one worksheet, to be saved or print-previewed, or turns each card into its own PDF. A card is
' laid out top-down with three row cursors: i for the header and the lower sections, j1 for the
' student details on the left, and j2 for the subject table on the right. The lower of the two
' column ends becomes the start of the lower sections. Per-subject percentages collected in
' dtGraph feed a column chart whose data sits on a second worksheet. The mode string str decides
' when Excel objects are created, saved, exported and released.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the cards for every row of dtStudentPersonalDetails. In modes "U", "Pdf" and
    ''' "eSSOnline" each student gets a fresh Excel workbook, which is exported to PDF inside the
    ''' loop. In mode "E" the shared workbook is saved to the chosen file name, and in mode "P" it
    ''' is opened in print preview. Any other value only builds the sheet and then releases it.
    ''' Layout choices come from many form controls and form-level tables, and progress is shown
    ''' through pgBarAssessment and lblStudPer.
    ''' </summary>
    Private Sub export(ByVal str As String)
        Dim currentCulture As System.Globalization.CultureInfo
        ' i is the row cursor for the header and for the sections below the subject table. It
        ' starts at 1. Outside the per-student PDF modes it is never reset, so each card is laid
        ' out below the previous one on the same sheet.
        Dim i As Long = 1
        ' J is the student loop counter, written as j in the loop below because Visual Basic
        ' ignores case. K is the first header row, from which the logos are positioned. i1 is the
        ' first row of the current card, kept so the side borders can be drawn at the end.
        Dim J As Long
        Dim K As Long
        Dim i1 As Long
        ' j1 walks down the student details in columns C to H, and j2 walks down the subject table
        ' in columns J to O. They start near the same row and are merged back into i once both
        ' columns are complete.
        Dim j1, j2 As Integer
        ' i2 is the next free row on the chart-data sheet shtXL1. i4 counts the cards that were
        ' finished, for the status label.
        Dim i2 As Long = 1
        Dim i4 As Long = 1
        ' shapeCount must equal the number of shapes on shtXL, because the auto-sized student
        ' photo is reached as Shapes(shapeCount) right after it is inserted. That is why every
        ' picture and chart added to the sheet raises it by one.
        Dim shapeCount As Integer = 0
        'For check condn
        Dim check As Decimal = 0
        ' maxMark is the single MaxMark shared by all course subjects. It is read only when
        ' dtCoursesWiseAss holds exactly one distinct MaxMark, and amarked records that case so
        ' the actual-mark total can be worked out.
        Dim maxMark As Integer = 0
        ' fullmark is the denominator and check the numerator of the TOTAL percentage. check holds
        ' converted marks in the converted mode and raw marks in the grade-only layout. Absent
        ' entries add 0 to it.
        Dim fullmark As Integer
        Dim percentage As Decimal
        Dim grade As String = ""
        Dim amarked As Boolean = False
        ' maxcourseMark sums the raw marks shown in the actual-mark table, skipping null marks. It
        ' is the numerator of the TOTAL percentage in that mode.
        Dim maxcourseMark As Decimal = 0
        Dim filepath As String = ""
        ' Missing.Value is passed wherever Excel's COM methods take optional arguments that are
        ' left out, here the export call and the release helper.
        Dim missing As Object = System.Reflection.Missing.Value
        ' appXL and wbXl are not locals but shared fields. In the PDF modes they are replaced
        ' again for every student, so each later call on them works on the current student's
        ' workbook.
        appXL = New Excel.Application
        wbXl = appXL.Workbooks.Add
        Dim shtsXL As Excel.Sheets = wbXl.Worksheets
        ' Adding before item 1 puts shtXL1 first, and adding before the new item 2 puts shtXL
        ' second. shtXL holds the visible card and shtXL1 holds the chart's source data. Being
        ' first is what makes shtXL1 the sheet hidden before a PDF export.
        Dim shtXL1 As Excel.Worksheet = shtsXL.Add(shtsXL.Item(1))
        Dim shtXL As Excel.Worksheet = shtsXL.Add(shtsXL.Item(2))
        Dim sPath As String = My.Application.Info.DirectoryPath  'get solution path
        Dim imgName As String
        ' The font is set for every cell of the card sheet. In the PDF modes it is set again on
        ' each new sheet, together with the same seventeen column widths that cover columns A to
        ' Q.
        shtXL.Cells.Font.Name = "Cambria"
        'set column width
        xlSetColumnWidth(shtXL, 1, {1, 0.42, 1.86, 0.08, 1.14, 13.57, 4.57, 2.14, 0.42, 1.86, 17.86, 9.43, 0.09, 9.57, 6.57, 0.42, 1})
        ' pdfPath is the folder the PDFs are written to. It stays empty in the shared-sheet modes.
        Dim pdfPath As String = ""
        ' In the per-student modes, the workbook created above is released at once, because each
        ' student gets a new Excel instance inside the loop. The working folder for the temporary
        ' workbooks is then emptied by deleting and recreating it.
        If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
            clearExcelObjects(appXL, wbXl, shtXL, shtXL1, missing)
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\AssessmentReportCard\Excel") = False Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\AssessmentReportCard\Excel")
            Else
                ' DeleteAllContents removes every file left from an earlier run, so the temporary
                ' .xls files named by admission number are written into an empty folder.
                FileIO.FileSystem.DeleteDirectory("C:\SCPRN\AssessmentReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\AssessmentReportCard\Excel")
            End If
            filepath = "C:\SCPRN\AssessmentReportCard\Excel"
            If str = "U" Then
                ' The upload folder is cleared the same way. After the run it holds only this
                ' run's PDFs, each named by admission number.
                If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard") = False Then
                    FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard")
                Else
                    FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard")
                End If
                pdfPath = "C:\SCPRN\TOWEB\RALLEREL\uploadAssessmentReportcard"
            ElseIf str = "eSSOnline" Then
                ' The installation ID from getParams becomes part of the folder path. This path
                ' ends with a backslash, which is why the eSSOnline export below appends
                ' strFileName without adding one. CreateDirectory does nothing when the folder
                ' already exists, so earlier files here are kept.
                installationId = getParams("INSTALLATION-ID", conReg)
                pdfPath = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
                My.Computer.FileSystem.CreateDirectory(pdfPath)
            Else
                ' Only the folder of the chosen file name is kept, and each student's PDF gets its
                ' own name in it. The folder ends at the last "\" or "/" (Mono's dialog gives "/").
                pdfPath = saveFileDlg.FileName
                pdfPath = pdfPath.Remove(pdfPath.LastIndexOfAny({"\"c, "/"c}))
            End If
        End If
        ' Students without any row in dtStudentMarkDetails are skipped entirely: no card, no page
        ' break, and i4 does not advance. The status label still counts them in its total of
        ' students.
        For j = 0 To dtStudentPersonalDetails.Rows.Count - 1
            If dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo")).Length > 0 Then
                pgBarAssessment.Visible = True
                lblStudPer.Visible = True
                ' The photo path is the data folder plus "linkedFiles/" plus the admission number,
                ' with no extension added. It is used only when File.Exists finds a file there.
                studentPhotoPath = gDataPath & "linkedFiles/" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo")
                ' Progress for the current student is reported in steps of ten percent at fixed
                ' points of the layout, with the student's name in the label.
                pgBarAssessment.Value = 10
                lblStudPer.Text = "10% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
                    ' A new Excel instance and workbook per student keep each PDF to a single
                    ' card. The cursors and shapeCount return to their start values because the
                    ' new sheet is empty. i2 returns to 1 so the chart data starts at the top of
                    ' the new data sheet.
                    appXL = New Excel.Application
                    wbXl = appXL.Workbooks.Add
                    Dim shtsXL1 As Excel.Sheets = wbXl.Worksheets
                    shtXL1 = shtsXL1.Add(shtsXL1.Item(1))
                    shtXL = shtsXL1.Add(shtsXL1.Item(2))
                    imgName = ""
                    sPath = My.Application.Info.DirectoryPath  'get solution path
                    i = 1
                    K = 0
                    i1 = 0
                    j1 = 0
                    i2 = 1
                    shapeCount = 0
                    shtXL.Cells.Font.Name = "Cambria"
                    j2 = 1
                    xlSetColumnWidth(shtXL, 1, {1, 0.42, 1.86, 0.08, 1.14, 13.57, 4.57, 2.14, 0.42, 1.86, 17.86, 9.43, 0.09, 9.57, 6.57, 0.42, 1})
                End If
                ' The first row of every card is a 10-point strip filled across columns A to Q. i1
                ' keeps this row so the side borders can later be drawn from it down to the card's
                ' last row.
                shtXL.Rows(i).RowHeight = 10
                i1 = i
                shtXL.Range("A" & i & ":Q" & i).Interior.Color = RGB(204, 192, 218)
                i = i + 1
                shtXL.Rows(i).RowHeight = 10
                i = i + 1
                ' An empty height box becomes "0" so the numeric comparison below has something it
                ' can convert. A non-zero value, read in centimetres, becomes the height of the
                ' first header row.
                If txtLogoPlaceHolder.Text = "" Then
                    txtLogoPlaceHolder.Text = 0
                End If
                K = i
                ' With a header height given, the school name and address lines are merged across
                ' columns C to O. K stays on the first header row whatever lines are written, and
                ' both logos are placed relative to cell (K, 3).
                If txtLogoPlaceHolder.Text <> 0 Then
                    shtXL.Cells(i, 3).RowHeight = appXL.CentimetersToPoints(txtLogoPlaceHolder.Text)
                    imgName = "231, 227, 249"
                    ' There are three header layouts. Name only is merged over two rows at 18
                    ' points. Name plus address puts each non-empty address line on its own row at
                    ' 12 points. Address only writes just the address lines. With neither box
                    ' ticked the header row stays empty. i moves down one row per extra line, so
                    ' the next section follows the last line written.
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(shtXL, "C" & i, "O" & i + 1, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, imgName)
                        shtXL.Range("C" & i, "O" & i + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(shtXL, "C" & i, "O" & i, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, imgName)
                        If address1 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "O" & i, True, True, 12, True, address1, True, imgName)
                        End If
                        If address2 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "O" & i, True, True, 12, True, address2, True, imgName)
                        End If
                        If address3 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "O" & i, True, True, 12, True, address3, True, imgName)
                        End If
                        If address4 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "O" & i, True, True, 12, True, address4, True, imgName)
                        End If
                        shtXL.Range("C" & i, "O" & i + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        If address1 <> "" Then
                            setCellValues(shtXL, "C" & i, "O" & i, True, True, 12, True, address1, True, imgName)
                        End If
                        If address2 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "O" & i, True, True, 12, True, address2, True, imgName)
                        End If
                        If address3 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "O" & i, True, True, 12, True, address3, True, imgName)
                        End If
                        If address4 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "O" & i, True, True, 12, True, address4, True, imgName)
                        End If
                    End If
                    If chkLogo.Checked = True Then
                        ' AddPicture takes 0 for linking and -1 for saving with the document, so
                        ' the image is embedded. Its left and top are the anchor cell's position
                        ' plus the offsets typed in centimetres, and its width and height are also
                        ' converted from centimetres. Each picture raises shapeCount so later
                        ' shape indexes stay right.
                        shtXL.Shapes.AddPicture(schoolLogoPath, 0, -1, shtXL.Cells(K, 3).Left + appXL.CentimetersToPoints(txtLogoLeft.Text), shtXL.Cells(K, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(txtLogoWidth.Text), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                        shapeCount = shapeCount + 1
                    End If
                    If chkCBSELogo.Checked = True Then
                        shtXL.Shapes.AddPicture(CbscLogoPath, 0, -1, shtXL.Cells(K, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), shtXL.Cells(K, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                        shapeCount = shapeCount + 1
                    End If
                    ' Steps past the last header row so the title band starts below it.
                    i = i + 1
                Else
                    ' Uses the same three header layouts as above, but merged up to column P and
                    ' with the row height left as Excel sets it. The logos are still anchored at
                    ' cell (K, 3).
                    imgName = "231, 227, 249"
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(shtXL, "C" & i, "P" & i + 1, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, imgName)
                        shtXL.Range("C" & i, "O" & i + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(shtXL, "C" & i, "P" & i, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, imgName)
                        If address1 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "P" & i, True, True, 12, True, address1, True, imgName)
                        End If
                        If address2 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "P" & i, True, True, 12, True, address2, True, imgName)
                        End If
                        If address3 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "P" & i, True, True, 12, True, address3, True, imgName)
                        End If
                        If address4 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "P" & i, True, True, 12, True, address4, True, imgName)
                        End If
                        shtXL.Range("C" & i, "O" & i + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        If address1 <> "" Then
                            setCellValues(shtXL, "C" & i, "P" & i, True, True, 12, True, address1, True, imgName)
                        End If
                        If address2 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "P" & i, True, True, 12, True, address2, True, imgName)
                        End If
                        If address3 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "P" & i, True, True, 12, True, address3, True, imgName)
                        End If
                        If address4 <> "" Then
                            i = i + 1
                            setCellValues(shtXL, "C" & i, "P" & i, True, True, 12, True, address4, True, imgName)
                        End If
                    End If
                    shtXL.Range("C" & i, "O" & i + 1).Cells.WrapText = True
                    If chkLogo.Checked = True Then
                        shtXL.Shapes.AddPicture(schoolLogoPath, 0, -1, shtXL.Cells(K, 3).Left + appXL.CentimetersToPoints(txtLogoLeft.Text), shtXL.Cells(K, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(txtLogoWidth.Text), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                        shapeCount = shapeCount + 1
                    End If
                    If chkCBSELogo.Checked = True Then
                        shtXL.Shapes.AddPicture(CbscLogoPath, 0, -1, shtXL.Cells(K, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), shtXL.Cells(K, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                        shapeCount = shapeCount + 1
                    End If
                    i = i + 1
                End If
                pgBarAssessment.Value = 20
                lblStudPer.Text = "20% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                shtXL.Rows(i).RowHeight = 10
                i = i + 1
                ' The report title sits on a dark band in white 11-point text, 15 points high. The
                ' 3-point row after it separates the title from the section headings.
                imgName = "100, 76, 128"
                setCellValues(shtXL, "C" & i, "O" & i, True, True, 11, True, txtReportName.Text, False, imgName)
                With shtXL.Range("C" & i, "O" & i)
                    .Font.Color = RGB(255, 255, 255)
                    .RowHeight = 15
                End With
                i = i + 1
                shtXL.Rows(i).RowHeight = 3
                i = i + 1
                ' Each section heading pairs a small orange cell, in column C or column J, with a
                ' shaded title merged beside it. The left heading opens the student details and
                ' the right heading opens the subject table. Both blocks start on the row after
                ' the 4.5-point spacer.
                shtXL.Rows(i).RowHeight = 16.5
                shtXL.Cells(i, 3).Interior.Color = RGB(226, 107, 10)
                imgName = "177, 160, 199"
                setCellValues(shtXL, "D" & i, "H" & i, True, True, 11, False, "Student Details", False, imgName)
                shtXL.Cells(i, 10).Interior.Color = RGB(226, 107, 10)
                imgName = "177, 160, 199"
                setCellValues(shtXL, "K" & i, "O" & i, True, True, 11, False, "Scholastic Area", False, imgName)
                i = i + 1
                shtXL.Rows(i).RowHeight = 4.5
                ' startRow remembers the first details row, so the shaded background boxes below
                ' can be sized from it.
                j1 = i + 1
                Dim startRow As Integer = j1
                If chkStudentPhoto.Checked = True Then
                    ' The photo is skipped without any message when no file exists at the path. In
                    ' the manual mode it is placed with the typed left, top, width and height, all
                    ' in centimetres, offset from column D of the first details row.
                    If System.IO.File.Exists(studentPhotoPath) Then
                        If rdbManualHW.Checked = True Then
                            shtXL.Shapes.AddPicture(studentPhotoPath, 0, -1, shtXL.Cells(j1, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), shtXL.Cells(j1, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                            shapeCount = shapeCount + 1
                        Else
                            ' Here shapeCount is raised before the insert, because the new picture
                            ' becomes the last shape and is reached by that index. The aspect
                            ' ratio is locked (-1 is true) so that setting only the height or only
                            ' the width scales the other side with it.
                            shapeCount = shapeCount + 1
                            ' The anchor cell is selected first because Pictures.Insert places the
                            ' picture at the current selection. The column comes from
                            ' studPhotoColNo.
                            shtXL.Cells(j1, studPhotoColNo).Select()
                            shtXL.Pictures.Insert(studentPhotoPath).Select()
                            shtXL.Shapes(shapeCount).LockAspectRatio = -1
                            If rdbStudentPhotoHeight.Checked = True Then
                                shtXL.Shapes(shapeCount).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            Else
                                shtXL.Shapes(shapeCount).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            End If
                        End If
                    End If
                End If
                ' Seven rows are left for the photo before the name row, whether or not a photo
                ' was drawn. The card layout is therefore the same for every student.
                j1 = j1 + 7
                imgName = " 231, 227, 249"
                setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, True, dtStudentPersonalDetails.Rows(j).Item("Name"), False, imgName)
                ' With rank or percentile rank on, one more row is used. The values come from
                ' dtRank by admission number, course-wise or division-wise depending on
                ' rdbCourseWiseRank, and appear as text such as "Rank : 3/40" with studentCount as
                ' the divisor. A null rank writes an empty row. A missing dtRank row leaves the
                ' row unwritten.
                If chkShowRank.Checked = True Or chkPercentileRank.Checked = True Then
                    j1 = j1 + 1
                    shtXL.Rows(j1).RowHeight = 15
                    Dim foundRows As DataRow() = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo"))
                    If foundRows.Length > 0 Then
                        If rdbCourseWiseRank.Checked = True Then
                            If Not IsDBNull(foundRows(0).Item("CourseRank")) Then
                                If chkPercentileRank.Checked = True And chkShowRank.Checked = True Then
                                    setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, False, "Rank : " & foundRows(0).Item("CourseRank") & "/" & studentCount & " , Percentile Rank : " & foundRows(0).Item("CoursePercRank"), True, imgName)
                                ElseIf chkShowRank.Checked = True And chkPercentileRank.Checked = False Then
                                    setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, True, "Rank : " & foundRows(0).Item("CourseRank") & "/" & studentCount, True, imgName)
                                ElseIf chkPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                    setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, True, "Percentile Rank : " & foundRows(0).Item("CoursePercRank"), True, imgName)
                                End If
                            Else
                                setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, True, "", True, imgName)
                            End If
                        Else
                            If Not IsDBNull(foundRows(0).Item("DivisionRank")) Then
                                If chkPercentileRank.Checked = True And chkShowRank.Checked = True Then
                                    setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, False, "Rank : " & foundRows(0).Item("DivisionRank") & "/" & studentCount & " , Percentile Rank : " & foundRows(0).Item("DivisionPercRank"), True, imgName)
                                ElseIf chkShowRank.Checked = True And chkPercentileRank.Checked = False Then
                                    setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, True, "Rank : " & foundRows(0).Item("DivisionRank") & "/" & studentCount, True, imgName)
                                ElseIf chkPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                    setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, True, "Percentile Rank : " & foundRows(0).Item("DivisionPercRank"), True, imgName)
                                End If
                            Else
                                setCellValues(shtXL, "C" & j1, "H" & j1, True, True, 10, True, "", True, imgName)
                            End If
                        End If
                    End If
                End If
                ' Each detail line is a label merged over C:D, a colon in column E, and the value
                ' left-aligned from column F, on a 15-point row.
                j1 = j1 + 1
                shtXL.Rows(j1).RowHeight = 15
                shtXL.Range("C" & j1, "D" & j1).Merge()
                shtXL.Cells(j1, 3).Value = "Adm.No."
                shtXL.Cells(j1, 5).Value = ":"
                shtXL.Cells(j1, 6).Value = dtStudentPersonalDetails.Rows(j).Item("AdmissionNoActual")
                shtXL.Cells(j1, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                j1 = j1 + 1
                shtXL.Rows(j1).RowHeight = 15
                shtXL.Range("C" & j1, "D" & j1).Merge()
                shtXL.Cells(j1, 3).Value = "Class"
                shtXL.Cells(j1, 5).Value = ":"
                shtXL.Cells(j1, 6).Value = dtStudentPersonalDetails.Rows(j).Item("Class")
                shtXL.Cells(j1, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                j1 = j1 + 1
                shtXL.Rows(j1).RowHeight = 15
                shtXL.Range("C" & j1, "D" & j1).Merge()
                shtXL.Cells(j1, 3).Value = "Class No."
                shtXL.Cells(j1, 5).Value = ":"
                shtXL.Cells(j1, 6).Value = IIf(IsDBNull(dtStudentPersonalDetails.Rows(j).Item("ClassNo")), "", dtStudentPersonalDetails.Rows(j).Item("ClassNo"))
                shtXL.Cells(j1, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                j1 = j1 + 1
                shtXL.Rows(j1).RowHeight = 15
                shtXL.Range("C" & j1, "D" & j1).Merge()
                shtXL.Cells(j1, 3).Value = "D.O.B."
                shtXL.Cells(j1, 4).Font.Size = 10
                shtXL.Cells(j1, 5).Value = ":"
                ' The date format is applied before the value is written, so the date of birth
                ' shows as day/month/year.
                shtXL.Range("F" & j1, "G" & j1).NumberFormat = "dd/mm/yyyy ;@"
                setCellValues(shtXL, "F" & j1, "G" & j1, True, False, 10, False, dtStudentPersonalDetails.Rows(j).Item("DOB"), , imgName)
                shtXL.Cells(j1, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                j1 = j1 + 1
                shtXL.Rows(j1).RowHeight = 15
                shtXL.Range("C" & j1, "D" & j1).Merge()
                ' A fixed en-US culture makes the casing below independent of the machine's
                ' regional settings.
                currentCulture = New Globalization.CultureInfo(("en-US"))
                Dim str1 As String
                ' The relation decides the label for GName: "Father", "Mother", or "Guardian" for
                ' any other value. The comparison is done on the upper-cased text, so its case
                ' does not matter.
                If (dtStudentPersonalDetails.Rows(j).Item("Relation").ToUpper = "FATHER") Then
                    str1 = "Father"
                ElseIf (dtStudentPersonalDetails.Rows(j).Item("Relation").ToUpper = "MOTHER") Then
                    str1 = "Mother"
                Else

                    str1 = "Guardian"
                End If

                shtXL.Cells(j1, 3).Value = str1
                shtXL.Cells(j1, 5).Value = ":"
                ' Names are lowered before ToTitleCase because ToTitleCase leaves words written
                ' wholly in capitals unchanged. "SAMPLE NAME" only becomes "Sample Name" after
                ' lowering. The merged F:H cell does not wrap, so long names stay on one line.
                shtXL.Cells(j1, 6).Value = currentCulture.TextInfo.ToTitleCase(currentCulture.TextInfo.ToLower(dtStudentPersonalDetails.Rows(j).Item("GName")))
                shtXL.Range("F" & j1, "H" & j1).Merge()
                shtXL.Range("F" & j1 & ":" & "H" & j1).WrapText = False
                ' When the guardian is the father, the mother's name follows on the next row, and
                ' the reverse applies for a mother. A guardian gets no extra row. A null name
                ' prints as an empty cell.
                If str1 = "Father" Then
                    j1 = j1 + 1
                    shtXL.Rows(j1).RowHeight = 15
                    shtXL.Range("C" & j1, "D" & j1).Merge()
                    shtXL.Cells(j1, 3).Value = "Mother"
                    shtXL.Cells(j1, 5).Value = ":"
                    If IsDBNull(dtStudentPersonalDetails.Rows(j).Item("MotherName")) Then
                        shtXL.Cells(j1, 6).Value = ""
                    Else
                        shtXL.Cells(j1, 6).Value = currentCulture.TextInfo.ToTitleCase(currentCulture.TextInfo.ToLower(dtStudentPersonalDetails.Rows(j).Item("MotherName")))
                    End If
                    shtXL.Range("F" & j1, "H" & j1).Merge()
                    shtXL.Range("F" & j1 & ":" & "H" & j1).WrapText = False
                End If

                If str1 = "Mother" Then
                    j1 = j1 + 1
                    shtXL.Rows(j1).RowHeight = 15
                    shtXL.Range("C" & j1, "D" & j1).Merge()
                    shtXL.Cells(j1, 3).Value = "Father"
                    shtXL.Cells(j1, 5).Value = ":"
                    If IsDBNull(dtStudentPersonalDetails.Rows(j).Item("FatherName")) Then
                        shtXL.Cells(j1, 6).Value = ""
                    Else
                        shtXL.Cells(j1, 6).Value = currentCulture.TextInfo.ToTitleCase(currentCulture.TextInfo.ToLower(dtStudentPersonalDetails.Rows(j).Item("FatherName")))
                    End If
                    shtXL.Range("F" & j1, "H" & j1).Merge()
                    shtXL.Range("F" & j1 & ":" & "H" & j1).WrapText = False
                End If
                ' The left shaded box is 13 rows from startRow when an extra parent row exists and
                ' 12 rows otherwise. The right box behind the subject table gets one row more when
                ' rank or percentile rank is on.
                If str1 = "Father" Or str1 = "Mother" Then
                    shtXL.Range("C" & startRow, "H" & startRow + 13).Interior.Color = RGB(231, 227, 249)
                    If chkShowRank.Checked = True Or chkPercentileRank.Checked = True Then
                        shtXL.Range("J" & startRow, "O" & startRow + 14).Interior.Color = RGB(231, 227, 249)
                    Else
                        shtXL.Range("J" & startRow, "O" & startRow + 13).Interior.Color = RGB(231, 227, 249)
                    End If
                Else
                    shtXL.Range("C" & startRow, "H" & startRow + 12).Interior.Color = RGB(231, 227, 249)
                    If chkShowRank.Checked = True Or chkPercentileRank.Checked = True Then
                        shtXL.Range("J" & startRow, "O" & startRow + 13).Interior.Color = RGB(231, 227, 249)
                    Else
                        shtXL.Range("J" & startRow, "O" & startRow + 12).Interior.Color = RGB(231, 227, 249)
                    End If
                End If
                ' The last details row is shaded again across C to H, in case it lies below the
                ' fixed-size box drawn above.
                shtXL.Cells(j1, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                shtXL.Range("C" & j1, "H" & j1).Interior.Color = RGB(231, 227, 249)
                pgBarAssessment.Value = 30
                lblStudPer.Text = "30% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                'For calculating Total Mark, Mark in Percentage, Grade
                fullmark = 0
                ' Totals are reset for each student, because the same variables serve every card.
                check = 0
                percentage = 0
                grade = ""
                amarked = False
                maxcourseMark = 0
                Dim dtCheck As New DataTable
                ' ToTable(True, "MaxMark") yields the distinct MaxMark values. Only when there is
                ' exactly one can the total be worked out as subject count times that mark;
                ' otherwise amarked stays False and the actual-mark total row stays blank.
                dtCheck = dtCoursesWiseAss.DefaultView.ToTable(True, "MaxMark")
                If dtCheck.Rows.Count = 1 Then
                    maxMark = dtCheck.Rows(0).Item("MaxMark")
                    amarked = True
                End If
                Dim foundRows2 As DataRow()
                ' The full table puts SUBJECT over two header rows in J:K, and the assessment name
                ' over L:O. Below come Max. Marks, then either Marks, % and Grade in columns M, N
                ' and O, or one merged Marks cell over M:O when only marks are shown.
                If chkShowOnlyGrade.Checked = False Then
                    j2 = i + 1
                    imgName = "204, 192, 218"
                    setCellValues(shtXL, "J" & j2, "K" & j2 + 1, True, True, 10, False, "SUBJECT", False, imgName)
                    setCellValues(shtXL, "L" & j2, "O" & j2, True, True, 10, True, txtAssessment.Text, False, imgName)
                    j2 = j2 + 1
                    setCellValues(shtXL, "L" & j2, "L" & j2, False, True, 10, True, "Max. Marks", False, imgName)
                    If chkShowMarkOnly.Checked = False Then
                        setCellValues(shtXL, "M" & j2, "M" & j2, False, True, 10, True, "Marks", False, imgName)
                        setCellValues(shtXL, "N" & j2, "N" & j2, False, True, 10, True, "%", False, imgName)
                        setCellValues(shtXL, "O" & j2, "O" & j2, False, True, 10, True, "Grade", False, imgName)
                    Else
                        setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 10, True, "Marks", False, imgName)
                    End If
                    j2 = j2 + 1
                    Dim actualMark As Decimal
                    actualMark = 0
                    ' Writes one row per promoted subject, shaded on even indexes and white on odd
                    ' ones. The subject name comes from the student's option row when there is
                    ' one, else from the subject list. The same choice selects the dtGraphValues
                    ' lookup: by course subject and subject id, or by subject name.
                    For Intj As Integer = 0 To dtPromotedSubject.Rows.Count - 1 Step 1
                        If Intj Mod 2 = 0 Then
                            imgName = "231, 227, 249"
                            shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(231, 227, 249)
                        Else
                            imgName = "255, 255, 255"
                            shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(255, 255, 255)
                        End If
                        Dim foundRows1 As DataRow() = dtStudentOptionDetails.Select("CourseSubjectId=" & dtPromotedSubject.Rows(Intj).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo"))
                        If foundRows1.Length > 0 Then
                            setCellValues(shtXL, "J" & j2, "K" & j2, True, False, 11, False, foundRows1(0).Item("SubjectName"), False, imgName)
                            foundRows2 = dtGraphValues.Select("CourseSubjectId=" & strSQL(foundRows1(0).Item("CourseSubjectId")) & " And SubjectId=" & strSQL(foundRows1(0).Item("SubjectId")))
                        Else
                            setCellValues(shtXL, "J" & j2, "K" & j2, True, False, 11, False, dtPromotedSubject.Rows(Intj).Item("SubjectName"), False, imgName)
                            foundRows2 = dtGraphValues.Select("SubjectName=" & strSQL(dtPromotedSubject.Rows(Intj).Item("SubjectName")))
                        End If
                        Dim foundRows As DataRow() = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & " and " & "CourseSubjectId=" & dtPromotedSubject.Rows(Intj).Item("CourseSubjectId"))
                        ' Every subject adds a dtGraph row holding the short name, the class top
                        ' and average percentages and the student's percentage, whether or not
                        ' marks exist. Missing values are stored as "" rather than zero.
                        dtGraph.Rows.Add()
                        Dim cur As Integer = dtGraph.Rows.Count - 1
                        If foundRows2.Length > 0 Then
                            dtGraph.Rows(cur).Item("SubjectName") = foundRows2(0).Item("ShortName")
                            dtGraph.Rows(cur).Item("MaxPer") = foundRows2(0).Item("MaxOfMarkInPer")
                            dtGraph.Rows(cur).Item("AvgPer") = foundRows2(0).Item("AvgOfMarkInPer")
                        Else
                            If foundRows1.Length > 0 Then
                                dtGraph.Rows(cur).Item("SubjectName") = foundRows1(0).Item("ShortName")
                            Else
                                dtGraph.Rows(cur).Item("SubjectName") = dtPromotedSubject.Rows(Intj).Item("ShortName")
                            End If
                            dtGraph.Rows(cur).Item("MaxPer") = ""
                            dtGraph.Rows(cur).Item("AvgPer") = ""
                        End If
                        ' In the converted mode every subject's maximum is the converted value, so
                        ' the Max column repeats it on each row.
                        If rdbConvertedTo.Checked = True Then
                            setCellValues(shtXL, "L" & j2, "L" & j2, False, False, 11, True, lblConvertedVal.Text, False, imgName)
                        End If
                        ' All mark rows for the subject are written to the same cells, so the last
                        ' one is what shows, while every row adds to the totals.
                        If foundRows.Length > 0 Then
                            For ik As Integer = 0 To foundRows.Length - 1
                                dtGraph.Rows(cur).Item("MarkInPer") = foundRows(ik).Item("MarkInPer")
                                If rdbConvertedTo.Checked = True Then
                                    ' An absent entry shows abValue in the mark and percent cells,
                                    ' or in the merged M:O cell when only marks are shown, and
                                    ' adds nothing to check.
                                    If foundRows(ik).Item("Attendance") = "A" Then
                                        check = check + 0
                                        If chkShowMarkOnly.Checked = False Then
                                            setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, abValue, False, imgName)
                                            setCellValues(shtXL, "N" & j2, "N" & j2, False, False, 11, True, abValue, False, imgName)
                                        Else
                                            setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, abValue, False, imgName)
                                        End If

                                    Else
                                        ' The mark is rescaled to the converted maximum: Mark 18
                                        ' of MaxMark 25, converted to 100, gives 72, and the
                                        ' percent is 72 / 100 × 100 = 72. The percent is rounded
                                        ' with ourRound from the unrounded mark. Only then is the
                                        ' mark cut with twoDecimal for display and summing.
                                        actualMark = Val(foundRows(ik).Item("Mark")) / Val(foundRows(ik).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                        Dim ConvertedPercent As Decimal = ourRound((actualMark / Val(lblConvertedVal.Text) * 100))
                                        actualMark = twoDecimal(actualMark)
                                        If chkShowMarkOnly.Checked = False Then
                                            setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, actualMark, False, imgName)
                                            setCellValues(shtXL, "N" & j2, "N" & j2, False, False, 11, True, ConvertedPercent, False, imgName)
                                        Else
                                            setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, actualMark, False, imgName)
                                        End If
                                        check = check + actualMark
                                    End If
                                Else
                                    ' In the actual-mark mode an absent entry takes its maximum
                                    ' from the mark row. A present entry takes it from the first
                                    ' dtCoursesWiseAss row for the course subject, so such a row
                                    ' has to exist.
                                    If foundRows(ik).Item("Attendance") = "A" Then
                                        setCellValues(shtXL, "L" & j2, "L" & j2, False, False, 11, True, foundRows(ik).Item("MaxMark"), False, imgName)
                                        If chkShowMarkOnly.Checked = False Then
                                            setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, abValue, False, imgName)
                                            setCellValues(shtXL, "N" & j2, "N" & j2, False, False, 11, True, abValue, False, imgName)
                                        Else
                                            setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, abValue, False, imgName)
                                        End If
                                    Else
                                        Dim courseRow As DataRow() = dtCoursesWiseAss.Select("CourseSubjectId=" & dtPromotedSubject.Rows(Intj).Item("CourseSubjectId"))
                                        setCellValues(shtXL, "L" & j2, "L" & j2, False, False, 11, True, courseRow(0).Item("MaxMark"), False, imgName)
                                        If chkShowMarkOnly.Checked = False Then
                                            ' Only non-null marks are shown and added to
                                            ' maxcourseMark. A null mark leaves the cell empty and
                                            ' adds nothing.
                                            If Not IsDBNull(foundRows(ik).Item("Mark")) Then
                                                setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, foundRows(ik).Item("Mark"), False, imgName)
                                                maxcourseMark = maxcourseMark + foundRows(ik).Item("Mark")
                                            Else
                                                setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, "", False, imgName)
                                            End If
                                        ElseIf Not IsDBNull(foundRows(ik).Item("Mark")) Then
                                            setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, foundRows(ik).Item("Mark"), False, imgName)
                                            maxcourseMark = maxcourseMark + foundRows(ik).Item("Mark")
                                        Else
                                            setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, "", False, imgName)
                                        End If
                                        ' The percent column shows the stored MarkInPer rounded
                                        ' with ourRound, or 0 when it is null.
                                        If chkShowMarkOnly.Checked = False Then
                                            Dim mark As Decimal
                                            If Not IsDBNull(foundRows(ik).Item("MarkInPer")) Then
                                                mark = ourRound(foundRows(ik).Item("MarkInPer"))
                                            Else
                                                mark = 0
                                            End If
                                            setCellValues(shtXL, "N" & j2, "N" & j2, False, False, 11, True, mark, False, imgName)
                                        End If
                                    End If
                                End If
                                ' The grade column shows abValue for an absence, and otherwise
                                ' GradeName or an empty cell when that is null.
                                If chkShowMarkOnly.Checked = False Then
                                    If foundRows(ik).Item("Attendance") = "A" Then
                                        setCellValues(shtXL, "O" & j2, "O" & j2, False, False, 11, True, abValue, False, imgName)
                                    Else
                                        If Not IsDBNull(foundRows(ik).Item("GradeName")) Then
                                            setCellValues(shtXL, "O" & j2, "O" & j2, False, False, 11, True, foundRows(ik).Item("GradeName"), False, imgName)
                                        Else
                                            setCellValues(shtXL, "O" & j2, "O" & j2, False, False, 11, True, "", False, imgName)
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            ' With no mark rows, the subject still gets its maximum in the
                            ' actual-mark mode, and its chart value is left empty.
                            If rdbActualMark.Checked = True Then
                                Dim FoundRow1 As DataRow() = dtCoursesWiseAss.Select("CourseSubjectId=" & dtPromotedSubject.Rows(Intj).Item("CourseSubjectId"))
                                If FoundRow1.Length > 0 Then
                                    setCellValues(shtXL, "L" & j2, "L" & j2, False, False, 11, True, FoundRow1(0).Item("MaxMark"), False, imgName)
                                End If
                            End If
                            dtGraph.Rows(cur).Item("MarkInPer") = ""
                        End If
                        j2 = j2 + 1
                    Next
                    'For Total
                    imgName = "204, 192, 218"
                    ' The converted TOTAL uses subjects × converted value as the full mark,
                    ' absences included. Five subjects at 100 give 500, and a check of 360 gives
                    ' 72 percent. The shown percent is rounded, while getGrade receives the
                    ' unrounded 72. A zero full mark writes an empty TOTAL row instead.
                    If chkShowTotal.Checked = True Then
                        If rdbConvertedTo.Checked = True Then
                            fullmark = dtPromotedSubject.Rows.Count * Val(lblConvertedVal.Text)
                            If fullmark <> 0 Then
                                percentage = (check / fullmark) * 100
                                Dim percent As Decimal = ourRound(percentage)
                                check = twoDecimal(check)
                                setCellValues(shtXL, "J" & j2, "K" & j2, True, True, 11, False, "TOTAL", False, imgName)
                                setCellValues(shtXL, "L" & j2, "L" & j2, False, True, 11, True, fullmark, False, imgName)
                                If chkShowMarkOnly.Checked = False Then
                                    setCellValues(shtXL, "M" & j2, "M" & j2, False, True, 11, True, check, False, imgName)
                                    setCellValues(shtXL, "N" & j2, "N" & j2, False, True, 11, True, percent, False, imgName)
                                    grade = getGrade(percentage)
                                    setCellValues(shtXL, "O" & j2, "O" & j2, False, True, 11, True, grade, False, imgName)
                                Else
                                    setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 11, True, check, False, imgName)
                                End If
                            Else
                                setCellValues(shtXL, "J" & j2, "K" & j2, True, True, 11, False, "TOTAL", False, imgName)
                                setCellValues(shtXL, "L" & j2, "L" & j2, False, True, 11, True, "", False, imgName)
                                If chkShowMarkOnly.Checked = False Then
                                    setCellValues(shtXL, "M" & j2, "M" & j2, False, True, 11, True, "", False, imgName)
                                    setCellValues(shtXL, "N" & j2, "N" & j2, False, True, 11, True, "", False, imgName)
                                    setCellValues(shtXL, "O" & j2, "O" & j2, False, True, 11, True, "", False, imgName)
                                Else
                                    setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 11, True, "", False, imgName)
                                End If
                            End If
                        Else
                            ' The actual-mark TOTAL needs the single shared maximum. Six subjects
                            ' of 50 give 300, and a maxcourseMark of 240 gives 80 percent, whose
                            ' grade comes from getGrade. Without a shared maximum only the label
                            ' cells are merged, and L to O are just shaded.
                            If amarked = True Then
                                fullmark = dtPromotedSubject.Rows.Count * maxMark
                                If fullmark <> 0 Then
                                    percentage = (maxcourseMark / fullmark) * 100
                                    Dim per As Decimal = ourRound(percentage)
                                    check = twoDecimal(check)
                                    setCellValues(shtXL, "J" & j2, "K" & j2, True, True, 11, False, "TOTAL", False, imgName)
                                    setCellValues(shtXL, "L" & j2, "L" & j2, False, True, 11, True, fullmark, False, imgName)
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(shtXL, "M" & j2, "M" & j2, False, True, 11, True, maxcourseMark, False, imgName)
                                        setCellValues(shtXL, "N" & j2, "N" & j2, False, True, 11, True, per, False, imgName)
                                        grade = getGrade(percentage)
                                        setCellValues(shtXL, "O" & j2, "O" & j2, False, True, 11, True, grade, False, imgName)
                                    Else
                                        setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 11, True, maxcourseMark, False, imgName)
                                    End If
                                Else
                                    setCellValues(shtXL, "J" & j2, "K" & j2, True, True, 11, False, "TOTAL", False, imgName)
                                    setCellValues(shtXL, "L" & j2, "L" & j2, False, True, 11, True, "", False, imgName)
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(shtXL, "M" & j2, "M" & j2, False, True, 11, True, "", False, imgName)
                                        setCellValues(shtXL, "N" & j2, "N" & j2, False, True, 11, True, "", False, imgName)
                                        setCellValues(shtXL, "O" & j2, "O" & j2, False, True, 11, True, "", False, imgName)
                                    Else
                                        setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 11, True, "", False, imgName)
                                    End If
                                End If
                            Else
                                setCellValues(shtXL, "J" & j2, "K" & j2, True, True, 11, True, "", False, imgName)
                                shtXL.Range("L" & j2, "O" & j2).Interior.Color = RGB(204, 192, 218)
                            End If
                        End If
                    End If

                    pgBarAssessment.Value = 40
                    lblStudPer.Text = "40% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                    ' Additional subjects follow the TOTAL row under their own heading and are
                    ' laid out like the main table. Because they come after it, nothing they add
                    ' to check can change the totals already written.
                    If dtNotPromotedSubject.Rows.Count > 0 Then
                        j2 = j2 + 1
                        shtXL.Cells(j2, 10).Interior.Color = RGB(226, 107, 10)
                        imgName = "177, 160, 199"
                        setCellValues(shtXL, "K" & j2, "O" & j2, True, True, 10, False, "Addl.Subjects", False, imgName)
                        j2 = j2 + 1
                        For Intj As Integer = 0 To dtNotPromotedSubject.Rows.Count - 1 Step 1
                            If Intj Mod 2 = 0 Then
                                imgName = "231, 227, 249"
                                shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(231, 227, 249)
                            Else
                                imgName = "255, 255, 255"
                                shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(255, 255, 255)
                            End If
                            Dim foundRows1 As DataRow() = dtStudentOptionDetails.Select("CourseSubjectId=" & dtNotPromotedSubject.Rows(Intj).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo"))
                            If foundRows1.Length > 0 Then
                                setCellValues(shtXL, "J" & j2, "K" & j2, True, False, 11, False, foundRows1(0).Item("SubjectName"), False, imgName)
                            Else
                                setCellValues(shtXL, "J" & j2, "K" & j2, True, False, 11, False, dtNotPromotedSubject.Rows(Intj).Item("SubjectName"), False, imgName)
                            End If
                            Dim foundRows As DataRow() = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & " and " & "CourseSubjectId=" & dtNotPromotedSubject.Rows(Intj).Item("CourseSubjectId"))
                            If rdbConvertedTo.Checked = True Then
                                setCellValues(shtXL, "L" & j2, "L" & j2, False, False, 11, True, lblConvertedVal.Text, False, imgName)
                            End If
                            If foundRows.Length > 0 Then
                                For ik As Integer = 0 To foundRows.Length - 1
                                    If rdbConvertedTo.Checked = True Then
                                        If foundRows(ik).Item("Attendance") = "A" Then
                                            check = check + 0
                                            If chkShowMarkOnly.Checked = False Then
                                                setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, abValue, False, imgName)
                                                setCellValues(shtXL, "N" & j2, "N" & j2, False, False, 11, True, abValue, False, imgName)
                                            Else
                                                setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, abValue, False, imgName)
                                            End If
                                        Else
                                            actualMark = Val(foundRows(ik).Item("Mark")) / Val(foundRows(ik).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                            If chkShowMarkOnly.Checked = False Then
                                                Dim ConvertedPercent As Decimal = ourRound((actualMark / Val(lblConvertedVal.Text) * 100))
                                                actualMark = twoDecimal(actualMark)
                                                setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, actualMark, False, imgName)
                                                setCellValues(shtXL, "N" & j2, "N" & j2, False, False, 11, True, ConvertedPercent, False, imgName)
                                                check = check + actualMark
                                            Else
                                                actualMark = twoDecimal(actualMark)
                                                setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, actualMark, False, imgName)
                                            End If
                                        End If
                                    Else
                                        ' For an absence, the maximum cell is left empty here,
                                        ' unlike in the main table.
                                        If foundRows(ik).Item("Attendance") = "A" Then
                                            setCellValues(shtXL, "L" & j2, "L" & j2, False, False, 11, True, "", False, imgName)
                                            If chkShowMarkOnly.Checked = False Then
                                                setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, abValue, False, imgName)
                                                setCellValues(shtXL, "N" & j2, "N" & j2, False, False, 11, True, abValue, False, imgName)
                                            Else
                                                setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, abValue, False, imgName)
                                            End If
                                        Else
                                            setCellValues(shtXL, "L" & j2, "L" & j2, False, False, 11, True, foundRows(ik).Item("MaxMark"), False, imgName)
                                            If chkShowMarkOnly.Checked = False Then
                                                If Not IsDBNull(foundRows(ik).Item("Mark")) Then
                                                    setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, foundRows(ik).Item("Mark"), False, imgName)
                                                Else
                                                    setCellValues(shtXL, "M" & j2, "M" & j2, False, False, 11, True, "", False, imgName)
                                                End If
                                                Dim mark As Decimal
                                                If Not IsDBNull(foundRows(ik).Item("MarkInPer")) Then
                                                    mark = ourRound(foundRows(ik).Item("MarkInPer"))
                                                Else
                                                    mark = 0
                                                End If
                                                setCellValues(shtXL, "N" & j2, "N" & j2, False, False, 11, True, mark, False, imgName)
                                            Else
                                                setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, foundRows(ik).Item("Mark"), False, imgName)
                                            End If
                                        End If
                                    End If
                                    If chkShowMarkOnly.Checked = False Then
                                        If foundRows(ik).Item("Attendance") = "A" Then
                                            setCellValues(shtXL, "O" & j2, "O" & j2, False, False, 11, True, abValue, False, imgName)
                                        Else
                                            If Not IsDBNull(foundRows(ik).Item("GradeName")) Then
                                                setCellValues(shtXL, "O" & j2, "O" & j2, False, False, 11, True, foundRows(ik).Item("GradeName"), False, imgName)
                                            Else
                                                setCellValues(shtXL, "O" & j2, "O" & j2, False, False, 11, True, "", False, imgName)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            j2 = j2 + 1
                        Next
                    End If
                Else
                    ' The grade-only layout has SUBJECT spanning J:L and one merged Grade column
                    ' over M:O. Its rows start white on even indexes, the reverse of the full
                    ' table. Marks are not shown, but check and fullmark are still summed for the
                    ' TOTAL grade.
                    j2 = i + 1
                    imgName = "204, 192, 218"
                    setCellValues(shtXL, "J" & j2, "L" & j2 + 1, True, True, 10, False, "SUBJECT", False, imgName)
                    setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 10, True, txtAssessment.Text, False, imgName)
                    j2 = j2 + 1
                    setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 10, True, "Grade", False, imgName)
                    j2 = j2 + 1
                    Dim actualMark As Decimal
                    actualMark = 0
                    For Intj As Integer = 0 To dtPromotedSubject.Rows.Count - 1 Step 1
                        If Intj Mod 2 = 0 Then
                            imgName = "255, 255, 255"
                            shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(255, 255, 255)
                        Else
                            imgName = "231, 227, 249"
                            shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(231, 227, 249)
                        End If
                        Dim foundRows1 As DataRow() = dtStudentOptionDetails.Select("CourseSubjectId=" & dtPromotedSubject.Rows(Intj).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo"))
                        If foundRows1.Length > 0 Then
                            setCellValues(shtXL, "J" & j2, "L" & j2, True, False, 11, False, foundRows1(0).Item("SubjectName"), False, imgName)
                            foundRows2 = dtGraphValues.Select("SubjectName=" & strSQL(foundRows1(0).Item("SubjectName")))
                        Else
                            setCellValues(shtXL, "J" & j2, "L" & j2, True, False, 11, False, dtPromotedSubject.Rows(Intj).Item("SubjectName"), False, imgName)
                            foundRows2 = dtGraphValues.Select("SubjectName=" & strSQL(dtPromotedSubject.Rows(Intj).Item("SubjectName")))
                        End If
                        Dim foundRows As DataRow() = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & " and " & "CourseSubjectId=" & dtPromotedSubject.Rows(Intj).Item("CourseSubjectId"))
                        dtGraph.Rows.Add()
                        Dim cur As Integer = dtGraph.Rows.Count - 1
                        If foundRows2.Length > 0 Then
                            dtGraph.Rows(cur).Item("SubjectName") = foundRows2(0).Item("ShortName")
                            dtGraph.Rows(cur).Item("MaxPer") = foundRows2(0).Item("MaxOfMarkInPer")
                            dtGraph.Rows(cur).Item("AvgPer") = foundRows2(0).Item("AvgOfMarkInPer")
                        Else
                            If foundRows1.Length > 0 Then
                                dtGraph.Rows(cur).Item("SubjectName") = foundRows1(0).Item("ShortName")
                            Else
                                dtGraph.Rows(cur).Item("SubjectName") = dtPromotedSubject.Rows(Intj).Item("ShortName")
                            End If
                            dtGraph.Rows(cur).Item("MaxPer") = ""
                            dtGraph.Rows(cur).Item("AvgPer") = ""
                        End If
                        If foundRows.Length > 0 Then
                            For ik As Integer = 0 To foundRows.Length - 1
                                dtGraph.Rows(cur).Item("MarkInPer") = foundRows(ik).Item("MarkInPer")
                                ' In the converted mode, fullmark grows by the converted value for
                                ' each mark row, absences included, and check grows by the
                                ' rescaled mark. Four rows at 100 with converted marks summing to
                                ' 300 give getGrade 75 percent. In the other mode, check sums the
                                ' raw marks through Val.
                                If rdbConvertedTo.Checked = True Then
                                    fullmark = fullmark + lblConvertedVal.Text
                                    If foundRows(ik).Item("Attendance") = "A" Then
                                        check = check + 0
                                    Else
                                        actualMark = Val(foundRows(ik).Item("Mark")) / Val(foundRows(ik).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                        Dim ConvertedPercent As Decimal = ourRound((actualMark / Val(lblConvertedVal.Text) * 100))
                                        check = check + actualMark
                                    End If
                                Else
                                    If foundRows(ik).Item("Attendance") = "A" Then
                                        check = check + 0
                                    Else
                                        actualMark = Val(foundRows(ik).Item("Mark"))
                                        check = check + actualMark
                                    End If
                                End If
                                ' The grade cell is merged over M:O. It shows abValue for an
                                ' absence, and GradeName or empty text otherwise.
                                If foundRows(ik).Item("Attendance") = "A" Then
                                    setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, abValue, False, imgName)
                                Else
                                    If Not IsDBNull(foundRows(ik).Item("GradeName")) Then
                                        setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, foundRows(ik).Item("GradeName"), False, imgName)
                                    Else
                                        setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, "", False, imgName)
                                    End If
                                End If
                            Next
                        Else
                            dtGraph.Rows(cur).Item("MarkInPer") = ""
                        End If
                        j2 = j2 + 1
                    Next
                    'For Total
                    imgName = "204, 192, 218"
                    ' Only a grade is written in this TOTAL row. In the converted mode a zero
                    ' fullmark gives an empty grade. The actual-mark case again needs amarked: 4
                    ' subjects × 50 = 200, and a check of 150 passes 75 to getGrade.
                    If chkShowTotal.Checked = True Then
                        If rdbConvertedTo.Checked = True Then
                            If fullmark <> 0 Then
                                percentage = (check / fullmark) * 100
                                Dim percent As Decimal = ourRound(percentage)
                                grade = getGrade(percentage)
                            Else
                                grade = ""
                            End If
                            setCellValues(shtXL, "J" & j2, "L" & j2, True, True, 11, False, "TOTAL", False, imgName)
                            setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 11, True, grade, False, imgName)
                        Else
                            If amarked = True Then
                                fullmark = dtPromotedSubject.Rows.Count * maxMark
                                If fullmark <> 0 Then
                                    percentage = (check / fullmark) * 100
                                    Dim per As Decimal = ourRound(percentage)
                                    grade = getGrade(percentage)
                                    setCellValues(shtXL, "J" & j2, "L" & j2, True, True, 11, False, "TOTAL", False, imgName)
                                    setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 11, True, grade, False, imgName)
                                Else
                                    setCellValues(shtXL, "J" & j2, "L" & j2, True, True, 11, False, "TOTAL", False, imgName)
                                    setCellValues(shtXL, "M" & j2, "O" & j2, True, True, 11, True, "", False, imgName)
                                End If
                            Else
                                setCellValues(shtXL, "J" & j2, "O" & j2, True, True, 11, True, "", False, imgName)
                                shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(204, 192, 218)
                            End If
                        End If
                    End If

                    pgBarAssessment.Value = 40
                    lblStudPer.Text = "40% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                    ' Additional subjects in the grade-only layout. In the converted mode they
                    ' still add to fullmark and check, after the TOTAL grade has been written. A
                    ' subject with no mark rows gets an empty merged grade cell.
                    If dtNotPromotedSubject.Rows.Count > 0 Then
                        j2 = j2 + 1
                        shtXL.Cells(j2, 10).Interior.Color = RGB(226, 107, 10)
                        imgName = "177, 160, 199"
                        setCellValues(shtXL, "K" & j2, "O" & j2, True, True, 10, False, "Additional Subjects", False, imgName)
                        j2 = j2 + 1
                        For Intj As Integer = 0 To dtNotPromotedSubject.Rows.Count - 1 Step 1
                            If Intj Mod 2 = 0 Then
                                imgName = "231, 227, 249"
                                shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(255, 255, 255)
                            Else
                                imgName = "255, 255, 255"
                                shtXL.Range("J" & j2, "O" & j2).Interior.Color = RGB(231, 227, 249)
                            End If
                            Dim foundRows1 As DataRow() = dtStudentOptionDetails.Select("CourseSubjectId=" & dtNotPromotedSubject.Rows(Intj).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo"))
                            If foundRows1.Length > 0 Then
                                setCellValues(shtXL, "J" & j2, "L" & j2, True, False, 11, False, foundRows1(0).Item("SubjectName"), False, imgName)
                            Else
                                setCellValues(shtXL, "J" & j2, "L" & j2, True, False, 11, False, dtNotPromotedSubject.Rows(Intj).Item("SubjectName"), False, imgName)
                            End If
                            Dim foundRows As DataRow() = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & " and " & "CourseSubjectId=" & dtNotPromotedSubject.Rows(Intj).Item("CourseSubjectId"))
                            If foundRows.Length > 0 Then
                                For ik As Integer = 0 To foundRows.Length - 1
                                    If rdbConvertedTo.Checked = True Then
                                        fullmark = fullmark + lblConvertedVal.Text
                                        If foundRows(ik).Item("Attendance") = "A" Then
                                            check = check + 0
                                        Else
                                            actualMark = Val(foundRows(ik).Item("Mark")) / Val(foundRows(ik).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                            Dim ConvertedPercent As Decimal = ourRound((actualMark / Val(lblConvertedVal.Text) * 100))
                                            check = check + actualMark
                                        End If
                                    End If
                                    If foundRows(ik).Item("Attendance") = "A" Then
                                        setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, abValue, False, imgName)
                                    Else
                                        If Not IsDBNull(foundRows(ik).Item("GradeName")) Then
                                            setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, foundRows(ik).Item("GradeName"), False, imgName)
                                        Else
                                            setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, "", False, imgName)
                                        End If
                                    End If
                                Next
                            Else
                                setCellValues(shtXL, "M" & j2, "O" & j2, True, False, 11, True, "", False, imgName)
                            End If
                            j2 = j2 + 1
                        Next
                    End If
                End If
                pgBarAssessment.Value = 50
                lblStudPer.Text = "50% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                ' The two columns usually end at different rows, and the lower end wins. If the
                ' table ends at row 34 and the details at row 30, C30:H34 is shaded so the left
                ' box reaches the table's end, and j1 becomes 34. When the details end lower, j1
                ' already marks the end. i then continues from there.
                If j2 > j1 Then
                    Dim incrValue As Integer = j2 - j1
                    shtXL.Range("C" & j1, "H" & j1 + incrValue).Interior.Color = RGB(231, 227, 249)
                    j1 = j1 + incrValue
                Else
                    If j1 > j2 Then
                        Dim diff As Long
                        diff = j1 - j2
                        j2 = j2 + diff
                    End If
                End If
                i = j1
                ' Attendance appears only when there is a single assessment. getStudentAttendance
                ' is called for this admission number, and dtAttendance is read after the call.
                ' Its first row gives working days, days present and the percentage, each passed
                ' through getTwoDecimals.
                If assessmentCount = 1 Then
                    getStudentAttendance(dtStudentPersonalDetails.Rows(j).Item("AdmissionNo"))
                    If dtAttendance.Rows.Count > 0 Then
                        i = i + 1
                        shtXL.Rows(i).RowHeight = 2
                        i = i + 1
                        shtXL.Rows(i).RowHeight = 14.25
                        shtXL.Cells(i, 3).Interior.Color = RGB(226, 107, 10)
                        imgName = "177, 160, 199"
                        setCellValues(shtXL, "D" & i, "O" & i, True, True, 11, False, "Attendance", False, imgName)
                        i = i + 1
                        imgName = "231, 227, 249"
                        shtXL.Range("C" & i, "O" & i).Interior.Color = RGB(231, 227, 249)
                        setCellValues(shtXL, "D" & i, "F" & i, True, False, 10, False, "Working Days : " & getTwoDecimals(Convert.ToDecimal(dtAttendance.Rows(0).Item("MaxDays"))), True, imgName, True)
                        setCellValues(shtXL, "G" & i, "K" & i, True, False, 10, False, "Days Present : " & getTwoDecimals(Convert.ToDecimal(dtAttendance.Rows(0).Item("NoofDays"))) & " (" & getTwoDecimals(Convert.ToDecimal(dtAttendance.Rows(0).Item("AttPercentage"))) & "%)", True, imgName, True)
                    End If
                End If
                ' Adds the Grade Description heading. When only marks are shown, the heading and
                ' the description rows are hidden rather than skipped, so the rows after them stay
                ' where they are.
                i = i + 1
                shtXL.Rows(i).RowHeight = 3
                i = i + 1
                shtXL.Cells(i, 3).Interior.Color = RGB(226, 107, 10)
                imgName = "177, 160, 199"
                setCellValues(shtXL, "D" & i, "O" & i, True, True, 11, False, "Grade Description", False, imgName)
                If chkShowMarkOnly.Checked = True Then
                    shtXL.Range("D" & i, "O" & i).EntireRow.Hidden = True
                End If
                i = i + 1
                Dim gradeStr As String = ""
                ' The grade list is one comma-separated text such as "A : 90-100, B : 75-89",
                ' built from each grade's name and its minimum and maximum percentage. It is
                ' merged over five rows, or three when a graph follows. With no grade rows nothing
                ' is written and i does not move.
                If dtGradeDetails.Rows.Count > 0 Then
                    For Intj As Integer = 0 To dtGradeDetails.Rows.Count - 1 Step 1
                        gradeStr += dtGradeDetails.Rows(Intj).Item("GradeName") & " : " & dtGradeDetails.Rows(Intj).Item("MinPercentage") & "-" & dtGradeDetails.Rows(Intj).Item("MaxPercentage")
                        If Intj <> dtGradeDetails.Rows.Count - 1 Then
                            gradeStr = gradeStr & ", "
                        End If
                    Next
                    imgName = "231, 227, 249"
                    If chkGraph.Checked = False Then
                        setCellValues(shtXL, "C" & i, "O" & i + 4, True, False, 10, True, gradeStr, True, imgName)
                        shtXL.Range("C" & i, "O" & i + 4).WrapText = True
                        If chkShowMarkOnly.Checked = True Then
                            shtXL.Range("C" & i, "O" & i + 4).EntireRow.Hidden = True
                        End If
                        i = i + 4
                    Else
                        setCellValues(shtXL, "C" & i, "O" & i + 2, True, False, 10, True, gradeStr, True, imgName)
                        shtXL.Range("C" & i, "O" & i + 2).WrapText = True
                        If chkShowMarkOnly.Checked = True Then
                            shtXL.Range("C" & i, "O" & i + 2).EntireRow.Hidden = True
                        End If
                        i = i + 2
                    End If
                End If
                ' For the comparison graph, the row under its heading gets the placeholder height
                ' in centimetres, which reserves the room. The chart is drawn from that row's top.
                If chkGraph.Checked = True Then

                    i = i + 1
                    shtXL.Rows(i).RowHeight = 3
                    i = i + 1
                    shtXL.Cells(i, 3).Interior.Color = RGB(226, 107, 10)
                    imgName = "177, 160, 199"
                    setCellValues(shtXL, "D" & i, "O" & i, True, True, 11, False, "Comparison Graph", False, imgName)
                    i = i + 1
                    shtXL.Cells(i, 3).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))

                    shapeCount = shapeCount + 1
                    ' The chart's source block on shtXL1 starts at row j3 with a header row. The
                    ' header's first cell stays empty and its other cells name the three series.
                    ' Each dtGraph row then adds the subject's name, the class average, the class
                    ' top and the student's percentage.
                    Dim j3 As Long = i2
                    shtXL1.Cells(i2, 2).Value = "Class Avg. %"
                    shtXL1.Cells(i2, 3).Value = "Class Top %"
                    shtXL1.Cells(i2, 4).Value = "Student %"
                    Dim Intk As Long
                    For Intk = 0 To dtGraph.Rows.Count - 1
                        i2 = i2 + 1
                        shtXL1.Cells(i2, 1).Value = dtGraph.Rows(Intk).Item("SubjectName")
                        shtXL1.Cells(i2, 2).Value = dtGraph.Rows(Intk).Item("AvgPer")
                        shtXL1.Cells(i2, 3).Value = dtGraph.Rows(Intk).Item("MaxPer")
                        shtXL1.Cells(i2, 4).Value = dtGraph.Rows(Intk).Item("MarkInPer")
                    Next
                    ' Fewer than five subjects are padded with blank rows, so the block then holds
                    ' six data rows. Three subjects give a loop over indexes 2 to 4, which adds
                    ' three blank rows.
                    If dtGraph.Rows.Count - 1 < 4 Then
                        For Intj As Integer = dtGraph.Rows.Count - 1 To 4
                            i2 = i2 + 1
                            shtXL1.Cells(i2, 1).Value = ""
                            shtXL1.Cells(i2, 2).Value = ""
                            shtXL1.Cells(i2, 3).Value = ""
                            shtXL1.Cells(i2, 4).Value = ""
                        Next
                    End If
                    ' j4 is the block's last row. i2 moves one row past it, so on the shared sheet
                    ' the next card's block starts right below this one.
                    Dim j4 As Long = i2
                    i2 = i2 + 1
                    ' The chart's left edge is absolute, measured from the sheet's left edge in
                    ' centimetres. Its top is the reserved row's top, and its width and height
                    ' also come in centimetres.
                    Dim chrt As Excel.ChartObject = shtXL.ChartObjects.Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), shtXL.Cells(i, 3).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                    Dim chtChrt As Excel.Chart = chrt.Chart
                    Dim cRange As Excel.Range = shtXL1.Range("A" & j3, "D" & j4)
                    chtChrt.SetSourceData(cRange)
                    chtChrt.ChartType = Excel.XlChartType.xlColumnClustered
                    ' The value axis is fixed at 0 to 100 because every plotted value is a
                    ' percentage.
                    Dim majorTimeUnitsYaxis As Excel.Axis = chrt.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                    majorTimeUnitsYaxis.MinimumScale = 0
                    majorTimeUnitsYaxis.MaximumScale = 100
                    ' The pattern option gives all three series the same brown with different fill
                    ' patterns (14, 12 and 10). The indexes assume the series follow the value
                    ' columns B to D in order.
                    If rdbPattern.Checked = True Then
                        chtChrt.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                        chtChrt.SeriesCollection(1).Interior.Pattern = 14
                        chtChrt.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                        chtChrt.SeriesCollection(2).Interior.Pattern = 12
                        chtChrt.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                        chtChrt.SeriesCollection(3).Interior.Pattern = 10
                    End If
                    pgBarAssessment.Value = 60
                    lblStudPer.Text = "60% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                End If
                ' The remarks row is as high as txtRemarksHeight in centimetres, or 2 cm when the
                ' box is empty. Its text is the first TrialRemarks row for the student when
                ' chkRemarks is on, and empty otherwise.
                If showRemarks = True Then
                    i = i + 1
                    shtXL.Rows(i).RowHeight = 3
                    i = i + 1
                    shtXL.Cells(i, 3).Interior.Color = RGB(226, 107, 10)
                    imgName = " 177, 160, 199"
                    setCellValues(shtXL, "D" & i, "O" & i, True, True, 11, False, "Remarks", False, imgName)
                    i = i + 1
                    imgName = "231, 227, 249"
                    If txtRemarksHeight.Text = "" Then
                        shtXL.Range("C" & i, "O" & i).RowHeight = appXL.CentimetersToPoints(2)
                    Else
                        shtXL.Range("C" & i, "O" & i).RowHeight = appXL.CentimetersToPoints(txtRemarksHeight.Text)
                    End If
                    If chkRemarks.Checked = True Then
                        Dim foundRows As DataRow() = dtRemarks.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo"))
                        If foundRows.Length > 0 Then
                            setCellValues(shtXL, "C" & i, "O" & i, True, False, 10, False, foundRows(0)("TrialRemarks"), False, imgName)
                        Else
                            setCellValues(shtXL, "C" & i, "O" & i, True, False, 10, False, "", False, imgName)
                        End If
                    Else
                        setCellValues(shtXL, "C" & i, "O" & i, True, False, 10, False, "", False, imgName)
                    End If
                End If
                pgBarAssessment.Value = 70
                lblStudPer.Text = "70% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                i = i + 1
                shtXL.Rows(i).RowHeight = 3
                i = i + 1
                shtXL.Cells(i, 3).Interior.Color = RGB(226, 107, 10)
                imgName = "177, 160, 199"
                ' Adds the signature heading. Without a graph two more rows are skipped. With
                ' signature images, the images sit two rows further down and the labels two rows
                ' below them. Without images, the labels come four rows down.
                setCellValues(shtXL, "D" & i, "O" & i, True, True, 11, False, "Signature of", False, imgName)
                If chkGraph.Checked = False Then
                    i = i + 2
                End If

                If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
                    i = i + 2
                    If chkPrinciSignature.Checked = True Then
                        ' Signature images are fixed at 100 by 30 points. The principal's image is
                        ' placed at column M and the class teacher's at column D, both on the same
                        ' row.
                        shtXL.Shapes.AddPicture(signaturePath, 0, -1, shtXL.Cells(i, 13).Left, shtXL.Cells(i, 13).Top, 100, 30)
                        shapeCount = shapeCount + 1
                    End If
                    If chkClassTeacherSignature.Checked = True Then
                        shtXL.Shapes.AddPicture(classTeacherSignaturePath, 0, -1, shtXL.Cells(i, 4).Left, shtXL.Cells(i, 4).Top, 100, 30)
                        shapeCount = shapeCount + 1
                    End If
                    i = i + 2
                Else
                    i = i + 4
                End If
                ' The labels line up under the images: Class Teacher in D:F, Parent in K, and the
                ' head-of-institution title in M:N.
                imgName = " 255, 255, 255"
                setCellValues(shtXL, "D" & i, "F" & i, True, True, 10, False, "Class Teacher", False, imgName)
                setCellValues(shtXL, "K" & i, "K" & i, True, True, 10, False, "Parent", False, imgName)
                setCellValues(shtXL, "M" & i, "N" & i, True, True, 10, False, headoftheInstitution, False, imgName)
                i = i + 3
                pgBarAssessment.Value = 80
                lblStudPer.Text = "80% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                shtXL.Range("C" & i, "O" & i).Interior.Color = RGB(231, 227, 249)
                ' showdate is compared as the text "True". The date uses the machine's short date
                ' format at the moment of export.
                If showdate = "True" Then
                    With shtXL.Range("D" & i, "G" & i)
                        .Merge()
                        .Value = "Date : " & Date.Now.ToShortDateString
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    End With
                End If
                i = i + 2
                ' A blank shaded band and a small, right-aligned footer line close the card.
                imgName = " 100, 76, 128"
                setCellValues(shtXL, "C" & i, "O" & i, True, False, 10, True, "", True, imgName)
                i = i + 1
                imgName = "255, 255, 255"
                setCellValues(shtXL, "C" & i, "O" & i, True, False, 8, False, "pririTix Solutions", False, imgName)
                shtXL.Range("C" & i, "O" & i).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                i = i + 1
                'To set Color and for page break
                shtXL.Range("A" & i1, "A" & i).Interior.Color = RGB(204, 192, 218)
                ' Columns A and Q are filled from the card's first row i1 down to i, and row i
                ' across A to Q, which closes the frame begun by the top strip.
                shtXL.Range("Q" & i1, "Q" & i).Interior.Color = RGB(204, 192, 218)
                shtXL.Range("A" & i, "Q" & i).Interior.Color = RGB(204, 192, 218)
                ' dtGraph is emptied so the next student's chart holds only that student's
                ' subjects. Without this, rows would pile up from card to card.
                dtGraph.Rows.Clear()
                i = i + 1
                ' The page break below the frame starts the next card on a new page when all the
                ' cards share one sheet.
                shtXL.HPageBreaks.Add(shtXL.Range("A" & i))
                pgBarAssessment.Value = 90
                lblStudPer.Text = "90% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
                    ' The page setup is A4 with no gridlines, centred both ways, with the zoom
                    ' taken from trackBar. It is applied to each per-student sheet before export.
                    With shtXL.PageSetup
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

                    ' Selecting A1 leaves that cell active in the saved workbook.
                    shtXL.Cells(1, 1).Select()

                    Dim pathList As New List(Of String)

                    ' Only the first sheet is hidden. That sheet is shtXL1, added before item 1,
                    ' so the chart data stays out of the exported pages.
                    For Each sheet In appXL.Sheets
                        wbXl.Worksheets(sheet.Name).Visible = False
                        Exit For
                    Next


                    ' The export settings are PDF at standard quality, with document properties
                    ' included, print areas ignored, all pages exported, and the file not opened
                    ' afterwards.
                    Dim Type As XlFixedFormatType = XlFixedFormatType.xlTypePDF
                    Dim Quality As XlFixedFormatQuality = XlFixedFormatQuality.xlQualityStandard
                    Dim IncludeDocProps As Boolean = True
                    Dim IgnorePrintAreas As Boolean = True
                    Dim OpenAfterExport As Boolean = False
                    Dim FromPage As Object = System.Type.Missing
                    Dim ToPage As Object = System.Type.Missing

                    ' Dir returns an empty string when no file matches, so an existing temporary
                    ' workbook for this admission number is deleted first. SaveAs then writes to a
                    ' free name.
                    If Dir(filepath & "\" & "Temp_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & ".xls") <> "" Then
                        Kill(filepath & "\" & "Temp_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & ".xls")
                    End If

                    ' Worksheet.SaveAs saves the whole workbook. The file is then reopened, and
                    ' wbXl points at the reopened copy, which is what gets exported.
                    shtXL.SaveAs(filepath & "\" & "Temp_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & ".xls")
                    wbXl = appXL.Workbooks.Open(filepath & "\" & "Temp_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & ".xls", False, False)
                    ' uploadStatus is reset for each student. In mode "U" it then receives the
                    ' result of the upload call.
                    uploadStatus = 0
                    If str = "U" Or str = "eSSOnline" Then
                        ' In mode "U" the PDF is named by admission number in the upload folder,
                        ' and the Excel objects are released. Only then is the file passed to
                        ' clsAmazonS3.uploadFilestoAmazonS3, under the admission number plus
                        ' "_AssessmentReportCard".
                        If str = "U" Then
                            If Dir(pdfPath & "\" & "AssessmentReportCard_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & ".pdf") <> "" Then
                                Kill(pdfPath & "\" & "AssessmentReportCard_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & ".pdf")
                            End If
                            wbXl.ExportAsFixedFormat(Type, pdfPath & "\" & "AssessmentReportCard_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & ".pdf", Quality, IncludeDocProps, IgnorePrintAreas, FromPage, ToPage, OpenAfterExport, missing)
                            clearExcelObjects(appXL, wbXl, shtXL, shtXL1, missing)
                            uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Assessment Report Card", pdfPath & "\" & "AssessmentReportCard_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & ".pdf", dtStudentPersonalDetails.Rows(j).Item("AdmissionNo") & "_" & "AssessmentReportCard")
                        End If
                        If str = "eSSOnline" Then
                            ' In mode eSSOnline, saveReportCardDetails runs for the student before
                            ' strFileName is used to name the PDF. Any older file of that name is
                            ' deleted first.
                            saveReportCardDetails(dtStudentPersonalDetails.Rows(j).Item("AdmissionNo"))
                            If Dir(pdfPath & strFileName & ".pdf") <> "" Then
                                Kill(pdfPath & strFileName & ".pdf")
                            End If
                            wbXl.ExportAsFixedFormat(Type, pdfPath & strFileName & ".pdf", Quality, IncludeDocProps, IgnorePrintAreas, FromPage, ToPage, OpenAfterExport, missing)
                            clearExcelObjects(appXL, wbXl, shtXL, shtXL1, missing, Nothing)
                        End If
                    Else
                        ' In mode Pdf the file is named "<Name>_<AdmissionNoActual>.pdf" in the
                        ' folder of the chosen save file. Any file of that name is replaced.
                        If Dir(pdfPath & "\" & dtStudentPersonalDetails.Rows(j).Item("Name") & "_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNoActual") & ".pdf") <> "" Then
                            Kill(pdfPath & "\" & dtStudentPersonalDetails.Rows(j).Item("Name") & "_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNoActual") & ".pdf")
                        End If
                        wbXl.ExportAsFixedFormat(Type, pdfPath & "\" & dtStudentPersonalDetails.Rows(j).Item("Name") & "_" & dtStudentPersonalDetails.Rows(j).Item("AdmissionNoActual") & ".pdf", Quality, IncludeDocProps, IgnorePrintAreas, FromPage, ToPage, OpenAfterExport, missing)
                        clearExcelObjects(appXL, wbXl, shtXL, shtXL1, missing, Nothing)
                    End If
                End If

                ' The finished count i4 advances only for students who got a card.
                pgBarAssessment.Value = 100
                lblStudPer.Text = "100% of " & dtStudentPersonalDetails.Rows(j).Item("Name")
                lblStudCount.Visible = True
                lblStudCount.Text = "Pdf Creation of " & i4 & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"
                i4 = i4 + 1
            End If
            ' DoEvents lets the progress bar and labels repaint between students, including the
            ' students that were skipped.
            System.Windows.Forms.Application.DoEvents()
        Next
        ' After all PDFs are written, eSSOnline mode calls generate_Json_ReportCard once.
        If str = "eSSOnline" Then
            lblStudPer.Visible = True
            lblStudPer.Text = "Uploading Reportcards in progress.."
            generate_Json_ReportCard()
        End If
        ' The shared-sheet modes get their page setup once, after every card has been added.
        If str <> "U" And str <> "Pdf" And str <> "eSSOnline" Then
            With shtXL.PageSetup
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

            shtXL.Cells(1, 1).Select()
        End If
        ' Mode "E" saves the workbook holding every card to the file name chosen in saveFileDlg.
        If str = "E" Then
            wbXl.SaveAs(saveFileDlg.FileName)
        End If
        ' Mode "P" makes Excel visible only for the print preview and hides it again once the call
        ' returns.
        If str = "P" Then
            appXL.Visible = True
            wbXl.PrintPreview(True)
            appXL.Visible = False
        End If


        ' The shared-sheet modes release Excel here. The PDF modes released it after each
        ' student's export.
        If str <> "U" And str <> "Pdf" And str <> "eSSOnline" Then
            clearExcelObjects(appXL, wbXl, shtXL, shtXL1, missing)
        End If
    End Sub


End Class
