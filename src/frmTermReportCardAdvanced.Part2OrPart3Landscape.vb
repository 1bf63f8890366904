' Writes one student's Part 2 (co-scholastic) and Part 3 (discipline) sections into an Excel
' report-card worksheet, then adds grade descriptions, an optional performance chart, remarks and
' a result line. The function moves down the sheet with xRow and fills rows from the form's
' DataTables, filtered by trial, subject, tool and admission number. It returns the row where it
' stopped so the caller can carry on from there. Chart data is written to a second worksheet,
' shXL2, starting at the form-level xChartRow, and the chart itself is placed on the report sheet.
' Check boxes on the form control the layout, and the form fields rgbColor, termEndCol,
' part2endingRow, imgNo and xChartRow are written as it goes.
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlDatabase
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports RALLEREL.mdlDesign
Imports RALLEREL.mdlResources
Imports System.Drawing.Printing
Imports Microsoft.Reporting.WinForms.ReportParameter
Imports Microsoft.Reporting.WinForms
Imports RALLEREL.mdlDocumentExport
Imports RALLEREL.mdlExcel
Imports System.Windows

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' shXl receives the visible layout and shXL2 the chart data. xRow is the caller's last row,
    ''' and admNo filters every mark lookup. strInnerBorder is the letter of the rightmost column
    ''' used for fills, borders and text ranges. The returned row is where the next section should
    ''' build from.
    ''' </summary>
    Private Function part2OrPart3LandSacpe(shXl As Microsoft.Office.Interop.Excel.Worksheet, xRow As Integer, admNo As String, strInnerBorder As String, shXL2 As Excel.Worksheet) As Integer
        Dim k As Integer
        Dim part2HeaderRow As Integer
        Dim dRowsAll() As DataRow
        Dim dRowsAllTools() As DataRow
        Dim boolShowTool As Boolean = False
        Dim strGradeDesc As String = "Grade"
        ' The co-scholastic term selection is held in the combo box Tag as comma-separated ids,
        ' and the grade column header names the term. The three checks run in order, so the last
        ' match wins: a Tag with both the Term1 and Term3 ids gives "Term3". With no match the
        ' header stays "Grade".
        Dim arrCSTerm() As String = Split(cbocoScholasticTerm.Tag, ",")
        If arrCSTerm.Contains(gcnstTerm1Id) Then strGradeDesc = "Term1"
        If arrCSTerm.Contains(gcnstTerm2Id) Then strGradeDesc = "Term2"
        If arrCSTerm.Contains(gcnstTerm3Id) Then strGradeDesc = "Term3"

        strGradeDesc = strGradeDesc
        ' Moves to a fresh row below the caller's last row, and this row becomes the Part 2 header
        ' row.
        xRow = xRow + 1
        If dtPart2Subjects.Rows.Count > 0 Then
            ' Column C gets an orange fill as a marker beside the section title. rgbColor is a
            ' form field shared by the whole class, so each block sets it before calling
            ' setCellValues.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor, False)
        End If
        shXl.Rows(xRow).RowHeight = "15.75"
        ' The D:P band is filled and the grade column header is written even when there are no
        ' Part 2 subjects, so Part 3 can take this same row as its header.
        shXl.Range("D" & xRow, "P" & xRow).Interior.Color = RGB(177, 160, 199)
            setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, strGradeDesc, False, rgbColor, False)
        ' Column 7 (G) is the last grade column. The grade description layout further down uses
        ' termEndCol to measure the free width between it and innerBorder.
        termEndCol = 7
        ' part2HeaderRow anchors the Part 2 stripe range. When tools are hidden, it also anchors
        ' the grade description block drawn beside the tables.
        part2HeaderRow = xRow
        Dim dRowsTools() As DataRow
        If dtPart2Subjects.Rows.Count > 0 Then
            For k = 0 To dtPart2Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If


                ' A subject's tool rows are shown only when the tools check box is on and the
                ' first tool row matched for this TrialId and SubjectId has ShowToolInReportCard =
                ' "Y". That one flag decides for all of the subject's tools, and dRowsTools is
                ' reused below to list them.
                If chkShowTools.Checked Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        dRowsTools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & "And SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId"))
                        If dRowsTools.Length > 0 Then
                            If dRowsTools(0)("ShowToolInReportCard") = "Y" Then
                                boolShowTool = True
                            Else
                                boolShowTool = False
                            End If
                        Else
                            boolShowTool = False
                        End If
                    Else
                        boolShowTool = False
                    End If
                Else
                    boolShowTool = False
                End If

                ' The subject grade comes from the first trial mark row that matches this TrialId
                ' and the student's admission number. With no match, the grade cell is left blank.
                dRowsAll = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo)
                xRow = xRow + 1
                Dim longSubjectName As Integer = dtPart2Subjects.Rows(k)("SubjectName").Length
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                shXl.Rows(xRow).RowHeight = "14.25"
                ' The subject name goes in C:F on its own 14.25-point row, and its grade goes in
                ' column G.
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart2Subjects.Rows(k)("SubjectName"), False, rgbColor, False)
                If dRowsAll.Length > 0 Then
                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, dRowsAll(0)("OverAllGrade"), False, rgbColor, False)
                Else
                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor, False)
                End If
                Dim dRowsAllToolMarks() As DataRow
                ' Each tool becomes an extra row under its subject, with its name indented by
                ' three spaces. Its grade is looked up by ToolId, admission number and SubjectId.
                If boolShowTool = True Then
                    For m = 0 To dRowsTools.Length - 1
                        dRowsAllToolMarks = dtPart2ToolMarks.Select("ToolId=" & dRowsTools(m)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId"))
                        xRow = xRow + 1
                        ' Tool rows get a lighter lavender fill when fill colour is on. The stripe
                        ' pass further down repaints every row of the section by row parity
                        ' anyway.
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"
                        End If

                        Dim lngToolName As Integer = dRowsTools(m)("ToolName").Length
                        shXl.Rows(xRow).RowHeight = "14.25"
                    ' Wrapping is turned off so a long tool name stays on one line instead of
                    ' growing the row.
                    shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = False

                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & dRowsTools(m)("ToolName"), False, rgbColor, False)

                        ' A missing tool mark row and a null ToolGrade both leave the grade cell
                        ' empty.
                        If dRowsAllToolMarks.Length > 0 Then
                            If IsDBNull(dRowsAllToolMarks(0)("ToolGrade")) Then
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, dRowsAllToolMarks(0)("ToolGrade"), False, rgbColor, False)
                            End If

                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                        End If


                    Next
                End If
            Next
        End If

        ' part2EndRow is the last row written for Part 2, which is the header row itself when
        ' there are no Part 2 subjects. The form field part2endingRow is set to the row after it.
        Dim part2EndRow As Integer
        part2EndRow = xRow
        part2endingRow = xRow + 1
        Dim boolShowTools As Boolean = False
        ' With Part 2 subjects, the Part 3 header goes on the next row. Without them, xRow stays
        ' on the Part 2 header row, so Part 3 takes that row over and writes its own grade label
        ' in G.
        If dtPart2Subjects.Rows.Count <> 0 Then
            xRow = xRow + 1
        End If


        ' When tools are shown, the Part 3 title spans D:F. When tools are hidden and Part 2
        ' exists, the title spans D:G with no grade label. When Part 2 is empty, the grade label
        ' is added in G in either mode.
        If dtPart3Subjects.Rows.Count > 0 Then
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            If chkShowTools.Checked = True Then
                setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                If dtPart2Subjects.Rows.Count = 0 Then setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, strGradeDesc, False, rgbColor, False)
            Else
                If dtPart2Subjects.Rows.Count = 0 Then
                    setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, strGradeDesc, False, rgbColor, False)
                Else
                    setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                End If
            End If
        End If

        Dim strOverAllDisc As String
        ' k is the row just before Part 3's first data row, and the stripe loop below starts at k
        ' + 1. With no Part 3 subjects, k = xRow + 1 makes that loop run from xRow + 2 to xRow, so
        ' it does nothing.
        If dtPart3Subjects.Rows.Count > 0 Then
            k = xRow
        Else
            k = xRow + 1
        End If
        If dtPart3Subjects.Rows.Count > 0 Then
            For x = 0 To dtPart3Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If

                ' As in Part 2, tools show only when the first tool row is flagged "Y". Here the
                ' tool lookup filters by TrialId alone.
                If chkShowTools.Checked = True Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        dRowsTools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(x)("TrialId"))
                        If dRowsTools.Length > 0 Then
                            If dRowsTools(0)("ShowToolInReportCard") = "Y" Then
                                boolShowTools = True
                            Else
                                boolShowTools = False
                            End If
                        Else
                            boolShowTools = False
                        End If
                    Else
                        boolShowTools = False
                    End If
                Else
                    boolShowTools = False
                End If

                ' Without tools, a discipline subject takes one row. A null OverAllGrade or a
                ' missing mark row leaves its grade blank.
                If boolShowTools = False Then
                    dRowsAll = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(x)("TrialId") & " And AdmissionNo=" & admNo)

                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart3Subjects.Rows(x)("SubjectName"), False, rgbColor, False)
                    If dRowsAll.Length > 0 Then
                        If IsDBNull(dRowsAll(0)("OverAllGrade")) = True Then
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor, False)
                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, dRowsAll(0)("OverAllGrade"), False, rgbColor, False)
                        End If

                    Else
                        setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If

                Else
                    ' The Overall Discipline grade starts empty. If dtPart3ToolMarks has no row at
                    ' all, for any student, in the selected co-scholastic terms, the grade is
                    ' taken from this subject's trial mark row instead.
                    strOverAllDisc = ""
                    If dtPart3ToolMarks.Select("TermId IN (" & cbocoScholasticTerm.Tag & ")").Length = 0 Then
                        dRowsAll = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(x)("TrialId") & " And AdmissionNo=" & admNo)
                        If dRowsAll.Length > 0 Then
                            strOverAllDisc = IIf(IsDBNull(dRowsAll(0)("OverAllGrade")) = True, "", dRowsAll(0)("OverAllGrade"))
                        End If

                    End If
                    ' Each tool gets an indented row, and its mark is matched by ToolId and
                    ' admission number only.
                    For y = 0 To dRowsTools.Length - 1
                        dRowsAllTools = dtPart3ToolMarks.Select("ToolId=" & dRowsTools(y)("ToolId") & " And AdmissionNo=" & admNo)

                        xRow = xRow + 1
                        Dim lngToolName As Integer = dRowsTools(y)("ToolName").Length
                        shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = False
                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & dRowsTools(y)("ToolName"), False, rgbColor, False)
                        If dRowsAllTools.Length > 0 Then
                            If IsDBNull(dRowsAllTools(0)("ToolGrade")) = True Then
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, dRowsAllTools(0)("ToolGrade"), False, rgbColor, False)

                            End If
                            ' Each tool mark row found overwrites strOverAllDisc. The summary row
                            ' therefore shows the OverAllGrade carried by the last tool that had a
                            ' mark row.
                            strOverAllDisc = dRowsAllTools(0)("OverAllGrade")

                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 11, True, "", False, rgbColor, False)
                        End If

                    Next
                    ' After the tool rows, a summary row labelled Overall Discipline shows the
                    ' grade collected above.
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, strOverAllDisc, False, rgbColor, False)

                End If

            Next
            ' One more row is added after Part 3. As a result, part3EndRow lies one past the last
            ' discipline row, and the stripe pass also fills that row.
            xRow = xRow + 1
        End If

        Dim part3EndRow As Integer
        part3EndRow = xRow
        Dim i As Integer
        ' Stripes follow absolute row parity: even rows are lavender and odd rows white, from
        ' column C to strInnerBorder, and only with fill colour on. For a header on row 20 and
        ' Part 2 ending on row 24, rows 21 and 23 are white and rows 22 and 24 lavender.
        For i = part2HeaderRow + 1 To part2EndRow
            If i Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(255, 255, 255)

                End If
            End If
        Next

        ' Part 3 is striped the same way, from the row after its header through part3EndRow.
        For i = k + 1 To part3EndRow
            If i Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(255, 255, 255)

                End If
            End If
        Next


        If chkShowTools.Checked = True Then

            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)

            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor, False)

            setCellValues(shXl, "I" & xRow, strInnerBorder & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor, False)

            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            Dim pointerGradeDes As Integer = xRow
            ' The scholastic description spans rows pointerGradeDes to pointerGradeDes + 2 and is
            ' wrapped so the text flows over all three rows.
            setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
            shXl.Range("C" & xRow, "H" & xRow + 2).WrapText = True
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            If chkCoSchoRemarks.Checked = False Then
                setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)

            Else
                ' When co-scholastic remarks are added, the middle row of the block is made
                ' taller. Each loop pass overwrites the height, so only the last pass counts:
                ' remarks of 80 characters run z from 1 to 40, giving 15 + 40 × 0.5 = 35 points.
                ' The grade text length is used only when the remarks are shorter than 35
                ' characters.
                If gradeRemarks_Co_Scholastic.Length = 35 Then
                    shXl.Rows(pointerGradeDes + 1).RowHeight = "35"
                ElseIf gradeRemarks_Co_Scholastic.Length > 35 Then
                    For z As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                        shXl.Rows(pointerGradeDes + 1).RowHeight = 15 + (z * 0.5)
                    Next
                ElseIf gradeValue_Co_Scholastic.Length > 35 Then
                    For z As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                        shXl.Rows(pointerGradeDes + 1).RowHeight = 15 + (z * 0.5)
                    Next
                End If
                ' The grade values and the remarks are joined with a carriage return and line
                ' feed, so they sit on separate lines of the same range.
                setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic & Chr(13) + Chr(10) & gradeRemarks_Co_Scholastic, True, rgbColor, False)
            End If

            ' xRow ends on the last row of the description block. xlDrawLines then gets the
            ' block's three rows and the grey colour string.
            xRow = xRow + 2
            rgbColor = "166,166,166"
            xlDrawLines(shXl, pointerGradeDes, pointerGradeDes + 2, 9, innerBorder, 1, False, False, False, True, False, False, False, 2, rgbColor)
        Else
            ' With tools hidden, the grade descriptions sit to the right of the Part 2 and Part 3
            ' rows. They run from column H to strInnerBorder, starting on the Part 2 header row.
            i = part2HeaderRow
            rgbColor = "177,160,199"
            Dim lineCountLeft As Integer = 0
            Dim modePref As Integer = 0
            Dim rowHeightGrade As Integer = 0
            ' xRow - 1 - i counts the rows available below the header. For a header on row 20 and
            ' xRow 22 the count is 1, so both descriptions share one row. A count of 2 gives each
            ' description its own row. More than 2 sets modePref to 1, so the scholastic text
            ' takes two rows. A count of 0 or less leaves lineCountLeft at 0, which takes the
            ' lineCountLeft <> 1 path.
            If xRow - 1 - i = 1 Then
                lineCountLeft = 1
                modePref = 0
            ElseIf xRow - 1 - i = 2 Then
                lineCountLeft = 2
                modePref = 0
            ElseIf xRow - 1 - i > 2 Then
                lineCountLeft = 3
                modePref = 1
            End If
            setCellValues(shXl, "H" & i, strInnerBorder & i, True, True, 10, True, "Grade Description", True, rgbColor, False)

            i = i + 1


            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "255,255,255"
            End If
            ' In mark-only mode, just the co-scholastic description is written, filling every row
            ' from below the header to xRow - 1.
            If chkShowMarkOnly.Checked = True Then
                If chkCoSchoRemarks.Checked = False Then
                    setCellValues(shXl, "H" & i, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)

                Else
                    ' The width test allows about 7 characters per column between termEndCol and
                    ' innerBorder: with innerBorder 16 the limit is (16 - 7) × 7 = 63. Text of 70
                    ' characters runs the loop to z = 35, leaving 15 + 17.5 = 32.5 points on row
                    ' i.
                    If gradeRemarks_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then

                        For z As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                            shXl.Rows(i).RowHeight = 15 + (z * 0.5)
                        Next
                    ElseIf gradeValue_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                        For z As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                            shXl.Rows(i).RowHeight = 15 + (z * 0.5)
                        Next
                    End If
                    setCellValues(shXl, "H" & i, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic & Chr(13) + Chr(10) & gradeRemarks_Co_Scholastic, True, rgbColor, False)
                End If
                rgbColor = "166,166,166"
                ' All edge and inside borders of the block are cleared. Then only the left and
                ' right edges are redrawn in grey, so the text reads as one framed panel.
                With shXl.Range("H" & i, strInnerBorder & xRow - 1)
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Forms.BorderStyle.None


                    .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Forms.BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Drawing.Color.FromArgb(166, 166, 166))
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Forms.BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Drawing.Color.FromArgb(166, 166, 166))
                End With
                i = i + 1
                ' The top edge of the range that starts one row lower is cleared, so no line
                ' splits the panel.
                shXl.Range("H" & i, strInnerBorder & xRow).Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                i = i + 3
            ElseIf lineCountLeft <> 1 Then
                If modePref = 0 Then

                    ' When the scholastic text is longer than 92 characters, the height comes from
                    ' the co-scholastic text's length: 40 characters end the loop at z = 20,
                    ' giving 18 + 10 = 28 points. rowHeightGrade is an Integer, so half-point
                    ' results are rounded. With fewer than 2 characters the loop does not run and
                    ' the height set is 0.
                    If gradeValue_Scholastic.Length > 92 Then
                        For z As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                            rowHeightGrade = 18 + (z * 0.5)
                        Next
                        shXl.Rows(i).RowHeight = rowHeightGrade
                    Else
                        shXl.Rows(i).RowHeight = 14.25
                    End If

                Else
                    shXl.Rows(i).RowHeight = 14.25
                End If

                ' The scholastic text takes row i, or rows i and i + 1 when modePref is 1. A
                ' bottom line and a grey right edge separate it from the co-scholastic text below.
                setCellValues(shXl, "H" & i, strInnerBorder & i + modePref, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
                rgbColor = "166,166,166"
                With shXl.Range("H" & i, strInnerBorder & i + modePref)
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Forms.BorderStyle.None


                    .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Forms.BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Drawing.Color.FromArgb(166, 166, 166))
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Forms.BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Drawing.Color.FromArgb(166, 166, 166))
                End With

                ' This clears the bottom edge of the H:O range over rows i to i + 2. Column O is
                ' fixed here rather than taken from strInnerBorder.
                shXl.Range("H" & i, "O" & i + 2).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                ' The co-scholastic text starts on the row after the scholastic block and runs to
                ' xRow - 1. For a header on row 20, xRow 25 and modePref 1, the scholastic text
                ' fills rows 21–22 and the co-scholastic text rows 23–24.
                i = i + modePref + 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkCoSchoRemarks.Checked = False Then
                    setCellValues(shXl, "H" & i, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)

                Else
                    If gradeRemarks_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                        For z As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                            shXl.Rows(i).RowHeight = 15 + (z * 0.5)
                        Next
                    ElseIf gradeValue_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                        For z As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                            shXl.Rows(i).RowHeight = 15 + (z * 0.5)
                        Next
                    End If
                    setCellValues(shXl, "H" & i, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic & Chr(13) + Chr(10) & gradeRemarks_Co_Scholastic, True, rgbColor, False)
                End If
                rgbColor = "166,166,166"
                rgbColor = "166,166,166"
                ' The co-scholastic frame starts at the column after termEndCol. It is cleared,
                ' then given grey left and right edges.
                With shXl.Range(getExcelColumnChar(termEndCol + 1) & i, strInnerBorder & xRow - 1)
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Forms.BorderStyle.None


                    .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Forms.BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Drawing.Color.FromArgb(166, 166, 166))
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Forms.BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Drawing.Color.FromArgb(166, 166, 166))
                End With
            ElseIf lineCountLeft = 1 Then
                ' With only one row beside the header, the scholastic and co-scholastic texts,
                ' plus remarks if chosen, are joined into one cell with line breaks. A line break
                ' is always appended, so the height check always passes. A combined length of 60
                ' runs z to 30, giving 30 + 15 = 45 points, or 50 points from the remarks base of
                ' 35.
                Dim strgrade As String = ""
                strgrade = gradeValue_Scholastic
                If chkCoSchoRemarks.Checked = False Then
                    strgrade = strgrade & Chr(13) + Chr(10) & gradeValue_Co_Scholastic
                    If strgrade <> "" And strgrade.Contains(Chr(13) + Chr(10)) = True Then
                        For z As Double = 1 To strgrade.Length / 2
                            shXl.Rows(i).RowHeight = 30 + (z * 0.5)
                        Next
                    End If
                ElseIf chkCoSchoRemarks.Checked = True Then
                    strgrade = strgrade & Chr(13) + Chr(10) & gradeValue_Co_Scholastic & Chr(13) + Chr(10) & gradeRemarks_Co_Scholastic

                    If strgrade <> "" And strgrade.Contains(Chr(13) + Chr(10)) = True Then
                        For z As Double = 1 To strgrade.Length / 2
                            shXl.Rows(i).RowHeight = 35 + (z * 0.5)
                        Next
                    End If
                End If

                setCellValues(shXl, "H" & i, strInnerBorder & i + modePref, True, False, 10, False, strgrade, True, rgbColor, False)
                rgbColor = "166,166,166"
                With shXl.Range("H" & i, strInnerBorder & i + modePref)
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Forms.BorderStyle.None

                    .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Forms.BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Forms.BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Drawing.Color.FromArgb(166, 166, 166))
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Forms.BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Drawing.Color.FromArgb(166, 166, 166))

                End With
                i = i + modePref + 1


            End If
        End If
        Dim termWiseLoop As Integer
        Dim nowRow As Integer

        '''''''''''''''''''''''Graph Generation
        If chkShowTools.Checked = False Then
            ' The graph is drawn only when tools are hidden. termWiseLoop is 8 when innerBorder -
            ' 4 is 15 or more, and 6 otherwise. The header runs from D to column innerBorder -
            ' termWiseLoop, leaving room on the right for the Remarks panel.
            If chkGraph.Checked = True Then
                If (innerBorder - 4) >= 15 Then
                    termWiseLoop = 8
                ElseIf innerBorder - 4 <= 12 Or (innerBorder - 4 < 15) Then
                    termWiseLoop = 6
                End If
                shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                setCellValues(shXl, "D" & xRow, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, True, True, 11, False, "Performance Graph", False, rgbColor, False)
                ' nowRow remembers the graph header row so the Remarks header can go on the same
                ' row. It keeps its default of 0 when this branch does not run.
                nowRow = xRow
                xRow = xRow + 1
                ' The row below the header is sized to the placeholder height entered in
                ' centimetres, and the chart is later anchored to the top of this row.
                shXl.Rows(xRow).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))
                Dim dtGraphMerge As New DataTable
                ' Graph rows are gathered term by term, in the order the ids appear in
                ' cboTermGraph.Tag. The first non-empty term's rows are copied to create the table
                ' and its columns, and later terms are imported into it. Ids that match none of
                ' the three term constants are skipped.
                Dim strGraphTerms() As String = Split(cboTermGraph.Tag, ",")
                For Each strTerm In strGraphTerms
                    If CDbl(strTerm) = gcnstTerm1Id Then
                        Dim dRowTerm1() As DataRow = dtGraph.Select("TermId=" & gcnstTerm1Id)
                        If dRowTerm1.Length > 0 Then
                            If dtGraphMerge.Columns.Count = 0 Then
                                dtGraphMerge = dRowTerm1.CopyToDataTable
                            Else
                                For Each row In dRowTerm1
                                    dtGraphMerge.ImportRow(row)
                                Next
                            End If

                        End If
                    ElseIf CDbl(strTerm) = gcnstTerm2Id Then


                        Dim dRowTerm2() As DataRow = dtGraph.Select("TermId=" & gcnstTerm2Id)
                        If dRowTerm2.Length > 0 Then
                            If dtGraphMerge.Columns.Count = 0 Then
                                dtGraphMerge = dRowTerm2.CopyToDataTable
                            Else
                                For Each row In dRowTerm2
                                    dtGraphMerge.ImportRow(row)
                                Next
                            End If

                        End If
                    ElseIf CDbl(strTerm) = gcnstTerm3Id Then


                        Dim dRowTerm3() As DataRow = dtGraph.Select("TermId=" & gcnstTerm3Id)
                        If dRowTerm3.Length > 0 Then
                            If dtGraphMerge.Columns.Count = 0 Then
                                dtGraphMerge = dRowTerm3.CopyToDataTable
                            Else
                                For Each row In dRowTerm3
                                    dtGraphMerge.ImportRow(row)
                                Next
                            End If

                        End If
                    End If
                Next
                ' imgNo is a form-level counter that is increased once per chart.
                imgNo += 1
                Dim xChartStart As Long
                Dim xChartEnd As Long
                ' Chart data is written to shXL2 starting at the form-level xChartRow, so each
                ' student's block lies below the previous one. Each block has a header row with
                ' the three series names in B to D, then one row per subject.
                xChartStart = xChartRow
                shXL2.Cells(xChartRow, 2).Value = "Class Avg. %"
                shXL2.Cells(xChartRow, 3).Value = "Class Top %"
                shXL2.Cells(xChartRow, 4).Value = "Student %"
                Dim chartObj As Excel.ChartObject, xlChart As Excel.Chart
                For y = 0 To dtGraphMerge.Rows.Count - 1

                    xChartRow += 1
                    shXL2.Cells(xChartRow, 1).Value = dtGraphMerge.Rows(y)("SubjectName")
                    shXL2.Cells(xChartRow, 2).Value = dtGraphMerge.Rows(y)("AvgPer")
                    shXL2.Cells(xChartRow, 3).Value = dtGraphMerge.Rows(y)("MaxPer")
                    shXL2.Cells(xChartRow, 4).Value = dtGraphMerge.Rows(y)("MarkInPer")

                Next
                ' Short data sets are padded with blank rows. With 3 subjects, y runs from 2 to 4
                ' and adds 3 blanks, for 6 rows in all. An empty table gets 6 blank rows, and 5 or
                ' more subjects get none.
                If (dtGraphMerge.Rows.Count - 1) < 4 Then
                    For y = dtGraphMerge.Rows.Count - 1 To 4
                        xChartRow += 1
                        shXL2.Cells(xChartRow, 1).Value = ""
                        shXL2.Cells(xChartRow, 2).Value = ""
                        shXL2.Cells(xChartRow, 3).Value = ""
                        shXL2.Cells(xChartRow, 4).Value = ""
                    Next
                End If

                ' xChartEnd closes the source range, and xChartRow moves to the next free row for
                ' the next call.
                xChartEnd = xChartRow
                xChartRow += 1
                ' Unless the user has typed a width, the width is the column count
                ' innerBorder - termWiseLoop, read as centimetres.
                If txtGraphWidth.Modified = False Then
                    txtGraphWidth.Text = CStr(innerBorder - termWiseLoop)
                End If
                ' Left, width and height are read from text boxes in centimetres and converted to
                ' points. The top is the top of column C on the enlarged graph row.
                chartObj = shXl.ChartObjects.Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), shXl.Cells(xRow, 3).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                xlChart = chartObj.Chart
                With shXL2
                    ' Column A supplies the category labels and columns B to D the three series,
                    ' with the header row included in the range.
                    xlChart.SetSourceData(shXL2.Range("A" & xChartStart, "D" & xChartEnd))

                End With
                xlChart.ChartType = Excel.XlChartType.xlColumnClustered
                ' The value axis is fixed at 0 to 100 because all three series are percentages.
                With chartObj.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                    .MinimumScale = 0
                    .MaximumScale = 100
                End With

                ' In pattern mode, all three series share one brown colour and differ only by fill
                ' pattern code, so they stay distinguishable without colour. This is applied only
                ' when dtGraph has rows.
                If (rdbPattern.Checked = True) Then
                    If dtGraph.Rows.Count > 0 Then
                        xlChart.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                        xlChart.SeriesCollection(1).Interior.Pattern = 14
                        xlChart.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                        xlChart.SeriesCollection(2).Interior.Pattern = 12
                        xlChart.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                        xlChart.SeriesCollection(3).Interior.Pattern = 10
                    End If

                End If
            End If
        End If
        ' A thin 2.25-point spacer row follows the graph area.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = 2.25
        If showRemarks Then


            ' termWiseLoop is one less than for the graph header, so Remarks starts on the column
            ' right after the graph header ends. With innerBorder 20, the graph header ends at
            ' column 12 and Remarks spans columns 13 to 20.
            If (innerBorder - 4) >= 15 Then
                termWiseLoop = 7
            ElseIf innerBorder - 4 <= 12 Or (innerBorder - 4 < 15) Then
                termWiseLoop = 5


            End If
            rgbColor = "177, 160, 199"
            ' The Remarks header shares the graph header row, and the text goes one row below it,
            ' beside the chart. This replaces the xRow that was set for the spacer above.
            xRow = nowRow
            setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, True, 11, False, "Remarks", False, rgbColor, False)
            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"

            End If
            If showRemarks Then
                ' The remarks text is chosen in this order. It is blank when remarks are off. It
                ' is the entered termRemarks when remarks come from remarks entry and dtRemarks
                ' has rows. Otherwise the text is looked up in dtRemarksFromGrade by grade name.
                If chkRemarks.Checked = False Then
                    setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                ElseIf rdbFromRemarksEntry.Checked = True Then
                    If dtRemarks.Rows.Count > 0 Then
                        setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, termRemarks, True, rgbColor, False)
                    Else
                        setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If

                ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = False Then
                    termGrade_Remarks = ""


                    ' Without an overall total, each term listed in cboTermRemark.Tag adds "TERM n
                    ' :- grade : remarks" for that term's grand grade, followed by four spaces. A
                    ' term whose grade has no row, or has blank remarks, adds nothing.
                    Dim arrRemarksTerm() As String = Split(cboTermRemark.Tag, ",")
                    For Each strTerm In arrRemarksTerm
                        If CDbl(strTerm) = gcnstTerm1Id Then

                            Dim dRow() As DataRow = dtRemarksFromGrade.Select("GradeName=" & strSQL(t1terminalGrandGradeName))
                            If dRow.Length > 0 Then
                                If Not IsDBNull(dRow(0)("GradeRemarks")) AndAlso Not String.IsNullOrEmpty(dRow(0)("GradeRemarks").ToString) Then
                                    termGrade_Remarks += "TERM 1 :- " & dRow(0)("GradeName") & " : " & dRow(0)("GradeRemarks") & "    "
                                End If

                            End If
                        ElseIf CDbl(strTerm) = gcnstTerm2Id Then
                            Dim dRow() As DataRow = dtRemarksFromGrade.Select("GradeName=" & strSQL(t2terminalGrandGradeName))
                            If dRow.Length > 0 Then

                                If Not IsDBNull(dRow(0)("GradeRemarks")) AndAlso Not String.IsNullOrEmpty(dRow(0)("GradeRemarks").ToString) Then
                                    termGrade_Remarks += "TERM 2 :- " & dRow(0)("GradeName") & " : " & dRow(0)("GradeRemarks") & "    "
                                End If

                            End If
                        ElseIf CDbl(strTerm) = gcnstTerm3Id Then
                            Dim dRow() As DataRow = dtRemarksFromGrade.Select("GradeName=" & strSQL(t3terminalGrandGradeName))
                            If dRow.Length > 0 Then
                                If Not IsDBNull(dRow(0)("GradeRemarks")) AndAlso Not String.IsNullOrEmpty(dRow(0)("GradeRemarks").ToString) Then
                                    termGrade_Remarks += "TERM 3 :- " & dRow(0)("GradeName") & " : " & dRow(0)("GradeRemarks") & "    "
                                End If

                            End If
                        End If


                    Next
                    setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)


                ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkAvoidGrade.Checked = True Then
                    termGrade_Remarks = ""


                    ' With an overall total, the grade comes from getGrade applied to
                    ' overallTermTotalPer. The first matching row's GradeRemarks is shown, or a
                    ' blank when it is null.
                    Dim dRow() As DataRow = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                    If Not IsDBNull(dRow(0)("GradeRemarks")) Then
                        termGrade_Remarks = dRow(0)("GradeRemarks")
                        setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)

                    Else
                        setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If


                ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkShowOnlyGrade.Checked = False Then
                    termGrade_Remarks = ""


                    Dim dRow() As DataRow = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                    If Not IsDBNull(dRow(0)("GradeRemarks")) Then
                        termGrade_Remarks = dRow(0)("GradeRemarks")
                        setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)

                    Else
                        setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If


                ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkShowOnlyGrade.Checked = True And chkAvoidGrade.Checked = False Then
                    termGrade_Remarks = ""


                    Dim dRow() As DataRow = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                    If Not IsDBNull(dRow(0)("GradeRemarks")) Then
                        termGrade_Remarks = dRow(0)("GradeRemarks")
                        setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)

                    Else
                        setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If


                Else
                    ' This branch is reached only when dtRemarksFromGrade has no rows. The
                    ' branches above cover every setting of the overall-total, avoid-grade and
                    ' only-grade check boxes.
                    setCellValues(shXl, getExcelColumnChar(innerBorder - termWiseLoop) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)

                End If
            End If
        End If

        ' The Result section adds a spacer row and a header row with the orange marker. It then
        ' writes the promotional remarks from getPromotionalRemarks across C to strInnerBorder.
        If chkPromotionalRemarks.Checked = True Then
            Dim grade_Remarks As String = getPromotionalRemarks(admNo)

            xRow = xRow + 1
            shXl.Rows(xRow).RowHeight = 2.25

            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, False, "Result", False, rgbColor, False)

            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If

            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, grade_Remarks, True, rgbColor, False)


        End If


        ' Without the Result section, one row is added before returning. With it, the returned row
        ' is the Result text row itself.
        If chkPromotionalRemarks.Checked = False Then xRow = xRow + 1
        Return xRow
    End Function

End Class
