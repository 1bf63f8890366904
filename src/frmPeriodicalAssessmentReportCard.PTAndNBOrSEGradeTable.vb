' Builds one student's periodic-assessment grade table on a report-card worksheet and collects
' per-subject figures for a chart. The function writes a title row, then a header row with one
' column per assessment plus Total Grade and Over All Grade. It then writes one row per promotion
' subject and, under an Additional Subjects band, one row per non-promotion subject. For promotion
' subjects it also writes assessment captions and mark percentages to a second worksheet, at the
' form-level xGraphRow/xGraphCol cursor, and adds a row to dtGraph. It reads form data tables that
' must already be loaded, moves the progress bar from 30 to 50, and returns the last worksheet row
' it used.
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlExcel
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is the first row to write. The returned value is the last row filled, so the caller
    ''' continues below it. xGraphRow, xGraphCol and rgbColor are shared fields that this function
    ''' changes, not parameters.
    ''' </summary>
    Private Function PTAndNBOrSE_Grade_Table(shXl As Excel.Worksheet, xRow As Integer, admNo As String, shXL2 As Excel.Worksheet, studName As String) As Integer
        ' rgbColor is an "R,G,B" string passed to setCellValues. It is reassigned before each call
        ' because the field keeps whatever the previous call left in it.
        rgbColor = "204,192,218"
        setCellValues(shXl, "C" & xRow, "K" & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)
        xRow = xRow + 1
        ' The header row is made taller so the two-line assessment captions written below have
        ' room.
        shXl.Rows(xRow).RowHeight = 36.75
        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)
        Dim drStudentMarkDetail, drAssessment, drOptionalDetail, drGraphValues, drTotalSub, drOptionalSub As DataRow()
        ' Assessment columns start at column 7 (G). xColMark stays fixed for the mark loops, while
        ' xColGrade advances across the header.
        Dim xColMark As Integer = 7
        Dim xColGrade As Integer = 7
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " + studName
        ' xStart is the Subject header row, which is the top edge of the bordered block drawn at
        ' the end.
        Dim xStart As Integer = xRow
        If dtAssessment.Rows.Count > 0 Then
            rgbColor = "231,227,241"
            For iRow As Integer = 0 To dtAssessment.Rows.Count - 1
                ' Each caption is AssessmentShort, a line break, then ConvertScore in parentheses.
                ' Wrap is turned on so both lines show.
                setCellValues(shXl, getExcelColumnChar(xColGrade) & xRow, getExcelColumnChar(xColGrade) & xRow, False, True, 10, True, dtAssessment.Rows(iRow).Item("AssessmentShort") & vbCrLf & "(" & dtAssessment.Rows(iRow).Item("ConvertScore") & ")", True, rgbColor)
                shXl.Range(getExcelColumnChar(xColGrade) & xRow, getExcelColumnChar(xColGrade) & xRow).WrapText = True
                xColGrade = xColGrade + 1
                ' The same short names go across the chart sheet at the shared xGraphRow, starting
                ' at whatever xGraphCol the caller left.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(iRow).Item("AssessmentShort")
                xGraphCol += 1
            Next
        End If
        Dim xGradeStart As Integer = xColGrade
        Dim xTotal As Integer = xColGrade + 1
        setCellValues(shXl, getExcelColumnChar(xGradeStart) & xRow, getExcelColumnChar(xGradeStart) & xRow, False, True, 10, True, "Total Grade", True, rgbColor)
        setCellValues(shXl, getExcelColumnChar(xTotal) & xRow, getExcelColumnChar(xTotal) & xRow, True, True, 10, True, "Over All Grade", True, rgbColor)
        ' Only subjects flagged ConsiderPromotion='Y' feed the chart sheet and dtGraph. The 'N'
        ' subjects are handled in the second block.
        drTotalSub = dtSubjects.Select("ConsiderPromotion='Y'")
        If drTotalSub.Length > 0 Then
            For iSub As Integer = 0 To drTotalSub.Length - 1
                rgbColor = "204,192,218"
                Dim Display As Boolean = False
                ' A match here is the student's own option for this course subject. Its name,
                ' short name and graph lookup are then used in place of the generic subject row's.
                drOptionalDetail = dtStudentOptionDetails.Select("CourseSubjectId=" & drTotalSub(iSub).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow = xRow + 1
                ' xGraphRow moves in step with xRow, so each subject gets its own chart-sheet row,
                ' with the short name in column 1.
                xGraphRow += 1
                If drOptionalDetail.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drOptionalDetail(0).Item("SubjectName"), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = drOptionalDetail(0).Item("ShortName")
                    drGraphValues = dtGraphValues.Select("CourseSubjectId=" & strSQL(drOptionalDetail(0).Item("CourseSubjectId")) & " And SubjectId=" & strSQL(drOptionalDetail(0).Item("SubjectId")))
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drTotalSub(iSub).Item("SubjectName"), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = drTotalSub(iSub).Item("ShortName")
                    drGraphValues = dtGraphValues.Select("SubjectName=" & strSQL(drTotalSub(iSub).Item("SubjectName")))
                End If
                ' iCol runs over the assessment columns plus two more, giving count + 2 passes.
                ' iAsRow equals iCol - xColMark, and the inner loop starts there and always exits
                ' after its first pass. Each pass therefore looks up exactly one assessment, or
                ' none once iAsRow reaches the count. Example: three assessments give iCol 7 to
                ' 11. Passes 7, 8 and 9 look up assessments 0, 1 and 2, while passes 10 and 11
                ' look up nothing and keep the last result in drStudentMarkDetail.
                Dim iAsRow As Integer = 0
                xGraphCol = 2
                For iCol As Integer = xColMark To dtAssessment.Rows.Count + xColMark + 1
                    For iAs As Integer = iAsRow To dtAssessment.Rows.Count - 1
                        ' The literal spans two source lines, so the filter text has a line break
                        ' before And. The lookup keys on student, selected periodic assessment,
                        ' subject and assessment.
                        drStudentMarkDetail = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & drTotalSub(iSub).Item("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(iAs).Item("AssessmentId"))
                        If drStudentMarkDetail.Length > 0 Then
                            ' Once any assessment has a mark row, Display stays True for the rest
                            ' of this subject. That switches the Total Grade and Over All Grade
                            ' cells from blanks to grades.
                            Display = True
                            ' Grade cells are written only for the first three columns: PTGrade in
                            ' column xColMark and Grade in the next two. A DBNull value shows as
                            ' an empty cell.
                            If iCol = xColMark Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("PTGrade")), "", drStudentMarkDetail(0).Item("PTGrade")), False, rgbColor)
                            End If
                            If iCol = xColMark + 1 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("Grade")), "", drStudentMarkDetail(0).Item("Grade")), False, rgbColor)
                            End If
                            If iCol = xColMark + 2 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("Grade")), "", drStudentMarkDetail(0).Item("Grade")), False, rgbColor)
                            End If
                            ' The chart sheet gets MarkInPer for each assessment found, written
                            ' blank when it is null.
                            If IsDBNull(drStudentMarkDetail(0).Item("MarkInPer")) Then
                                shXL2.Cells(xGraphRow, xGraphCol).Value = ""
                            Else
                                shXL2.Cells(xGraphRow, xGraphCol).Value = drStudentMarkDetail(0).Item("MarkInPer")
                            End If
                            Exit For
                        Else
                            ' On a miss this blanks only this column's grade cell, so the next
                            ' column still looks up the next assessment.
                            If iCol = xColMark Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If iCol = xColMark + 1 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If iCol = xColMark + 2 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            shXL2.Cells(xGraphRow, xGraphCol).Value = ""
                            Exit For
                        End If
                    Next
                    ' This runs on every iCol pass, so both total cells are rewritten each time.
                    ' They end with Internal_Grade and PT_Internal_Grade from the last pass whose
                    ' lookup found a row. With no assessments the inner loop never runs, Display
                    ' stays False, and both cells are left blank.
                    If Display Then
                        If drStudentMarkDetail.Length > 0 Then
                            If drStudentMarkDetail.Length > 0 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(xGradeStart) & xRow, getExcelColumnChar(xGradeStart) & xRow, False, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("Internal_Grade")), "", drStudentMarkDetail(0).Item("Internal_Grade")), False, rgbColor)
                                rgbColor = "252,213,180"
                                setCellValues(shXl, getExcelColumnChar(xTotal) & xRow, getExcelColumnChar(xTotal) & xRow, True, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("PT_Internal_Grade")), "", drStudentMarkDetail(0).Item("PT_Internal_Grade")), False, rgbColor)
                            End If
                        End If
                    Else
                        rgbColor = "216,228,188"
                        setCellValues(shXl, getExcelColumnChar(xGradeStart) & xRow, getExcelColumnChar(xGradeStart) & xRow, False, False, 11, True, "", False, rgbColor)
                        rgbColor = "252,213,180"
                        setCellValues(shXl, getExcelColumnChar(xTotal) & xRow, getExcelColumnChar(xTotal) & xRow, True, False, 11, True, "", False, rgbColor)
                    End If
                    ' xGraphCol advances on every pass, including the two extra passes that write
                    ' nothing, which keeps chart columns in step with iCol.
                    xGraphCol += 1
                    iAsRow += 1
                Next
                ' This lookup ignores the periodic assessment. The first matching row's
                ' TotalMarkInPer becomes the subject's MarkInPer in dtGraph.
                Dim drStudentRank() As DataRow = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                             And SubjectId=" & drTotalSub(iSub).Item("SubjectId"))
                ' Each promotion subject appends one dtGraph row. MaxPer and AvgPer come from
                ' dtGraphValues when a match exists; otherwise they are empty strings and only the
                ' short name is set.
                dtGraph.Rows.Add()
                Dim iGraphRow As Integer = dtGraph.Rows.Count - 1
                If drGraphValues.Length > 0 Then
                    dtGraph.Rows(iGraphRow).Item("SubjectName") = drGraphValues(0).Item("ShortName")
                    dtGraph.Rows(iGraphRow).Item("MaxPer") = drGraphValues(0).Item("MaxMark")
                    dtGraph.Rows(iGraphRow).Item("AvgPer") = drGraphValues(0).Item("AvgMark")
                Else
                    If drOptionalDetail.Length > 0 Then
                        dtGraph.Rows(iGraphRow).Item("SubjectName") = drOptionalDetail(0).Item("ShortName")
                    Else
                        dtGraph.Rows(iGraphRow).Item("SubjectName") = drTotalSub(iSub).Item("ShortName")
                    End If
                    dtGraph.Rows(iGraphRow).Item("MaxPer") = ""
                    dtGraph.Rows(iGraphRow).Item("AvgPer") = ""
                End If
                If drStudentRank.Length > 0 Then
                    ' Val turns non-numeric text into 0, and a student with no mark rows for the
                    ' subject also gets 0.
                    dtGraph.Rows(iGraphRow).Item("MarkInPer") = Val(drStudentRank(0).Item("TotalMarkInPer"))
                Else
                    dtGraph.Rows(iGraphRow).Item("MarkInPer") = 0
                End If
                ' Progress climbs 2 points per subject from 30; for example, five subjects end at
                ' 40. It is set to 50 once the whole table is done.
                pgbTermRC.Value = 30 + (iSub + 1) * 2
                lblProgressPercentage.Text = 30 + (iSub + 1) * 2 & " % of " + studName
            Next
        End If
        ' Non-promotion subjects reuse the same row layout but write nothing to the chart sheet or
        ' dtGraph.
        drOptionalSub = dtSubjects.Select("ConsiderPromotion='N'")
        If drOptionalSub.Length > 0 Then
            xRow = xRow + 1
            ' A 2.25-high spacer row separates the two sections. In the band row, column C is
            ' coloured on its own, apart from the D to K caption.
            shXl.Rows(xRow).RowHeight = 2.25
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shXl, "D" & xRow, "K" & xRow, True, True, 11, False, "Additional Subjects", False, rgbColor)
            For iSub As Integer = 0 To drOptionalSub.Length - 1
                rgbColor = "204,192,218"
                Dim Display As Boolean = False
                drOptionalDetail = dtStudentOptionDetails.Select("CourseSubjectId=" & drOptionalSub(iSub).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow = xRow + 1
                ' xGraphRow is still advanced here even though this section writes nothing to the
                ' chart sheet, so the shared cursor also ends below these rows.
                xGraphRow += 1
                If drOptionalDetail.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drOptionalDetail(0).Item("SubjectName"), False, rgbColor)
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drOptionalSub(iSub).Item("SubjectName"), False, rgbColor)
                End If
                Dim iAsRow As Integer = 0
                ' This is the same one-assessment-per-column walk as the promotion block, but
                ' without xGraphCol.
                For iCol As Integer = xColMark To dtAssessment.Rows.Count + xColMark + 1
                    For iAs As Integer = iAsRow To dtAssessment.Rows.Count - 1
                        drStudentMarkDetail = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & drOptionalSub(iSub).Item("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(iAs).Item("AssessmentId"))
                        If drStudentMarkDetail.Length > 0 Then
                            Display = True
                            If iCol = xColMark Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("PTGrade")), "", drStudentMarkDetail(0).Item("PTGrade")), False, rgbColor)
                            End If
                            If iCol = xColMark + 1 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("Grade")), "", drStudentMarkDetail(0).Item("Grade")), False, rgbColor)
                            End If
                            If iCol = xColMark + 2 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("Grade")), "", drStudentMarkDetail(0).Item("Grade")), False, rgbColor)
                            End If
                            Exit For
                        Else
                            If iCol = xColMark Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If iCol = xColMark + 1 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If iCol = xColMark + 2 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(iCol) & xRow, getExcelColumnChar(iCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            Exit For
                        End If
                    Next iAs
                    If Display Then
                        If drStudentMarkDetail.Length > 0 Then
                            If drStudentMarkDetail.Length > 0 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(xGradeStart) & xRow, getExcelColumnChar(xGradeStart) & xRow, False, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("Internal_Grade")), "", drStudentMarkDetail(0).Item("Internal_Grade")), False, rgbColor)
                                rgbColor = "252,213,180"
                                setCellValues(shXl, getExcelColumnChar(xTotal) & xRow, getExcelColumnChar(xTotal) & xRow, True, False, 11, True, IIf(IsDBNull(drStudentMarkDetail(0).Item("PT_Internal_Grade")), "", drStudentMarkDetail(0).Item("PT_Internal_Grade")), False, rgbColor)
                            End If
                        End If
                    Else
                        rgbColor = "216,228,188"
                        setCellValues(shXl, getExcelColumnChar(xGradeStart) & xRow, getExcelColumnChar(xGradeStart) & xRow, False, False, 11, True, "", False, rgbColor)
                        rgbColor = "252,213,180"
                        setCellValues(shXl, getExcelColumnChar(xTotal) & xRow, getExcelColumnChar(xTotal) & xRow, True, False, 11, True, "", False, rgbColor)
                    End If
                    iAsRow += 1
                Next iCol
            Next
        End If
        ' The border block runs from the Subject header row down to the last subject row written,
        ' across columns 3 to 11.
        Dim xEnd As Integer = xRow
        rgbColor = "166,166,166"
        xlDrawLines(shXl, xStart, xEnd, 3, 11, 1, True, True, True, True, True, True, True, 2, rgbColor)
        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 % of " + studName
        ' The return value is the last filled row, not the next free one.
        Return xRow
    End Function

End Class
