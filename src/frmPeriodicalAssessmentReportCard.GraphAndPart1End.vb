' Builds the closing parts of a per-student report card on Excel worksheets through Office
' interop: a clustered column chart of percentages, then the grade legend, remarks, signatures,
' date and footer. insertGraph either charts a range already laid out on the second sheet, or
' first writes subject, class-average and student percentages from dtGraph onto the third sheet
' and charts those rows. exportPart1EndSection appends its rows below xRow and returns the row
' after the page break it adds. Both functions advance the form's image counter and progress bar
' (60 to 90 percent) and reuse the shared rgbColor string.
Imports System.Data.SqlClient
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

#Region "Insert Graph"
    ''' <summary>
    ''' Returns xChartRow, the next free row on the third sheet. Only the second branch moves it, so
    ''' the first branch hands it back unchanged.
    ''' </summary>
    Private Function insertGraph(shXl As Worksheet, shXL2 As Worksheet, shXL3 As Worksheet, xChartRow As Long, xGraphStartRange As Integer, xGraphEndRange As Integer, xGraphTotalCol As Integer, xGraphStartRow As Integer, studName As String) As Integer
        If rdbPerformanceGraph.Checked = True Then
            Dim oChartObjects As ChartObjects = shXl.ChartObjects
            ' The chart's left edge comes from centimetres typed on the form, converted to points.
            ' Its top lines up with column 9 of xGraphStartRow, and its width and height also come
            ' from the form.
            Dim oChartObject As ChartObject = oChartObjects.Add(appXL.CentimetersToPoints(CDbl(txtGraphLeft.Text)), shXl.Cells(xGraphStartRow, 9).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
            imgNo += 1
            Dim oChart As Microsoft.Office.Interop.Excel.Chart = oChartObject.Chart
            ' Takes column A through the column getExcelColumnChar gives for xGraphTotalCol, over
            ' rows xGraphStartRange to xGraphEndRange prepared on the second sheet.
            Dim oRange As Range = shXL2.Range("A" & xGraphStartRange, getExcelColumnChar(xGraphTotalCol) & xGraphEndRange)
            oChart.SetSourceData(oRange)
            oChart.ChartType = XlChartType.xlColumnClustered

            Dim xaxis As Axis = oChartObject.Chart.Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary)
            ' Pinning the value axis to 0–100 keeps percentage bars on the same scale on every
            ' card, whatever the data's maximum.
            xaxis.MinimumScale = 0
            xaxis.MaximumScale = 100
            xGraphRow += 1

            If rdbPattern.Checked = True Then
                Dim xPatternValue As Integer = 10
                ' Sets one series per assessment row, all the same brown with patterns 10, 11, 12
                ' and so on. Series are told apart by pattern rather than colour.
                For i As Integer = 0 To dtAssessment.Rows.Count - 1 Step 1
                    oChart.SeriesCollection(i + 1).Interior.Color = RGB(151, 71, 6)
                    oChart.SeriesCollection(i + 1).Interior.Pattern = xPatternValue
                    xPatternValue += 1
                Next
            End If
        Else
            ' Keeps the header row so the charted range includes the "Class Avg.%" and "Student %"
            ' labels as series names.
            Dim xGraphRow As Integer = xChartRow
            shXL3.Cells(xChartRow, 2).Value = "Class Avg.%"
            shXL3.Cells(xChartRow, 3).Value = "Student %"
            ' With xChartRow 10 and three subjects, the header goes in row 10 and data in rows
            ' 11–13. The chart range is A10:C13 and the function returns 14.
            For i As Integer = 0 To dtGraph.Rows.Count - 1 Step 1
                xChartRow += 1
                shXL3.Cells(xChartRow, 1).Value = dtGraph.Rows(i)("SubjectName")
                shXL3.Cells(xChartRow, 2).Value = dtGraph.Rows(i)("AvgPer")
                shXL3.Cells(xChartRow, 3).Value = dtGraph.Rows(i)("MarkInPer")
            Next
            Dim xChartEndRow As Long = xChartRow
            ' The row after the data becomes the return value, so the next call writes below this
            ' block.
            xChartRow += 1
            Dim oChartObjects As ChartObjects = shXl.ChartObjects
            Dim oChartObject As ChartObject = oChartObjects.Add(appXL.CentimetersToPoints(CDbl(txtGraphLeft.Text)), shXl.Cells(xGraphStartRow, 9).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
            imgNo += 1
            Dim oChart As Microsoft.Office.Interop.Excel.Chart = oChartObject.Chart
            Dim oRange As Range = shXL3.Range("A" & xGraphRow, "C" & xChartEndRow)
            oChart.SetSourceData(oRange)
            oChart.ChartType = XlChartType.xlColumnClustered

            Dim xaxis As Axis = oChartObject.Chart.Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary)
            xaxis.MinimumScale = 0
            xaxis.MaximumScale = 100
            If rdbPattern.Checked = True Then
                ' This table always has exactly two series: class average gets pattern 14 and
                ' student gets pattern 12.
                oChart.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                oChart.SeriesCollection(1).Interior.Pattern = 14
                oChart.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                oChart.SeriesCollection(2).Interior.Pattern = 12
            End If
        End If
        pgbTermRC.Value = 60
        lblProgressPercentage.Text = "60 % of " + studName
        Return xChartRow
    End Function
    Private Function exportPart1EndSection(shXl As Worksheet, xRow As Integer, xlEndColum As String, xlEndBorderCol As String, admNo As String, studName As String, xlTearcherStartCol As Integer, xlTearcherEndCol As Integer, xlParentStartCol As Integer, xlParentEndCol As Integer, xlPrincipalStartCol As Integer, xlPrincipalEndCol As Integer)
        ' Each section starts after a 2.25-point spacer row, which works as a thin gap between
        ' bands.
        xRow += 1
        shXl.Rows(xRow).RowHeight = 2.25
        xRow += 1
        ' The grade legend appears only when the mark-only option is off.
        If chkShowMarkOnly.Checked <> True Then
            ' Column C is filled orange as a section marker, and the heading runs from column D to
            ' the end column.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shXl, "D" & xRow, xlEndColum & xRow,
              True, True,
              11, False,
              "Grade Description",
              False, rgbColor)
            xRow += 1
            Dim xString As String = ""
            If dtGradeDetails.Rows.Count > 0 Then
                For i As Integer = 0 To dtGradeDetails.Rows.Count - 1 Step 1
                    ' For two grades, this builds text like "A : 90-100, B : 80-89", with no comma
                    ' after the last entry.
                    xString += dtGradeDetails.Rows(i)("GradeName") & " : " & dtGradeDetails.Rows(i)("MinPercentage") & "-" & dtGradeDetails.Rows(i)("MaxPercentage")
                    If i <> dtGradeDetails.Rows.Count - 1 Then
                        xString += ", "
                    End If
                Next
                rgbColor = "231,227,249"
                ' The legend text covers two rows, row xRow to xRow + 1, and is wrapped so long
                ' lists fit.
                setCellValues(shXl, "C" & xRow, xlEndColum & xRow + 1,
                  True, False,
                  10, True,
                  xString,
                  True, rgbColor)
                shXl.Range("C" & xRow, xlEndColum & xRow + 1).WrapText = True
            End If
            ' Skips the two legend rows even when dtGradeDetails is empty, so the spacing stays
            ' the same either way.
            xRow += 2
            shXl.Rows(xRow).RowHeight = 2.25
            xRow += 1
        End If
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        rgbColor = "177,160,199"
        pgbTermRC.Value = 70
        lblProgressPercentage.Text = "70 % of " + studName
        setCellValues(shXl, "D" & xRow, xlEndColum & xRow,
          True, True,
          11, False,
          "Remarks",
          False, rgbColor)
        xRow += 1
        ' An empty or non-numeric height falls back to 2 cm.
        Dim remarksHeight As Double
        If txtRemarksHeight.Text = "" OrElse Not Double.TryParse(txtRemarksHeight.Text, remarksHeight) Then
            shXl.Range("C" & xRow, xlEndColum & xRow).RowHeight = appXL.CentimetersToPoints(2)
        Else
            shXl.Range("C" & xRow, xlEndColum & xRow).RowHeight = appXL.CentimetersToPoints(remarksHeight)
        End If
        rgbColor = "231,227,249"
        If chkRemarks.Checked = True Then
            If dtRemarks.Rows.Count > 0 Then
                ' Uses the first remark whose AdmissionNo matches. When no row matches, the table
                ' is empty, or remarks are turned off, the cell is still written empty with the
                ' same fill, so the remarks box always appears.
                Dim drRow() As DataRow = dtRemarks.Select("AdmissionNo=" & admNo)
                If drRow.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, xlEndColum & xRow,
                   True, False,
                   10, False,
                   drRow(0)("TrialRemarks"),
                   True, rgbColor)
                Else
                    setCellValues(shXl, "C" & xRow, xlEndColum & xRow,
                           True, False,
                           10, False,
                           "",
                           True, rgbColor)
                End If
            Else
                setCellValues(shXl, "C" & xRow, xlEndColum & xRow,
                               True, False,
                               10, False,
                               "",
                               True, rgbColor)
            End If
        Else
            setCellValues(shXl, "C" & xRow, xlEndColum & xRow,
                               True, False,
                               10, False,
                               "",
                               True, rgbColor)
        End If
        xRow += 1

        shXl.Rows(xRow).RowHeight = 2.25
        xRow += 1

        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        rgbColor = "177,160,199"
        pgbTermRC.Value = 80
        lblProgressPercentage.Text = "80 % of " + studName
        setCellValues(shXl, "D" & xRow, xlEndColum & xRow,
         True, True,
         11, False,
         "Signature of",
         False, rgbColor)
        ' Signature images sit two rows below the heading, each 100 by 30 points. The principal's
        ' goes at xlPrincipalStartCol and the class teacher's at column 4. Both paths advance four
        ' rows in total, so the label row lands in the same place.
        If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
            xRow += 2
            If chkPrinciSignature.Checked = True Then
                shXl.Shapes.AddPicture(signaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, shXl.Cells(xRow, xlPrincipalStartCol).Left, shXl.Cells(xRow, xlPrincipalStartCol).Top, 100, 30)
                imgNo += 1
            End If
            If chkClassTeacherSignature.Checked = True Then
                shXl.Shapes.AddPicture(classTeacherSignaturePath, MsoTriState.msoFalse, MsoTriState.msoTrue, shXl.Cells(xRow, 4).Left, shXl.Cells(xRow, 4).Top, 100, 30)
                imgNo += 1
            End If
            xRow += 2
        Else
            xRow += 4
        End If
        rgbColor = "255,255,255"
        ' Three labels share one row, each spanning the column range passed in for its signer. The
        ' principal's label comes from headoftheInstitution.
        setCellValues(shXl, getExcelColumnChar(xlTearcherStartCol) & xRow, getExcelColumnChar(xlTearcherEndCol) & xRow,
         True, True,
         10, True,
         "Class Teacher",
         False, rgbColor)

        setCellValues(shXl, getExcelColumnChar(xlParentStartCol) & xRow, getExcelColumnChar(xlParentEndCol) & xRow,
         True, True,
         10, True,
         "Parent",
         False, rgbColor)

        setCellValues(shXl, getExcelColumnChar(xlPrincipalStartCol) & xRow, getExcelColumnChar(xlPrincipalEndCol) & xRow,
         True, True,
         10, True,
         headoftheInstitution,
         False, rgbColor)

        If chkShowMarkOnly.Checked <> True Then
            ' Only in the full layout is the principal's label aligned left.
            shXl.Range(getExcelColumnChar(xlPrincipalStartCol) & xRow, getExcelColumnChar(xlPrincipalStartCol) & xRow).HorizontalAlignment = XlHAlign.xlHAlignLeft
        End If

        xRow += 2
        shXl.Range("C" & xRow, xlEndColum & xRow).Interior.Color = RGB(231, 227, 249)
        ' showdate is compared as a string, so only the exact text "True" shows the date.
        If showdate = "True" Then
            shXl.Cells(xRow, 4).Value = "Date :"
            With shXl.Range("E" & xRow, "G" & xRow)
                .Merge()
                ' The current date is written in the machine culture's short format, in merged
                ' cells E to G.
                .Value = DateTime.Now.ToShortDateString()
                .HorizontalAlignment = XlHAlign.xlHAlignLeft
            End With
        End If
        xRow += 2
        ' A merged, dark-filled band separates the signature area from the footer line.
        shXl.Range("C" & xRow, xlEndColum & xRow).Merge()
        shXl.Range("C" & xRow, xlEndColum & xRow).Interior.Color = RGB(100, 76, 128)
        xRow += 1
        rgbColor = "255, 255, 255"
        setCellValues(shXl, "C" & xRow, xlEndColum & xRow,
          True, False,
          8, False,
          "Brightwave Edutech",
          False, rgbColor)
        shXl.Range("C" & xRow, xlEndColum & xRow).HorizontalAlignment = XlHAlign.xlHAlignRight
        xRow += 1
        ' Fills the left border column and the end border column from xRowBorderValue down to this
        ' row, then the bottom row, closing a frame around the card.
        shXl.Range("A" & xRowBorderValue, "A" & xRow).Interior.Color = RGB(204, 192, 218)
        shXl.Range(xlEndBorderCol & xRowBorderValue, xlEndBorderCol & xRow).Interior.Color = RGB(204, 192, 218)
        shXl.Range("A" & xRow, xlEndBorderCol & xRow).Interior.Color = RGB(204, 192, 218)
        ' The page break goes under the bottom border, so the following content starts on a new
        ' printed page. The returned row is the first one after the break.
        shXl.HPageBreaks.Add(shXl.Range("A" & xRow + 1))
        xRow += 1
        pgbTermRC.Value = 90
        lblProgressPercentage.Text = "90 % of " + studName
        Return xRow
    End Function

#End Region
End Class
