' Builds the Term 1 overall-performance chart on the report sheet, and the data table that feeds
' it on a second worksheet. The heading row and chart position come from xrow on shXL, while the
' data block starts at xChartRowTerm1 on shXL2. Both counters are passed ByRef and moved forward
' so that later sections continue below. Each row of dtGraphTerm1 becomes one subject category in
' a clustered column chart with three percentage series.
Imports Microsoft.Office.Interop
Imports Microsoft.Office

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    Private Sub term1GraphSecondPage(ByVal shXL As Excel.Worksheet, ByVal shXL2 As Excel.Worksheet, ByRef xrow As Integer, ByRef xChartRowTerm1 As Long, ByRef xChartRowTerm2 As Long)

        'Begin Write Term 1 Graph Data on Next Second Page of Sheet
        If chkShowFillColor.Checked Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255,255,255"
        End If
        ' Moves past the previous section so the heading gets its own row.
        xrow = xrow + 1
        Dim xHeight As Decimal
        ' xHeight is later passed as the chart width in centimetres. It depends on the tabulation
        ' mode, the grade option and the single-term setting for courses 9 and 10; old tabulation
        ' always uses 18.7.
        If newTabulation Then
            If rdbPromotionGrade.Checked Then
                If confirmCourse9Or10 And showSingleTermFor9And10 Then
                    xHeight = 18.8
                Else
                    xHeight = 19.65
                End If
            Else
                If confirmCourse9Or10 And showSingleTermFor9And10 Then
                    xHeight = 18.7
                Else
                    xHeight = 19.65
                End If
            End If
        Else
            xHeight = 18.7
        End If

        Dim xColumnPrmG As String
        ' The heading spans from column C to the last column of the report layout, which depends
        ' on the tabulation mode and the course setting.
        If newTabulation Then
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                xColumnPrmG = "R"
            Else                                                  'last column
                xColumnPrmG = "Q"
            End If
        Else                          'old tabulation
            xColumnPrmG = "P"
        End If
        setCellValues(shXL, "C" & CStr(xrow), xColumnPrmG & CStr(xrow), True, True, 10, False, "Term 1- OverAll", False, rgbColor, False)


        xrow = xrow + 1
        If chkShowFillColor.Checked Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255,255,255"
        End If
        ' The row under the heading is sized in centimetres from the placeholder box, and the
        ' chart is later anchored to its top; Val yields 0 for non-numeric text.
        shXL.Rows(xrow).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))

        'End of Write Term 1 Graph Data on Next Second Page of Sheet

        imgNo += 1

        ' Keeps the header row number so the chart source range below starts there.
        Dim cellAppendNo As Integer = xChartRowTerm1
        ' Column A of the header row is left unset, while columns B to D carry the three series
        ' labels.
        shXL2.Cells(xChartRowTerm1, 2).Value = "Class Avg. %"
        shXL2.Cells(xChartRowTerm1, 3).Value = "Class Top %"
        shXL2.Cells(xChartRowTerm1, 4).Value = "Student %"
        For resultno = 0 To dtGraphTerm1.Rows.Count - 1
            xChartRowTerm1 = xChartRowTerm1 + 1
            shXL2.Cells(xChartRowTerm1, 1).Value = dtGraphTerm1.Rows(resultno).Item("SubjectName")
            shXL2.Cells(xChartRowTerm1, 2).Value = dtGraphTerm1.Rows(resultno).Item("AvgPer")
            shXL2.Cells(xChartRowTerm1, 3).Value = dtGraphTerm1.Rows(resultno).Item("MaxPer")
            shXL2.Cells(xChartRowTerm1, 4).Value = dtGraphTerm1.Rows(resultno).Item("MarkInPer")
        Next

        If dtGraphTerm1.Rows.Count - 1 < 4 Then
            ' Fewer than 5 subjects are padded to 5 data rows. For example, 3 subjects give b = 2
            ' to 3, so 2 blank rows; 0 subjects give 5 blank rows. With 5 or more subjects nothing
            ' is added.
            For b = dtGraphTerm1.Rows.Count - 1 To 3
                xChartRowTerm1 = xChartRowTerm1 + 1
                shXL2.Cells(xChartRowTerm1, 1).Value = ""
                shXL2.Cells(xChartRowTerm1, 2).Value = ""
                shXL2.Cells(xChartRowTerm1, 3).Value = ""
                shXL2.Cells(xChartRowTerm1, 4).Value = ""
            Next
        End If
        ' The last data row, padding included, ends the chart range. The counter then moves one
        ' row past it so the next block starts on a fresh row.
        Dim xNextCellStartRow As Long = xChartRowTerm1
        xChartRowTerm1 = xChartRowTerm1 + 1

#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' may cause loss of precision.
        ' The arguments are left, top, width and height in points. The chart sits 0.5 cm from the
        ' sheet edge, aligned with the sized row, xHeight wide and txtGraphHeight tall.
        Dim oChartObject As Microsoft.Office.Interop.Excel.ChartObject = shXL.ChartObjects.Add(appXL.CentimetersToPoints(Val(0.5)), shXL.Cells(xrow, 3).Top, appXL.CentimetersToPoints(Val(xHeight)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
#Enable Warning BC42016 ' Conversion from 'Double' to 'Integer' may cause loss of precision.
        Dim graf As Microsoft.Office.Interop.Excel.Chart = oChartObject.Chart

        ' Covers columns A to D from the header row through the last padded row.
        Dim rgData As Microsoft.Office.Interop.Excel.Range = shXL2.Range("A" & cellAppendNo, "D" & xNextCellStartRow)

        graf.SetSourceData(rgData)

        graf.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlColumnClustered
        Dim xaxis As Microsoft.Office.Interop.Excel.Axis = oChartObject.Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary)

        ' The value axis is fixed at 0 to 100 because all three series are percentages, so every
        ' chart uses the same scale.
        xaxis.MinimumScale = 0
        xaxis.MaximumScale = 100
        If rdbPattern.Checked Then
            ' All three series share one brown fill and are told apart by distinct hatch patterns.
            ' These fills are applied only when at least one subject row exists.
            If dtGraphTerm1.Rows.Count > 0 Then

                graf.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                graf.SeriesCollection(1).Interior.Pattern = Excel.XlPattern.xlPatternLightUp
                graf.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                graf.SeriesCollection(2).Interior.Pattern = Excel.XlPattern.xlPatternLightVertical
                graf.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                graf.SeriesCollection(3).Interior.Pattern = Excel.XlPattern.xlPatternSemiGray75

            End If
        End If
    End Sub

End Class
