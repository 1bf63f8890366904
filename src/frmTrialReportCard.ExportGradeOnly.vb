' Builds grade-only assessment report cards in Excel through COM Interop, one card per student who
' has mark rows, and then either writes one PDF per student or keeps every card on one shared
' sheet. Each card is laid out top to bottom on wsXl2: a header, student details with an optional
' photo and chart, a grade table, rank, attendance, additional subjects, remarks, signatures and a
' footer. While the grade table is built, the raw MarkInPer values are also copied into a second
' sheet, wsXl, which the chart later reads as its source. The single mode argument decides whether
' a new workbook is made and exported for each student ("U", "Pdf", "eSSOnline") or one workbook
' is shared and then saved or previewed at the end ("E", "P"). The form's data tables, check boxes
' and text boxes must already be filled before the call, because every layout choice is read from
' them.
Imports RALLEREL.MasterPage
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports System.IO
Imports System.Reflection
Imports Amazon.S3.Model
Imports Amazon.S3
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Imaging

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

#Region "Assessment Report Card"
    ''' <summary>
    ''' Renders the cards for every row of dtStudentPersonalDetails. The running row counter xlrow
    ''' moves down wsXl2, and vcount and j index the chart-data sheet wsXl. In the per-student modes
    ''' the workbook and both sheets are replaced at the start of each student and released after
    ''' that student's PDF is written. In "E" and "P" mode all cards share the workbook created
    ''' here, and a page break separates them.
    ''' </summary>
    Private Sub exportMultipleAssessmentGradeOnly(ByVal str As String)
        'str = U - Upload, Pdf - Export to PDF, eSSOnline - Online upload, E - Export to Excel, P - Preview
        Dim excelFolder As String = ""
        ' Target folder for the finished PDFs. It is set only in the per-student modes and is
        ' built from the mode: a fixed upload folder, an installation-specific folder, or the
        ' folder of the save-dialog file.
        Dim uploadFolder As String = ""
        Dim Misval = Type.Missing

        ' Late-bound Excel instance and workbook are stored in the form fields appXL and wbXl.
        ' These hold the shared workbook in "E" and "P" mode and are replaced for each student in
        ' the other modes.
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add
        Dim wsXl As Excel.Worksheet
        Dim wsXl2 As Excel.Worksheet
        With wbXl.Worksheets
            ' Adding before Item(1) and then before Item(2) makes wsXl the first sheet and wsXl2
            ' the second. The order matters later, when the first sheet in the workbook is hidden
            ' before the PDF export.
            wsXl = .Add(.Item(1), Type.Missing, Type.Missing, Type.Missing)
            wsXl2 = .Add(.Item(2), Type.Missing, Type.Missing, Type.Missing)
        End With
        ' Counts only the students who actually produce a card, so the progress label reads "1 of
        ' N", "2 of N" and so on even when students without marks are skipped.
        Dim pdfCount As Integer = 1
        wsXl2.Cells.Font.Name = "Cambria"
        wsXl2.Columns("G:G").WrapText = True

        Dim textBackColor As String
        Dim xlrow As Long = 1
        Dim GradeStartRow As Long
        Dim GraphStartRow As Long
        Dim maxrow As Integer
        Dim added As Integer = 0
        Dim graphTopRow As Integer
        Dim vcount As Integer
        Dim j As Integer
        Dim chartDisplay As Integer
        Dim promoteAssRow As Integer
        Dim repeatStart As Integer
        Dim r As Integer
        Dim ChartStartRow As Integer
        ' Last column of the chart source range on wsXl. Column 1 holds subject short names and
        ' columns 2 onward hold one assessment each, so 3 promoted assessments give column 4.
        Dim studentPhotoColNo As Integer = dtPromotedAssessments.Rows.Count + 1
        Dim strPath As String = My.Application.Info.DirectoryPath

        ' Passes fifteen widths starting at column 1. This matches the A–O span the layout fills:
        ' narrow margins in A, B, N and O, a label area in C–E, and eight equal columns F–M for
        ' assessment grades.
        xlSetColumnWidth(wsXl2, 1, {1, 4.2, 18.6, 105.7, 11.4, 91.4, 91.4, 91.4, 91.4, 91.4, 91.4, 91.4, 91.4, 4.2, 1})

        ' vcount is the current row on the chart-data sheet wsXl. It starts at 1 and is never
        ' reset, so later students' data sits below earlier students' data.
        vcount = 1

        ' In the per-student modes, the workbook opened above is handed to clearExcelObjects,
        ' because each student gets a fresh workbook inside the loop. The work folder for the
        ' temporary .xls copies is emptied or created on each run.
        If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
            clearExcelObjects(appXL, wbXl, wsXl2, wsXl, Misval, Nothing)
            If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA\AssessmentReportCard\Excel") Then
                FileIO.FileSystem.CreateDirectory("C:\LORRATRA\AssessmentReportCard\Excel")
            Else
                ' Deleting and recreating the folder removes temporary .xls files left by an
                ' earlier run, so only this run's files are present.
                FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\AssessmentReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\LORRATRA\AssessmentReportCard\Excel")
            End If
            excelFolder = "C:\LORRATRA\AssessmentReportCard\Excel"

            If str = "U" Then
                If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard") Then
                    FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard")
                Else
                    FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard")
                End If
                uploadFolder = "C:\LORRATRA\TOWEB\RALLEREL\uploadAssessmentReportcard"
            ElseIf str = "eSSOnline" Then
                ' Upload path for "eSSOnline" is built from the INSTALLATION-ID parameter read
                ' through getParams and ends with a backslash. For that reason the later file name
                ' is appended without a separator.
                installationId = getParams("INSTALLATION-ID", conReg)
                uploadFolder = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
                ' My.Computer.FileSystem.CreateDirectory does nothing when the folder already
                ' exists, so, unlike the other modes, earlier files here are not cleared.
                My.Computer.FileSystem.CreateDirectory(uploadFolder)
            Else
                ' "Pdf" writes next to the file picked in the save dialog: the folder ends at its
                ' last "\" or "/".
                uploadFolder = saveFileDlg.FileName
                ' Cuts the chosen file name back to its folder. For example, "D:\Reports\card.pdf"
                ' becomes "D:\Reports", and each student's PDF is then written there under its own
                ' name.
                uploadFolder = uploadFolder.Remove(uploadFolder.LastIndexOfAny({"\"c, "/"c}))
            End If
        End If

        For s = 0 To dtStudentPersonalDetails.Rows.Count - 1
            ' Students with no rows in dtStudentMarkDetails get no card. The AdmissionNo value is
            ' put into the filter unquoted, so it is compared as a number.
            If dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo")).Length > 0 Then
                pgBarAssessment.Visible = True
                lblStudPer.Visible = True

                ' j is the column on wsXl where the next assessment header is written. Column 1 is
                ' kept for subject short names.
                j = 2

                ' Photo file is looked up by AdmissionNo alone under gDataPath's linkedFiles
                ' folder, with no extension added.
                studentPhotoPath = gDataPath & "linkedFiles/" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo")

                ' Each per-student card starts in a brand-new workbook. Every layout counter and
                ' the column widths are reset so the card begins at row 1. In "E" and "P" mode
                ' these values carry over, and the next card continues below the previous one.
                If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
                    appXL = CreateObject("Excel.Application")
                    wbXl = appXL.Workbooks.Add
                    With wbXl.Worksheets
                        wsXl = .Add(.Item(1), Type.Missing, Type.Missing, Type.Missing)
                        wsXl2 = .Add(.Item(2), Type.Missing, Type.Missing, Type.Missing)
                    End With

                    textBackColor = ""
                    strPath = My.Application.Info.DirectoryPath
                    xlrow = 1
                    GradeStartRow = 0
                    GraphStartRow = 0
                    maxrow = 0
                    added = 0
                    wsXl2.Cells.Font.Name = "Cambria"
                    xlSetColumnWidth(wsXl2, 1, {1, 4.2, 18.6, 105.7, 11.4, 91.4, 91.4, 91.4, 91.4, 91.4, 91.4, 91.4, 91.4, 4.2, 1})
                End If

                wsXl2.Rows(xlrow).RowHeight = 10
                ' maxrow remembers this card's first row, so the side borders in columns A and O
                ' can be shaded from here down to the footer at the end.
                maxrow = CInt(xlrow)
                wsXl2.Range("A" & xlrow, "O" & xlrow).Interior.Color = RGB(204, 192, 218)
                xlrow += 1
                wsXl2.Rows(xlrow).RowHeight = 10
                xlrow += 1

                pgBarAssessment.Value = 10

                lblStudPer.Text = "10% of " & dtStudentPersonalDetails.Rows(s).Item("Name")
                'set logo place holder
                If txtLogoPlaceHolder.Text = "" Then
                    ' An empty placeholder box is written back as 0 so the CDbl below does not
                    ' fail on empty text. Zero then selects the branch without a logo row height.
                    txtLogoPlaceHolder.Text = 0
                End If
                ' Logos are positioned relative to column C of this row, which is captured before
                ' the school name and address lines move xlrow down.
                Dim logoRow As Integer = CInt(xlrow)
                ' A nonzero placeholder value sets the first header row's height in centimetres,
                ' converted to points; for example, 2 cm is about 56.7 points. This leaves room
                ' for the logos that are drawn over it.
                If CDbl(txtLogoPlaceHolder.Text) <> 0 Then
                    wsXl2.Cells(xlrow, 3).RowHeight = appXL.CentimetersToPoints(CDbl(txtLogoPlaceHolder.Text))

                    textBackColor = "231, 227, 249"
                    ' Name only: the name spans two rows (C–M). Name with address: each non-empty
                    ' address line gets its own row, so blank lines take no space. Address only:
                    ' the first line goes on the current row and later lines move down.
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(wsXl2, "C" & xlrow, "M" & xlrow + 1, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, textBackColor)
                        wsXl2.Range("C" & xlrow, "M" & xlrow + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, textBackColor)

                        If address1 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address1, True, textBackColor)
                        End If
                        If address2 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address2, True, textBackColor)
                        End If
                        If address3 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address3, True, textBackColor)
                        End If
                        If address4 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address4, True, textBackColor)
                        End If

                        wsXl2.Range("C" & xlrow, "M" & xlrow + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then

                        If address1 <> "" Then
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address1, True, textBackColor)
                        End If
                        If address2 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address2, True, textBackColor)
                        End If
                        If address3 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address3, True, textBackColor)
                        End If
                        If address4 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address4, True, textBackColor)
                        End If
                    End If

                    If chkLogo.Checked = True Then
                        ' Left offset and width go through CDbl, which raises an error on
                        ' non-numeric text. Top and height go through Val, which gives 0 for such
                        ' text. added counts every shape placed on the sheet.
                        wsXl2.Shapes.AddPicture(schoolLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsXl2.Cells(logoRow, 3).Left + appXL.CentimetersToPoints(CDbl(txtLogoLeft.Text)), wsXl2.Cells(logoRow, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(CDbl(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                        added += 1
                    End If

                    'adding cbse logo
                    If chkCBSELogo.Checked = True Then
                        wsXl2.Shapes.AddPicture(CbscLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsXl2.Cells(logoRow, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), wsXl2.Cells(logoRow, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                        added += 1
                    End If
                    ' Moves past the last header row, whichever of the name or address branches
                    ' ran.
                    xlrow = xlrow + 1
                Else
                    ' Same header layout as above, but without a fixed row height, so the row
                    ' height follows the text. Logos are still placed from the text-box offsets
                    ' relative to logoRow.
                    textBackColor = "231, 227, 249"
                    If chkSchoolName.Checked = True And chkAddress.Checked = False Then
                        setCellValues(wsXl2, "C" & xlrow, "M" & xlrow + 1, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, textBackColor)
                        wsXl2.Range("C" & xlrow, "M" & xlrow + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = True And chkAddress.Checked = True Then
                        setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 18, True, gSchoolFirstName & " " & gSchoolSecondName, True, textBackColor)

                        If address1 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address1, True, textBackColor)
                        End If
                        If address2 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address2, True, textBackColor)
                        End If
                        If address3 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address3, True, textBackColor)
                        End If
                        If address4 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address4, True, textBackColor)
                        End If
                        wsXl2.Range("C" & xlrow, "O" & xlrow + 1).Cells.WrapText = True
                    ElseIf chkSchoolName.Checked = False And chkAddress.Checked = True Then

                        If address1 <> "" Then
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address1, True, textBackColor)
                        End If
                        If address2 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address2, True, textBackColor)
                        End If
                        If address3 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address3, True, textBackColor)
                        End If
                        If address4 <> "" Then
                            xlrow = xlrow + 1
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 12, True, address4, True, textBackColor)
                        End If
                    End If
                    wsXl2.Range("C" & xlrow, "M" & xlrow + 1).Cells.WrapText = True

                    If chkLogo.Checked = True Then
                        wsXl2.Shapes.AddPicture(schoolLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsXl2.Cells(logoRow, 3).Left + appXL.CentimetersToPoints(CDbl(txtLogoLeft.Text)), wsXl2.Cells(logoRow, 3).Top + appXL.CentimetersToPoints(Val(txtLogoTop.Text)), appXL.CentimetersToPoints(CDbl(txtLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtLogoHeight.Text)))
                        added += 1
                    End If

                    'adding cbse logo
                    If chkCBSELogo.Checked = True Then
                        wsXl2.Shapes.AddPicture(CbscLogoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsXl2.Cells(logoRow, 3).Left + appXL.CentimetersToPoints(Val(txtCbseLogoLeft.Text)), wsXl2.Cells(logoRow, 3).Top + appXL.CentimetersToPoints(Val(txtCbseLogoTop.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoWidth.Text)), appXL.CentimetersToPoints(Val(txtCbseLogoHeight.Text)))
                        added += 1
                    End If
                    xlrow = xlrow + 1
                End If

                pgBarAssessment.Value = 20


                lblStudPer.Text = "20% of " & dtStudentPersonalDetails.Rows(s).Item("Name")

                wsXl2.Rows(xlrow).RowHeight = 10
                xlrow = xlrow + 1
                textBackColor = "100, 76, 128"
                ' Report title bar in white text on a dark background, spanning C–M. textBackColor
                ' is always passed as an "R, G, B" string.
                setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, True, 11, True, txtReportName.Text, , textBackColor)
                With wsXl2.Range("C" & xlrow, "M" & xlrow)
                    .Font.Color = ColorTranslator.ToOle(Color.White)
                    .RowHeight = 15
                End With

                xlrow = xlrow + 1
                wsXl2.Rows(xlrow).RowHeight = 3

                xlrow = xlrow + 1

                ' Section heading row: column C gets an orange marker cell, D–H holds "Student
                ' Details", and I–M holds either a blank bar or "Performance Graph", depending on
                ' chkGraph.
                wsXl2.Rows(xlrow).RowHeight = 16.5
                wsXl2.Cells(xlrow, 3).Interior.Color = RGB(226, 107, 10)
                textBackColor = "177, 160, 199"
                setCellValues(wsXl2, "D" & xlrow, "H" & xlrow, True, True, 11, False, "Student Details", , textBackColor)
                wsXl2.Cells(xlrow, 10).Interior.Color = RGB(226, 107, 10)

                textBackColor = "177, 160, 199"

                If chkGraph.Checked = False Then
                    setCellValues(wsXl2, "I" & xlrow, "M" & xlrow, True, True, 11, True, "", , textBackColor)
                Else
                    setCellValues(wsXl2, "I" & xlrow, "M" & xlrow, True, True, 11, True, "Performance Graph", , textBackColor)
                End If

                xlrow = xlrow + 1

                wsXl2.Rows(xlrow).RowHeight = 4.5

                ' GraphStartRow is the first details row. graphTopRow is the spacer just above it,
                ' and the chart top and the grade-description block are later measured from
                ' graphTopRow.
                GraphStartRow = xlrow + 1
                graphTopRow = CInt(xlrow)

                ' Shades a 13-row block in C–H behind the personal details, whatever number of
                ' rows the details helper fills.
                wsXl2.Range("C" & GraphStartRow, "H" & GraphStartRow + 12).Interior.Color = RGB(231, 227, 249)

                Dim dr As DataRow()
                Dim drRank As DataRow()

                If chkStudentPhoto.Checked = True Then
                    If System.IO.File.Exists(gDataPath & "linkedFiles/" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo")) = True Then
                        ' Manual sizing places the photo with explicit offsets and a width and
                        ' height in centimetres. Otherwise the photo is inserted at the selected
                        ' cell, its aspect ratio is locked, and only the height or the width is
                        ' set, so the other dimension follows.
                        If rdbManualHW.Checked = True Then
                            wsXl2.Shapes.AddPicture(studentPhotoPath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsXl2.Cells(GraphStartRow, 4).Left + appXL.CentimetersToPoints(Val(txtPhotoLeft.Text)), wsXl2.Cells(GraphStartRow, 4).Top + appXL.CentimetersToPoints(Val(txtPhotoTop.Text)), appXL.CentimetersToPoints(Val(txtPhotoWidth.Text)), appXL.CentimetersToPoints(Val(txtPhotoHeight.Text)))
                            added += 1
                        Else
                            ' added is increased before the insert, so Shapes(added) refers to the
                            ' picture just inserted. This holds only while every earlier shape on
                            ' this sheet was counted in added.
                            added += 1
                            wsXl2.Cells(GraphStartRow, studPhotoColNo).Select()
                            wsXl2.Pictures.Insert(studentPhotoPath).Select()
                            wsXl2.Shapes(added).LockAspectRatio = MsoTriState.msoTrue

                            If (rdbStudentPhotoHeight.Checked) Then
                                wsXl2.Shapes(added).Height = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            Else
                                wsXl2.Shapes(added).Width = appXL.CentimetersToPoints(Val(txtPhotoHeightWidth.Text))
                            End If
                        End If
                    End If
                End If

                Dim studentFtName As String
                ' DBNull parent names become empty strings before being passed on, because the
                ' details helpers take them as String.
                If IsDBNull(dtStudentPersonalDetails.Rows(s).Item("FatherName")) Then
                    studentFtName = ""
                Else
                    studentFtName = dtStudentPersonalDetails.Rows(s).Item("FatherName")
                End If

                Dim studentMrName As String
                If IsDBNull(dtStudentPersonalDetails.Rows(s).Item("MotherName")) Then
                    studentMrName = ""
                Else
                    studentMrName = dtStudentPersonalDetails.Rows(s).Item("MotherName")
                End If

                ' Both details helpers return the next free row, which then becomes GraphStartRow.
                ' Without a graph, the grade key is written directly under the details instead of
                ' beside the chart.
                If chkGraph.Checked = True Then
                    GraphStartRow = studPersonalInfoWithGraph(wsXl2, CInt(GraphStartRow), dtStudentPersonalDetails.Rows(s).Item("Name"), dtStudentPersonalDetails.Rows(s).Item("AdmissionNoActual"), dtStudentPersonalDetails.Rows(s).Item("Class"), IIf(IsDBNull(dtStudentPersonalDetails.Rows(s).Item("ClassNo")) = True, "", dtStudentPersonalDetails.Rows(s).Item("ClassNo")), dtStudentPersonalDetails.Rows(s).Item("DOB"), dtStudentPersonalDetails.Rows(s).Item("Relation"), dtStudentPersonalDetails.Rows(s).Item("GName"), studentMrName, studentFtName)
                Else
                    GraphStartRow = studPersonalInfoNoGraph(wsXl2, CInt(GraphStartRow), dtStudentPersonalDetails.Rows(s).Item("Name"), dtStudentPersonalDetails.Rows(s).Item("AdmissionNoActual"), dtStudentPersonalDetails.Rows(s).Item("Class"), IIf(IsDBNull(dtStudentPersonalDetails.Rows(s).Item("ClassNo")) = True, "", dtStudentPersonalDetails.Rows(s).Item("ClassNo")), dtStudentPersonalDetails.Rows(s).Item("DOB"), dtStudentPersonalDetails.Rows(s).Item("Relation"), dtStudentPersonalDetails.Rows(s).Item("GName"), "M", studentMrName, studentFtName)
                    textBackColor = "255,255,255"
                    setCellValues(wsXl2, "C" & GraphStartRow, "M" & GraphStartRow, True, True, 11, False, "", , textBackColor)
                    wsXl2.Rows(GraphStartRow).RowHeight = 3
                    GraphStartRow = GraphStartRow + 1
                    wsXl2.Cells(GraphStartRow, 3).Interior.Color = RGB(226, 107, 10)

                    textBackColor = "177, 160, 199"
                    setCellValues(wsXl2, "D" & GraphStartRow, "M" & GraphStartRow, True, True, 11, False, "Grade Description", , textBackColor)
                    If chkShowMarkOnly.Checked = True Then
                        ' With chkShowMarkOnly, the heading row and the grade key rows stay in the
                        ' sheet but are hidden, so the row arithmetic that follows is the same
                        ' either way.
                        wsXl2.Range("D" & GraphStartRow, "M" & GraphStartRow).EntireRow.Hidden = True
                    End If
                    textBackColor = "177, 160, 199"
                    GraphStartRow = GraphStartRow + 1
                    Dim gradeDescription As String = ""
                    If dtGradeDetails.Rows.Count > 0 Then
                        For g = 0 To dtGradeDetails.Rows.Count - 1
                            ' Builds one line such as "A : 91-100, B : 81-90" from the grade
                            ' table. A separator is added after every entry except the last.
                            gradeDescription = gradeDescription + dtGradeDetails.Rows(g).Item("GradeName") & " : " & dtGradeDetails.Rows(g).Item("MinPercentage") & "-" & dtGradeDetails.Rows(g).Item("MaxPercentage")
                            If g <> dtGradeDetails.Rows.Count - 1 Then
                                gradeDescription = gradeDescription & ", "
                            End If
                        Next


                        textBackColor = "231,227,249"
                        ' The grade key takes three merged rows (GraphStartRow to
                        ' GraphStartRow+2). Adding 2, plus the 1 added below, moves past them.
                        setCellValues(wsXl2, "D" & GraphStartRow, "M" & GraphStartRow + 2, True, False, 10, True, gradeDescription, True, textBackColor)
                        wsXl2.Range("D" & GraphStartRow, "M" & GraphStartRow + 2).WrapText = True
                        If chkShowMarkOnly.Checked = True Then
                            wsXl2.Range("D" & GraphStartRow, "M" & GraphStartRow + 2).EntireRow.Hidden = True
                        End If
                        GraphStartRow = GraphStartRow + 2
                    End If

                    GraphStartRow = GraphStartRow + 1
                    textBackColor = "255,255,255"
                    setCellValues(wsXl2, "C" & GraphStartRow, "M" & GraphStartRow, True, True, 11, False, "", , textBackColor)
                    wsXl2.Rows(GraphStartRow).RowHeight = 3
                End If

                pgBarAssessment.Value = 30


                lblStudPer.Text = "30% of " & dtStudentPersonalDetails.Rows(s).Item("Name")


                ' repeatStart is a 1-based column number turned into a letter by
                ' getExcelColumnChar. Value 6 is the first column after the C–E subject label, and
                ' each assessment takes the next column to the right.
                repeatStart = 6
                xlrow = GraphStartRow
                xlrow = xlrow + 1
                wsXl2.Cells(xlrow, 3).Interior.Color = RGB(226, 107, 10)
                textBackColor = "177, 160, 199"
                setCellValues(wsXl2, "D" & xlrow, "M" & xlrow, True, True, 11, False, "Part 1- Scholastic", , textBackColor)
                xlrow = xlrow + 1
                ' r is the first row of the scholastic grid. It is used later as the top edge of
                ' the border drawn around the grid.
                r = CInt(xlrow)
                ' chartDisplay marks the wsXl row that gets this student's assessment headers. It
                ' is the top of the chart's source range.
                chartDisplay = vcount
                ' Writes one header cell per promoted assessment on wsXl2 and copies the same
                ' names across row vcount of wsXl. Assessment order here fixes the column order
                ' used by both the grade grid and the chart data.
                For promotedAss As Integer = 0 To dtPromotedAssessments.Rows.Count - 1

                    textBackColor = "204,192,218"
                    wsXl2.Range("C" & xlrow, "M" & xlrow).Interior.Color = RGB(204, 192, 218)

                    wsXl2.Rows(xlrow).RowHeight = 25.5
                    setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, dtPromotedAssessments.Rows(promotedAss).Item("TrialName"), True, textBackColor)
                    wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).WrapText = True

                    repeatStart += 1

                    wsXl.Cells(vcount, j).Value = dtPromotedAssessments.Rows(promotedAss).Item("TrialName")
                    j = j + 1

                Next

                repeatStart = 6

                setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, False, 11, False, "Subject", , textBackColor)

                pgBarAssessment.Value = 40


                lblStudPer.Text = "40% of " & dtStudentPersonalDetails.Rows(s).Item("Name")

                repeatStart = 6
                ' Sets every grade and rank cell in F–M, from the header row down past the subject
                ' rows, to text. Grades and values such as "3/40" are then kept literally instead
                ' of being converted by Excel.
                wsXl2.Range("F" & xlrow, "M" & xlrow + dtPromotedSubject.Rows.Count + 1).Cells.NumberFormat = "@"
                For promotedSub As Integer = 0 To dtPromotedSubject.Rows.Count - 1
                    repeatStart = 6
                    ' Looks up the student's own option row for this subject, so the subject name
                    ' can come from the student's choice. When there is none, it falls back to the
                    ' promoted-subject table.
                    dr = dtStudentOptionDetails.Select("CourseSubjectId=" & dtPromotedSubject.Rows(promotedSub).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo"))
                    xlrow = xlrow + 1
                    textBackColor = "231,227,249"
                    wsXl2.Range("C" & xlrow, "M" & xlrow).Interior.Color = RGB(231, 227, 249)
                    ' Each subject takes the next wsXl row. With 3 subjects and chartDisplay = 1,
                    ' short names land in rows 2–4 of column A.
                    vcount += 1

                    If dr.Length > 0 Then
                        setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, False, 11, False, dr(0)("SubjectName"), , textBackColor)
                        wsXl.Cells(vcount, 1).Value = dr(0)("ShortName")
                    Else
                        setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, False, 11, False, dtPromotedSubject.Rows(promotedSub).Item("SubjectName"), , textBackColor)
                        wsXl.Cells(vcount, 1).Value = dtPromotedSubject.Rows(promotedSub).Item("ShortName")
                    End If


                    j = 2


                    For markAss As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                        ' Selects this student's mark for one assessment and one subject, limited
                        ' to rows flagged ConsiderPromotion='Y'. TrialName is quoted as a string
                        ' literal in the filter, and the ids are compared as numbers.
                        dr = dtStudentMarkDetails.Select("TrialName='" & dtPromotedAssessments.Rows(markAss).Item("TrialName") & "'" & " And CourseSubjectId=" & dtPromotedSubject.Rows(promotedSub).Item("CourseSubjectId") & " And AdmissionNo=" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & " And ConsiderPromotion='Y'")
                        ' Assessment columns alternate background by index: even indexes (0, 2, …)
                        ' are peach and odd ones are green.
                        If markAss Mod 2 = 0 Then
                            textBackColor = "252,213,180"
                        Else
                            textBackColor = "235,241,222"
                        End If

                        If dr.Length > 0 Then
                            ' The raw percentage goes to the chart-data sheet even when the
                            ' student was absent. The visible cell on wsXl2 shows abValue for an
                            ' "A" attendance, otherwise the grade name, or blank when there is no
                            ' grade.
                            wsXl.Cells(vcount, j).Value = dr(0)("MarkInPer")
                            If dr(0)("Attendance") = "A" Then
                                setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, False, False, 10, True, abValue, , textBackColor)
                            Else
                                If Not IsDBNull(dr(0)("GradeName")) Then
                                    setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, False, False, 10, True, dr(0)("GradeName"), , textBackColor)
                                Else
                                    setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, False, False, 10, True, "", , textBackColor)
                                End If
                            End If

                            repeatStart += 1

                        Else
                            ' A missing mark row still moves repeatStart, so later assessments
                            ' stay in their own columns.
                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, False, False, 10, True, "", , textBackColor)
                            repeatStart += 1
                        End If
                        j = j + 1
                    Next

                Next

                'Showing rank
                If chkShowRank.Checked = True Or chkPercentileRank.Checked = True Then
                    xlrow = xlrow + 1
                    wsXl2.Range("C" & xlrow, "M" & xlrow).Interior.Color = RGB(204, 192, 218)
                    textBackColor = "204,192,218"
                    If chkShowRank.Checked = True And chkPercentileRank.Checked = True Then
                        setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, True, 10, False, "Rank", , textBackColor)
                        repeatStart = 6
                        For promotedAss = 0 To dtPromotedAssessments.Rows.Count - 1


                            ' Rank comes from dtRank by AdmissionNo and TrialId. rdbCourseWiseRank
                            ' chooses the course columns over the division columns, and a null
                            ' rank leaves the cell blank.
                            drRank = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & " and TrialId=" & dtPromotedAssessments.Rows(promotedAss).Item("TrialId"))
                            If drRank.Length > 0 Then

                                If rdbCourseWiseRank.Checked Then

                                    If Not IsDBNull(drRank(0)("CourseRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                                            ' Rank is shown as "rank/total" using studentCount, so
                                            ' a 3rd place among 40 reads "3/40". The cell is
                                            ' forced to text so Excel keeps the slash.
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("CourseRank") & "/" & studentCount, , textBackColor)
                                        Else
                                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("CourseRank") & "/" & studentCount, , textBackColor)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        End If
                                    End If

                                Else

                                    If Not IsDBNull(drRank(0)("DivisionRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("DivisionRank") & "/" & studentCount, , textBackColor)
                                        Else
                                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("DivisionRank") & "/" & studentCount, , textBackColor)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        End If
                                    End If

                                End If
                            End If
                            ' repeatStart moves on whether or not a rank row was found, so every
                            ' rank stays under its assessment's column.
                            repeatStart += 1

                        Next
                        xlrow = xlrow + 1
                        wsXl2.Range("C" & xlrow, "M" & xlrow).Interior.Color = RGB(204, 192, 218)
                        textBackColor = "204,192,218"
                        setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, True, 10, False, "Percentile Rank", , textBackColor)
                        repeatStart = 6
                        For promotedAss = 0 To dtPromotedAssessments.Rows.Count - 1


                            drRank = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & " and TrialId=" & dtPromotedAssessments.Rows(promotedAss).Item("TrialId"))
                            If drRank.Length > 0 Then

                                If rdbCourseWiseRank.Checked Then

                                    If Not IsDBNull(drRank(0)("CourseRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            ' Percentile cells show CoursePercRank or
                                            ' DivisionPercRank as stored. Whether the cell is
                                            ' filled is decided by the null check on the matching
                                            ' plain rank column.
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("CoursePercRank"), , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("CoursePercRank"), , textBackColor)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        End If
                                    End If

                                Else

                                    If Not IsDBNull(drRank(0)("DivisionRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("DivisionPercRank"), , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("DivisionPercRank"), , textBackColor)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        End If
                                    End If

                                End If
                            End If
                            repeatStart += 1

                        Next
                    ElseIf chkShowRank.Checked = True Then
                        setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, True, 10, False, "Rank", , textBackColor)
                        repeatStart = 6
                        For promotedAss = 0 To dtPromotedAssessments.Rows.Count - 1


                            drRank = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & " And TrialId=" & dtPromotedAssessments.Rows(promotedAss).Item("TrialId"))
                            If drRank.Length > 0 Then

                                If rdbCourseWiseRank.Checked Then

                                    If Not IsDBNull(drRank(0)("CourseRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("CourseRank") & "/" & studentCount, , textBackColor)
                                        Else
                                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("CourseRank") & "/" & studentCount, , textBackColor)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        End If
                                    End If

                                Else

                                    If Not IsDBNull(drRank(0)("DivisionRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("DivisionRank") & "/" & studentCount, , textBackColor)
                                        Else
                                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("DivisionRank") & "/" & studentCount, , textBackColor)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        End If
                                    End If

                                End If
                            End If
                            repeatStart += 1

                        Next
                    ElseIf chkPercentileRank.Checked = True Then
                        setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, True, 10, False, "Percentile Rank", , textBackColor)
                        repeatStart = 6
                        For promotedAss = 0 To dtPromotedAssessments.Rows.Count - 1


                            drRank = dtRank.Select("AdmissionNo = " & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & " and TrialId=" & dtPromotedAssessments.Rows(promotedAss).Item("TrialId"))
                            If drRank.Length > 0 Then

                                If rdbCourseWiseRank.Checked Then

                                    If Not IsDBNull(drRank(0)("CourseRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("CoursePercRank"), , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("CoursePercRank"), , textBackColor)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        End If
                                    End If

                                Else

                                    If Not IsDBNull(drRank(0)("DivisionRank")) Then
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("DivisionPercRank"), , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, drRank(0)("DivisionPercRank"), , textBackColor)
                                        End If
                                    Else
                                        If rdbBothActualAnConverted.Checked = True Then
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        Else
                                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, "", , textBackColor)
                                        End If
                                    End If

                                End If
                            End If
                            repeatStart += 1

                        Next
                    End If

                End If




                'Count Of Attendance

                getStudentAttendance(dtStudentPersonalDetails.Rows(s).Item("AdmissionNo"))
                If dtAttendance.Rows.Count > 0 Then
                    xlrow = xlrow + 1
                    wsXl2.Range("C" & xlrow, "M" & xlrow).Interior.Color = RGB(204, 192, 218)
                    setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, True, 10, False, "Attendance", , textBackColor)
                    ' Attendance uses two rows: days present over maximum days, then the
                    ' attendance percentage. Both get a label in C–E and one cell per assessment
                    ' column.
                    wsXl2.Rows(xlrow + 1).RowHeight = 14.25
                    wsXl2.Range("C" & xlrow, "M" & xlrow + 1).Interior.Color = RGB(204, 192, 218)
                    setCellValues(wsXl2, "C" & xlrow + 1, "E" & xlrow + 1, True, True, 10, False, "Attendance %", , textBackColor)
                    repeatStart = 6
                    For promotedAss = 0 To dtPromotedAssessments.Rows.Count - 1
                        dr = dtAttendance.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & " AND TrialId =" & dtPromotedAssessments.Rows(promotedAss).Item("TrialId"))

                        If dr.Length > 0 Then
                            Dim AttendanceTable As New System.Data.DataTable

                            AttendanceTable = dr.CopyToDataTable()
                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).Cells.NumberFormat = "@"
                            wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow + 1, getExcelColumnChar(repeatStart) & xlrow + 1).Cells.NumberFormat = "@"
                            ' Both values go through getTwoDecimals. The first cell reads
                            ' present/maximum days and the second appends "%". Cells are text so
                            ' the slash form stays as written.
                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, False, 10, True, getTwoDecimals(AttendanceTable.Rows(0).Item("NoofDays")) & "/" & getTwoDecimals(AttendanceTable.Rows(0).Item("MaxDays")), , textBackColor)
                            setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow + 1, getExcelColumnChar(repeatStart) & xlrow + 1, True, False, 10, True, getTwoDecimals(AttendanceTable.Rows(0).Item("AttPercentage")) & "%", , textBackColor)
                            repeatStart += 1
                        Else

                            ' Assessments without attendance rows leave their column blank but
                            ' still move repeatStart.
                            repeatStart += 1
                        End If

                    Next
                    xlrow += 1
                End If

                'End Of Attendance

                'Not Promoted Assessment
                If dtNotPromotedSubject.Rows.Count > 0 Then
                    repeatStart = 6
                    xlrow += 1
                    ' A 1.5-point row acts as a thin gap between the attendance rows and the
                    ' additional-subjects block.
                    wsXl2.Rows(xlrow).RowHeight = 1.5
                    xlrow = xlrow + 1
                    textBackColor = "177, 160, 199"
                    setCellValues(wsXl2, "D" & xlrow, "E" & xlrow, True, True, 10, False, "Addl.Subjects", , textBackColor)

                    For notPromotedAss As Integer = 0 To dtNotPromotedAssessments.Rows.Count - 1

                        textBackColor = "204,192,218"
                        wsXl2.Range("C" & xlrow, "M" & xlrow).Interior.Color = RGB(204, 192, 218)
                        wsXl2.Cells(xlrow, 3).Interior.Color = RGB(226, 107, 10)
                        wsXl2.Rows(xlrow).RowHeight = 25.5
                        setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, True, True, 10, True, dtNotPromotedAssessments.Rows(notPromotedAss).Item("TrialName"), True, textBackColor)
                        wsXl2.Range(getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow).WrapText = True
                        repeatStart = repeatStart + 1

                    Next

                    'End Of Not Promoted Assessment 

                    repeatStart = 6
                    For notPromotedSub As Integer = 0 To dtNotPromotedSubject.Rows.Count - 1

                        repeatStart = 6

                        dr = dtStudentOptionDetails.Select("CourseSubjectId=" & dtNotPromotedSubject.Rows(notPromotedSub).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo"))
                        xlrow = xlrow + 1
                        textBackColor = "231,227,249"
                        wsXl2.Range("C" & xlrow, "M" & xlrow).Interior.Color = RGB(231, 227, 249)

                        If dr.Length > 0 Then
                            setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, False, 11, False, dr(0)("SubjectName"), , textBackColor)

                        Else
                            setCellValues(wsXl2, "C" & xlrow, "E" & xlrow, True, False, 11, False, dtNotPromotedSubject.Rows(notPromotedSub).Item("SubjectName"), , textBackColor)

                        End If


                        j = 2

                        For notPromotedAss = 0 To dtNotPromotedAssessments.Rows.Count - 1

                            ' Same lookup as the promoted grid, but filtered to
                            ' ConsiderPromotion='N'. Absent, graded, ungraded and missing cases
                            ' are shown the same way as in the promoted grid.
                            dr = dtStudentMarkDetails.Select("TrialName='" & dtNotPromotedAssessments.Rows(notPromotedAss).Item("TrialName") & "'" & " And CourseSubjectId=" & dtNotPromotedSubject.Rows(notPromotedSub).Item("CourseSubjectId") & " And AdmissionNo=" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & " And ConsiderPromotion='N'")

                            If notPromotedAss Mod 2 = 0 Then
                                textBackColor = "252,213,180"
                            Else
                                textBackColor = "235,241,222"
                            End If

                            If dr.Length > 0 Then
                                If dr(0)("Attendance") = "A" Then
                                    setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, False, False, 10, True, abValue, , textBackColor)
                                Else
                                    If Not IsDBNull(dr(0)("GradeName")) Then
                                        setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, False, False, 10, True, dr(0)("GradeName"), , textBackColor)
                                    Else
                                        setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, False, False, 10, True, "", , textBackColor)
                                    End If
                                End If

                                repeatStart += 1

                            Else
                                setCellValues(wsXl2, getExcelColumnChar(repeatStart) & xlrow, getExcelColumnChar(repeatStart) & xlrow, False, False, 10, True, "", , textBackColor)
                                repeatStart += 1
                            End If
                            j = j + 1

                        Next
                    Next
                End If

                'End of Not Promoted Subject Section


                pgBarAssessment.Value = 50

                lblStudPer.Text = "50% of " & dtStudentPersonalDetails.Rows(s).Item("Name")


                ' promoteAssRow is the last wsXl row written for this student, which is the bottom
                ' of the chart source range. ChartStartRow is the last grid row on wsXl2, which is
                ' the bottom edge of the border.
                promoteAssRow = vcount
                ChartStartRow = CInt(xlrow)
                'border
                textBackColor = "166,166,166"
                ' Draws borders over columns 3–13 (C–M), from the scholastic heading row r down to
                ' the last row of the grid sections.
                xlDrawLines(wsXl2, r, ChartStartRow, 3, 13, 1, True, True, True, True, True, True, True, 2, textBackColor)

                ' The remarks block is written only when showRemarks is set. Its row height comes
                ' from txtRemarksHeight in centimetres, or 2 cm when that box is empty.
                If showRemarks = True Then
                    xlrow += 1
                    wsXl2.Rows(xlrow).RowHeight = 3
                    xlrow = xlrow + 1
                    wsXl2.Cells(xlrow, 3).Interior.Color = RGB(226, 107, 10)
                    textBackColor = " 177, 160, 199"
                    setCellValues(wsXl2, "D" & xlrow, "M" & xlrow, True, True, 11, False, "Remarks", , textBackColor)
                    xlrow = xlrow + 1
                    textBackColor = "231, 227, 249"

                    If txtRemarksHeight.Text = "" Then
                        wsXl2.Range("C" & xlrow, "O" & xlrow).RowHeight = appXL.CentimetersToPoints(2)
                    Else
                        wsXl2.Range("C" & xlrow, "O" & xlrow).RowHeight = appXL.CentimetersToPoints(CDbl(txtRemarksHeight.Text))
                    End If

                    If chkRemarks.Checked = True Then
                        dr = dtRemarks.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo"))

                        Dim remarks As String = ""
                        If dr.Length > 0 Then
                            For countRem As Integer = 0 To dr.Length - 1

                                ' Joins every remark row of this student as "TrialName : remark"
                                ' followed by a comma and two spaces.
                                remarks += dr(countRem).Item("TrialName") & " : " & dr(countRem).Item("TrialRemarks") & ",  "
                            Next

                            ' Drops the final three-character separator. For example, "T1 : Good,
                            ' " becomes "T1 : Good". An empty result is written as is.
                            If remarks.Length > 3 Then
                                remarks = remarks.Substring(0, remarks.Length - 3)
                            Else
                                remarks = remarks
                            End If
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow + 1, True, False, 10, False, remarks, , textBackColor)
                        Else
                            setCellValues(wsXl2, "C" & xlrow, "M" & xlrow + 1, True, False, 10, False, remarks, , textBackColor)
                        End If
                    Else
                        setCellValues(wsXl2, "C" & xlrow, "M" & xlrow + 1, True, False, 10, False, "", , textBackColor)
                    End If

                End If

                pgBarAssessment.Value = 70
                lblStudPer.Text = "70% of " & dtStudentPersonalDetails.Rows(s).Item("Name")

                'Teacher Signature
                xlrow = xlrow + 2
                wsXl2.Rows(xlrow).RowHeight = 2
                xlrow = xlrow + 1
                wsXl2.Cells(xlrow, 3).Interior.Color = RGB(226, 107, 10)
                textBackColor = "177, 160, 199"
                setCellValues(wsXl2, "D" & xlrow, "M" & xlrow, True, True, 11, False, "Signature of", , textBackColor)
                ' Signature images are 100×30 points, placed two rows below the "Signature of"
                ' heading: the principal's at column L, the class teacher's at column D. Without
                ' any signature image, four rows are skipped so the caption row lands in the same
                ' place.
                If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
                    xlrow = xlrow + 2
                    If chkPrinciSignature.Checked = True Then
                        wsXl2.Shapes.AddPicture(signaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsXl2.Cells(xlrow, 12).Left, wsXl2.Cells(xlrow, 14).Top, 100, 30)
                        added = added + 1
                    End If
                    If chkClassTeacherSignature.Checked = True Then
                        wsXl2.Shapes.AddPicture(classTeacherSignaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsXl2.Cells(xlrow, 4).Left, wsXl2.Cells(xlrow, 4).Top, 100, 30)
                        added = added + 1
                    End If
                    xlrow = xlrow + 2
                Else
                    xlrow = xlrow + 4
                End If

                ' Caption row under the signatures. headoftheInstitution supplies the right-hand
                ' caption.
                textBackColor = " 255, 255, 255"
                setCellValues(wsXl2, "D" & xlrow, "F" & xlrow, True, True, 10, False, "Class Teacher", , textBackColor)
                setCellValues(wsXl2, "G" & xlrow, "I" & xlrow, True, True, 10, True, "Parent", , textBackColor)
                setCellValues(wsXl2, "L" & xlrow, "M" & xlrow, True, True, 10, True, headoftheInstitution, , textBackColor)
                xlrow += 3

                ' The chart source on wsXl runs from column A of chartDisplay to column
                ' studentPhotoColNo of promoteAssRow. With 2 assessments and 3 subjects starting
                ' at row 1, that is A1:C4: headers across row 1 and subject short names down
                ' column A.
                If chkGraph.Checked = True Then
                    added = added + 1

                    Dim chartObj As Excel.ChartObject = CType(wsXl2.ChartObjects, Excel.ChartObjects).Add(appXL.CentimetersToPoints(CDbl(txtGraphLeft.Text)), CDbl(wsXl2.Cells(graphTopRow + 1, 9).Top), appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))

                    Dim xlChart As Excel.Chart = chartObj.Chart

                    Dim sourceRange As Excel.Range = wsXl.Range("A" & chartDisplay, getExcelColumnChar(studentPhotoColNo) & promoteAssRow)
                    CType(xlChart, Microsoft.Office.Interop.Excel._Chart).SetSourceData(sourceRange)
                    xlChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlColumnClustered

                    Dim valueAxis As Microsoft.Office.Interop.Excel.Axis = CType(CType(chartObj.Chart, Microsoft.Office.Interop.Excel._Chart).Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary), Microsoft.Office.Interop.Excel.Axis)
                    ' MarkInPer values are percentages, so the value axis is fixed at 0 to 100
                    ' instead of scaling to each student's marks.
                    valueAxis.MinimumScale = 0
                    valueAxis.MaximumScale = 100
                    Dim pattern As Integer
                    ' With rdbPattern, series get the same brown colour but different fill
                    ' patterns, starting at 10 and rising by one per series. The loop runs over
                    ' the smaller of the subject and assessment counts.
                    If rdbPattern.Checked = True Then
                        pattern = 10
                        If dtPromotedAssessments.Rows.Count > dtPromotedSubject.Rows.Count Then
                            For chartPattern As Integer = 0 To dtPromotedSubject.Rows.Count - 1
                                CType(xlChart, Microsoft.Office.Interop.Excel._Chart).SeriesCollection(chartPattern + 1).Interior.Color = RGB(151, 71, 6)
                                CType(xlChart, Microsoft.Office.Interop.Excel._Chart).SeriesCollection(chartPattern + 1).Interior.Pattern = pattern
                                pattern = pattern + 1
                            Next
                        Else
                            For chartPattern As Integer = 0 To dtPromotedAssessments.Rows.Count - 1
                                CType(xlChart, Microsoft.Office.Interop.Excel._Chart).SeriesCollection(chartPattern + 1).Interior.Color = RGB(151, 71, 6)
                                CType(xlChart, Microsoft.Office.Interop.Excel._Chart).SeriesCollection(chartPattern + 1).Interior.Pattern = pattern
                                pattern = pattern + 1
                            Next
                        End If
                    End If

                    pgBarAssessment.Value = 80

                    lblStudPer.Text = "80% of " & dtStudentPersonalDetails.Rows(s).Item("Name")
                    'space 
                    GradeStartRow = graphTopRow
                    ' Grade key goes into I–M, ten rows below graphTopRow, beneath the chart area,
                    ' and takes three merged rows like the no-graph version.
                    GradeStartRow = GradeStartRow + 10

                    'Grade Description

                    textBackColor = "177, 160, 199"
                    setCellValues(wsXl2, "I" & GradeStartRow, "M" & GradeStartRow, True, True, 11, True, "Grade Description", , textBackColor)
                    If chkShowMarkOnly.Checked = True Then
                        wsXl2.Range("I" & GradeStartRow, "M" & GradeStartRow).EntireRow.Hidden = True
                    End If
                    GradeStartRow = GradeStartRow + 1
                    Dim gradeDescription As String = ""
                    If dtGradeDetails.Rows.Count > 0 Then
                        For g = 0 To dtGradeDetails.Rows.Count - 1
                            gradeDescription = gradeDescription + dtGradeDetails.Rows(g).Item("GradeName") & " : " & dtGradeDetails.Rows(g).Item("MinPercentage") & "-" & dtGradeDetails.Rows(g).Item("MaxPercentage")
                            If g <> dtGradeDetails.Rows.Count - 1 Then
                                gradeDescription = gradeDescription & ", "
                            End If
                        Next

                        textBackColor = "255,255,255"
                        setCellValues(wsXl2, "I" & GradeStartRow, "M" & GradeStartRow + 2, True, False, 10, True, gradeDescription, True, textBackColor)
                        wsXl2.Range("I" & GradeStartRow, "M" & GradeStartRow + 2).WrapText = True
                        If chkShowMarkOnly.Checked = True Then
                            wsXl2.Range("I" & GradeStartRow, "M" & GradeStartRow + 2).EntireRow.Hidden = True
                        End If
                        GradeStartRow = GradeStartRow + 2
                    End If
                    'Grade Description
                End If

                pgBarAssessment.Value = 90
                lblStudPer.Text = "90% of " & dtStudentPersonalDetails.Rows(s).Item("Name")

                ' Date row: shaded across C–M. When showdate is the string "True", D–G are merged
                ' and show today's short date.
                wsXl2.Range("C" & xlrow, "M" & xlrow).Interior.Color = RGB(231, 227, 249)

                If showdate = "True" Then
                    With wsXl2.Range("D" & xlrow, "G" & xlrow)
                        .Merge()
                        .Value = "Date : " & System.DateTime.Now.ToShortDateString
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    End With
                End If


                xlrow = xlrow + 2
                textBackColor = " 100, 76, 128"
                ' Dark bar followed by a right-aligned credit line closes the card.
                setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, False, 10, True, "", True, textBackColor)
                xlrow = xlrow + 1
                textBackColor = "255, 255, 255"
                setCellValues(wsXl2, "C" & xlrow, "M" & xlrow, True, False, 8, False, "Northwind Learning Systems", , textBackColor)
                wsXl2.Range("C" & xlrow, "M" & xlrow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                xlrow = xlrow + 1


                ' Shades columns A and O from the card's first row down to the footer, and then
                ' the whole bottom row, framing the card.
                wsXl2.Range("A" & maxrow, "A" & xlrow).Interior.Color = RGB(204, 192, 218)
                wsXl2.Range("O" & maxrow, "O" & xlrow).Interior.Color = RGB(204, 192, 218)
                wsXl2.Range("A" & xlrow, "O" & xlrow).Interior.Color = RGB(204, 192, 218)

                ' dtGraph is emptied once per student, so nothing from this student carries into
                ' the next.
                dtGraph.Rows.Clear()


                xlrow = xlrow + 1
                ' A page break after each card makes every student start on a new printed page in
                ' the shared "E" and "P" sheet.
                wsXl2.HPageBreaks.Add(wsXl2.Range("A" & xlrow))
                If str = "U" Or str = "Pdf" Or str = "eSSOnline" Then
                    ' Per-student cards are set to A4 with half-unit margins, centred, with zoom
                    ' taken from the track bar, before export.
                    With wsXl2.PageSetup
                        .RightMargin = 0.5
                        .LeftMargin = 0.5
                        .TopMargin = 0.5
                        .BottomMargin = 0.5
                        .CenterHorizontally = True
                        .CenterVertically = True
                        .PaperSize = Excel.XlPaperSize.xlPaperA4
                        .PrintGridlines = False
                        .Zoom = trackBar.Value
                    End With

                    wsXl2.Cells(1, 1).Select()

                    Dim headerCol As New List(Of String)

                    ' Hides only the first sheet and then leaves the loop. Because of the order
                    ' the sheets were added, that sheet is wsXl, the chart-data sheet.
                    For Each sh As Object In appXL.Sheets
                        wbXl.Worksheets(sh.Name).Visible = False
                        Exit For
                    Next


                    Dim fixedFormatType As XlFixedFormatType
                    Dim quality As XlFixedFormatQuality
                    Dim includeDocProps As Boolean
                    Dim ignorePrintAreas As Boolean
                    Dim openAfterPublish As Boolean
                    Dim fileName As Object
                    Dim outName As Object
                    fixedFormatType = XlFixedFormatType.xlTypePDF
                    quality = XlFixedFormatQuality.xlQualityStandard
                    includeDocProps = False
                    ' ignorePrintAreas is True, so the export covers the used sheet content rather
                    ' than any defined print area. openAfterPublish is True, so each PDF is opened
                    ' after it is written.
                    ignorePrintAreas = True
                    openAfterPublish = True
                    fileName = System.Type.Missing
                    outName = System.Type.Missing


                    ' Any earlier temporary copy for this admission number is deleted before
                    ' saving.
                    If Dir(excelFolder & "\Temp_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & ".xls") <> "" Then
                        Kill(excelFolder & "\Temp_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & ".xls")
                    End If
                    ' The card is saved to the work folder and reopened, and wbXl now refers to
                    ' the reopened copy that the PDF is exported from.
                    wsXl2.SaveAs(excelFolder & "\Temp_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & ".xls", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing)

                    wbXl = appXL.Workbooks.Open(excelFolder & "\Temp_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & ".xls", False, False, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing)


                    ' uploadStatus is reset for each student and set only by the "U" branch, from
                    ' clsAmazonS3.uploadFilestoAmazonS3.
                    uploadStatus = 0
                    If str = "U" Or str = "eSSOnline" Then

                        If str = "U" Then
                            ' "U" writes AssessmentReportCard_<AdmissionNo>.pdf, releases the
                            ' Excel objects, and then passes the PDF path and a key ending in
                            ' _AssessmentReportCard to clsAmazonS3.
                            If Dir(uploadFolder & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & ".pdf") <> "" Then
                                Kill(uploadFolder & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & ".pdf")
                            End If
                            wbXl.ExportAsFixedFormat(fixedFormatType, uploadFolder & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & ".pdf", quality, ignorePrintAreas, openAfterPublish, fileName, outName, includeDocProps, System.Type.Missing)

                            clearExcelObjects(appXL, wbXl, wsXl2, wsXl, Misval, Nothing)

                            uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Assessment Report Card", uploadFolder & "\AssessmentReportCard_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & ".pdf", dtStudentPersonalDetails.Rows(s).Item("AdmissionNo") & "_AssessmentReportCard")
                        End If

                        If str = "eSSOnline" Then
                            ' saveReportCardDetails runs before the export, and the PDF name is
                            ' taken from strFileName right after that call. The name is appended
                            ' directly to uploadFolder, which already ends in a backslash.
                            saveReportCardDetails(dtStudentPersonalDetails.Rows(s).Item("AdmissionNo"))
                            If Dir(uploadFolder & strFileName & ".pdf") <> "" Then
                                Kill(uploadFolder & strFileName & ".pdf")
                            End If
                            wbXl.ExportAsFixedFormat(fixedFormatType, uploadFolder & strFileName & ".pdf", quality, ignorePrintAreas, openAfterPublish, fileName, outName, includeDocProps, System.Type.Missing)

                            clearExcelObjects(appXL, wbXl, wsXl2, wsXl, Misval, Nothing)
                        End If
                    Else
                        ' "Pdf" names each file <Name>_<AdmissionNoActual>.pdf in the folder of
                        ' the save-dialog file, replacing any file of the same name.
                        If Dir(uploadFolder & "\" & dtStudentPersonalDetails.Rows(s).Item("Name") & "_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNoActual") & ".pdf") <> "" Then
                            Kill(uploadFolder & "\" & dtStudentPersonalDetails.Rows(s).Item("Name") & "_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNoActual") & ".pdf")
                        End If
                        wbXl.ExportAsFixedFormat(fixedFormatType, uploadFolder & "\" & dtStudentPersonalDetails.Rows(s).Item("Name") & "_" & dtStudentPersonalDetails.Rows(s).Item("AdmissionNoActual") & ".pdf", quality, ignorePrintAreas, openAfterPublish, fileName, outName, includeDocProps, System.Type.Missing)

                        clearExcelObjects(appXL, wbXl, wsXl2, wsXl, Misval, Nothing)
                    End If

                End If
                pgBarAssessment.Value = 100
                lblStudPer.Text = "100% of " & dtStudentPersonalDetails.Rows(s).Item("Name")
                lblStudCount.Visible = True
                lblStudCount.Text = "Pdf Creation of " & pdfCount & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"
                pdfCount = pdfCount + 1
            End If
            ' vcount rises for every student, including skipped ones, so each student's chart data
            ' begins on a fresh wsXl row below the previous student's.
            vcount = vcount + 1
            ' DoEvents lets the form repaint the progress bar and labels between students during
            ' this long loop.
            System.Windows.Forms.Application.DoEvents()
        Next


        If str = "eSSOnline" Then
            lblStudPer.Visible = True
            lblStudPer.Text = "Uploading Reportcards in progress.."
            ' After all PDFs are written, generate_Json_ReportCard is called once for the whole
            ' "eSSOnline" batch.
            generate_Json_ReportCard()
        End If

        ' In "E" and "P" mode, page setup is applied once to the shared sheet that holds every
        ' card.
        If str <> "U" And str <> "Pdf" And str <> "eSSOnline" Then
            With wsXl2.PageSetup
                .RightMargin = 0.5
                .LeftMargin = 0.5
                .TopMargin = 0.5
                .BottomMargin = 0.5
                .CenterHorizontally = True
                .CenterVertically = True
                .PaperSize = Excel.XlPaperSize.xlPaperA4
                .PrintGridlines = False
                .Zoom = trackBar.Value
            End With
        End If

        If str = "E" Then
            ' "E" saves the shared workbook under the file name chosen in the save dialog.
            wbXl.SaveAs(saveFileDlg.FileName, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, XlSaveAsAccessMode.xlNoChange, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing)
        End If

        If str = "P" Then
            appXL.Visible = True
            ' The Excel window is shown only while the preview is open and hidden again when the
            ' preview closes.
            wbXl.PrintPreview(True)
            appXL.Visible = False
        End If

        ' Per-student modes already released their Excel objects after each export. Only the
        ' shared "E" and "P" workbook is released here.
        If str <> "U" And str <> "Pdf" And str <> "eSSOnline" Then
            clearExcelObjects(appXL, wbXl, wsXl2, wsXl, Misval, Nothing)
        End If

    End Sub
#End Region


End Class
