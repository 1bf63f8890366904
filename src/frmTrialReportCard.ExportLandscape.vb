Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Globalization
Imports System.Reflection

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds landscape report cards for every student in dtStudentPersonalDetails who has marks.
    ''' str selects the output. "U", "Pdf" and "eSSOnline" build one workbook per student and export
    ''' it to PDF; "U" also passes the file to clsAmazonS3.uploadFilestoAmazonS3. "E" saves and "P"
    ''' previews one workbook holding all the cards. Any other value builds the sheet and then
    ''' closes Excel.
    ''' </summary>
    Private Sub exportMultipleAssessmentsLandScape(ByVal str As String)

        ' Temp holds the label for the first parent row: Father, Mother or Guardian. It is tested
        ' again right after that row is written to decide whether a second row for the other
        ' parent follows. It is set afresh for every student, so no label carries over from one
        ' card to the next.
        Dim Temp As String
        ' k is the row index into dtStudentPersonalDetails. Every lookup inside the loop filters
        ' the other tables on the row's AdmissionNo, while the card prints AdmissionNoActual. Both
        ' columns therefore need a value in every student row.
        Dim k As Integer
        ' Folder for the temporary per-student workbooks. Only the per-file modes fill it in, and
        ' only the per-file export branch reads it. In the shared-sheet modes it keeps its empty
        ' starting value and is never used.
        Dim justCurrentDirectory As String = ""
        Dim justCurrentDirectory1 As String
        ' vtment holds a converted mark, grandtotalMarks the most a total row can reach, and
        ' grandAveragemark the percentage shown beside a total. All three are Decimal, so each
        ' Double quotient assigned to them is converted to Decimal at the moment of assignment.
        Dim vtment, grandtotalMarks, grandAveragemark As Decimal
        ' PromotedMaxMark holds the one MaxMark that every row of an assessment shares, when there
        ' is one. It is an Integer, so a fractional MaxMark read into it is rounded to a whole
        ' number before it appears in a caption such as "Marks (50)".
        Dim PromotedMaxMark As Integer
        Dim gradeName As String
        ' misValue is Missing.Value, the marker for an omitted COM argument. It is passed to every
        ' clearExcelObjects call along with the Excel objects being released.
        Dim misValue As Object = [Missing].Value
        'Creation of Wrokbook
        appXL = CreateObject("Excel.Application")
        ' This workbook is the only one used by "E", "P" and any other mode. Every student's card
        ' is stacked on the one xlMarkSheet, PDFRowNo keeps running, and a page break follows each
        ' card. The per-file modes replace it with a new Excel instance and workbook for each
        ' student.
        wbXl = appXL.Workbooks.Add
        ' xlwsIndex is the new workbook's sheet collection. Both Add calls below pick their anchor
        ' sheet from it by position, so the final sheet order depends on the default sheets that
        ' the new workbook already holds.
        Dim xlwsIndex As Microsoft.Office.Interop.Excel.Sheets = wbXl.Worksheets
        ' Adding before item 1 makes xlModel the first sheet. xlMarkSheet is then inserted before
        ' the sheet now at item 2, so it comes second. Hiding the first sheet before export
        ' depends on this order.
        Dim xlModel As Microsoft.Office.Interop.Excel.Worksheet = CType(xlwsIndex.Add(xlwsIndex.Item(1), Type.Missing, Type.Missing, Type.Missing), Excel.Worksheet)
        Dim xlMarkSheet As Microsoft.Office.Interop.Excel.Worksheet = CType(xlwsIndex.Add(xlwsIndex.Item(2), Type.Missing, Type.Missing, Type.Missing), Excel.Worksheet)
        ' The font is set on every cell before anything is written, so all later text inherits
        ' Cambria unless a helper changes it. The per-file branch repeats this on each new sheet,
        ' because a fresh workbook starts with Excel's default font.
        xlMarkSheet.Cells.Font.Name = "Cambria"

        ' Column G is set to wrap on this first sheet only. The per-student sheets built in the
        ' per-file modes skip this step, so their column G keeps Excel's default wrapping.
        xlMarkSheet.Columns("G:G").WrapText = True
        ' i counts only the students who actually get a card. It starts at 1 because the progress
        ' label reads it before it is incremented, so the first finished card is reported as
        ' number 1.
        Dim i As Integer = 1
        ' PDFRowNo is the next free row on xlMarkSheet. In the shared-sheet modes it is never
        ' reset, so each card begins right after the previous card's page break and every row
        ' number is absolute on that one sheet.
        Dim PDFRowNo As Long = 1
        ' DateRow walks down the student details block one field per row. Its final value tells
        ' the mark table where to begin.
        Dim DateRow As Long
        ' DefaultColor carries an "r, g, b" string that is passed with most setCellValues calls.
        ' It is reassigned before nearly every section, so each call uses the value set just
        ' before it.
        Dim DefaultColor As String
        ' RowNo keeps the first row of the current card. Once the card is complete, the left and
        ' right border columns are painted from this row down to the card's last row.
        Dim RowNo As Integer
        ' These row and column pointers are shared across the whole card. AssessmentRowNo and
        ' AvgRowNo bound the grid lines, and SubjectRowNo and AttendanceRowNo bound the rows that
        ' are summed into totals. StudentDetailsRowNo anchors the chart, ColWiseSubjectColNo walks
        ' across xlModel, and SubjectWiseAssess marks where the current student's chart data
        ' starts.
        Dim AdmissionNoRowNo, SubjectRowNo, ColWiseSubjectColNo, AvgRowNo, AttendanceRowNo, AssessmentRowNo, StudentDetailsRowNo, SubjectWiseAssess As Integer
        ' SubjectWiseAssessSlNo is the current row on xlModel. It starts at 1 and only grows, so
        ' each student's chart data takes its own band of rows further down the model sheet.
        Dim SubjectWiseAssessSlNo As Integer
        ' LastAssessmentColNo is the column pointer across the mark table. Every header, mark,
        ' rank and attendance row restarts it at 6 (column F), and each assessment moves it on by
        ' the width of one block.
        Dim LastAssessmentColNo As Integer
        ' tablelines is set per card from the layout choice. It is the right-hand corner of almost
        ' every merged row, so the header, details and footer all end on the same column as the
        ' mark table.
        Dim tablelines As String
        ' AdmissionNoRowNo is used as a column number: the last column of chart data, one past the
        ' number of promoted assessments.
        AdmissionNoRowNo = dtPromotedAssessments.Rows.Count + 1
        Dim fPath As String = My.Application.Info.DirectoryPath
        ' pictureCount is kept equal to the number of shapes on xlMarkSheet. The automatic photo
        ' placement reaches its picture as Shapes(pictureCount), so every shape added to the sheet
        ' is counted here: logos, signatures and the chart.
        Dim pictureCount As Integer = 0
        ' The layout choice fixes the column widths for the whole sheet. Switching between the
        ' four-column and three-column modes therefore moves every block, total, rank and
        ' attendance value, not only the mark cells.
        If rdbBothActualAnConverted.Checked = True Then
            ' Widths for A to AA: a border column, a spacer, C to E for the subject name, then
            ' five four-column blocks in F to Y, a spacer and the right border AA. More than five
            ' assessments in this mode run past Y, the table edge.
            xlSetColumnWidth(xlMarkSheet, 1, {1, 0.42, 1.86, 10.57, 1.14, 7.57, 6.86, 5.14, 2.86, 7.57, 6.86, 5.14, 2.86, 7.57, 6.86, 5.14, 2.86, 7.57, 6.86, 5.14, 2.86, 7.57, 6.86, 5.14, 2.86, 0.42, 1})
        Else
            ' Widths for A to AB: the same frame with seven three-column blocks in F to Z and the
            ' border in AB. More than seven assessments run past the table edge.
            xlSetColumnWidth(xlMarkSheet, 1, {1, 0.42, 1.14, 8.43, 1.14, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 0.42, 1})
        End If

        ' The first student's row of assessment names on xlModel is row 1, and that student's
        ' subject rows follow directly beneath it.
        SubjectWiseAssessSlNo = 1
        ' Output folder for the exported PDFs. Only the per-file modes set it. "E" and "P" leave
        ' it empty and never read it.
        Dim justCurrentDirectorySaveAll As String = ""

        ' In the per-file modes the Excel working folder is emptied and recreated on every run, so
        ' it holds only this run's temporary workbooks.
        If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
            ' In the per-file modes, the Excel instance and workbook created above are released at
            ' once, because each student gets a new instance inside the loop. The sheets and
            ' column widths just set on them are never used by these modes.
            clearExcelObjects(appXL, wbXl, xlMarkSheet, xlModel, misValue, Nothing)
            If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\AssessmentReportCard\Excel") = False Then
                FileIO.FileSystem.CreateDirectory("C:\LORRATRA\AssessmentReportCard\Excel")
            Else
                ' DeleteDirectory with DeleteAllContents removes the folder and every file in it,
                ' including workbooks left by an earlier run, before the folder is recreated
                ' empty. A file held open by another process makes the delete throw, which ends
                ' the method at this point.
                FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\AssessmentReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\LORRATRA\AssessmentReportCard\Excel")
            End If
            ' Temporary workbooks are later named by appending a backslash and "Temp_" before the
            ' admission number, so this path is kept without a trailing separator.
            justCurrentDirectory = "C:\LORRATRA\AssessmentReportCard\Excel"
            If str = "U" Then
                ' The upload folder is emptied too, so it holds only the PDFs made in this run.
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard") = False Then
                    FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard")
                Else
                    FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard")
                End If
                ' PDFs in this folder are named AssessmentReportCard_ followed by the internal
                ' AdmissionNo. The same full path is then passed to the upload call for each
                ' student.
                justCurrentDirectorySaveAll = "C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard" '  Path where All Pdf of Assessment Report card will be created
            ElseIf str = "eSSOnline" Then
                ' The value read for INSTALLATION-ID becomes one folder level in the eSSOnline
                ' path, so each installation writes its report cards under its own folder.
                installationId = getParams("INSTALLATION-ID", conReg, Nothing)
                justCurrentDirectorySaveAll = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
                ' This folder is created if absent but not emptied. The path already ends with a
                ' backslash, so file names are appended later without a separator.
                My.Computer.FileSystem.CreateDirectory(justCurrentDirectorySaveAll)
            Else
                ' In "Pdf" mode the PDFs go to the folder of the file chosen in saveFileDlg. The
                ' chosen file name itself is dropped.
                justCurrentDirectorySaveAll = saveFileDlg.FileName
                ' Everything from the last slash or backslash onward is removed. A chosen
                ' "D:\Cards\out.xls" leaves "D:\Cards", and each student's PDF name is appended to
                ' that with a backslash.
                justCurrentDirectorySaveAll = justCurrentDirectorySaveAll.Remove(justCurrentDirectorySaveAll.LastIndexOfAny({"\"c, "/"c}))
            End If
        End If

        ' One card per student row. A student with no rows in dtStudentMarkDetails gets no card.
        For k = 0 To dtStudentPersonalDetails.Rows.Count - 1
            ' The admission number is put into the filter without quotes, so the column must hold
            ' numeric values for the comparison to work. Only the count of matches is used here.
            ' The marks themselves are looked up again for each subject and assessment.
            If dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo")).Length > 0 Then
                ' The progress bar and label appear with the first student who gets a card and
                ' stay visible for the rest of the run.
                pgBarAssessment.Visible = True : lblStudPer.Visible = True
                ' ColWiseSubjectColNo is the xlModel column for the next assessment, starting at
                ' B.
                ColWiseSubjectColNo = 2
                ' The photo file is looked for under the data path's linkedFiles folder, named by
                ' the internal admission number with no extension. The photo checkbox and a
                ' File.Exists test decide later whether it is used, so a missing file only leaves
                ' the photo out.
                studentPhotoPath = mdlStart.gDataPath & "linkedFiles/" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo")
                ' Each per-file student gets a new Excel instance, workbook and sheets, so the
                ' counters that place rows and shapes are reset here. In the other modes these
                ' counters run on and the cards stack down one sheet.
                If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
                    ' Both sheets are added in the same order as for the first workbook. xlModel
                    ' is again the first sheet, which the export step hides. xlMarkSheet is again
                    ' the active sheet that ActiveSheet refers to when the date format is set.
                    appXL = CreateObject("Excel.Application")
                    wbXl = appXL.Workbooks.Add
                    Dim xlwsIndexLoop As Microsoft.Office.Interop.Excel.Sheets = wbXl.Worksheets
                    xlModel = CType(xlwsIndexLoop.Add(xlwsIndexLoop.Item(1), Type.Missing, Type.Missing, Type.Missing), Excel.Worksheet)
                    xlMarkSheet = CType(xlwsIndexLoop.Add(xlwsIndexLoop.Item(2), Type.Missing, Type.Missing, Type.Missing), Excel.Worksheet)
                    ' DefaultColor is cleared along with the row and shape counters, so nothing
                    ' from the previous student's workbook reaches the new one.
                    DefaultColor = ""
                    justCurrentDirectory1 = My.Application.Info.DirectoryPath
                    PDFRowNo = 1
                    DateRow = 0
                    RowNo = 0
                    pictureCount = 0
                    ' A new workbook starts with default fonts and widths, so the same font and
                    ' width table as for the first sheet are applied again. The widths must match
                    ' those above, or the blocks would no longer line up with the frame columns.
                    xlMarkSheet.Cells.Font.Name = "Cambria"
                    If rdbBothActualAnConverted.Checked = True Then
                        xlSetColumnWidth(xlMarkSheet, 1, {1, 0.42, 1.86, 10.57, 1.14, 7.57, 6.86, 5.14, 2.86, 7.57, 6.86, 5.14, 2.86, 7.57, 6.86, 5.14, 2.86, 7.57, 6.86, 5.14, 2.86, 7.57, 6.86, 5.14, 2.86, 0.42, 1})
                    Else
                        xlSetColumnWidth(xlMarkSheet, 1, {1, 0.42, 1.14, 8.43, 1.14, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 7.57, 5, 3.29, 0.42, 1})
                    End If
                End If
                ' First row of the card: a 10-point band coloured across the full width. Together
                ' with the side and bottom bands painted at the end, it frames the card.
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 10  'Assign Height for the row
                ' RowNo records the card's top row before PDFRowNo moves on. The side bands
                ' painted at the end start from this row.
                RowNo = PDFRowNo

                'border color for student datas
                If rdbBothActualAnConverted.Checked = True Then
                    ' tablelines is the right edge column of the card table, Y or Z, matching the
                    ' widths above. AA or AB is the coloured border column beyond it.
                    xlMarkSheet.Range("A" & PDFRowNo, "AA" & PDFRowNo).Interior.Color = RGB(204, 192, 218) : tablelines = "Y"
                Else
                    xlMarkSheet.Range("A" & PDFRowNo, "AB" & PDFRowNo).Interior.Color = RGB(204, 192, 218) : tablelines = "Z"
                End If
                ' Thin 3-point rows are used throughout as gaps between sections. This one
                ' separates the top band from the school header.
                PDFRowNo = PDFRowNo + 1
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 3  'Assign Height for Message Body
                PDFRowNo = PDFRowNo + 1

                ' The bar moves in fixed steps through the card, 10 up to 100, rather than by a
                ' computed fraction, so it shows which section of the current student is being
                ' built.
                pgBarAssessment.Value = 10
                ' The student's name is appended straight after "of" with no space between them.
                ' The same pattern is used for every later progress step.
                lblStudPer.Text = "10% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                ' A blank logo height counts as 0. The value is then compared as a number, so it
                ' must be blank or numeric.
                If txtLogoPlaceHolder.Text = "" Then
                    ' Setting the box to 0 changes the form's own text, so the zero stays in the
                    ' box for every later student and for later runs.
                    txtLogoPlaceHolder.Text = 0
                End If

                ' LogoRowNo keeps the first header row. The address lines below move PDFRowNo
                ' down, but both logos are always anchored to this row.
                Dim LogoRowNo As Integer = PDFRowNo

                ' A non-zero value gives the first header row that height in centimetres, so the
                ' logos placed over it have room.
                If txtLogoPlaceHolder.Text <> 0 Then

                    ' Setting RowHeight through one cell changes the whole row.
                    xlMarkSheet.Cells(PDFRowNo, 3).RowHeight = appXL.CentimetersToPoints(txtLogoPlaceHolder.Text)
                    ' The same light fill value is passed for the school name and every address
                    ' line in this header.
                    DefaultColor = "231, 227, 249"
                    ' Name without address: the name is merged over this row and the next with
                    ' wrap, so a long name can run onto two lines.
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & (PDFRowNo + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, DefaultColor, False)
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & (PDFRowNo + 1)).Cells.WrapText = True

                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        ' Name with address: each non-blank address line gets its own row below
                        ' the name, and PDFRowNo ends on the last row written.
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, DefaultColor, False)

                        ' Each address line is written only when it is not blank, so empty lines
                        ' take no row and the header is only as tall as the lines present.
                        If address1 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address1, True, DefaultColor, False)
                        End If
                        If address2 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address2, True, DefaultColor, False)
                        End If
                        If address3 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address3, True, DefaultColor, False)
                        End If
                        If address4 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address4, True, DefaultColor, False)
                        End If
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & (PDFRowNo + 1)).Cells.WrapText = True

                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        ' Address without name: address1 goes on the current row, and each later
                        ' non-blank line moves down one row first.
                        If address1 <> "" Then
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address1, True, DefaultColor, False)
                        End If
                        If address2 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address2, True, DefaultColor, False)
                        End If
                        If address3 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address3, True, DefaultColor, False)
                        End If
                        If address4 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address4, True, DefaultColor, False)
                        End If
                    End If

                    ' Logos are placed in centimetres from the top-left of column C on LogoRowNo,
                    ' the first header row, not the row where the address ended. pictureCount
                    ' counts each shape added.
                    If chkLogo.Checked = True Then
                        ' The school logo's left offset and width are passed to
                        ' CentimetersToPoints as raw text, so those two boxes must hold numbers.
                        ' The top and height go through Val, which reads a blank or non-numeric
                        ' box as 0.
                        xlMarkSheet.Shapes.AddPicture(schoolLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, xlMarkSheet.Cells(LogoRowNo, 3).Left + appXL.CentimetersToPoints(txtLogoLeft.Text), xlMarkSheet.Cells(LogoRowNo, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(txtLogoWidth.Text), appXL.CentimetersToPoints(Val(txtLogoHeight.Text))) 'Logo from the Image folder by setting paths
                        pictureCount = pictureCount + 1
                    End If

                    If chkCBSELogo.Checked = True Then
                        ' The second logo passes all four position boxes through Val, so any blank
                        ' box gives 0 centimetres for that offset or size. Its origin is the same
                        ' top-left corner of column C on the first header row.
                        xlMarkSheet.Shapes.AddPicture(CbscLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, xlMarkSheet.Cells(LogoRowNo, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), xlMarkSheet.Cells(LogoRowNo, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text))) 'Logo from the Image folder by setting paths
                        pictureCount = pictureCount + 1
                    End If
                    ' Moves past the last header row written. That is the name row, the last
                    ' address row or, when neither box is ticked, the untouched first header row.
                    PDFRowNo = PDFRowNo + 1
                Else
                    ' Without a logo height, the first header row keeps Excel's default height.
                    ' Name, address and logos are still placed from LogoRowNo at the offsets
                    ' given, so larger logos float over the rows below.
                    DefaultColor = "231, 227, 249"
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & (PDFRowNo + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, DefaultColor, False)
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & (PDFRowNo + 1)).Cells.WrapText = True

                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, DefaultColor, False)

                        If address1 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address1, True, DefaultColor, False)
                        End If
                        If address2 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address2, True, DefaultColor, False)
                        End If
                        If address3 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address3, True, DefaultColor, False)
                        End If
                        If address4 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address4, True, DefaultColor, False)
                        End If
                        xlMarkSheet.Range("C" & PDFRowNo, "O" & (PDFRowNo + 1)).Cells.WrapText = True

                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        If address1 <> "" Then
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address1, True, DefaultColor, False)
                        End If
                        If address2 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address2, True, DefaultColor, False)
                        End If
                        If address3 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address3, True, DefaultColor, False)
                        End If
                        If address4 <> "" Then
                            PDFRowNo = PDFRowNo + 1
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 12, True, address4, True, DefaultColor, False)
                        End If
                    End If

                    xlMarkSheet.Range("C" & PDFRowNo, "O" & (PDFRowNo + 1)).Cells.WrapText = True

                    If chkLogo.Checked = True Then
                        xlMarkSheet.Shapes.AddPicture(schoolLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, xlMarkSheet.Cells(LogoRowNo, 3).Left + appXL.CentimetersToPoints(txtLogoLeft.Text), xlMarkSheet.Cells(LogoRowNo, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(txtLogoWidth.Text), appXL.CentimetersToPoints(Val(txtLogoHeight.Text))) 'Logo from the Image folder by setting paths
                        pictureCount = pictureCount + 1
                    End If
                    If chkCBSELogo.Checked = True Then
                        xlMarkSheet.Shapes.AddPicture(CbscLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, xlMarkSheet.Cells(LogoRowNo, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), xlMarkSheet.Cells(LogoRowNo, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text))) 'Logo from the Image folder by setting paths
                        pictureCount = pictureCount + 1
                    End If
                    ' As in the logo-height branch, PDFRowNo leaves the header block here.
                    PDFRowNo = PDFRowNo + 1
                End If

                pgBarAssessment.Value = 20
                lblStudPer.Text = "20% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                ' A 3-point gap separates the header from the report title band.
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 3  'Assign Height for the row
                PDFRowNo = PDFRowNo + 1
                ' This darker fill value goes with the title row. The white font and the row
                ' height are set just after the call.
                DefaultColor = "100, 76, 128"
                ' Report title in white on the dark band, from C to the table edge.
                setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, True, 11, True, txtReportName.Text, False, DefaultColor, False)
                With xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo)
                    ' ColorTranslator.ToOle turns White into the OLE colour value that Excel's
                    ' Font.Color expects.
                    .Font.Color = ColorTranslator.ToOle(Color.White)
                    .RowHeight = 15
                End With
                PDFRowNo = PDFRowNo + 1
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 3  'Assign Height for the row
                PDFRowNo = PDFRowNo + 1
                ' 16.5 points makes the section heading row slightly taller than the 15-point
                ' detail rows beneath it.
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 16.5  'Assign Height for the row
                ' Column C is filled orange as the marker beside each section heading.
                xlMarkSheet.Cells(PDFRowNo, 3).Interior.Color = RGB(226, 107, 10)
                ' The heading fill is passed twice: once for the left part over D to N and once
                ' for the right part from O to the table edge. Those two parts split the card into
                ' a details side and a graph side.
                DefaultColor = "177, 160, 199"
                setCellValues(xlMarkSheet, "D" & PDFRowNo, "N" & PDFRowNo, True, True, 11, False, "Student Details", False, DefaultColor, False)
                DefaultColor = "177, 160, 199"
                If chkGraph.Checked = False Then
                    ' The right part of the heading reads "Performance Graph" only when the chart
                    ' is drawn under it.
                    setCellValues(xlMarkSheet, "O" & PDFRowNo, tablelines & PDFRowNo, True, True, 11, False, "", False, DefaultColor, False)
                Else
                    setCellValues(xlMarkSheet, "O" & PDFRowNo, tablelines & PDFRowNo, True, True, 11, False, "Performance Graph", False, DefaultColor, False)
                End If
                PDFRowNo = PDFRowNo + 1
                ' This gap row is the last row before the details block. DateRow is placed on the
                ' row after it.
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 3.0  'Assign Height for the row
                DateRow = PDFRowNo + 1
                ' StudentDetailsRowNo is the gap row. The chart is placed at StudentDetailsRowNo +
                ' 1, so its top is level with the first details row.
                StudentDetailsRowNo = PDFRowNo
                ' Seven rows are shaded for the details block: name, admission number, class,
                ' class number, date of birth, the guardian line, and the other parent's line when
                ' present.
                xlMarkSheet.Range("C" & DateRow, tablelines & DateRow + 6).Interior.Color = RGB(231, 227, 249)
                ' The photo is added only when the box is ticked and the file exists. In every
                ' other case the details block is written without a picture and without any
                ' message.
                If chkStudentPhoto.Checked = True Then
                    If System.IO.File.Exists(studentPhotoPath) = True Then

                        ' Manual mode places the photo in centimetres from the top-left of column
                        ' D on the first details row, with the given width and height.
                        If rdbManualHW.Checked = True Then
                            ' Manual placement works like the logos, measured from the top-left
                            ' corner of column D on the first details row. Every box goes through
                            ' Val, so a blank box counts as 0 centimetres.
                            xlMarkSheet.Shapes.AddPicture(studentPhotoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, xlMarkSheet.Cells(DateRow, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), xlMarkSheet.Cells(DateRow, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                            pictureCount = pictureCount + 1
                        Else
                            ' Otherwise the photo is inserted at the selected cell in column
                            ' studPhotoColNo and resized afterwards. The shape is reached by index
                            ' pictureCount, so pictureCount must stay in step with the shapes
                            ' already on the sheet.
                            pictureCount = pictureCount + 1
                            xlMarkSheet.Cells(DateRow, studPhotoColNo).Select()
                            xlMarkSheet.Pictures.Insert(studentPhotoPath).Select()

                            ' -1 is msoTrue, so setting the height or the width below scales the
                            ' other side with it.
                            xlMarkSheet.Shapes(pictureCount).LockAspectRatio = -1
                            ' Only one side is set from txtPhotoHeightWidth, so the chosen radio
                            ' button decides whether that box is read as a height or a width.
                            If rdbStudentPhotoHeight.Checked = True Then
                                xlMarkSheet.Shapes(pictureCount).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            Else
                                xlMarkSheet.Shapes(pictureCount).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            End If
                        End If
                    End If
                End If
                ' The details rows pass the same light fill value already painted over the block.
                DefaultColor = " 231, 227, 249"

                ' Each details row follows one pattern: a 15-point row, the label merged over C
                ' and D, a colon in E, and the value from column F, left-aligned.
                xlMarkSheet.Rows(DateRow).RowHeight = 15 'Assign Height for the row
                xlMarkSheet.Range("C" & DateRow, "D" & DateRow).Merge()
                ' The name gets the widest value area, F to J, so a longer name has room on one
                ' line. The other fields use only column F, or a narrower merge.
                xlMarkSheet.Cells(DateRow, 3).Value = "Name" : xlMarkSheet.Cells(DateRow, 5).Value = ":" : xlMarkSheet.Cells(DateRow, 6).Value = dtStudentPersonalDetails.Rows(k).Item("Name")
                xlMarkSheet.Range("F" & DateRow, "J" & DateRow).Merge()
                xlMarkSheet.Cells(DateRow, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                DateRow = DateRow + 1
                xlMarkSheet.Rows(DateRow).RowHeight = 15 'Assign Height for the row
                xlMarkSheet.Range("C" & DateRow, "D" & DateRow).Merge()
                ' The printed number is AdmissionNoActual, while every lookup in this method
                ' filters on AdmissionNo.
                xlMarkSheet.Cells(DateRow, 3).Value = "Adm.No." : xlMarkSheet.Cells(DateRow, 5).Value = ":" : xlMarkSheet.Cells(DateRow, 6).Value = dtStudentPersonalDetails.Rows(k).Item("AdmissionNoActual")
                xlMarkSheet.Cells(DateRow, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                DateRow = DateRow + 1
                xlMarkSheet.Rows(DateRow).RowHeight = 15  'Assign Height for the row
                xlMarkSheet.Range("C" & DateRow, "D" & DateRow).Merge()
                xlMarkSheet.Cells(DateRow, 3).Value = "Class" : xlMarkSheet.Cells(DateRow, 5).Value = ":" : xlMarkSheet.Cells(DateRow, 6).Value = dtStudentPersonalDetails.Rows(k).Item("Class")
                xlMarkSheet.Cells(DateRow, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                DateRow = DateRow + 1
                xlMarkSheet.Rows(DateRow).RowHeight = 15 'Assign Height for the row
                xlMarkSheet.Range("C" & DateRow, "D" & DateRow).Merge()
                ' A null class number shows as an empty cell.
                xlMarkSheet.Cells(DateRow, 3).Value = "Class No." : xlMarkSheet.Cells(DateRow, 5).Value = ":" : xlMarkSheet.Cells(DateRow, 6).Value = IIf(IsDBNull(dtStudentPersonalDetails.Rows(k).Item("ClassNo")) = True, "", dtStudentPersonalDetails.Rows(k).Item("ClassNo"))
                xlMarkSheet.Cells(DateRow, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                DateRow = DateRow + 1
                xlMarkSheet.Rows(DateRow).RowHeight = 15  'Assign Height for the row
                xlMarkSheet.Range("C" & DateRow, "D" & DateRow).Merge()
                ' The D.O.B. label's font is set to 10 points on column D, which lies inside the
                ' merged label cell.
                xlMarkSheet.Cells(DateRow, 3).Value = "D.O.B." : xlMarkSheet.Cells(DateRow, 4).Font.Size = 10 : xlMarkSheet.Cells(DateRow, 5).Value = ":"
                ' ActiveSheet is xlMarkSheet here because a sheet added with Worksheets.Add
                ' becomes active, and xlMarkSheet is added last. The day-first format is set
                ' before the value is written.
                wbXl.ActiveSheet.Range("F" & DateRow, "G" & DateRow).NumberFormat = "dd/mm/yyyy ;@"
                ' The date is passed to setCellValues as it comes from the row. How it displays
                ' depends on the day-first format applied just before.
                setCellValues(xlMarkSheet, "F" & DateRow, "G" & DateRow, True, False, 10, False, dtStudentPersonalDetails.Rows(k).Item("DOB"), False, DefaultColor, False)
                xlMarkSheet.Cells(DateRow, 6).Font.Size = 10
                xlMarkSheet.Cells(DateRow, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                DateRow = DateRow + 1
                xlMarkSheet.Rows(DateRow).RowHeight = 15  'Assign Height for the row
                xlMarkSheet.Range("C" & DateRow, "D" & DateRow).Merge()
                ' A fixed en-US culture keeps the lower-casing and title-casing of names the same
                ' on every machine, whatever its regional settings. Relation and GName are read
                ' with late-bound string calls, so both must hold text in every student row.
                Dim enCulture As New CultureInfo("en-US")
                ' Only FATHER and MOTHER, in any letter case, are recognised. Any other relation
                ' is labelled Guardian and gets no second parent line.
                If dtStudentPersonalDetails.Rows(k)("Relation").ToUpper = "FATHER" Then
                    Temp = "Father"
                ElseIf dtStudentPersonalDetails.Rows(k)("Relation").ToUpper = "MOTHER" Then
                    Temp = "Mother"
                Else
                    Temp = "Guardian"
                End If
                xlMarkSheet.Cells(DateRow, 3).Value = Temp
                xlMarkSheet.Cells(DateRow, 5).Value = ":"
                ' Lower-casing first matters because ToTitleCase leaves all-capital words
                ' unchanged. "ABC DEF" becomes "Abc Def" only after ToLower.
                xlMarkSheet.Cells(DateRow, 6).Value = enCulture.TextInfo.ToTitleCase(enCulture.TextInfo.ToLower(dtStudentPersonalDetails.Rows(k)("GName")))
                xlMarkSheet.Range("F" & DateRow, "I" & DateRow).Merge()
                xlMarkSheet.Range("F" & DateRow, "I" & DateRow).WrapText = False
                xlMarkSheet.Cells(DateRow, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' When the named guardian is the father, the mother's name follows on its own row,
                ' and the reverse below. A null name leaves the value blank.
                If Temp = "Father" Then
                    ' The second-parent row uses a narrower F to H merge than the guardian row
                    ' above it, and its value is title-cased the same way.
                    DateRow = DateRow + 1
                    xlMarkSheet.Rows(DateRow).RowHeight = 15  'Assign Height for the row
                    xlMarkSheet.Range("C" & DateRow, "D" & DateRow).Merge()
                    xlMarkSheet.Cells(DateRow, 3).Value = "Mother"
                    xlMarkSheet.Cells(DateRow, 5).Value = ":"
                    If IsDBNull(dtStudentPersonalDetails.Rows(k)("MotherName")) Then
                        xlMarkSheet.Cells(DateRow, 6).Value = ""
                    Else
                        xlMarkSheet.Cells(DateRow, 6).Value = enCulture.TextInfo.ToTitleCase(enCulture.TextInfo.ToLower(dtStudentPersonalDetails.Rows(k)("MotherName")))
                    End If
                    xlMarkSheet.Range("F" & DateRow, "H" & DateRow).Merge()
                    xlMarkSheet.Range("F" & DateRow, "H" & DateRow).WrapText = False
                End If
                ' A Guardian relation skips both blocks. DateRow then stays on the guardian row,
                ' and the mark table begins one row higher than for a student with a father or
                ' mother listed.
                If Temp = "Mother" Then
                    DateRow = DateRow + 1
                    xlMarkSheet.Rows(DateRow).RowHeight = 15  'Assign Height for the row
                    xlMarkSheet.Range("C" & DateRow, "D" & DateRow).Merge()
                    xlMarkSheet.Cells(DateRow, 3).Value = "Father"
                    xlMarkSheet.Cells(DateRow, 5).Value = ":"
                    If IsDBNull(dtStudentPersonalDetails.Rows(k)("FatherName")) Then
                        xlMarkSheet.Cells(DateRow, 6).Value = ""
                    Else
                        xlMarkSheet.Cells(DateRow, 6).Value = enCulture.TextInfo.ToTitleCase(enCulture.TextInfo.ToLower(dtStudentPersonalDetails.Rows(k)("FatherName")))
                    End If
                    xlMarkSheet.Range("F" & DateRow, "H" & DateRow).Merge()
                    xlMarkSheet.Range("F" & DateRow, "H" & DateRow).WrapText = False
                End If

                ' 30 marks the end of the student details. The mark table follows.
                pgBarAssessment.Value = 30 : lblStudPer.Text = "30% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                Dim blnMaxMark As Boolean = False
                ' The header loop below moves this pointer from F onward, one block per promoted
                ' assessment, in the order of dtPromotedAssessments.
                LastAssessmentColNo = 6
                ' The mark table starts just below the last details row, which is six or seven
                ' rows down depending on the relation.
                PDFRowNo = DateRow
                ' The orange marker and the "Part 1- Scholastic" heading take the row right after
                ' the last details row.
                PDFRowNo = PDFRowNo + 1
                xlMarkSheet.Cells(PDFRowNo, 3).Interior.Color = RGB(226, 107, 10)
                DefaultColor = "177, 160, 199"
                setCellValues(xlMarkSheet, "D" & PDFRowNo, tablelines & PDFRowNo, True, True, 11, False, "Part 1- Scholastic", False, DefaultColor, False)
                PDFRowNo = PDFRowNo + 1
                ' AssessmentRowNo is the top row of the grid drawn later over the whole table.
                AssessmentRowNo = PDFRowNo
                ' SubjectWiseAssess is the model row holding this student's assessment names, with
                ' the subject rows below it. For the first student with three subjects, the names
                ' go on row 1 and the subjects on rows 2 to 4.
                SubjectWiseAssess = SubjectWiseAssessSlNo
                ' Header rows for the mark table: AssessmentRowNo holds each assessment name
                ' across its block, and the row below holds the column captions.
                For Assess As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                    ' A new table for each assessment holds the rows copied for the
                    ' distinct-MaxMark check.
                    Dim dtDistinctTable As New DataTable
                    ' When every row for this assessment shares one MaxMark, that value goes into
                    ' the caption, as in "Marks (50)", and the mark cells show the bare mark. With
                    ' mixed maxima the caption is plain "Marks" and each cell shows "mark/max".
                    Dim drAssessArr As DataRow() = dtCoursesWiseAss.Select("TrialId=" & strSQL(dtPromotedAssessments.Rows(Assess).Item("TrialId")))
                    If drAssessArr.Length > 0 Then
                        dtDistinctTable = drAssessArr.CopyToDataTable
                        ' ToTable with distinct set to True keeps one row per MaxMark value, so a
                        ' count of 1 means every row has the same maximum.
                        dtDistinctTable = dtDistinctTable.DefaultView.ToTable(True, "MaxMark")
                        If dtDistinctTable.Rows.Count = 1 Then
                            PromotedMaxMark = dtDistinctTable.Rows(0)("MaxMark")
                            blnMaxMark = True
                        End If
                    End If
                    DefaultColor = "204,192,218"
                    ' The band is painted over both header rows, from C to the table edge, before
                    ' the captions are placed on it.
                    xlMarkSheet.Range("C" & PDFRowNo, tablelines & (PDFRowNo + 1)).Interior.Color = RGB(204, 192, 218)
                    If rdbBothActualAnConverted.Checked = True Then
                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, dtPromotedAssessments.Rows(Assess).Item("TrialName"), False, DefaultColor, False)
                        If blnMaxMark = True Then
                            ' The first column of the block is the actual mark. When the rows
                            ' share one maximum, its caption shows it on a second line: "Marks"
                            ' above " (50)".
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, True, False, 10, True, "Marks" & vbCrLf & " (" & PromotedMaxMark & ")", False, DefaultColor, False)
                        Else
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, True, False, 10, True, "Marks", False, DefaultColor, False)
                        End If

                        If chkShowMarkOnly.Checked = False Then
                            ' The second column holds the converted mark and is captioned from
                            ' lblConvertedVal.Text. With a converted value of 20 it reads "Marks"
                            ' above " (20)".
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo + 1, False, False, 10, True, "Marks" & vbCrLf & " (" & lblConvertedVal.Text & ")", True, DefaultColor, False)
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, False, False, 10, True, " %", False, DefaultColor, False)
                            xlMarkSheet.Cells(PDFRowNo + 1, LastAssessmentColNo + 2).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1, False, False, 10, True, "Gr.", False, DefaultColor, False)
                        Else
                            ' In mark-only mode the converted, % and grade captions collapse into
                            ' one merged cell over the last three columns of the block. The
                            ' actual-mark caption stays in its own column.
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1, True, False, 10, True, "Marks" & vbCrLf & " (" & lblConvertedVal.Text & ")", True, DefaultColor, False)
                        End If
                        ' Four columns per assessment: the first assessment uses F to I, the
                        ' second J to M and the third N to Q.
                        LastAssessmentColNo = LastAssessmentColNo + 4
                    Else
                        ' In the three-column layout the name spans three columns, for example F
                        ' to H for the first assessment. The caption of the first column depends
                        ' on whether converted or actual marks are shown.
                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, dtPromotedAssessments.Rows(Assess).Item("TrialName"), False, DefaultColor, False)
                        If chkShowMarkOnly.Checked = False Then
                            If rdbConvertedTo.Checked = True Then
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, False, False, 10, True, "Marks" & vbCrLf & " (" & lblConvertedVal.Text & ")", True, DefaultColor, False)
                            ElseIf rdbActualMark.Checked = True Then
                                If blnMaxMark = True Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, True, False, 10, True, "Marks " & vbCrLf & "(" & PromotedMaxMark & ")", False, DefaultColor, False)
                                Else
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, True, False, 10, True, "Marks", False, DefaultColor, False)
                                End If

                            End If
                            ' Each single-column step moves the pointer by one. After the mark, %
                            ' and grade captions the block has advanced by three in all.
                            LastAssessmentColNo = LastAssessmentColNo + 1
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, False, False, 10, True, " %", False, DefaultColor, False)
                            xlMarkSheet.Cells(PDFRowNo + 1, LastAssessmentColNo).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            LastAssessmentColNo = LastAssessmentColNo + 1
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, False, False, 10, True, "Gr.", False, DefaultColor, False)
                            LastAssessmentColNo = LastAssessmentColNo + 1

                        Else
                            If rdbConvertedTo.Checked = True Then
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, True, False, 10, True, "Marks " & vbCrLf & "(" & lblConvertedVal.Text & ")", True, DefaultColor, False)
                            ElseIf rdbActualMark.Checked = True Then
                                If blnMaxMark = True Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, True, False, 10, True, "Marks " & vbCrLf & "(" & PromotedMaxMark & ")", False, DefaultColor, False)
                                Else
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, True, False, 10, True, "Marks", False, DefaultColor, False)
                                End If
                            End If
                            ' Mark-only mode puts one merged caption across all three columns, and
                            ' the pointer skips the whole block at once.
                            LastAssessmentColNo = LastAssessmentColNo + 3
                        End If
                    End If
                    ' xlModel collects the chart data. This row holds the assessment names from
                    ' column B on. Each subject row below holds the short name in column A and one
                    ' percentage per assessment.
                    xlModel.Cells(SubjectWiseAssessSlNo, ColWiseSubjectColNo).Value = dtPromotedAssessments.Rows(Assess).Item("TrialName")
                    ' Each assessment takes the next xlModel column (B, C, D and so on), matching
                    ' the order of the mark blocks on the card.
                    ColWiseSubjectColNo = ColWiseSubjectColNo + 1
                Next
                'add merge for student assessment text
                LastAssessmentColNo = 6
                ' The subject caption is merged over both header rows in C to E.
                setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, False, 11, True, "", False, DefaultColor, False)
                PDFRowNo = PDFRowNo + 1
                ' 29.25 points leaves room for the two-line captions built with vbCrLf.
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 29.25 'Assign Height for the row
                setCellValues(xlMarkSheet, "C" & PDFRowNo - 1, "E" & PDFRowNo, True, False, 11, False, "Subject", False, DefaultColor, False)
                pgBarAssessment.Value = 40 : lblStudPer.Text = "40% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                ' Mark blocks always start at column 6 (F). The totals loops below step from here.
                Dim SubjectLastColNo As Integer = 6
                ' Last column of the mark table when each assessment takes three columns: 3
                ' assessments give 3*3+6-1 = 14, column N.
                Dim KeepSubjectLastColNo As Integer = (dtPromotedAssessments.Rows.Count * 3) + SubjectLastColNo - 1
                ' Last column when each assessment takes four columns: 3 assessments give 3*4+6-1
                ' = 17, column Q.
                Dim KeepDivSubjectLastColNo As Integer = (dtPromotedAssessments.Rows.Count * 4) + SubjectLastColNo - 1
                ' SubjectRowNo is the first subject row. Each total sums from here down to the
                ' last promoted subject row.
                SubjectRowNo = PDFRowNo + 1
                ' Subject and header cells in F to Z are formatted as text, so values such as
                ' "38/50" are kept as written and not turned into dates or fractions.
                xlMarkSheet.Range("F" & PDFRowNo, "Z" & PDFRowNo + dtPromotedSubject.Rows.Count + 1).Cells.NumberFormat = "@"
                For Subject As Integer = 0 To dtPromotedSubject.Rows.Count - 1
                    ' Each subject row starts its blocks back at column F.
                    LastAssessmentColNo = 6
                    ' A row for this student in dtStudentOptionDetails supplies the subject name
                    ' and short name. Otherwise the course subject's own names are used.
                    Dim drSubArr As DataRow() = dtStudentOptionDetails.Select("CourseSubjectId=" & dtPromotedSubject.Rows(Subject).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo"))
                    ' Every promoted subject gets its own row, even when the student has no marks
                    ' in it. A missing mark just leaves that block empty.
                    PDFRowNo = PDFRowNo + 1
                    DefaultColor = "231,227,249"
                    xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).Interior.Color = RGB(231, 227, 249)
                    ' One model row per promoted subject, directly below the assessment-name row.
                    SubjectWiseAssessSlNo = SubjectWiseAssessSlNo + 1
                    If drSubArr.Length > 0 Then
                        ' The full subject name is merged over C to E on the card, while the short
                        ' name labels the subject in the chart data.
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, False, 11, False, drSubArr(0).Item("SubjectName"), False, DefaultColor, False)
                        xlModel.Cells(SubjectWiseAssessSlNo, 1).Value = drSubArr(0).Item("ShortName")
                    Else
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, False, 11, False, dtPromotedSubject.Rows(Subject).Item("SubjectName"), False, DefaultColor, False)
                        xlModel.Cells(SubjectWiseAssessSlNo, 1).Value = dtPromotedSubject.Rows(Subject).Item("ShortName")
                    End If

                    ' The model column restarts at B for each subject row, so the values sit under
                    ' the assessment names written earlier.
                    ColWiseSubjectColNo = 2
                    For Assess As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                        ' blnMaxMark is worked out again for each assessment, so the cell format
                        ' matches the caption written in the header.
                        blnMaxMark = False
                        ' A new table for each assessment, so the distinct-MaxMark check sees only
                        ' that assessment's course rows.
                        Dim dtTable As New DataTable
                        Dim drAssessArr As DataRow() = dtCoursesWiseAss.Select("TrialId=" & strSQL(dtPromotedAssessments.Rows(Assess).Item("TrialId")))
                        If drAssessArr.Length > 0 Then
                            dtTable = drAssessArr.CopyToDataTable
                            dtTable = dtTable.DefaultView.ToTable(True, "MaxMark")
                            If dtTable.Rows.Count = 1 Then
                                blnMaxMark = True
                            End If
                        End If
                        ' TrialName='UT-1' And CourseSubjectId = 1005 And AdmissionNo = 0 And ConsiderPromotion = 'Y'
                        Dim drMarkArry As DataRow() = dtStudentMarkDetails.Select("TrialName='" & dtPromotedAssessments(Assess)("TrialName") & "'" & " And CourseSubjectId=" & dtPromotedSubject.Rows(Subject).Item("CourseSubjectId") & " And AdmissionNo=" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & " And ConsiderPromotion='Y'")
                        ' Even and odd assessment blocks get alternating fills so adjacent blocks
                        ' stand apart.
                        If Assess Mod 2 = 0 Then
                            DefaultColor = "252,213,180"
                        Else
                            DefaultColor = "235,241,222"
                        End If
                        ' The display mode decides both the block width and which stored or
                        ' computed values fill it. Each of the three branches below must move the
                        ' pointer by the width its header used.
                        If rdbBothActualAnConverted.Checked = True Then
                            If drMarkArry.Length > 0 Then
                                ' The chart value is always the stored MarkInPer, whatever the
                                ' display mode. A missing mark row writes an empty value, which
                                ' leaves a gap in the chart.
                                xlModel.Cells(SubjectWiseAssessSlNo, ColWiseSubjectColNo).Value = drMarkArry(0).Item("MarkInPer")
                                ' An absent student ("A") gets abValue in every cell of the block.
                                ' In mark-only mode the converted, % and grade cells are merged
                                ' into one.
                                If drMarkArry(0).Item("Attendance") = "A" Then
                                    ' For an absent student, abValue goes first into the
                                    ' actual-mark column and then into the rest of the block.
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                    Else
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, False, 10, True, abValue, False, DefaultColor, False)
                                    End If
                                Else
                                    If blnMaxMark = True Then
                                        ' With a shared maximum, the caption already states it, so
                                        ' the cell shows only the mark.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")), False, DefaultColor, False)
                                    Else
                                        ' With mixed maxima each cell carries its own maximum, for
                                        ' example "38/50" in one subject and "18/20" in another.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")) & "/" & drMarkArry(0).Item("MaxMark"), False, DefaultColor, False)
                                    End If

                                    ' Converted mark = mark / MaxMark * converted value: 38 of 50
                                    ' converted to 20 gives 15.2. A zero MaxMark gives a Double
                                    ' infinity that cannot be held in the Decimal, so every mark
                                    ' that is not absent needs a non-zero MaxMark.
                                    vtment = Val(drMarkArry(0).Item("Mark")) / Val(drMarkArry(0).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                    ' The converted mark is passed through getOriginalVal before
                                    ' it is written, and that result is what the converted column
                                    ' shows.
                                    vtment = getOriginalVal(vtment)

                                    If chkShowMarkOnly.Checked = False Then
                                        ' The converted mark goes in the second column of the
                                        ' block. The totals loop later reads exactly this column
                                        ' back from the sheet.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, vtment, False, DefaultColor, False)
                                        ' In this mode the % column shows the stored MarkInPer,
                                        ' not a figure recomputed from the converted mark.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, ourRound(drMarkArry(0).Item("MarkInPer")), False, DefaultColor, False)
                                        ' The grade is taken as stored in GradeName. Nothing here
                                        ' derives it from the converted mark.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, False, False, 10, True, drMarkArry(0).Item("GradeName"), False, DefaultColor, False)
                                    Else
                                        ' In mark-only mode the converted mark alone is merged
                                        ' over the converted, % and grade columns.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, False, 10, True, vtment, False, DefaultColor, False)
                                    End If

                                End If
                                ' Four columns per assessment in this mode, whether or not the
                                ' student has a mark, so the next block stays under its header.
                                LastAssessmentColNo = LastAssessmentColNo + 4
                            Else
                                ' No mark row: the model cell gets an empty value, and every cell
                                ' of the block is still written, empty, through the same calls as
                                ' a filled block.
                                xlModel.Cells(SubjectWiseAssessSlNo, ColWiseSubjectColNo).Value = ""
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                If chkShowMarkOnly.Checked = False Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                Else
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, False, 10, True, "", False, DefaultColor, False)
                                End If
                                LastAssessmentColNo = LastAssessmentColNo + 4
                            End If
                        ElseIf rdbConvertedTo.Checked = True Then
                            ' Converted-only mode uses three columns per block: converted mark, %
                            ' and grade.
                            If drMarkArry.Length > 0 Then
                                ' An absent student in this mode gets abValue in all three
                                ' columns, or in one merged cell in mark-only mode.
                                If drMarkArry(0).Item("Attendance") = "A" Then
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                    Else
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, abValue, False, DefaultColor, False)
                                    End If
                                    ' Three columns per assessment in this mode. Every branch must
                                    ' advance by exactly three so the next block lines up with its
                                    ' header.
                                    LastAssessmentColNo = LastAssessmentColNo + 3
                                Else
                                    ' This is the same conversion as in the four-column mode: 38
                                    ' of 50 converted to 20 gives 15.2. The percentage below is
                                    ' taken from this value before it passes through
                                    ' getOriginalVal.
                                    vtment = Val(drMarkArry(0).Item("Mark")) / Val(drMarkArry(0).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                    ' Percentage from the converted mark: 15.2 out of 20 gives 76.
                                    Dim vtmentper As Decimal = Convert.ToDecimal(ourRound(Convert.ToDouble(CDec((vtment / Val(lblConvertedVal.Text)) * 100))))
                                    vtment = getOriginalVal(vtment)

                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, vtment, False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                        ' This % is worked out again from the converted mark
                                        ' rather than read from MarkInPer, unlike the four-column
                                        ' and actual-mark modes.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, vtmentper, False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, drMarkArry(0).Item("GradeName"), False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                    Else
                                        ' In mark-only mode the converted mark is merged over the
                                        ' whole three-column block.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, vtment, False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 3
                                    End If

                                End If
                                ' The chart still gets the stored MarkInPer, not the recomputed
                                ' vtmentper. It is written after the cells, so it is set for
                                ' absent and present rows alike.
                                xlModel.Cells(SubjectWiseAssessSlNo, ColWiseSubjectColNo).Value = drMarkArry(0).Item("MarkInPer")
                            Else
                                xlModel.Cells(SubjectWiseAssessSlNo, ColWiseSubjectColNo).Value = ""
                                If chkShowMarkOnly.Checked = False Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 1
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 1
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 1
                                Else
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, "", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 3
                                End If
                            End If
                        ElseIf rdbActualMark.Checked = True Then
                            ' Actual-mark mode uses three columns per block: the stored mark,
                            ' MarkInPer and GradeName.
                            If drMarkArry.Length > 0 Then
                                ' An absent row shows abValue and moves the pointer three columns,
                                ' in mark-only and full mode alike.
                                If drMarkArry(0).Item("Attendance") = "A" Then
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 3
                                    Else
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, abValue, False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 3
                                    End If
                                Else
                                    If chkShowMarkOnly.Checked = False Then
                                        ' A null mark, percentage or grade shows as an empty cell,
                                        ' and each cell is filled independently of the others.
                                        If IsDBNull(drMarkArry(0).Item("Mark")) = False Then
                                            If blnMaxMark = True Then
                                                ' The bare mark goes under a caption that states the
                                                ' shared maximum.
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")), False, DefaultColor, False)
                                            Else
                                                ' Without a shared maximum, the mark is written as
                                                ' "mark/max", so this cell holds text rather than a
                                                ' number.
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")) & "/" & drMarkArry(0).Item("MaxMark"), False, DefaultColor, False)
                                            End If

                                        Else
                                            ' A null mark writes an empty cell. The pointer still
                                            ' moves on by one.
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        End If
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                        ' MarkInPer is rounded with ourRound for display. The
                                        ' chart gets the value as stored.
                                        If IsDBNull(drMarkArry(0).Item("MarkInPer")) = False Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, ourRound(drMarkArry(0).Item("MarkInPer")), False, DefaultColor, False)

                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        End If
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                        If IsDBNull(drMarkArry(0).Item("GradeName")) = False Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, drMarkArry(0).Item("GradeName"), False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        End If
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                    Else
                                        If IsDBNull(drMarkArry(0).Item("Mark")) = False Then
                                            If blnMaxMark = True Then
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")), False, DefaultColor, False)
                                            Else
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")) & "/" & drMarkArry(0).Item("MaxMark"), False, DefaultColor, False)
                                            End If

                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, "", False, DefaultColor, False)
                                        End If
                                        LastAssessmentColNo = LastAssessmentColNo + 3
                                    End If

                                End If
                                ' The model gets MarkInPer for absent and present rows alike,
                                ' after the block is written.
                                xlModel.Cells(SubjectWiseAssessSlNo, ColWiseSubjectColNo).Value = drMarkArry(0).Item("MarkInPer")
                            Else
                                ' No mark for this subject and assessment: the model cell is
                                ' emptied, and three empty cells, or one merged cell, keep the
                                ' block aligned.
                                xlModel.Cells(SubjectWiseAssessSlNo, ColWiseSubjectColNo).Value = ""
                                If chkShowMarkOnly.Checked = False Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 1
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 1
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 1
                                Else
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, "", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 3
                                End If
                            End If

                        End If
                        ColWiseSubjectColNo = ColWiseSubjectColNo + 1
                    Next

                Next
                ' From here the card moves from the subject rows to the summary rows: totals,
                ' ranks and attendance.
                pgBarAssessment.Value = 50 : lblStudPer.Text = "50% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                ' TotalObtainedMark collects one block's column sum. It starts at zero and is set
                ' back to zero after each block is written, so each assessment's total starts
                ' fresh.
                Dim TotalObtainedMark, ActSubjectMark As Decimal
                ' The chart data ends at the last promoted subject row, so additional subjects
                ' written later stay out of the chart.
                Dim CurrentSubRow As Integer = SubjectWiseAssessSlNo
                ' AttendanceRowNo is the last promoted subject row. The total sums stop here, so
                ' additional subjects are never totalled.
                AttendanceRowNo = PDFRowNo
                ' The totals row is optional. Without it, the table goes straight on to ranks or
                ' attendance.
                If chkShowTotal.Checked = True Then
                    If rdbBothActualAnConverted.Checked = True Then '#########################             IF ACTUAL AND CONVERTED MARK IS CHECKED                ##########################
                        PDFRowNo = PDFRowNo + 1
                        ' This first figure, subjects times the converted value, is replaced
                        ' inside the loop by a per-assessment maximum before it is used.
                        grandtotalMarks = (dtPromotedSubject.Rows.Count * (Val(lblConvertedVal.Text)))
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                        DefaultColor = "204,192,218"
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Total", False, DefaultColor, False)
                        Dim drRowArr() As DataRow

                        ' AssessSubRowSno is the index into dtPromotedAssessments for the block
                        ' the loop is on. It moves on by one per pass.
                        Dim AssessSubRowSno As Integer = 0
                        ' Each pass covers one four-column assessment block (actual, converted, %,
                        ' grade). The body bumps the loop variable: first by one, so the sum reads
                        ' the converted column, then by two more. Next adds the fourth. With three
                        ' assessments the passes start at 6, 10 and 14 and stop after column 17,
                        ' which is KeepDivSubjectLastColNo.
                        For AssIndex As Integer = SubjectLastColNo To (KeepDivSubjectLastColNo)
                            ' Moves from the actual-mark column to the converted-mark column of
                            ' the block. Only converted marks are added, because the actual column
                            ' can hold "mark/max" text.
                            AssIndex = AssIndex + 1
                            ' Totals are read back from the cells already written, from the first
                            ' subject row down to the last promoted subject row. Empty cells and
                            ' text, such as the absent marker or "38/50", count as zero.
                            For SubjectIndex As Integer = SubjectRowNo To AttendanceRowNo
                                ' Cells are read back one at a time through COM, so the total
                                ' reflects exactly what was written above, including empty and
                                ' absent cells.
                                Dim xlCurrRange As Excel.Range = xlMarkSheet.Cells(SubjectIndex, AssIndex)
                                ' An empty cell reads as Nothing and counts as zero.
                                If xlCurrRange.Value = Nothing Then
                                    ActSubjectMark = 0
                                ElseIf Not IsNumeric(xlCurrRange.Value) Then
                                    ActSubjectMark = 0
                                Else
                                    ' IsNumeric accepts numeric text as well as numbers, so a
                                    ' converted mark held as text in these text-formatted columns
                                    ' still adds to the total.
                                    ActSubjectMark = xlCurrRange.Value
                                End If
                                TotalObtainedMark = TotalObtainedMark + ActSubjectMark

                            Next
                            ' AssessSubRowSno walks dtPromotedAssessments in step with the column
                            ' blocks. The maximum is the number of subjects carrying this
                            ' assessment times the converted value: 5 subjects at 20 give 100, so
                            ' a total of 72 shows 72%.
                            drRowArr = dtPromotedSubjectAssessments.Select("TrialId=" & dtPromotedAssessments.Rows(AssessSubRowSno).Item("TrialId"))
                            ' The maximum depends on how many subjects carry this assessment in
                            ' dtPromotedSubjectAssessments, not on how many the student has marks
                            ' in. Missing marks therefore lower the percentage.
                            grandtotalMarks = (drRowArr.Length * (Val(lblConvertedVal.Text)))

                            If chkShowMarkOnly.Checked = False Then
                                ' The total goes in the converted column of the block, under the
                                ' converted marks it sums.
                                setCellValues(xlMarkSheet, getExcelColumnChar(AssIndex) & PDFRowNo, getExcelColumnChar(AssIndex) & PDFRowNo, False, True, 10, True, getOriginalVal(TotalObtainedMark), False, DefaultColor, False)

                                ' When no subject carries this assessment, the percentage is set
                                ' to 0 instead of dividing by zero.
                                If grandtotalMarks = 0 Then
                                    grandAveragemark = 0
                                Else
                                    ' Example: a total of 72 against a maximum of 100 gives 72,
                                    ' and the figure shown is passed through ourRound.
                                    grandAveragemark = TotalObtainedMark / (grandtotalMarks) * 100
                                End If
                                ' AssIndex moves to the % column and then to the grade column.
                                ' With the step of one at Next, this lands on the first column of
                                ' the next block.
                                AssIndex = AssIndex + 1
                                setCellValues(xlMarkSheet, getExcelColumnChar(AssIndex) & PDFRowNo, getExcelColumnChar(AssIndex) & PDFRowNo, False, True, 10, True, ourRound(grandAveragemark), False, DefaultColor, False)
                                AssIndex = AssIndex + 1
                                ' The grade is looked up from the unrounded percentage, not from
                                ' the rounded figure shown beside it.
                                gradeName = getGrade(grandAveragemark)
                                setCellValues(xlMarkSheet, getExcelColumnChar(AssIndex) & PDFRowNo, getExcelColumnChar(AssIndex) & PDFRowNo, False, True, 10, True, gradeName, False, DefaultColor, False)
                                TotalObtainedMark = 0
                                AssessSubRowSno = AssessSubRowSno + 1
                            Else
                                ' In mark-only mode the total spans the converted, % and grade
                                ' columns as one merged cell, and no percentage or grade is worked
                                ' out. Adding 2 here and 1 at Next moves AssIndex from 7 to 10,
                                ' the converted column's block start.
                                setCellValues(xlMarkSheet, getExcelColumnChar(AssIndex) & PDFRowNo, getExcelColumnChar(AssIndex + 2) & PDFRowNo, True, True, 10, True, getOriginalVal(TotalObtainedMark), False, DefaultColor, False)
                                AssIndex = AssIndex + 2
                                AssessSubRowSno = AssessSubRowSno + 1
                                TotalObtainedMark = 0
                            End If
                        Next
                        pgBarAssessment.Value = 60 : lblStudPer.Text = "60% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                    ElseIf rdbConvertedTo.Checked = True Then              '#########################             IF CONVERTED MARK IS CHECKED                ##########################
                        ' Converted-only totals work like the four-column case. Here the loop
                        ' starts on the converted column itself, because it is the first column of
                        ' each block.
                        PDFRowNo = PDFRowNo + 1
                        grandtotalMarks = (dtPromotedSubject.Rows.Count * (Val(lblConvertedVal.Text)))
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                        DefaultColor = "204,192,218"
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Total", False, DefaultColor, False)
                        Dim drRowArr() As DataRow

                        Dim AssessSubRowSno As Integer = 0
                        ' Each pass covers one three-column block (converted mark, %, grade)
                        ' starting at column 6. The body moves two columns on and Next adds the
                        ' third. With three assessments the passes start at 6, 9 and 12 and end at
                        ' 14, which is KeepSubjectLastColNo.
                        For AssIndex As Integer = SubjectLastColNo To KeepSubjectLastColNo
                            ' AssIndex is the converted-mark column here. Additional-subject rows
                            ' lie below AttendanceRowNo and are never read.
                            For SubjectIndex As Integer = SubjectRowNo To AttendanceRowNo
                                Dim xlCurrRange As Excel.Range = xlMarkSheet.Cells(SubjectIndex, AssIndex)
                                If xlCurrRange.Value = Nothing Then
                                    ActSubjectMark = 0
                                ElseIf Not IsNumeric(xlCurrRange.Value) Then
                                    ActSubjectMark = 0
                                Else
                                    ActSubjectMark = xlCurrRange.Value

                                End If
                                TotalObtainedMark = TotalObtainedMark + ActSubjectMark

                            Next
                            drRowArr = dtPromotedSubjectAssessments.Select("TrialId=" & dtPromotedAssessments.Rows(AssessSubRowSno).Item("TrialId"))
                            grandtotalMarks = (drRowArr.Length * (Val(lblConvertedVal.Text)))

                            If chkShowMarkOnly.Checked = False Then
                                ' The total goes in the first column of the block, with % and
                                ' grade in the next two.
                                setCellValues(xlMarkSheet, getExcelColumnChar(AssIndex) & PDFRowNo, getExcelColumnChar(AssIndex) & PDFRowNo, False, True, 10, True, getOriginalVal(TotalObtainedMark), False, DefaultColor, False)

                                If grandtotalMarks = 0 Then
                                    grandAveragemark = 0
                                Else
                                    grandAveragemark = TotalObtainedMark / (grandtotalMarks) * 100
                                End If
                                AssIndex = AssIndex + 1
                                setCellValues(xlMarkSheet, getExcelColumnChar(AssIndex) & PDFRowNo, getExcelColumnChar(AssIndex) & PDFRowNo, False, True, 10, True, ourRound(grandAveragemark), False, DefaultColor, False)
                                AssIndex = AssIndex + 1
                                gradeName = getGrade(grandAveragemark)
                                setCellValues(xlMarkSheet, getExcelColumnChar(AssIndex) & PDFRowNo, getExcelColumnChar(AssIndex) & PDFRowNo, False, True, 10, True, gradeName, False, DefaultColor, False)
                                TotalObtainedMark = 0
                                AssessSubRowSno = AssessSubRowSno + 1
                            Else
                                ' Mark-only: one merged total over the block. AssIndex + 2 plus
                                ' Next moves it from 6 to 9.
                                setCellValues(xlMarkSheet, getExcelColumnChar(AssIndex) & PDFRowNo, getExcelColumnChar(AssIndex + 2) & PDFRowNo, True, True, 10, True, getOriginalVal(TotalObtainedMark), False, DefaultColor, False)
                                AssIndex = AssIndex + 2
                                AssessSubRowSno = AssessSubRowSno + 1
                                TotalObtainedMark = 0
                            End If
                        Next
                        pgBarAssessment.Value = 60 : lblStudPer.Text = "60% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                    Else                                       '#########################             IF ACTUAL MARK IS CHECKED                ##########################
                        ' Actual-mark totals do not read the sheet. They sum the stored marks for
                        ' each assessment instead.
                        PDFRowNo = PDFRowNo + 1
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & (PDFRowNo)).Interior.Color = RGB(204, 192, 218)
                        DefaultColor = "204,192,218"
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Total", False, DefaultColor, False)
                        Dim drStudMarkArr() As DataRow
                        Dim dtSubjectMark As New DataTable
                        ' subTotalMaxMark counts rows. The maximum itself comes from
                        ' PromotedMaxMark.
                        Dim subTotalMaxMark As Integer
                        Dim subObtainedMark, subAverageMark As Decimal
                        ' AssessSubColNo is the column pointer for this totals row. Every branch
                        ' below moves it on by three per assessment.
                        Dim AssessSubColNo As Integer = SubjectLastColNo
                        blnMaxMark = False
                        Dim gettrialdetails As New DataTable
                        ' Actual-mark totals come straight from dtStudentMarkDetails rather than
                        ' from the sheet, because the cells here can hold "mark/max" text.
                        For assess As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                            blnMaxMark = False
                            ' Every promoted assessment needs at least one row in
                            ' dtCoursesWiseAss, because CopyToDataTable throws on an empty array.
                            Dim dr As DataRow() = dtCoursesWiseAss.Select("TrialId=" & dtPromotedAssessments.Rows(assess).Item("TrialId"))
                            ' subTotalMaxMark is the number of course rows for the assessment. It
                            ' serves as the count of maxima in the percentage below.
                            subTotalMaxMark = dr.Length

                            ' Here the distinct-MaxMark check only decides whether the total is
                            ' shown at all.
                            gettrialdetails = dr.CopyToDataTable
                            gettrialdetails = gettrialdetails.DefaultView.ToTable(True, "MaxMark")
                            If gettrialdetails.Rows.Count = 1 Then
                                PromotedMaxMark = gettrialdetails.Rows(0)("MaxMark")
                                blnMaxMark = True
                            End If

                            ' These are the student's promoted marks for one assessment across all
                            ' subjects. TrialName goes through strSQL here before it enters the
                            ' filter.
                            drStudMarkArr = dtStudentMarkDetails.Select("ConsiderPromotion='Y' AND TrialName=" & strSQL(dtPromotedAssessments.Rows(assess).Item("TrialName")) & " And AdmissionNo=" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & "")
                            If drStudMarkArr.Length > 0 Then
                                dtSubjectMark = drStudMarkArr.CopyToDataTable
                                For assessMark As Integer = 0 To dtSubjectMark.Rows.Count - 1
                                    ' Null marks add nothing to the total.
                                    If Not IsDBNull(dtSubjectMark.Rows(assessMark).Item("Mark")) Then
                                        ' Absent rows are not left out by this loop. Only null
                                        ' marks are skipped.
                                        subObtainedMark = subObtainedMark + dtSubjectMark.Rows(assessMark).Item("Mark")
                                    End If
                                Next
                                ' The student's own rows are reduced to their distinct MaxMark
                                ' values to check whether they share one.
                                dtSubjectMark = dtSubjectMark.DefaultView.ToTable(True, "MaxMark")
                                If dtSubjectMark.Rows.Count = 1 Then
                                    PromotedMaxMark = dtSubjectMark.Rows(0)("MaxMark")
                                    ' Percentage = total / (row count * common MaxMark) * 100: 180
                                    ' over 5 rows of 50 gives 180 / 250 * 100 = 72. It is worked
                                    ' out only when the student's rows share one MaxMark.
                                    subAverageMark = subObtainedMark / (subTotalMaxMark * PromotedMaxMark) * 100
                                    gradeName = getGrade(subAverageMark)
                                End If
                                ' The total is shown only when the course rows share one MaxMark.
                                ' Otherwise the block becomes a single blank merged cell.
                                If blnMaxMark = True Then

                                    If chkShowMarkOnly.Checked = False Then
                                        ' Total, percentage and grade go in three separate
                                        ' columns, one column each.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(AssessSubColNo) & PDFRowNo, getExcelColumnChar(AssessSubColNo) & PDFRowNo, False, True, 10, True, getOriginalVal(subObtainedMark), False, DefaultColor, False)
                                        AssessSubColNo = AssessSubColNo + 1
                                        setCellValues(xlMarkSheet, getExcelColumnChar(AssessSubColNo) & PDFRowNo, getExcelColumnChar(AssessSubColNo) & PDFRowNo, False, True, 10, True, ourRound(subAverageMark), False, DefaultColor, False)
                                        AssessSubColNo = AssessSubColNo + 1
                                        setCellValues(xlMarkSheet, getExcelColumnChar(AssessSubColNo) & PDFRowNo, getExcelColumnChar(AssessSubColNo) & PDFRowNo, False, True, 10, True, gradeName, False, DefaultColor, False)
                                        AssessSubColNo = AssessSubColNo + 1
                                    Else
                                        ' Mark-only: the total alone, merged over the three
                                        ' columns of the block.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(AssessSubColNo) & PDFRowNo, getExcelColumnChar(AssessSubColNo + 2) & PDFRowNo, True, True, 10, True, getOriginalVal(subObtainedMark), False, DefaultColor, False)
                                        AssessSubColNo = AssessSubColNo + 3
                                    End If
                                Else
                                    ' The course rows have mixed maxima, so a blank merged block
                                    ' takes the place of a total.
                                    setCellValues(xlMarkSheet, getExcelColumnChar(AssessSubColNo) & PDFRowNo, getExcelColumnChar(AssessSubColNo + 2) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                    AssessSubColNo = AssessSubColNo + 3
                                End If
                            Else
                                ' With no marks for this assessment the block stays empty, and the
                                ' column pointer still moves three on.
                                AssessSubColNo = AssessSubColNo + 3
                            End If
                            ' Reset so each assessment's total starts from zero.
                            subObtainedMark = 0

                        Next
                        pgBarAssessment.Value = 60 : lblStudPer.Text = "60% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                    End If
                End If

                ' The rank section is added when either rank box is ticked. Which rows it holds
                ' depends on which of the two boxes are set.
                If chkShowRank.Checked = True Or chkPercentileRank.Checked = True Then
                    ' The first rank row comes right after the last row written so far: the totals
                    ' row, or the last subject row when totals are off.
                    PDFRowNo = PDFRowNo + 1
                    xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                    DefaultColor = "204,192,218"
                    ' With both boxes ticked there are two rows: Rank first, then Percentile Rank
                    ' on the row below.
                    If chkShowRank.Checked = True And chkPercentileRank.Checked = True Then
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Rank", False, DefaultColor, False)
                        ' Rank values sit under their assessments, so the pointer restarts at F
                        ' and uses the mark table's block widths.
                        LastAssessmentColNo = 6
                        For Assess As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                            ' Rank values come from dtRank, matched on the student and the
                            ' assessment. A missing or null rank leaves the block blank.
                            Dim drRankArray As DataRow() = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & " And TrialId=" & dtPromotedAssessments.Rows(Assess).Item("TrialId"))
                            ' With no rank row for this student and assessment, the block is left
                            ' untouched, but the pointer still moves on below.
                            If drRankArray.Length > 0 Then
                                ' rdbCourseWiseRank selects the course rank columns. Otherwise the
                                ' division rank columns are used.
                                If rdbCourseWiseRank.Checked = True Then
                                    If Not IsDBNull(drRankArray(0).Item("CourseRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            ' Text format is set before the "rank/count" value is
                                            ' written so Excel keeps it as typed; a value such as
                                            ' 3/12 would otherwise be read as a date.
                                            xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo).Cells.NumberFormat = "@"
                                            ' Course and division ranks are both shown over the
                                            ' same studentCount, for example "3/40".
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("CourseRank") & "/" & studentCount, False, DefaultColor, False)
                                        Else
                                            xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo).Cells.NumberFormat = "@"
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("CourseRank") & "/" & studentCount, False, DefaultColor, False)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        End If

                                    End If
                                Else
                                    If Not IsDBNull(drRankArray(0).Item("DivisionRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo).Cells.NumberFormat = "@"
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("DivisionRank") & "/" & studentCount, False, DefaultColor, False)
                                        Else
                                            xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo).Cells.NumberFormat = "@"
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("DivisionRank") & "/" & studentCount, False, DefaultColor, False)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        End If
                                    End If
                                End If
                            End If

                            ' The pointer advances by the block width even when nothing is
                            ' written, keeping each value under its assessment.
                            If rdbBothActualAnConverted.Checked = True Then
                                LastAssessmentColNo = LastAssessmentColNo + 4
                            Else
                                LastAssessmentColNo = LastAssessmentColNo + 3
                            End If
                        Next
                        ' The percentile row sits directly below the rank row and gets the same
                        ' fill.
                        PDFRowNo = PDFRowNo + 1
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                        DefaultColor = "204, 192, 218"

                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Percentile Rank", False, DefaultColor, False)
                        ' The percentile row restarts at column F.
                        LastAssessmentColNo = 6
                        For Assess As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                            Dim drRankArray As DataRow() = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & " And TrialId=" & dtPromotedAssessments.Rows(Assess).Item("TrialId"))
                            If drRankArray.Length > 0 Then
                                If rdbCourseWiseRank.Checked = True Then
                                    ' The percentile rank is shown only when the matching plain
                                    ' rank is present.
                                    If Not IsDBNull(drRankArray(0).Item("CourseRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            ' The percentile value is written as stored in
                                            ' CoursePercRank, with no text format and no count.
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("CoursePercRank"), False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("CoursePercRank"), False, DefaultColor, False)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        End If

                                    End If
                                Else
                                    If Not IsDBNull(drRankArray(0).Item("DivisionRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("DivisionPercRank"), False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("DivisionPercRank"), False, DefaultColor, False)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        End If
                                    End If
                                End If
                            End If

                            If rdbBothActualAnConverted.Checked = True Then
                                LastAssessmentColNo = LastAssessmentColNo + 4
                            Else
                                LastAssessmentColNo = LastAssessmentColNo + 3
                            End If
                        Next
                    ElseIf chkShowRank.Checked = True Then
                        ' Rank only: the heading goes on the row opened above.
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Rank", False, DefaultColor, False)
                        LastAssessmentColNo = 6
                        For Assess As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                            Dim drRankArray As DataRow() = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & " And TrialId=" & dtPromotedAssessments.Rows(Assess).Item("TrialId"))
                            If drRankArray.Length > 0 Then
                                If rdbCourseWiseRank.Checked = True Then
                                Else
                                End If
                            End If
                            If rdbBothActualAnConverted.Checked = True Then
                                LastAssessmentColNo = LastAssessmentColNo + 4
                            Else
                                LastAssessmentColNo = LastAssessmentColNo + 3
                            End If
                        Next
                    ElseIf chkPercentileRank.Checked = True Then
                        ' Percentile only: the heading goes on the row opened above, and each
                        ' block is filled the same way as the second row of the combined case.
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Percentile Rank", False, DefaultColor, False)
                        LastAssessmentColNo = 6
                        For Assess As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                            Dim drRankArray As DataRow() = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & " And TrialId=" & dtPromotedAssessments.Rows(Assess).Item("TrialId"))
                            If drRankArray.Length > 0 Then
                                If rdbCourseWiseRank.Checked = True Then
                                    If Not IsDBNull(drRankArray(0).Item("CourseRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("CoursePercRank"), False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("CoursePercRank"), False, DefaultColor, False)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        End If

                                    End If
                                Else
                                    If Not IsDBNull(drRankArray(0).Item("DivisionRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("DivisionPercRank"), False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, drRankArray(0).Item("DivisionPercRank"), False, DefaultColor, False)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, "", False, DefaultColor, False)
                                        End If
                                    End If
                                End If
                            End If
                            If rdbBothActualAnConverted.Checked = True Then
                                LastAssessmentColNo = LastAssessmentColNo + 4
                            Else
                                LastAssessmentColNo = LastAssessmentColNo + 3
                            End If
                        Next
                    End If
                End If

                'Attendance add
                getStudentAttendance(dtStudentPersonalDetails.Rows(k).Item("AdmissionNo"))
                ' Attendance adds two rows: NoofDays/MaxDays, then the percentage. The second row
                ' is written at PDFRowNo + 1, and PDFRowNo moves onto it after the loop.
                If dtAttendance.Rows.Count > 0 Then
                    ' Attendance is added only when dtAttendance has rows after the lookup. The
                    ' check is for any row at all, so a student with attendance for only some
                    ' assessments still gets both rows, with the other blocks left blank.
                    PDFRowNo = PDFRowNo + 1
                    xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                    setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Attendance", False, DefaultColor, False)

                    ' The second attendance row gets an explicit height of 14.25 points.
                    xlMarkSheet.Rows(PDFRowNo + 1).RowHeight = 14.25 'Assign Height for the row

                    xlMarkSheet.Range("C" & PDFRowNo + 1, tablelines & PDFRowNo + 1).Interior.Color = RGB(204, 192, 218)
                    setCellValues(xlMarkSheet, "C" & PDFRowNo + 1, "E" & PDFRowNo + 1, True, True, 10, False, "Attendance %", False, DefaultColor, False)
                    ' Attendance blocks follow the mark table's widths, so each value sits under
                    ' its assessment.
                    LastAssessmentColNo = 6
                    For Assess As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                        ' The filter matches both the student and the assessment's TrialId. Only
                        ' the first match is used.
                        Dim drAttendanceArray As DataRow() = dtAttendance.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & " AND TrialId =" & dtPromotedAssessments.Rows(Assess).Item("TrialId"))
                        If drAttendanceArray.Length > 0 Then
                            Dim dtAttend As New DataTable
                            ' The matches are copied into a table, and its first row supplies the
                            ' days and the percentage.
                            dtAttend = drAttendanceArray.CopyToDataTable
                            If rdbBothActualAnConverted.Checked = True Then
                                If chkShowMarkOnly.Checked = False Then
                                    ' Text format keeps the "days/days" values and the percentage
                                    ' strings from being converted.
                                    xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo).Cells.NumberFormat = "@"
                                    xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1).Cells.NumberFormat = "@"
                                    ' Days attended and maximum days are each passed through
                                    ' getTwoDecimals, joined with a slash and merged over the
                                    ' whole block.
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, False, 10, True, getTwoDecimals(dtAttend.Rows(0)("NoofDays")) & "/" & getTwoDecimals(dtAttend.Rows(0)("MaxDays")), False, DefaultColor, False)
                                    ' The percentage row shows AttPercentage through
                                    ' getTwoDecimals, followed by a percent sign, merged over the
                                    ' whole block.
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1, True, False, 10, True, getTwoDecimals(dtAttend.Rows(0)("AttPercentage")) & "%", False, DefaultColor, False)
                                    ' The mark-only branch below writes the same cells, so
                                    ' attendance looks the same whichever mark-only setting is
                                    ' chosen.
                                    LastAssessmentColNo = LastAssessmentColNo + 4
                                Else
                                    xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo).Cells.NumberFormat = "@"
                                    xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1).Cells.NumberFormat = "@"
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, False, 10, True, getTwoDecimals(dtAttend.Rows(0)("NoofDays")) & "/" & getTwoDecimals(dtAttend.Rows(0)("MaxDays")), False, DefaultColor, False)
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1, True, False, 10, True, getTwoDecimals(dtAttend.Rows(0)("AttPercentage")) & "%", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 4
                                End If
                            Else
                                If chkShowMarkOnly.Checked = False Then
                                    xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo).Cells.NumberFormat = "@"
                                    xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1).Cells.NumberFormat = "@"
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, getTwoDecimals(dtAttend.Rows(0)("NoofDays")) & "/" & getTwoDecimals(dtAttend.Rows(0)("MaxDays")), False, DefaultColor, False)
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, True, False, 10, True, getTwoDecimals(dtAttend.Rows(0)("AttPercentage")) & "%", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 3
                                Else
                                    xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo).Cells.NumberFormat = "@"
                                    xlMarkSheet.Range(getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1).Cells.NumberFormat = "@"

                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, getTwoDecimals(dtAttend.Rows(0)("NoofDays")) & "/" & getTwoDecimals(dtAttend.Rows(0)("MaxDays")), False, DefaultColor, False)
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, True, False, 10, True, getTwoDecimals(dtAttend.Rows(0)("AttPercentage")) & "%", False, DefaultColor, False)
                                    LastAssessmentColNo = LastAssessmentColNo + 3
                                End If
                            End If
                        Else
                            ' No attendance for this assessment: the block is skipped, but the
                            ' pointer still moves on.
                            If rdbBothActualAnConverted.Checked = True Then
                                LastAssessmentColNo = LastAssessmentColNo + 4
                            Else
                                LastAssessmentColNo = LastAssessmentColNo + 3
                            End If
                        End If
                    Next
                    ' PDFRowNo moves onto the percentage row, the last row the loop wrote.
                    PDFRowNo = PDFRowNo + 1
                End If

                ' Additional subjects (ConsiderPromotion 'N') get their own header and rows. They
                ' sit outside both the totals and the chart data.
                If dtNotPromotedSubject.Rows.Count > 0 Then
                    ' The additional-subject header reuses the block layout, so the pointer starts
                    ' at F.
                    LastAssessmentColNo = 6
                    PDFRowNo = PDFRowNo + 1
                    xlMarkSheet.Rows(PDFRowNo).RowHeight = 1.5 ' As per requirement in pdf " Additional Subject" row is written below to coursewise rank and attendence so I taken a row for giving a small gap. That's why row height is given very small. 
                    PDFRowNo = PDFRowNo + 1
                    ' The orange marker matches the other section headings.
                    xlMarkSheet.Cells(PDFRowNo, 3).Interior.Color = RGB(226, 107, 10)
                    DefaultColor = "177, 160, 199"
                    setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, True, 10, False, "Addl.Subjects", False, DefaultColor, False)
                    ' The caption cell below "Addl.Subjects" is written with an empty value, so
                    ' both header rows have a merged C to E cell.
                    setCellValues(xlMarkSheet, "C" & PDFRowNo + 1, "E" & PDFRowNo + 1, True, True, 10, False, "", False, DefaultColor, False)
                    xlMarkSheet.Range("F" & PDFRowNo, "Z" & PDFRowNo + dtNotPromotedSubject.Rows.Count + 1).Cells.NumberFormat = "@"
                    ' The additional-subject header follows the same block layout as the main
                    ' header, starting again at column 6.
                    For nprmAssess As Integer = 0 To dtNotPromotedAssessments.Rows.Count - 1
                        DefaultColor = "204, 192, 218"
                        ' The band over both header rows is painted on every pass, over the same
                        ' range each time.
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo + 1).Interior.Color = RGB(204, 192, 218)

                        If rdbBothActualAnConverted.Checked = True Then
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, True, 10, True, dtNotPromotedAssessments.Rows(nprmAssess).Item("TrialName"), False, DefaultColor, False)
                            ' Additional-subject captions are always plain "Mark", with no
                            ' maximum, which matches the "mark/max" values written below.
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, True, False, 10, True, "Mark", False, DefaultColor, False)
                            If chkShowMarkOnly.Checked = False Then
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo + 1, False, False, 10, True, "Mark" & " (" & lblConvertedVal.Text & ")", True, DefaultColor, False)
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, False, False, 10, True, " %", False, DefaultColor, False)
                                xlMarkSheet.Cells(PDFRowNo + 1, LastAssessmentColNo + 2).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1, False, False, 10, True, "Gr.", False, DefaultColor, False)
                            Else
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo + 1, True, False, 10, True, "Mark" & " (" & lblConvertedVal.Text & ")", True, DefaultColor, False)
                            End If

                            LastAssessmentColNo = LastAssessmentColNo + 4
                        Else
                            ' The three-column layout of the additional-subject header mirrors the
                            ' main header.
                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, True, 10, True, dtNotPromotedAssessments.Rows(nprmAssess).Item("TrialName"), False, DefaultColor, False)
                            If chkShowMarkOnly.Checked = False Then
                                If rdbConvertedTo.Checked = True Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, False, False, 10, True, "Mark" & " (" & lblConvertedVal.Text & ")", True, DefaultColor, False)
                                ElseIf rdbActualMark.Checked = True Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, True, False, 10, True, "Mark", False, DefaultColor, False)
                                End If
                                LastAssessmentColNo = LastAssessmentColNo + 1
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, False, False, 10, True, " %", False, DefaultColor, False)
                                xlMarkSheet.Cells(PDFRowNo + 1, LastAssessmentColNo).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                                LastAssessmentColNo = LastAssessmentColNo + 1
                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, False, False, 10, True, "Gr.", False, DefaultColor, False)
                                LastAssessmentColNo = LastAssessmentColNo + 1
                            Else
                                If rdbConvertedTo.Checked = True Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, True, False, 10, True, "Mark" & " (" & lblConvertedVal.Text & ")", True, DefaultColor, False)
                                ElseIf rdbActualMark.Checked = True Then
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo + 1, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo + 1, True, False, 10, True, "Mark", False, DefaultColor, False)
                                End If
                                LastAssessmentColNo = LastAssessmentColNo + 3
                            End If
                        End If

                    Next
                    ' Moves onto the second header row. The subject loop moves on again before its
                    ' first row.
                    PDFRowNo = PDFRowNo + 1


                    LastAssessmentColNo = 6
                    For NonPromotedSubject As Integer = 0 To dtNotPromotedSubject.Rows.Count - 1
                        LastAssessmentColNo = 6
                        ' A row for this student in dtStudentOptionDetails supplies the subject
                        ' name when there is one, as for promoted subjects.
                        Dim drSubArr As DataRow() = dtStudentOptionDetails.Select("CourseSubjectId=" & dtNotPromotedSubject.Rows(NonPromotedSubject).Item("CourseSubjectId") & " And AdmissionNo=" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo"))
                        PDFRowNo = PDFRowNo + 1
                        DefaultColor = "231,227,249"
                        xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).Interior.Color = RGB(231, 227, 249)
                        ' The model row counter still advances for each additional subject, though
                        ' nothing is written to xlModel for them.
                        SubjectWiseAssessSlNo = SubjectWiseAssessSlNo + 1
                        If drSubArr.Length > 0 Then
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, False, 11, False, drSubArr(0).Item("SubjectName"), False, DefaultColor, False)
                        Else
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, "E" & PDFRowNo, True, False, 11, False, dtNotPromotedSubject.Rows(NonPromotedSubject).Item("SubjectName"), False, DefaultColor, False)
                        End If
                        ColWiseSubjectColNo = 2
                        For nprmAssess As Integer = 0 To dtNotPromotedAssessments.Rows.Count - 1
                            ' Only marks flagged ConsiderPromotion 'N' are taken for additional
                            ' subjects, the counterpart of the 'Y' filter used for promoted marks.
                            Dim drMarkArry As DataRow() = dtStudentMarkDetails.Select("TrialName='" & dtNotPromotedAssessments(nprmAssess)("TrialName") & "'" & " And CourseSubjectId=" & dtNotPromotedSubject.Rows(NonPromotedSubject).Item("CourseSubjectId") & " And AdmissionNo=" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & " And ConsiderPromotion='N'")
                            If nprmAssess Mod 2 = 0 Then
                                DefaultColor = "252,213,180"
                            Else
                                DefaultColor = "235,241,222"
                            End If
                            ' The three display modes mirror the promoted subject rows, with the
                            ' same block widths, so values sit under the additional header.
                            If rdbBothActualAnConverted.Checked = True Then
                                If drMarkArry.Length > 0 Then
                                    If drMarkArry(0).Item("Attendance") = "A" Then
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        If chkShowMarkOnly.Checked = False Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, False, 10, True, abValue, False, DefaultColor, False)
                                        End If
                                    Else
                                        ' Additional subjects always show "mark/max", with no
                                        ' single-maximum caption.
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")) & "/" & drMarkArry(0).Item("MaxMark"), False, DefaultColor, False)

                                        ' This is the same conversion as for promoted subjects,
                                        ' but these values are never summed into a total.
                                        vtment = Val(drMarkArry(0).Item("Mark")) / Val(drMarkArry(0).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                        vtment = getOriginalVal(vtment)

                                        If chkShowMarkOnly.Checked = False Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, vtment, False, DefaultColor, False)
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, ourRound(drMarkArry(0).Item("MarkInPer")), False, DefaultColor, False)
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, False, False, 10, True, drMarkArry(0).Item("GradeName"), False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, False, 10, True, vtment, False, DefaultColor, False)
                                        End If
                                    End If
                                    LastAssessmentColNo = LastAssessmentColNo + 4
                                Else
                                    setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                    Else
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 3) & PDFRowNo, True, False, 10, True, "", False, DefaultColor, False)
                                    End If
                                    LastAssessmentColNo = LastAssessmentColNo + 4
                                End If
                            ElseIf rdbConvertedTo.Checked = True Then
                                If drMarkArry.Length > 0 Then
                                    If drMarkArry(0).Item("Attendance") = "A" Then
                                        If chkShowMarkOnly.Checked = False Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, abValue, False, DefaultColor, False)
                                        End If
                                        LastAssessmentColNo = LastAssessmentColNo + 3
                                    Else
                                        vtment = Val(drMarkArry(0).Item("Mark")) / Val(drMarkArry(0).Item("MaxMark")) * Val(lblConvertedVal.Text)
                                        ' As for promoted subjects in this mode, the % column is
                                        ' worked out again from the converted mark.
                                        Dim vtmentper As Decimal = Convert.ToDecimal(ourRound(Convert.ToDouble(CDec((vtment / (Val(lblConvertedVal.Text))) * 100))))
                                        vtment = getOriginalVal(vtment)

                                        If chkShowMarkOnly.Checked = False Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, vtment, False, DefaultColor, False)
                                            LastAssessmentColNo = LastAssessmentColNo + 1
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, vtmentper, False, DefaultColor, False)
                                            LastAssessmentColNo = LastAssessmentColNo + 1
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, drMarkArry(0).Item("GradeName"), False, DefaultColor, False)
                                            LastAssessmentColNo = LastAssessmentColNo + 1
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, vtment, False, DefaultColor, False)
                                            LastAssessmentColNo = LastAssessmentColNo + 3
                                        End If
                                    End If
                                Else
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                    Else
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, "", False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 3
                                    End If
                                End If
                            ElseIf rdbActualMark.Checked = True Then
                                If drMarkArry.Length > 0 Then
                                    If drMarkArry(0).Item("Attendance") = "A" Then
                                        If chkShowMarkOnly.Checked = False Then
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 1) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, False, False, 10, True, abValue, False, DefaultColor, False)
                                            LastAssessmentColNo = LastAssessmentColNo + 3
                                        Else
                                            setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, abValue, False, DefaultColor, False)
                                            LastAssessmentColNo = LastAssessmentColNo + 3
                                        End If
                                    Else
                                        If chkShowMarkOnly.Checked = False Then
                                            If IsDBNull(drMarkArry(0).Item("Mark")) = False Then
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")) & "/" & drMarkArry(0).Item("MaxMark"), False, DefaultColor, False)
                                            Else
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                            End If
                                            LastAssessmentColNo = LastAssessmentColNo + 1
                                            If IsDBNull(drMarkArry(0).Item("MarkInPer")) = False Then
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, ourRound(drMarkArry(0).Item("MarkInPer")), False, DefaultColor, False)
                                            Else
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                            End If
                                            LastAssessmentColNo = LastAssessmentColNo + 1
                                            If IsDBNull(drMarkArry(0).Item("GradeName")) = False Then
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, drMarkArry(0).Item("GradeName"), False, DefaultColor, False)
                                            Else
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                            End If
                                            LastAssessmentColNo = LastAssessmentColNo + 1
                                        Else
                                            If IsDBNull(drMarkArry(0).Item("Mark")) = False Then
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, getOriginalVal(drMarkArry(0).Item("Mark")) & "/" & drMarkArry(0).Item("MaxMark"), False, DefaultColor, False)
                                            Else
                                                setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, "", False, DefaultColor, False)
                                            End If
                                            LastAssessmentColNo = LastAssessmentColNo + 3
                                        End If
                                    End If
                                Else
                                    If chkShowMarkOnly.Checked = False Then
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, False, False, 10, True, "", False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 1
                                    Else
                                        setCellValues(xlMarkSheet, getExcelColumnChar(LastAssessmentColNo) & PDFRowNo, getExcelColumnChar(LastAssessmentColNo + 2) & PDFRowNo, True, False, 10, True, "", False, DefaultColor, False)
                                        LastAssessmentColNo = LastAssessmentColNo + 3
                                    End If
                                End If
                            End If
                            ' ColWiseSubjectColNo moves on here as well, but no xlModel cell is
                            ' written for additional subjects.
                            ColWiseSubjectColNo = ColWiseSubjectColNo + 1
                        Next
                    Next
                End If
                ' AvgRowNo is the last row of the whole table, after totals, ranks, attendance and
                ' additional subjects, so the grid covers all of them.
                AvgRowNo = PDFRowNo
                DefaultColor = "166,166,166"
                If rdbBothActualAnConverted.Checked = True Then
                    ' Grid lines run from the assessment header row to the last table row, over C
                    ' to Y (25) or C to Z (26), the same edge as tablelines.
                    xlDrawLines(xlMarkSheet, AssessmentRowNo, AvgRowNo, 3, 25, 1, True, True, True, True, True, True, True, 2, DefaultColor)
                Else
                    xlDrawLines(xlMarkSheet, AssessmentRowNo, AvgRowNo, 3, 26, 1, True, True, True, True, True, True, True, 2, DefaultColor)
                End If
                ' A 3-point gap separates the table from the grade legend.
                PDFRowNo = PDFRowNo + 1
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 3 'Assign Height for the row
                PDFRowNo = PDFRowNo + 1

                DefaultColor = "231, 227, 249"
                ' gradeDet stays empty when there are no grade rows, so the legend row then shows
                ' only its caption.
                Dim gradeDet As String = ""
                If dtGradeDetails.Rows.Count > 0 Then
                    ' Builds the legend as "name : min-max" pairs joined by ", ", as in "A :
                    ' 90-100, B : 80-89".
                    For GradeIndex As Integer = 0 To dtGradeDetails.Rows.Count - 1
                        ' Each grade adds its name, MinPercentage and MaxPercentage. The separator
                        ' is left off after the last entry.
                        gradeDet += dtGradeDetails.Rows(GradeIndex)("GradeName") & " : " & dtGradeDetails.Rows(GradeIndex)("MinPercentage") & "-" & dtGradeDetails.Rows(GradeIndex)("MaxPercentage")
                        If GradeIndex <> dtGradeDetails.Rows.Count - 1 Then
                            gradeDet = gradeDet & ", "
                        End If
                    Next
                    DefaultColor = "231, 227, 249"
                End If
                ' The legend is one merged cell across the full table width.
                setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, False, 10, False, "Grade Description : " & gradeDet, False, DefaultColor, False)
                pgBarAssessment.Value = 70 : lblStudPer.Text = "70% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                ' The grade legend row is hidden in mark-only mode, where no grades are shown.
                If chkShowMarkOnly.Checked = True Then
                    xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).EntireRow.Hidden = True
                End If
                ' showRemarks decides whether the remarks heading and row are added at all.
                ' chkRemarks below only decides whether that row is filled.
                If showRemarks = True Then
                    PDFRowNo = PDFRowNo + 1
                    xlMarkSheet.Rows(PDFRowNo).RowHeight = 3 'Assign Height for the row
                    PDFRowNo = PDFRowNo + 1
                    xlMarkSheet.Cells(PDFRowNo, 3).Interior.Color = RGB(226, 107, 10)
                    DefaultColor = " 177, 160, 199"
                    ' The remarks heading gets the orange marker in C, like the other sections.
                    setCellValues(xlMarkSheet, "D" & PDFRowNo, tablelines & PDFRowNo, True, True, 11, False, "Remarks", False, DefaultColor, False)
                    PDFRowNo = PDFRowNo + 1



                    ' A blank height gives a 2 cm remarks row. Otherwise the text must be a number
                    ' of centimetres.
                    If txtRemarksHeight.Text = "" Then
                        ' When the box is empty, Excel converts 2 centimetres to points for the
                        ' row height.
                        xlMarkSheet.Range("C" & PDFRowNo, "O" & PDFRowNo).RowHeight = appXL.CentimetersToPoints(2)
                    Else
                        xlMarkSheet.Range("C" & PDFRowNo, "O" & PDFRowNo).RowHeight = appXL.CentimetersToPoints(txtRemarksHeight.Text)
                    End If
                    DefaultColor = "231, 227, 249"

                    If chkRemarks.Checked = True Then
                        Dim drTotalArry As DataRow()
                        Dim remarks As String = ""
                        ' Remarks are matched on the admission number only, so every assessment's
                        ' remark for the student ends up in the one row.
                        drTotalArry = dtRemarks.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo"))
                        If drTotalArry.Length > 0 Then
                            ' Each entry ends with a comma and two spaces.
                            For RemarkIndex As Integer = 0 To drTotalArry.Length - 1
                                ' Entries follow the order of the Select result, each as
                                ' TrialName, " : ", then TrialRemarks.
                                remarks += drTotalArry(RemarkIndex).Item("TrialName") & " : " & drTotalArry(RemarkIndex).Item("TrialRemarks") & ",  "
                            Next

                            ' The last three characters are cut off, so "UT-1 : Good,  " becomes
                            ' "UT-1 : Good". A string of three characters or fewer is kept as it
                            ' is.
                            If remarks.Length > 3 Then
                                remarks = remarks.Substring(0, remarks.Length - 3)
                            Else
                                remarks = remarks
                            End If

                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, False, 10, False, remarks, False, DefaultColor, False)
                        Else
                            ' No remark rows for this student: the row is written with the empty
                            ' string.
                            setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, False, 10, False, remarks, False, DefaultColor, False)
                        End If
                    Else
                        ' Remarks not wanted: the row is still written, empty, so its space stays
                        ' on the card.
                        setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, False, 10, False, "", False, DefaultColor, False)
                    End If
                End If

                ' Gap before the signature section.
                PDFRowNo = PDFRowNo + 1
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 3 'Assign Height for the row
                PDFRowNo = PDFRowNo + 1

                xlMarkSheet.Cells(PDFRowNo, 3).Interior.Color = RGB(226, 107, 10)
                DefaultColor = "177, 160, 199"
                ' The signature heading spans D to the table edge, with the orange marker in C.
                setCellValues(xlMarkSheet, "D" & PDFRowNo, tablelines & PDFRowNo, True, True, 11, False, "Signature of", False, DefaultColor, False)

                ' With either signature image, the pictures go two rows below the heading and the
                ' captions two rows further down. For a heading on row 40, the images sit on row
                ' 42 and the captions on row 44, which is also the caption row when there are no
                ' images.
                If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
                    PDFRowNo = PDFRowNo + 2
                    ' The principal's signature goes at column T two rows below the heading, and
                    ' the class teacher's at column D. Without signatures, four rows are left for
                    ' signing by hand.
                    If chkPrinciSignature.Checked = True Then
                        ' The principal's signature is 100 by 30 points, placed at the top-left
                        ' corner of column T.
                        xlMarkSheet.Shapes.AddPicture(signaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, xlMarkSheet.Cells(PDFRowNo, 20).Left, xlMarkSheet.Cells(PDFRowNo, 20).Top, 100, 30)
                        pictureCount = pictureCount + 1
                    End If
                    If chkClassTeacherSignature.Checked = True Then
                        ' The class teacher's signature sits at the left edge of column D. A
                        ' cell's Top depends only on its row, so reading it from column 240 gives
                        ' the same top as column D.
                        xlMarkSheet.Shapes.AddPicture(classTeacherSignaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, xlMarkSheet.Cells(PDFRowNo, 4).Left, xlMarkSheet.Cells(PDFRowNo, 240).Top, 100, 30)
                        pictureCount = pictureCount + 1
                    End If
                    PDFRowNo = PDFRowNo + 2
                Else
                    PDFRowNo = PDFRowNo + 4
                End If
                pgBarAssessment.Value = 80 : lblStudPer.Text = "80% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                ' The caption row under the signatures is passed a white fill value.
                DefaultColor = " 255, 255, 255"
                setCellValues(xlMarkSheet, "D" & PDFRowNo, "G" & PDFRowNo, True, True, 10, False, "Class Teacher", False, DefaultColor, False)
                ' The Parent caption sits between the two signatures, over N and O.
                setCellValues(xlMarkSheet, "N" & PDFRowNo, "O" & PDFRowNo, True, True, 10, False, "Parent", False, DefaultColor, False)
                ' headoftheInstitution is printed in T to V, under the principal's signature.
                setCellValues(xlMarkSheet, "T" & PDFRowNo, "V" & PDFRowNo, True, True, 10, True, headoftheInstitution, False, DefaultColor, False) 'Principal
                ' PDFRowNo moves past the caption row. The date row comes next.
                PDFRowNo = PDFRowNo + 1
                'creation for Graph for the Booklet
                If chkGraph.Checked = True Then
                    Dim cur_chartObject As Excel.ChartObject
                    ' The chart counts as a shape too, which keeps pictureCount equal to the
                    ' sheet's shape count.
                    pictureCount = pictureCount + 1
                    ' The chart's left edge is measured in centimetres from the sheet's left edge.
                    ' Its top is aligned with the first details row, so it sits beside the student
                    ' details under the graph heading.
                    cur_chartObject = CType(xlMarkSheet.ChartObjects(), Excel.ChartObjects).Add(appXL.CentimetersToPoints(txtGraphLeft.Text), xlMarkSheet.Cells(StudentDetailsRowNo + 1, 9).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                    ' The chart is reached through its ChartObject so that its source and type can
                    ' be set.
                    Dim chart As Excel.Chart = cur_chartObject.Chart
                    ' The source runs from the assessment-name row to the last promoted subject
                    ' row, and from column A to column AdmissionNoRowNo (assessment count + 1).
                    ' With 3 assessments and 4 subjects that is A to D over 5 rows.
                    Dim dataSource As Excel.Range = xlModel.Range("A" & SubjectWiseAssess, getExcelColumnChar(AdmissionNoRowNo) & CurrentSubRow)
                    ' The source is a range on xlModel, so the chart plots the model sheet rather
                    ' than the mark cells on the card.
                    chart.SetSourceData(dataSource)
                    ' Clustered columns draw the series side by side within each category.
                    chart.ChartType = Excel.XlChartType.xlColumnClustered
                    Dim xlvalueaxis As Microsoft.Office.Interop.Excel.Axis
                    xlvalueaxis = cur_chartObject.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                    ' The axis is fixed at 0 to 100 because every plotted value is a stored
                    ' percentage.
                    xlvalueaxis.MinimumScale = 0
                    ' A fixed top of 100 keeps bars from different students on the same scale.
                    xlvalueaxis.MaximumScale = 100
                    ' The legend is given a fixed width of 120 points.
                    chart.Legend.Width = 120
                    ' Pattern fills in one colour keep the series apart without colour. The loop
                    ' runs over the smaller of the subject and assessment counts, which is the
                    ' side Excel takes as series when SetSourceData gets no orientation.
                    If rdbPattern.Checked = True Then
                        ' Pattern numbers start at 10 and go up by one per series, so each series
                        ' gets a different pattern over the same fill colour.
                        Dim patrcolrNo As Integer = 10
                        If dtPromotedAssessments.Rows.Count > dtPromotedSubject.Rows.Count Then
                            For Assesspattr As Integer = 0 To dtPromotedSubject.Rows.Count - 1
                                ' Series are numbered from 1, so the loop index is shifted by one.
                                chart.SeriesCollection((Assesspattr + 1)).Interior.Color = RGB(151, 71, 6)
                                chart.SeriesCollection((Assesspattr + 1)).Interior.Pattern = patrcolrNo
                                patrcolrNo = patrcolrNo + 1
                            Next
                        Else
                            For Assesspattr As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                                chart.SeriesCollection((Assesspattr + 1)).Interior.Color = RGB(151, 71, 6)
                                chart.SeriesCollection((Assesspattr + 1)).Interior.Pattern = patrcolrNo
                                patrcolrNo = patrcolrNo + 1
                            Next
                        End If
                    End If
                End If
                ' The chart is done. The remaining steps close the card.
                pgBarAssessment.Value = 90 : lblStudPer.Text = "90% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                ' The row after the captions is shaded. It holds the date when one is shown.
                xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).Interior.Color = RGB(231, 227, 249)
                ' showdate holds text, so it is compared with the string "True".
                If showdate = "True" Then
                    With xlMarkSheet.Range("D" & PDFRowNo, "G" & PDFRowNo)
                        .Merge()
                        ' ToShortDateString uses the machine's current culture, so the order here
                        ' can differ from the day-first D.O.B. format.
                        .Value = "Date : " & Date.Now.ToShortDateString
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    End With
                End If

                ' A gap, then a dark band, then the footer line.
                PDFRowNo = PDFRowNo + 1
                xlMarkSheet.Rows(PDFRowNo).RowHeight = 3 'Assign Height for the row
                PDFRowNo = PDFRowNo + 1
                ' The closing band is passed the same dark fill value as the title band.
                DefaultColor = " 100, 76, 128"
                setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, False, 10, True, "", True, DefaultColor, False)
                PDFRowNo = PDFRowNo + 1
                DefaultColor = "255, 255, 255"

                ' The footer line is a fixed short text in 8 points, aligned right on the next
                ' line.
                setCellValues(xlMarkSheet, "C" & PDFRowNo, tablelines & PDFRowNo, True, False, 8, False, "selveNia", False, DefaultColor, False)
                xlMarkSheet.Range("C" & PDFRowNo, tablelines & PDFRowNo).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' PDFRowNo is now the bottom row of the card, where the bottom band is painted.
                PDFRowNo = PDFRowNo + 1
                ' The left border column, the right border column and the bottom band close the
                ' frame started by the coloured first row.
                xlMarkSheet.Range("A" & RowNo, "A" & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                If rdbBothActualAnConverted.Checked = True Then
                    ' In the four-column layout the right border is column AA, matching the top
                    ' band. The three-column layout uses AB.
                    xlMarkSheet.Range("AA" & RowNo, "AA" & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                    xlMarkSheet.Range("A" & PDFRowNo, "AA" & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                Else
                    xlMarkSheet.Range("AB" & RowNo, "AB" & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                    xlMarkSheet.Range("A" & PDFRowNo, "AB" & PDFRowNo).Interior.Color = RGB(204, 192, 218)
                End If
                ' dtGraph is emptied after each card.
                dtGraph.Rows.Clear()
                ' The page break goes on the row after the bottom band, so that row starts the
                ' next page.
                PDFRowNo = PDFRowNo + 1
                ' A page break follows each card, so on the shared sheet every student starts on a
                ' new page.
                xlMarkSheet.HPageBreaks.Add(xlMarkSheet.Range("A" & PDFRowNo))
                ' The per-file modes finish each student here: page setup, hiding the model sheet,
                ' saving a temporary workbook and exporting it.
                If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
                    ' PageSetup margins are in points, so these margins are close to zero. The
                    ' zoom comes from trackBar.
                    With xlMarkSheet.PageSetup
                        .RightMargin = 0
                        .LeftMargin = 0.5
                        .TopMargin = 0.5
                        .BottomMargin = 0.5
                        .CenterHorizontally = True
                        .CenterVertically = True
                        .PaperSize = Excel.XlPaperSize.xlPaperA4
                        .PrintGridlines = False
                        .Orientation = Excel.XlPageOrientation.xlLandscape
                        .Zoom = trackBar.Value
                    End With


                    ' A1 is selected before saving. This works because xlMarkSheet is the active
                    ' sheet.
                    xlMarkSheet.Cells(1, 1).Select()

                    Dim favorites As New List(Of String)
                    ' Hides only the first sheet, which is xlModel with the chart data. The chart
                    ' on xlMarkSheet still plots from it, and the hidden sheet stays out of the
                    ' PDF.
                    For Each sheet In appXL.Sheets
                        wbXl.Worksheets(sheet.Name).Visible = False

                        Exit For
                    Next

                    ' Export options: standard quality, document properties included, print areas
                    ' ignored, all pages, and the file is not opened afterwards.
                    Dim xlTypePDF As Microsoft.Office.Interop.Excel.XlFixedFormatType = Microsoft.Office.Interop.Excel.XlFixedFormatType.xlTypePDF
                    Dim xlQualityStandard As Microsoft.Office.Interop.Excel.XlFixedFormatQuality = Microsoft.Office.Interop.Excel.XlFixedFormatQuality.xlQualityStandard
                    ' The PDF is not opened after export, so the loop moves on to the next student
                    ' without a viewer opening.
                    Dim paramOpenAfterPublish As Boolean = False
                    Dim paramIncludeDocProps As Boolean = True
                    Dim paramIgnorePrintAreas As Boolean = True
                    Dim paramFromPage As Object = Type.Missing
                    Dim paramToPage As Object = Type.Missing

                    ' Any earlier temporary workbook for this student is deleted first, so SaveAs
                    ' writes a new file.
                    If Dir(justCurrentDirectory & "\Temp_" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & ".xls") <> "" Then
                        Kill(justCurrentDirectory & "\Temp_" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & ".xls")
                    End If
                    ' Saving through the sheet saves the whole workbook.
                    xlMarkSheet.SaveAs(justCurrentDirectory & "\Temp_" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & ".xls")
                    ' The reopened workbook becomes wbXl, so the export and clearExcelObjects
                    ' below act on it.
                    wbXl = appXL.Workbooks.Open(justCurrentDirectory & "\Temp_" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & ".xls", False, False)
                    ' uploadStatus is cleared for each student and receives the upload result only
                    ' in "U" mode.
                    uploadStatus = 0
                    ' "U" and "eSSOnline" both export from the reopened workbook. "Pdf" takes the
                    ' Else branch.
                    If str = "U" Or str = "eSSOnline" Then
                        If str = "U" Then
                            ' An old PDF for the same admission number is removed before the
                            ' export.
                            If Dir(justCurrentDirectorySaveAll & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & ".pdf") <> "" Then
                                Kill(justCurrentDirectorySaveAll & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & ".pdf")
                            End If

                            ' The "U" PDF is named by the internal AdmissionNo, which also forms
                            ' the upload key below.
                            wbXl.ExportAsFixedFormat(xlTypePDF, justCurrentDirectorySaveAll & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & ".pdf", xlQualityStandard, paramIncludeDocProps, paramIgnorePrintAreas, paramFromPage, paramToPage, paramOpenAfterPublish) 'file save after read

                            ' Excel is released before the upload. From here on only the PDF on
                            ' disk is needed.
                            clearExcelObjects(appXL, wbXl, xlMarkSheet, xlModel, misValue, Nothing)
                            ' The upload is given a category label, the local PDF path and a key
                            ' built from the admission number. Its result is kept in uploadStatus.
                            uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Assessment Report Card", justCurrentDirectorySaveAll & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(k).Item("AdmissionNo") & ".pdf", dtStudentPersonalDetails.Rows(k)("AdmissionNo") & "_" & "AssessmentReportCard")
                        End If
                        ' eSSOnline does not upload here. It writes the PDF into the installation
                        ' folder, and the JSON step runs once after the loop.
                        If str = "eSSOnline" Then
                            ' The eSSOnline file name is strFileName, appended to a folder path
                            ' that already ends with a backslash.
                            saveReportCardDetails(dtStudentPersonalDetails.Rows(k)("AdmissionNo"))
                            ' strFileName is read just after saveReportCardDetails runs for the
                            ' student, so it must hold this student's name by then.
                            If Dir(justCurrentDirectorySaveAll & strFileName & ".pdf") <> "" Then
                                Kill(justCurrentDirectorySaveAll & strFileName & ".pdf")
                            End If
                            ' The export options are the same as for "U".
                            wbXl.ExportAsFixedFormat(xlTypePDF, justCurrentDirectorySaveAll & strFileName & ".pdf", xlQualityStandard, paramIncludeDocProps, paramIgnorePrintAreas, paramFromPage, paramToPage, paramOpenAfterPublish) 'file save after read
                            clearExcelObjects(appXL, wbXl, xlMarkSheet, xlModel, misValue, Nothing)
                        End If
                    Else
                        ' "Pdf" mode names each file Name_AdmissionNoActual.pdf in the chosen
                        ' folder.
                        If Dir(justCurrentDirectorySaveAll & "\" & dtStudentPersonalDetails.Rows(k)("Name") & "_" & dtStudentPersonalDetails.Rows(k)("AdmissionNoActual") & ".pdf") <> "" Then
                            ' The file name is built from the student's name and
                            ' AdmissionNoActual, so a name containing characters that file names
                            ' do not allow cannot be written.
                            Kill(justCurrentDirectorySaveAll & "\" & dtStudentPersonalDetails.Rows(k)("Name") & "_" & dtStudentPersonalDetails.Rows(k)("AdmissionNoActual") & ".pdf")
                        End If

                        ' Excel is released right after the export, so no per-student instance
                        ' stays open into the next student.
                        wbXl.ExportAsFixedFormat(xlTypePDF, justCurrentDirectorySaveAll & "\" & dtStudentPersonalDetails.Rows(k)("Name") & "_" & dtStudentPersonalDetails.Rows(k)("AdmissionNoActual") & ".pdf", xlQualityStandard, paramIncludeDocProps, paramIgnorePrintAreas, paramFromPage, paramToPage, paramOpenAfterPublish) 'file save after read
                        clearExcelObjects(appXL, wbXl, xlMarkSheet, xlModel, misValue, Nothing)
                    End If

                End If

                ' 100 marks the card as finished.
                pgBarAssessment.Value = 100 : lblStudPer.Text = "100% of" & dtStudentPersonalDetails.Rows(k).Item("Name")
                lblStudCount.Visible = True
                ' i counts only students with marks, while the total counts every student row, so
                ' the two numbers can differ at the end of the run.
                lblStudCount.Text = "Pdf Creation of " & i & " Student Completed among " & dtStudentPersonalDetails.Rows.Count.ToString & " Students"
                i = i + 1
            End If
            ' Advances once per student row, whether or not the student has marks, which leaves a
            ' blank model row between students. It is never reset, even when a per-file student
            ' gets a fresh workbook, so each student's chart data sits further down xlModel.
            SubjectWiseAssessSlNo = SubjectWiseAssessSlNo + 1
            ' Lets the form repaint the progress bar and labels between students.
            Application.DoEvents()
        Next

        ' Runs once, after every card has been exported.
        If str = "eSSOnline" Then
            ' The progress label switches to an upload message before generate_Json_ReportCard
            ' runs.
            lblStudPer.Visible = True
            lblStudPer.Text = "Uploading Reportcards in progress.."
            generate_Json_ReportCard()
        End If

        ' Shared-sheet modes get their page setup once, after all cards are on the sheet.
        If str <> "U" And str <> "Pdf" And str <> "eSSOnline" Then
            ' In the shared-sheet modes xlModel is not hidden, because the hiding step runs only
            ' in the per-file branch.
            With xlMarkSheet.PageSetup
                .RightMargin = 0
                .LeftMargin = 0.5
                .TopMargin = 0.5
                .BottomMargin = 0.5
                .CenterHorizontally = True
                .CenterVertically = True
                .PaperSize = Excel.XlPaperSize.xlPaperA4
                .PrintGridlines = False
                .Orientation = Excel.XlPageOrientation.xlLandscape
                .Zoom = trackBar.Value
            End With
        End If

        ' "E" saves the workbook to the file chosen in saveFileDlg.
        If str = "E" Then
            ' The workbook is saved to the chosen path with every optional argument left as
            ' Missing.Value.
            wbXl.SaveAs(saveFileDlg.FileName, [Missing].Value, [Missing].Value, [Missing].Value, [Missing].Value, [Missing].Value, Excel.XlSaveAsAccessMode.xlNoChange, [Missing].Value, [Missing].Value, [Missing].Value, [Missing].Value, [Missing].Value)
        End If
        ' "P" shows Excel only for the print preview and hides it again once the preview closes.
        If str = "P" Then
            appXL.Visible = True
            wbXl.PrintPreview(True)
            appXL.Visible = False
        End If

        ' The per-file modes already released Excel inside the loop.
        If str <> "U" And str <> "Pdf" And str <> "eSSOnline" Then
            ' Releases the one Excel instance used for the shared sheet, after saving, previewing
            ' or just building it.
            clearExcelObjects(appXL, wbXl, xlMarkSheet, xlModel, misValue, Nothing)
        End If

    End Sub

End Class
