' Builds the graph section and a student heading band of an Excel report card. singlePageGraph
' copies each term's subject percentages from dtGraphTerm1 and dtGraphTerm2 into a data area on
' shXL2, then places clustered column charts on shXL that read that data. secondPageStudDetails
' writes a spacer row, an identity line and a coloured band. Both methods advance the caller's
' ByRef row counters, so repeated calls stack their output downward. Both also rely on form-level
' state: rgbColor, imgNo, appXL, the course and term flags, and the checkbox choices.
Imports Microsoft.Office.Interop

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xrow is the current row on the report sheet. xChartRowTerm1 and xChartRowTerm2 are the next
    ''' free rows in the term-1 and term-2 data tables on shXL2. innerBorderEnd is the column letter
    ''' where the title cells end.
    ''' </summary>
    Private Sub singlePageGraph(shXL As Excel.Worksheet, shXL2 As Excel.Worksheet, ByRef xrow As Integer,
                                ByRef xChartRowTerm1 As Long, ByRef xChartRowTerm2 As Long, innerBorderEnd As String)
        ' Holds the header row of whichever data block is being charted; the term-2 block reuses
        ' it.
        Dim startXGraphTerm1 As Integer
        Dim endXDataTerm1 As Long
        Dim endChartRowTerm1 As Integer
        ' xchartLength and xchartLength2 are passed to ChartObjects.Add as the left offset in
        ' centimetres. ychartHeight and ychartHeight2 are passed as the width, not the height.
        Dim xchartLength As Decimal
        Dim ychartHeight As Decimal
        Dim xchartLength2 As Decimal
        Dim ychartHeight2 As Decimal
        'Landscape view co-ordinates
        If showSingleTermFor9And10 = True And confirmCourse9Or10 = True Then
            If chkGradeOnly.Checked = True Then

                If rdbPromotionGrade.Checked = True Then
                    xchartLength = 0.5
                    ychartHeight = 18.7
                    xchartLength2 = 0.5
                    ychartHeight2 = 18.7
                Else
                    xchartLength = 0.5
                    ychartHeight = 19.85
                    xchartLength2 = 0.5
                    ychartHeight2 = 19.85
                End If

            Else
                If rdbPromotionGrade.Checked = True Then
                    xchartLength = 0.5
                    ychartHeight = 18.8
                    xchartLength2 = 0.5
                    ychartHeight2 = 18.8
                Else
                    xchartLength = 0.5
                    ychartHeight = 18.7
                    xchartLength2 = 0.5
                    ychartHeight2 = 18.7
                End If

            End If
        ElseIf newTabulation Then
            xchartLength = 0.5
            xchartLength2 = 9.5
            ychartHeight = 9.0
            ychartHeight2 = 10.65
        Else
            xchartLength = 0.5
            xchartLength2 = 10.2
            ychartHeight = 9.7
            ychartHeight2 = 9.0
        End If


        'Portrait view co-ordinates
        If chkShowTools.Checked = False Then
            If chkGraph.Checked = True Then
                xrow += 1
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                    If cboTerm.SelectedValue = gcnstTerm1Id Then
                        Call setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 11, False, "Term-1", False, rgbColor, False)
                    Else
                        Call setCellValues(shXL, "C" & xrow, innerBorderEnd & xrow, True, True, 11, False, "Term-2", False, rgbColor, False)
                    End If
                Else
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "201,208,110"
                    Else
                        rgbColor = "255,255,255"
                    End If

                    Call setCellValues(shXL, "C" & xrow, "I" & xrow, True, True, 11, False, "Term-1", False, rgbColor, False)
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "253,203,61"
                    Else
                        rgbColor = "255,255,255"
                    End If

                    Call setCellValues(shXL, "J" & xrow, innerBorderEnd & xrow, True, True, 11, False, "Term-2", False, rgbColor, False)

                End If
                ' This row holds the charts. Its height is read in centimetres from
                ' txtGraphHeightPholder, and Val turns non-numeric text into 0.
                xrow += 1

                shXL.Rows(xrow).RowHeight() = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))

                'First open if term1
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True And cboTerm.SelectedValue = gcnstTerm1Id _
                    Or confirmCourse9Or10 = True And showSingleTermFor9And10 = False _
                    Or confirmCourse9Or10 = False Then
                    ' And binds tighter than Or, so the term-1 chart is drawn in every case except
                    ' single-term 9/10 mode with a term other than term 1 selected.
                    imgNo += 1
                    startXGraphTerm1 = xChartRowTerm1
                    ' Column A of the header row stays blank. Columns B to D become the three
                    ' series that SeriesCollection(1) to (3) style below.
                    shXL2.Cells(xChartRowTerm1, 2).Value = "Class Avg. %"
                    shXL2.Cells(xChartRowTerm1, 3).Value = "Class Top %"
                    shXL2.Cells(xChartRowTerm1, 4).Value = "Student %"

                    ' Each DataTable row becomes one category row: the subject name in column A
                    ' and its three percentages in B to D.
                    For curTermOne As Integer = 0 To dtGraphTerm1.Rows.Count - 1
                        xChartRowTerm1 += 1
                        shXL2.Cells(xChartRowTerm1, 1).Value = dtGraphTerm1.Rows(curTermOne).Item("SubjectName")
                        shXL2.Cells(xChartRowTerm1, 2).Value = dtGraphTerm1.Rows(curTermOne).Item("AvgPer")
                        shXL2.Cells(xChartRowTerm1, 3).Value = dtGraphTerm1.Rows(curTermOne).Item("MaxPer")
                        shXL2.Cells(xChartRowTerm1, 4).Value = dtGraphTerm1.Rows(curTermOne).Item("MarkInPer")
                    Next
                    endChartRowTerm1 = dtGraphTerm1.Rows.Count - 1
                    ' Tables with fewer than five subjects are padded with blank rows up to five
                    ' category rows; e.g. 3 subjects give endChartRowTerm1 = 2, and 2 To 3 adds 2
                    ' blank rows, while an empty table adds 5.
                    If endChartRowTerm1 < 4 Then
                        For extraChartRowTerm1 As Integer = endChartRowTerm1 To 3
                            xChartRowTerm1 += 1
                            shXL2.Cells(xChartRowTerm1, 1).Value = ""
                            shXL2.Cells(xChartRowTerm1, 2).Value = ""
                            shXL2.Cells(xChartRowTerm1, 3).Value = ""
                            shXL2.Cells(xChartRowTerm1, 4).Value = ""
                        Next
                    End If
                    ' The last data row closes the chart range. The counter then moves past the
                    ' block, so the next call writes its header on the following row.
                    endXDataTerm1 = xChartRowTerm1
                    xChartRowTerm1 += 1

                    Dim ch As Excel.ChartObject

                    ' The chart goes on the report sheet, but its data stays on shXL2. Its top is
                    ' aligned with column C of the chart row.
                    ch = CType(shXL.ChartObjects, Excel.ChartObjects).Add(appXL.CentimetersToPoints(Val(xchartLength)), shXL.Cells(xrow, 3).Top, appXL.CentimetersToPoints(Val(ychartHeight)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))

                    Dim chrt As Excel.Chart
                    Dim datarange As Excel.Range

                    chrt = ch.Chart
                    datarange = shXL2.Range("A" & startXGraphTerm1, "D" & endXDataTerm1)
                    chrt.SetSourceData(datarange)
                    chrt.ChartType = Excel.XlChartType.xlColumnClustered
                    Dim yAxisEleTerm1 As Excel.Axis = ch.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                    ' Fixing the value axis at 0 to 100 keeps both term charts on the same
                    ' percentage scale.
                    yAxisEleTerm1.MinimumScale = 0.0
                    yAxisEleTerm1.MaximumScale = 100.0


                    With chrt

                        ' Pattern styling runs only when real subject rows were written. All three
                        ' series share one colour and differ by pattern number.
                        If rdbPattern.Checked = True Then
                            If dtGraphTerm1.Rows.Count > 0 Then
                                .SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                                .SeriesCollection(1).Interior.Pattern = 14
                                .SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                                .SeriesCollection(2).Interior.Pattern = 12
                                .SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                                .SeriesCollection(3).Interior.Pattern = 10
                            End If
                        End If
                    End With
                End If

                'Second open if term2
                If confirmCourse9Or10 = True And showSingleTermFor9And10 = True And cboTerm.SelectedValue = gcnstTerm2Id _
                    Or confirmCourse9Or10 = True And showSingleTermFor9And10 = False _
                    Or confirmCourse9Or10 = False Then
                    imgNo += 1
                    startXGraphTerm1 = xChartRowTerm2
                    shXL2.Cells(xChartRowTerm2, 7).Value = "Class Avg. %"
                    shXL2.Cells(xChartRowTerm2, 8).Value = "Class Top %"
                    shXL2.Cells(xChartRowTerm2, 9).Value = "Student %"

                    For curTermOne As Integer = 0 To dtGraphTerm2.Rows.Count - 1
                        xChartRowTerm2 += 1
                        shXL2.Cells(xChartRowTerm2, 6).Value = dtGraphTerm2.Rows(curTermOne).Item("SubjectName")
                        shXL2.Cells(xChartRowTerm2, 7).Value = dtGraphTerm2.Rows(curTermOne).Item("AvgPer")
                        shXL2.Cells(xChartRowTerm2, 8).Value = dtGraphTerm2.Rows(curTermOne).Item("MaxPer")
                        shXL2.Cells(xChartRowTerm2, 9).Value = dtGraphTerm2.Rows(curTermOne).Item("MarkInPer")
                    Next
                    ' endChartRowTerm1 is reused for term 2 and pads the table to at least five
                    ' category rows, the same way as term 1.
                    endChartRowTerm1 = dtGraphTerm2.Rows.Count - 1
                    If endChartRowTerm1 < 4 Then
                        For extraChartRowTerm1 As Integer = endChartRowTerm1 To 3
                            xChartRowTerm2 += 1
                            shXL2.Cells(xChartRowTerm2, 6).Value = ""
                            shXL2.Cells(xChartRowTerm2, 7).Value = ""
                            shXL2.Cells(xChartRowTerm2, 8).Value = ""
                            shXL2.Cells(xChartRowTerm2, 9).Value = ""
                        Next
                    End If

                    endXDataTerm1 = xChartRowTerm2
                    xChartRowTerm2 += 1
                    Dim ch2 As Excel.ChartObject
                    ' The chart uses the second-chart offset and width but the same top as term 1,
                    ' so in two-term mode the charts line up in one row.
                    ch2 = CType(shXL.ChartObjects, Excel.ChartObjects).Add(appXL.CentimetersToPoints(Val(xchartLength2)), shXL.Cells(xrow, 3).Top, appXL.CentimetersToPoints(Val(ychartHeight2)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                    Dim chrt As Excel.Chart
                    Dim datarange As Excel.Range

                    chrt = ch2.Chart
                    datarange = shXL2.Range("F" & startXGraphTerm1, "I" & endXDataTerm1)
                    chrt.SetSourceData(datarange)
                    chrt.ChartType = Excel.XlChartType.xlColumnClustered
                    Dim yAxisEleTerm2 As Excel.Axis = ch2.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                    yAxisEleTerm2.MinimumScale = 0.0
                    yAxisEleTerm2.MaximumScale = 100.0

                    With chrt

                        If rdbPattern.Checked = True Then
                            If dtGraphTerm2.Rows.Count > 0 Then
                                .SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                                .SeriesCollection(1).Interior.Pattern = 14
                                .SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                                .SeriesCollection(2).Interior.Pattern = 12
                                .SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                                .SeriesCollection(3).Interior.Pattern = 10
                            End If
                        End If
                    End With
                End If
                'Second End if
            End If
        End If

    End Sub

    'Part of code for second page creation
    Private Sub secondPageStudDetails(shXl As Excel.Worksheet, ByRef xRow As Integer, admNo As String, name As String, _
                                       admNoActual As String, classs As String, classNo As String)
        ' rngFormatEnd is the last column of the merged text cells. The spacer fill below extends
        ' one column further.
        Dim rngFormatEnd As String
        ' A thin 10-point spacer row. It is coloured only when chkShowBorder is checked.
        shXl.Rows(xRow).RowHeight() = 10

        ' The end column depends on the layout: new tabulation single-term uses Q, new tabulation
        ' two-term uses R, and the other layout uses P.
        If newTabulation Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                rngFormatEnd = "Q"
                If chkShowBorder.Checked = True Then
                    shXl.Range("A" & xRow, "R" & xRow).Interior.Color = RGB(204, 192, 218)
                End If
            Else
                rngFormatEnd = "R"
                If chkShowBorder.Checked = True Then
                    shXl.Range("A" & xRow, "S" & xRow).Interior.Color = RGB(204, 192, 218)
                End If
            End If
        Else
            rngFormatEnd = "P"
            If chkShowBorder.Checked = True Then
                shXl.Range("A" & xRow, "Q" & xRow).Interior.Color = RGB(204, 192, 218)
            End If
        End If

        xRow += 1
        shXl.Rows(xRow).RowHeight() = 15
        rgbColor = "255,255,255"
        ' The identity line is admission number, name and class in brackets. For example, "123",
        ' "Name" and "IX" give "123 Name (IX)". It is right-aligned on a white fill.
        Call setCellValues(shXl, "C" & xRow, rngFormatEnd & xRow, True, False, 8, False, admNoActual & " " & name & " " & "(" & classs & ")", True, rgbColor, False)
        shXl.Range("C" & xRow, rngFormatEnd & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

        xRow += 1
        ' The next row is a coloured band with empty text. xRow is left on this band row, so the
        ' caller's next write must advance it first.
        rgbColor = "100, 76, 128"

        Call setCellValues(shXl, "C" & xRow, rngFormatEnd & xRow, True, True, 11, True, "", False, rgbColor, False)

    End Sub


End Class
