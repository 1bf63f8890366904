' Adds a "Term 1- OverAll" heading and a 0–100 clustered column chart to the report sheet shXL,
' with the chart's data written to a second sheet, shXL2. A header row and one row per subject
' (class average, class top and student percentage) are written at xChartRowTerm1, and the chart
' is then bound to that block. xrow and xChartRowTerm1 are passed ByRef and advanced, so later
' sections carry on below this one. The chart width and the heading's last column depend on
' newTabulation, the promotion-grade option and the single-term course 9/10 flags.
Imports eSSOnline.CommonFunctions
Imports Microsoft.Office.Interop
Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    Private Sub term1GraphSecondPage(ByVal shXL As Excel.Worksheet, ByVal shXL2 As Excel.Worksheet,
        ByRef xrow As Integer, ByRef xChartRowTerm1 As Int64, ByRef xChartRowTerm2 As Int64)
        ' rgbColor is a shared field, so the fill choice is reset here before each heading use.
        If chkShowFillColor.Checked = True Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255,255,255"
        End If
        xrow += 1
        Dim cm As Decimal
        ' Chart width in centimetres. For example, new tabulation without the single-term 9/10
        ' case gives 19.65.
        If newTabulation = True Then
            If rdbPromotionGrade.Checked = True Then
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    cm = 18.8
                Else
                    cm = 19.65
                End If
            Else
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    cm = 18.7
                Else
                    cm = 19.65
                End If
            End If
        Else
            cm = 18.7
        End If
        Dim col As String
        ' The heading spans from column C to this column, which widens by one for the single-term
        ' 9/10 layout.
        If newTabulation = True Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                col = "R"
            Else
                col = "Q"
            End If
        Else
            col = "P"
        End If

        setCellValues(shXL, "C" & xrow, col & xrow, True, True, 10, False, "Term 1- OverAll", False, rgbColor, False)
        xrow += 1
        If chkShowFillColor.Checked = True Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255,255,255"
        End If
        ' Val returns 0 for non-numeric text, which would collapse the row that hosts the chart.
        shXL.Rows(xrow).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))

        imgNo += 1
        ' xcol keeps the header row of the data block, which becomes the top of the chart range.
        Dim xcol As Integer = xChartRowTerm1
        shXL2.Cells(xChartRowTerm1, 2).Value = "Class Avg. %"
        shXL2.Cells(xChartRowTerm1, 3).Value = "Class Top %"
        shXL2.Cells(xChartRowTerm1, 4).Value = "Student %"
        For r = 0 To dtGraphTerm1.Rows.Count - 1
            xChartRowTerm1 += 1
            shXL2.Cells(xChartRowTerm1, 1).Value = dtGraphTerm1.Rows(r)("SubjectName")
            shXL2.Cells(xChartRowTerm1, 2).Value = dtGraphTerm1.Rows(r)("AvgPer")
            shXL2.Cells(xChartRowTerm1, 3).Value = dtGraphTerm1.Rows(r)("MaxPer")
            shXL2.Cells(xChartRowTerm1, 4).Value = dtGraphTerm1.Rows(r)("MarkInPer")
        Next
        ' With fewer than five subjects, blank rows are added and become empty categories. For
        ' example, 3 subjects gives indices 3 to 4, which adds 2 blank rows.
        If dtGraphTerm1.Rows.Count - 1 < 4 Then
            For rest = dtGraphTerm1.Rows.Count To 4
                xChartRowTerm1 += 1
                shXL2.Cells(xChartRowTerm1, 1).Value = ""
                shXL2.Cells(xChartRowTerm1, 2).Value = ""
                shXL2.Cells(xChartRowTerm1, 3).Value = ""
                shXL2.Cells(xChartRowTerm1, 4).Value = ""
            Next
        End If
        ' xrow2 is the last data or padding row, and xChartRowTerm1 ends one row past it.
        Dim xrow2 As Int64 = xChartRowTerm1
        xChartRowTerm1 += 1
        Dim oCharts As Excel.ChartObjects
        Dim oChartObj As Excel.ChartObject
        Dim oChart As Excel.Chart
        Dim xlRange As Excel.Range


        oCharts = shXL.ChartObjects
        ' The chart sits 0.5 cm from the left, and its top lines up with the tall row set above.
        oChartObj = oCharts.Add(appXL.CentimetersToPoints(Val(0.5)), shXL.Cells(xrow, 3).Top, appXL.CentimetersToPoints(Val(cm)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))

        oChart = oChartObj.Chart


        ' For example, with 3 subjects starting at row 10, the range is A10:D15: the header is row
        ' 10, subjects are rows 11–13 and padding is rows 14–15.
        xlRange = shXL2.Range("A" & xcol, "D" & xrow2)
        oChart.SetSourceData(xlRange)
        oChart.ChartType = Excel.XlChartType.xlColumnClustered

        Dim oAxis As Excel.Axis

        oAxis = DirectCast(oChartObj.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary), Excel.Axis)
        oAxis.MinimumScale = 0
        oAxis.MaximumScale = 100

        'Color the bars on the chart
        If rdbPattern.Checked = True Then
            ' Series 1 to 3 follow the Avg, Top and Student columns and share one colour, so only
            ' their pattern numbers tell them apart.
            If dtGraphTerm1.Rows.Count > 0 Then
                oChart.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                oChart.SeriesCollection(1).Interior.Pattern = 14
                oChart.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                oChart.SeriesCollection(2).Interior.Pattern = 12
                oChart.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                oChart.SeriesCollection(3).Interior.Pattern = 10
            End If
        End If
    End Sub
End Class
