Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlStart
Imports RALLEREL.mdlExcel
Imports RALLEREL.clsdbConnection
Imports RALLEREL.clsAmazonS3
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports Microsoft.Office.Core
Imports RALLEREL.mdlReportCards
Imports Newtonsoft.Json
Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the term report cards on Excel sheets. With str "U", each student gets a separate
    ''' workbook that is exported as a PDF and uploaded to S3. With "eSSOnline", each PDF goes to
    ''' the installation's upload folder and a JSON file is generated at the end. Any other value
    ''' stacks all cards on one sheet, one page each, which is then printed or previewed according
    ''' to toPrint.
    ''' </summary>
    Private Sub export(ByVal toPrint As Boolean, ByVal str As String)
        ' Both folder paths stay empty in print mode. Only the upload modes set them below, and
        ' each per-student file name built later in this method starts with one of them. They must
        ' therefore be set before the student loop reaches the export step.
        Dim projectFolder As String = ""
        Dim uploadfolder As String = ""
        ' These are declared once for the whole run, outside the student loop. A student whose
        ' layout branch does not assign one of them sees the value left by an earlier student.
        ' startingRowOverAllGradeLabel is assigned only when the heading takes the only-grade
        ' Overall Grade branch. forEndRow is assigned at the first subject of each student.
        Dim startingRowOverAllGradeLabel As Integer, forEndRow As Integer
        ' The column numbers remembered from the heading and subject rows let the totals and Max.
        ' Marks rows write under the right headings. An Integer starts at 0, so a later check
        ' against 0 means the column was assigned at least once during this run. Example: with two
        ' internal assessments in Internal/Terminal mode, the internal marks take E and F, so
        ' totalColIi becomes 7, column G.
        Dim totalColIi As Integer, ipercentageColIi As Integer, gradeColIj As Integer
        Dim totalColIm As Integer, epercentageColE As Integer, gradeColJ As Integer
        Dim totalColT As Integer, tpercentageColI As Integer, gradeColIi As Integer
        ' xRow is the sheet row where the next part of the card goes. It only grows while a card
        ' is drawn, and the upload modes set it back to 1 for each new workbook. imgNo counts the
        ' shapes placed on chartSheet, starting from 0 for the first workbook.
        xRow = 1
        imgNo = 0
        ' forStartRow is the first row of the current card. studentPostion is the row of the rank
        ' and attendance block beside the student details. xCol is the current column number,
        ' where 1 is A and 5 is E, and getExcelColumnChar turns it into a letter.
        Dim forStartRow As Integer
        Dim studentPostion As Integer
        Dim xCol As Integer
        ' Missing.Value is passed for the optional COM arguments of SaveAs and Open.
        Dim missing As Object = System.Reflection.Missing.Value
        ' This first workbook serves print mode. The upload modes replace it for each student.
        appXL = New Microsoft.Office.Interop.Excel.Application
        ' appXL and wbXl are replaced for each student in the upload modes. Every later call that
        ' uses them therefore works on whichever instance was created last.
        wbXl = appXL.Workbooks.Add

        Dim xlSheets As Excel.Sheets = wbXl.Worksheets
        ' xsheet holds the graph source data and chartSheet holds the card. xsheet is added in
        ' front of sheet 1, so it becomes the first sheet, which is the one hidden before export.
        Dim xsheet As Excel.Worksheet = xlSheets.Add(xlSheets(1), System.Type.Missing, System.Type.Missing, System.Type.Missing)

        ' Inserting before sheet 2 puts chartSheet right after xsheet, ahead of the workbook's
        ' original sheet. In the upload modes both sheet variables are reassigned for each
        ' student, so this first pair is drawn on only in print mode.
        Dim chartSheet As Excel.Worksheet = xlSheets.Add(xlSheets(2), System.Type.Missing, System.Type.Missing, System.Type.Missing)
        ' Cambria is set on all cells of the card sheet before anything is written, so each text
        ' written later starts from this font.
        chartSheet.Cells.Font.Name = "Cambria"

        ' Column G wraps its text, so a long value there stays inside the column instead of
        ' running into the next one.
        chartSheet.Columns("G:G").WrapText = True


        Dim appPath As String = My.Application.Info.DirectoryPath

        Dim startColumn As String, EndColumn As String

        ' newTabulation adds one more mark column of width 6.14. startColumn is the outer right
        ' border column (S or R), which has width 1 like column A. EndColumn is the last content
        ' column (Q or P). C to EndColumn is the card body, and the border drawing uses columns 3
        ' to 17 or 3 to 16 to match.
        If newTabulation Then
            ' The widths start at column A. With newTabulation, A is 1, B is 0.42, C is 1, D is
            ' 13.14 for the subject names, E to P are 6.14 each, Q is 6.29, R is 0.42 and S is 1.
            ' The narrow column C carries the orange section tabs. B and R are thin gaps inside
            ' the outer border columns A and S.
            xlSetColumnWidth(chartSheet, 1, New Double() {1, 0.42, 1, 13.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.29, 0.42, 1})
            startColumn = "S"
            EndColumn = "Q"
        Else
            ' Without newTabulation the array has one 6.14 entry fewer. E to O are 6.14, P is
            ' 6.29, Q is 0.42 and R is 1, so the card ends one column earlier than in the
            ' newTabulation layout.
            xlSetColumnWidth(chartSheet, 1, New Double() {1, 0.42, 1, 13.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.29, 0.42, 1})
            startColumn = "R"
            EndColumn = "P"
        End If


        ' The student counter label is cleared, so a new run does not show the previous run's
        ' count until its first student finishes.
        lblStudCount.Text = ""
        ' In upload mode both folders are emptied and recreated on every run, so any file already
        ' there is deleted.
        If str = "U" Then
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TermReportCard\Excel") = False Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TermReportCard\Excel")
            Else
                FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TermReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TermReportCard\Excel")
            End If
            ' projectFolder receives the temporary .xls copy of each card, which is saved and
            ' reopened before the PDF export. uploadfolder receives the finished PDFs.
            projectFolder = "C:\SCPRN\TermReportCard\Excel"

            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard") = False Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard")
            Else
                FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard")
            End If
            uploadfolder = "C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard"
        End If
        ' This works the same way for eSSOnline, but the upload folder sits under the
        ' installation's own path. installationId goes straight into that path, so it must be set
        ' before export runs.
        If str = "eSSOnline" Then
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TermReportCard\Excel") = False Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TermReportCard\Excel")
            Else
                FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TermReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TermReportCard\Excel")
            End If

            projectFolder = "C:\SCPRN\TermReportCard\Excel"
            uploadfolder = "C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
            ' The existence check spells out the same path that uploadfolder holds, so the two
            ' texts must be changed together.
            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\") = False Then
                My.Computer.FileSystem.CreateDirectory(uploadfolder)
            Else
                FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                My.Computer.FileSystem.CreateDirectory(uploadfolder)
            End If
        End If
        If str = "U" Or str = "eSSOnline" Then
            ' In the upload modes the workbook created above is handed to clearExcelObjects before
            ' the loop starts. Each student gets a fresh Excel instance inside the loop, so this
            ' first one is not drawn on.
            clearExcelObjects(appXL, wbXl, chartSheet, xsheet, missing)
        End If

        ' A card is made only for students with at least one mark row, yet the skipped students
        ' still advance the progress text below. The filter inserts AdmissionNo without quotes, so
        ' it must be numeric. The same holds for every Select in this method.
        For as_i As Integer = 0 To dtStudentPersonalDetails.Rows.Count - 1
            ' Only the length of drStudents is used. A student with no rows in
            ' dtStudentMarkDetails gets no card, no workbook and no PDF.
            Dim drStudents() As DataRow = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))
            If drStudents.Length > 0 Then

                ' The progress controls are made visible only when a student with marks is
                ' reached. A run in which no student has marks never makes them visible, although
                ' their text is still updated at the end of each pass.
                lblStudCount.Visible = True
                lblProgressPercentage.Visible = True
                pgbTermRC.Visible = True

                ' setProgressBar receives the total student count and this index. The bar is then
                ' overwritten with fixed stage values, from 10 here up to 100 at the end of the
                ' student, so it shows how far the current card has got.
                setProgressBar(dtStudentPersonalDetails.Rows.Count, as_i)
                pgbTermRC.Value = 10
                ' Each stage label is followed by the student's Name column, so the user can see
                ' which card is being built.
                lblProgressPercentage.Text = "10 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")

                ' The upload modes build one workbook per student, so the row counters, the image
                ' count and the chart data row restart at 1 for each card. In print mode they are
                ' not reset, and each card continues on the same sheet below the previous one.
                If str = "U" Or str = "eSSOnline" Then
                    ' A separate Excel application and workbook per student keeps every card in
                    ' its own file. The instance is handed to clearExcelObjects right after that
                    ' student's PDF is produced, before the next student starts.
                    appXL = New Microsoft.Office.Interop.Excel.Application
                    wbXl = appXL.Workbooks.Add
                    Dim studentSheets As Excel.Sheets = wbXl.Worksheets
                    ' The two sheets are added in the same order as for the first workbook. xsheet
                    ' again ends up as the first sheet, which the export step hides, and
                    ' chartSheet follows it.
                    xsheet = studentSheets.Add(studentSheets(1), System.Type.Missing, System.Type.Missing, System.Type.Missing)

                    chartSheet = studentSheets.Add(studentSheets(2), System.Type.Missing, System.Type.Missing, System.Type.Missing)

                    ' rgbColor is shared by all the drawing calls in this method and is reassigned
                    ' before each use. The reset here only clears a value left over from the
                    ' previous card.
                    rgbColor = ""
                    appPath = My.Application.Info.DirectoryPath

                    ' With the counters back at 1 and 0, the new card starts at the top of its own
                    ' sheet. Its graph data starts at row 1 of its own xsheet, just as the first
                    ' card does in print mode.
                    xRow = 1
                    xRowRight = 0
                    xRowLeft = 0
                    forStartRow = 0
                    xChartRow = 1
                    imgNo = 0
                    ' Font and column widths belong to the sheet, so the new chartSheet needs them
                    ' again. startColumn and EndColumn keep the values chosen before the loop.
                    ' They match these widths because newTabulation is read in the same way.
                    chartSheet.Cells.Font.Name = "Cambria"
                    If newTabulation Then
                        xlSetColumnWidth(chartSheet, 1, New Double() {1, 0.42, 1, 13.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.29, 0.42, 1})
                    Else
                        xlSetColumnWidth(chartSheet, 1, New Double() {1, 0.42, 1, 13.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.14, 6.29, 0.42, 1})
                    End If
                End If

                ' dtGraph is refilled with one row per subject for this student only.
                dtGraph.Rows.Clear()
                ' The photo path has no file extension. File.Exists below decides whether a photo
                ' is shown, so a missing file just leaves the space blank.
                studentPhotoPath = mdlStart.gDataPath & "linkedFiles/" & dtStudentPersonalDetails.Rows(as_i).Item("AdmissionNo")

                ' forStartRow is the first row of this card. The side borders at the end are
                ' filled from here down.
                chartSheet.Rows(xRow).RowHeight = 10
                ' The row is recorded before the top border is filled. The side and bottom border
                ' fills at the end of the card then start exactly at the card's top.
                forStartRow = xRow

                If chkShowBorder.Checked = True Then
                    ' The border fill spans column A to startColumn on the card's first row. This
                    ' is the top edge of the frame that the end of the card completes.
                    chartSheet.Range("A" & xRow, startColumn & xRow).Interior.Color = RGB(204, 192, 218) 'for left border fill color
                End If

                xRow += 1
                ' this is for Space from the leftmost sheet and the content
                chartSheet.Rows(xRow).RowHeight = 5.25
                ' xRow now points at the header row, which both header layouts below use as their
                ' first row.
                xRow += 1
                ' An empty placeholder height is taken as 0. That selects the fixed header layout
                ' below instead of a header row sized in centimetres.
                If txtLogoPlaceHolder.Text = "" Then
                    txtLogoPlaceHolder.Text = 0
                End If
                ' The placeholder text is compared with the number 0, so it must hold a number.
                ' Any non-zero value selects the header whose first row is sized from the entered
                ' centimetres. Zero selects the layout in the Else branch.
                If txtLogoPlaceHolder.Text <> 0 Then

                    ' CentimetersToPoints converts the entry, so 2.5 cm gives about 70.9 points.
                    chartSheet.Cells(xRow, 3).RowHeight = appXL.CentimetersToPoints(txtLogoPlaceHolder.Text)

                    ' In this layout the header fill follows chkShowFillColor. An empty rgbColor
                    ' is passed when the fill is off.
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231, 227, 249"
                    End If

                    ' The header text is merged over two rows from C to EndColumn. With both
                    ' school name and address unchecked, no header text is written.
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(chartSheet, "C" & xRow, EndColumn & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                        chartSheet.Range("C" & xRow, "P" & (xRow + 1)).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(chartSheet, "C" & xRow, EndColumn & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName & " " & address1, True, rgbColor)
                        chartSheet.Range("C" & xRow, "P" & (xRow + 1)).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        setCellValues(chartSheet, "C" & xRow, EndColumn & (xRow + 1), True, True, 18, True, address1, True, rgbColor)
                        chartSheet.Range("C" & xRow, EndColumn & (xRow + 1)).Cells.WrapText = True
                    End If

                    If chkLogo.Checked = True Then
                        ' imgNo counts the shapes added to the sheet. The automatic-size photo is
                        ' reached later through Shapes(imgNo), so every shape added before it
                        ' must also increment imgNo. In print mode imgNo is not reset between
                        ' students, because all cards share one sheet and one Shapes collection.
                        chartSheet.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)), chartSheet.Cells(xRow, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                        imgNo += 1
                    End If
                    If chkCBSELogo.Checked = True Then
                        ' The chkCBSELogo picture is placed like the school logo, relative to the
                        ' top-left corner of column C on the header row. Its own offset and size
                        ' boxes are entered in centimetres and converted to points.
                        chartSheet.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), chartSheet.Cells(xRow, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                        imgNo += 1
                    End If
                    ' After this single step, xRow is on the second of the two merged header rows.
                    ' The 5.25-point height set below therefore goes to that second row, and the
                    ' header's visible height comes mainly from the placeholder row.
                    xRow += 1
                Else
                    ' Without a placeholder height, the header is always filled, whatever
                    ' chkShowFillColor says.
                    rgbColor = "231, 227, 249"
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(chartSheet, "C" & xRow, EndColumn & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, rgbColor)
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(chartSheet, "C" & xRow, EndColumn & (xRow + 1), True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName & " " & address1, True, rgbColor)
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then
                        setCellValues(chartSheet, "C" & xRow, EndColumn & (xRow + 1), True, True, 18, True, address1, True, rgbColor)
                    End If
                    chartSheet.Range("C" & xRow, EndColumn & (xRow + 1)).Cells.WrapText = True

                    If chkLogo.Checked = True Then
                        chartSheet.Shapes.AddPicture(schoolLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 3).Left + appXL.CentimetersToPoints(Val(txtLogoLeft.Text)), chartSheet.Cells(xRow, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(Val(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                        imgNo += 1
                    End If
                    If chkCBSELogo.Checked = True Then
                        chartSheet.Shapes.AddPicture(CbscLogoPath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), chartSheet.Cells(xRow, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                        imgNo += 1
                        ' In this layout the chkCBSELogo logo takes an extra row below the header.
                        xRow += 1
                    End If

                    ' This step moves past the second merged header row. In this layout the
                    ' 5.25-point spacer below is therefore a separate row under the header.
                    xRow += 1
                End If


                chartSheet.Rows(xRow).RowHeight = 5.25
                xRow += 1
                rgbColor = "100, 76, 128"
                ' The report title sits on a dark purple band with white text. The same colour
                ' closes the card at the bottom.
                setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, True, 11, True, txtReportName.Text, False, rgbColor)
                chartSheet.Range("C" & xRow, "R" & xRow).Font.Color = ColorTranslator.ToOle(Color.White)

                ' When both the graph and the co-scholastic part are off, this band and the last
                ' subject, total and Max. Marks rows get fixed larger heights. Keep those checks
                ' in step with each other.
                If chkGraph.Checked = False And chkShowCo_Scholastic_Subjects.Checked = False Then
                    chartSheet.Range("C" & xRow, EndColumn & xRow).RowHeight = 22
                Else
                    chartSheet.Range("C" & xRow, "R" & xRow).RowHeight = 15
                End If

                ' Below the title band come a 2.25-point spacer row and then the Student Details
                ' heading row.
                xRow += 1

                chartSheet.Rows(xRow).RowHeight = 2.25
                xRow += 1

                chartSheet.Rows(xRow).RowHeight = 16.5 'Student Header
                ' Each section heading has an orange tab in the narrow column C, followed by the
                ' heading text from column D.
                chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                ' This lilac is reused for every section heading band in the card, each time to
                ' the right of the orange tab in column C.
                rgbColor = "177, 160, 199"

                ' The photo is placed only when the option is on and the file exists. Either way,
                ' the Student Details heading is written on the same row.
                If chkStudentPhoto.Checked = True Then
                    If System.IO.File.Exists(studentPhotoPath) Then
                        ' In manual mode the photo height is set from the relation: 3.5 cm for
                        ' father or mother and 3 cm otherwise. The value is written back into
                        ' txtPhotoHeight.
                        If rdbManualHW.Checked Then
                            If dtStudentPersonalDetails.Rows(as_i).Item("Relation").ToUpper = "FATHER" Then
                                txtPhotoHeight.Text = 3.5
                            ElseIf dtStudentPersonalDetails.Rows(as_i).Item("Relation").ToUpper = "MOTHER" Then
                                txtPhotoHeight.Text = 3.5
                            Else
                                txtPhotoHeight.Text = 3
                            End If

                            ' The photo offsets are measured from the top-left of column D on the
                            ' Student Details heading row, so the photo sits over the details
                            ' block that follows. Width and height come from the text boxes in
                            ' centimetres.
                            chartSheet.Shapes.AddPicture(studentPhotoPath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), chartSheet.Cells(xRow, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                            ' Counting the photo keeps imgNo in step with the sheet's Shapes
                            ' collection for any picture inserted later on the same sheet.
                            imgNo += 1
                        Else
                            ' Pictures.Insert places the picture at the active cell, so column D
                            ' is selected first. The aspect ratio is locked, so setting only the
                            ' height or only the width keeps the photo in proportion.
                            imgNo += 1
                            ' The increment comes before the insert, so imgNo already equals the
                            ' new picture's position in Shapes. With the school logo and the
                            ' chkCBSELogo picture already on the sheet, imgNo becomes 3 and
                            ' Shapes(3) is the photo.
                            chartSheet.Cells(xRow, 4).Select()
                            chartSheet.Pictures.Insert(studentPhotoPath).Select()
                            chartSheet.Shapes(imgNo).LockAspectRatio = MsoTriState.msoTrue
                            If rdbStudentPhotoHeight.Checked = True Then
                                ' txtPhotoHeightWidth holds a single size in centimetres.
                                ' rdbStudentPhotoHeight decides whether it is applied as the
                                ' height or as the width.
                                chartSheet.Shapes(imgNo).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            Else
                                chartSheet.Shapes(imgNo).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            End If
                        End If
                    End If
                End If

                ' The heading spans D to EndColumn, to the right of the orange tab in column C.
                setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Student Details", False, rgbColor)
                xRow += 1

                ' The fill covers seven rows starting at the Name row: Name, Adm.No., Class, Class
                ' No., D.O.B., the relation row and the other parent's row. The + is evaluated
                ' before the &, so the range ends at row xRow + 6.
                If chkShowFillColor.Checked Then
                    chartSheet.Range("C" & xRow, EndColumn & xRow + 6).Interior.Color = RGB(231, 227, 249)
                End If

                ' rgbColor for the detail cells follows chkShowFillColor, matching the block fill
                ' applied just above.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "231, 227, 249"
                End If

                setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, False, 11, False, "Name", False, rgbColor)
                setCellValues(chartSheet, "E" & xRow, "E" & xRow, False, False, 11, False, ":", False, rgbColor)
                setCellValues(chartSheet, "F" & xRow, "L" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(as_i)("Name"), False, rgbColor)

                xRow += 1
                ' studentPostion marks the Adm.No. row. The rank is written there from column I,
                ' and the attendance block continues on the following rows beside Class, Class No.
                ' and D.O.B.
                studentPostion = xRow

                setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, False, 11, False, "Adm.No.", False, rgbColor)
                setCellValues(chartSheet, "E" & xRow, "E" & xRow, False, False, 11, False, ":", False, rgbColor)
                ' AdmissionNo is the key used in every filter of this method. AdmissionNoActual is
                ' the value printed on the card.
                setCellValues(chartSheet, "F" & xRow, "H" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(as_i)("AdmissionNoActual"), False, rgbColor)

                xRow += 1
                setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, False, 11, False, "Class", False, rgbColor)
                setCellValues(chartSheet, "E" & xRow, "E" & xRow, False, False, 11, False, ":", False, rgbColor)

                setCellValues(chartSheet, "F" & xRow, "H" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(as_i)("Class"), False, rgbColor)

                xRow += 1
                setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, False, 11, False, "Class No.", False, rgbColor)
                setCellValues(chartSheet, "E" & xRow, "E" & xRow, False, False, 11, False, ":", False, rgbColor)
                ' A null ClassNo is written as an empty string, so the merged cell and its fill
                ' are still drawn.
                If Not IsDBNull(dtStudentPersonalDetails.Rows(as_i)("ClassNo")) Then
                    setCellValues(chartSheet, "F" & xRow, "H" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(as_i)("ClassNo"), False, rgbColor)
                Else
                    setCellValues(chartSheet, "F" & xRow, "H" & xRow, True, False, 11, False, "", False, rgbColor)
                End If
                xRow += 1
                setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, False, 11, False, "D.O.B.", False, rgbColor)
                setCellValues(chartSheet, "E" & xRow, "E" & xRow, False, False, 11, False, ":", False, rgbColor)

                ' ActiveSheet is chartSheet here because it was the last sheet added. The format
                ' is applied before the date is written, so the date shows day first.
                wbXl.ActiveSheet.Range("F" & xRow, "H" & xRow).NumberFormat = "dd/mm/yyyy ;@"

                ' The DOB value goes into the cells whose date format was set just above.
                setCellValues(chartSheet, "F" & xRow, "H" & xRow, True, False, 11, False, dtStudentPersonalDetails.Rows(as_i)("DOB"), False, rgbColor)
                xRow += 1

                ' ToTitleCase leaves words that are entirely upper case unchanged, so names are
                ' lowered first: "ABC DEF" becomes "Abc Def".
                Dim usCIC As New System.Globalization.CultureInfo("en-US")
                ' relationtoshow decides both the label of this row and whether the other parent's
                ' row follows.
                Dim relationtoshow As String
                ' Any relation other than father or mother is shown as Guardian, and the other
                ' parent's row is then left out.
                If dtStudentPersonalDetails.Rows(as_i).Item("Relation").ToUpper = "FATHER" Then
                    relationtoshow = "Father"
                ElseIf dtStudentPersonalDetails.Rows(as_i).Item("Relation").ToUpper = "MOTHER" Then
                    relationtoshow = "Mother"
                Else
                    relationtoshow = "Guardian"
                End If
                setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, False, 11, False, relationtoshow, False, rgbColor)
                setCellValues(chartSheet, "E" & xRow, "E" & xRow, False, False, 11, False, ":", False, rgbColor)

                ' GName is shown under the relation label, so for a guardian the guardian's name
                ' appears in place of a parent's.
                setCellValues(chartSheet, "F" & xRow, "L" & xRow, True, False, 11, False, usCIC.TextInfo.ToTitleCase(usCIC.TextInfo.ToLower(dtStudentPersonalDetails.Rows(as_i)("GName"))), False, rgbColor)
                xRow += 1
                ' When Father is shown, the mother's name follows, and when Mother is shown, the
                ' father's name follows. For a guardian neither row is written. The details then
                ' take six rows, and the seventh filled row becomes the thin spacer row that
                ' follows.
                If relationtoshow = "Father" Then
                    setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, False, 11, False, "Mother", False, rgbColor)
                    setCellValues(chartSheet, "E" & xRow, "E" & xRow, False, False, 11, False, ":", False, rgbColor)
                    ' A null MotherName writes an empty cell instead of passing a null value to
                    ' the title-case call. The father's row below does the same.
                    If Not IsDBNull(dtStudentPersonalDetails.Rows(as_i)("MotherName")) Then
                        setCellValues(chartSheet, "F" & xRow, "L" & xRow, True, False, 11, False, usCIC.TextInfo.ToTitleCase(usCIC.TextInfo.ToLower(dtStudentPersonalDetails.Rows(as_i)("MotherName"))), False, rgbColor)
                    Else
                        setCellValues(chartSheet, "F" & xRow, "L" & xRow, True, False, 11, False, "", False, rgbColor)
                    End If
                    xRow += 1
                End If
                If relationtoshow = "Mother" Then
                    setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, False, 11, False, "Father", False, rgbColor)
                    setCellValues(chartSheet, "E" & xRow, "E" & xRow, False, False, 11, False, ":", False, rgbColor)
                    If Not IsDBNull(dtStudentPersonalDetails.Rows(as_i)("FatherName")) Then
                        setCellValues(chartSheet, "F" & xRow, "L" & xRow, True, False, 11, False, usCIC.TextInfo.ToTitleCase(usCIC.TextInfo.ToLower(dtStudentPersonalDetails.Rows(as_i)("FatherName"))), False, rgbColor)
                    Else
                        setCellValues(chartSheet, "F" & xRow, "L" & xRow, True, False, 11, False, "", False, rgbColor)
                    End If
                    xRow += 1
                End If

                pgbTermRC.Value = 20
                lblProgressPercentage.Text = "20 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")

                ' Locals declared with an initial value restart at each student. Those without one
                ' (sx_Idr, sx_IConsider, sx_EConsider, and drI and drE below) keep their last
                ' value from the previous iteration, as VB does for variables declared inside a
                ' loop body.
                Dim sx_IEq1 As String = "", sx_InttPerc As String = "", sxIGrade As String = "", sx_ETq1 As String = ""
                Dim sx_Int1 As String = "", sx_Imarkper As String = "", sx_Ext1 As String = "", sx_Ev1 As String = ""
                ' These are the running totals for the student. The subject loop adds each
                ' subject's internal and terminal marks to them, and the totals row turns them
                ' into percentages and grades.
                Dim sx_ITotalMark As Decimal = 0, sx_ITotalPercen As Decimal = 0
                Dim sxGrdIntq1 As String = ""
                Dim internalInternalTotal As Decimal = 0, sx_ETotalMark As Decimal = 0, sx_ETotalPercen1 As Decimal = 0, terminalTerminalTotal As Decimal = 0
                Dim sxGrdExtq1 As String = ""
                ' sx_GTotal and sx_GTotalPercen are set only when promotionalSubjectCount and the
                ' grand maximum are both non-zero. Otherwise they stay 0 from this declaration.
                Dim sx_GTotal As Decimal = 0, sx_GTotalPercen As Decimal = 0, terminalGrandTotal As Decimal = 0
                Dim sx_Idr() As DataRow
                Dim sx_IConsider As String, sx_EConsider As String
                chartSheet.Rows(xRow).RowHeight = 2.25 'for space between student detail and part1 - scholastic
                xRow += 1
                ' Part 1 uses the same heading pattern: the orange tab in C, then the text from D
                ' to EndColumn on the lilac band.
                chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Part 1- Scholastic", False, rgbColor)
                xRow += 1
                ' The rank goes on the Adm.No. row, one row below Name, in the space to the right
                ' of the short values.
                Dim studentRankrowToWrite As Integer = studentPostion

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "231,227,249"
                End If
                ' The rank cell is filled only when at least one of the two rank options is on and
                ' dtRank has a row for the student. Without such a row nothing is written there.
                If chkShowRank.Checked = True Or chkShowPercentileRank.Checked = True Then
                    Dim drArr() As DataRow = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))
                    If drArr.Length > 0 Then
                        ' rdbCourseWiseRank selects the course columns, CourseRank and
                        ' CoursePercRank. Otherwise the division columns are used.
                        If rdbCourseWiseRank.Checked = True Then
                            If Not IsDBNull(drArr(0)("CourseRank")) Then
                                If chkShowRank.Checked = True And chkShowPercentileRank.Checked = True Then

                                    setCellValues(chartSheet, "I" & studentRankrowToWrite, "N" & studentRankrowToWrite, True, False, 11, False, "Rank : " & drArr(0)("CourseRank") & "/" & studentCount & " , Percentile Rank : " & drArr(0)("CoursePercRank"), True, rgbColor)
                                End If


                                If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then

                                    setCellValues(chartSheet, "I" & studentRankrowToWrite, "K" & studentRankrowToWrite, True, True, 11, False, "Rank : " & drArr(0)("CourseRank") & "/" & studentCount, True, rgbColor)
                                End If

                                If chkShowRank.Checked = False And chkShowPercentileRank.Checked = True Then


                                    setCellValues(chartSheet, "I" & studentRankrowToWrite, "N" & studentRankrowToWrite, True, True, 11, False, "Percentile Rank : " & drArr(0)("CoursePercRank"), True, rgbColor)
                                End If
                            Else
                                setCellValues(chartSheet, "I" & studentRankrowToWrite, "K" & studentRankrowToWrite, True, True, 11, True, "", True, rgbColor)
                            End If
                        Else
                            ' DivisionRank and DivisionPercRank are used in the same way when the
                            ' course-wise option is off.
                            If Not IsDBNull(drArr(0)("DivisionRank")) Then
                                If chkShowRank.Checked = True And chkShowPercentileRank.Checked = True Then
                                    setCellValues(chartSheet, "I" & studentRankrowToWrite, "N" & studentRankrowToWrite, True, False, 11, False, "Rank : " & drArr(0)("DivisionRank") & "/" & studentCount & " , Percentile Rank : " & drArr(0)("DivisionPercRank"), True, rgbColor)
                                End If

                                If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                                    setCellValues(chartSheet, "I" & studentRankrowToWrite, "K" & studentRankrowToWrite, True, True, 11, False, "Rank : " & drArr(0)("DivisionRank") & "/" & studentCount, True, rgbColor)
                                End If

                                If chkShowRank.Checked = False And chkShowPercentileRank.Checked = True Then

                                    setCellValues(chartSheet, "I" & studentRankrowToWrite, "N" & studentRankrowToWrite, True, True, 11, False, "Percentile Rank : " & drArr(0)("DivisionPercRank"), True, rgbColor)
                                End If
                            Else
                                setCellValues(chartSheet, "I" & studentRankrowToWrite, "K" & studentRankrowToWrite, True, True, 11, True, "", True, rgbColor)
                            End If
                        End If


                    End If
                End If

                ' The attendance block starts one row below the rank row whether or not a rank was
                ' written. Its three rows therefore sit beside Class, Class No. and D.O.B.
                studentPostion += 1

                ' The attendance block takes three rows below the rank: a heading, the working
                ' days, and the days present with the attendance percentage in brackets.
                If dtAttendance.Rows.Count > 0 Then
                    ' The block needs a non-empty dtAttendance and a row for this student. Only
                    ' the first matching row is read.
                    Dim drAttendance() As DataRow = dtAttendance.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))
                    If drAttendance.Length > 0 Then
                        setCellValues(chartSheet, "I" & studentPostion, "K" & studentPostion, True, True, 10, False, "Attendance", True, rgbColor)
                        studentPostion += 1
                        setCellValues(chartSheet, "I" & studentPostion, "K" & studentPostion, True, False, 10, False, "Working Days", True, rgbColor, True)
                        ' MaxDays and NoofDays are passed through getTwoDecimals. AttPercentage is
                        ' appended as stored, inside brackets and followed by a percent sign.
                        setCellValues(chartSheet, "L" & studentPostion, "L" & studentPostion, False, False, 10, False, getTwoDecimals(drAttendance(0)("MaxDays")), False, rgbColor, True)
                        studentPostion += 1
                        setCellValues(chartSheet, "I" & studentPostion, "K" & studentPostion, True, False, 10, False, "Days Present", True, rgbColor, True)
                        setCellValues(chartSheet, "L" & studentPostion, "M" & studentPostion, True, False, 10, False, getTwoDecimals(drAttendance(0)("NoofDays")) & " (" & drAttendance(0)("AttPercentage") & "%)", False, rgbColor, True)
                    End If
                End If

                ' The heading row is 51 points tall for Internal/Terminal and 27 points otherwise.
                If promotionMethod = "Internal/Terminal" Then
                    chartSheet.Rows(xRow).RowHeight = 51
                Else
                    chartSheet.Rows(xRow).RowHeight = 27
                End If

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    ' With the fill on, the whole heading row from C to EndColumn is tinted, and
                    ' the same colour is passed for the heading cells.
                    chartSheet.Range("C" & xRow, EndColumn & xRow).Interior.Color = RGB(228, 223, 236)
                    rgbColor = "228, 223, 236"
                End If
                ' Subject spans C and D, the orange-tab column and the subject-name column. Every
                ' subject row writes its name in the same two columns.
                setCellValues(chartSheet, "C" & xRow, "D" & xRow, True, True, 11, False, "Subject", False, rgbColor)
                ' linecountRowy keeps the heading row as the top edge of the grid borders.
                Dim linecountRowy As Integer = xRow
                ' Column E wraps its text, so a two-line heading with a short name above its
                ' maximum mark fits in the narrow column.
                chartSheet.Range("E" & xRow, "E" & xRow).Cells.WrapText = True
                ' The heading columns start at E. Every subject row resets xCol to 5 in the same
                ' way, so the cells fall under these headings.
                xCol = 5
                Dim drI() As DataRow, drE() As DataRow
                ' The heading row fixes the column layout that every subject row and the totals
                ' row must follow. Columns start at E (5). Each branch advances xCol here by the
                ' same amount as in the subject loop below. The column variables set here
                ' (totalColIi, ipercentageColIi, gradeColIj, totalColIm, epercentageColE,
                ' gradeColJ, totalColT, tpercentageColI, gradeColIi) later place the totals and
                ' Max. Marks cells, so a width change in one place must be made in both. Example
                ' without Internal/Terminal, with neither only-grade nor mark-only, and with two
                ' internal and one terminal assessment: E and F hold the internal marks, G:H the
                ' internal total, I:J the terminal mark, K:L the grand total, M:N the %, and O the
                ' overall grade.
                If dtAssessments.Rows.Count > 0 Then
                    ' Internal assessments are the dtAssessments rows whose AssessmentType is I.
                    ' The terminal ones, selected below, have E.
                    drI = dtAssessments.Select("AssessmentType='I'")
                    If drI.Length > 0 Then
                        Dim rowsCount As Integer = drI.Length
                        ' In only-grade mode each internal heading is two merged columns with the
                        ' short name alone. Otherwise each heading is one column, with the short
                        ' name above its maximum mark in brackets.
                        If chkShowOnlyGrade.Checked Then
                            For i As Integer = 0 To drI.Length - 1
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, drI(i)("AssessmentShort"), True, rgbColor)
                                xCol += 2
                            Next
                        Else

                            For i As Integer = 0 To drI.Length - 1
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, drI(i)("AssessmentShort") & vbNewLine & "(" & getTwoDecimals(drI(i)("MaxMark")) & ")", True, rgbColor)
                                xCol += 1
                            Next
                        End If
                        ' In Internal/Terminal mode an internal total, a percentage and a grade
                        ' column follow. In mark-only mode there is no grade column, and the %
                        ' covers two merged columns.
                        If promotionMethod = "Internal/Terminal" Then
                            If chkShowMarkOnly.Checked Then
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "Total" & vbNewLine & "(" & internalTotal & ")", True, rgbColor)
                                totalColIi = xCol
                                xCol += 1
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, "%", True, rgbColor)
                                ipercentageColIi = xCol
                                xCol += 1
                            Else
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "Total" & vbNewLine & " (" & internalTotal & ")", True, rgbColor)
                                totalColIi = xCol
                                xCol += 1
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "%", True, rgbColor)
                                ipercentageColIi = xCol
                                xCol += 1
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "Grade", True, rgbColor)
                                ' No step follows the grade column here. The shared step after
                                ' this block moves past it.
                                gradeColIj = xCol
                            End If
                        Else
                            ' The other promotion methods add only a two-column internal total,
                            ' and none at all in only-grade mode.
                            If chkShowOnlyGrade.Checked = False Then
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, "Total" & vbNewLine & "(" & internalTotal & ")", True, rgbColor)
                                totalColIi = xCol
                                xCol += 1
                            End If
                        End If
                        If chkShowOnlyGrade.Checked = False Then
                            xCol += 1
                        End If
                    End If

                    ' drE is selected even when there are no internal assessments, so in a layout
                    ' with only terminal assessments they start at E.
                    drE = dtAssessments.Select("AssessmentType='E'")
                    If drE.Length > 0 Then
                        Dim rowsCount As Integer = drE.Length
                        ' In Internal/Terminal mode each terminal assessment takes one column, or
                        ' two merged columns in only-grade mode. After them come the terminal %
                        ' and, unless mark-only is set, a grade column.
                        If promotionMethod = "Internal/Terminal" Then
                            For i As Integer = 0 To drE.Length - 1
                                If chkShowOnlyGrade.Checked Then
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, drE(i)("AssessmentShort") & vbNewLine & "(" & getTwoDecimals(drE(i)("MaxMark")) & ")", True, rgbColor)
                                    xCol += 2
                                Else
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, drE(i)("AssessmentShort") & vbNewLine & "(" & getTwoDecimals(drE(i)("MaxMark")) & ")", True, rgbColor)
                                    xCol += 1
                                End If
                            Next
                            ' In mark-only mode the % spans two merged columns and no grade column
                            ' follows. xCol advances by two to pass the pair.
                            If chkShowMarkOnly.Checked Then
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, "%", True, rgbColor)
                                epercentageColE = xCol
                                xCol += 2
                            Else
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "%", True, rgbColor)
                                epercentageColE = xCol
                                xCol += 1
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "Grade", True, rgbColor)
                                gradeColJ = xCol
                                xCol += 1
                            End If

                        Else
                            ' For the other methods each terminal assessment takes two merged
                            ' columns. It shows the short name and, unless only-grade is set, its
                            ' maximum mark.
                            For i As Integer = 0 To drE.Length - 1
                                If chkShowOnlyGrade.Checked Then
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, drE(i)("AssessmentShort"), True, rgbColor)
                                    xCol += 2
                                Else
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, drE(i)("AssessmentShort") & vbNewLine & "(" & getTwoDecimals(drE(i)("MaxMark")) & ")", True, rgbColor)
                                    xCol += 2
                                End If
                            Next
                        End If

                    End If

                    If promotionMethod <> "Internal/Terminal" Then
                        If chkShowOnlyGrade.Checked = True Then
                            ' The three merged columns give the overall grade more room, because
                            ' this mode shows no total or percentage. xCol is not advanced
                            ' afterwards, since nothing else follows on the heading row.
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 2) & xRow, True, True, 10, True, "Overall Grade", True, rgbColor)
                            ' The cells to the right of Overall Grade are blanked only when the
                            ' three-column grade block does not already reach EndColumn. They are
                            ' later merged from this heading row down into one block.
                            startingRowOverAllGradeLabel = xRow
                            gradeColIi = xCol
                            ' getExcelColumnChar turns the column number into its letter, so this
                            ' compares the last letter of the grade block with EndColumn.
                            If getExcelColumnChar(xCol + 2) <> EndColumn Then
                                setCellValues(chartSheet, getExcelColumnChar(xCol + 3) & xRow, EndColumn & xRow, True, True, 10, True, "", True, rgbColor)
                            End If
                        Else

                            ' termTotal, the per-subject maximum, is shown in brackets under Grand
                            ' Total. With a termTotal of 100, for example, the heading reads Grand
                            ' Total with (100) below.
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, "Grand Total" & vbNewLine & "(" & termTotal & ")", True, rgbColor)
                            totalColT = xCol
                            xCol += 2
                            If chkShowMarkOnly.Checked Then

                                ' With mark-only the % spans three columns and takes the space the
                                ' grade would use. Otherwise % takes two columns and a single
                                ' Overall Grade column follows.
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 2) & xRow, True, True, 10, True, "%", True, rgbColor)

                                tpercentageColI = xCol
                                xCol += 3

                            Else
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, "%", True, rgbColor)
                                tpercentageColI = xCol
                                xCol += 2
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "Overall Grade", True, rgbColor)
                                gradeColIi = xCol
                            End If
                        End If
                    Else
                        ' In Internal/Terminal mode the Grand Total is one column, followed by the
                        ' same % and grade pattern as the internal and terminal parts.
                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, True, True, 10, True, "Grand Total" & vbNewLine & " (" & termTotal & ")", True, rgbColor)
                        totalColT = xCol
                        xCol += 1

                        If chkShowMarkOnly.Checked = True Then
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, "%", True, rgbColor)
                            tpercentageColI = xCol
                            xCol += 2
                        Else
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "%", True, rgbColor)
                            tpercentageColI = xCol
                            xCol += 1
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, True, 10, True, "Overall Grade", True, rgbColor)
                            gradeColIi = xCol
                        End If
                    End If
                End If

                pgbTermRC.Value = 30
                lblProgressPercentage.Text = "30 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")

                ' dtGrade is loaded once for the subject loop. The grade names shown in only-grade
                ' mode come from it.
                dtGrade = getGrade()

                ' Each pass writes one subject row and adds one row to dtGraph, in the order of
                ' dtSubjects.
                For sx_j As Integer = 0 To dtSubjects.Rows.Count - 1
                    If sx_j = 0 Then
                        ' forEndRow is the last subject row, because each subject first moves xRow
                        ' down. A heading on row 20 with 8 subjects gives subject rows 21 to 28,
                        ' so forEndRow is 28.
                        forEndRow = xRow + dtSubjects.Rows.Count
                    End If
                    ' If the student has chosen an option for this course subject, that option's
                    ' name and ids are used. Otherwise the course subject's own name is used.
                    Dim drASubject() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(sx_j)("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))
                    ' The row step comes first, so the first subject is written on the row just
                    ' below the heading.
                    xRow += 1

                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                    End If

                    Dim dr_Graph() As DataRow
                    ' With an option row, the graph values are found by the option's
                    ' CourseSubjectId and SubjectId. Without one, they are found by the course
                    ' subject's SubjectName. Both values pass through strSQL before they enter the
                    ' filter.
                    If drASubject.Length > 0 Then
                        setCellValues(chartSheet, "C" & xRow, "D" & xRow, True, False, 11, False, drASubject(0)("SubjectName"), False, rgbColor)
                        dr_Graph = dtGraphValues.Select("CourseSubjectId=" & strSQL(drASubject(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drASubject(0)("SubjectId")))
                    Else
                        setCellValues(chartSheet, "C" & xRow, "D" & xRow, True, False, 11, False, dtSubjects.Rows(sx_j)("SubjectName"), False, rgbColor)
                        dr_Graph = dtGraphValues.Select("SubjectName=" & strSQL(dtSubjects.Rows(sx_j)("SubjectName")))
                    End If
                    ' The row fill is applied after the name cell, so the whole row from C to
                    ' EndColumn gets the same base colour. The mark cells then pass their own
                    ' colours.
                    If chkShowFillColor.Checked Then
                        chartSheet.Range("C" & xRow, EndColumn & xRow).Interior.Color = RGB(231, 227, 249)
                    End If
                    ' xCol returns to E for each subject. The cells fall under the heading columns
                    ' as long as each branch below steps by the same widths as the heading did.
                    xCol = 5
                    ' These two values act as once-per-subject guards below, so they must be empty
                    ' at the start of every subject.
                    sx_IEq1 = ""
                    sx_ETq1 = ""
                    ' drI stays Nothing only while dtAssessments has had no rows in this run. In
                    ' that case no internal cells are written.
                    If Not IsNothing(drI) Then
                        If drI.Length > 0 Then
                            ' Internal cells use light blue when the fill is on. This sets them
                            ' apart from the yellow terminal cells and the green summary cells.
                            If chkShowFillColor.Checked = False Then
                                rgbColor = ""
                            Else
                                rgbColor = "221,235,247"
                            End If
                            ' sx_InttPerc and sxIGrade are cleared together with sx_IEq1, so this
                            ' subject's summary cells never show the previous subject's values.
                            sx_IEq1 = ""
                            sx_InttPerc = ""
                            sxIGrade = ""
                            ' Each internal assessment writes exactly one cell group and advances
                            ' xCol by one column, or by two in only-grade mode.
                            For xi As Integer = 0 To drI.Length - 1
                                ' sx_IConsider is set only when this assessment counts for
                                ' promotion. Otherwise it keeps the value from an earlier
                                ' assessment, subject or student.
                                Dim sx_drIPromot() As DataRow = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjects.Rows(sx_j)("SubjectId") & " And " & "AssessmentId=" & drI(xi)("AssessmentId") & " And " & " ConsiderPromotion='Y'")
                                If sx_drIPromot.Length > 0 Then
                                    sx_IConsider = sx_drIPromot(0)("ConsiderPromotion")
                                End If
                                ' Only marks counted for promotion appear in this grid. The
                                ' additional subjects read the rows with ConsiderPromotion='N'.
                                Dim sx_drIMark() As DataRow = dtStudentMarkDetails.Select("AssessmentId=" & drI(xi)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(sx_j)("SubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & " AND ConsiderPromotion='Y'")
                                ' A mark row exists only when the student has a row for this
                                ' assessment and subject that counts for promotion.
                                If sx_drIMark.Length > 0 Then
                                    ' Only the first row of a subject that gives a non-empty
                                    ' InternalMark feeds the running total and the subject's
                                    ' total, % and grade. Later assessment rows of the same
                                    ' subject are not added again. If three assessment rows all
                                    ' carry InternalMark 42, sx_ITotalMark grows by 42, not 126.
                                    If sx_IEq1 = "" Then
                                        ' The addition also needs sx_IConsider to be Y, which is
                                        ' taken from dtSubjectaAndAssessments for this subject and
                                        ' assessment.
                                        If sx_IConsider = "Y" Then
                                            ' Val turns the stored mark into a number. A stored 42
                                            ' adds 42, and text that does not start with digits
                                            ' adds 0.
                                            If IsDBNull(sx_drIMark(0)("InternalMark")) Then
                                                sx_ITotalMark += 0
                                            Else
                                                sx_ITotalMark = CDec(sx_ITotalMark) + Val(sx_drIMark(0)("InternalMark"))
                                            End If
                                        End If

                                        ' sx_IEq1 stays empty when InternalMark is null. The next
                                        ' assessment row of the same subject then gets another
                                        ' chance to supply the internal values.
                                        If IsDBNull(sx_drIMark(0)("InternalMark")) Then
                                            sx_IEq1 = ""
                                        Else
                                            sx_IEq1 = getOriginalVal(sx_drIMark(0)("InternalMark"))
                                        End If

                                        If IsDBNull(sx_drIMark(0)("InternalMarkInPer")) Then
                                            sx_InttPerc = ""
                                        Else
                                            ' ourRound is applied to the stored internal
                                            ' percentage before it is shown.
                                            sx_InttPerc = ourRound(sx_drIMark(0)("InternalMarkInPer"))
                                        End If

                                        If IsDBNull(sx_drIMark(0)("InternalGrade")) Then
                                            sxIGrade = ""
                                        Else
                                            sxIGrade = sx_drIMark(0)("InternalGrade")
                                        End If
                                    End If
                                    ' A null Attendance shows the mark, "A" shows abValue, and any
                                    ' other attendance value also shows the mark.
                                    If IsDBNull(sx_drIMark(0)("Attendance")) Then

                                        ' A row with neither an attendance value nor a mark writes
                                        ' a blank cell group, which keeps the columns aligned.
                                        If IsDBNull(sx_drIMark(0)("Mark")) Then
                                            ' In only-grade mode each assessment uses two merged
                                            ' columns. The inner step adds one column and the
                                            ' common step below adds the other.
                                            If chkShowOnlyGrade.Checked Then
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                                xCol += 1
                                            Else
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, "", True, rgbColor)
                                            End If
                                        Else
                                            ' Only-grade mode shows the grade name from dtGrade
                                            ' for the row's AssessmentGradeId instead of the mark.
                                            If chkShowOnlyGrade.Checked Then
                                                Dim sx_getIntMark As String = ""
                                                ' The grade name is looked up by AssessmentGradeId.
                                                ' A GradeId missing from dtGrade makes the (0) index
                                                ' fail.
                                                Dim sx_getIntgradeId As Integer = CInt(sx_drIMark(0)("AssessmentGradeId"))
                                                sx_getIntMark = dtGrade.Select("GradeId=" & sx_getIntgradeId)(0)("GradeName")
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_getIntMark, True, rgbColor)
                                                xCol += 1
                                            Else
                                                ' The mark passes through getOriginalVal before it
                                                ' is written.
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, getOriginalVal(sx_drIMark(0)("Mark")), True, rgbColor)
                                            End If

                                        End If
                                    Else
                                        ' An attendance value of exactly A marks the student
                                        ' absent for that assessment and shows abValue in place of
                                        ' the mark.
                                        If sx_drIMark(0)("Attendance") = "A" Then
                                            If chkShowOnlyGrade.Checked Then
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                                xCol += 1
                                            Else
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                            End If
                                        Else

                                            If chkShowOnlyGrade.Checked Then

                                                Dim sx_getIntMark As String = ""
                                                Dim sx_getIntgradeId As Integer = CInt(sx_drIMark(0)("AssessmentGradeId"))
                                                sx_getIntMark = dtGrade.Select("GradeId=" & sx_getIntgradeId)(0)("GradeName")
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_getIntMark, True, rgbColor)
                                                xCol += 1
                                            Else
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, getOriginalVal(sx_drIMark(0)("Mark")), True, rgbColor)
                                            End If


                                        End If

                                    End If

                                    ' This step ends every path that found a mark row. Together
                                    ' with the inner step in only-grade mode, it gives two columns
                                    ' per assessment.
                                    xCol += 1
                                Else
                                    ' With no mark row, the cell is still written blank so the
                                    ' columns stay aligned with the heading.
                                    If chkShowOnlyGrade.Checked Then
                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                        xCol += 2
                                    Else
                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, "", True, rgbColor)
                                        xCol += 1
                                    End If

                                End If
                            Next

                            ' This is the per-subject internal summary. In Internal/Terminal it
                            ' shows total, % and, unless mark-only is set, the grade. Otherwise it
                            ' shows a two-column total, or no total column in only-grade mode.
                            If promotionMethod = "Internal/Terminal" Then
                                ' In Internal/Terminal mode the subject's InternalMark fills the
                                ' Total column, with its percentage and grade beside it.
                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, sx_IEq1, True, rgbColor)
                                ' totalColIi and the other column variables are set again on every
                                ' subject row. The totals row later uses the values from the last
                                ' subject. These match the heading when every row stepped by the
                                ' same widths.
                                totalColIi = xCol
                                xCol += 1
                                If chkShowMarkOnly.Checked Then
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_InttPerc, True, rgbColor)
                                    ipercentageColIi = xCol
                                    xCol += 2
                                Else
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, sx_InttPerc, True, rgbColor)
                                    ipercentageColIi = xCol
                                    xCol += 1
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, sxIGrade, True, rgbColor)
                                    gradeColIj = xCol
                                    xCol += 1
                                End If
                            Else
                                ' In only-grade mode no internal total cell is written, but
                                ' totalColIi is still recorded so the totals row has a column to
                                ' use.
                                If chkShowOnlyGrade.Checked = False Then
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_IEq1, True, rgbColor)
                                    totalColIi = xCol
                                    xCol += 2
                                Else
                                    totalColIi = xCol
                                End If
                            End If

                        End If
                    End If

                    If Not IsNothing(drE) Then
                        If drE.Length > 0 Then
                            ' Terminal cells use light yellow when the fill is on.
                            If chkShowFillColor.Checked = False Then
                                rgbColor = ""
                            Else
                                rgbColor = "255,242,204"
                            End If
                            sx_ETq1 = ""
                            ' sx_ETAdded is declared inside the subject loop as False, so each
                            ' subject starts with its terminal mark not yet added.
                            Dim sx_ETAdded As Boolean = False

                            For xi As Integer = 0 To drE.Length - 1
                                ' sx_EConsider works like sx_IConsider and keeps its last value
                                ' when no promotion row is found.
                                Dim sx_drEPromot() As DataRow = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjects.Rows(sx_j)("SubjectId") & " And " & "AssessmentId=" & drE(xi)("AssessmentId") & " And ConsiderPromotion='Y'")
                                If sx_drEPromot.Length > 0 Then
                                    sx_EConsider = sx_drEPromot(0)("ConsiderPromotion")
                                End If
                                Dim sx_drEMark() As DataRow = dtStudentMarkDetails.Select("AssessmentId=" & drE(xi)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(sx_j)("SubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & " And ConsiderPromotion='Y'")
                                If sx_drEMark.Length > 0 Then
                                    ' This is the same once-per-subject guard for the terminal
                                    ' total, keyed on TerminalGrade. sx_ETAdded makes sure the
                                    ' subject's TerminalMark is added only once.
                                    If sx_ETq1 = "" Then
                                        ' The terminal mark is added only when sx_EConsider is Y
                                        ' and this subject has not added one yet. A null
                                        ' TerminalMark adds nothing and leaves the flag unset, so
                                        ' a later row of the subject can still add its mark.
                                        If sx_EConsider = "Y" And Not sx_ETAdded Then
                                            If IsDBNull(sx_drEMark(0)("TerminalMark")) Then
                                                sx_ETotalMark += 0
                                            Else
                                                sx_ETotalMark = CDec(sx_ETotalMark) + Val(sx_drEMark(0)("TerminalMark"))
                                                sx_ETAdded = True
                                            End If
                                        End If
                                        ' sx_ETq1 is filled from TerminalGrade. While it stays
                                        ' empty, later assessment rows of the subject still pass
                                        ' through this block.
                                        If IsDBNull(sx_drEMark(0)("TerminalGrade")) Then
                                            sx_ETq1 = ""
                                        Else
                                            sx_ETq1 = sx_drEMark(0)("TerminalGrade")
                                        End If
                                    End If
                                    ' In Internal/Terminal, each terminal assessment writes its
                                    ' mark and the terminal % in the same pass. The mark takes one
                                    ' column, and the % takes one column or a merged pair.
                                    If promotionMethod = "Internal/Terminal" Then
                                        ' With one terminal assessment, the mark column and the %
                                        ' cell here take the same columns as the heading's
                                        ' assessment column and %.
                                        If IsDBNull(sx_drEMark(0)("Attendance")) Then
                                            If IsDBNull(sx_drEMark(0)("Mark")) Then
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, "", True, rgbColor)
                                                ' totalColIm is the mark column. The totals row
                                                ' writes the student's summed terminal mark there.
                                                totalColIm = xCol
                                                If chkShowMarkOnly.Checked Then
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 2) & xRow, True, False, 10, True, "", True, rgbColor)
                                                    ' epercentageColE is the % column just to its right.
                                                    ' In mark-only mode the % is merged over two
                                                    ' columns, so xCol advances by three in all.
                                                    epercentageColE = xCol + 1
                                                    xCol += 3
                                                Else
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 1) & xRow, False, False, 10, True, "", True, rgbColor)
                                                    epercentageColE = xCol + 1
                                                    xCol += 2
                                                End If


                                            Else
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, getOriginalVal(sx_drEMark(0)("Mark")), True, rgbColor)

                                                totalColIm = xCol
                                                If chkShowMarkOnly.Checked Then

                                                    ' TerminalMarkInper is rounded with ourRound before
                                                    ' it is shown as the terminal percentage.
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 2) & xRow, True, False, 10, True, ourRound(sx_drEMark(0)("TerminalMarkInper")), True, rgbColor)

                                                    epercentageColE = xCol + 1
                                                    xCol += 3
                                                Else
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 1) & xRow, False, False, 10, True, ourRound(sx_drEMark(0)("TerminalMarkInper")), True, rgbColor)
                                                    epercentageColE = xCol + 1
                                                    xCol += 2
                                                End If

                                            End If
                                        Else
                                            If sx_drEMark(0)("Attendance") = "A" Then
                                                ' An absent student gets abValue in both the mark
                                                ' cell and the % cell.
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                                totalColIm = xCol
                                                If chkShowMarkOnly.Checked Then
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 2) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                                    epercentageColE = xCol + 1
                                                    xCol += 3
                                                Else
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 1) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                                    epercentageColE = xCol + 1
                                                    xCol += 2
                                                End If
                                            Else
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, getOriginalVal(sx_drEMark(0)("Mark")), True, rgbColor)
                                                totalColIm = xCol
                                                If chkShowMarkOnly.Checked Then
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 2) & xRow, True, False, 10, True, ourRound(sx_drEMark(0)("TerminalMarkInper")), True, rgbColor)
                                                    epercentageColE = xCol + 1
                                                    xCol += 3
                                                Else
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol + 1) & xRow, getExcelColumnChar(xCol + 1) & xRow, False, False, 10, True, ourRound(sx_drEMark(0)("TerminalMarkInper")), True, rgbColor)
                                                    epercentageColE = xCol + 1
                                                    xCol += 2
                                                End If


                                            End If
                                        End If

                                    Else
                                        ' For the other promotion methods each terminal assessment
                                        ' fills two merged columns and no percentage follows. This
                                        ' matches the heading's two-column entries.
                                        If IsDBNull(sx_drEMark(0)("Attendance")) Then
                                            If IsDBNull(sx_drEMark(0)("Mark")) Then
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                                totalColIm = xCol
                                                xCol += 2
                                            Else
                                                ' In only-grade mode the grade name for
                                                ' AssessmentGradeId is looked up in dtGrade, as for
                                                ' the internal assessments.
                                                If chkShowOnlyGrade.Checked Then
                                                    Dim sx_getIntMark As String = ""
                                                    Dim sx_getIntgradeId As Integer = CInt(sx_drEMark(0)("AssessmentGradeId"))
                                                    sx_getIntMark = dtGrade.Select("GradeId=" & sx_getIntgradeId)(0)("GradeName")
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_getIntMark, True, rgbColor)
                                                    totalColIm = xCol
                                                    xCol += 2
                                                Else
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, getOriginalVal(sx_drEMark(0)("Mark")), True, rgbColor)
                                                    totalColIm = xCol
                                                    xCol += 2
                                                End If
                                            End If
                                        Else
                                            If sx_drEMark(0)("Attendance") = "A" Then
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                                totalColIm = xCol
                                                xCol += 2
                                            Else

                                                If chkShowOnlyGrade.Checked Then
                                                    Dim sx_getIntMark As String = ""
                                                    Dim sx_getIntgradeId As Integer = CInt(sx_drEMark(0)("AssessmentGradeId"))
                                                    sx_getIntMark = dtGrade.Select("GradeId=" & sx_getIntgradeId)(0)("GradeName")
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_getIntMark, True, rgbColor)
                                                Else
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, getOriginalVal(sx_drEMark(0)("Mark")), True, rgbColor)
                                                End If

                                                totalColIm = xCol
                                                xCol += 2
                                            End If

                                        End If
                                    End If


                                Else
                                    ' Without a mark row, blank cells are written with the same
                                    ' widths as a filled row. That is the mark plus the % in
                                    ' Internal/Terminal mode, and a two-column pair otherwise.
                                    If promotionMethod = "Internal/Terminal" Then
                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, "", True, rgbColor)
                                        totalColIm = xCol
                                        xCol += 1
                                        If chkShowMarkOnly.Checked Then
                                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                            epercentageColE = xCol
                                            xCol += 2
                                        Else
                                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, "", True, rgbColor)
                                            epercentageColE = xCol
                                            xCol += 1

                                        End If
                                    Else
                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                        totalColIm = xCol
                                        xCol += 2
                                    End If

                                End If
                            Next

                            ' Unless mark-only is set, the terminal grade column closes the
                            ' terminal part. It holds sx_ETq1, taken from the first row that had a
                            ' TerminalGrade.
                            If promotionMethod = "Internal/Terminal" Then
                                If chkShowMarkOnly.Checked = False Then
                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, sx_ETq1, True, rgbColor)
                                    gradeColJ = xCol
                                    xCol += 1
                                End If
                            End If
                        End If
                    End If

                    ' These hold the subject's term summary: TermMark, the rounded TermMarkInPer,
                    ' TermGrade and PromotionGrade. They are cleared so a subject without mark
                    ' rows shows blanks.
                    sx_Int1 = ""
                    sx_Imarkper = ""
                    sx_Ext1 = ""
                    sx_Ev1 = ""
                    ' TermMark, TermMarkInPer, TermGrade and PromotionGrade are read from the
                    ' subject's first mark row, whatever its assessment.
                    sx_Idr = dtStudentMarkDetails.Select("SubjectId=" & dtSubjects.Rows(sx_j)("SubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))
                    If sx_Idr.Length > 0 Then
                        If IsDBNull(sx_Idr(0)("TermMark")) Then
                            sx_Int1 = ""
                        Else
                            sx_Int1 = getOriginalVal(sx_Idr(0)("TermMark"))
                        End If
                        If IsDBNull(sx_Idr(0)("TermMarkInPer")) Then
                            sx_Imarkper = ""
                        Else
                            sx_Imarkper = ourRound(sx_Idr(0)("TermMarkInPer"))
                        End If

                        If IsDBNull(sx_Idr(0)("TermGrade")) Then
                            sx_Ext1 = ""
                        Else
                            sx_Ext1 = sx_Idr(0)("TermGrade")
                        End If

                        If IsDBNull(sx_Idr(0)("PromotionGrade")) Then
                            sx_Ev1 = ""
                        Else
                            sx_Ev1 = sx_Idr(0)("PromotionGrade")
                        End If
                    End If

                    ' Summary cells use light green when the fill is on.
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "226,239,218"
                    End If


                    ' Internal/Terminal mode shows the term mark, its % and PromotionGrade under
                    ' the Grand Total, % and Overall Grade headings. The grade cell is last, so
                    ' xCol is not advanced after it.
                    If promotionMethod = "Internal/Terminal" Then
                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, sx_Int1, True, rgbColor)
                        totalColT = xCol
                        xCol += 1
                        If chkShowMarkOnly.Checked Then
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_Imarkper, True, rgbColor)
                            tpercentageColI = xCol
                            xCol += 2
                        Else
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, sx_Imarkper, True, rgbColor)
                            tpercentageColI = xCol
                            xCol += 1
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, sx_Ev1, True, rgbColor)
                        End If

                    ElseIf chkShowOnlyGrade.Checked = True Then
                        ' In only-grade mode the overall grade spans three columns. The cells to
                        ' its right are merged from the heading row down to forEndRow into one
                        ' blank block.
                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 2) & xRow, True, False, 10, True, sx_Ext1, True, rgbColor)
                        totalColT = xCol
                        tpercentageColI = xCol
                        ' The merge is repeated on every subject row with the same bounds, from
                        ' the heading row down to forEndRow, the last subject row.
                        If getExcelColumnChar(xCol + 2) <> EndColumn Then
                            setCellValues(chartSheet, getExcelColumnChar(xCol + 3) & xRow, EndColumn & xRow, True, False, 10, True, "", True, "228, 223, 236")
                            chartSheet.Range(getExcelColumnChar(xCol + 3) & startingRowOverAllGradeLabel, EndColumn & forEndRow).Merge()
                        End If

                    Else
                        ' The default layout shows TermMark over two columns, then the % and
                        ' TermGrade. In mark-only mode the % spans three columns and no grade is
                        ' shown, as in the heading.
                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_Int1, True, rgbColor)
                        totalColT = xCol
                        xCol += 2
                        If chkShowMarkOnly.Checked Then
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 2) & xRow, True, False, 10, True, sx_Imarkper, True, rgbColor)
                            tpercentageColI = xCol
                            xCol += 3
                        Else
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, sx_Imarkper, True, rgbColor)
                            tpercentageColI = xCol
                            xCol += 2
                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol) & xRow, False, False, 10, True, sx_Ext1, True, rgbColor)
                        End If
                    End If
                    ' The graph gets one row per subject, in subject order. MarkInPer is the
                    ' rounded term percentage. Class average and class top stay blank when
                    ' dtGraphValues has no row for the subject.
                    dtGraph.Rows.Add()
                    Dim lngraphRow As Integer = dtGraph.Rows.Count - 1
                    If dr_Graph.Length > 0 Then

                        ' ShortName labels the chart category. MaxMark and AvgMark from
                        ' dtGraphValues become the Class Top and Class Avg. series.
                        dtGraph.Rows(lngraphRow)("SubjectName") = dr_Graph(0)("ShortName")
                        dtGraph.Rows(lngraphRow)("MaxPer") = dr_Graph(0)("MaxMark")
                        dtGraph.Rows(lngraphRow)("AvgPer") = dr_Graph(0)("AvgMark")
                    Else
                        ' Without graph values, the label still comes from the option's ShortName
                        ' when the student has an option, and otherwise from the course subject.
                        If drASubject.Length > 0 Then
                            dtGraph.Rows(lngraphRow)("SubjectName") = drASubject(0)("ShortName")
                        Else
                            dtGraph.Rows(lngraphRow)("SubjectName") = dtSubjects.Rows(sx_j)("ShortName")
                        End If
                        dtGraph.Rows(lngraphRow)("MaxPer") = ""
                        dtGraph.Rows(lngraphRow)("AvgPer") = ""
                    End If
                    ' The student's bar is the rounded term percentage shown in the row, or empty
                    ' when the subject had none.
                    dtGraph.Rows(lngraphRow)("MarkInPer") = sx_Imarkper
                Next

                ' xRow is now the last subject row, which gets the 20-point height in the compact
                ' layout.
                If chkGraph.Checked = False And chkShowCo_Scholastic_Subjects.Checked = False Then
                    chartSheet.Range("C" & xRow, EndColumn & xRow).RowHeight = 20
                End If

                pgbTermRC.Value = 40
                lblProgressPercentage.Text = "40  % of " & dtStudentPersonalDetails.Rows(as_i)("Name")


                ' The Max. Marks row is also inside this block, so hiding the grand total drops
                ' both rows.
                If chkShowGrandTotal.Checked Then
                    xRow += 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "252,228,214"
                        chartSheet.Range("C" & xRow, EndColumn & xRow).Interior.Color = RGB(252, 228, 214)
                    End If

                    ' gradeStartLabel is column E, the first mark column. In only-grade mode the
                    ' cells from E up to the overall grade are merged and left blank on this row.
                    Dim gradeStartLabel As String = "E"
                    If chkShowOnlyGrade.Checked Then
                        setCellValues(chartSheet, "C" & xRow, "D" & xRow, True, True, 10, True, "Total Grade", False, rgbColor)
                    Else
                        setCellValues(chartSheet, "C" & xRow, "D" & xRow, True, True, 10, True, "Total Marks", False, rgbColor)
                    End If

                    If chkGraph.Checked = False And chkShowCo_Scholastic_Subjects.Checked = False Then
                        chartSheet.Range("C" & xRow, EndColumn & xRow).RowHeight = 20
                    End If
                    Dim drGradd() As DataRow

                    ' The maximum internal total is the promotional subject count times the
                    ' per-subject internal maximum. For example, 6 subjects at 40 give 240, and
                    ' 180 marks give 75%. A zero product skips the internal totals.
                    internalInternalTotal = promotionalSubjectCount * internalTotal
                    ' A percentage needs a non-zero maximum. A zero product skips the internal
                    ' figures and leaves their cells empty.
                    If internalInternalTotal <> 0 Then


                        ' sx_ITotalMark is the sum built in the subject loop. The result is
                        ' rounded by ourRound in the next step.
                        sx_ITotalPercen = (sx_ITotalMark / internalInternalTotal) * 100
                        sx_ITotalPercen = ourRound(sx_ITotalPercen)
                        ' dtGrade is loaded again before the lowest grade is looked up.
                        dtGrade = getGrade()
                        If dtGrade.Rows.Count > 0 Then
                            ' The total grade is not always taken from the percentage. If any of
                            ' the student's promotion mark rows carries the grade whose
                            ' MinPercentage is the lowest in dtGrade, that lowest grade is shown
                            ' instead. A 78% internal total still shows the lowest grade when one
                            ' subject's InternalGradeId is that grade. The same rule is repeated
                            ' for the terminal total and the overall grade.
                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                        Else
                            ' With no grades, minPer is 0. If no grade then has MinPercentage 0,
                            ' the total grade stays empty for this student.
                            minPer = 0
                        End If
                        ' drGradd holds the grade rows whose MinPercentage equals that lowest
                        ' value. The first of them gives the GradeId and GradeName used below.
                        drGradd = dtGrade.Select("MinPercentage=" & minPer)
                        If drGradd.Length > 0 Then
                            ' sx_Idr is reused here for a different query: any promotion row of
                            ' the student whose InternalGradeId is that lowest grade.
                            sx_Idr = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & " AND ConsiderPromotion='Y'" & " AND InternalGradeId =" & drGradd(0)("GradeId"))

                            If sx_Idr.Length > 0 Then
                                Dim cvgrade As System.Data.DataTable = sx_Idr.CopyToDataTable
                                sxGrdIntq1 = drGradd(0)("GradeName")
                            Else
                                ' Called with a percentage, getGrade returns the grade name for
                                ' it. A total of 75 gives whichever grade covers 75.
                                sxGrdIntq1 = getGrade(sx_ITotalPercen)
                            End If
                        End If
                        ' The figures go under the columns remembered from the last subject row:
                        ' the total, the %, and the grade unless mark-only is set.
                        If promotionMethod = "Internal/Terminal" Then

                            setCellValues(chartSheet, getExcelColumnChar(totalColIi) & xRow, getExcelColumnChar(totalColIi) & xRow, False, True, 10, True, sx_ITotalMark, True, rgbColor)
                            If chkShowMarkOnly.Checked Then

                                setCellValues(chartSheet, getExcelColumnChar(ipercentageColIi) & xRow, getExcelColumnChar(ipercentageColIi + 1) & xRow, True, True, 10, True, sx_ITotalPercen, True, rgbColor)
                            Else
                                setCellValues(chartSheet, getExcelColumnChar(ipercentageColIi) & xRow, getExcelColumnChar(ipercentageColIi) & xRow, False, True, 10, True, sx_ITotalPercen, True, rgbColor)
                                setCellValues(chartSheet, getExcelColumnChar(gradeColIj) & xRow, getExcelColumnChar(gradeColIj) & xRow, False, True, 10, True, sxGrdIntq1, True, rgbColor)
                            End If

                        Else
                            ' Both branches write the internal total across totalColIi and the
                            ' next column.
                            If chkShowOnlyGrade.Checked = False Then
                                setCellValues(chartSheet, getExcelColumnChar(totalColIi) & xRow, getExcelColumnChar(totalColIi + 1) & xRow, True, True, 10, True, sx_ITotalMark, True, rgbColor)

                            Else
                                setCellValues(chartSheet, getExcelColumnChar(totalColIi) & xRow, getExcelColumnChar(totalColIi + 1) & xRow, True, True, 10, True, sx_ITotalMark, True, rgbColor)

                            End If
                        End If
                    End If

                    ' This is the same calculation for the terminal marks, using terminalTotal.
                    terminalTerminalTotal = promotionalSubjectCount * terminalTotal
                    If terminalTerminalTotal <> 0 Then
                        ' For example, 6 subjects with a terminal maximum of 60 give a
                        ' terminalTerminalTotal of 360, and a summed terminal mark of 270 gives
                        ' 75.
                        sx_ETotalPercen1 = (sx_ETotalMark / terminalTerminalTotal) * 100
                        sx_ETotalPercen1 = ourRound(sx_ETotalPercen1)

                        dtGrade = getGrade()
                        If dtGrade.Rows.Count > 0 Then
                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                        Else
                            minPer = 0
                        End If
                        drGradd = dtGrade.Select("MinPercentage=" & minPer)
                        If drGradd.Length > 0 Then

                            ' The lowest-grade check here uses TerminalGradeId instead of
                            ' InternalGradeId.
                            sx_Idr = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & " AND ConsiderPromotion='Y'" & " AND TerminalGradeId =" & drGradd(0)("GradeId"))
                            If sx_Idr.Length > 0 Then


                                sxGrdExtq1 = drGradd(0)("GradeName")
                            Else
                                ' Otherwise getGrade is used on the terminal percentage, so 270 of
                                ' 360 gives getGrade(75).
                                sxGrdExtq1 = getGrade(sx_ETotalPercen1)

                            End If
                        End If
                        ' The terminal figures go under totalColIm and epercentageColE, and the
                        ' grade goes under gradeColJ unless mark-only is set.
                        If promotionMethod = "Internal/Terminal" Then
                            setCellValues(chartSheet, getExcelColumnChar(totalColIm) & xRow, getExcelColumnChar(totalColIm) & xRow, False, True, 10, True, sx_ETotalMark, True, rgbColor)
                            If chkShowMarkOnly.Checked Then
                                setCellValues(chartSheet, getExcelColumnChar(epercentageColE) & xRow, getExcelColumnChar(epercentageColE + 1) & xRow, True, True, 10, True, sx_ETotalPercen1, True, rgbColor)
                            Else
                                setCellValues(chartSheet, getExcelColumnChar(epercentageColE) & xRow, getExcelColumnChar(epercentageColE) & xRow, False, True, 10, True, sx_ETotalPercen1, True, rgbColor)
                                setCellValues(chartSheet, getExcelColumnChar(gradeColJ) & xRow, getExcelColumnChar(gradeColJ) & xRow, False, True, 10, True, sxGrdExtq1, True, rgbColor)
                            End If
                        Else
                            ' In only-grade mode the terminal total cell is written blank.
                            If chkShowOnlyGrade.Checked = False Then
                                setCellValues(chartSheet, getExcelColumnChar(totalColIm) & xRow, getExcelColumnChar(totalColIm + 1) & xRow, True, True, 10, True, sx_ETotalMark, True, rgbColor)

                            Else
                                setCellValues(chartSheet, getExcelColumnChar(totalColIm) & xRow, getExcelColumnChar(totalColIm + 1) & xRow, True, True, 10, True, "", True, rgbColor)

                            End If
                        End If

                    End If
                    pgbTermRC.Value = 50
                    lblProgressPercentage.Text = "50 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")
                    ' With no promotional subjects, the grand figures are set to zero in the Else
                    ' branch, so the Max. Marks row leaves the grand total empty.
                    If promotionalSubjectCount <> 0 Then


                        ' The grand maximum is the subject count times termTotal, and the grand
                        ' mark is the internal plus terminal marks. For example, 6 × 100 gives
                        ' 600, and 180 + 300 gives 480, which is 80%.
                        terminalGrandTotal = promotionalSubjectCount * termTotal
                        If terminalGrandTotal <> 0 Then
                            ' sx_GTotal adds the two running sums, so both the internal and the
                            ' terminal marks count toward the grand figure.
                            sx_GTotal = sx_ITotalMark + sx_ETotalMark
                            sx_GTotalPercen = (sx_GTotal / terminalGrandTotal) * 100
                            sx_GTotalPercen = ourRound(sx_GTotalPercen)
                            ' With subject-wise promotion, the lowest-grade check uses
                            ' PromotionGradeId for Internal/Terminal and TermGradeId otherwise.
                            ' Without subject-wise promotion, the overall grade comes from the
                            ' percentage alone.
                            If subjectWisePromotionMethod = True Then
                                If promotionMethod = "Internal/Terminal" Then
                                    ' Mark-only mode writes the grand total and the % without a
                                    ' grade.
                                    If chkShowMarkOnly.Checked Then
                                        setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT) & xRow, True, True, 10, True, sx_GTotal, True, rgbColor)
                                        setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 1) & xRow, True, True, 10, True, sx_GTotalPercen, True, rgbColor)
                                    Else
                                        setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT) & xRow, False, True, 10, True, sx_GTotal, True, rgbColor)
                                        setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI) & xRow, False, True, 10, True, sx_GTotalPercen, True, rgbColor)
                                        dtGrade = getGrade()
                                        If dtGrade.Rows.Count > 0 Then
                                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                        Else
                                            minPer = 0
                                        End If
                                        drGradd = dtGrade.Select("MinPercentage=" & minPer)
                                        If drGradd.Length > 0 Then
                                            sx_Idr = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & " AND ConsiderPromotion='Y'" & " AND PromotionGradeId=" & drGradd(0)("GradeId"))
                                            If sx_Idr.Length > 0 Then

                                                setCellValues(chartSheet, getExcelColumnChar(gradeColIi) & xRow, getExcelColumnChar(gradeColIi) & xRow, True, True, 10, True, drGradd(0)("GradeName"), True, rgbColor)
                                                ' terminalGrandGradeName keeps the overall grade
                                                ' that was written on the card.
                                                terminalGrandGradeName = drGradd(0)("GradeName")
                                            Else

                                                ' Without a promotion row at the lowest
                                                ' PromotionGradeId, the grade comes from the grand
                                                ' percentage. For example, 480 of 600 gives
                                                ' getGrade(80).
                                                setCellValues(chartSheet, getExcelColumnChar(gradeColIi) & xRow, getExcelColumnChar(gradeColIi) & xRow, True, True, 10, True, getGrade(sx_GTotalPercen), True, rgbColor)
                                                terminalGrandGradeName = getGrade(sx_GTotalPercen)
                                            End If
                                        End If
                                    End If

                                Else
                                    ' Mark-only mode uses the two-column total and the
                                    ' three-column % laid out in the heading.
                                    If chkShowMarkOnly.Checked Then
                                        setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT + 1) & xRow, True, True, 10, True, sx_GTotal, True, rgbColor)
                                        setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 2) & xRow, True, True, 10, True, sx_GTotalPercen, True, rgbColor)
                                    Else
                                        ' In only-grade mode the total and % cells are written
                                        ' blank, so only the grade shows on this row.
                                        If chkShowOnlyGrade.Checked = False Then
                                            setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT + 1) & xRow, True, True, 10, True, sx_GTotal, True, rgbColor)
                                            setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 1) & xRow, True, True, 10, True, sx_GTotalPercen, True, rgbColor)
                                        Else
                                            setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT + 1) & xRow, True, True, 10, True, "", True, rgbColor)
                                            setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 1) & xRow, True, True, 10, True, "", True, rgbColor)
                                        End If
                                        dtGrade = getGrade()
                                        If dtGrade.Rows.Count > 0 Then
                                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                        Else
                                            minPer = 0
                                        End If
                                        drGradd = dtGrade.Select("MinPercentage= " & minPer)
                                        If drGradd.Length > 0 Then
                                            Dim bx As System.Data.DataTable = drGradd.CopyToDataTable
                                            ' In this layout the lowest-grade check uses
                                            ' TermGradeId.
                                            sx_Idr = dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & " And ConsiderPromotion='Y'" & " AND TermGradeId=" & drGradd(0)("GradeId"))
                                            If chkShowOnlyGrade.Checked = True Then
                                                If sx_Idr.Length > 0 Then
                                                    ' The grade fills three merged columns, as in the
                                                    ' heading and the subject rows.
                                                    setCellValues(chartSheet, getExcelColumnChar(gradeColIi) & xRow, getExcelColumnChar(gradeColIi + 2) & xRow, True, True, 10, True, drGradd(0)("GradeName"), True, rgbColor)
                                                    terminalGrandGradeName = drGradd(0)("GradeName")
                                                    ' In only-grade mode the cells from E up to the
                                                    ' grade are merged and left blank, so the totals row
                                                    ' shows only the grade.
                                                    setCellValues(chartSheet, gradeStartLabel & xRow, getExcelColumnChar(gradeColIi - 1) & xRow, True, True, 10, True, "", True, rgbColor)

                                                    If getExcelColumnChar(gradeColIi + 2) <> EndColumn Then
                                                        setCellValues(chartSheet, getExcelColumnChar(gradeColIi + 3) & xRow, EndColumn & xRow, True, False, 10, True, "", True, "228, 223, 236")
                                                        ' This merge runs from the heading row to the totals
                                                        ' row, covering the block already merged for each
                                                        ' subject.
                                                        chartSheet.Range(getExcelColumnChar(gradeColIi + 3) & startingRowOverAllGradeLabel, EndColumn & xRow).Merge()

                                                    End If
                                                Else


                                                    ' Without such a row, the grade comes from getGrade
                                                    ' on the grand percentage, and the same blank merges
                                                    ' follow.
                                                    setCellValues(chartSheet, getExcelColumnChar(gradeColIi) & xRow, getExcelColumnChar(gradeColIi + 2) & xRow, True, True, 10, True, getGrade(sx_GTotalPercen), True, rgbColor)
                                                    terminalGrandGradeName = getGrade(sx_GTotalPercen)
                                                    setCellValues(chartSheet, gradeStartLabel & xRow, getExcelColumnChar(gradeColIi - 1) & xRow, True, True, 10, True, "", True, rgbColor)
                                                    If getExcelColumnChar(gradeColIi + 2) <> EndColumn Then
                                                        setCellValues(chartSheet, getExcelColumnChar(gradeColIi + 3) & xRow, EndColumn & xRow, True, False, 10, True, "", True, "228, 223, 236")
                                                        chartSheet.Range(getExcelColumnChar(gradeColIi + 3) & startingRowOverAllGradeLabel, EndColumn & xRow).Merge()

                                                    End If
                                                End If
                                            Else
                                                ' Outside only-grade mode the grade takes the single
                                                ' Overall Grade column.
                                                If sx_Idr.Length > 0 Then
                                                    setCellValues(chartSheet, getExcelColumnChar(gradeColIi) & xRow, getExcelColumnChar(gradeColIi) & xRow, True, True, 10, True, drGradd(0)("GradeName"), True, rgbColor)
                                                    terminalGrandGradeName = drGradd(0)("GradeName")
                                                Else
                                                    setCellValues(chartSheet, getExcelColumnChar(gradeColIi) & xRow, getExcelColumnChar(gradeColIi) & xRow, True, True, 10, True, getGrade(sx_GTotalPercen), True, rgbColor)
                                                    terminalGrandGradeName = getGrade(sx_GTotalPercen)
                                                End If

                                            End If
                                        End If
                                    End If

                                End If
                            Else
                                ' Without subject-wise promotion, mark-only mode writes only the
                                ' total and the %. The other layouts take the grade from getGrade
                                ' on the grand percentage alone, with no lowest-grade check.
                                If chkShowMarkOnly.Checked Then
                                    setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT + 1) & xRow, True, True, 10, True, sx_GTotal, True, rgbColor)
                                    setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 2) & xRow, True, True, 10, True, sx_GTotalPercen, True, rgbColor)
                                ElseIf chkShowOnlyGrade.Checked Then
                                    setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT + 1) & xRow, True, True, 10, True, "", True, rgbColor)
                                    setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 1) & xRow, True, True, 10, True, "", True, rgbColor)

                                    ' OverallGrandGrade is set from the percentage and written in
                                    ' the three merged grade columns.
                                    OverallGrandGrade = getGrade(sx_GTotalPercen)
                                    setCellValues(chartSheet, getExcelColumnChar(gradeColIi) & xRow, getExcelColumnChar(gradeColIi + 2) & xRow, True, True, 10, True, OverallGrandGrade, True, rgbColor)
                                    terminalGrandGradeName = OverallGrandGrade
                                    setCellValues(chartSheet, gradeStartLabel & xRow, getExcelColumnChar(gradeColIi - 1) & xRow, True, True, 10, True, "", True, rgbColor)
                                    If getExcelColumnChar(gradeColIi + 2) <> EndColumn Then
                                        setCellValues(chartSheet, getExcelColumnChar(gradeColIi + 3) & xRow, EndColumn & xRow, True, False, 10, True, "", True, "228, 223, 236")
                                        chartSheet.Range(getExcelColumnChar(gradeColIi + 3) & startingRowOverAllGradeLabel, EndColumn & xRow).Merge()

                                    End If
                                Else
                                    setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT + 1) & xRow, True, True, 10, True, sx_GTotal, True, rgbColor)
                                    setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 1) & xRow, True, True, 10, True, sx_GTotalPercen, True, rgbColor)
                                    OverallGrandGrade = getGrade(sx_GTotalPercen)
                                    setCellValues(chartSheet, getExcelColumnChar(gradeColIi) & xRow, getExcelColumnChar(gradeColIi) & xRow, True, True, 10, True, OverallGrandGrade, True, rgbColor)
                                    terminalGrandGradeName = OverallGrandGrade
                                End If
                            End If

                        End If
                    Else
                        ' Setting the grand figures to zero makes the Max. Marks check skip the
                        ' grand total cell for this student.
                        terminalGrandTotal = 0
                        sx_GTotal = 0
                        sx_GTotalPercen = 0
                        sx_GTotalPercen = 0
                    End If

                    ' The Max. Marks row is shown only when marks are shown. Its cells are filled
                    ' white either way.
                    If chkShowOnlyGrade.Checked = False Then
                        ' The Max. Marks row goes directly below the totals row.
                        xRow += 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "255,255,255"
                        End If
                        chartSheet.Range("C" & xRow, EndColumn & xRow).Interior.Color = RGB(255, 255, 255)
                        setCellValues(chartSheet, "C" & xRow, "D" & xRow, True, True, 10, True, "Max. Marks", False, rgbColor)

                        If chkGraph.Checked = False And chkShowCo_Scholastic_Subjects.Checked = False Then
                            chartSheet.Range("C" & xRow, EndColumn & xRow).RowHeight = 20
                        End If
                        ' Each maximum is written only when it is non-zero, under the column of
                        ' its total. For example, 240 goes under the internal total, 360 under the
                        ' terminal total and 600 under the grand total.
                        If promotionMethod = "Internal/Terminal" Then
                            If internalInternalTotal <> 0 Then
                                setCellValues(chartSheet, getExcelColumnChar(totalColIi) & xRow, getExcelColumnChar(totalColIi) & xRow, False, False, 10, True, internalInternalTotal, False, rgbColor)
                            End If
                            If terminalTerminalTotal <> 0 Then

                                setCellValues(chartSheet, getExcelColumnChar(totalColIm) & xRow, getExcelColumnChar(totalColIm) & xRow, False, False, 10, True, terminalTerminalTotal, False, rgbColor)
                            End If
                            If terminalGrandTotal <> 0 Then

                                setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT) & xRow, False, False, 10, True, terminalGrandTotal, False, rgbColor)
                            End If
                            ' In mark-only mode the % cells on this row are written blank over the
                            ' same widths as the rows above. The non-zero checks skip any column
                            ' that was never assigned during this run.
                            If chkShowMarkOnly.Checked Then
                                If ipercentageColIi <> 0 Then
                                    setCellValues(chartSheet, getExcelColumnChar(ipercentageColIi) & xRow, getExcelColumnChar(ipercentageColIi + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                                End If
                                If epercentageColE <> 0 Then
                                    setCellValues(chartSheet, getExcelColumnChar(epercentageColE) & xRow, getExcelColumnChar(epercentageColE + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                                End If
                                If tpercentageColI <> 0 Then
                                    setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                                End If
                            End If
                        Else
                            ' For the other methods each maximum spans two columns, matching the
                            ' totals row.
                            If internalInternalTotal <> 0 Then
                                setCellValues(chartSheet, getExcelColumnChar(totalColIi) & xRow, getExcelColumnChar(totalColIi + 1) & xRow, True, False, 10, True, internalInternalTotal, False, rgbColor)
                            End If
                            If terminalTerminalTotal <> 0 Then
                                setCellValues(chartSheet, getExcelColumnChar(totalColIm) & xRow, getExcelColumnChar(totalColIm + 1) & xRow, True, False, 10, True, terminalTerminalTotal, False, rgbColor)
                            End If
                            If terminalGrandTotal <> 0 Then
                                setCellValues(chartSheet, getExcelColumnChar(totalColT) & xRow, getExcelColumnChar(totalColT + 1) & xRow, True, False, 10, True, terminalGrandTotal, False, rgbColor)

                                ' Along with the grand maximum, a blank two-column % cell is
                                ' written. In mark-only mode a three-column blank % cell is then
                                ' written over it to match the heading.
                                setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                            End If
                            If tpercentageColI <> 0 Then
                                If chkShowMarkOnly.Checked Then
                                    setCellValues(chartSheet, getExcelColumnChar(tpercentageColI) & xRow, getExcelColumnChar(tpercentageColI + 2) & xRow, True, False, 10, True, "", False, rgbColor)
                                End If
                            End If
                        End If
                    End If
                End If
                pgbTermRC.Value = 55
                lblProgressPercentage.Text = "55 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")
                ' Borders are drawn over columns C to EndColumn, from the heading row to the last
                ' scholastic row.
                Dim forEvalEndRow As Integer
                ' forEvalEndRow is the last scholastic row: the Max. Marks row, the totals row or
                ' the last subject row, depending on what was shown.
                forEvalEndRow = CInt(xRow)
                ' Grey is used for the grid lines.
                rgbColor = "166,166,166"
                If newTabulation Then
                    xlDrawLines(chartSheet, linecountRowy, forEvalEndRow, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)

                Else

                    xlDrawLines(chartSheet, linecountRowy, forEvalEndRow, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

                End If


                ' The additional-subjects grid needs both additional subjects and additional
                ' assessments.
                If dtSubjectAdditional.Rows.Count > 0 Then
                    If dtAssessmentsAdditional.Rows.Count > 0 Then
                        xRow += 1

                        ' linecountRowy moves to this new heading row, so the second border pass
                        ' starts here instead of at the scholastic heading.
                        linecountRowy = xRow

                        chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "228,223,236"
                            chartSheet.Range("D" & xRow, EndColumn & xRow).Interior.Color = RGB(228, 223, 236)
                        End If
                        ' Only column D carries the label. The assessment headings follow from
                        ' column E.
                        setCellValues(chartSheet, "D" & xRow, "D" & xRow, False, True, 10, False, "Addl.Subjects", True, rgbColor)
                        Dim as_Ex As String = ""
                        xCol = 5

                        Dim forAddAssessEndRow As Integer = CInt(xRow)
                        If dtAssessmentsAdditional.Rows.Count > 0 Then
                            ' as_Ex holds the AssessmentId of the last heading written.
                            as_Ex = dtAssessmentsAdditional.Rows(0)("AssessmentId")
                            For xy As Integer = 0 To dtAssessmentsAdditional.Rows.Count - 1
                                ' Several rows of dtAssessmentsAdditional can share an
                                ' AssessmentId. A column pair is added only when the id differs
                                ' from the previous row, so duplicates collapse only when they are
                                ' adjacent. The rows must therefore come ordered by AssessmentId,
                                ' and the per-subject loop below uses the same rule so its cells
                                ' line up under these headings.
                                If xy <> 0 Then
                                    If as_Ex <> dtAssessmentsAdditional.Rows(xy)("AssessmentId") Then
                                        as_Ex = dtAssessmentsAdditional.Rows(xy)("AssessmentId")
                                        ' Each distinct assessment gets a two-column merged
                                        ' heading with its short name only.
                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, dtAssessmentsAdditional.Rows(xy)("AssessmentShort"), True, rgbColor)
                                        xCol += 2
                                    End If
                                Else

                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, True, 10, True, dtAssessmentsAdditional.Rows(xy)("AssessmentShort"), True, rgbColor)
                                    xCol += 2
                                End If
                            Next
                        End If
                        Dim see1 As String = ""
                        ' The text format covers E to EndColumn from the first additional subject
                        ' row onward. endSubjectRow is one row past the last subject: with the
                        ' heading on row 30 and 3 subjects, the subjects are on rows 31 to 33 and
                        ' the range ends at 34.
                        Dim beginSubjectRow As Integer = CInt(xRow + 1)
                        Dim endSubjectRow As Integer = CInt(dtSubjectAdditional.Rows.Count + beginSubjectRow)

                        ' Marks here are written as text such as "18/20". The text format stops
                        ' Excel from turning a value like "3/4" into a date.
                        chartSheet.Range("E" & beginSubjectRow, EndColumn & endSubjectRow).Cells.NumberFormat = "@"
                        For j As Integer = 0 To dtSubjectAdditional.Rows.Count - 1
                            xRow += 1
                            ' As in Part 1, a chosen option supplies the subject name that is
                            ' shown.
                            Dim drSubject() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(j)("CourseSubjectId") & " And AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))

                            xCol = 5

                            If chkShowFillColor.Checked = False Then
                                rgbColor = ""
                            Else
                                rgbColor = "231,227,249"
                                ' With the fill on, the cells from E get the green base. Each
                                ' assessment cell then passes its own colour by type.
                                chartSheet.Range("E" & xRow, EndColumn & xRow).Interior.Color = RGB(226, 239, 218)
                            End If
                            If drSubject.Length > 0 Then
                                setCellValues(chartSheet, "C" & xRow, "D" & xRow, True, False, 10, False, drSubject(0)("SubjectName"), False, rgbColor)
                            Else
                                setCellValues(chartSheet, "C" & xRow, "D" & xRow, True, False, 10, False, dtSubjectAdditional.Rows(j)("SubjectName"), False, rgbColor)
                            End If
                            ' asen starts at the first AssessmentId, so the first row is always
                            ' handled by the Else branch. Later rows are handled only when the id
                            ' changes, which matches the heading loop above.
                            Dim asen As String = dtAssessmentsAdditional.Rows(0)("AssessmentId")
                            For asei As Integer = 0 To dtAssessmentsAdditional.Rows.Count - 1
                                If dtAssessmentsAdditional.Rows(asei)("AssessmentType") = "I" Then
                                    If chkShowFillColor.Checked = False Then
                                        rgbColor = ""
                                    Else
                                        rgbColor = "221,235,247"
                                    End If
                                Else
                                    If chkShowFillColor.Checked = False Then
                                        rgbColor = ""
                                    Else
                                        rgbColor = "255,242,204"
                                    End If
                                End If
                                If asei <> 0 Then
                                    If asen <> dtAssessmentsAdditional.Rows(asei)("AssessmentId") Then
                                        asen = dtAssessmentsAdditional.Rows(asei)("AssessmentId")
                                        ' Additional subjects are matched by CourseSubjectId,
                                        ' using only the rows not counted for promotion.
                                        Dim drSubjectMark() As DataRow = dtStudentMarkDetails.Select("AssessmentId=" & asen & " And CourseSubjectId=" & dtSubjectAdditional.Rows(j)("CourseSubjectId") & " And AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & " And ConsiderPromotion='N'")
                                        If drSubjectMark.Length > 0 Then
                                            If IsDBNull(drSubjectMark(0)("Attendance")) Then
                                                If IsDBNull(drSubjectMark(0)("Mark")) Then
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                                Else
                                                    If chkShowMarkOnly.Checked Then
                                                        ' The mark and the rounded maximum are joined as
                                                        ' text, so 18 and 20 give 18/20.
                                                        Dim f1 As Double = drSubjectMark(0)("Mark")
                                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, f1 & "/" & ourRound(drSubjectMark(0)("MaxMark")), True, rgbColor)
                                                    ElseIf chkShowOnlyGrade.Checked Then
                                                        Dim f1 As Double = drSubjectMark(0)("Mark")
                                                        ' The grade is taken from mark over rounded maximum
                                                        ' times 100, so 18 out of 20 gives getGrade(90).
                                                        ' Mark-only shows "18/20", and the default shows
                                                        ' both the fraction and the grade in brackets.
                                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, getGrade(drSubjectMark(0)("Mark") / ourRound(drSubjectMark(0)("MaxMark")) * 100), True, rgbColor)
                                                    Else
                                                        Dim f1 As Double = drSubjectMark(0)("Mark")
                                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, f1 & "/" & ourRound(drSubjectMark(0)("MaxMark")) & " (" & getGrade(drSubjectMark(0)("Mark") / ourRound(drSubjectMark(0)("MaxMark")) * 100) & ")", True, rgbColor)
                                                    End If

                                                End If
                                            Else
                                                If drSubjectMark(0)("Attendance") = "A" Then
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                                Else
                                                    If chkShowMarkOnly.Checked Then
                                                        Dim f1 As Double = drSubjectMark(0)("Mark")
                                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, f1 & "/" & ourRound(drSubjectMark(0)("MaxMark")), True, rgbColor)
                                                    ElseIf chkShowOnlyGrade.Checked Then
                                                        Dim f1 As Double = drSubjectMark(0)("Mark")
                                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, getGrade(drSubjectMark(0)("Mark") / ourRound(drSubjectMark(0)("MaxMark")) * 100), True, rgbColor)
                                                    Else
                                                        Dim f1 As Double = drSubjectMark(0)("Mark")
                                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, f1 & "/" & ourRound(drSubjectMark(0)("MaxMark")) & " (" & getGrade(drSubjectMark(0)("Mark") / ourRound(drSubjectMark(0)("MaxMark")) * 100) & ")", True, rgbColor)
                                                    End If

                                                End If
                                            End If

                                        Else
                                            ' When there is no mark row, a blank pair is still
                                            ' written, so later assessments stay under their
                                            ' headings.
                                            setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                        End If

                                        ' xCol moves by two columns only when a new assessment id
                                        ' was handled. This is the same rule that placed the
                                        ' headings.
                                        xCol += 2
                                    End If
                                Else
                                    ' The first assessment row is always handled, using the id
                                    ' that asen was set to.
                                    Dim drSubjectMark() As DataRow = dtStudentMarkDetails.Select("AssessmentId=" & asen & " And CourseSubjectId=" & dtSubjectAdditional.Rows(j)("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & " AND ConsiderPromotion='N'")

                                    If drSubjectMark.Length > 0 Then
                                        If IsDBNull(drSubjectMark(0)("Attendance")) Then
                                            If IsDBNull(drSubjectMark(0)("Mark")) Then
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                            Else
                                                If chkShowMarkOnly.Checked Then
                                                    Dim f2 As Double = drSubjectMark(0)("Mark")
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, f2 & "/" & ourRound(drSubjectMark(0)("MaxMark")), True, rgbColor)
                                                ElseIf chkShowOnlyGrade.Checked Then
                                                    Dim f2 As Double = drSubjectMark(0)("Mark")
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, getGrade(drSubjectMark(0)("Mark") / ourRound(drSubjectMark(0)("MaxMark")) * 100), True, rgbColor)
                                                Else
                                                    Dim f2 As Double = drSubjectMark(0)("Mark")
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, f2 & "/" & ourRound(drSubjectMark(0)("MaxMark")) & " (" & getGrade(drSubjectMark(0)("Mark") / ourRound(drSubjectMark(0)("MaxMark")) * 100) & ")", True, rgbColor)
                                                End If

                                            End If
                                        Else
                                            If drSubjectMark(0)("Attendance") = "A" Then
                                                setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            Else
                                                If chkShowMarkOnly.Checked Then
                                                    Dim f2 As Double = drSubjectMark(0)("Mark")
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, f2 & "/" & ourRound(drSubjectMark(0)("MaxMark")), True, rgbColor)
                                                ElseIf chkShowOnlyGrade.Checked Then
                                                    Dim f2 As Double = drSubjectMark(0)("Mark")
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, getGrade(drSubjectMark(0)("Mark") / ourRound(drSubjectMark(0)("MaxMark")) * 100), True, rgbColor)
                                                Else
                                                    Dim f2 As Double = drSubjectMark(0)("Mark")
                                                    setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, f2 & "/" & ourRound(drSubjectMark(0)("MaxMark")) & " (" & getGrade(drSubjectMark(0)("Mark") / ourRound(drSubjectMark(0)("MaxMark")) * 100) & ")", True, rgbColor)
                                                End If

                                            End If
                                        End If

                                    Else
                                        setCellValues(chartSheet, getExcelColumnChar(xCol) & xRow, getExcelColumnChar(xCol + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                    End If

                                    xCol += 2

                                End If
                            Next
                            ' forEvalEndRow follows the last additional subject row, so the second
                            ' border pass covers it.
                            forEvalEndRow = CInt(xRow)
                            forAddAssessEndRow = CInt(xRow)
                        Next

                    End If
                End If
                pgbTermRC.Value = 60
                lblProgressPercentage.Text = "60 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")
                rgbColor = "166,166,166"
                ' linecountRowy now points at the additional-subjects heading. With no additional
                ' subjects, both bounds are unchanged and the scholastic grid is simply drawn
                ' again.
                If newTabulation Then
                    xlDrawLines(chartSheet, linecountRowy, forEvalEndRow, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)
                Else
                    xlDrawLines(chartSheet, linecountRowy, forEvalEndRow, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)
                End If


                xRow += 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "252,213,180"
                End If
                ' The full-width row from C to EndColumn holds internalFullName, directly below
                ' the grids.
                setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 10, True, internalFullName, False, rgbColor)

                ' For the two special SelectedValue entries, the number of comma-separated items
                ' in the combo's Tag chooses between the 3-term and 2-term layouts. Any other
                ' count falls back to the single-term layout.
                Dim chartTerm() As String = Split(cbocoScholasticTerm.Tag, ",")
                ' checkPartToBeExported starts as False. It becomes True only when a co-scholastic
                ' part is drawn without the graph.
                Dim checkPartToBeExported As Boolean = False
                If chkShowCo_Scholastic_Subjects.Checked Then
                    If chkGraph.Checked = True Then
                        ' The co-scholastic part is drawn when either dtPart2Subjects or
                        ' dtPart3Subjects has rows.
                        If dtPart2Subjects.Rows.Count <> 0 Or dtPart3Subjects.Rows.Count <> 0 Then
                            If cbocoScholasticTerm.SelectedValue = -9998 Or cbocoScholasticTerm.SelectedValue = -9999 Then
                                If chartTerm.Length = 3 Then
                                    ' Each part function returns the row on which drawing
                                    ' continues.
                                    xRow = part2OrPart3TermCustom(chartSheet, xRow, dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"), xsheet, 3)
                                ElseIf chartTerm.Length = 2 Then
                                    xRow = part2OrPart3TermCustom(chartSheet, xRow, dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"), xsheet, 2)
                                Else
                                    ' Any other Tag count uses the standard part drawing.
                                    xRow = part2OrPart3(chartSheet, xRow, dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"), xsheet)
                                End If

                            Else
                                xRow = part2OrPart3(chartSheet, xRow, dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"), xsheet)
                            End If

                            ' Keeping the flag False lets the Remarks and Result sections follow
                            ' the graph layout.
                            checkPartToBeExported = False
                        Else
                            ' When there are no co-scholastic subjects to show, the grade
                            ' description is shown instead, except in mark-only mode.
                            If chkShowMarkOnly.Checked = False Then
                                xRow += 1
                                chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                                rgbColor = "177, 160, 199"
                                setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Grade Description", False, rgbColor)

                                xRow += 1
                                If chkShowFillColor.Checked = False Then
                                    rgbColor = ""
                                Else
                                    rgbColor = "231,227,249"
                                End If

                                ' gradeValue_Scholastic fills one merged row from C to EndColumn.
                                setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 11, False, gradeValue_Scholastic, True, rgbColor)
                            End If
                        End If
                    Else
                        If dtPart2Subjects.Rows.Count <> 0 Or dtPart3Subjects.Rows.Count <> 0 Then
                            If cbocoScholasticTerm.SelectedValue = -9998 Or cbocoScholasticTerm.SelectedValue = -9999 Then
                                If chartTerm.Length = 3 Then
                                    ' The NoGraph variants take the same arguments, including
                                    ' xsheet, and also return the next row.
                                    xRow = part2OrPart3_NoGraphTermCustom(chartSheet, xRow, dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"), xsheet, 3)
                                ElseIf chartTerm.Length = 2 Then
                                    xRow = part2OrPart3_NoGraphTermCustom(chartSheet, xRow, dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"), xsheet, 2)
                                Else
                                    xRow = part2OrPart3_NoGraph(chartSheet, xRow, dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"), xsheet)
                                End If

                            Else
                                xRow = part2OrPart3_NoGraph(chartSheet, xRow, dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"), xsheet)
                            End If

                            checkPartToBeExported = True
                        Else
                            If chkShowMarkOnly.Checked = False Then
                                xRow += 1
                                chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                                rgbColor = "177, 160, 199"
                                setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Grade Description", False, rgbColor)

                                xRow += 1
                                If chkShowFillColor.Checked = False Then
                                    rgbColor = ""
                                Else
                                    rgbColor = "231,227,249"
                                End If

                                setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 11, False, gradeValue_Scholastic, True, rgbColor)
                            End If
                        End If
                    End If
                Else
                    ' With the co-scholastic subjects off, the grade description is shown unless
                    ' mark-only is set.
                    If chkShowMarkOnly.Checked = False Then

                        xRow += 1
                        chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177, 160, 199"
                        setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Grade Description", False, rgbColor)

                        xRow += 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231,227,249"
                        End If

                        setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 11, False, gradeValue_Scholastic, True, rgbColor)

                    End If
                End If

                pgbTermRC.Value = 70
                lblProgressPercentage.Text = "70 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")
                ' The graph is drawn only when chkShowTools is off and chkGraph is on.
                If chkShowTools.Checked = False Then
                    If chkGraph.Checked Then

                        ' The Performance Graph heading uses the same tab and band as the other
                        ' sections.
                        xRow += 1
                        chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177, 160, 199"
                        setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Performance Graph", False, rgbColor)
                        xRow += 1
                        ' The chart floats over this row, so the row is made as tall as the
                        ' placeholder height. The chart's own height comes from txtGraphHeight.
                        chartSheet.Rows(xRow).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))
                        ' The chart object also counts as a shape on the sheet. Raising imgNo for
                        ' it keeps the count right for the next card's photo in print mode.
                        imgNo += 1
                        ' chxRow keeps the top of this student's data block on xsheet, because in
                        ' print mode the blocks of all students are stacked there.
                        Dim chxRow As Integer = CInt(xChartRow)
                        ' Column A holds the subject names and columns B to D the three series, so
                        ' the series come out in the order Class Avg., Class Top, Student.
                        xsheet.Cells(xChartRow, 2).Value = "Class Avg. %"
                        xsheet.Cells(xChartRow, 3).Value = "Class Top %"
                        xsheet.Cells(xChartRow, 4).Value = "Student %"

                        ' Each dtGraph row becomes one data row, starting just below the series
                        ' headers.
                        For xi As Integer = 0 To dtGraph.Rows.Count - 1
                            xChartRow += 1
                            xsheet.Cells(xChartRow, 1).Value = dtGraph.Rows(xi)("SubjectName")
                            xsheet.Cells(xChartRow, 2).Value = dtGraph.Rows(xi)("AvgPer")
                            xsheet.Cells(xChartRow, 3).Value = dtGraph.Rows(xi)("MaxPer")
                            xsheet.Cells(xChartRow, 4).Value = dtGraph.Rows(xi)("MarkInPer")

                        Next
                        ' When there are fewer than five subjects, blank rows are added so the
                        ' chart always has at least six categories. With 3 subjects the loop runs
                        ' from 2 to 4 and adds 3 blank rows; with 0 subjects it runs from -1 to 4
                        ' and adds 6.
                        If dtGraph.Rows.Count - 1 < 4 Then
                            For lg As Integer = dtGraph.Rows.Count - 1 To 4
                                xChartRow += 1
                                xsheet.Cells(xChartRow, 1).Value = ""
                                xsheet.Cells(xChartRow, 2).Value = ""
                                xsheet.Cells(xChartRow, 3).Value = ""
                                xsheet.Cells(xChartRow, 4).Value = ""
                            Next
                        End If
                        ' The extra step leaves one empty row between the data blocks of
                        ' consecutive students.
                        Dim rowgph As Long = xChartRow
                        xChartRow += 1

                        ' The chart's left offset is measured from the sheet's left edge, not from
                        ' column C. Its top lines up with the placeholder row.
                        Dim ch As Microsoft.Office.Interop.Excel.ChartObject = CType(chartSheet.ChartObjects, Microsoft.Office.Interop.Excel.ChartObjects).Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), chartSheet.Cells(xRow, 3).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                        ' The chart inside the object is reached through ch.Chart for the source
                        ' data, the type and the axis settings.
                        Dim chartObj As Microsoft.Office.Interop.Excel.Chart = ch.Chart

                        ' The range runs from the header row, whose column A cell is left empty,
                        ' down to the last padded row. The first row supplies the series names and
                        ' column A the category labels.
                        Dim box As Microsoft.Office.Interop.Excel.Range = xsheet.Range("A" & chxRow, "D" & rowgph)
                        chartObj.SetSourceData(box)

                        ' The clustered column type shows the three values of each subject side by
                        ' side.
                        chartObj.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlColumnClustered

                        Dim ay As Microsoft.Office.Interop.Excel.Axis = ch.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)

                        ' The value axis is fixed at 0 to 100, so every student's chart uses the
                        ' same scale.
                        ay.MinimumScale = 0
                        ay.MaximumScale = 100

                        ' In pattern mode all three series share one brown and differ only by
                        ' their hatch. Series 1 to 3 follow the column order on xsheet.
                        If rdbPattern.Checked Then
                            ' The series are styled only when dtGraph has rows.
                            If dtGraph.Rows.Count > 0 Then
                                chartObj.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                                chartObj.SeriesCollection(1).Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternLightUp
                                chartObj.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                                chartObj.SeriesCollection(2).Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternLightVertical
                                chartObj.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                                chartObj.SeriesCollection(3).Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSemiGray75
                            End If
                        End If
                    End If
                End If

                pgbTermRC.Value = 80
                lblProgressPercentage.Text = "80 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")


                ' A 2.25-point spacer separates the graph or co-scholastic part from the sections
                ' below it.
                xRow += 1
                chartSheet.Rows(xRow).RowHeight = 2.25
                ' checkPartToBeExported is True only when the co-scholastic part was drawn without
                ' the graph. In that case the Remarks and Result sections are skipped entirely.
                If checkPartToBeExported = False Then
                    ' showRemarks decides whether the Remarks heading and its row appear at all.
                    ' chkRemarks only decides whether that row is filled.
                    If showRemarks Then
                        xRow += 1
                        chartSheet.Rows(xRow).RowHeight = 1
                        xRow += 1
                        chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177, 160, 199"
                        setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Remarks", False, rgbColor)
                        xRow += 1
                        ' The remarks row height is given in centimetres and defaults to 2 cm when
                        ' left empty or not a number.
                        Dim remarksHeight As Double
                        ' For example, 3 in the box gives about 85 points.
                        If Double.TryParse(txtRemarksHeight.Text, remarksHeight) Then
                            chartSheet.Range("C" & xRow, EndColumn & xRow).RowHeight = appXL.CentimetersToPoints(remarksHeight)
                        Else
                            chartSheet.Range("C" & xRow, EndColumn & xRow).RowHeight = appXL.CentimetersToPoints(2)
                        End If

                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231,227,249"
                        End If

                        pgbTermRC.Value = 90
                        lblProgressPercentage.Text = "90 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")

                        If showRemarks Then

                            ' Without chkRemarks, or without a remarks row for the student, the
                            ' row is still written blank, so the space stays on the card.
                            If chkRemarks.Checked Then
                                If dtRemarks.Rows.Count > 0 Then

                                    Dim drRemarks() As DataRow = dtRemarks.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))
                                    If drRemarks.Length > 0 Then
                                        ' TrialRemarks is taken from the student's first remarks
                                        ' row.
                                        setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 10, False, drRemarks(0)("TrialRemarks"), True, rgbColor)
                                    Else
                                        setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 10, False, "", True, rgbColor)
                                    End If
                                Else
                                    setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 10, False, "", True, rgbColor)
                                End If
                            Else
                                setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 10, False, "", True, rgbColor)
                            End If
                        End If
                    End If

                    ' The Result section appears only with chkPromotionalRemarks. It shows the
                    ' text that getPromotionalRemarks returns for the student's AdmissionNo.
                    If chkPromotionalRemarks.Checked = True Then
                        Dim promotionRemarks As String
                        promotionRemarks = getPromotionalRemarks(dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))
                        xRow += 1
                        chartSheet.Rows(xRow).RowHeight = 2.25
                        xRow += 1
                        chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177, 160, 199"
                        setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Result", False, rgbColor)
                        xRow += 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231,227,249"
                        End If
                        setCellValues(chartSheet, "C" & xRow, EndColumn & xRow, True, False, 10, False, promotionRemarks, True, rgbColor)
                    End If
                End If

                ' A 1-point row separates the previous section from the Signature heading.
                xRow += 1
                chartSheet.Rows(xRow).RowHeight = 1

                xRow += 1
                chartSheet.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                setCellValues(chartSheet, "D" & xRow, EndColumn & xRow, True, True, 11, False, "Signature of", False, rgbColor)

                ' Both branches move xRow down by four rows in all. This way the Class Teacher,
                ' Parent and Principal labels land on the same row whether or not signature images
                ' are shown. The images are 100 by 30 points.
                If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
                    xRow += 2
                    If newTabulation Then
                        If chkPrinciSignature.Checked = True Then
                            ' With newTabulation, the principal's image goes at column N, under
                            ' the Principal label across N and O. Otherwise it goes at column M,
                            ' under M and N. The class teacher's image goes at column D in both
                            ' layouts.
                            chartSheet.Shapes.AddPicture(signaturePath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 14).Left, chartSheet.Cells(xRow, 15).Top, 100, 30)
                        End If
                        If chkClassTeacherSignature.Checked = True Then
                            chartSheet.Shapes.AddPicture(classTeacherSignaturePath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 4).Left, chartSheet.Cells(xRow, 4).Top, 100, 30)
                        End If
                    Else
                        If chkPrinciSignature.Checked = True Then
                            chartSheet.Shapes.AddPicture(signaturePath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 13).Left, chartSheet.Cells(xRow, 13).Top, 100, 30)
                        End If
                        If chkClassTeacherSignature.Checked = True Then
                            chartSheet.Shapes.AddPicture(classTeacherSignaturePath, Microsoft.Office.Core.MsoTriState.msoFalse, MsoTriState.msoTrue, chartSheet.Cells(xRow, 4).Left, chartSheet.Cells(xRow, 4).Top, 100, 30)
                        End If
                    End If
                    ' imgNo rises by one for a single image and by two when both are shown,
                    ' matching the shapes added.
                    imgNo += 1
                    If chkPrinciSignature.Checked = True And chkClassTeacherSignature.Checked = True Then imgNo += 1
                    xRow += 2

                Else
                    xRow += 4
                End If

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' The labels sit four rows below the Signature heading: Class Teacher in D, Parent
                ' across H to J, and Principal further right.
                setCellValues(chartSheet, "D" & xRow, "D" & xRow, True, True, 9, False, "Class Teacher", False, rgbColor)
                If newTabulation Then
                    setCellValues(chartSheet, "H" & xRow, "J" & xRow, True, True, 9, True, "Parent", False, rgbColor)
                    setCellValues(chartSheet, "N" & xRow, "O" & xRow, True, True, 9, True, "Principal", False, rgbColor)
                Else
                    If promotionMethod = "Internal/Terminal" Then
                        setCellValues(chartSheet, "H" & xRow, "J" & xRow, True, True, 9, True, "Parent", False, rgbColor)
                        setCellValues(chartSheet, "M" & xRow, "N" & xRow, True, True, 9, False, "Principal", False, rgbColor)
                    Else
                        setCellValues(chartSheet, "H" & xRow, "J" & xRow, True, True, 9, True, "Parent", False, rgbColor)
                        setCellValues(chartSheet, "M" & xRow, "N" & xRow, True, True, 9, True, "Principal", False, rgbColor)
                    End If
                End If

                xRow += 1
                ' A lilac band runs below the labels from C to EndColumn.
                chartSheet.Range("C" & xRow, EndColumn & xRow).Interior.Color = RGB(231, 227, 249)

                xRow += 1

                ' showDate is compared with the text "True". The date uses the machine's short
                ' date format.
                If showDate = "True" Then
                    ' After D and E are merged, the date text replaces the single label, so the
                    ' cell reads "Date :" followed by today's date.
                    chartSheet.Cells(xRow, 4).Value = "Date :"
                    With chartSheet.Range("D" & xRow, "E" & xRow)
                        .Merge()
                        .Value = "Date :" & Date.Now.ToShortDateString
                        .HorizontalAlignment = XlHAlign.xlHAlignLeft
                    End With

                End If

                ' The footer text is right-aligned across M to EndColumn.
                setCellValues(chartSheet, "M" & xRow, EndColumn & xRow, True, False, 8, False, "Brightwell Systems", False, rgbColor)
                chartSheet.Range("M" & xRow, EndColumn & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight
                xRow += 1
                ' The dark purple band closes the card and matches the title band at the top.
                chartSheet.Range("C" & xRow, EndColumn & xRow).Interior.Color = RGB(100, 76, 128)

                xRow += 1
                ' This last row is the one the bottom border fill covers. The text height is
                ' converted to the number 9.75.
                chartSheet.Rows(xRow).RowHeight = "9.75"


                ' The card frame is filled in column A, the outer right column and the bottom row,
                ' starting at forStartRow. In print mode each card therefore gets its own frame.
                If chkShowBorder.Checked Then
                    ' The frame is painted after all the content, so its length matches the card,
                    ' from forStartRow down to the bottom row, in column A and in startColumn.
                    chartSheet.Range("A" & forStartRow, "A" & xRow).Interior.Color = RGB(204, 192, 218) 'for left border fill color
                    chartSheet.Range(startColumn & forStartRow, startColumn & xRow).Interior.Color = RGB(204, 192, 218) 'for right border fill color
                    chartSheet.Range("A" & xRow, startColumn & xRow).Interior.Color = RGB(204, 192, 218) 'for bottom border fill color
                End If

                ' A page break after each card makes the next card start on a new page in print
                ' mode.
                xRow += 1
                ' The break is added above the row after the card. In print mode the next card
                ' starts on that row.
                chartSheet.HPageBreaks.Add(chartSheet.Range("A" & xRow))

                ' Only the upload modes set up, save and export the sheet for each student. Print
                ' mode does this once, after the loop.
                If str = "U" Or str = "eSSOnline" Then

                    ' Excel page margins are in points. Zoom comes from trackBar, and Excel
                    ' accepts values from 10 to 400.
                    With chartSheet.PageSetup

                        .RightMargin = 0
                        .LeftMargin = 0
                        .TopMargin = 0.5
                        .BottomMargin = 0.5
                        ' The card is centred on an A4 page with no side margins and half-point
                        ' top and bottom margins.
                        .CenterHorizontally = True
                        .CenterVertically = True
                        .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
                        .PrintGridlines = False
                        .Zoom = trackBar.Value

                    End With
                    ' Selecting A1 leaves the card sheet scrolled to its top when the workbook is
                    ' saved.
                    chartSheet.Cells(1, 1).Select()

                    Dim allSheets As New List(Of String)()

                    ' Only the first sheet is hidden, and the loop stops there. That sheet is
                    ' xsheet, which holds the graph data, because it was added before sheet 1.
                    ' Hidden sheets are left out of the workbook's PDF export, so the PDF holds
                    ' only the card.
                    For Each xlsheet In appXL.Sheets
                        wbXl.Worksheets(xlsheet.Name).Visible = False
                        Exit For
                    Next

                    ' These are the PDF settings: standard quality, document properties included,
                    ' print areas ignored and the file not opened afterwards. FromPage and ToPage
                    ' are left missing, so every page is exported.
                    Dim fileFormat As XlFixedFormatType = XlFixedFormatType.xlTypePDF
                    Dim Quality As XlFixedFormatQuality = XlFixedFormatQuality.xlQualityStandard
                    Dim OpenAfterPublish As Boolean = False
                    Dim IncludeDocProperties As Boolean = True
                    Dim IgnorePrintAreas As Boolean = True
                    Dim FromPage As Object = System.Type.Missing
                    Dim ToPage As Object = System.Type.Missing
                    ' Any existing Temp file is deleted first, because SaveAs over an existing
                    ' file makes Excel ask before overwriting.
                    If Dir(projectFolder & "\Temp_" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & ".xls") <> "" Then
                        Kill(projectFolder & "\Temp_" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & ".xls")
                    End If

                    ' chartSheet.SaveAs saves the whole workbook as .xls, named after the
                    ' student's admission number.
                    chartSheet.SaveAs(projectFolder & "\Temp_" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & ".xls", missing, missing, missing, missing, missing, missing, missing, missing)
                    ' From here on, wbXl is the reopened copy of the saved file, and the PDF is
                    ' exported from it.
                    wbXl = appXL.Workbooks.Open(projectFolder & "\Temp_" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & ".xls", False, False, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing)

                    uploadStatus = 0
                    ' uploadStatus is reset for each student, so only this card's upload result is
                    ' kept.
                    If str = "U" Then
                        ' A PDF left over for this admission number is deleted before the new
                        ' export writes to the same name.
                        If Dir(uploadfolder & "\TermReportCard_" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & ".pdf") <> "" Then
                            Kill(uploadfolder & "\TermReportCard_" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & ".pdf")
                        End If

                        ' The PDF is named TermReportCard_ followed by the AdmissionNo, so 1024
                        ' gives TermReportCard_1024.pdf in uploadfolder.
                        wbXl.ExportAsFixedFormat(fileFormat, uploadfolder & "\TermReportCard_" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & ".pdf", Quality, IncludeDocProperties, IgnorePrintAreas, FromPage, ToPage, OpenAfterPublish)

                        ' Excel is closed before the upload. The PDF on disk is what goes to S3,
                        ' under the key AdmissionNo_TermReportCard.
                        clearExcelObjects(appXL, wbXl, chartSheet, xsheet, missing)
                        ' uploadFilestoAmazonS3 receives a label, the local PDF path and the key,
                        ' and its result goes into uploadStatus.
                        uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Term Report Card", uploadfolder & "\TermReportCard_" & dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & ".pdf", dtStudentPersonalDetails.Rows(as_i)("AdmissionNo") & "_TermReportCard")

                    End If
                    ' The eSSOnline PDF is named from strFileName rather than the admission
                    ' number. It is written directly into uploadfolder, which already ends with a
                    ' backslash. saveReportCardDetails runs before the export.
                    If str = "eSSOnline" Then
                        ' saveReportCardDetails receives the student's AdmissionNo.
                        saveReportCardDetails(dtStudentPersonalDetails.Rows(as_i)("AdmissionNo"))
                        wbXl.ExportAsFixedFormat(fileFormat, uploadfolder & strFileName & ".pdf", Quality, IncludeDocProperties, IgnorePrintAreas, FromPage, ToPage, OpenAfterPublish)

                        ' This student's Excel objects are handed to clearExcelObjects right after
                        ' the export, before the next student creates a new instance.
                        clearExcelObjects(appXL, wbXl, chartSheet, xsheet, missing)

                    End If

                End If
            End If
            ' These lines run for every student, including those skipped for having no marks, so
            ' the count reaches the full total. DoEvents lets the form repaint during the long
            ' loop.
            pgbTermRC.Value = 100
            ' The label shows the 1-based position, so the last student reads as the full count,
            ' for example 40 of 40.
            lblProgressPercentage.Text = "100 % of " & dtStudentPersonalDetails.Rows(as_i)("Name")
            lblStudCount.Text = "Pdf Creation of " & as_i + 1 & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"
            System.Windows.Forms.Application.DoEvents()
        Next


        ' The JSON is generated once, after all the cards are in the folder.
        If str = "eSSOnline" Then
            lblProgressPercentage.Visible = True
            lblProgressPercentage.Text = "Uploading Reportcards in progress.."
            ' generate_Json_ReportCard runs once, after the loop has written every PDF to the
            ' folder.
            generate_Json_ReportCard()
        End If
        ' In print mode all cards sit on the single sheet built above, which is saved and then
        ' printed or previewed in one go.
        If str <> "U" And str <> "eSSOnline" Then
            ' pageSetUpSection prepares the single card sheet before it is saved.
            pageSetUpSection(chartSheet)
            ' xlSave receives the Excel objects, toPrint and the text "Print Preview".
            xlSave(appXL, wbXl, chartSheet, toPrint, "Print Preview")
            ' At the end, the print-mode Excel objects are handed to clearExcelObjects.
            clearExcelObjects(appXL, wbXl, chartSheet, xsheet, missing)
        End If


    End Sub

End Class
