' Builds final report cards as Excel worksheets through Office interop and either previews them as
' one workbook or turns each student's sheet into a PDF for upload. The export routine walks
' dtStudentPersonalDetails and writes one block of rows per student into wsGraphImage. Layout
' helpers on the form (studentPersonalDetails, the scholastic tables, the co-scholastic parts, the
' graph and second-page routines) are called in page order and all work from the shared form-level
' row cursor xRow, so each section starts where the previous one stopped. The str argument picks
' the output: "U" and "eSSOnline" create a fresh Excel instance per student and export a PDF,
' while any other value keeps every student in one workbook and hands it to xlSave. Column widths,
' the last content column letter and the border columns all depend on newTabulation,
' confirmCourse9Or10 and showSingleTermFor9And10, and the three have to stay in step.
Imports System.IO

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ' Working root of export: the portal folder under it is the one generate_Json_ReportCard lists.
    Private Const tempDir As String = "C:\LORRATRA"

    ''' <summary>
    ''' Writes report cards for every student that has marks. toPrint is used only in preview mode,
    ''' where it is passed to xlSave. str selects the mode: "U" saves one PDF per student under the
    ''' upload folder and sends it to uploadFilestoAmazonS3, "eSSOnline" saves one PDF per student
    ''' into the portal folder and then builds the JSON listing, and any other value builds a single
    ''' multi-student workbook for print preview.
    ''' </summary>
    Private Sub export(ByVal toPrint As Boolean, ByVal str As String)
        Dim savePath As String = ""
        Dim fileLocation As String = ""

        ' xRow is the form-level row cursor that every layout helper reads, and imgNo counts
        ' signature placements. Both start from row 1 of a new sheet.
        xRow = 1
        imgNo = 0
        Dim rowHgt As Integer
        ' Missing.Value is used as the placeholder object that every clearExcelObjects call
        ' receives.
        Dim FName As Object = System.Reflection.Missing.Value
        Dim wsData, wsGraphImage As Microsoft.Office.Interop.Excel.Worksheet
        ' Late-bound Excel instance and workbook. In preview mode this is the workbook that
        ' collects every student. In the two upload modes it goes to clearExcelObjects straight
        ' after the folder setup and is replaced by one instance per student.
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add ' Start a new workbook.
        With wbXl.Worksheets
            ' The first positional argument of Sheets.Add is Before. wsData is therefore inserted
            ' as the first sheet, and wsGraphImage goes before the old first sheet and becomes the
            ' second. The sheet-hiding loop further down depends on wsData being first.
            wsData = CType(.Add(.Item(1), , , ), Microsoft.Office.Interop.Excel.Worksheet)
            wsGraphImage = CType(.Add(.Item(2), , , ), Microsoft.Office.Interop.Excel.Worksheet)
        End With
        wsGraphImage.Cells.Font.Name = "Cambria"
        ' Column G wraps text so that long values in the middle of the report grow downwards
        ' instead of spilling into the next cell.
        wsGraphImage.Columns("G:G").WrapText = True

        Dim currPath As String = My.Application.Info.DirectoryPath
        ' Row counters for the term 1 and term 2 chart data. They are passed to the graph helpers
        ' together with wsData.
        xChartRowTerm1 = 1
        xChartRowTerm2 = 1

        ' tableLetter is the right edge of every full-width merged range and band on the report.
        ' It is Q or R under the new tabulation and P otherwise. The column after it is a narrow
        ' gap, and the one after that is the border column.
        Dim tableLetter As String
        If newTabulation = True Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                tableLetter = "Q"
            Else
                tableLetter = "R"
            End If
        Else
            tableLetter = "P"
        End If

        If newTabulation = True Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                ' The widths are given from column 1. This set has 19 entries, A to S: A is the
                ' left border, B is a gap, C holds the orange section marker, D holds subject
                ' names, E to Q hold marks, R is a 0.42 gap and S is the border. This matches
                ' tableLetter Q and the S border painted later.
                xlSetColumnWidth(wsGraphImage, 1, {1, 0.42, 1, 15, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 6.57, 5.5, 5.5, 5.5, 5.5, 6.57, 0.42, 1})
            Else
                ' This set has 20 entries, A to T. The content ends at R (tableLetter), S is the
                ' 0.42 gap and T is the border column painted when chkShowBorder is on.
                xlSetColumnWidth(wsGraphImage, 1, {1, 0.42, 1, 15, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 6.57, 5.5, 5.5, 0.42, 1})
            End If
        Else
            ' This set has 18 entries, A to R. The content ends at P (tableLetter), Q is the gap
            ' and R is the border.
            xlSetColumnWidth(wsGraphImage, 1, {1, 0.42, 1, 15, 6.14, 6.14, 6.14, 6.86, 6.14, 6.14, 6.14, 6.14, 6.14, 6.86, 6.14, 6.29, 0.42, 1}) 'Set Width of the Columns to fit One Page
        End If
        lblStudCount.Text = ""

        ' In "U" mode the local Excel folder and the upload folder are deleted with their contents
        ' and made again, so files from an earlier run never mix with this run's PDFs.
        If str = "U" Then
            If My.Computer.FileSystem.DirectoryExists(tempDir & "\" & "FinalReportCard" & "\Excel") = False Then
                System.IO.Directory.CreateDirectory(tempDir & "\" & "FinalReportCard" & "\Excel")
            Else
                Directory.Delete(tempDir & "\" & "FinalReportCard" & "\Excel", True)
                System.IO.Directory.CreateDirectory(tempDir & "\" & "FinalReportCard" & "\Excel")
            End If
            savePath = tempDir & "\" & "FinalReportCard" & "\Excel"

            If My.Computer.FileSystem.DirectoryExists(tempDir & "\TOWEB\RALLEREL\uploadFinalReportCard") = False Then
                System.IO.Directory.CreateDirectory(tempDir & "\TOWEB\RALLEREL\uploadFinalReportCard")
            Else
                Directory.Delete(tempDir & "\TOWEB\RALLEREL\uploadFinalReportCard", True)
                System.IO.Directory.CreateDirectory(tempDir & "\TOWEB\RALLEREL\uploadFinalReportCard")
            End If

            fileLocation = tempDir & "\TOWEB\RALLEREL\uploadFinalReportCard"
        End If
        ' "eSSOnline" uses the same temporary Excel folder as "U" but writes its PDFs into a
        ' per-installation REPORTCARDS folder under the portal tree.
        If str = "eSSOnline" Then
            If My.Computer.FileSystem.DirectoryExists(tempDir & "\" & "FinalReportCard" & "\Excel") = False Then
                My.Computer.FileSystem.CreateDirectory(tempDir & "\" & "FinalReportCard" & "\Excel")
            Else
                Directory.Delete(tempDir & "\" & "FinalReportCard" & "\Excel", True)
                System.IO.Directory.CreateDirectory(tempDir & "\" & "FinalReportCard" & "\Excel")
            End If
            savePath = tempDir & "\" & "FinalReportCard" & "\Excel"

            ''Creating Directory Folder UPLOADS/InstallationId/RALLEREL/ReportCards for Uploading ReportCards in eSSOnline Portal Web---
            fileLocation = tempDir & "\TOWEB\ESSONLINE\UPLOADS\" + installationId + "\RALLEREL\" + "REPORTCARDS" & "\"
            ' fileLocation ends with a backslash here, unlike in "U" mode. For that reason the PDF
            ' path below joins it to strFileName with an empty string instead of "\".
            deleteDirectory(fileLocation)
            My.Computer.FileSystem.CreateDirectory(fileLocation)
        End If

        ' The workbook made at the top of the method is only needed for preview. The upload modes
        ' pass it to clearExcelObjects here and open a new instance for each student inside the
        ' loop.
        If str = "U" Or str = "eSSOnline" Then
            clearExcelObjects(appXL, wbXl, wsGraphImage, wsData, FName)
        End If

        ' One pass per student row. DoEvents at the end of each pass lets the form repaint the
        ' progress controls between students.
        For StudentIndex As Integer = 0 To dtStudentPersonalDetails.Rows.Count - 1
#Region "Student Personal Details"
            ' The filter compares AdmissionNo without quotes, so it is read as a number. A student
            ' with no mark rows is skipped completely: no page, no PDF, and no update to the count
            ' label.
            If dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo")).Length > 0 Then
                lblStudCount.Visible = True
                lblProgressPercentage.Visible = True
                pgbTermRC.Visible = True
                ' setProgressBar gets the overall position, and then the bar is set to 10. It then
                ' moves to 80, 90 and 100 as this student's sections are written.
                setProgressBar(dtStudentPersonalDetails.Rows.Count, StudentIndex) : pgbTermRC.Value = 10
                lblProgressPercentage.Text = "10 % of " & dtStudentPersonalDetails.Rows(StudentIndex).Item("Name")

                ' A new Excel instance and workbook per student makes each exported PDF contain
                ' one student only. Every cursor and the column widths are reset to match a blank
                ' sheet.
                If str = "U" Or str = "eSSOnline" Then
                    appXL = CreateObject("Excel.Application")
                    wbXl = appXL.Workbooks.Add ' Start a new workbook.

                    With wbXl.Worksheets
                        wsData = CType(.Add(.Item(1), , , ), Microsoft.Office.Interop.Excel.Worksheet)
                        wsGraphImage = CType(.Add(.Item(2), , , ), Microsoft.Office.Interop.Excel.Worksheet)
                    End With

                    ' rgbColor is a shared colour string that setCellValues and xlDrawLines read.
                    ' It is set again before almost every call below, so the value left by the
                    ' previous section never carries over by accident.
                    rgbColor = ""
                    currPath = My.Application.Info.DirectoryPath
                    xRow = 1 : xRowRight = 0 : xRowLeft = 0
                    rowHgt = 0
                    imgNo = 0
                    wsGraphImage.Cells.Font.Name = "Cambria"

                    If newTabulation = True Then
                        If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                            xlSetColumnWidth(wsGraphImage, 1, {1, 0.42, 1, 15, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 6.57, 5.5, 5.5, 5.5, 5.5, 6.57, 0.42, 1})
                        Else
                            xlSetColumnWidth(wsGraphImage, 1, {1, 0.42, 1, 15, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 6.57, 5.5, 5.5, 0.42, 1})
                        End If
                    Else
                        xlSetColumnWidth(wsGraphImage, 1, {1, 0.42, 1, 15, 6.14, 6.14, 6.14, 6.86, 6.14, 6.14, 6.14, 6.14, 6.14, 6.86, 6.14, 6.29, 0.42, 1}) 'Set Width of the Columns to fit One Page
                    End If
                End If

                ' The graph tables are cleared for each student. They are filled only in print
                ' option 3, further down, and read by the graph helpers.
                dtGraphTerm1.Rows.Clear() : dtGraphTerm2.Rows.Clear()
                ' rowHgt records where this student's first page starts, so the left and right
                ' border columns can be painted from here down to the last row.
                rowHgt = xRow

                ' cboPrint value 3 skips the whole first page. Value 1 or 3 adds the second page
                ' further down, so 3 gives only the second page, 1 gives both pages, and any other
                ' value gives the first page only.
                If cboPrint.SelectedValue <> 3 Then
                    Dim strMotherName, strFatherName As String
                    ' DBNull parent names become empty strings before they are passed on. ClassNo
                    ' gets the same treatment inline through IIf; IIf evaluates both branches, but
                    ' the IsDBNull test still selects "".
                    If IsDBNull(dtStudentPersonalDetails.Rows(StudentIndex).Item("MotherName")) Then
                        strMotherName = ""
                    Else
                        strMotherName = dtStudentPersonalDetails.Rows(StudentIndex).Item("MotherName")
                    End If

                    If IsDBNull(dtStudentPersonalDetails.Rows(StudentIndex).Item("FatherName")) Then
                        strFatherName = ""
                    Else
                        strFatherName = dtStudentPersonalDetails.Rows(StudentIndex).Item("FatherName")
                    End If

                    ' xRow is a form-level field and is also passed to the helpers. Everything
                    ' after these calls continues from whatever value xRow holds once they return.
                    studentPersonalDetails(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"), dtStudentPersonalDetails.Rows(StudentIndex).Item("Name"), dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNoActual"), dtStudentPersonalDetails.Rows(StudentIndex).Item("Class"), CStr(IIf(IsDBNull(dtStudentPersonalDetails.Rows(StudentIndex).Item("ClassNo")), "", dtStudentPersonalDetails.Rows(StudentIndex).Item("ClassNo"))), dtStudentPersonalDetails.Rows(StudentIndex).Item("DOB"), dtStudentPersonalDetails.Rows(StudentIndex).Item("Relation"), dtStudentPersonalDetails.Rows(StudentIndex).Item("GName"), tableLetter, strMotherName, strFatherName)
                    ' The confirmed-course single-term layout uses a different scholastic table,
                    ' which matches the 19-column width set and tableLetter Q.
                    If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                        term1_term2_Scholastic_ConfirmCourse(wsGraphImage, dtStudentPersonalDetails.Rows(StudentIndex).Item("Name"), dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"), tableLetter)
                    Else
                        term1_term2_Scholastic(wsGraphImage, dtStudentPersonalDetails.Rows(StudentIndex).Item("Name"), dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"), tableLetter)
                    End If

                    If chkShowCo_Scholastic_Subjects.Checked = True Then 'Co_Scholastic Subjects
                        ' When chkBest or chkAvg is checked, the single-column co-scholastic
                        ' layout is used for both the single-page and the double-page report.
                        ' Otherwise each page style has its own layout.
                        If rdbSinglePage.Checked = True Then
                            If chkBest.Checked = True Or chkAvg.Checked = True Then
                                part2AndPart3SinglePageSingleColumn(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                            Else
                                part2AndPart3SinglePage(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                            End If
                        End If
                        If rdbDoublePage.Checked = True Then
                            If chkBest.Checked = True Or chkAvg.Checked = True Then
                                part2AndPart3SinglePageSingleColumn(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                            Else
                                part2AndPart3DoublePage(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                            End If
                        End If
                    End If
#End Region
#Region "Scholastic Tabulation"
                    ' The scholastic graph goes on the first page only in single-page mode. In
                    ' double-page mode the graphs are drawn on the second page.
                    If rdbSinglePage.Checked = True Then
                        singlePageGraph(wsGraphImage, wsData, xRow, xChartRowTerm1, xChartRowTerm2, tableLetter)
                    End If
#End Region
                    pgbTermRC.Value = 80 : lblProgressPercentage.Text = "80 % of " & dtStudentPersonalDetails.Rows(StudentIndex).Item("Name")
#Region "Remarks,Signature,Class Teacher Details"
                    ' In mark-only mode only the co-scholastic description header is shown, across
                    ' the full width, and only when co-scholastic subjects are on. Otherwise the
                    ' scholastic header takes D:I, and the co-scholastic header takes J to
                    ' tableLetter when it is shown.
                    If chkShowMarkOnly.Checked = True Then
                        If chkShowCo_Scholastic_Subjects.Checked = True Then
                            xRow += 1
                            ' The orange fill in column C marks the start of a section. The same
                            ' pattern is used for every header below.
                            wsGraphImage.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                            rgbColor = "177,160,199"
                            setCellValues(wsGraphImage, "D" & xRow, tableLetter & xRow, True, True, 10, False, "Co-Scholastic Grade Description", , rgbColor)
                        End If
                    Else
                        xRow += 1
                        wsGraphImage.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177,160,199"

                        If chkShowCo_Scholastic_Subjects.Checked = True Then
                            setCellValues(wsGraphImage, "D" & xRow, "I" & xRow, True, True, 10, False, "Scholastic Grade Description", , rgbColor)
                            setCellValues(wsGraphImage, "J" & xRow, tableLetter & xRow, True, True, 10, False, "Co-Scholastic Grade Description", , rgbColor)
                        Else
                            setCellValues(wsGraphImage, "D" & xRow, tableLetter & xRow, True, True, 10, False, "Scholastic Grade Description", , rgbColor)
                        End If
                    End If
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                    End If

                    ' Grade description block. Example: with the header on row r, the text starts
                    ' at r+1 and fills three rows in the normal case or four rows in mark-only
                    ' mode. The steps below leave xRow on the last text row, and the increment
                    ' after the block moves to the spacer row.
                    If chkShowCo_Scholastic_Subjects.Checked = True Then 'Co_Scholastic Subjects
                        xRow += 1
                        Dim xr1 As Integer = xRow
                        If chkShowMarkOnly.Checked = True Then
                            wsGraphImage.Range("C" & xRow & ":I" & xRow + 3).WrapText = True
                            If chkShowFillColor.Checked = False Then
                                rgbColor = ""
                            Else
                                rgbColor = "231,227,249"
                            End If
                            ' In mark-only mode the co-scholastic description spans C to
                            ' tableLetter over four rows, because there is no scholastic half
                            ' beside it.
                            setCellValues(wsGraphImage, "C" & xRow, tableLetter & xRow + 3, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
                            ' The four-row block needs one row more than the shared step below.
                            xRow += 1

                            ' From this point rgbColor is the border line colour: grey with fill
                            ' on and white with fill off.
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "166,166,166"
                            Else
                                rgbColor = "255,255,255"
                            End If
                        Else
                            setCellValues(wsGraphImage, "C" & xRow, "I" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor)
                            wsGraphImage.Range("C" & xRow & ":I" & xRow + 2).WrapText = True

                            If chkShowFillColor.Checked = False Then
                                rgbColor = ""
                            Else
                                rgbColor = "231,227,249"
                            End If
                            setCellValues(wsGraphImage, "J" & xRow, tableLetter & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)

                            If chkShowFillColor.Checked = True Then
                                rgbColor = "166,166,166"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If newTabulation = True Then
                                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                                    ' Border lines cover columns 3 to 9 (C:I) and 10 to 17 (J:Q).
                                    ' The right edge matches tableLetter Q for this width set.
                                    ' Under the new tabulation the lines run over four rows from
                                    ' xr1.
                                    xlDrawLines(wsGraphImage, xr1, xr1 + 3, 3, 9, XlLineStyle.xlContinuous, False, False, False, True, False, False, False, XlBorderWeight.xlThin, rgbColor)
                                    xlDrawLines(wsGraphImage, xr1, xr1 + 3, 10, 17, XlLineStyle.xlContinuous, False, False, False, True, False, False, False, XlBorderWeight.xlThin, rgbColor)
                                Else
                                    xlDrawLines(wsGraphImage, xr1, xr1 + 3, 3, 9, XlLineStyle.xlContinuous, False, False, False, True, False, False, False, XlBorderWeight.xlThin, rgbColor)
                                    ' The right edge is column 18 (R), matching tableLetter R for
                                    ' the 20-column set.
                                    xlDrawLines(wsGraphImage, xr1, xr1 + 3, 10, 18, XlLineStyle.xlContinuous, False, False, False, True, False, False, False, XlBorderWeight.xlThin, rgbColor)
                                End If
                            Else
                                ' In the older tabulation the lines stop at column 16 (P) and
                                ' cover three rows, the same height as the text.
                                xlDrawLines(wsGraphImage, xr1, xr1 + 2, 3, 9, XlLineStyle.xlContinuous, False, False, False, True, False, False, False, XlBorderWeight.xlThin, rgbColor)
                                xlDrawLines(wsGraphImage, xr1, xr1 + 2, 10, 16, XlLineStyle.xlContinuous, False, False, False, True, False, False, False, XlBorderWeight.xlThin, rgbColor)
                            End If
                        End If
                        xRow = xRow + 2
                    Else
                        ' With co-scholastic subjects off, the scholastic descriptions take the
                        ' full width. In mark-only mode nothing is written, which matches the
                        ' header being skipped above.
                        If chkShowMarkOnly.Checked = False Then
                            xRow += 1
                            setCellValues(wsGraphImage, "C" & xRow, tableLetter & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor)
                            wsGraphImage.Range("C" & xRow & ":I" & xRow + 2).WrapText = True
                            xRow = xRow + 2
                        End If
                    End If
                    xRow += 1
                    ' A 2.25-point row works as a thin gap between sections. The same step comes
                    ' before the Remarks, Result and Signature headers.
                    wsGraphImage.Rows(xRow).RowHeight = 2.25
                    xRow += 1
                    wsGraphImage.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                    rgbColor = "177, 160, 199"
                    ' The Remarks header always appears, even when chkRemarks is off. In that case
                    ' the box under it is left blank.
                    setCellValues(wsGraphImage, "D" & xRow, tableLetter & xRow, True, True, 11, False, "Remarks", , rgbColor)
                    xRow += 1

                    ' Remarks row height defaults to 2 cm. A typed value is read as centimetres;
                    ' a non-numeric value uses the default.
                    Dim remarksHeight As Double
                    If txtRemarksHeight.Text = "" OrElse Not Double.TryParse(txtRemarksHeight.Text, remarksHeight) Then
                        wsGraphImage.Range("C" & xRow & ":" & tableLetter & xRow).RowHeight = appXL.CentimetersToPoints(2)
                    Else
                        ' CentimetersToPoints turns the typed centimetres into the points that
                        ' RowHeight expects. For example, 3 becomes about 85 points.
                        wsGraphImage.Range("C" & xRow & ":" & tableLetter & xRow).RowHeight = appXL.CentimetersToPoints(remarksHeight)
                    End If
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                    End If
                    pgbTermRC.Value = 90 : lblProgressPercentage.Text = "90 % of " & dtStudentPersonalDetails.Rows(StudentIndex).Item("Name")
                    ' Only the first remarks row that matches the admission number is used.
                    ' Whenever no text is found, an empty merged cell is still written, so the
                    ' bordered box keeps its shape.
                    If chkRemarks.Checked = True Then
                        If dtRemarks.Rows.Count > 0 Then
                            Dim dr() As DataRow
                            dr = dtRemarks.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                            If dr.Length > 0 Then
                                setCellValues(wsGraphImage, "C" & xRow, tableLetter & xRow, True, False, 10, , dr(0)("TrialRemarks"), True, rgbColor)
                            Else
                                setCellValues(wsGraphImage, "C" & xRow, tableLetter & xRow, True, False, 10, , "", True, rgbColor)
                            End If
                        Else
                            setCellValues(wsGraphImage, "C" & xRow, tableLetter & xRow, True, False, 10, , "", True, rgbColor)
                        End If
                    Else
                        setCellValues(wsGraphImage, "C" & xRow, tableLetter & xRow, True, False, 10, , "", True, rgbColor)
                    End If
                    Dim promoRemarks As String
                    ' The Result section is added only when the option is checked. It uses the
                    ' same spacer, orange marker and header pattern as Remarks.
                    If chkPromotionalRemarks.Checked = True Then
                        promoRemarks = getPromotionalRemarks(dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo")) ' Promotional Remarks of Students

                        xRow += 1
                        wsGraphImage.Rows(xRow).RowHeight = 2.25
                        xRow += 1
                        wsGraphImage.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177, 160, 199"
                        setCellValues(wsGraphImage, "D" & xRow, tableLetter & xRow, True, True, 11, False, "Result", , rgbColor)
                        xRow += 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231,227,249"
                        End If
                        setCellValues(wsGraphImage, "C" & xRow, tableLetter & xRow, True, False, 10, , promoRemarks, True, rgbColor)
                    End If
                    xRow += 1

                    wsGraphImage.Rows(xRow).RowHeight = 2.25

                    xRow += 1
                    wsGraphImage.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                    rgbColor = "177, 160, 199"
                    setCellValues(wsGraphImage, "D" & xRow, tableLetter & xRow, True, True, 11, False, "Signature of", , rgbColor)

                    'Add Signature
                    If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
                        ' The images sit two rows below the Signature header, and two more rows
                        ' follow them. That is the same four rows the other branch skips, so the
                        ' labels land on the same row whether or not signatures are drawn.
                        xRow = xRow + 2
                        If chkPrinciSignature.Checked = True Then
                            ' The picture is embedded instead of linked and is 100 by 30 points.
                            ' Its left edge comes from column 14 (N), close to the Principal
                            ' label. The top is read from column 13 on the same row, which gives
                            ' the same value.
                            wsGraphImage.Shapes.AddPicture(signaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsGraphImage.Cells(xRow, 14).Left, wsGraphImage.Cells(xRow, 13).Top, 100, 30)
                        End If
                        If chkClassTeacherSignature.Checked = True Then
                            wsGraphImage.Shapes.AddPicture(classTeacherSignaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, wsGraphImage.Cells(xRow, 4).Left, wsGraphImage.Cells(xRow, 4).Top, 100, 30)
                        End If
                        imgNo += 1
                        xRow = xRow + 2
                    Else
                        xRow += 4
                    End If

                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    setCellValues(wsGraphImage, "D" & xRow, "D" & xRow, True, True, 10, False, "Class Teacher", , rgbColor)
                    wsGraphImage.Range("D" & xRow & ":D" & xRow).HorizontalAlignment = XlHAlign.xlHAlignCenter

                    setCellValues(wsGraphImage, "G" & xRow, "I" & xRow, True, True, 10, True, "Parent", , rgbColor)
                    ' With the new tabulation in grade-only mode the Parent label is centred. In
                    ' every other case it is right-aligned.
                    If newTabulation = True And chkGradeOnly.Checked = True Then
                        wsGraphImage.Range("H" & xRow & ":I" & xRow).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Else
                        wsGraphImage.Range("H" & xRow & ":I" & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight
                    End If

                    setCellValues(wsGraphImage, "M" & xRow, "O" & xRow, True, True, 10, , "Principal", , rgbColor)
                    wsGraphImage.Range("N" & xRow & ":O" & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight

                    xRow += 1
                    wsGraphImage.Range("C" & xRow & ":" & tableLetter & xRow).Interior.Color = RGB(231, 227, 249)
                    xRow += 1
                    ' showDate is compared with the text "True", not with a Boolean.
                    If showDate = "True" Then
                        wsGraphImage.Cells(xRow, 4).Value = "Date :"
                        With wsGraphImage.Range("D" & xRow & ":E" & xRow)
                            .Merge()
                            ' The merged D:E cell replaces the plain "Date :" written just above.
                            ' It shows today's date in the short format of the current culture.
                            .Value = "Date :" & DateTime.Now.ToShortDateString
                            .HorizontalAlignment = XlHAlign.xlHAlignLeft
                        End With
                    End If

                    setCellValues(wsGraphImage, "M" & xRow, tableLetter & xRow, True, False, 8, , "selveNia", , rgbColor)
                    wsGraphImage.Range("M" & xRow & ":" & tableLetter & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight

                    xRow += 1
                    ' The dark band and the 9.75-point row close the first page.
                    wsGraphImage.Range("C" & xRow & ":" & tableLetter & xRow).Interior.Color = RGB(100, 76, 128)
                    xRow += 1
                    wsGraphImage.Rows(xRow).RowHeight = "9.75"

                    ' The border fills column A and the last width-set column from rowHgt to the
                    ' final row, plus the bottom row up to the column before it. For example, in
                    ' the 18-column layout that is A and R, with A:Q along the bottom.
                    If chkShowBorder.Checked = True Then
                        wsGraphImage.Range("A" & rowHgt & ":A" & xRow).Interior.Color = RGB(204, 192, 218)
                        If newTabulation = True Then
                            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                                wsGraphImage.Range("S" & rowHgt & ":S" & xRow).Interior.Color = RGB(204, 192, 218)
                                wsGraphImage.Range("A" & xRow & ":R" & xRow).Interior.Color = RGB(204, 192, 218)
                            Else
                                wsGraphImage.Range("T" & rowHgt & ":T" & xRow).Interior.Color = RGB(204, 192, 218)
                                wsGraphImage.Range("A" & xRow & ":S" & xRow).Interior.Color = RGB(204, 192, 218)
                            End If
                        Else
                            wsGraphImage.Range("R" & rowHgt & ":R" & xRow).Interior.Color = RGB(204, 192, 218)
                            wsGraphImage.Range("A" & xRow & ":Q" & xRow).Interior.Color = RGB(204, 192, 218)
                        End If
                    End If
                    xRow += 1 'Move Next Row
                    ' The page break after the footer makes the next page, or the next student in
                    ' preview mode, start on a new printed page.
                    wsGraphImage.HPageBreaks.Add(wsGraphImage.Range("A" & xRow))
#End Region
                End If

#Region "Conducted Monthly Exam"
                ' Print option 3 puts one row per subject into the two graph tables. Each row
                ' holds the subject short name, the class maximum and average percentages, and the
                ' student's term percentage.
                If cboPrint.SelectedValue = 3 Then  'Required Storing Records into the Two DataTable for Creating Graph in  Scholastic Tabulation
                    Dim strTerm1MarkInPer, strTerm2MarkInPer As String
                    strTerm1MarkInPer = "" : strTerm2MarkInPer = ""
                    For SubjectsIndex As Integer = 0 To dtSubjects.Rows.Count - 1
                        Dim drOption, drTerm1, drTerm2 As DataRow()
                        Dim dv1, dv2 As DataRow()
                        ' If the student has an option row for this course subject, the graph
                        ' values are matched by CourseSubjectId and SubjectId. If not, they are
                        ' matched by subject name.
                        drOption = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(SubjectsIndex).Item("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                        If drOption.Length > 0 Then
                            dv1 = dtGraphValuesTerm1.Select("CourseSubjectId=" & strSQL(drOption(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drOption(0)("SubjectId")))
                            dv2 = dtGraphValuesTerm2.Select("CourseSubjectId=" & strSQL(drOption(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drOption(0)("SubjectId")))
                        Else
                            dv1 = dtGraphValuesTerm1.Select("SubjectName=" & strSQL(dtSubjects.Rows(SubjectsIndex).Item("SubjectName")))
                            dv2 = dtGraphValuesTerm2.Select("SubjectName=" & strSQL(dtSubjects.Rows(SubjectsIndex).Item("SubjectName")))
                        End If
                        If dtAssessments.Rows.Count > 0 Then
                            ' Term marks are looked up only when dtAssessments has a row for that
                            ' term.
                            drTerm1 = dtAssessments.Select("TermId=" & gcnstTerm1Id)
                            If IsNothing(drTerm1) = False Then
                                If drTerm1.Length > 0 Then
                                    Dim dr() As DataRow
                                    ' The term mark comes from the first row that counts for
                                    ' promotion, for this subject, student and term. It is rounded
                                    ' with ourRound. A DBNull value or a missing row gives an
                                    ' empty string, which the graph shows as no value.
                                    dr = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(SubjectsIndex).Item("SubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm1Id)
                                    If dr.Length > 0 Then
                                        If IsDBNull(dr(0)("TermMarkInPer")) = True Then
                                            strTerm1MarkInPer = ""
                                        Else
                                            strTerm1MarkInPer = (ourRound(CDbl(dr(0)("TermMarkInPer"))))
                                        End If
                                    Else
                                        strTerm1MarkInPer = ""
                                    End If
                                End If
                            End If
                            drTerm2 = dtAssessments.Select("TermId=" & gcnstTerm2Id)
                            If IsNothing(drTerm2) = False Then
                                If drTerm2.Length > 0 Then
                                    Dim drpromo() As DataRow
                                    drpromo = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(SubjectsIndex).Item("SubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                                    If drpromo.Length > 0 Then
                                        If IsDBNull(drpromo(0)("TermMarkInPer")) = True Then
                                            strTerm2MarkInPer = ""
                                        Else
                                            strTerm2MarkInPer = (ourRound(CDbl(drpromo(0)("TermMarkInPer"))))
                                        End If
                                    Else
                                        strTerm2MarkInPer = ""
                                    End If
                                End If
                            End If
                        End If

                        ' Both tables gain one row per subject and were cleared together earlier,
                        ' so their counts stay equal. That is why the term 2 writes below can
                        ' reuse xRowIndex.
                        dtGraphTerm1.Rows.Add()
                        dtGraphTerm2.Rows.Add()


                        Dim xRowIndex, xRowIndexTerm2 As Integer
                        xRowIndex = dtGraphTerm1.Rows.Count - 1
                        xRowIndexTerm2 = dtGraphTerm2.Rows.Count - 1

                        ' If there are no class averages, the subject still gets a row with its
                        ' short name and blank maximum and average. This keeps the graph's subject
                        ' list complete.
                        If dv1.Length > 0 Then 'If Average Exist then Add value 
                            dtGraphTerm1.Rows(xRowIndex)("SubjectName") = dv1(0)("ShortName")
                            dtGraphTerm1.Rows(xRowIndex)("MaxPer") = dv1(0)("MaxMark")
                            dtGraphTerm1.Rows(xRowIndex)("AvgPer") = dv1(0)("AvgMark")
                        Else
                            If drOption.Length > 0 Then
                                dtGraphTerm1.Rows(xRowIndex)("SubjectName") = drOption(0)("ShortName")
                            Else
                                dtGraphTerm1.Rows(xRowIndex)("SubjectName") = dtSubjects.Rows(SubjectsIndex).Item("ShortName")
                            End If
                            dtGraphTerm1.Rows(xRowIndex)("MaxPer") = ""
                            dtGraphTerm1.Rows(xRowIndex)("AvgPer") = ""
                        End If

                        dtGraphTerm1.Rows(xRowIndex)("MarkInPer") = strTerm1MarkInPer

                        If dv2.Length > 0 Then 'If Average Exist then Add value 
                            dtGraphTerm2.Rows(xRowIndex)("SubjectName") = dv2(0)("ShortName")
                            dtGraphTerm2.Rows(xRowIndex)("MaxPer") = dv2(0)("MaxMark")
                            dtGraphTerm2.Rows(xRowIndex)("AvgPer") = dv2(0)("AvgMark")
                        Else
                            If drOption.Length > 0 Then
                                dtGraphTerm2.Rows(xRowIndex)("SubjectName") = drOption(0)("ShortName")
                            Else
                                dtGraphTerm2.Rows(xRowIndex)("SubjectName") = dtSubjects.Rows(SubjectsIndex).Item("ShortName")
                            End If
                            dtGraphTerm2.Rows(xRowIndex)("MaxPer") = ""
                            dtGraphTerm2.Rows(xRowIndex)("AvgPer") = ""
                        End If

                        dtGraphTerm2.Rows(xRowIndex)("MarkInPer") = strTerm2MarkInPer

                    Next
                End If
#End Region

#Region "Second Page Details"
                ' Second page, used for print options 1 and 3. It is built only in double-page
                ' mode.
                If cboPrint.SelectedValue = 1 Or cboPrint.SelectedValue = 3 Then
                    Dim cRow As Integer
                    ' cRow is the first row of the second page. The border fill uses it in the
                    ' same way the first page uses rowHgt.
                    cRow = xRow + 1
                    If rdbDoublePage.Checked = True Then
                        xRow += 1
                        secondPageStudDetails(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"), dtStudentPersonalDetails.Rows(StudentIndex).Item("Name"), dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNoActual"), dtStudentPersonalDetails.Rows(StudentIndex).Item("Class"), CStr(IIf(IsDBNull(dtStudentPersonalDetails.Rows(StudentIndex).Item("ClassNo")), "", dtStudentPersonalDetails.Rows(StudentIndex).Item("ClassNo"))))
                        ' Term 1 internal details appear unless the course is confirmed,
                        ' single-term display is on and the selected term is not term 1. They also
                        ' need rows in both dtTerm1 and dtFinalSettingDetTerm1.
                        If (confirmCourse9Or10 = True And cboTerm.SelectedValue = gcnstTerm1Id And showSingleTermFor9And10 = True) Or (confirmCourse9Or10 = False) Then
                            'Show the InternalDetails of Term-1
                            If dtTerm1.Rows.Count > 0 Then
                                If dtFinalSettingDetTerm1.Rows.Count > 0 Then
                                    term1InternalDetails(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                                End If
                            End If
                        ElseIf showSingleTermFor9And10 = False And confirmCourse9Or10 = True Then
                            'Show the InternalDetails of Term-1
                            If dtTerm1.Rows.Count > 0 Then
                                If dtFinalSettingDetTerm1.Rows.Count > 0 Then
                                    term1InternalDetails(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                                End If
                            End If
                        End If
                        ' Under confirmed single-term display only the selected term's graph is
                        ' drawn. In every other case the term 1 and term 2 graphs are both drawn,
                        ' each after its own internal details.
                        If chkGraph.Checked = True Then
                            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                                If cboTerm.SelectedValue = gcnstTerm1Id Then
                                    term1GraphSecondPage(wsGraphImage, wsData, xRow, xChartRowTerm1, xChartRowTerm2)
                                End If
                            Else
                                term1GraphSecondPage(wsGraphImage, wsData, xRow, xChartRowTerm1, xChartRowTerm2)
                            End If
                        End If

                        ' This uses the same rule as term 1, applied to term 2 with dtTerm2 and
                        ' dtFinalSettingDetTerm2.
                        If (confirmCourse9Or10 = True And cboTerm.SelectedValue = gcnstTerm2Id And showSingleTermFor9And10 = True) Or (confirmCourse9Or10 = False) Then
                            'Show the InternalDetails of Term-2
                            If dtTerm2.Rows.Count > 0 Then
                                If dtFinalSettingDetTerm2.Rows.Count > 0 Then
                                    term2InternalDetails(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                                End If
                            End If
                        ElseIf showSingleTermFor9And10 = False And confirmCourse9Or10 = True Then
                            'Show the InternalDetails of Term-2
                            If dtTerm2.Rows.Count > 0 Then
                                If dtFinalSettingDetTerm2.Rows.Count > 0 Then
                                    term2InternalDetails(wsGraphImage, xRow, dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                                End If
                            End If
                        End If
                        If chkGraph.Checked = True Then
                            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                                If cboTerm.SelectedValue = gcnstTerm2Id Then
                                    term2GraphSecondPage(wsGraphImage, wsData, xRow, xChartRowTerm1, xChartRowTerm2)
                                End If
                            Else
                                term2GraphSecondPage(wsGraphImage, wsData, xRow, xChartRowTerm1, xChartRowTerm2)
                            End If
                        End If
                        ' The second page closes with the same band, footer text, dark band and
                        ' border sequence as the first page.
                        xRow = xRow + 1

                        If chkShowFillColor.Checked = True Then
                            wsGraphImage.Range("C" & xRow & ":" & tableLetter & xRow).Interior.Color = RGB(231, 227, 249)
                        Else
                            wsGraphImage.Range("C" & xRow & ":" & tableLetter & xRow).Interior.Color = RGB(255, 255, 255)
                        End If
                        xRow += 1
                        rgbColor = "255,255,255"

                        setCellValues(wsGraphImage, "M" & xRow, tableLetter & xRow, True, False, 9, , "selveNia", , rgbColor)
                        wsGraphImage.Range("M" & xRow & ":" & tableLetter & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight
                        xRow += 1
                        wsGraphImage.Range("C" & xRow & ":" & tableLetter & xRow).Interior.Color = RGB(100, 76, 128)
                        xRow += 1
                        wsGraphImage.Rows(xRow).RowHeight = "9.75"
                        If chkShowBorder.Checked = True Then
                            wsGraphImage.Range("A" & cRow & ":A" & xRow).Interior.Color = RGB(204, 192, 218)
                            If newTabulation = True Then
                                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                                    wsGraphImage.Range("S" & cRow & ":S" & xRow).Interior.Color = RGB(204, 192, 218)
                                    wsGraphImage.Range("A" & xRow & ":R" & xRow).Interior.Color = RGB(204, 192, 218)
                                Else
                                    wsGraphImage.Range("T" & cRow & ":T" & xRow).Interior.Color = RGB(204, 192, 218)
                                    wsGraphImage.Range("A" & xRow & ":S" & xRow).Interior.Color = RGB(204, 192, 218)
                                End If
                            Else
                                wsGraphImage.Range("R" & cRow & ":R" & xRow).Interior.Color = RGB(204, 192, 218)
                                wsGraphImage.Range("A" & xRow & ":Q" & xRow).Interior.Color = RGB(204, 192, 218)
                            End If
                        End If
                        xRow += 1 'Move Next Row
                        wsGraphImage.HPageBreaks.Add(wsGraphImage.Range("A" & xRow))
                    End If
                End If
#End Region
                ' Page setup applies only to per-student PDFs; preview mode calls pageSetUpSection
                ' instead. Excel takes margins in points. The zoom comes from the form's trackBar,
                ' so its value has to stay inside the range Excel accepts for Zoom.
                If str = "U" Or str = "eSSOnline" Then
                    With wsGraphImage.PageSetup
                        .RightMargin = 0 : .LeftMargin = 0
                        .TopMargin = 0.5 : .BottomMargin = 0.5
                        .CenterHorizontally = True
                        .CenterVertically = True
                        .PaperSize = Excel.XlPaperSize.xlPaperA4
                        .PrintGridlines = False
                        .Zoom = trackBar.Value
                    End With
                    wsGraphImage.Cells(1, 1).Select()

                    Dim deleteSheets As New List(Of String)
                    ' Exit For stops after the first sheet, which is wsData because it was
                    ' inserted first. Hiding it keeps the chart data sheet out of the export.
                    For Each xlSheet In appXL.Sheets
                        wbXl.Worksheets(xlSheet.Name).Visible = False
                        Exit For
                    Next
                    Dim mPath As XlFixedFormatType = XlFixedFormatType.xlTypePDF
                    Dim mQuality As XlFixedFormatQuality = XlFixedFormatQuality.xlQualityStandard
                    Dim IncludeDocumentProperties As Boolean = False
                    Dim IgnorePrintAreas As Boolean = True
                    Dim OpenAfterPublish As Boolean = True

                    Dim From As Object = Type.Missing
                    Dim [To] As Object = Type.Missing

                    ' Dir returns an empty string when the file does not exist. An existing
                    ' temporary file is deleted so that SaveAs never meets a file with the same
                    ' name.
                    If Dir(savePath & "\" & "Temp_" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & ".xls") <> "" Then
                        Kill(savePath & "\" & "Temp_" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & ".xls")
                    End If

                    ' The workbook is saved under the student's admission number and then
                    ' reopened. wbXl is pointed at the reopened copy, and the export runs on that
                    ' copy.
                    wsGraphImage.SaveAs(savePath & "\" & "Temp_" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & ".xls")

                    wbXl = appXL.Workbooks.Open(savePath & "\" & "Temp_" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & ".xls", False, False) ' To overcome Error PDF-cannot convert whole excel sheet to PDf document single page

                    uploadStatus = 0
                    If str = "U" Then
                        ' Any earlier PDF for this admission number is deleted before the export
                        ' writes a new one.
                        If Dir(fileLocation & "\" & "Finalreportcard_" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & ".pdf") <> "" Then
                            Kill(fileLocation & "\" & "Finalreportcard_" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & ".pdf")
                        End If

                        wbXl.ExportAsFixedFormat(mPath, fileLocation & "\" & "Finalreportcard_" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & ".pdf", mQuality, IgnorePrintAreas, OpenAfterPublish, From, [To], IncludeDocumentProperties)
                        clearExcelObjects(appXL, wbXl, wsGraphImage, wsData, FName)
                        ' The PDF is sent under the label "Final Report Card" with the key
                        ' AdmissionNo_Finalreportcard, and the result goes into uploadStatus. This
                        ' happens after clearExcelObjects, so the upload reads the finished file
                        ' from disk.
                        uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Final Report Card", fileLocation & "\" & "Finalreportcard_" & dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & ".pdf", dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo") & "_" & "Finalreportcard")
                    End If

                    If str = "eSSOnline" Then
                        ' saveReportCardDetails runs before the export for this student.
                        ' strFileName is read right after it, both to delete any old file and to
                        ' name the new PDF.
                        saveReportCardDetails(dtStudentPersonalDetails.Rows(StudentIndex).Item("AdmissionNo"))
                        If Dir(fileLocation & "" & strFileName & ".pdf") <> "" Then
                            Kill(fileLocation & "" & strFileName & ".pdf")
                        End If

                        wbXl.ExportAsFixedFormat(mPath, fileLocation & "" & strFileName & ".pdf", mQuality, IgnorePrintAreas, OpenAfterPublish, From, [To], IncludeDocumentProperties)
                        clearExcelObjects(appXL, wbXl, wsGraphImage, wsData, FName)
                    End If
                End If
                pgbTermRC.Value = 100 : lblProgressPercentage.Text = "100 % of " & dtStudentPersonalDetails.Rows(StudentIndex).Item("Name")
                ' The label uses StudentIndex + 1, so it counts rows processed, including any
                ' skipped students, out of the full list.
                lblStudCount.Text = "Pdf Creation of " & StudentIndex + 1 & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"

            End If
            System.Windows.Forms.Application.DoEvents()
        Next

        ' After all the PDFs are in the portal folder, generate_Json_ReportCard builds the listing
        ' from that folder.
        If str = "eSSOnline" Then
            lblProgressPercentage.Visible = True
            lblProgressPercentage.Text = "Uploading Reportcards in progress.."
            generate_Json_ReportCard()
        End If

        ' Preview mode: the single workbook holds every student, separated by page breaks. It gets
        ' its page settings, is passed to xlSave with toPrint and the "Print Preview" title, and
        ' is then cleared.
        If str <> "U" And str <> "eSSOnline" Then
            pageSetUpSection(wsGraphImage)
            xlSave(appXL, wbXl, wsGraphImage, toPrint, "Print Preview")
            clearExcelObjects(appXL, wbXl, wsGraphImage, wsData, FName)
        End If
    End Sub
    
End Class
