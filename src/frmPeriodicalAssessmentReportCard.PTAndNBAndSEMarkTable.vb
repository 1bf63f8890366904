' Builds one student's periodical-assessment mark table on an Excel report sheet and fills
' matching rows on a second sheet that feeds a chart. First it writes a title row and a header
' row. Each assessment of the three handled kinds gets a block of three columns (mark, percentage,
' grade), starting at column G, followed by an overall-grade column. Then it writes one row per
' subject from the form-level tables, and records each subject's maximum, average and percentage
' in dtGraph. The progress bar moves from 30 to 50 along the way. The form fields xGraphRow,
' xGraphCol and rgbColor carry state in and out of the method.
Imports Microsoft.Office.Interop

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the row index of the last subject row written, so the caller can continue below the
    ''' table. xEndRow is a column letter that closes the merged title range, and xRow is the row
    ''' where the title goes.
    ''' </summary>
    Private Function PTAndNBAndSE_Mark_Table(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal xEndRow As String, ByVal admNo As String, ByVal shXL2 As Excel.Worksheet, ByVal studName As String) As Integer
        ' Column 7 is G. Columns C to F hold the subject name, so assessment blocks begin at G in
        ' both the header and the data rows.
        Dim xAssessCountStartCol As Integer = 7
        Dim xSubCountStartCol As Integer = 7
        ' Holds the column after the last header block, which is the overall-grade column. With
        ' all three assessment kinds present, that is 7 + 3 × 3 = 16 (column P).
        Dim xSubCountColMinusEno As Integer
        Dim xEndCol As Integer
        Dim xStartCol As Integer
        Dim xCol As Integer
        Dim drMarkDetails(), drGraphValues() As DataRow

        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & studName

        ' rgbColor is a form-level field that setCellValues and xlDrawLines take as a
        ' comma-separated RGB string, so each section assigns it before writing.
        rgbColor = "204,192,218" 'purple
        setCellValues(shXl, "C" & xRow, xEndRow & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = 36.75
        rgbColor = "231,227,241"

        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)
        ' Despite its name, this holds a row number: the header row, used later as the top edge of
        ' the border grid.
        xStartCol = xRow
        If dtAssessment.Rows.Count > 0 Then
            rgbColor = "231,227,241"
            For iAssess As Integer = 0 To dtAssessment.Rows.Count - 1
                If dtAssessment.Rows(iAssess).Item("AssessmentId") = gcnstPeriodicalTestId Then 'Periodical Assessment
                    ' The header text is the short name and the converted score on two lines,
                    ' joined by vbCrLf. WrapText on the next line makes Excel show the line break.
                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, False, True, 10, True, dtAssessment.Rows(iAssess).Item("AssessmentShort") & vbCrLf & "(" & dtAssessment.Rows(iAssess).Item("ConvertScore") & ")", True, rgbColor)
                    shXl.Range(getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow).WrapText = True
                    xSubCountStartCol += 1

                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, True, True, 10, True, " %", True, rgbColor)
                    xSubCountStartCol += 1

                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, False, True, 10, True, "Grade", True, rgbColor)
                    xSubCountStartCol += 1

                ElseIf dtAssessment.Rows(iAssess).Item("AssessmentId") = gcnstNoteBookSubmissionId Then 'NoteBook Submission
                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, False, True, 10, True, dtAssessment.Rows(iAssess).Item("AssessmentShort") & vbCrLf & "(" & dtAssessment.Rows(iAssess).Item("ConvertScore") & ")", True, rgbColor)
                    shXl.Range(getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow).WrapText = True
                    xSubCountStartCol += 1

                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, True, True, 10, True, " %", True, rgbColor)
                    xSubCountStartCol += 1

                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, True, True, 10, True, " Grade", True, rgbColor)
                    xSubCountStartCol += 1

                ElseIf dtAssessment.Rows(iAssess).Item("AssessmentId") = gcnstSubjectEnrichmentActivityId Then 'Subject Enrichment Activities
                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, False, True, 10, True, dtAssessment.Rows(iAssess).Item("AssessmentShort") & vbCrLf & "(" & dtAssessment.Rows(iAssess).Item("ConvertScore") & ")", True, rgbColor)
                    shXl.Range(getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow).WrapText = True
                    xSubCountStartCol += 1

                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, True, True, 10, True, " %", True, rgbColor)
                    xSubCountStartCol += 1

                    setCellValues(shXl, getExcelColumnChar(xSubCountStartCol) & xRow, getExcelColumnChar(xSubCountStartCol) & xRow, True, True, 10, True, " Grade", True, rgbColor)
                    xSubCountStartCol += 1
                End If
                ' The chart header is written for every assessment row, whatever its id, so chart
                ' columns follow dtAssessment order, starting from the xGraphCol the caller set.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(iAssess).Item("AssessmentShort")
                xGraphCol += 1
            Next
        End If
        ' Fixed here, after the header loop, so every subject row puts its overall grade in the
        ' same column as the header.
        xSubCountColMinusEno = xSubCountStartCol

        setCellValues(shXl, getExcelColumnChar(xSubCountColMinusEno) & xRow, getExcelColumnChar(xSubCountColMinusEno) & xRow, False, True, 10, True, "Over All Grade", True, rgbColor)

        pgbTermRC.Value = 35
        lblProgressPercentage.Text = "35% of " & studName

        ' Writes one sheet row and one chart-sheet row per subject. xRow and xGraphRow move
        ' together, so both sheets keep one row per subject.
        For iSub As Integer = 0 To dtSubjects.Rows.Count - 1
            ' The option details give the subject's display name and short name for this student.
            ' When nothing matches, the plain subject row is used instead.
            drMarkDetails = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(iSub).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo)
            xRow = xRow + 1
            xGraphRow += 1
            rgbColor = "204,192,218"

            If drMarkDetails.Length > 0 Then
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drMarkDetails(0).Item("SubjectName"), False, rgbColor)
                shXL2.Cells(xGraphRow, 1).Value = drMarkDetails(0).Item("ShortName")
                ' The graph statistics are found by course-subject and subject ids when option
                ' details exist. Otherwise they are found by subject name, wrapped by strSQL.
                drGraphValues = dtGraphValues.Select("CourseSubjectId=" & strSQL(drMarkDetails(0).Item("CourseSubjectId")) & " And SubjectId=" & strSQL(drMarkDetails(0).Item("SubjectId")))
            Else
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, dtSubjects.Rows(iSub).Item("SubjectName"), False, rgbColor)
                shXL2.Cells(xGraphRow, 1).Value = dtSubjects.Rows(iSub).Item("ShortName")
                drGraphValues = dtGraphValues.Select("SubjectName=" & strSQL(dtSubjects.Rows(iSub).Item("SubjectName")))
            End If

            Dim drMarkDetailsPerAss() As DataRow
            Dim iRowCol As Integer = 0
            ' Chart values for each subject start in column 2, because column 1 holds the subject
            ' short name.
            xGraphCol = 2
            ' The control variable is also advanced inside the body, two steps per filled block,
            ' and Next adds one more, so each pass lands on the next block start: 7, then 10, then
            ' 13. With three assessments the bounds are 7 to 13, and the loop runs three passes.
            ' Passes beyond the last assessment skip the inner loop, but still rewrite the overall
            ' grade and advance xGraphCol.
            For iSubCount As Integer = xAssessCountStartCol To (dtAssessment.Rows.Count + xAssessCountStartCol + 3)
                ' Both branches end with Exit For, so this loop only ever looks at assessment
                ' iRowCol. It works as a lookup, not an iteration.
                For iAssess As Integer = iRowCol To (dtAssessment.Rows.Count - 1)
                    ' The filter spans several lines through vbCrLf and spaces. The DataTable
                    ' expression parser treats these as whitespace, so the filter is read as one
                    ' condition.
                    drMarkDetailsPerAss = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " " & vbCrLf & "                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & dtSubjects.Rows(iSub).Item("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(iAssess).Item("AssessmentId"))

                    If drMarkDetailsPerAss.Length > 0 Then
                        ' The colour block is picked by column position, not by assessment id. The
                        ' first assessment in dtAssessment always fills G to I, the second J to L,
                        ' and the third M to O. This mapping holds only if dtAssessment order
                        ' matches the order used to build the header.
                        If iSubCount = xAssessCountStartCol Then
                            rgbColor = "250,191,143"
                            ' IIf evaluates both branches, but Item on a DBNull field returns
                            ' DBNull without throwing, so a null mark simply shows as an empty
                            ' cell.
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("Mark")), "", drMarkDetailsPerAss(0).Item("Mark")), False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, True, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("MarkInPer")), "", drMarkDetailsPerAss(0).Item("MarkInPer")), False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("Grade")), "", drMarkDetailsPerAss(0).Item("Grade")), False, rgbColor)
                        End If

                        ' After the first block, iSubCount is 9, so this test fails in the same
                        ' pass. The test only succeeds on the next pass, when Next has moved
                        ' iSubCount to 10.
                        If iSubCount = xAssessCountStartCol + 3 Then
                            rgbColor = "216,228,188"
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("Mark")), "", drMarkDetailsPerAss(0).Item("Mark")), False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, True, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("MarkInPer")), "", drMarkDetailsPerAss(0).Item("MarkInPer")), False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("Grade")), "", drMarkDetailsPerAss(0).Item("Grade")), False, rgbColor)
                        End If

                        If iSubCount = xAssessCountStartCol + 6 Then
                            rgbColor = "146,205,220"
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("Mark")), "", drMarkDetailsPerAss(0).Item("Mark")), False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, True, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("MarkInPer")), "", drMarkDetailsPerAss(0).Item("MarkInPer")), False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("Grade")), "", drMarkDetailsPerAss(0).Item("Grade")), False, rgbColor)
                        End If
                        ' The percentage is written to the chart sheet at the column for this
                        ' pass, which matches the dtAssessment order used for the chart headers.
                        shXL2.Cells(xGraphRow, xGraphCol).Value = drMarkDetailsPerAss(0).Item("MarkInPer")

                        Exit For
                    Else
                        ' When the student has no mark row for this assessment, the same three
                        ' cells are still coloured and left blank, so the grid stays aligned.
                        If iSubCount = xAssessCountStartCol Then
                            rgbColor = "250,191,143"
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, "", False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, True, False, 11, True, "", False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, "", False, rgbColor)
                        End If

                        If iSubCount = xAssessCountStartCol + 3 Then
                            rgbColor = "216,228,188"
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, "", False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, "", False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, "", False, rgbColor)
                        End If

                        If iSubCount = xAssessCountStartCol + 6 Then
                            rgbColor = "146,205,220"
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, "", False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, "", False, rgbColor)
                            iSubCount += 1
                            setCellValues(shXl, getExcelColumnChar(iSubCount) & xRow, getExcelColumnChar(iSubCount) & xRow, False, False, 11, True, "", False, rgbColor)
                        End If
                        shXL2.Cells(xGraphRow, xGraphCol).Value = ""

                        Exit For
                    End If

                Next

                rgbColor = "221,217,196"
                ' The overall grade comes from SeperateGrade on the last mark row found. Because
                ' it is rewritten on every pass, the final value is the one from the last
                ' assessment that had a lookup.
                If drMarkDetailsPerAss IsNot Nothing AndAlso drMarkDetailsPerAss.Length > 0 Then
                    setCellValues(shXl, getExcelColumnChar(xSubCountColMinusEno) & xRow, getExcelColumnChar(xSubCountColMinusEno) & xRow, False, False, 11, True, IIf(IsDBNull(drMarkDetailsPerAss(0).Item("SeperateGrade")), "", drMarkDetailsPerAss(0).Item("SeperateGrade")), False, rgbColor)
                Else
                    setCellValues(shXl, getExcelColumnChar(xSubCountColMinusEno) & xRow, getExcelColumnChar(xSubCountColMinusEno) & xRow, False, False, 11, True, "", False, rgbColor)
                End If
                xGraphCol += 1
                iRowCol += 1
            Next
            ' Like xStartCol, this holds a row: the current bottom of the table.
            xEndCol = xRow
            rgbColor = "166,166,166"

            ' Borders cover columns 3 to 16 (C to P), from the header row down to the current
            ' subject. The grid is redrawn after each subject, so it always ends at the latest
            ' row.
            xlDrawLines(shXl, xStartCol, xEndCol, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

            Dim drMarkDetailsPerSub() As DataRow
            ' These are the student's mark rows for the subject across all assessments. Only the
            ' first row's TotalMarkInPer is used.
            drMarkDetailsPerSub = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " " & vbCrLf & "                                             And SubjectId=" & dtSubjects.Rows(iSub).Item("SubjectId"))

            ' Each subject appends exactly one dtGraph row, which the code fills through its last
            ' index.
            dtGraph.Rows.Add()

            Dim xCount As Integer = (dtGraph.Rows.Count - 1)
            ' Without graph statistics, MaxPer and AvgPer are set to empty strings, and the short
            ' name falls back to option details, then to the subject row.
            If drGraphValues.Length > 0 Then
                dtGraph.Rows(xCount)("SubjectName") = drGraphValues(0).Item("ShortName")
                dtGraph.Rows(xCount)("MaxPer") = drGraphValues(0).Item("MaxMark")
                dtGraph.Rows(xCount)("AvgPer") = drGraphValues(0).Item("AvgMark")
            Else
                If drMarkDetails.Length > 0 Then
                    dtGraph.Rows(xCount)("SubjectName") = drMarkDetails(0).Item("ShortName")
                Else
                    dtGraph.Rows(xCount)("SubjectName") = dtSubjects.Rows(iSub).Item("ShortName")
                End If
                dtGraph.Rows(xCount)("MaxPer") = ""
                dtGraph.Rows(xCount)("AvgPer") = ""
            End If

            If drMarkDetailsPerSub.Length > 0 Then
                ' Val turns a null or non-numeric total into 0 instead of throwing.
                dtGraph.Rows(xCount)("MarkInPer") = Val(drMarkDetailsPerSub(0).Item("TotalMarkInPer"))
            Else
                dtGraph.Rows(xCount)("MarkInPer") = 0
            End If

            ' Progress moves 2 points per subject from 35. For example, after 5 subjects it reads
            ' 45. With more than 7 subjects it passes 50, and more than 32 subjects would exceed
            ' 100.
            pgbTermRC.Value = 35 + ((iSub + 1) * 2)
            lblProgressPercentage.Text = 35 + ((iSub + 1) * 2) & " % of " & studName
        Next

        ' The header colour is restored in rgbColor before returning, so the caller continues with
        ' that value.
        rgbColor = "231,227,241"
        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 % of " & studName
        ' xRow is the last subject row. If dtSubjects is empty, it is the header row.
        Return xRow
    End Function

End Class
