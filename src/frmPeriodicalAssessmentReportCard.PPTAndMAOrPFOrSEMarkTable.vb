' Builds one periodic-assessment marks table for a single student on a worksheet, and copies the
' same figures to a second graph worksheet and to the form-level dtGraph table. The function
' writes a title row, then a header row whose columns come from dtAssessment. It then writes one
' row per promotion subject and, after a spacer, one row per additional subject. Marks come from
' dtStudentMarkDetails, filtered by admission number and the selected periodic assessment. It
' relies on form-level state set elsewhere: the data tables, rgbColor, and the graph cursors
' xGraphRow and xGraphCol, which it advances as it writes. It moves the progress bar from 30 to 50
' and returns the last sheet row it wrote.
Imports eSSOnline.Common
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On entry xRow is the title row, and xEndRow is the column letter where the title and
    ''' additional-subjects banners end. Both sheets are changed in place. Each cell is styled
    ''' through setCellValues with whatever rgbColor holds at the time of the call.
    ''' </summary>
    Private Function PPTAndMAOrPFOrSE_Mark_Table(shXl As Microsoft.Office.Interop.Excel.Worksheet, xRow As Integer, xEndRow As String, admNo As String, shXL2 As Microsoft.Office.Interop.Excel.Worksheet, studName As String) As Integer
        ' firstRow and lastRow mark the bordered block; counCol1 is the index of the assessment
        ' for the current data column.
        Dim counCol1, firstRow, lastRow As Integer
        ' rgbColor is form-level state holding a comma-separated colour triplet. It is reassigned
        ' before each group of setCellValues calls because the helper takes it as an argument and
        ' the last value assigned stays in force.
        rgbColor = "204,192,218"
        ' Title row: the selected periodic assessment's text, spanning column C to xEndRow.
        setCellValues(shXl, "C" & xRow, xEndRow & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)
        xRow += 1

        ' The header row is taller because several labels below are built on two lines with
        ' vbNewLine.
        shXl.Rows(xRow).RowHeight = 36.75

        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)
        Dim arrAssmtDetails() As DataRow
        Dim arrStudMarkDetails() As DataRow
        Dim arrAssmtSubDetails As DataRow()
        Dim arrAssmtSub As DataRow()
        Dim arrSubDetails As DataRow()

        ' c is the first data column (7, column G) for subject rows, and d is the running header
        ' column. Both start at 7 so that headers and marks fall in the same columns.
        Dim c As Integer = 7
        Dim d As Integer = 7


        ' Progress starts at 30 for this student; each promotion subject adds 2, and the table
        ' ends at 50.
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & studName

        Dim fIndex, sIndex, tIndex, totalIndex As Integer
        ' firstRow is the header row, so the borders drawn at the end cover headers and subject
        ' rows but not the title.
        firstRow = xRow

        If dtAssessment.Rows.Count > 0 Then

            rgbColor = "231,227,241"
            For j As Integer = 0 To dtAssessment.Rows.Count - 1
                ' Each assessment header shows its short name and, on a second line, its
                ' ConvertScore in parentheses.
                setCellValues(shXl, mdlExcel.getExcelColumnChar(d) & xRow, mdlExcel.getExcelColumnChar(d) & xRow, False, True, 10, True, dtAssessment.Rows(j)("AssessmentShort") & vbNewLine & "(" & dtAssessment.Rows(j)("ConvertScore") & ")", True, rgbColor)
                shXl.Range(mdlExcel.getExcelColumnChar(d) & xRow, mdlExcel.getExcelColumnChar(d) & xRow).WrapText = True

                d = d + 1
                ' Only the first assessment gets a % and a Grade column after it. With three
                ' assessments d goes 7, 10, 11, 12, so the headers fill G (first assessment), H
                ' (%), I (Grade), J and K.
                If j = 0 Then
                    setCellValues(shXl, mdlExcel.getExcelColumnChar(d) & xRow, mdlExcel.getExcelColumnChar(d) & xRow, True, True, 10, True, " %", True, rgbColor)
                    d = d + 1
                    setCellValues(shXl, mdlExcel.getExcelColumnChar(d) & xRow, mdlExcel.getExcelColumnChar(d) & xRow, False, True, 10, True, "Grade", True, rgbColor)
                    d = d + 1
                End If
                ' The graph sheet gets one header cell per assessment on row xGraphRow, starting
                ' at whatever xGraphCol holds on entry; this method does not reset either cursor
                ' before this point.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(j)("AssessmentShort")
                xGraphCol += 1
            Next
        End If

        ' The four summary columns follow the last assessment column. With three assessments they
        ' are 12 to 15 (L to O); with no assessments d is still 7, so Total lands on G.
        fIndex = d
        sIndex = d + 1
        tIndex = d + 2
        totalIndex = d + 3
        ' The Total header shows the form-level PPTandMAorPForSE_Total_Mark in parentheses. The
        ' summary headers reuse the last rgbColor, which is set only when assessments exist.
        setCellValues(shXl, mdlExcel.getExcelColumnChar(fIndex) & xRow, mdlExcel.getExcelColumnChar(fIndex) & xRow, False, True, 10, True, "Total " & vbNewLine & "(" & PPTandMAorPForSE_Total_Mark & ")", True, rgbColor)
        setCellValues(shXl, mdlExcel.getExcelColumnChar(sIndex) & xRow, mdlExcel.getExcelColumnChar(sIndex) & xRow, False, True, 10, True, "%", True, rgbColor)
        setCellValues(shXl, mdlExcel.getExcelColumnChar(tIndex) & xRow, mdlExcel.getExcelColumnChar(tIndex) & xRow, False, True, 10, True, "Grade", True, rgbColor)
        setCellValues(shXl, mdlExcel.getExcelColumnChar(totalIndex) & xRow, mdlExcel.getExcelColumnChar(totalIndex) & xRow, True, True, 10, True, "Over All Grade", True, rgbColor)

        ' Subjects with ConsiderPromotion='Y' get full rows plus graph output. Those marked 'N'
        ' are handled after them without graph output.
        arrAssmtSubDetails = dtSubjects.Select("ConsiderPromotion='Y'")

        If arrAssmtSubDetails.Length > 0 Then
            For k As Integer = 0 To arrAssmtSubDetails.Length - 1
                rgbColor = "204,192,218"
                ' blnFound is reset for each subject and set once any of its assessments has a
                ' mark row. It decides whether the summary columns get real values or blanks.
                Dim blnFound As Boolean = False


                ' If the student has an option row for this course subject, that row supplies the
                ' displayed name and the graph lookup keys. admNo is inserted without quotes, so
                ' it must form a valid literal in the filter expression.
                arrAssmtSub = dtStudentOptionDetails.Select("CourseSubjectId=" & arrAssmtSubDetails(k)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow += 1
                ' xGraphRow advances with xRow, so each promotion subject has its own graph-sheet
                ' row with its short name in column 1.
                xGraphRow += 1
                If arrAssmtSub.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, arrAssmtSub(0)("SubjectName"), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = arrAssmtSub(0)("ShortName")

                    ' With an option row, graph statistics are matched on CourseSubjectId and
                    ' SubjectId, both passed through strSQL. Otherwise they are matched on the
                    ' subject name from dtSubjects.
                    arrSubDetails = dtGraphValues.Select("CourseSubjectId=" & strSQL(arrAssmtSub(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(arrAssmtSub(0)("SubjectId")))

                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, arrAssmtSubDetails(k)("SubjectName"), False, rgbColor)

                    shXL2.Cells(xGraphRow, 1).Value = arrAssmtSubDetails(k)("ShortName") 'Bar Graph
                    arrSubDetails = dtGraphValues.Select("SubjectName=" & strSQL(arrAssmtSubDetails(k)("SubjectName"))) 'Bar Graph
                End If

                ' counCol1 starts at the first assessment, and xGraphCol restarts at 2 for each
                ' subject, just after the name in column 1.
                counCol1 = 0
                xGraphCol = 2
                ' The upper bound is evaluated once, and j is also advanced inside the body when
                ' the first assessment fills three columns, so the loop makes one pass per
                ' assessment. With three assessments j takes 7 (moved on to 9), 10 and 11. With
                ' none it makes two passes that only write blank summary cells.
                For j As Integer = c To dtAssessment.Rows.Count + c + 1
                    ' This inner loop exits on its first pass in both branches, so it only selects
                    ' assessment counCol1 for the current column. Once counCol1 reaches the
                    ' assessment count it runs no passes.
                    For i As Integer = counCol1 To dtAssessment.Rows.Count - 1
                        ' Finds the student's mark row for this subject and assessment within the
                        ' selected periodic assessment; only the first match is used.
                        arrAssmtDetails = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & arrAssmtSubDetails(k)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(i)("AssessmentId"))
                        If arrAssmtDetails.Length > 0 Then
                            blnFound = True

                            ' The first assessment fills three cells (mark, percent and grade) and
                            ' leaves j on the grade column, so the For step moves j to c+3 for the
                            ' next assessment.
                            If j = c Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("PTMark")), "", arrAssmtDetails(0)("PTMark")), False, rgbColor)
                                j = j + 1

                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, True, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("PTMarkInPer")), "", arrAssmtDetails(0)("PTMarkInPer")), False, rgbColor)
                                j = j + 1

                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("PTGrade")), "", arrAssmtDetails(0)("PTGrade")), False, rgbColor)
                            End If

                            ' Later assessments take one column each, showing Mark only. Branches
                            ' exist for c+3, c+4 and c+5, so this loop writes at most three
                            ' columns after the first assessment's three.
                            If j = c + 3 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("Mark")), "", arrAssmtDetails(0)("Mark")), False, rgbColor)
                            End If

                            If j = c + 4 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("Mark")), "", arrAssmtDetails(0)("Mark")), False, rgbColor)
                            End If

                            If j = c + 5 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("Mark")), "", arrAssmtDetails(0)("Mark")), False, rgbColor)
                            End If

                            ' The graph sheet gets MarkInPer for this assessment, or a blank when
                            ' the value is DBNull.
                            If IsDBNull(arrAssmtDetails(0)("MarkInPer")) Then
                                shXL2.Cells(xGraphRow, xGraphCol).Value = "" 'Bar Graph
                            Else
                                shXL2.Cells(xGraphRow, xGraphCol).Value = arrAssmtDetails(0)("MarkInPer") 'Bar Graph
                            End If

                            ' Leaving here keeps j on the column just written; the outer Next
                            ' moves to the next assessment's column.
                            Exit For
                        Else
                            ' On a miss j is left on the last blank cell, as on a hit, so the next
                            ' pass starts at the following assessment's column.
                            If j = c Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                                j = j + 1

                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, True, False, 11, True, "", False, rgbColor)
                                j = j + 1

                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            If j = c + 3 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            If j = c + 4 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If j = c + 5 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            ' A miss still writes a blank graph cell, so graph columns stay in
                            ' step with assessment order.
                            shXL2.Cells(xGraphRow, xGraphCol).Value = "" 'Bar Graph
                            Exit For
                        End If
                    Next
                    ' The summary cells are rewritten after every column pass. blnFound stays true
                    ' for the rest of the subject after the first hit. If the latest lookup
                    ' missed, the Length check skips the write and the earlier values remain. The
                    ' shown totals therefore come from the last assessment that had a mark row.
                    If blnFound Then

                        If arrAssmtDetails.Length > 0 Then
                            If arrAssmtDetails.Length > 0 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(fIndex) & xRow, mdlExcel.getExcelColumnChar(fIndex) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("InternalMark")), "", arrAssmtDetails(0)("InternalMark")), False, rgbColor)
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(sIndex) & xRow, mdlExcel.getExcelColumnChar(sIndex) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("InternalMarkInPer")), "", arrAssmtDetails(0)("InternalMarkInPer")), False, rgbColor)
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(tIndex) & xRow, mdlExcel.getExcelColumnChar(tIndex) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("Internal_Grade")), "", arrAssmtDetails(0)("Internal_Grade")), False, rgbColor)

                                rgbColor = "252,213,180"
                                ' Over All Grade uses PT_Internal_Grade from the same mark row, in
                                ' its own colour.
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(totalIndex) & xRow, mdlExcel.getExcelColumnChar(totalIndex) & xRow, True, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("PT_Internal_Grade")), "", arrAssmtDetails(0)("PT_Internal_Grade")), False, rgbColor)
                            End If
                        End If
                    Else
                        ' When no assessment has matched yet, the summary cells are written blank
                        ' but still styled.
                        rgbColor = "216,228,188"
                        setCellValues(shXl, mdlExcel.getExcelColumnChar(fIndex) & xRow, mdlExcel.getExcelColumnChar(fIndex) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, mdlExcel.getExcelColumnChar(sIndex) & xRow, mdlExcel.getExcelColumnChar(sIndex) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, mdlExcel.getExcelColumnChar(tIndex) & xRow, mdlExcel.getExcelColumnChar(tIndex) & xRow, False, False, 11, True, "", False, rgbColor)
                        rgbColor = "252,213,180"
                        setCellValues(shXl, mdlExcel.getExcelColumnChar(totalIndex) & xRow, mdlExcel.getExcelColumnChar(totalIndex) & xRow, True, False, 11, True, "", False, rgbColor)
                    End If
                    ' xGraphCol and counCol1 advance together, one step per assessment.
                    xGraphCol += 1
                    counCol1 += 1
                Next

                ' This filter has no PeriodicAssessmentId, so the total percentage below comes
                ' from the first mark row for the subject in any periodic assessment.
                arrStudMarkDetails = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                             And SubjectId=" & arrAssmtSubDetails(k)("SubjectId"))

                ' One dtGraph row is appended per promotion subject and filled through its index
                ' n.
                dtGraph.Rows.Add()
                ' If graph statistics were found, MaxPer and AvgPer take MaxMark and AvgMark.
                ' Otherwise they are set to empty strings and the name falls back the same way as
                ' on the sheet row.
                Dim n As Integer = dtGraph.Rows.Count - 1
                'Bar Graph
                If arrSubDetails.Length > 0 Then
                    dtGraph.Rows(n)("SubjectName") = arrSubDetails(0)("ShortName")
                    dtGraph.Rows(n)("MaxPer") = arrSubDetails(0)("MaxMark")
                    dtGraph.Rows(n)("AvgPer") = arrSubDetails(0)("AvgMark")
                Else
                    If arrAssmtSub.Length > 0 Then
                        dtGraph.Rows(n)("SubjectName") = arrAssmtSub(0)("ShortName")
                    Else
                        dtGraph.Rows(n)("SubjectName") = arrAssmtSubDetails(k)("ShortName")
                    End If
                    dtGraph.Rows(n)("MaxPer") = ""
                    dtGraph.Rows(n)("AvgPer") = ""
                End If
                If arrStudMarkDetails.Length > 0 Then
                    ' Val reads the leading numeric part of the stored value. MarkInPer is 0 when
                    ' the subject has no mark rows.
                    dtGraph.Rows(n)("MarkInPer") = Val(arrStudMarkDetails(0)("TotalMarkInPer"))
                Else
                    dtGraph.Rows(n)("MarkInPer") = 0
                End If

                ' For example, after the fifth subject the bar shows 30 + 5 × 2 = 40.
                pgbTermRC.Value = 30 + ((k + 1) * 2)
                lblProgressPercentage.Text = 30 + ((k + 1) * 2) & " % of " & studName
            Next
        End If

        ' Subjects with ConsiderPromotion='N' are listed under a separate banner, with no graph
        ' output.
        Dim additionalSubs() As DataRow = dtSubjects.Select("ConsiderPromotion='N'")

        If additionalSubs.Length > 0 Then
            ' A thin spacer row separates the two sections; the banner row follows.
            xRow = xRow + 1 'Empty Row
            shXl.Rows(xRow).RowHeight = 2.25
            xRow = xRow + 1
            ' VB's RGB packs red into the low byte, which is the byte order Excel's Interior.Color
            ' reads.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            ' The banner text runs from D to xEndRow, leaving C as a coloured marker cell.
            setCellValues(shXl, "D" & xRow, xEndRow & xRow, True, True, 11, False, "Additional Subjects", False, rgbColor)
            For k As Integer = 0 To additionalSubs.Length - 1
                rgbColor = "204,192,218"
                ' As for promotion subjects, blnFound is reset per subject.
                Dim blnFound As Boolean = False


                arrAssmtSub = dtStudentOptionDetails.Select("CourseSubjectId=" & additionalSubs(k)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow += 1
                ' xGraphRow still advances for each additional subject, although no graph cells or
                ' dtGraph rows are written for these subjects.
                xGraphRow += 1
                If arrAssmtSub.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, arrAssmtSub(0)("SubjectName"), False, rgbColor)
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, additionalSubs(k)("SubjectName"), False, rgbColor)
                End If

                counCol1 = 0
                ' This uses the same column walk and index arithmetic as the promotion section,
                ' minus the graph-sheet writes and xGraphCol.
                For j As Integer = c To dtAssessment.Rows.Count + c + 1
                    For i As Integer = counCol1 To dtAssessment.Rows.Count - 1
                        arrAssmtDetails = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & additionalSubs(k)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(i)("AssessmentId"))
                        If arrAssmtDetails.Length > 0 Then
                            blnFound = True

                            If j = c Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("PTMark")), "", arrAssmtDetails(0)("PTMark")), False, rgbColor)
                                j = j + 1

                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, True, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("PTMarkInPer")), "", arrAssmtDetails(0)("PTMarkInPer")), False, rgbColor)
                                j = j + 1

                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("PTGrade")), "", arrAssmtDetails(0)("PTGrade")), False, rgbColor)
                            End If

                            If j = c + 3 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("Mark")), "", arrAssmtDetails(0)("Mark")), False, rgbColor)
                            End If

                            If j = c + 4 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("Mark")), "", arrAssmtDetails(0)("Mark")), False, rgbColor)
                            End If

                            If j = c + 5 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("Mark")), "", arrAssmtDetails(0)("Mark")), False, rgbColor)
                            End If

                            ' The exit keeps j on the column just written, as in the promotion
                            ' section.
                            Exit For
                        Else
                            If j = c Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                                j = j + 1

                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, True, False, 11, True, "", False, rgbColor)
                                j = j + 1

                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            If j = c + 3 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            If j = c + 4 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If j = c + 5 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(j) & xRow, mdlExcel.getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            Exit For
                        End If
                    Next
                    ' The summary columns follow the same sticky blnFound rule as above; the last
                    ' assessment with a mark row supplies the totals.
                    If blnFound Then

                        If arrAssmtDetails.Length > 0 Then
                            If arrAssmtDetails.Length > 0 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(fIndex) & xRow, mdlExcel.getExcelColumnChar(fIndex) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("InternalMark")), "", arrAssmtDetails(0)("InternalMark")), False, rgbColor)
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(sIndex) & xRow, mdlExcel.getExcelColumnChar(sIndex) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("InternalMarkInPer")), "", arrAssmtDetails(0)("InternalMarkInPer")), False, rgbColor)
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(tIndex) & xRow, mdlExcel.getExcelColumnChar(tIndex) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("Internal_Grade")), "", arrAssmtDetails(0)("Internal_Grade")), False, rgbColor)

                                rgbColor = "252,213,180"
                                setCellValues(shXl, mdlExcel.getExcelColumnChar(totalIndex) & xRow, mdlExcel.getExcelColumnChar(totalIndex) & xRow, True, False, 11, True, IIf(IsDBNull(arrAssmtDetails(0)("PT_Internal_Grade")), "", arrAssmtDetails(0)("PT_Internal_Grade")), False, rgbColor)
                            End If
                        End If
                    Else
                        ' If nothing has matched for this subject yet, the summary cells stay
                        ' blank.
                        rgbColor = "216,228,188"
                        setCellValues(shXl, mdlExcel.getExcelColumnChar(fIndex) & xRow, mdlExcel.getExcelColumnChar(fIndex) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, mdlExcel.getExcelColumnChar(sIndex) & xRow, mdlExcel.getExcelColumnChar(sIndex) & xRow, False, False, 11, True, "", False, rgbColor)
                        setCellValues(shXl, mdlExcel.getExcelColumnChar(tIndex) & xRow, mdlExcel.getExcelColumnChar(tIndex) & xRow, False, False, 11, True, "", False, rgbColor)
                        rgbColor = "252,213,180"
                        setCellValues(shXl, mdlExcel.getExcelColumnChar(totalIndex) & xRow, mdlExcel.getExcelColumnChar(totalIndex) & xRow, True, False, 11, True, "", False, rgbColor)
                    End If
                    counCol1 += 1
                Next
            Next
        End If
        ' lastRow is the last subject row, or the header row when dtSubjects has no rows.
        lastRow = xRow
        rgbColor = "166,166,166"
        ' Borders run from the header row to lastRow. The arguments 3 and 16 are constants here,
        ' not derived from d or totalIndex.
        mdlExcel.xlDrawLines(shXl, firstRow, lastRow, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

        ' Progress jumps to 50 when the table is done, whatever value the per-subject steps
        ' reached.
        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 % of " & studName

        ' The caller receives the last row written, not the next free row.
        Return xRow


    End Function

End Class
