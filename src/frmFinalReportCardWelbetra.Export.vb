' Builds the final report card in Excel through COM interop, one block of rows per student who has
' marks, and either shows the whole run in one workbook for preview or printing, or writes one PDF
' per student and uploads it. Section helpers from the rest of the form draw each part of the card
' (personal details, scholastic table, co-scholastic parts, graphs, internal details) at the
' form-level row cursor xRow. Each block below then starts at whatever row those calls leave. The
' letter in selTerm is the rightmost content column of every full-width row, and the column-width
' arrays are built to match it. Upload mode ("U") opens and closes a separate Excel instance per
' student. Any other mode keeps the first instance open until the loop ends and then hands it to
' the save/preview routine.
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' toPrint only reaches xlSave in the non-upload branch, and str selects upload mode when it
    ''' equals "U". Per student, the rows written are the first page (unless print option 3), the
    ''' graph data tables (print option 3 only), and the double-page second page (print options 1 or
    ''' 3). Students without any mark rows are skipped entirely, except for the DoEvents call.
    ''' </summary>
    Private Sub export(ByVal toPrint As Boolean, ByVal str As String)
        Dim savePath As String = ""
        Dim uploadPath As String = ""
        ' Resets the shared row cursor and picture counter before any section helper runs, so the
        ' first student's card starts at row 1.
        xRow = 1
        imgNo = 0
        Dim xRowTop As Integer
        Dim xMissing As Object = Reflection.Missing.Value
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add
        Dim xws As Excel.Worksheet
        Dim shRCl As Excel.Worksheet
        ' Adding xws before sheet 1 makes it the first sheet. Adding shRCl before sheet 2 places
        ' it second, which the upload branch relies on when it hides the first sheet.
        With wbXl.Worksheets
            xws = .Add(.Item(1))
            shRCl = .Add(.Item(2))
        End With
        shRCl.Cells.Font.Name = "Cambria"

        shRCl.Columns("G:G").WrapText = True
        Dim collegeName As String = My.Application.Info.DirectoryPath

        ' Chart row counters for term 1 and term 2 are passed to every graph helper. They are
        ' reset only here, so in preview mode they keep growing across all students in the one
        ' workbook.
        xChartRowTerm1 = 1
        xChartRowTerm2 = 1

        ' selTerm is a column letter, not a term name: it closes every range that must span the
        ' full card width.
        Dim selTerm As String

        ' Picks the last content column from the layout. Grade-only with 7 assessments gives L,
        ' grade-only with 5 gives J, the new tabulation gives Q for a single-term class 9/10 card
        ' or R otherwise, and the older tabulation gives P. The grade-only checks come first, so
        ' they win even when newTabulation is set.
        If chkGradeOnly.Checked And dtAssessments.Rows.Count = 7 Then
            selTerm = "L"
        ElseIf chkGradeOnly.Checked And dtAssessments.Rows.Count = 5 Then
            selTerm = "J"
        Else
            If newTabulation Then
                If confirmCourse9Or10 And showSingleTermFor9And10 Then
                    selTerm = "Q"
                Else
                    selTerm = "R"
                End If
            Else
                selTerm = "P"
            End If
        End If
        ' The widths run from column A, so each array also fixes where selTerm falls. Example,
        ' grade-only with 7 assessments: 14 widths cover A to N, with margins A to C, names in D,
        ' eight grade columns E to L (= selTerm), and the narrow strips M and N after it. The
        ' border fill further down colours N. The other arrays follow the same pattern: the two
        ' entries after selTerm are the strip columns.
        If chkGradeOnly.Checked And dtAssessments.Rows.Count = 7 Then
            Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 17, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 0.42, 1})
        ElseIf chkGradeOnly.Checked And dtAssessments.Rows.Count = 5 Then
            Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 20, 15, 15, 15, 15, 15, 15, 0.42, 1})
        Else
            If newTabulation Then
                If confirmCourse9Or10 And showSingleTermFor9And10 Then
                    If chkGradeOnly.Checked And dtAssessments.Rows.Count = 7 Then
                        Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 17, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 0.42, 1})
                    Else
                        Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 15, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 6.57, 5.5, 5.5, 5.5, 5.5, 6.57, 0.42, 1})
                    End If
                Else
                    Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 15, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 6.57, 5.5, 5.5, 0.42, 1})
                End If
            Else
                Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 15, 6.14, 6.14, 6.14, 6.86, 6.14, 6.14, 6.14, 6.14, 6.14, 6.86, 6.14, 6.29, 0.42, 1})
            End If
        End If



        ' lblStudCount is cleared here and filled again after each student that has marks.
        lblStudCount.Text = ""
        ' In upload mode both output folders are deleted and recreated empty on every run. This
        ' removes PDFs and temp workbooks from the previous run before any student is written.
        If str = "U" Then
            ' Upload mode builds its own instance per student, so the one created above is released.
            Call clearExcelObjects(appXL, wbXl, shRCl, xws, xMissing, Nothing)
            If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\FinalReportCard\Excel") = False Then
                FileIO.FileSystem.CreateDirectory("C:\LORRATRA\FinalReportCard\Excel")
            Else
                FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\FinalReportCard\Excel", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\LORRATRA\FinalReportCard\Excel")
            End If
            savePath = "C:\LORRATRA\FinalReportCard\Excel"

            If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard") = False Then
                FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard")
            Else
                FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard")
            End If
            uploadPath = "C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard"
        End If
        ' Iterates every student row in order. cnt is both the index into dtStudentPersonalDetails
        ' and the basis of the "completed among" count.
        For cnt As Integer = 0 To dtStudentPersonalDetails.Rows.Count - 1
            ' A student is processed only if dtStudentMarkDetails has at least one row for their
            ' AdmissionNo. The filter puts the number straight into the Select expression, so it
            ' assumes a numeric admission number.
            If dtStudentMarkDetails.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo")).Length > 0 Then
                lblStudCount.Visible = True
                lblProgressPercentage.Visible = True
                pgbTermRC.Visible = True
                ' After the overall progress call, the per-student bar steps through 10, 80, 90
                ' (only when remarks are shown) and 100 percent as the card is built.
                Call setProgressBar(dtStudentPersonalDetails.Rows.Count, cnt)
                pgbTermRC.Value = 10
                lblProgressPercentage.Text = "10 % of " & dtStudentPersonalDetails.Rows(cnt)("Name")



                ' Upload mode needs a fresh application, workbook and sheet pair per student,
                ' because each student's workbook is closed after its PDF is exported. The same
                ' sheet order, font, cursor resets and column widths as the setup above are
                ' repeated so that every PDF has an identical layout.
                If str = "U" Then
                    appXL = CreateObject("Excel.Application")
                    wbXl = appXL.Workbooks.Add
                    With wbXl.Worksheets
                        xws = .Add(.Item(1))
                        shRCl = .Add(.Item(2))
                    End With
                    rgbColor = ""
                    collegeName = My.Application.Info.DirectoryPath

                    ' The row cursors restart at the top for each uploaded student, so every PDF
                    ' begins its card at row 1 rather than continuing below the previous student.
                    xRow = 1
                    xRowRight = 0
                    xRowLeft = 0
                    xRowTop = 0
                    imgNo = 0
                    shRCl.Cells.Font.Name = "Cambria"


                    If chkGradeOnly.Checked And dtAssessments.Rows.Count = 7 Then
                        Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 17, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 0.42, 1})
                    ElseIf chkGradeOnly.Checked And dtAssessments.Rows.Count = 5 Then
                        Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 20, 15, 15, 15, 15, 15, 15, 0.42, 1})
                    Else
                        If newTabulation Then
                            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                                If chkGradeOnly.Checked And dtAssessments.Rows.Count = 7 Then
                                    Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 17, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 10.71, 0.42, 1})
                                Else
                                    Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 15, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 6.57, 5.5, 5.5, 5.5, 5.5, 6.57, 0.42, 1})
                                End If
                            Else
                                Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 15, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 5.5, 6.57, 5.5, 5.5, 0.42, 1})
                            End If
                        Else
                            Call xlSetColumnWidth(shRCl, 1, {1, 0.42, 1, 15, 6.14, 6.14, 6.14, 6.86, 6.14, 6.14, 6.14, 6.14, 6.14, 6.86, 6.14, 6.29, 0.42, 1})
                        End If
                    End If

                End If

                ' Both graph tables are emptied per student, so the charts and the print-option-3
                ' data only ever hold the current student's subjects.
                dtGraphTerm1.Rows.Clear()
                dtGraphTerm2.Rows.Clear()
                ' Remembers the first row of this student's block. The left and right border
                ' strips are filled from here down to the last row.
                xRowTop = xRow


                ' Print option 3 skips the whole first page and only builds graph data and the
                ' second page. Every other value writes the full first page.
                If Not cboPrint.SelectedValue = 3 Then
                    Dim mthName As String
                    Dim fthName As String
                    ' Null parent names become empty strings before they are passed on; a null
                    ' ClassNo is handled the same way inline through IIf.
                    If IsDBNull(dtStudentPersonalDetails.Rows(cnt)("MotherName")) Then
                        mthName = ""
                    Else
                        mthName = dtStudentPersonalDetails.Rows(cnt)("MotherName")
                    End If

                    If IsDBNull(dtStudentPersonalDetails.Rows(cnt)("FatherName")) Then
                        fthName = ""
                    Else
                        fthName = dtStudentPersonalDetails.Rows(cnt)("FatherName")
                    End If
                    Call studentPersonalDetails(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"), dtStudentPersonalDetails.Rows(cnt)("Name"), dtStudentPersonalDetails.Rows(cnt)("AdmissionNoActual"), dtStudentPersonalDetails.Rows(cnt)("Class"), IIf(IsDBNull(dtStudentPersonalDetails.Rows(cnt)("ClassNo")), "", dtStudentPersonalDetails.Rows(cnt)("ClassNo")), dtStudentPersonalDetails.Rows(cnt)("DOB"), dtStudentPersonalDetails.Rows(cnt)("Relation"), dtStudentPersonalDetails.Rows(cnt)("GName"), selTerm, mthName, fthName)
                    Call term1_term2_Scholastic_ConfirmCourse(shRCl, dtStudentPersonalDetails.Rows(cnt)("Name"), dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"), selTerm)

                    ' Co-scholastic parts are written only when enabled. When best or average
                    ' marks are chosen, the single-column variant is used in both page modes;
                    ' otherwise the page-mode option selects the single- or double-page layout.
                    If chkShowCo_Scholastic_Subjects.Checked Then
                        If rdbSinglePage.Checked Then
                            If chkBest.Checked Or chkAvg.Checked Then
                                Call part2AndPart3SinglePageSingleColumn(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))

                            Else
                                Call part2AndPart3SinglePage(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                            End If
                        End If
                        If rdbDoublePage.Checked Then
                            If chkBest.Checked Or chkAvg.Checked Then
                                Call part2AndPart3SinglePageSingleColumn(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))

                            Else
                                Call part2AndPart3DoublePage(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                            End If
                        End If
                    End If

                    ' On a single-page card the graph is drawn directly under the first-page
                    ' sections. A double-page card draws its graphs on the second page instead.
                    If rdbSinglePage.Checked Then
                        Call singlePageGraph(shRCl, xws, xRow, xChartRowTerm1, xChartRowTerm2, selTerm)
                    End If

                    pgbTermRC.Value = 80
                    lblProgressPercentage.Text = "80 % of " & dtStudentPersonalDetails.Rows(cnt)("Name")
                    ' Heading row for the grade descriptions. Column C of every heading row gets
                    ' the orange marker, and the header fill is the lavender "177,160,199". With
                    ' marks-only, just the co-scholastic heading appears, spanning D to selTerm.
                    ' Otherwise scholastic takes D to I, and co-scholastic takes J to selTerm when
                    ' both are shown; scholastic alone spans the full width.
                    If chkShowMarkOnly.Checked Then
                        If chkShowCo_Scholastic_Subjects.Checked Then
                            xRow += 1
                            shRCl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                            rgbColor = "177,160,199"
                            Call setCellValues(shRCl, "D" & xRow, selTerm & xRow, True, True, 10, False, "Co-Scholastic Grade Description", False, rgbColor, False)
                        End If
                    Else

                        xRow += 1
                        shRCl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177,160,199"
                        If chkShowCo_Scholastic_Subjects.Checked Then

                            Call setCellValues(shRCl, "D" & xRow, "I" & xRow, True, True, 10, False, "Scholastic Grade Description", False, rgbColor, False)
                            Call setCellValues(shRCl, "J" & xRow, selTerm & xRow, True, True, 10, False, "Co-Scholastic Grade Description", False, rgbColor, False)
                        Else

                            Call setCellValues(shRCl, "D" & xRow, selTerm & xRow, True, True, 10, False, "Scholastic Grade Description", False, rgbColor, False)

                        End If
                    End If
                    ' Body cells use the light fill when fill colour is on. The same pair of
                    ' choices is repeated before each later body block because headers overwrite
                    ' rgbColor.
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                    End If

                    Dim xRowLast As Integer
                    ' Description blocks under the heading. xRowLast keeps the first body row so
                    ' the border lines can be drawn after the cursor has moved.
                    If chkShowCo_Scholastic_Subjects.Checked Then


                        xRow += 1

                        xRowLast = xRow
                        ' Marks-only shows just the co-scholastic description as a 4-row merged
                        ' block, C to selTerm. Example: if xRow is 40, the block covers 40 to 43,
                        ' and the extra step here plus the shared step of 2 below leave xRow on
                        ' 43, the block's last row.
                        If chkShowMarkOnly.Checked Then
                            shRCl.Range("C" & xRow & ":I" & xRow + 3).WrapText = True
                            If chkShowFillColor.Checked = False Then
                                rgbColor = ""
                            Else
                                rgbColor = "231,227,249"
                            End If
                            Call setCellValues(shRCl, "C" & xRow, selTerm & xRow + 3, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                            ' The four-row block needs one row more than the shared step below.
                            xRow += 1
                            If chkShowFillColor.Checked Then
                                rgbColor = "166,166,166"
                            Else
                                rgbColor = "255,255,255"
                            End If
                        Else
                            Call setCellValues(shRCl, "C" & xRow, "I" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
                            shRCl.Range("C" & xRow & ":I" & xRow + 2).WrapText = True
                            If chkShowFillColor.Checked = False Then
                                rgbColor = ""
                            Else
                                rgbColor = "231,227,249"
                            End If
                            Call setCellValues(shRCl, "J" & xRow, selTerm & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                            ' For the border lines, rgbColor switches to grey when fill is on and
                            ' to white otherwise.
                            If chkShowFillColor.Checked Then
                                rgbColor = "166,166,166"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' The line ranges use column numbers. 3 to 9 is C to I, and the right
                            ' block ends at 17, 18 or 16, which is Q, R or P, matching selTerm for
                            ' the single-term, two-term and older layouts.
                            If newTabulation Then
                                If confirmCourse9Or10 And showSingleTermFor9And10 Then
                                    xlDrawLines(shRCl, xRowLast, xRowLast + 3, 3, 9, 1, False, False, False, True, False, False, False, 2, rgbColor)
                                    xlDrawLines(shRCl, xRowLast, xRowLast + 3, 10, 17, 1, False, False, False, True, False, False, False, 2, rgbColor)
                                Else
                                    xlDrawLines(shRCl, xRowLast, xRowLast + 3, 3, 9, 1, False, False, False, True, False, False, False, 2, rgbColor)
                                    xlDrawLines(shRCl, xRowLast, xRowLast + 3, 10, 18, 1, False, False, False, True, False, False, False, 2, rgbColor)
                                End If
                            Else
                                xlDrawLines(shRCl, xRowLast, xRowLast + 2, 3, 9, 1, False, False, False, True, False, False, False, 2, rgbColor)
                                xlDrawLines(shRCl, xRowLast, xRowLast + 2, 10, 16, 1, False, False, False, True, False, False, False, 2, rgbColor)
                            End If

                        End If
                        xRow += 2

                    Else

                        ' With co-scholastic parts hidden, only the scholastic description is
                        ' written, as one 3-row block across the full width. With marks-only as
                        ' well, nothing is written at all.
                        If Not chkShowMarkOnly.Checked Then
                            xRow += 1
                            Call setCellValues(shRCl, "C" & xRow, selTerm & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
                            shRCl.Range("C" & xRow & ":I" & xRow + 2).WrapText = True
                            xRow += 2

                        End If
                    End If
                    ' Each optional section (remarks, result) follows the same pattern: a
                    ' 2.25-point spacer row, then a marked heading row, then one body row. The
                    ' cursor ends on the body row.
                    If showRemarks Then
                        xRow += 1
                        shRCl.Rows(xRow).RowHeight = 2.25
                        xRow += 1
                        shRCl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177, 160, 199"
                        Call setCellValues(shRCl, "D" & xRow, selTerm & xRow, True, True, 11, False, "Remarks", False, rgbColor, False)
                        xRow += 1

                        ' Remarks height is given in centimetres and defaults to 2 cm (about 56.7
                        ' points). A non-numeric value uses the default.
                        Dim remarksHeight As Double
                        If txtRemarksHeight.Text = "" OrElse Not Double.TryParse(txtRemarksHeight.Text, remarksHeight) Then
                            shRCl.Range("C" & xRow & ":" & selTerm & xRow).RowHeight = appXL.CentimetersToPoints(2)
                        Else
                            shRCl.Range("C" & xRow & ":" & selTerm & xRow).RowHeight = appXL.CentimetersToPoints(remarksHeight)
                        End If

                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231,227,249"
                        End If
                        pgbTermRC.Value = 90
                        lblProgressPercentage.Text = "90 % of " & dtStudentPersonalDetails.Rows(cnt)("Name")
                        ' The remarks body is always written, so the row keeps its fill and merge
                        ' even when it is empty. Text comes from the first TrialRemarks row for
                        ' this student, and it is written only when remarks are enabled and a row
                        ' exists.
                        If chkRemarks.Checked = True Then
                            If dtRemarks.Rows.Count > 0 Then
                                Dim dr As DataRow() = dtRemarks.Select("AdmissionNo=" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                                If dr.Length > 0 Then

                                    Call setCellValues(shRCl, "C" & xRow, selTerm & xRow, True, False, 10, False, dr(0)("TrialRemarks"), True, rgbColor, False)

                                Else
                                    Call setCellValues(shRCl, "C" & xRow, selTerm & xRow, True, False, 10, False, "", True, rgbColor, False)
                                End If
                            Else
                                Call setCellValues(shRCl, "C" & xRow, selTerm & xRow, True, False, 10, False, "", True, rgbColor, False)
                            End If
                        Else
                            Call setCellValues(shRCl, "C" & xRow, selTerm & xRow, True, False, 10, False, "", True, rgbColor, False)
                        End If


                    End If

                    ' The "Result" section shows the promotional remarks returned for this
                    ' student's admission number, in the same spacer, heading and body layout as
                    ' remarks.
                    If chkPromotionalRemarks.Checked = True Then
                        Dim promotionalRemarks As String = getPromotionalRemarks(dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                        xRow += 1
                        shRCl.Rows(xRow).RowHeight = 2.25
                        xRow += 1
                        shRCl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "177, 160, 199"
                        Call setCellValues(shRCl, "D" & xRow, selTerm & xRow, True, True, 11, False, "Result", False, rgbColor, False)

                        xRow += 1

                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231,227,249"
                        End If
                        Call setCellValues(shRCl, "C" & xRow, selTerm & xRow, True, False, 10, False, promotionalRemarks, True, rgbColor, False)
                    End If

                    ' The signature section always appears. Its heading is followed by four more
                    ' rows before the label row, whether or not signature images are placed.
                    xRow += 1
                    shRCl.Rows(xRow).RowHeight = 2.25
                    xRow += 1
                    shRCl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                    rgbColor = "177, 160, 199"
                    Call setCellValues(shRCl, "D" & xRow, selTerm & xRow, True, True, 11, False, "Signature of", False, rgbColor, False)
                    ' Signature pictures are 100 by 30 points, anchored two rows below the
                    ' heading. The principal's picture goes at column K for 7 assessments, H for
                    ' 5, and N otherwise; the class teacher's picture is always at D. imgNo counts
                    ' students with signatures, not pictures.
                    If chkPrinciSignature.Checked Or chkClassTeacherSignature.Checked Then
                        xRow += 2
                        If chkPrinciSignature.Checked Then
                            If dtAssessments.Rows.Count = 7 Then
                                shRCl.Shapes.AddPicture(signaturePath, False, True, shRCl.Cells(xRow, 11).Left, shRCl.Cells(xRow, 10).Top, 100, 30)
                            ElseIf dtAssessments.Rows.Count = 5 Then
                                shRCl.Shapes.AddPicture(signaturePath, False, True, shRCl.Cells(xRow, 8).Left, shRCl.Cells(xRow, 7).Top, 100, 30)
                            Else
                                shRCl.Shapes.AddPicture(signaturePath, False, True, shRCl.Cells(xRow, 14).Left, shRCl.Cells(xRow, 13).Top, 100, 30)
                            End If

                        End If
                        If chkClassTeacherSignature.Checked Then
                            shRCl.Shapes.AddPicture(classTeacherSignaturePath, False, True, shRCl.Cells(xRow, 4).Left, shRCl.Cells(xRow, 4).Top, 100, 30)
                        End If
                        imgNo += 1
                        xRow += 2
                    Else
                        xRow += 4
                    End If

                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Label row: "Class Teacher" is centred in D, "Parent" goes in F for 5
                    ' assessments and G otherwise, and "Principal" goes in K, H, or M to O,
                    ' matching the picture positions above.
                    Call setCellValues(shRCl, "D" & xRow, "D" & xRow, True, True, 10, False, "Class Teacher", False, rgbColor, False)

                    shRCl.Range("D" & xRow & ":" & "D" & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                    If dtAssessments.Rows.Count = 5 Then
                        Call setCellValues(shRCl, "F" & xRow, "F" & xRow, True, True, 10, True, "Parent", False, rgbColor, False)
                    Else
                        Call setCellValues(shRCl, "G" & xRow, "G" & xRow, True, True, 10, True, "Parent", False, rgbColor, False)
                    End If
                    If newTabulation And chkGradeOnly.Checked Then
                        shRCl.Range("H" & xRow & ":" & "I" & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Else
                        shRCl.Range("H" & xRow & ":" & "I" & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                    If dtAssessments.Rows.Count = 7 Then
                        Call setCellValues(shRCl, "K" & xRow, "K" & xRow, True, True, 10, False, "Principal", False, rgbColor, False)
                    ElseIf dtAssessments.Rows.Count = 5 Then
                        Call setCellValues(shRCl, "H" & xRow, "H" & xRow, True, True, 10, False, "Principal", False, rgbColor, False)
                        shRCl.Range("h" & xRow & ":" & "h" & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Else
                        Call setCellValues(shRCl, "M" & xRow, "O" & xRow, True, True, 10, False, "Principal", False, rgbColor, False)
                    End If
                    shRCl.Range("N" & xRow & ":" & "O" & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    ' The row after the labels gets a light lavender band across the full width.
                    xRow += 1

                    shRCl.Range("C" & xRow & ":" & selTerm & xRow).Interior.Color = RGB(231, 227, 249)
                    xRow += 1


                    ' showDate is compared as the text "True", so only that exact value adds the
                    ' current date, merged across D and E.
                    If showDate = "True" Then
                        shRCl.Cells(xRow, 4).Value = "Date :"
                        With shRCl.Range("D" & xRow & ":" & "E" & xRow)
                            .Merge()
                            .Value = "Date :" & Date.Now.ToShortDateString
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        End With
                    End If
                    If dtAssessments.Rows.Count = 7 Then
                        Call setCellValues(shRCl, "K" & xRow, selTerm & xRow, True, False, 8, False, "Example Software", False, rgbColor, False)
                    ElseIf dtAssessments.Rows.Count = 5 Then
                        Call setCellValues(shRCl, "I" & xRow, selTerm & xRow, True, False, 8, False, "Example Software", False, rgbColor, False)
                    Else
                        Call setCellValues(shRCl, "M" & xRow, selTerm & xRow, True, False, 8, False, "Example Software", False, rgbColor, False)
                    End If
                    shRCl.Range("M" & xRow & ":" & selTerm & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    xRow += 1


                    ' A dark band row closes the card, followed by a short 9.75-point row that
                    ' becomes the bottom border strip.
                    shRCl.Range("C" & xRow & ":" & selTerm & xRow).Interior.Color = RGB(100, 76, 128)
                    xRow += 1
                    shRCl.Rows(xRow).RowHeight = "9.75"

                    ' The border is drawn by filling cells, not with lines: column A from xRowTop
                    ' down, the right strip column after selTerm, and the final row from A up to
                    ' that strip. The strip column follows the width arrays: N for 7 assessments,
                    ' L for 5, then S, T or R for the single-term, two-term and older layouts.
                    If chkShowBorder.Checked Then

                        shRCl.Range("A" & xRowTop & ":" & "A" & xRow).Interior.Color = RGB(204, 192, 218)
                        If dtAssessments.Rows.Count = 7 Then
                            shRCl.Range("N" & xRowTop & ":" & "N" & xRow).Interior.Color = RGB(204, 192, 218)
                            shRCl.Range("A" & xRow & ":" & "M" & xRow).Interior.Color = RGB(204, 192, 218)
                        ElseIf dtAssessments.Rows.Count = 5 Then
                            shRCl.Range("L" & xRowTop & ":" & "L" & xRow).Interior.Color = RGB(204, 192, 218)
                            shRCl.Range("A" & xRow & ":" & "K" & xRow).Interior.Color = RGB(204, 192, 218)
                        Else
                            If newTabulation Then
                                If confirmCourse9Or10 And showSingleTermFor9And10 Then

                                    If dtAssessments.Rows.Count = 7 Then
                                        shRCl.Range("N" & xRowTop & ":" & "N" & xRow).Interior.Color = RGB(204, 192, 218)
                                        shRCl.Range("A" & xRow & ":" & "M" & xRow).Interior.Color = RGB(204, 192, 218)
                                    ElseIf dtAssessments.Rows.Count = 5 Then
                                        shRCl.Range("L" & xRowTop & ":" & "L" & xRow).Interior.Color = RGB(204, 192, 218)
                                        shRCl.Range("A" & xRow & ":" & "K" & xRow).Interior.Color = RGB(204, 192, 218)
                                    Else
                                        shRCl.Range("S" & xRowTop & ":" & "S" & xRow).Interior.Color = RGB(204, 192, 218)
                                        shRCl.Range("A" & xRow & ":" & "R" & xRow).Interior.Color = RGB(204, 192, 218)
                                    End If
                                Else

                                    shRCl.Range("T" & xRowTop & ":" & "T" & xRow).Interior.Color = RGB(204, 192, 218)
                                    shRCl.Range("A" & xRow & ":" & "S" & xRow).Interior.Color = RGB(204, 192, 218)
                                End If
                            Else
                                shRCl.Range("R" & xRowTop & ":" & "R" & xRow).Interior.Color = RGB(204, 192, 218)
                                shRCl.Range("A" & xRow & ":" & "Q" & xRow).Interior.Color = RGB(204, 192, 218)
                            End If
                        End If
                    End If
                    ' The page break after the card makes the next student's first page start on a
                    ' new printed page in the shared preview workbook.
                    xRow += 1
                    shRCl.HPageBreaks.Add(Before:=shRCl.Range("A" & xRow))
                End If
                ' Print option 3 fills the graph tables from the data instead of writing the first
                ' page. Each subject yields one row in each term table.
                If cboPrint.SelectedValue = 3 Then
                    Dim term1Mark As String = ""
                    Dim term2Mark As String = ""
                    For subCnt As Integer = 0 To dtSubjects.Rows.Count - 1
                        ' If the student has an option row for the subject, graph statistics are
                        ' matched by CourseSubjectId and SubjectId; otherwise they are matched by
                        ' SubjectName.
                        Dim drSubject As DataRow() = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(subCnt)("CourseSubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                        Dim drGraphTerm1() As DataRow
                        Dim drGraphTerm2() As DataRow
                        If drSubject.Length > 0 Then
                            drGraphTerm1 = dtGraphValuesTerm1.Select("CourseSubjectId=" & strSQL(drSubject(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drSubject(0)("SubjectId")))
                            drGraphTerm2 = dtGraphValuesTerm2.Select("CourseSubjectId=" & strSQL(drSubject(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drSubject(0)("SubjectId")))
                        Else
                            drGraphTerm1 = dtGraphValuesTerm1.Select("SubjectName=" & strSQL(dtSubjects.Rows(subCnt)("SubjectName")))
                            drGraphTerm2 = dtGraphValuesTerm2.Select("SubjectName=" & strSQL(dtSubjects.Rows(subCnt)("SubjectName")))
                        End If
                        If dtAssessments.Rows.Count > 0 Then
                            ' A term mark is looked up only when dtAssessments has an assessment
                            ' for that term. Only marks flagged ConsiderPromotion='Y' count, and a
                            ' null or missing TermMarkInPer gives an empty mark instead of zero.
                            Dim FtAss() As DataRow = dtAssessments.Select("TermId=" & gcnstTerm1Id)


                            If Not IsNothing(FtAss) Then
                                If FtAss.Length > 0 Then
                                    Dim FtSt() As DataRow = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(subCnt)("SubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm1Id)
                                    If FtSt.Length > 0 Then
                                        If IsDBNull(FtSt(0)("TermMarkInPer")) Then
                                            term1Mark = ""
                                        Else
                                            term1Mark = ourRound(FtSt(0)("TermMarkInPer"))
                                        End If
                                    Else
                                        term1Mark = ""
                                    End If

                                End If
                            End If
                            Dim StAss() As DataRow = dtAssessments.Select("TermId=" & gcnstTerm2Id)
                            If Not IsNothing(StAss) Then
                                If StAss.Length > 0 Then
                                    Dim StSt() As DataRow = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(subCnt)("SubjectId") & " AND AdmissionNo=" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)

                                    If StSt.Length > 0 Then
                                        If IsDBNull(StSt(0)("TermMarkInPer")) Then
                                            term2Mark = ""
                                        Else
                                            term2Mark = ourRound(StSt(0)("TermMarkInPer"))
                                        End If

                                    Else
                                        term2Mark = ""
                                    End If

                                End If
                            End If
                        End If
                        ' A blank row is added to both tables together. Because both were cleared
                        ' for this student and grow by one row per subject, n and m are always
                        ' equal, so n indexes both tables.
                        dtGraphTerm1.Rows.Add()
                        dtGraphTerm2.Rows.Add()
                        Dim n As Integer = dtGraphTerm1.Rows.Count - 1
                        Dim m As Integer = dtGraphTerm2.Rows.Count - 1
                        ' Subject statistics fill MaxPer and AvgPer when found. Otherwise these
                        ' are left empty, and the short name comes from the option row or, failing
                        ' that, from the subject itself.
                        If drGraphTerm1.Length > 0 Then
                            dtGraphTerm1.Rows(n)("SubjectName") = drGraphTerm1(0)("ShortName")
                            dtGraphTerm1.Rows(n)("MaxPer") = drGraphTerm1(0)("MaxMark")
                            dtGraphTerm1.Rows(n)("AvgPer") = drGraphTerm1(0)("AvgMark")
                        Else
                            If drSubject.Length > 0 Then
                                dtGraphTerm1.Rows(n)("SubjectName") = drSubject(0)("ShortName")
                            Else
                                dtGraphTerm1.Rows(n)("SubjectName") = dtSubjects.Rows(subCnt)("ShortName")
                            End If

                            dtGraphTerm1.Rows(n)("MaxPer") = ""
                            dtGraphTerm1.Rows(n)("AvgPer") = ""
                        End If
                        dtGraphTerm1.Rows(n)("MarkInPer") = term1Mark
                        If drGraphTerm2.Length > 0 Then
                            dtGraphTerm2.Rows(n)("SubjectName") = drGraphTerm2(0)("ShortName")
                            dtGraphTerm2.Rows(n)("MaxPer") = drGraphTerm2(0)("MaxMark")
                            dtGraphTerm2.Rows(n)("AvgPer") = drGraphTerm2(0)("AvgMark")
                        Else
                            If drSubject.Length > 0 Then
                                dtGraphTerm2.Rows(n)("SubjectName") = drSubject(0)("ShortName")
                            Else
                                dtGraphTerm2.Rows(n)("SubjectName") = dtSubjects.Rows(subCnt)("ShortName")
                            End If
                            dtGraphTerm2.Rows(n)("MaxPer") = ""
                            dtGraphTerm2.Rows(n)("AvgPer") = ""
                        End If
                        dtGraphTerm2.Rows(n)("MarkInPer") = term2Mark
                    Next
                End If
                ' The second page is written only for print options 1 or 3, and only in
                ' double-page mode. xRowGraph1 marks its first row for the border fill.
                If cboPrint.SelectedValue = 1 Or cboPrint.SelectedValue = 3 Then
                    Dim xRowGraph1 As Integer = xRow + 1
                    If rdbDoublePage.Checked Then


                        xRow += 1
                        Call secondPageStudDetails(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"), dtStudentPersonalDetails.Rows(cnt)("Name"), dtStudentPersonalDetails.Rows(cnt)("AdmissionNoActual"), dtStudentPersonalDetails.Rows(cnt)("Class"), IIf(IsDBNull(dtStudentPersonalDetails.Rows(cnt)("ClassNo")), "", dtStudentPersonalDetails.Rows(cnt)("ClassNo")))
                        ' And binds tighter than Or here. Term 1 internal details appear for
                        ' non-9/10 courses, for 9/10 courses showing both terms, or for a
                        ' single-term 9/10 card with Term 1 selected. Example: a 9/10 course in
                        ' single-term mode with Term 2 selected fails both tests and skips them.
                        ' Both tests also require term 1 data and settings rows.
                        If (confirmCourse9Or10 And cboTerm.SelectedValue = gcnstTerm1Id) And showSingleTermFor9And10 Or (confirmCourse9Or10 = False) Then
                            If dtTerm1.Rows.Count > 0 Then
                                If dtFinalSettingDetTerm1.Rows.Count > 0 Then
                                    Call term1InternalDetails(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                                End If
                            End If
                        ElseIf showSingleTermFor9And10 = False And confirmCourse9Or10 Then
                            If dtTerm1.Rows.Count > 0 Then
                                If dtFinalSettingDetTerm1.Rows.Count > 0 Then
                                    Call term1InternalDetails(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                                End If
                            End If
                        End If

                        ' The term 1 graph follows the same term rule: in single-term 9/10 mode it
                        ' is drawn only for the selected term, otherwise always.
                        If chkGraph.Checked = True Then
                            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                                If cboTerm.SelectedValue = gcnstTerm1Id Then

                                    Call term1GraphSecondPage(shRCl, xws, xRow, xChartRowTerm1, xChartRowTerm2)
                                End If
                            Else

                                Call term1GraphSecondPage(shRCl, xws, xRow, xChartRowTerm1, xChartRowTerm2)
                            End If
                        End If

                        ' Term 2 internal details and graph mirror the term 1 rules, with
                        ' gcnstTerm2Id in place of gcnstTerm1Id.
                        If (confirmCourse9Or10 And cboTerm.SelectedValue = gcnstTerm2Id) And showSingleTermFor9And10 Or (confirmCourse9Or10 = False) Then
                            If dtTerm2.Rows.Count > 0 Then
                                If dtFinalSettingDetTerm2.Rows.Count > 0 Then
                                    Call term2InternalDetails(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                                End If
                            End If
                        ElseIf showSingleTermFor9And10 = False And confirmCourse9Or10 Then
                            If dtTerm2.Rows.Count > 0 Then
                                If dtFinalSettingDetTerm2.Rows.Count > 0 Then
                                    Call term2InternalDetails(shRCl, xRow, dtStudentPersonalDetails.Rows(cnt)("AdmissionNo"))
                                End If
                            End If
                        End If
                        If chkGraph.Checked = True Then
                            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                                If cboTerm.SelectedValue = gcnstTerm2Id Then
                                    Call term2GraphSecondPage(shRCl, xws, xRow, xChartRowTerm1, xChartRowTerm2)
                                End If
                            Else
                                Call term2GraphSecondPage(shRCl, xws, xRow, xChartRowTerm1, xChartRowTerm2)
                            End If
                        End If

                        ' The second page closes with a fill row, the credit text in M to selTerm,
                        ' a dark band and a short border row, like the first page.
                        xRow += 1
                        If chkShowFillColor.Checked Then
                            shRCl.Range("C" & xRow & ":" & selTerm & xRow).Interior.Color = RGB(231, 227, 249)
                        Else

                            shRCl.Range("C" & xRow & ":" & selTerm & xRow).Interior.Color = RGB(255, 255, 255)
                        End If
                        xRow += 1


                        rgbColor = "255,255,255"
                        Call setCellValues(shRCl, "M" & xRow, selTerm & xRow, True, False, 9, False, "Example Software", False, rgbColor, False)
                        shRCl.Range("M" & xRow & ":" & selTerm & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        xRow += 1


                        shRCl.Range("C" & xRow & ":" & selTerm & xRow).Interior.Color = RGB(100, 76, 128)
                        xRow += 1
                        shRCl.Rows(xRow).RowHeight = "9.75"
                        ' The second page's right strip depends only on the tabulation (S, T or
                        ' R), without the 7/5-assessment cases of the first page.
                        If chkShowBorder.Checked Then
                            shRCl.Range("A" & xRowGraph1 & ":" & "A" & xRow).Interior.Color = RGB(204, 192, 218)
                            If newTabulation Then
                                If confirmCourse9Or10 And showSingleTermFor9And10 Then
                                    shRCl.Range("S" & xRowGraph1 & ":" & "S" & xRow).Interior.Color = RGB(204, 192, 218)
                                    shRCl.Range("A" & xRow & ":" & "R" & xRow).Interior.Color = RGB(204, 192, 218)

                                Else

                                    shRCl.Range("T" & xRowGraph1 & ":" & "T" & xRow).Interior.Color = RGB(204, 192, 218)
                                    shRCl.Range("A" & xRow & ":" & "S" & xRow).Interior.Color = RGB(204, 192, 218)
                                End If
                            Else
                                shRCl.Range("R" & xRowGraph1 & ":" & "R" & xRow).Interior.Color = RGB(204, 192, 218)
                                shRCl.Range("A" & xRow & ":" & "Q" & xRow).Interior.Color = RGB(204, 192, 218)
                            End If
                        End If

                        ' A page break after the second page keeps the next student's card on a
                        ' fresh page.
                        xRow += 1
                        shRCl.HPageBreaks.Add(Before:=shRCl.Range("A" & xRow))
                    End If
                End If

                ' Upload mode finishes each student on their own: A4 setup, workbook saved,
                ' reopened, exported to PDF, Excel released, and the file uploaded.
                If str = "U" Then

                    With shRCl.PageSetup
                        .RightMargin = 0
                        .LeftMargin = 0
                        .TopMargin = 0.5
                        .BottomMargin = 0.5
                        .CenterHorizontally = True
                        .CenterVertically = True
                        .PaperSize = Excel.XlPaperSize.xlPaperA4

                        .PrintGridlines = False
                        ' Print zoom comes from the trackbar value, so the PDF scale follows the
                        ' form's setting.
                        .Zoom = trackBar.Value
                    End With
                    'active Excel
                    shRCl.Cells(1, 1).Select()
                    Dim sheetNames As New List(Of String)

                    ' Only the first sheet is hidden (Exit For), which is xws given the insertion
                    ' order at creation. This keeps that sheet's contents out of the exported PDF.
                    For Each xSht As Object In appXL.Sheets
                        wbXl.Worksheets(xSht.Name).Visible = False
                        Exit For
                    Next

                    Dim exportFormat As Excel.XlFixedFormatType = Excel.XlFixedFormatType.xlTypePDF
                    '.xlTypePDF or .xlTypeXPS
                    Dim exportQuality As Excel.XlFixedFormatQuality = Excel.XlFixedFormatQuality.xlQualityStandard
                    '.xlQualityOnScreen or .xlQualityStandard
                    Dim openAfterPublish As Boolean = False
                    Dim includeDocProps As Boolean = True
                    Dim ignorePrintAreas As Boolean = True
                    Dim va As Object = Type.Missing
                    Dim vb As Object = Type.Missing


                    ' Any temp workbook with the same admission number is deleted first so SaveAs
                    ' does not meet an existing file. The PDF gets the same treatment before
                    ' export.
                    If Dir(savePath & "\Temp_" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & ".xls", FileAttribute.Normal) <> "" Then
                        Kill(savePath & "\Temp_" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & ".xls")
                    End If
                    shRCl.SaveAs(savePath & "\Temp_" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & ".xls")

                    ' The PDF is exported from the reopened saved file, with print areas ignored
                    ' so the whole used sheet is published.
                    wbXl = appXL.Workbooks.Open(savePath & "\Temp_" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & ".xls", False, False)
                    If Dir(uploadPath & "\Finalreportcard_" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & ".pdf", FileAttribute.Normal) <> "" Then
                        Kill(uploadPath & "\Finalreportcard_" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & ".pdf")
                    End If
                    wbXl.ExportAsFixedFormat(exportFormat, uploadPath & "\Finalreportcard_" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & ".pdf", exportQuality, includeDocProps, ignorePrintAreas, va, vb, openAfterPublish)
                    ' Excel is released before the upload, so the PDF is already closed when it is
                    ' sent.
                    Call clearExcelObjects(appXL, wbXl, shRCl, xws, xMissing, Nothing)
                    uploadStatus = 0

                    ' The PDF goes to Amazon S3 under the category "Final Report Card", with a key
                    ' made from the admission number and "_Finalreportcard". uploadStatus keeps
                    ' only the latest student's result.
                    uploadStatus = clsAmazonS3.uploadFilestoAmazonS3("Final Report Card", uploadPath & "\Finalreportcard_" & dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & ".pdf", dtStudentPersonalDetails.Rows(cnt)("AdmissionNo") & "_Finalreportcard")

                End If
                pgbTermRC.Value = 100
                lblProgressPercentage.Text = "100 % of " & dtStudentPersonalDetails.Rows(cnt)("Name")
                ' The count is 1-based and counts the loop position, so skipped students still
                ' advance the number shown.
                lblStudCount.Text = (cnt + 1) & " Student Completed among " & dtStudentPersonalDetails.Rows.Count & " Students"

            End If
            ' DoEvents runs once per student, including skipped ones, so the labels and progress
            ' bar repaint during the long loop.
            Application.DoEvents()
        Next
        If str = "U" Then

        Else


            ' Outside upload mode every student's card sits in one sheet. Page setup and the save,
            ' print or preview step run once after the loop, followed by releasing the Excel
            ' objects.
            Call pageSetUpSection(shRCl)
            Call xlSave(appXL, wbXl, shRCl, toPrint, "Print Preview", False)

            Call clearExcelObjects(appXL, wbXl, shRCl, xws, xMissing, Nothing)

        End If

    End Sub


End Class
