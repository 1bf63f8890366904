' Lays out one student's periodical-assessment grade table on a report worksheet and, alongside
' it, fills chart data on a second sheet and in the form's dtGraph table. Starting at the given
' row, it writes a title row and a header row of assessment columns, then one row per promotion
' subject and, when any exist, a block of additional subjects, and finally draws borders over the
' whole table. It relies on form-level state: rgbColor is overwritten before setCellValues calls,
' and xGraphRow and xGraphCol must already point at the graph sheet's header position because this
' code advances them. It returns the last row written so the caller can continue below the table.
Imports Microsoft.Office.Interop

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' admNo is spliced unquoted into DataTable filter expressions, so it has to be a value the
    ''' filter syntax accepts bare, such as a number.
    ''' </summary>
    Private Function PTOrNBOrSE_Grade_Table(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal xlEndColumn As String, ByVal admNo As String, ByVal shXL2 As Excel.Worksheet, ByVal studName As String) As Integer

        ' Kept so the border drawing at the end covers everything from the title row down.
        Dim xFirstRowOfTable As Integer = xRow

        rgbColor = "204,192,218"
        ' The title spans column C to xlEndColumn and shows the periodical assessment chosen in
        ' the combo box.
        setCellValues(shXl, "C" & xRow, xlEndColumn & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = 26.25
        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)
        shXl.Range("C" & xRow, "J" & xRow).Interior.Color = RGB(231, 227, 241)

        Dim xRow1, xRow2 As DataRow()
        Dim xAssessmentTotalGradeColumn As Integer
        ' Assessment columns start at column 7 (G). xAssessmentColumn moves across during the
        ' header loop, while xTotalGradeColumn stays fixed as the start column for the subject
        ' rows.
        Dim xTotalGradeColumn As Integer = 7
        Dim xAssessmentColumn As Integer = 7
        Dim xSubjectScoreDetailsRows() As DataRow
        Dim xTotalMarkRows() As DataRow
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & studName

        If dtAssessment.Rows.Count > 0 Then
            rgbColor = "231,227,241"
            For j = 0 To dtAssessment.Rows.Count - 1
                ' The header reads the short name, a line break, then the ConvertScore in
                ' brackets. Wrapping lets both lines show in the 26.25-high row.
                setCellValues(shXl, getExcelColumnChar(xAssessmentColumn) & xRow, getExcelColumnChar(xAssessmentColumn) & xRow, False, True, 10, True, dtAssessment.Rows(j)("AssessmentShort") & vbCrLf & "(" & dtAssessment.Rows(j)("ConvertScore") & ")", True, rgbColor)
                shXl.Range(getExcelColumnChar(xAssessmentColumn) & xRow, getExcelColumnChar(xAssessmentColumn) & xRow).WrapText = True
                xAssessmentColumn = xAssessmentColumn + 1

                ' Assessment names also go across the graph sheet's header row, starting at
                ' whatever xGraphCol the caller left.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(j)("AssessmentShort")
                xGraphCol += 1

            Next
            setCellValues(shXl, getExcelColumnChar(xAssessmentColumn) & xRow, getExcelColumnChar(xAssessmentColumn) & xRow, False, True, 10, True, "Total Grade", True, rgbColor)
            ' For example, three assessments fill G, H and I, and Total Grade lands in J (column
            ' 10). With no assessments this stays 0.
            xAssessmentTotalGradeColumn = xAssessmentColumn
        End If

        Dim xSubjectRows As DataRow()
        xSubjectRows = dtSubjects.Select("ConsiderPromotion='Y'")
        If xSubjectRows.Length > 0 Then
            For i = 0 To xSubjectRows.Length - 1

                xRow = xRow + 1
                Dim subjectAdd As Boolean = False
                ' A student option record, matched by course subject and admission number,
                ' supplies the subject name and short name this student actually takes.
                xRow1 = dtStudentOptionDetails.Select("CourseSubjectId=" & xSubjectRows(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                ' The graph sheet gets one row per promotion subject, in step with the worksheet
                ' rows.
                xGraphRow += 1
                If xRow1.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, CStr(xRow1(0)("SubjectName")), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = xRow1(0)("ShortName")
                    ' The class statistics are found by course subject and subject id when an
                    ' option record exists. Otherwise they are matched by subject name alone, as
                    ' at the Else branch.
                    xSubjectScoreDetailsRows = dtGraphValues.Select("CourseSubjectId=" & strSQL(xRow1(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(xRow1(0)("SubjectId")))
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, CStr(xSubjectRows(i)("SubjectName")), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = xSubjectRows(i)("ShortName")
                    xSubjectScoreDetailsRows = dtGraphValues.Select("SubjectName=" & strSQL(xSubjectRows(i)("SubjectName")))
                End If
                shXl.Range("C" & xRow, "J" & xRow).Interior.Color = RGB(204, 192, 218)
                Dim ct As Integer = 0
                xGraphCol = 2
                rgbColor = "242,220,219"
                ' Both branches of the inner loop exit on its first pass, so k always equals ct,
                ' which is j minus 7. For example, j = 8 gives k = 1, putting the second
                ' assessment in column H.
                For j = xTotalGradeColumn To dtAssessment.Rows.Count + xTotalGradeColumn - 1
                    For k = ct To dtAssessment.Rows.Count - 1
                        xRow2 = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & xSubjectRows(i)("SubjectId") &
                                                " And AssessmentId=" & dtAssessment.Rows(k)("AssessmentId"))
                        If xRow2.Length > 0 Then
                            subjectAdd = True
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(xRow2(0)("Grade")), "", xRow2(0)("Grade")), False, rgbColor)
                            ' The graph sheet gets the percentage mark under the same assessment
                            ' column whose grade appears on the report.
                            shXL2.Cells(xGraphRow, xGraphCol).Value = xRow2(0)("MarkInPer")

                            Exit For
                        Else
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)

                            shXL2.Cells(xGraphRow, xGraphCol).Value = ""
                            Exit For
                        End If
                    Next
                    ' subjectAdd stays True after the first match. The total column therefore ends
                    ' up with TotalGrade from the last assessment that had a mark, and it is blank
                    ' only when no assessment has one.
                    If subjectAdd Then
                        If xRow2.Length > 0 Then
                            setCellValues(shXl, getExcelColumnChar(xAssessmentTotalGradeColumn) & xRow, getExcelColumnChar(xAssessmentTotalGradeColumn) & xRow, False, False, 11, True, IIf(IsDBNull(xRow2(0)("TotalGrade")), "", xRow2(0)("TotalGrade")), False, rgbColor)
                        End If

                    Else
                        setCellValues(shXl, getExcelColumnChar(xAssessmentTotalGradeColumn) & xRow, getExcelColumnChar(xAssessmentTotalGradeColumn) & xRow, False, False, 11, True, "", False, rgbColor)
                    End If
                    xGraphCol += 1
                    ct = ct + 1
                Next
                ' This lookup has no periodical-assessment filter. The first matching row supplies
                ' the subject's overall percentage for the chart.
                xTotalMarkRows = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                             And SubjectId=" & xSubjectRows(i)("SubjectId"))

                ' One dtGraph row is added per promotion subject, in the same order as the report
                ' rows.
                dtGraph.Rows.Add()
                Dim rowGraph As Integer = dtGraph.Rows.Count - 1
                If xSubjectScoreDetailsRows.Length > 0 Then
                    dtGraph.Rows(rowGraph)("SubjectName") = xSubjectScoreDetailsRows(0)("ShortName")
                    dtGraph.Rows(rowGraph)("MaxPer") = xSubjectScoreDetailsRows(0)("MaxMark")
                    dtGraph.Rows(rowGraph)("AvgPer") = xSubjectScoreDetailsRows(0)("AvgMark")
                Else
                    If xRow1.Length > 0 Then
                        dtGraph.Rows(rowGraph)("SubjectName") = xRow1(0)("ShortName")
                    Else
                        dtGraph.Rows(rowGraph)("SubjectName") = xSubjectRows(i)("ShortName")
                    End If
                    ' When there are no class statistics, the chart keeps the subject label but
                    ' gets empty maximum and average values.
                    dtGraph.Rows(rowGraph)("MaxPer") = ""
                    dtGraph.Rows(rowGraph)("AvgPer") = ""
                End If
                If xTotalMarkRows.Length > 0 Then
                    ' Val turns non-numeric text into 0, so a malformed percentage plots as zero
                    ' rather than failing.
                    dtGraph.Rows(rowGraph)("MarkInPer") = CDbl(Val(xTotalMarkRows(0)("TotalMarkInPer")))
                Else
                    dtGraph.Rows(rowGraph)("MarkInPer") = 0
                End If
                ' Progress rises two points per subject from 30. For example, five subjects end at
                ' 40.
                pgbTermRC.Value = 30 + ((i + 1) * 2)
                lblProgressPercentage.Text = 30 + ((i + 1) * 2) & " % of " & studName
            Next
        End If


        Dim xRowHead As DataRow()
        ' Non-promotion subjects get the same grade layout but add nothing to the graph sheet or
        ' dtGraph.
        xRowHead = dtSubjects.Select("ConsiderPromotion='N'")
        If xRowHead.Length > 0 Then
            xRow = xRow + 1
            ' A 2.25-high spacer row visually separates the additional block.
            shXl.Rows(xRow).RowHeight = 2.25
            xRow = xRow + 1
            ' Only column C gets the orange fill, as a marker beside the heading, which starts at
            ' D.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shXl, "D" & xRow, xlEndColumn & xRow, True, True, 11, False, "Additional Subjects", False, rgbColor)

            For i = 0 To xRowHead.Length - 1
                Dim subjectAdd As Boolean = False
                xRow1 = dtStudentOptionDetails.Select("CourseSubjectId=" & xRowHead(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo)

                xRow = xRow + 1
                If xRow1.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, CStr(xRow1(0)("SubjectName")), False, rgbColor)
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, CStr(xRowHead(i)("SubjectName")), False, rgbColor)
                End If

                shXl.Range("C" & xRow, "J" & xRow).Interior.Color = RGB(204, 192, 218)
                Dim ct As Integer = 0
                xGraphCol = 2
                rgbColor = "242,220,219"
                ' Same column-to-assessment pairing as the promotion rows: column j shows
                ' assessment j minus 7.
                For j = xTotalGradeColumn To dtAssessment.Rows.Count + xTotalGradeColumn - 1
                    For k = ct To dtAssessment.Rows.Count - 1
                        xRow2 = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & xRowHead(i)("SubjectId") &
                                                " And AssessmentId=" & dtAssessment.Rows(k)("AssessmentId"))
                        If xRow2.Length > 0 Then
                            subjectAdd = True
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(xRow2(0)("Grade")), "", xRow2(0)("Grade")), False, rgbColor)
                            Exit For
                        Else
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)

                            Exit For
                        End If
                    Next
                    If subjectAdd Then
                        If xRow2.Length > 0 Then
                            setCellValues(shXl, getExcelColumnChar(xAssessmentTotalGradeColumn) & xRow, getExcelColumnChar(xAssessmentTotalGradeColumn) & xRow, False, False, 11, True, IIf(IsDBNull(xRow2(0)("TotalGrade")), "", xRow2(0)("TotalGrade")), False, rgbColor)

                        End If
                    Else
                        setCellValues(shXl, getExcelColumnChar(xAssessmentTotalGradeColumn) & xRow, getExcelColumnChar(xAssessmentTotalGradeColumn) & xRow, False, False, 11, True, "", False, rgbColor)

                    End If
                    ct = ct + 1
                Next
            Next
        End If
        ' Progress jumps straight to 45 and then 50 once both subject blocks are done.
        pgbTermRC.Value = 45
        lblProgressPercentage.Text = "45 % of " & studName

        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 % of " & studName

        Dim xLastRowOfTable = xRow
        rgbColor = "166,166,166"
        ' Borders cover columns C through K (3 to 11) when newTabulation is set, and C through J
        ' (3 to 10) otherwise.
        If newTabulation Then
            xlDrawLines(shXl, xFirstRowOfTable, xLastRowOfTable, 3, 11, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            xlDrawLines(shXl, xFirstRowOfTable, xLastRowOfTable, 3, 10, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If
        ' The caller gets the last table row, so later content can start below it.
        Return xRow
    End Function

End Class
