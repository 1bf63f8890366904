' Writes a student's co-scholastic (Part 2) and discipline (Part 3) grades onto the report-card
' worksheet shXl, starting on the row after xRow, and returns the last row it used. For each
' subject it looks up the student's grade by TrialId and admission number. When the tools checkbox
' is on and the subject's first tool row is flagged "Y", it also lists that subject's tools with
' their grades. After both tables are written, their rows are banded by row parity, and then
' grade-description blocks are added. Chart data goes to the second sheet shXL2 at the form-level
' xChartRow counter, and the form-level rgbColor field is reassigned before most setCellValues
' calls.
Imports Microsoft.Office.Interop

Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is the last row already used by the caller and admNo is the student's admission number.
    ''' The result is the lowest row written, so the caller can continue below it.
    ''' </summary>
    Private Function part2OrPart3(ByVal shXl As Microsoft.Office.Interop.Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, ByVal shXL2 As Microsoft.Office.Interop.Excel.Worksheet) As Integer

        Dim drTools() As DataRow = Nothing
        Dim ShowTools As Boolean = False
        Dim drToolMarks() As DataRow = Nothing
        Dim drTrialMarks() As DataRow = Nothing
        Dim titlexRow As Integer
        Dim xFillCount As Integer
        Dim xToRow As Integer
        Dim xClrRow As Integer

        '' GRADE !st 
        Dim sCaption As String = "Grade"
        ' cbocoScholasticTerm.Tag holds comma-separated term ids, and the same Tag is used in the
        ' IN filter of the Part 3 tool marks. The three checks run in order, so the last match
        ' wins: a Tag holding both the Term1 and Term3 ids gives the caption "Term3", and a Tag
        ' with neither keeps "Grade".
        Dim sData() As String = Split(cbocoScholasticTerm.Tag, ",")
        If sData.Contains(gcnstTerm1Id) Then
            sCaption = "Term1"
        End If

        If sData.Contains(gcnstTerm2Id) Then
            sCaption = "Term2"
        End If

        If sData.Contains(gcnstTerm3Id) Then
            sCaption = "Term3"
        End If
        sCaption = sCaption


        xRow = xRow + 1
        If dtPart2Subjects.Rows.Count > 0 Then
            ' The orange marker in column C and the "Part 2- Co-Scholastic" title are drawn only
            ' when there are Part 2 subjects. The height, the lavender fill and the term caption
            ' in G below are applied in every case.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor, False)
        End If

        ' titlexRow keeps the Part 2 title row, because the performance graph's title and position
        ' are later anchored to it.
        titlexRow = xRow

        shXl.Rows(xRow).RowHeight = "15.75"
        shXl.Range("D" & xRow, "P" & xRow).Interior.Color = RGB(177, 160, 199)


        setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, sCaption, False, rgbColor, False)

        ' xFillCount marks the title row, so Part 2 banding starts one row below it and the
        ' no-tools grade description starts on it.
        xFillCount = xRow

        If dtPart2Subjects.Rows.Count > 0 Then
            For xPbar = 0 To dtPart2Subjects.Rows.Count - 1

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If



                If chkShowTools.Checked Then
                    If dtPart2Tools.Rows.Count > 0 Then

                        ' Tools for a Part 2 subject are matched on both TrialId and SubjectId,
                        ' and only the first matching row's ShowToolInReportCard flag decides
                        ' whether all of them are shown.
                        drTools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(xPbar)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(xPbar)("SubjectId"))

                        If drTools.Length > 0 Then
                            If drTools(0)("ShowToolInReportCard") = "Y" Then
                                ShowTools = True
                            Else

                                ShowTools = False
                            End If
                        Else
                            ShowTools = False
                        End If
                    Else
                        ShowTools = False
                    End If
                Else
                    ShowTools = False
                End If
                ' admNo is joined into the filter without quotes, so DataTable.Select compares
                ' AdmissionNo with it as a number. Only the first matching row is read below.
                drTrialMarks = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(xPbar)("TrialId") & " And AdmissionNo=" & admNo)
                xRow = xRow + 1
                Dim myLength As Integer = dtPart2Subjects.Rows(xPbar)("SubjectName").Length()
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Long subject names get a double-height row: a 30-character name gets 28.5
                ' points, while a 20-character name gets 14.25.
                If myLength > 27 Then

                    shXl.Rows(xRow).RowHeight = "28.5"

                Else
                    shXl.Rows(xRow).RowHeight = "14.25"

                End If



                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart2Subjects.Rows(xPbar)("SubjectName"), False, rgbColor, False)
                If drTrialMarks.Length > 0 Then
                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, drTrialMarks(0)("OverAllGrade"), False, rgbColor, False)
                Else

                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor, False)
                End If
                ' drTools still holds this subject's tool rows from the lookup above, so each tool
                ' goes on its own row beneath the subject, indented by three spaces.
                If ShowTools = True Then
                    For xTool = 0 To drTools.Length - 1
                        ' A tool's grade is found by ToolId, admission number and SubjectId. A
                        ' missing row or a DBNull ToolGrade both leave the grade cell empty.
                        drToolMarks = dtPart2ToolMarks.Select("ToolId=" & drTools(xTool)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(xPbar)("SubjectId"))
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"

                        End If
                        ' Tool names over 25 characters get a 28.5-point row with wrapping, and
                        ' shorter ones get 14.25 with wrapping turned off.
                        If drTools(xTool)("ToolName").Length > 25 Then
                            shXl.Rows(xRow).RowHeight = "28.5"
                            shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True

                        Else
                            shXl.Rows(xRow).RowHeight = "14.25"
                            shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = False
                        End If

                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & drTools(xTool)("ToolName"), False, rgbColor, False)
                        If drToolMarks.Length > 0 Then
                            If IsDBNull(drToolMarks(0)("ToolGrade")) Then
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, drToolMarks(0)("ToolGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                        End If

                    Next xTool
                End If

            Next xPbar
        End If

        ''Co-Scholastic end

        xToRow = xRow

        ''Discipline Start
        Dim ShowDesTool As Boolean

        Dim xFillStart As Integer
        ShowDesTool = False
        xRow = xRow + 1
        ' Unlike the Part 2 marker, the Part 3 orange marker and the lavender fill of D to G are
        ' applied even when there are no discipline subjects. Only the title depends on them.
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        If dtPart3Subjects.Rows.Count > 0 Then
            rgbColor = "177, 160, 199"
            If chkShowTools.Checked = True Then
                ' The discipline title spans D to H when tools are shown and D to G otherwise.
                setCellValues(shXl, "D" & xRow, "H" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
            Else
                setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
            End If
        End If
        shXl.Range("D" & xRow, "G" & xRow).Interior.Color = RGB(177, 160, 199)

        ' xFillStart is the first Part 3 data row, the start of the second banding pass.
        xFillStart = xRow + 1

        If dtPart3Subjects.Rows.Count > 0 Then
            For xSbj = 0 To dtPart3Subjects.Rows.Count - 1

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked = True Then

                    If dtPart3Tools.Rows.Count > 0 Then
                        ' Part 3 tools are matched by TrialId alone, and again only the first
                        ' row's flag decides whether they are listed.
                        drTools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(xSbj)("TrialId"))
                        If drTools.Length > 0 Then
                            If drTools(0)("ShowToolInReportCard") = "Y" Then
                                ShowDesTool = True
                            Else
                                ShowDesTool = False
                            End If

                        Else
                            ShowDesTool = False
                        End If

                    Else
                        ShowDesTool = False
                    End If

                Else
                    ShowDesTool = False
                End If

                ' Without tools, each discipline subject takes one row with its overall grade, and
                ' a DBNull grade is written as an empty cell.
                If ShowDesTool = False Then
                    drTrialMarks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(xSbj)("TrialId") & " And AdmissionNo=" & admNo)
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart3Subjects.Rows(xSbj)("SubjectName"), False, rgbColor, False)
                    If drTrialMarks.Length > 0 Then
                        If IsDBNull(drTrialMarks(0)("OverAllGrade")) Then
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor, False)
                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, drTrialMarks(0)("OverAllGrade"), False, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                Else
                    Dim strTermName As String = ""
                    ' The term ids of cbocoScholasticTerm.Tag filter the tool marks. When no
                    ' tool marks match it, the overall grade comes from the subject's trial
                    ' marks instead.
                    drToolMarks = dtPart3ToolMarks.Select("TermId IN (" & cbocoScholasticTerm.Tag & ")")
                    If (drToolMarks.Length = 0) Then
                        drTrialMarks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(xSbj)("TrialId") & " And AdmissionNo=" & admNo)
                        If drTrialMarks.Length > 0 Then
                            strTermName = IIf(IsDBNull(drTrialMarks(0)("OverAllGrade")), "", drTrialMarks(0)("OverAllGrade"))
                        End If
                    End If
                    ' Every tool row with a mark overwrites strTermName with its OverAllGrade, so
                    ' the last marked tool supplies the "Overall Discipline" grade. With no marked
                    ' tools, the value set from the trial marks above remains.
                    For xTool = 0 To drTools.Length - 1
                        drToolMarks = dtPart3ToolMarks.Select("ToolId=" & drTools(xTool)("ToolId") & " AND AdmissionNo=" & admNo)
                        xRow = xRow + 1
                        ' Tool names over 36 characters get a 25.5-point row with wrapping.
                        ' Shorter names only have wrapping turned off and keep their current
                        ' height.
                        If Len(drTools(xTool)("ToolName")) > 36 Then
                            shXl.Rows(xRow).RowHeight = 25.5
                            shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True
                        Else
                            shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = False
                        End If

                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & drTools(xTool)("ToolName"), False, rgbColor, False)
                        If drToolMarks.Length > 0 Then
                            If IsDBNull(drToolMarks(0)("ToolGrade")) Then
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, drToolMarks(0)("ToolGrade"), False, rgbColor, False)
                            End If
                            strTermName = drToolMarks(0)("OverAllGrade")
                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 11, True, "", False, rgbColor, False)
                        End If

                    Next
                    ' A summary row follows the tools, so a subject with three tools uses four
                    ' rows.
                    xRow = xRow + 1

                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, strTermName, False, rgbColor, False)

                End If


            Next xSbj


            ' xClrRow is the last Part 3 row. It stays 0 when there are no Part 3 subjects, and
            ' then the second banding loop runs no times.
            xClrRow = xRow

        End If

        ' Banding goes by the absolute sheet row number, not by position in the table. For rows 11
        ' to 14, rows 12 and 14 get lavender and rows 11 and 13 get white. When there are no Part
        ' 2 subjects, xToRow equals xFillCount and nothing is banded.
        For xCount = xFillCount + 1 To xToRow
            If xCount Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & xCount, "P" & xCount).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & xCount, "P" & xCount).Interior.Color = RGB(255, 255, 255)
                End If
            End If

        Next xCount
        ' The discipline rows get the same parity banding, from the first Part 3 data row to the
        ' summary or last subject row.
        For xCount2 = xFillStart To xClrRow
            If xCount2 Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & xCount2, "P" & xCount2).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & xCount2, "P" & xCount2).Interior.Color = RGB(255, 255, 255)
                End If

            End If
        Next xCount2


        ''Discipline End

        If chkShowTools.Checked = True Then

            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)

            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor, False)
            setCellValues(shXl, "I" & xRow, "P" & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor, False)

            xRow = xRow + 1


            If chkShowFillColor.Checked = False Then
                rgbColor = ""

            Else
                rgbColor = "231,227,249"

            End If
            ' Each description block spans three rows, xRow to xRow+2, and xRow is then moved to
            ' the last of them.
            Dim rowStart As Integer = xRow
            setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)

            shXl.Range("C" & xRow, "H" & xRow + 2).WrapText = True

            If chkShowFillColor.Checked = False Then
                rgbColor = ""

            Else
                rgbColor = "231,227,249"

            End If
            setCellValues(shXl, "I" & xRow, "P" & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)

            xRow = xRow + 2
            rgbColor = "166,166,166"

            xlDrawLines(shXl, rowStart, rowStart + 2, 9, 16, 1, False, False, False, True, False, False, False, 2, rgbColor)

            If chkShowCo_Scholastic_Subjects.Checked = True And chkShowTools.Checked = True AndAlso chkGraph.Checked = True Then
                shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                setCellValues(shXl, "I" & titlexRow, "P" & titlexRow, True, True, 11, False, "Performance Graph", False, rgbColor, False)
                titlexRow = titlexRow + 1


                Dim xchrtRw1 As Long
                Dim xchrtRw4 As Long
                Dim xRwcnt As Integer
                imgNo += 1
                xchrtRw1 = xChartRow
                ' The chart's source block starts with a header row on shXL2, with column A left
                ' empty and three percentage column names in B to D. Each dtGraph row then adds a
                ' subject name and its three percentages.
                shXL2.Cells(xChartRow, 2).Value = "Class Avg.%"
                shXL2.Cells(xChartRow, 3).Value = "Class Top %"
                shXL2.Cells(xChartRow, 4).Value = "Student %"
                For Xmark = 0 To dtGraph.Rows.Count - 1
                    xChartRow += 1
                    shXL2.Cells(xChartRow, 1).Value = dtGraph.Rows(Xmark)("SubjectName")
                    shXL2.Cells(xChartRow, 2).Value = dtGraph.Rows(Xmark)("AvgPer")
                    shXL2.Cells(xChartRow, 3).Value = dtGraph.Rows(Xmark)("MaxPer")
                    shXL2.Cells(xChartRow, 4).Value = dtGraph.Rows(Xmark)("MarkInPer")
                Next
                xRwcnt = dtGraph.Rows.Count - 1
                ' Short lists are padded with blank rows. With 2 subjects, xRwcnt is 1 and the
                ' loop runs from 1 to 4, adding 4 blanks, so any list of fewer than five subjects
                ' ends up as six data rows.
                If xRwcnt < 4 Then
                    For xblnk = xRwcnt To 4
                        xChartRow += 1
                        shXL2.Cells(xChartRow, 1).Value = ""
                        shXL2.Cells(xChartRow, 2).Value = ""
                        shXL2.Cells(xChartRow, 3).Value = ""
                        shXL2.Cells(xChartRow, 4).Value = ""
                    Next
                End If


                xchrtRw4 = xChartRow
                ' xChartRow moves one past the block, so the next student's data starts below it
                ' with an empty row between.
                xChartRow += 1
                Dim grgh As Microsoft.Office.Interop.Excel.ChartObject
                ' Left, width and height are read in centimetres from the text boxes and converted
                ' to points, and Val turns non-numeric text into 0. The top is the top of column C
                ' on the row after the Part 2 title.
                grgh = shXl.ChartObjects.Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), shXl.Cells(titlexRow, 3).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                Dim grphc As Microsoft.Office.Interop.Excel.Chart
                Dim shho As Microsoft.Office.Interop.Excel.Range
                grphc = grgh.Chart
                shho = shXL2.Range("A" & xchrtRw1, "D" & xchrtRw4)
                ' The source range runs from A to D and from the header row to the last padded
                ' row, which is what gives SeriesCollection indices 1 to 3 below.
                grphc.SetSourceData(shho)


                grphc.ChartType = Excel.XlChartType.xlColumnClustered
                Dim ValueAxis As Microsoft.Office.Interop.Excel.Axis
                ValueAxis = grgh.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                ' The value axis is fixed from 0 to 100, so every student's chart uses the same
                ' percentage scale whatever their marks are.
                ValueAxis.MinimumScale = 0
                ValueAxis.MaximumScale = 100


                ' In pattern mode, the three series share one colour and differ only in their
                ' pattern numbers.
                If rdbPattern.Checked = True Then
                    grphc.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                    grphc.SeriesCollection(1).Interior.Pattern = 14
                    grphc.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                    grphc.SeriesCollection(2).Interior.Pattern = 12
                    grphc.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                    grphc.SeriesCollection(3).Interior.Pattern = 10
                End If


            End If
        Else
            ' Without tools, the description starts beside Part 2 on its title row, in H to Q. It
            ' can therefore end above or below the tables, depending on how many rows they used.
            Dim xDescRow As Integer = xFillCount
            rgbColor = "177,160,199"
            setCellValues(shXl, "H" & xDescRow, "Q" & xDescRow, True, True, 10, True, "Grade Description", True, rgbColor, False)
            xDescRow = xDescRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "255,255,255"
            End If
            ' In mark-only mode there is a single four-row co-scholastic block. Otherwise a
            ' three-row scholastic block comes first, followed by a two-row co-scholastic block.
            ' With xFillCount 20, the header is on row 20, the scholastic block on rows 21 to 23
            ' and the co-scholastic block on rows 24 to 25, and xDescRow ends at 25.
            If chkShowMarkOnly.Checked = True Then
                setCellValues(shXl, "H" & xDescRow, "Q" & xDescRow + 3, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                rgbColor = "166,166,166"
                xlDrawLines(shXl, xDescRow, xDescRow + 3, 8, 17, 1, True, False, False, False, False, False, False, 2, rgbColor)
                shXl.Range("H" & xDescRow, "Q" & xDescRow + 3).Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                xDescRow = xDescRow + 3
            Else
                setCellValues(shXl, "H" & xDescRow, "Q" & xDescRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
                rgbColor = "166,166,166"
                xlDrawLines(shXl, xDescRow, xDescRow + 2, 8, 17, 1, False, False, False, True, False, False, False, 2, rgbColor)
                ' Clearing the bottom edge of the scholastic block in H to O and the top edge of
                ' the co-scholastic block leaves no border line between the two blocks.
                shXl.Range("H" & xDescRow, "O" & xDescRow + 2).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                xDescRow = xDescRow + 3
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shXl, "H" & xDescRow, "Q" & xDescRow + 1, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                rgbColor = "166,166,166"
                xlDrawLines(shXl, xDescRow, xDescRow + 1, 8, 17, 1, True, False, False, False, False, False, False, 2, rgbColor)
                shXl.Range("H" & xDescRow, "Q" & xDescRow + 1).Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                xDescRow = xDescRow + 1
            End If
            ' The larger of the table bottom and the description bottom is returned, so whatever
            ' the caller writes next cannot overlap either one.
            If xDescRow > xRow Then
                xRow = xDescRow
            Else
                xRow = xRow
            End If
        End If

        ' The function returns through its own name, with the final xRow as the last row used.
        part2OrPart3 = xRow
    End Function


End Class
