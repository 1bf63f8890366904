' Writes one student's periodical-assessment grade table into an Excel report sheet, copies
' per-assessment percentages to a second sheet for charting, and adds one dtGraph row per
' promotion subject. dtAssessment supplies the grade columns, and dtSubjects splits the subjects
' into promotion rows ('Y') and an "Additional Subjects" section ('N'). dtStudentOptionDetails
' supplies the student's subject names, dtStudentMarkDetails the grades, and dtGraphValues the
' class maximum and average. Form-level state is shared with other code: rgbColor is set before
' each setCellValues call, xGraphRow and xGraphCol move as the chart sheet fills, and the progress
' bar goes from 30 to 50. The function returns the last row it wrote.
Imports Microsoft.Office.Interop
Imports Microsoft.Reporting.WinForms

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ' These six tables are declared (As New DataTable) in frmPeriodicalAssessmentReportCard.vb; one copy is built.
    'Dim dtStudentMarkDetails, dtAssessment, dtStudentOptionDetails, _
    '        dtGraphValues, dtGraph, dtSubjects As DataTable

    Private Function PPTAndMAOrPFOrSE_Grade_Table(shXl As Excel.Worksheet, xRow As Integer,
                                                  admNo As String,
                                                  shXL2 As Excel.Worksheet, studName As String) As Integer
        ' arrAssessment is reused across every subject and column pass. When the inner assessment
        ' loop is skipped, its last value still drives the total-grade cells.
        Dim arrAssessment, drCurrentStudent, drCurrentSubjectOption As DataRow()
        'Table header for Periodical Assessment
        rgbColor = "204,192,218"
        ' The title row spans C to L. The border drawn at the end covers the same columns (3 to
        ' 12).
        setCellValues(shXl, "C" & xRow, "L" & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)

        xRow = xRow + 1
        ' The row is made taller so the two-line assessment headings (short name, then score in
        ' brackets) fit once WrapText is set.
        shXl.Rows(xRow).RowHeight = 36.75

        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)
        ' Column 7 is G. The heading loop and both grade loops start here, so grades line up under
        ' their headings only while these two start values match.
        Dim intFirstTermCol As Integer = 7
        Dim intAssessmentCol As Integer = 7
        Dim xAssessmentEndCol As Integer
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & studName

        ' Borders start at this Subject heading row, not at the title row above it.
        Dim xAsstStartRow As Integer = xRow

        If dtAssessment.Rows.Count > 0 Then
            rgbColor = "231,227,241"
            For Assessment As Integer = 0 To dtAssessment.Rows.Count - 1
                setCellValues(shXl, getExcelColumnChar(intAssessmentCol) & xRow, getExcelColumnChar(intAssessmentCol) & xRow, False, True, 10, True, dtAssessment.Rows(Assessment)("AssessmentShort") & vbNewLine & _
                                        "(" & dtAssessment.Rows(Assessment)("ConvertScore") & ")", True, rgbColor)
                shXl.Range(getExcelColumnChar(intAssessmentCol) & xRow, getExcelColumnChar(intAssessmentCol) & xRow).WrapText = True
                intAssessmentCol += 1
                ' Chart-sheet headings begin at whatever xGraphCol holds on entry. Subject rows
                ' reset xGraphCol to 2, so values sit under their headings only if it was 2 here.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(Assessment)("AssessmentShort")
                xGraphCol += 1
            Next Assessment
        End If

        ' Worked example: 3 assessments fill G, H and I, so Total Grade goes in J (10) and Over
        ' All Grade in K (11). With 4 assessments these are K and L. With no assessments, Total
        ' Grade lands in G.
        xAssessmentEndCol = intAssessmentCol
        Dim TotalMarkCol As Integer = intAssessmentCol + 1


        setCellValues(shXl, getExcelColumnChar(xAssessmentEndCol) & xRow, getExcelColumnChar(xAssessmentEndCol) & xRow, False, True, 10, True, "Total Grade", True, rgbColor)
        setCellValues(shXl, getExcelColumnChar(TotalMarkCol) & xRow, getExcelColumnChar(TotalMarkCol) & xRow, True, True, 10, True, "Over All Grade", True, rgbColor)
        ' Promotion subjects come first. Each one produces a report row, a chart-sheet row and a
        ' dtGraph row.
        drCurrentSubjectOption = dtSubjects.Select("ConsiderPromotion='Y'")
        If drCurrentSubjectOption.Length > 0 Then
            For currSub As Integer = 0 To drCurrentSubjectOption.Length - 1
                rgbColor = "204,192,218"
                Dim SubjectOptionFound As Boolean = False
                ' admNo and the ids are joined into the filter without quotes, so they must be
                ' values the DataTable expression parser reads as literals, such as numbers. If
                ' the student has no option row, the name comes from dtSubjects instead.
                drCurrentStudent = dtStudentOptionDetails.Select("CourseSubjectId=" & drCurrentSubjectOption(currSub)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow += 1
                ' Both row counters advance together, so each subject's report row and chart row
                ' stay paired.
                xGraphRow += 1
                Dim drOtherSubjects As DataRow()

                If drCurrentStudent.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drCurrentStudent(0)("SubjectName"), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = drCurrentStudent(0)("ShortName")
                    ' Class statistics are matched on both course-subject and subject id. When
                    ' there is no option row, the lookup below matches on SubjectName instead;
                    ' only the first match is used later.
                    drOtherSubjects = dtGraphValues.Select("CourseSubjectId=" & strSQL(drCurrentStudent(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drCurrentStudent(0)("SubjectId")))
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drCurrentSubjectOption(currSub)("SubjectName"), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = drCurrentSubjectOption(currSub)("ShortName")
                    drOtherSubjects = dtGraphValues.Select("SubjectName=" & strSQL(drCurrentSubjectOption(currSub)("SubjectName")))

                End If
                ' intAssessmentIndex always equals assCol minus 7, which picks the assessment
                ' belonging to the current column.
                Dim intAssessmentIndex As Integer = 0
                xGraphCol = 2
                ' The loop runs count + 2 times; with 3 assessments assCol goes from 7 to 11. In
                ' the last two passes intAssessmentIndex is at least count, so the inner loop is
                ' skipped and only the total cells are rewritten.
                For assCol As Integer = intFirstTermCol To dtAssessment.Rows.Count + intFirstTermCol + 1
                    ' Every branch ends in Exit For, so this loop does at most one lookup, for
                    ' assessment intAssessmentIndex. It is a guarded single pass, not a scan.
                    For Assessment As Integer = intAssessmentIndex To dtAssessment.Rows.Count - 1
                        'Assessment = G(7), H(8), I(9) & Total Mark=All Assessment = J(10), K(11), L(12)
                        arrAssessment = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & drCurrentSubjectOption(currSub)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(Assessment)("AssessmentId"))
                        ' Marks are keyed by student, selected periodical assessment, subject and
                        ' assessment. The first matching row supplies every grade shown for this
                        ' column and the totals.
                        If arrAssessment.Length > 0 Then
                            SubjectOptionFound = True

                            ' Only columns 7 to 10 receive a grade cell, so a fifth or later
                            ' assessment gets a heading but nothing beneath it. The first column
                            ' shows PTGrade in its own fill; the next three show Grade.
                            If assCol = intFirstTermCol Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("PTGrade")), "", arrAssessment(0)("PTGrade")), False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 1 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("Grade")), "", arrAssessment(0)("Grade")), False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 2 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("Grade")), "", arrAssessment(0)("Grade")), False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 3 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("Grade")), "", arrAssessment(0)("Grade")), False, rgbColor)
                            End If

                            ' Column 1 of the chart sheet holds the short name, which is why
                            ' xGraphCol restarts at 2 for each subject.
                            If IsDBNull(arrAssessment(0)("MarkInPer")) Then
                                shXL2.Cells(xGraphRow, xGraphCol).Value = ""
                            Else
                                shXL2.Cells(xGraphRow, xGraphCol).Value = arrAssessment(0)("MarkInPer")
                            End If

                            Exit For
                        Else
                            ' A miss blanks only this column's grade cell, so the next pass still
                            ' looks up the next assessment.
                            If assCol = intFirstTermCol Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 1 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 2 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 3 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            shXL2.Cells(xGraphRow, xGraphCol).Value = ""

                            Exit For
                        End If
                    Next Assessment
                    ' Once any assessment for this subject matches, SubjectOptionFound stays True.
                    ' Each later pass then rewrites both totals from the latest non-empty lookup,
                    ' and a later miss keeps the earlier totals. If nothing ever matched, both
                    ' cells are blanked on every pass.
                    If SubjectOptionFound = True Then
                        If arrAssessment.Length > 0 Then
                            If arrAssessment.Length > 0 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(xAssessmentEndCol) & xRow, getExcelColumnChar(xAssessmentEndCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("Internal_Grade")), "", arrAssessment(0)("Internal_Grade")), False, rgbColor)
                                rgbColor = "252,213,180"
                                setCellValues(shXl, getExcelColumnChar(TotalMarkCol) & xRow, getExcelColumnChar(TotalMarkCol) & xRow, True, False, 11, True, IIf(IsDBNull(arrAssessment(0)("PT_Internal_Grade")), "", arrAssessment(0)("PT_Internal_Grade")), False, rgbColor)
                            End If
                        End If
                    Else
                        rgbColor = "216,228,188"
                        setCellValues(shXl, getExcelColumnChar(xAssessmentEndCol) & xRow, getExcelColumnChar(xAssessmentEndCol) & xRow, False, False, 11, True, "", False, rgbColor)
                        rgbColor = "252,213,180"
                        setCellValues(shXl, getExcelColumnChar(TotalMarkCol) & xRow, getExcelColumnChar(TotalMarkCol) & xRow, True, False, 11, True, "", False, rgbColor)
                    End If
                    ' xGraphCol also advances on the two extra passes, so it finishes at 2 + count
                    ' + 2.
                    xGraphCol += 1
                    intAssessmentIndex += 1
                Next assCol

                Dim drcurrSubject As DataRow()
                ' This lookup ignores the periodical assessment. TotalMarkInPer from the first
                ' matching row becomes the chart's MarkInPer.
                drcurrSubject = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                             And SubjectId=" & drCurrentSubjectOption(currSub)("SubjectId"))

                ' dtGraph must already have SubjectName, MaxPer, AvgPer and MarkInPer columns,
                ' because the new row is filled by name. It is always the last row, which is why
                ' Count - 1 finds it.
                dtGraph.Rows.Add()
                Dim xCurrRow As Integer = dtGraph.Rows.Count - 1
                ' Without class statistics, only the short name is set, and MaxPer and AvgPer are
                ' set to empty strings.
                If drOtherSubjects.Length > 0 Then
                    dtGraph.Rows(xCurrRow)("SubjectName") = drOtherSubjects(0)("ShortName")
                    dtGraph.Rows(xCurrRow)("MaxPer") = drOtherSubjects(0)("MaxMark")
                    dtGraph.Rows(xCurrRow)("AvgPer") = drOtherSubjects(0)("AvgMark")
                Else
                    If drCurrentStudent.Length > 0 Then
                        dtGraph.Rows(xCurrRow)("SubjectName") = drCurrentStudent(0)("ShortName")
                    Else
                        dtGraph.Rows(xCurrRow)("SubjectName") = drCurrentSubjectOption(currSub)("ShortName")
                    End If
                    dtGraph.Rows(xCurrRow)("MaxPer") = ""
                    dtGraph.Rows(xCurrRow)("AvgPer") = ""

                End If
                If drcurrSubject.Length > 0 Then
                    ' Val turns the stored percentage into a number. If no mark row exists,
                    ' MarkInPer is 0.
                    dtGraph.Rows(xCurrRow)("MarkInPer") = Val(drcurrSubject(0)("TotalMarkInPer"))
                Else
                    dtGraph.Rows(xCurrRow)("MarkInPer") = 0
                End If

                ' Progress rises by 2 per promotion subject. For example, 4 subjects show 32, 34,
                ' 36 and 38, then the end of the function sets 50.
                pgbTermRC.Value = 30 + ((currSub + 1) * 2)
                lblProgressPercentage.Text = 30 + ((currSub + 1) * 2) & " % of " & studName

            Next currSub
        End If
        'Additional subjects
        drCurrentSubjectOption = dtSubjects.Select("ConsiderPromotion='N'")
        ' The section starts with a 2.25-point spacer row, then a heading row with an orange
        ' marker in column C and the label across D to L.
        If drCurrentSubjectOption.Length > 0 Then
            xRow = xRow + 1
            shXl.Rows(xRow).RowHeight = 2.25
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shXl, "D" & xRow, "L" & xRow, True, True, 11, False, "Additional Subjects", False, rgbColor)
            For currSub As Integer = 0 To drCurrentSubjectOption.Length - 1
                rgbColor = "204,192,218"
                ' This section uses the same grade layout as the promotion rows, but writes
                ' nothing to the chart sheet or dtGraph.
                Dim SubjectOptionFound As Boolean = False
                drCurrentStudent = dtStudentOptionDetails.Select("CourseSubjectId=" & drCurrentSubjectOption(currSub)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
                xRow += 1
                ' xGraphRow still advances for each additional subject, so each one leaves an
                ' unwritten row on the chart sheet.
                xGraphRow += 1
                If drCurrentStudent.Length > 0 Then
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drCurrentStudent(0)("SubjectName"), False, rgbColor)
                Else
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drCurrentSubjectOption(currSub)("SubjectName"), False, rgbColor)
                End If
                Dim intAssessmentIndex As Integer = 0
                ' This loop follows the promotion loop exactly: one lookup per pass, grades only
                ' in columns 7 to 10, and the totals rewritten on every pass.
                For assCol As Integer = intFirstTermCol To dtAssessment.Rows.Count + intFirstTermCol + 1
                    For Assessment As Integer = intAssessmentIndex To dtAssessment.Rows.Count - 1
                        'Assessment = G(7), H(8), I(9) & Total Mark=All Assessment = J(10), K(11), L(12)
                        arrAssessment = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & drCurrentSubjectOption(currSub)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(Assessment)("AssessmentId"))
                        If arrAssessment.Length > 0 Then
                            SubjectOptionFound = True

                            If assCol = intFirstTermCol Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("PTGrade")), "", arrAssessment(0)("PTGrade")), False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 1 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("Grade")), "", arrAssessment(0)("Grade")), False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 2 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("Grade")), "", arrAssessment(0)("Grade")), False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 3 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("Grade")), "", arrAssessment(0)("Grade")), False, rgbColor)
                            End If

                            Exit For
                        Else
                            If assCol = intFirstTermCol Then
                                rgbColor = "183,222,232"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 1 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 2 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If
                            If assCol = intFirstTermCol + 3 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(assCol) & xRow, getExcelColumnChar(assCol) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            Exit For
                        End If
                    Next Assessment
                    If SubjectOptionFound = True Then
                        If arrAssessment.Length > 0 Then
                            If arrAssessment.Length > 0 Then
                                rgbColor = "216,228,188"
                                setCellValues(shXl, getExcelColumnChar(xAssessmentEndCol) & xRow, getExcelColumnChar(xAssessmentEndCol) & xRow, False, False, 11, True, IIf(IsDBNull(arrAssessment(0)("Internal_Grade")), "", arrAssessment(0)("Internal_Grade")), False, rgbColor)
                                rgbColor = "252,213,180"
                                setCellValues(shXl, getExcelColumnChar(TotalMarkCol) & xRow, getExcelColumnChar(TotalMarkCol) & xRow, True, False, 11, True, IIf(IsDBNull(arrAssessment(0)("PT_Internal_Grade")), "", arrAssessment(0)("PT_Internal_Grade")), False, rgbColor)
                            End If
                        End If
                    Else
                        rgbColor = "216,228,188"
                        setCellValues(shXl, getExcelColumnChar(xAssessmentEndCol) & xRow, getExcelColumnChar(xAssessmentEndCol) & xRow, False, False, 11, True, "", False, rgbColor)
                        rgbColor = "252,213,180"
                        setCellValues(shXl, getExcelColumnChar(TotalMarkCol) & xRow, getExcelColumnChar(TotalMarkCol) & xRow, True, False, 11, True, "", False, rgbColor)
                    End If

                    intAssessmentIndex += 1
                Next assCol
            Next currSub
        End If
        ' The end row is the last subject row written. If there are no subjects at all, it is the
        ' Subject heading row.
        Dim xAsstEndRow As Integer = xRow
        rgbColor = "166,166,166"
        ' Grey borders cover columns C to L from the Subject heading row down to the last subject
        ' row.
        xlDrawLines(shXl, xAsstStartRow, xAsstEndRow, 3, 12, 1, True, True, True, True, True, True, True, 2, rgbColor)

        ' Progress is set to a fixed 50 here, whatever value the per-subject steps reached.
        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 % of " & studName


        ' The returned value is the last row used, not the next free one.
        Return xRow
    End Function
End Class
