' Writes one student's periodical-assessment mark table into a report-card worksheet, and at the
' same time fills a chart worksheet and the form-level dtGraph table. The rows go down in a fixed
' order: a title row, a header row with one column per dtAssessment row followed by Total, % and
' Grade columns, one row per promotion subject, a summed Total row, an optional block of
' additional subjects, and finally borders around the whole block. Marks come from filtering
' form-level DataTables by admission number, the selected periodical assessment, subject id and
' assessment id. As rows are written, the shared counters xGraphRow and xGraphCol and the progress
' bar move forward. The returned row is the last one written, so the caller can continue below it.
Imports Microsoft.Office.Interop
Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is the title row and xEndRow is a column letter that closes the merged ranges. admNo is
    ''' spliced unquoted into every filter, so the filter syntax must be able to read it as a
    ''' number.
    ''' </summary>
    Private Function PTOrNBOrSE_Mark_Table(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal xEndRow As String, ByVal admNo As String,
                                           ByVal shXL2 As Excel.Worksheet, ByVal studName As String) As Integer
        Dim xStartRow, xEndRow2, i, j, k As Integer
        Dim studAssessmentMark As DataRow() = Nothing
        Dim subjectMark As DataRow() = Nothing
        Dim studSubjectsOptional As DataRow()
        Dim studSubjectTotal As DataRow()
        Dim TotalPercentage As Decimal
        Dim cellVal As Decimal
        Dim tMar As Integer
        Dim AssMaxMark As Integer
        Dim max As Decimal
        Dim studentGrade As String
        Dim markTotalColCI, markTotalColCOL, TotalPercentageCI, xSeColCI As Integer
        Dim firstTime As Boolean
        Dim subjectOptionRows As DataRow()
        Dim gRow As DataRow()

        ' rgbColor is a form-level string that each setCellValues call receives, so it is
        ' reassigned before each group of cells.
        rgbColor = "204,192,218"
        ' The title row is kept here so the borders drawn at the end start from it.
        xStartRow = xRow

        setCellValues(shXl, "C" & xRow, xEndRow & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)

        'Go to the Next Row And print the Subject details
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = 26.25
        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)
        shXl.Range("C" & xRow, "L" & xRow).Interior.Color = RGB(231, 227, 241)

        ' Column 7 is G, where the assessment columns begin. xSCol stays fixed so each data row
        ' can map a column back to an assessment, while exCol moves across the header.
        Dim xSCol As Integer = 7
        Dim mergeStartRow, mergeEndRow As Integer
        Dim exCol As Integer = 7

        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & studName

        'Set Assessment Short Name
        If dtAssessment.Rows.Count > 0 Then
            rgbColor = "231,227,241"
            For i = 0 To dtAssessment.Rows.Count - 1
                setCellValues(shXl, getExcelColumnChar(exCol) & xRow, getExcelColumnChar(exCol) & xRow, False, True, 10, True, dtAssessment.Rows(i)("AssessmentShort") & vbCrLf & "(" & dtAssessment.Rows(i)("ConvertScore") & ")", True, rgbColor)
                shXl.Range(getExcelColumnChar(exCol) & xRow, getExcelColumnChar(exCol) & xRow).WrapText = True
                exCol = exCol + 1
                ' The chart sheet gets the assessment short names along row xGraphRow, starting at
                ' whatever xGraphCol the caller left.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(i)("AssessmentShort")
                xGraphCol += 1
            Next

            'Set Total
            setCellValues(shXl, getExcelColumnChar(exCol) & xRow, getExcelColumnChar(exCol) & xRow, False, True, 10, True, "Total" & vbCrLf & " (" & PTOrNBorSE_Total_Mark & ")", True, rgbColor)
            markTotalColCI = exCol
            exCol = exCol + 1

            '% 
            setCellValues(shXl, getExcelColumnChar(exCol) & xRow, getExcelColumnChar(exCol) & xRow, False, True, 10, True, "%", True, rgbColor)
            TotalPercentageCI = exCol
            exCol = exCol + 1

            'Grade
            setCellValues(shXl, getExcelColumnChar(exCol) & xRow, getExcelColumnChar(exCol) & xRow, False, True, 10, True, "Grade", True, rgbColor)
            xSeColCI = exCol
        End If

        'Subject Mark Table
        mergeStartRow = xRow + 1
        ' firstTime is only ever set to True after this point, never reset, so it stays True for
        ' later subjects and the additional block. Because subjectMark is cleared per subject, a
        ' row with no marks still gets blank totals on either branch.
        firstTime = False
        'Loop For Written Subjects
        subjectOptionRows = dtSubjects.Select("ConsiderPromotion='Y'")
        For j = 0 To subjectOptionRows.Length - 1
            ' If the student has an option row for this course subject, its SubjectName, ShortName
            ' and ids replace those of the course subject.
            studSubjectsOptional = dtStudentOptionDetails.Select("CourseSubjectId=" & subjectOptionRows(j)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
            xRow = xRow + 1
            ' The chart row moves on for every promotion subject, whether or not the student has
            ' an option row.
            xGraphRow += 1
            If studSubjectsOptional.Length > 0 Then
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, studSubjectsOptional(0)("SubjectName"), False, rgbColor)
                shXL2.Cells(xGraphRow, 1).Value = studSubjectsOptional(0)("ShortName")
                ' Graph statistics are matched by ids when an option row exists, and otherwise by
                ' the subject name quoted through strSQL.
                gRow = dtGraphValues.Select("CourseSubjectId=" & strSQL(studSubjectsOptional(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(studSubjectsOptional(0)("SubjectId")))
            Else
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, subjectOptionRows(j)("SubjectName"), False, rgbColor)
                shXL2.Cells(xGraphRow, 1).Value = subjectOptionRows(j)("ShortName")
                gRow = dtGraphValues.Select("SubjectName=" & strSQL(subjectOptionRows(j)("SubjectName")))
            End If
            shXl.Range("C" & xRow, xEndRow & xRow).Interior.Color = RGB(204, 192, 218)
            ' tMar pairs the current column with an assessment row. subjectMark is cleared so the
            ' previous subject's totals cannot carry over to this row.
            tMar = 0
            subjectMark = Nothing
            xGraphCol = 2
            '---------For PT 1,2,3,4
            rgbColor = "242,220,219"
            ' k runs over the assessment columns. With xSCol=7, k=7 pairs with assessment 0 and
            ' k=9 with assessment 2.
            For k = xSCol To dtAssessment.Rows.Count + xSCol - 1
                'Finding the Running Assessment Row
                For i = tMar To dtAssessment.Rows.Count - 1
                    studAssessmentMark = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & subjectOptionRows(j)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(i)("AssessmentId"))
                    If studAssessmentMark.Length > 0 Then
                        firstTime = True
                        ' A DBNull mark is written as an empty cell, not as zero.
                        setCellValues(shXl, getExcelColumnChar(k) & xRow, getExcelColumnChar(k) & xRow, False, False, 11, True, IIf(IsDBNull(studAssessmentMark(0)("Mark")), "", studAssessmentMark(0)("Mark")), False, rgbColor)
                        ' The chart cell in the same column position as the header gets the
                        ' percentage form of the mark.
                        shXL2.Cells(xGraphRow, xGraphCol).Value = studAssessmentMark(0)("MarkInPer")
                        subjectMark = studAssessmentMark
                        Exit For
                    Else
                        ' If there is no mark row for this assessment, both the report cell and
                        ' the chart cell are left empty.
                        setCellValues(shXl, getExcelColumnChar(k) & xRow, getExcelColumnChar(k) & xRow, False, False, 11, True, "", False, rgbColor)
                        shXL2.Cells(xGraphRow, xGraphCol).Value = ""
                        Exit For
                    End If
                Next
                If firstTime Then
                    ' These three cells are rewritten for every assessment column, so the values
                    ' left are from the last assessment found for the subject. They are blank if
                    ' the subject has no row in any assessment.
                    If subjectMark IsNot Nothing Then
                        'Total Mark 
                        setCellValues(shXl, getExcelColumnChar(markTotalColCI) & xRow, getExcelColumnChar(markTotalColCI) & xRow, False, False, 11, True, IIf(IsDBNull(subjectMark(0)("TotalMark")), "", subjectMark(0)("TotalMark")), False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(TotalPercentageCI) & xRow, getExcelColumnChar(TotalPercentageCI) & xRow, False, False, 11, True, IIf(IsDBNull(subjectMark(0)("TotalMarkInPer")), "", subjectMark(0)("TotalMarkInPer")), False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, False, 11, True, IIf(IsDBNull(subjectMark(0)("TotalGrade")), "", subjectMark(0)("TotalGrade")), False, rgbColor)
                    Else
                        setCellValues(shXl, getExcelColumnChar(markTotalColCI) & xRow, getExcelColumnChar(markTotalColCI) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(TotalPercentageCI) & xRow, getExcelColumnChar(TotalPercentageCI) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, False, 11, True, "", False, rgbColor)
                    End If

                Else
                    setCellValues(shXl, getExcelColumnChar(markTotalColCI) & xRow, getExcelColumnChar(markTotalColCI) & xRow, False, False, 11, True, "", False, rgbColor)
                    setCellValues(shXl, getExcelColumnChar(TotalPercentageCI) & xRow, getExcelColumnChar(TotalPercentageCI) & xRow, False, False, 11, True, "", False, rgbColor)
                    setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, False, 11, True, "", False, rgbColor)
                End If
                xGraphCol = xGraphCol + 1
                tMar = tMar + 1
            Next

            'Subject Total
            studSubjectTotal = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                             And SubjectId=" & subjectOptionRows(j)("SubjectId"))
            ' One dtGraph row is appended per promotion subject, in subject order, and is filled
            ' through its index.
            dtGraph.Rows.Add()
            i = dtGraph.Rows.Count - 1

            ' With no graph statistics, MaxPer and AvgPer are set to empty strings and only the
            ' name is chosen, from the option row or the course subject.
            If gRow.Length > 0 Then
                dtGraph.Rows(i)("SubjectName") = gRow(0)("ShortName")
                dtGraph.Rows(i)("MaxPer") = gRow(0)("MaxMark")
                dtGraph.Rows(i)("AvgPer") = gRow(0)("AvgMark")
            Else
                If studSubjectsOptional.Length > 0 Then
                    dtGraph.Rows(i)("SubjectName") = studSubjectsOptional(0)("ShortName")
                Else
                    dtGraph.Rows(i)("SubjectName") = subjectOptionRows(j)("ShortName")
                End If
                dtGraph.Rows(i)("MaxPer") = ""
                dtGraph.Rows(i)("AvgPer") = ""
            End If
            If studSubjectTotal.Length > 0 Then
                ' Val turns the stored value into a number. A student with no mark rows for the
                ' subject gets 0.
                dtGraph.Rows(i)("MarkInPer") = Val(studSubjectTotal(0)("TotalMarkInPer"))
            Else
                dtGraph.Rows(i)("MarkInPer") = 0
            End If
            ' Each subject adds two points from 30, so the fourth subject (j=3) shows 38%. Eight
            ' or more subjects take it past the 45 set below.
            pgbTermRC.Value = 30 + ((j + 1) * 2)
            lblProgressPercentage.Text = 30 + ((j + 1) * 2) & " % of " & studName
        Next

        ' Together with the j = j + 1 inside the loop below, this bound makes the loop run once: j
        ' starts at markTotalColCI, becomes markTotalColCI+1, and Next moves it past
        ' markTotalColCOL.
        markTotalColCOL = markTotalColCI + 1
        'Go to the Next Row And Sum the Total Marks Of the Student as PT Total
        '_________Total & Percentage
        xRow = xRow + 1
        ' The summed range ends at this Total row itself, and its Total cell has not been written
        ' yet when the cells are read.
        mergeEndRow = xRow
        pgbTermRC.Value = 45
        lblProgressPercentage.Text = "45 % of " & studName

        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Total", False, rgbColor)
        shXl.Range("C" & xRow, "L" & xRow).Interior.Color = RGB(228, 223, 236)
        For j = markTotalColCI To markTotalColCOL
            'Check cell value is empty or not
            For k = mergeStartRow To mergeEndRow
                Dim shCells As Microsoft.Office.Interop.Excel.Range = DirectCast(shXl.Cells(k, j), Microsoft.Office.Interop.Excel.Range)
                If shCells.Value = Nothing Then
                    cellVal = 0
                ElseIf Not IsNumeric(shCells.Value) Then
                    cellVal = 0
                Else
                    cellVal = Convert.ToDecimal(shCells.Value)
                End If
                ' max is never initialised, so it starts at the Decimal default of 0 and is reset
                ' after the single pass.
                max = max + cellVal
            Next
            setCellValues(shXl, getExcelColumnChar(markTotalColCI) & xRow, getExcelColumnChar(markTotalColCI) & xRow, False, True, 10, True, getOriginalVal(max), False, rgbColor)

            ' For example, subject totals 40, 35 and 45 give max 120. With a per-subject maximum
            ' of 50 and three subjects, AssMaxMark is 150 and the percentage is 80.
            AssMaxMark = PTOrNBorSE_Total_Mark * subjectOptionRows.Length
            TotalPercentage = (max / AssMaxMark) * 100
            setCellValues(shXl, getExcelColumnChar(TotalPercentageCI) & xRow, getExcelColumnChar(TotalPercentageCI) & xRow, False, True, 10, True, ourRound(TotalPercentage), False, rgbColor)
            j = j + 1
            ' The grade is taken from the unrounded percentage, while the cell shows the value
            ' passed through ourRound.
            studentGrade = getGrade(TotalPercentage)
            setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, True, 10, True, studentGrade, False, rgbColor)
            max = 0
        Next

        'For Showing only class % in ReportCard
        If rdbPPTorMAorPForSE.Checked Or rdbPtOrNbOrSe.Checked Then
            Dim dtGdPt As DataTable
            dtGdPt = New DataTable
            dtGdPt = getGradeSubjectWise()
            If dtGdPt.Rows.Count > 0 Then
                Dim gradeRow As DataRow()
                ' This keeps the grades whose MinPercentage is below schoolMinPer, and only the
                ' first of them is used.
                gradeRow = dtGdPt.Select("MinPercentage<" & schoolMinPer)
                ' If any of the student's mark rows has that grade as TotalGrade, the Total row
                ' shows it. Otherwise the computed grade is written again.
                If dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " And TotalGrade='" & gradeRow(0)("GradeName") & "'").Length > 0 Then
                    setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, True, 10, True, gradeRow(0)("GradeName"), False, rgbColor)
                Else
                    setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, True, 10, True, studentGrade, False, rgbColor)
                End If
            End If
        End If

        'Optional Subject
        subjectOptionRows = dtSubjects.Select("ConsiderPromotion='N'")
        If subjectOptionRows.Length > 0 Then
            xRow = xRow + 1
            ' A 2.25-point row acts as a thin separator before the additional block.
            shXl.Rows(xRow).RowHeight = 2.25

            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shXl, "D" & xRow, xEndRow & xRow, True, True, 11, False, "Additional Subjects", False, rgbColor)
            For j = 0 To subjectOptionRows.Length - 1
                studSubjectsOptional = dtStudentOptionDetails.Select("CourseSubjectId=" & subjectOptionRows(j)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow = xRow + 1
                ' Only subjects the student has an option row for move xGraphRow forward and get a
                ' chart label. This block adds no chart marks and no dtGraph rows.
                If studSubjectsOptional.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, studSubjectsOptional(0)("SubjectName"), False, rgbColor)
                    xGraphRow += 1
                    shXL2.Cells(xGraphRow, 1).Value = studSubjectsOptional(0)("ShortName")
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, subjectOptionRows(j)("SubjectName"), False, rgbColor)
                End If
                shXl.Range("C" & xRow, xEndRow & xRow).Interior.Color = RGB(204, 192, 218)
                tMar = 0
                subjectMark = Nothing
                xGraphCol = 2
                rgbColor = "242,220,219"
                'PT ,NB & SE Assessment Marks

                For k = xSCol To dtAssessment.Rows.Count + xSCol - 1
                    For i = tMar To dtAssessment.Rows.Count - 1
                        studAssessmentMark = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & subjectOptionRows(j)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(i)("AssessmentId"))
                        If studAssessmentMark.Length > 0 Then
                            firstTime = True
                            setCellValues(shXl, getExcelColumnChar(k) & xRow, getExcelColumnChar(k) & xRow, False, False, 11, True, IIf(IsDBNull(studAssessmentMark(0)("Mark")), "", studAssessmentMark(0)("Mark")), False, rgbColor)
                            subjectMark = studAssessmentMark
                            Exit For
                        Else
                            setCellValues(shXl, getExcelColumnChar(k) & xRow, getExcelColumnChar(k) & xRow, False, False, 11, True, "", False, rgbColor)
                            Exit For
                        End If
                    Next
                    If firstTime Then
                        If subjectMark IsNot Nothing Then
                            'Total Mark 
                            setCellValues(shXl, getExcelColumnChar(markTotalColCI) & xRow, getExcelColumnChar(markTotalColCI) & xRow, False, False, 11, True, IIf(IsDBNull(subjectMark(0)("TotalMark")), "", subjectMark(0)("TotalMark")), False, rgbColor)
                            setCellValues(shXl, getExcelColumnChar(TotalPercentageCI) & xRow, getExcelColumnChar(TotalPercentageCI) & xRow, False, False, 11, True, IIf(IsDBNull(subjectMark(0)("TotalMarkInPer")), "", subjectMark(0)("TotalMarkInPer")), False, rgbColor)
                            setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, False, 11, True, IIf(IsDBNull(subjectMark(0)("TotalGrade")), "", subjectMark(0)("TotalGrade")), False, rgbColor)
                        Else
                            setCellValues(shXl, getExcelColumnChar(markTotalColCI) & xRow, getExcelColumnChar(markTotalColCI) & xRow, False, False, 11, True, "", False, rgbColor)
                            setCellValues(shXl, getExcelColumnChar(TotalPercentageCI) & xRow, getExcelColumnChar(TotalPercentageCI) & xRow, False, False, 11, True, "", False, rgbColor)
                            setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, False, 11, True, "", False, rgbColor)
                        End If

                    Else
                        setCellValues(shXl, getExcelColumnChar(markTotalColCI) & xRow, getExcelColumnChar(markTotalColCI) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(TotalPercentageCI) & xRow, getExcelColumnChar(TotalPercentageCI) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, getExcelColumnChar(xSeColCI) & xRow, getExcelColumnChar(xSeColCI) & xRow, False, False, 11, True, "", False, rgbColor)
                    End If
                    tMar = tMar + 1
                Next
            Next
        End If
        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 % of " & studName
BorderCreation:
        ' The borders cover everything from the title row down to the last row written, including
        ' the additional block when present.
        xEndRow2 = xRow
        'Border Creation
        rgbColor = "166,166,166"
        ' With newTabulation the border reaches column 13 (M); otherwise it stops at column 12
        ' (L).
        If newTabulation Then
            xlDrawLines(shXl, xStartRow, xEndRow2, 3, 13, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            xlDrawLines(shXl, xStartRow, xEndRow2, 3, 12, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If

        ' The caller receives the last row used, not the next free row.
        Return xRow
    End Function

End Class
