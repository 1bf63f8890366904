' Writes one periodical assessment's mark table for a single student into an Excel report-card
' worksheet and returns the last row it used. A title row and a header row come first, then one
' row per promotion subject with per-assessment marks, a total and a percentage, then a summed
' Total row, then an optional block of additional subjects that stay out of that sum. Along the
' way it writes short subject and assessment labels and percentage marks to a second worksheet at
' the shared xGraphRow and xGraphCol positions, appends one dtGraph row per promotion subject, and
' moves the progress bar from 30 to 50. The caller must fill the data tables and position
' xGraphRow and xGraphCol beforehand, since this code only advances them.
Imports Microsoft.Reporting.WinForms
Imports System.Math
Imports Microsoft.Office.Interop
Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xEndRow is a column letter, not a row number; it is joined with row numbers to form the
    ''' right edge of every full-width range. The returned value is the last row written, so the
    ''' caller can place the next block below it.
    ''' </summary>
    Private Function PTOrNBOrSE_Mark_Only_Table(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal xEndRow As String,
                                        ByVal admNo As String, ByVal shXL2 As Excel.Worksheet, ByVal studName As String) As Integer
        Dim dr() As DataRow, drT() As DataRow, drSO() As DataRow, r() As DataRow, r1() As DataRow
        Dim gr1, total1, k, t1, t2 As Integer, t, t_q, tPer As Decimal
        ' rgbColor is a shared field read by setCellValues, so each assignment sets the fill for
        ' the calls that follow until the next one.
        rgbColor = "204,192,218"
        ' Kept so the borders drawn at the end start at the title row.
        Dim xStartRow As Integer = xRow
        ' The title row spans C to xEndRow and shows the selected periodical assessment's text.
        setCellValues(shXl, "C" & xRow, xEndRow & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)
        xRow += 1
        shXl.Rows(xRow).RowHeight = 26.25
        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)

        shXl.Range("C" & xRow, xEndRow & xRow).Interior.Color = RGB(231, 227, 241)


        ' Assessment columns start at column 7 (G), right after the subject name merged across C
        ' to F; c and xAColChar both begin there.
        Dim c As Integer = 7
        Dim p As Integer
        Dim t_t, t_e As Integer
        Dim xAColChar As Integer = 7
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 " & "% of " & studName
        If dtAssessment.Rows.Count > 0 Then
            rgbColor = "231,227,241"
            For k = 0 To dtAssessment.Rows.Count - 1
                ' Each header cell holds the short name above its ConvertScore in brackets, so the
                ' next line turns on WrapText to show the line break.
                setCellValues(shXl, getExcelColumnChar(xAColChar) & xRow, getExcelColumnChar(xAColChar) & xRow, False, True, 10, True, dtAssessment.Rows(k)("AssessmentShort") & vbNewLine & "(" & dtAssessment.Rows(k)("ConvertScore") & ")", True, rgbColor)
                shXl.Range(getExcelColumnChar(xAColChar) & xRow, getExcelColumnChar(xAColChar) & xRow).WrapText = True
                xAColChar += 1
                ' The same short names go across the graph sheet at the current xGraphRow, one
                ' column each.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(k)("AssessmentShort")
                xGraphCol += 1
            Next
            setCellValues(shXl, getExcelColumnChar(xAColChar) & xRow, getExcelColumnChar(xAColChar) & xRow, False, True, 10, True, "Total" + vbNewLine + "(" & PTOrNBorSE_Total_Mark & ")", True, rgbColor)
            ' p is the Total column and t_e the percentage column just after the last assessment.
            ' With three assessments, marks go to G, H and I, Total to J (10) and % to K (11).
            ' Both stay 0 when dtAssessment is empty.
            p = xAColChar

            xAColChar += 1
            setCellValues(shXl, getExcelColumnChar(xAColChar) & xRow, getExcelColumnChar(xAColChar) & xRow, False, True, 10, True, "%", True, rgbColor)
            t_e = xAColChar
        End If

        ' First data row; the Total row later sums column p from here down.
        Dim intAssStart As Integer = xRow + 1

        Dim xVal As Integer
        ' Set once any mark is found and never cleared, so after the first subject with a mark
        ' only the drT check decides whether later Total cells are blanked.
        Dim xCheckStudentMark As Boolean = False
        ' Only subjects flagged for promotion feed the summed Total row and dtGraph; the rest are
        ' written in the additional block further down.
        r = dtSubjects.Select("ConsiderPromotion='Y'")
        For i As Integer = 0 To r.Length - 1
            ' A student-specific option row, when present, supplies the subject name and short
            ' name instead of the dtSubjects ones, and changes how graph values are matched.
            drSO = dtStudentOptionDetails.Select("CourseSubjectId=" & r(i)("CourseSubjectId") & " AND " &
                                                                "AdmissionNo=" & admNo)
            xRow += 1
            ' The graph sheet moves down one row per promotion subject, in step with the report
            ' sheet.
            xGraphRow += 1
            If drSO.Length > 0 Then
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drSO(0)("SubjectName"), False, rgbColor)

                shXL2.Cells(xGraphRow, 1).Value = drSO(0)("ShortName")
                ' With an option row, graph values are matched by course subject and subject id.
                r1 = dtGraphValues.Select("CourseSubjectId=" & strSQL(drSO(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drSO(0)("SubjectId")))
            Else
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, r(i)("SubjectName"), False, rgbColor)

                shXL2.Cells(xGraphRow, 1).Value = r(i)("ShortName")
                ' Without an option row, graph values are matched by subject name.
                r1 = dtGraphValues.Select("SubjectName=" & strSQL(r(i)("SubjectName")))
            End If

            shXl.Range("C" & xRow, xEndRow & xRow).Interior.Color = RGB(204, 192, 218)
            xVal = 0
            drT = Nothing
            ' Graph-sheet marks start at column 2, after the short-name label in column 1.
            xGraphCol = 2
            rgbColor = "242,220,219"
            ' Column j and xVal advance together, so column G gets assessment 0, H gets assessment
            ' 1 and so on.
            For j As Integer = c To (dtAssessment.Rows.Count + c - 1)
                'Mark
                For k = xVal To dtAssessment.Rows.Count - 1
                    ' The inner loop always exits on its first pass, so it looks up only
                    ' assessment xVal. A found row writes Mark (blank when DBNull) and sends
                    ' MarkInPer to the graph sheet; a missing row writes blanks to both.
                    dr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & r(i)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(k)("AssessmentId"))
                    If dr.Length > 0 Then
                        xCheckStudentMark = True
                        setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(dr(0)("Mark")), "", dr(0)("Mark")), False, rgbColor)

                        shXL2.Cells(xGraphRow, xGraphCol).Value = dr(0)("MarkInPer")
                        ' drT keeps the latest assessment row found for this subject; its
                        ' TotalMark and TotalMarkInPer fill the Total and % cells.
                        drT = dr
                        Exit For
                    Else
                        setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)

                        shXL2.Cells(xGraphRow, xGraphCol).Value = ""
                        Exit For
                    End If
                Next
                'Total
                If xCheckStudentMark Then
                    ' The Total and % cells are rewritten on every assessment column, so what
                    ' remains comes from the last assessment that had a mark, or is blank when
                    ' none had one.
                    If drT IsNot Nothing Then
                        setCellValues(shXl, getExcelColumnChar(p) & xRow, getExcelColumnChar(p) & xRow, False, False, 11, True, IIf(IsDBNull(drT(0)("TotalMark")), "", drT(0)("TotalMark")), False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(t_e) & xRow, getExcelColumnChar(t_e) & xRow, False, False, 11, True, IIf(IsDBNull(drT(0)("TotalMarkInPer")), "", drT(0)("TotalMarkInPer")), False, rgbColor)
                    Else
                        setCellValues(shXl, getExcelColumnChar(p) & xRow, getExcelColumnChar(p) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(t_e) & xRow, getExcelColumnChar(t_e) & xRow, False, False, 11, True, "", False, rgbColor)
                    End If
                Else
                    setCellValues(shXl, getExcelColumnChar(p) & xRow, getExcelColumnChar(p) & xRow, False, False, 11, True, "", False, rgbColor)
                    setCellValues(shXl, getExcelColumnChar(t_e) & xRow, getExcelColumnChar(t_e) & xRow, False, False, 11, True, "", False, rgbColor)
                End If
                xGraphCol += 1

                xVal += 1
            Next

            ' Unlike the per-assessment lookup, this filter ignores the periodical assessment, so
            ' the first row for the subject from any assessment supplies the chart's MarkInPer.
            Dim dr1() As DataRow = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                             And SubjectId=" & r(i)("SubjectId"))

            ' One chart row per promotion subject. When dtGraphValues has no match, MaxPer and
            ' AvgPer are blank strings and the label falls back to the option or subject short
            ' name.
            dtGraph.Rows.Add()
            gr1 = dtGraph.Rows.Count - 1
            If r1.Length > 0 Then
                dtGraph.Rows(gr1)("SubjectName") = r1(0)("ShortName")
                dtGraph.Rows(gr1)("MaxPer") = r1(0)("MaxMark")
                dtGraph.Rows(gr1)("AvgPer") = r1(0)("AvgMark")
            Else
                If drSO.Length > 0 Then
                    dtGraph.Rows(gr1)("SubjectName") = drSO(0)("ShortName")
                Else
                    dtGraph.Rows(gr1)("SubjectName") = r(i)("ShortName")
                End If
                dtGraph.Rows(gr1)("MaxPer") = ""
                dtGraph.Rows(gr1)("AvgPer") = ""
            End If

            If dr1.Length > 0 Then
                dtGraph.Rows(gr1)("MarkInPer") = Val(dr1(0)("TotalMarkInPer"))
            Else
                dtGraph.Rows(gr1)("MarkInPer") = 0
            End If
            ' Each promotion subject adds 2 to the progress, so the third subject shows 36.
            pgbTermRC.Value = 30 + ((i + 1) * 2)
            lblProgressPercentage.Text = 30 + ((i + 1) * 2) & " " & "% of " & studName
        Next
        ' t1 and t2 span the Total and % columns, but the j += 1 inside the loop makes it run once
        ' with j = p, so only the Total column is summed.
        t1 = p
        t2 = t1 + 1

        xRow += 1
        ' total1 is the Total row itself; its column p is still empty when summed, so it adds 0.
        total1 = xRow

        pgbTermRC.Value = 45
        lblProgressPercentage.Text = "45 " & "% of " & studName
        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Total", False, rgbColor)

        shXl.Range("C" & xRow, xEndRow & xRow).Interior.Color = RGB(228, 223, 236)

        For j As Integer = t1 To t2
            For i As Integer = intAssStart To total1
                With CType(shXl.Cells(i, j), Excel.Range)
                    ' Empty or non-numeric cells, such as the blanks written for missing marks,
                    ' count as 0.
                    If .Value = Nothing Then
                        t_q = 0
                    ElseIf Not IsNumeric(.Value) Then
                        t_q = 0
                    Else
                        t_q = Convert.ToDecimal(.Value)
                    End If
                End With
                t += t_q
            Next
            'Total Mark
            setCellValues(shXl, getExcelColumnChar(p) & xRow, getExcelColumnChar(p) & xRow, False, True, 10, True, getOriginalVal(t), False, rgbColor)
            ' The maximum is the Total header value times the number of promotion subjects. For
            ' example, 50 × 4 = 200, and a summed total of 160 gives 80%. A zero total mark or no
            ' promotion subjects makes t_t 0, and the percentage is then 0. t_t is an
            ' Integer, so a fractional total mark is rounded.
            t_t = PTOrNBorSE_Total_Mark * r.Length
            tPer = If(t_t = 0, 0D, t / t_t * 100)

            'Total Mark Percent
            setCellValues(shXl, getExcelColumnChar(t_e) & xRow, getExcelColumnChar(t_e) & xRow, False, True, 10, True, ourRound(tPer), False, rgbColor)
            j += 1
            t = 0
        Next

        ' Non-promotion subjects are listed below the Total row, so they stay out of its sum and
        ' get no dtGraph row.
        Dim r2() As DataRow = dtSubjects.Select("ConsiderPromotion='N'")
        If r2.Length > 0 Then
            xRow += 1
            ' A 2.25-point spacer row separates the blocks; the orange cell in column C marks the
            ' section whose title spans D to xEndRow.
            shXl.Rows(xRow).RowHeight = 2.25
            xRow += 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"

            setCellValues(shXl, "D" & xRow, xEndRow & xRow, True, True, 11, False, "Additional Subjects", False, rgbColor)

            For i As Integer = 0 To r2.Length - 1
                drSO = dtStudentOptionDetails.Select("CourseSubjectId=" & r2(i)("CourseSubjectId") & " AND " &
                                                                    "AdmissionNo=" & admNo)
                xRow += 1
                If drSO.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drSO(0)("SubjectName"), False, rgbColor)

                    ' Here the graph sheet row advances only when an option row exists, and no
                    ' marks are sent to it for these subjects.
                    xGraphRow += 1
                    shXL2.Cells(xGraphRow, 1).Value = drSO(0)("ShortName")
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, r2(i)("SubjectName"), False, rgbColor)

                End If
                shXl.Range("C" & xRow, xEndRow & xRow).Interior.Color = RGB(204, 192, 218)
                xVal = 0
                drT = Nothing
                xGraphCol = 2
                rgbColor = "242,220,219"
                ' Same column-to-assessment pairing and Total/% filling as in the promotion block,
                ' without the graph-sheet writes.
                For j As Integer = c To (dtAssessment.Rows.Count + c - 1)
                    'Mark
                    For k = xVal To dtAssessment.Rows.Count - 1
                        dr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & r2(i)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(k)("AssessmentId"))
                        If dr.Length > 0 Then
                            xCheckStudentMark = True
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(dr(0)("Mark")), "", dr(0)("Mark")), False, rgbColor)
                            drT = dr
                            Exit For
                        Else
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)

                            Exit For
                        End If
                    Next
                    'Total
                    If xCheckStudentMark Then
                        If drT IsNot Nothing Then
                            setCellValues(shXl, getExcelColumnChar(p) & xRow, getExcelColumnChar(p) & xRow, False, False, 11, True, IIf(IsDBNull(drT(0)("TotalMark")), "", drT(0)("TotalMark")), False, rgbColor)
                            setCellValues(shXl, getExcelColumnChar(t_e) & xRow, getExcelColumnChar(t_e) & xRow, False, False, 11, True, IIf(IsDBNull(drT(0)("TotalMarkInPer")), "", drT(0)("TotalMarkInPer")), False, rgbColor)
                        Else
                            setCellValues(shXl, getExcelColumnChar(p) & xRow, getExcelColumnChar(p) & xRow, False, False, 11, True, "", False, rgbColor)
                            setCellValues(shXl, getExcelColumnChar(t_e) & xRow, getExcelColumnChar(t_e) & xRow, False, False, 11, True, "", False, rgbColor)
                        End If
                    Else
                        setCellValues(shXl, getExcelColumnChar(p) & xRow, getExcelColumnChar(p) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(t_e) & xRow, getExcelColumnChar(t_e) & xRow, False, False, 11, True, "", False, rgbColor)
                    End If
                    xVal += 1
                Next
            Next
        End If

        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 " & "% of " & studName

        'Draw
        Dim k1 As Integer = xRow
        rgbColor = "166,166,166"
        ' Borders cover every row from the title to the last row written; newTabulation widens
        ' them from column 11 (K) to column 12 (L).
        If newTabulation Then
            xlDrawLines(shXl, xStartRow, k1, 3, 12, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            xlDrawLines(shXl, xStartRow, k1, 3, 11, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If

        ' The last row written, inside the bordered area.
        Return xRow

    End Function

End Class
