' Builds the graph section of a one-page report card on an Excel worksheet through Office interop,
' plus the heading rows that open a second page. singlePageGraph writes Term-1 and Term-2 subject
' percentages into a separate data sheet, shXL2, then draws clustered column charts on the report
' sheet, shXL, bound to those ranges. The row cursors xrow, xChartRowTerm1 and xChartRowTerm2 are
' passed ByRef, so the caller's next writes continue after the rows used here. Layout depends on
' class state such as newTabulation, confirmCourse9Or10, showSingleTermFor9And10 and several check
' boxes. Cell writing goes through setCellValues, with the shared rgbColor field set just before
' each call.
Imports System.Data.SqlClient
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On return, xrow points at the graph row, two rows below its entry value, and each chart
    ''' cursor points one row past the block it wrote, ready for the next student's header row. When
    ''' the graph is off or tools are shown, none of the cursors change.
    ''' </summary>
    Private Sub singlePageGraph(ByVal shXL As Microsoft.Office.Interop.Excel.Worksheet, ByVal shXL2 As Microsoft.Office.Interop.Excel.Worksheet, ByRef xrow As Integer, ByRef xChartRowTerm1 As Long, ByRef xChartRowTerm2 As Long, ByVal innerBorderEnd As String)
        Dim xOld As Integer
        Dim xNew As Long
        Dim xCounter As Integer

        Dim imgXStart As Decimal
        Dim imgYStart As Decimal
        Dim imgXStartSencondTerm As Decimal
        Dim imgYStartSencondTerm As Decimal
        ' Picks chart geometry in centimetres. ChartObjects.Add takes Left, Top, Width and Height,
        ' so the imgYStart pair ends up as the chart widths, not vertical positions. In
        ' single-term mode only one chart is drawn, so both pairs get the same values.
        If showSingleTermFor9And10 And confirmCourse9Or10 Then
            If chkGradeOnly.Checked Then
                If rdbPromotionGrade.Checked Then
                    imgXStart = 0.5
                    imgYStart = 18.7
                    imgXStartSencondTerm = 0.5
                    imgYStartSencondTerm = 18.7
                Else
                    imgXStart = 0.5
                    imgYStart = 19.85
                    imgXStartSencondTerm = 0.5
                    imgYStartSencondTerm = 19.85
                End If
            Else
                If rdbPromotionGrade.Checked Then
                    imgXStart = 0.5
                    imgYStart = 18.8
                    imgXStartSencondTerm = 0.5
                    imgYStartSencondTerm = 18.8
                Else
                    imgXStart = 0.5
                    imgYStart = 18.7
                    imgXStartSencondTerm = 0.5
                    imgYStartSencondTerm = 18.7
                End If
            End If
        Else
            ' In two-term mode the second chart sits to the right of the first. For example, with
            ' newTabulation it starts at 9.5 cm and is 10.65 cm wide.
            If newTabulation Then
                imgXStart = 0.5
                imgXStartSencondTerm = 9.5
                imgYStart = 9
                imgYStartSencondTerm = 10.65
            Else
                imgXStart = 0.5
                imgXStartSencondTerm = 10.2
                imgYStart = 9.7
                imgYStartSencondTerm = 9
            End If
        End If
        ' Nothing is written, and no cursor moves, unless tools are hidden and the graph option is
        ' ticked.
        If chkShowTools.Checked = False Then
            If chkGraph.Checked Then
                ' This first new row carries the term caption bar(s) above the charts.
                xrow += 1
                If chkShowFillColor.Checked Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                If confirmCourse9Or10 And showSingleTermFor9And10 Then
                    If cboTerm.SelectedValue = gcnstTerm1Id Then
                        setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 11, False, "Term-1", False, rgbColor, False)
                    Else
                        setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 11, False, "Term-2", False, rgbColor, False)
                    End If
                Else
                    If chkShowFillColor.Checked Then
                        rgbColor = "201,208,110"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    setCellValues(shXL, "C" & xrow, "I" & xrow, True, True, 11, False, "Term-1", False, rgbColor, False)
                    If chkShowFillColor.Checked Then
                        rgbColor = "253,203,61"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    setCellValues(shXL, "J" & xrow, innerBorderEnd & xrow, True, True, 11, False, "Term-2", False, rgbColor, False)
                End If
                ' This second new row is sized to hold the charts, whose Top is read from its
                ' column C cell.
                xrow += 1
                ' Val reads the leading number in the text box, so empty or non-numeric text gives
                ' a height of 0.
                shXL.Rows(xrow).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))
                'add bar chart
                If ((confirmCourse9Or10 And showSingleTermFor9And10 And cboTerm.SelectedValue = gcnstTerm1Id) Or (confirmCourse9Or10 And Not showSingleTermFor9And10) Or (Not confirmCourse9Or10)) Then
                    imgNo += 1
                    ' xOld keeps the header row so the chart range can span from the header to the
                    ' last data or padding row.
                    xOld = xChartRowTerm1
                    ' Column A of the header row stays empty. With this layout Excel normally
                    ' reads column A as category labels and B to D as three named series, which
                    ' the pattern styling below assumes.
                    shXL2.Cells(xChartRowTerm1, 2).Value = "Class Avg. %"
                    shXL2.Cells(xChartRowTerm1, 3).Value = "Class Top %"
                    shXL2.Cells(xChartRowTerm1, 4).Value = "Student %"

                    ' One data row per subject, taken from dtGraphTerm1 in its existing order.
                    For xCounter2 As Integer = 0 To dtGraphTerm1.Rows.Count - 1
                        xChartRowTerm1 = xChartRowTerm1 + 1
                        shXL2.Cells(xChartRowTerm1, 1).Value = dtGraphTerm1.Rows(xCounter2)("SubjectName")
                        shXL2.Cells(xChartRowTerm1, 2).Value = dtGraphTerm1.Rows(xCounter2)("AvgPer")
                        shXL2.Cells(xChartRowTerm1, 3).Value = dtGraphTerm1.Rows(xCounter2)("MaxPer")
                        shXL2.Cells(xChartRowTerm1, 4).Value = dtGraphTerm1.Rows(xCounter2)("MarkInPer")
                    Next
                    ' Pads the block to five data rows when there are fewer than five
                    ' subjects, so the chart keeps a steady category count. Example: 2 subjects
                    ' give xCounter = 1, and the loop 1 To 3 adds 3 blank rows, 5 in all. With no
                    ' subjects, -1 To 3 adds 5 blank rows. With five or more subjects nothing is
                    ' added.
                    xCounter = dtGraphTerm1.Rows.Count - 1
                    If xCounter < 4 Then
                        For x1 As Integer = xCounter To 3
                            xChartRowTerm1 = xChartRowTerm1 + 1
                            shXL2.Cells(xChartRowTerm1, 1).Value = ""
                            shXL2.Cells(xChartRowTerm1, 2).Value = ""
                            shXL2.Cells(xChartRowTerm1, 3).Value = ""
                            shXL2.Cells(xChartRowTerm1, 4).Value = ""
                        Next
                    End If

                    ' xNew is the last written row. The cursor then moves one past it, so the next
                    ' block's header lands directly below.
                    xNew = xChartRowTerm1
                    xChartRowTerm1 = xChartRowTerm1 + 1
                    ' The chart's top edge aligns with the graph row in column C, and its height
                    ' comes from txtGraphHeight, converted from centimetres to points.
                    Dim ch As ChartObject = CType(shXL.ChartObjects, ChartObjects).Add(appXL.CentimetersToPoints(Val(imgXStart)), shXL.Cells(xrow, 3).Top, appXL.CentimetersToPoints(Val(imgYStart)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text))) 'points
                    Dim ch1 As Microsoft.Office.Interop.Excel.Chart = ch.Chart

                    'Set chart range
                    Dim chartRange As Microsoft.Office.Interop.Excel.Range

                    ' Define the source data range.
                    chartRange = shXL2.Range("A" & xOld, "D" & xNew)
                    ' Set the source data and the chart type.
                    ch1.SetSourceData(Source:=chartRange)

                    ch1.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlColumnClustered


                    ' The value axis is fixed at 0 to 100, so charts for different students share
                    ' one percentage scale instead of autoscaling.
                    Dim ax As Microsoft.Office.Interop.Excel.Axis = ch.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                    ax.MinimumScale = 0
                    ax.MaximumScale = 100

                    ' Pattern styling runs only when at least one real subject row exists. Series
                    ' 1 to 3 are class average, class top and student, each given the same colour
                    ' with a different fill pattern.
                    If rdbPattern.Checked Then
                        If dtGraphTerm1.Rows.Count > 0 Then
                            ch1.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                            ch1.SeriesCollection(1).Interior.Pattern = 14
                            ch1.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                            ch1.SeriesCollection(2).Interior.Pattern = 12
                            ch1.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                            ch1.SeriesCollection(3).Interior.Pattern = 10
                        End If
                    End If
                End If
                ' The Term-2 chart mirrors the Term-1 condition. In single-term 9/10 mode it
                ' appears only when Term-2 is selected.
                If ((confirmCourse9Or10 And showSingleTermFor9And10 And cboTerm.SelectedValue = gcnstTerm2Id) Or (confirmCourse9Or10 And Not showSingleTermFor9And10) Or (Not confirmCourse9Or10)) Then
                    imgNo += 1
                    ' The Term-2 block uses its own cursor and columns F to I, with the header in
                    ' G to I, so both terms can share rows on shXL2 without overwriting each
                    ' other.
                    xOld = xChartRowTerm2
                    shXL2.Cells(xChartRowTerm2, 7).Value = "Class Avg. %"
                    shXL2.Cells(xChartRowTerm2, 8).Value = "Class Top %"
                    shXL2.Cells(xChartRowTerm2, 9).Value = "Student %"


                    For xCounter2 As Integer = 0 To dtGraphTerm2.Rows.Count - 1
                        xChartRowTerm2 = xChartRowTerm2 + 1
                        shXL2.Cells(xChartRowTerm2, 6).Value = dtGraphTerm2.Rows(xCounter2)("SubjectName")
                        shXL2.Cells(xChartRowTerm2, 7).Value = dtGraphTerm2.Rows(xCounter2)("AvgPer")
                        shXL2.Cells(xChartRowTerm2, 8).Value = dtGraphTerm2.Rows(xCounter2)("MaxPer")
                        shXL2.Cells(xChartRowTerm2, 9).Value = dtGraphTerm2.Rows(xCounter2)("MarkInPer")
                    Next
                    ' Uses the same five-row minimum padding as the Term-1 block, applied to
                    ' columns F to I.
                    xCounter = dtGraphTerm2.Rows.Count - 1
                    If xCounter < 4 Then
                        For x1 As Integer = xCounter To 3
                            xChartRowTerm2 = xChartRowTerm2 + 1
                            shXL2.Cells(xChartRowTerm2, 6).Value = ""
                            shXL2.Cells(xChartRowTerm2, 7).Value = ""
                            shXL2.Cells(xChartRowTerm2, 8).Value = ""
                            shXL2.Cells(xChartRowTerm2, 9).Value = ""
                        Next
                    End If

                    xNew = xChartRowTerm2
                    xChartRowTerm2 = xChartRowTerm2 + 1
                    ' This chart shares the top edge of the Term-1 chart and is offset only
                    ' horizontally by imgXStartSencondTerm.
                    Dim ch As ChartObject = CType(shXL.ChartObjects, ChartObjects).Add(appXL.CentimetersToPoints(Val(imgXStartSencondTerm)), shXL.Cells(xrow, 3).Top, appXL.CentimetersToPoints(Val(imgYStartSencondTerm)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text))) 'points
                    Dim ch1 As Microsoft.Office.Interop.Excel.Chart = ch.Chart

                    'Set chart range
                    Dim chartRange As Microsoft.Office.Interop.Excel.Range

                    ' Define the source data range.
                    chartRange = shXL2.Range("F" & xOld, "I" & xNew)
                    ' Set the source data and the chart type.
                    ch1.SetSourceData(Source:=chartRange)
                    ch1.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlColumnClustered

                    Dim ax As Microsoft.Office.Interop.Excel.Axis = ch.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)
                    ax.MinimumScale = 0
                    ax.MaximumScale = 100

                    If rdbPattern.Checked Then
                        If dtGraphTerm2.Rows.Count > 0 Then
                            ch1.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                            ch1.SeriesCollection(1).Interior.Pattern = 14
                            ch1.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                            ch1.SeriesCollection(2).Interior.Pattern = 12
                            ch1.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                            ch1.SeriesCollection(3).Interior.Pattern = 10
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes three rows starting at xRow: a 10-point coloured spacer, a 15-point right-aligned
    ''' line with admission number, name and class, and a styled empty merged bar. xRow is left on
    ''' the last of these rows, so the caller must advance it before writing more.
    ''' </summary>
    Private Sub secondPageStudDetails(ByVal shXl As Microsoft.Office.Interop.Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String, ByVal name As String, ByVal admNoActual As String, ByVal classs As String, ByVal classNo As String)

        shXl.Rows(xRow).RowHeight = 10
        Dim tabMerge As String
        ' tabMerge is the right edge of the merged text cells. The spacer fill runs one column
        ' further, for example to S when tabMerge is R.
        If newTabulation Then
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                tabMerge = "Q"
                If chkShowBorder.Checked Then
                    shXl.Range("A" & xRow, "R" & xRow).Interior.Color = RGB(204, 192, 218)
                End If
            Else
                tabMerge = "R"
                If chkShowBorder.Checked Then
                    shXl.Range("A" & xRow, "S" & xRow).Interior.Color = RGB(204, 192, 218)
                End If
            End If
        Else
            tabMerge = "P"
            If chkShowBorder.Checked Then
                shXl.Range("A" & xRow, "Q" & xRow).Interior.Color = RGB(204, 192, 218)
            End If
        End If
        ' The identity line goes in the second row, merged from C to tabMerge.
        xRow += 1
        shXl.Rows(xRow).RowHeight = 15

        rgbColor = "255,255,255"
        ' The text reads as admission number, a space, the name, then the class in brackets. For
        ' example, "123 Asha (IX-A)".
        setCellValues(shXl, "C" & xRow, tabMerge & xRow, True, False, 8, False, admNoActual & " " & name & " (" & classs & ")", True, rgbColor, False)
        shXl.Range("C" & xRow, tabMerge & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight

        xRow += 1
        ' The third row is an empty merged bar from C to tabMerge, given this colour through
        ' setCellValues.
        rgbColor = "100, 76, 128"
        setCellValues(shXl, "C" & xRow, tabMerge & xRow, True, True, 11, True, "", False, rgbColor, False)
    End Sub
End Class
