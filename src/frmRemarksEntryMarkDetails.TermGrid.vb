' Fills dgvRemarksMarkDetails with one student's term marks (the student given by AdmnNo), using
' data tables and settings held on the form. FillGridTerm first builds matching header and width
' lists from the internal ('I') and terminal ('E') rows of dtAssTerm. It then writes one row per
' subject in dtSubjectsTerm, a bold totals row, and a block for additional subjects. Inside a row,
' columns are found by a running index that each write advances, not by looking up headers, so
' writes must follow the order in which the headers were added. The form's tables, totals,
' promotion settings and AdmnNo must be loaded before the call, and subjectGrade is cleared and
' rebuilt on each call.
Partial Class frmRemarksEntryMarkDetails
    Inherits System.Windows.Forms.Form

    Private Sub FillGridTerm()
        Dim drs() As DataRow
        Dim drt() As DataRow
        Dim dr() As DataRow
        Dim DrSubjectAdditional() As DataRow
        ' Despite its name, rowNo is the running column index within a row. rowNo1 is the grid row
        ' index used for the totals row and the additional-subject rows.
        Dim rowNo As Integer = 0, rowNo1 As Integer = 0
        Dim maxMark As Decimal, terminalMaxMark As Decimal
        Dim InternalMark As String = "", terminalGrade As String = ""
        Dim consider As String = "", considerTer As String = ""
        Dim dectotal As String = "", DectotalTer As String = "", acadGrade As String = ""
        Dim totalInternalMark As Decimal = 0, totalTerminalMark As Decimal = 0
        Dim percentageMark As String = "", percentageTotalMarkTer As String = ""
        Dim AverageAllInternal As Decimal = 0, AverageAllTerminal As Decimal = 0, AverageTotal As Decimal = 0
        Dim TotalPercentage As Decimal = 0, AverageAllTotal As Decimal = 0, percentage As Decimal = 0
        Dim dt As DataTable
        Dim prevAssId As String = ""
        Dim ColCount = 0, xcount = 0, ycount = 0
        Dim DrReport() As DataRow
        Dim AbsentChar As String = ""

        ' Text shown in place of a mark whenever a row's Attendance is "A". It is read once
        ' through mdlDatabase.getParams on mdlConnection.conReg rather than once per cell.
        AbsentChar = mdlDatabase.getParams("USA_ABSENT_CHARACTER", mdlConnection.conReg, Nothing)
        dgvRemarksMarkDetails.RowHeadersVisible = False
        With dgvRemarksMarkDetails


            ' ColumnWidth and HeaderList are built by the same branches in the same order, so
            ' entry i of each describes grid column i. With 3 internal and 2 terminal assessments,
            ' both lists get 1 + 3 + 1 + 2 + 3 = 10 entries.
            ColumnWidth.Clear()
            'Subject ColumnType
            ColumnWidth.Add(35)

            If dtAssTerm.Rows.Count > 0 Then
                drs = dtAssTerm.Select("AssessmentType='I'")
                If drs.Length > 0 Then
                    For loopCount As Integer = 0 To drs.Length - 1
                        ColumnWidth.Add(15)
                    Next
                    ' Width for the internal Total column. It is added only when at least one
                    ' internal assessment exists, matching the header that is added the same way
                    ' below.
                    ColumnWidth.Add(15)
                End If
            End If

            'terminal type assessment
            drt = dtAssTerm.Select("AssessmentType='E'")

            ' Terminal assessments get one column each and no total column of their own.
            If drt.Length > 0 Then

                For loopCount As Integer = 0 To drt.Length - 1
                    ColumnWidth.Add(15)
                Next
            End If

            'Total/ Percentage/Grade
            ColumnWidth.Add(20)
            ColumnWidth.Add(10)
            ColumnWidth.Add(15)


            HeaderList.Clear()

            .ColumnHeadersHeight() = 35
            HeaderList.Add("Subject")

            'internal
            'total
            If dtAssTerm.Rows.Count > 0 Then
                ' drs is assigned only inside this check, so it stays Nothing when dtAssTerm has
                ' no rows. The subject loop tests IsNothing(drs) for that case.
                drs = dtAssTerm.Select("AssessmentType='I'")
                If drs.Length > 0 Then
                    For loopCount As Integer = 0 To drs.Length - 1
                        ' Each header is the assessment's short name followed by its MaxMark,
                        ' passed through getTwoDecimals and shown in brackets.
                        HeaderList.Add(drs(loopCount)("AssessmentShort") & " (" & getTwoDecimals(drs(loopCount)("MaxMark")) & ")")
                    Next
                    ' The bracketed maximum for the internal total comes from internalTotal, not
                    ' from adding up the MaxMark values of the columns before it.
                    HeaderList.Add("Total (" & internalTotal & ")")
                End If
            End If

            'terminal type assessment
            drt = dtAssTerm.Select("AssessmentType='E'")
            If drt.Length > 0 Then
                For loopCount As Integer = 0 To drt.Length - 1
                    HeaderList.Add(drt(loopCount)("AssessmentShort") & "  (" & getTwoDecimals(drt(loopCount)("MaxMark")) & ")")
                Next
            End If

            ' The last three headers are always present, whatever assessments exist. Their
            ' brackets use termTotal for the grand total.
            HeaderList.Add("Grand Total (" & termTotal & ")")
            HeaderList.Add("%")

            HeaderList.Add("Overall Gr.")

            Dim arrHeader() As String = HeaderList.ToArray
            Dim arrColumnWidth() As Double = ColumnWidth.ToArray

            ' Grid columns are created from the header array and then sized from the width array.
            ' The two arrays come from lists with the same length and order.
            mdlDataGridView.uDgdfillHeader(dgvRemarksMarkDetails, arrHeader)
            mdlDataGridView.uDgdSetColumnWidthAuto(dgvRemarksMarkDetails, arrColumnWidth)
            Dim ColCount1 = HeaderList.Count
            .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            'Disabling sort icon
            For loopCount As Integer = 0 To ColCount1 - 1
                mdlDataGridView.udgdColumnNotSortable(dgvRemarksMarkDetails, {loopCount})
            Next

            rowNo = 0
            ' subjectGrade collects each subject's displayed grade followed by a comma. It is
            ' cleared here so grades from an earlier call do not carry over.
            subjectGrade = ""
            ' The grid row index equals mainLoop, so the grid must hold no rows when this loop
            ' starts. Each pass adds exactly one row and then writes into it.
            For mainLoop As Integer = 0 To dtSubjectsTerm.Rows.Count - 1
                rowNo = 0

                .Rows.Add()

                ' A student-specific option row for this course subject supplies the displayed
                ' name when one exists. Otherwise the subject's own name is used. AdmnNo is put
                ' into the filter unquoted, so the match is numeric.
                dr = dtStudentOptionDetTerm.Select("CourseSubjectId=" & dtSubjectsTerm.Rows(mainLoop)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo)
                If dr.Length > 0 Then
                    .Rows(mainLoop).Cells(rowNo).Value = dr(0)("SubjectName")
                Else
                    .Rows(mainLoop).Cells(rowNo).Value = dtSubjectsTerm.Rows(mainLoop)("SubjectName")
                End If

                rowNo = rowNo + 1

                If Not IsNothing(drs) Then
                    If drs.Length > 0 Then
                        InternalMark = ""
                        terminalGrade = ""
                        ' rowNo restarts at 0 and rises by one per internal assessment, so after
                        ' the loop it equals drs.Length. Cells in the loop are addressed as
                        ' loopCount + 1 instead.
                        rowNo = 0

                        For loopCount As Integer = 0 To drs.Length - 1
                            ' Only assessments set up for this subject with ConsiderPromotion 'Y'
                            ' are filled. For any other assessment the cell is left untouched and
                            ' unaligned, but rowNo still advances, so later columns stay in place.
                            DrSubjectAdditional = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjectsTerm.Rows(mainLoop)("SubjectId") & " And " & "AssessmentId=" & drs(loopCount)("AssessmentId") & " And " & " ConsiderPromotion='Y'")
                            If DrSubjectAdditional.Length > 0 Then
                                If DrSubjectAdditional.Length > 0 Then
                                    dectotal = DrSubjectAdditional(0)("ConsiderPromotion")
                                End If
                                ' Mark rows are matched on assessment, subject and student, and
                                ' only the first matching row is read.
                                dr = dtStudentMarkDetails.Select("AssessmentId=" & drs(loopCount)("AssessmentId") & " AND SubjectId=" & dtSubjectsTerm.Rows(mainLoop)("SubjectId") & " AND AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='Y'")
                                If dr.Length > 0 Then
                                    Dim dt1 As New DataTable
                                    dt1 = dr.CopyToDataTable
                                    ''----------------To Avoid Grade calculating two times
                                    If InternalMark = "" Then
                                        ' This block runs for each assessment until a non-empty
                                        ' InternalMark is found. So the subject's internal mark is
                                        ' added to totalInternalMark at most once; an empty value
                                        ' adds 0 and lets the next assessment try again.
                                        If dectotal = "Y" Then
                                            If IsDBNull(dr(0)("InternalMark")) OrElse dr(0)("InternalMark") = "" Then
                                                totalInternalMark = totalInternalMark + 0
                                            Else
                                                totalInternalMark = totalInternalMark + Val(dr(0)("InternalMark"))
                                            End If
                                        End If
                                        If IsDBNull(dr(0)("InternalMark")) OrElse dr(0)("InternalMark") = "" Then
                                            InternalMark = ""
                                        Else
                                            InternalMark = dr(0)("InternalMark")
                                        End If
                                        If Not IsDBNull(dr(0)("InternalMarkInPer")) Then
                                            ourRound(dr(0)("InternalMarkInPer"))
                                        End If
                                        If Not IsDBNull(dr(0)("InternalGrade")) Then
                                            acadGrade = dr(0)("InternalGrade")
                                        End If
                                    End If

                                    ' Display rule for a mark cell: with no attendance recorded it
                                    ' shows Mark (blank if null or empty); with "A" it shows
                                    ' AbsentChar; any other attendance value shows Mark as stored.
                                    If IsDBNull(dr(0)("Attendance")) Then
                                        If IsDBNull(dr(0)("Mark")) OrElse dr(0)("Mark") = "" Then
                                            .Rows(mainLoop).Cells(loopCount + 1).Value = ""
                                        Else
                                            .Rows(mainLoop).Cells(loopCount + 1).Value = dr(0)("Mark")
                                        End If
                                    Else
                                        If dr(0)("Attendance") = "A" Then
                                            .Rows(mainLoop).Cells(loopCount + 1).Value = AbsentChar

                                        Else
                                            .Rows(mainLoop).Cells(loopCount + 1).Value = dr(0)("Mark")

                                        End If
                                    End If

                                Else

                                    ' An assessment that is set up for the subject but has no mark
                                    ' row for the student shows an empty cell.
                                    .Rows(mainLoop).Cells(loopCount + 1).Value = ""
                                End If
                                .Rows(mainLoop).Cells(loopCount + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            End If
                            rowNo = rowNo + 1
                        Next

                        ' This moves rowNo from drs.Length to drs.Length + 1, the internal Total
                        ' column. With 3 internal assessments the total goes in column 4, and the
                        ' next increment leaves rowNo on column 5, the first terminal column.
                        rowNo = rowNo + 1
                        .Rows(mainLoop).Cells(rowNo).Value = InternalMark
                        .Rows(mainLoop).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        rowNo = rowNo + 1
                    End If
                End If

                If Not IsNothing(drt) Then
                    If drt.Length > 0 Then
                        terminalGrade = ""
                        considerTer = ""
                        ' The terminal totals and grade are cleared per subject. totalTerminalMark
                        ' is not cleared, because it gathers marks across all subjects for the
                        ' totals row.
                        Dim terminalCounted As Boolean = False
                        For loopCount As Integer = 0 To drt.Length - 1
                            DrSubjectAdditional = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjectsTerm.Rows(mainLoop)("SubjectId") & " And " & "AssessmentId=" & drt(loopCount)("AssessmentId") & " And ConsiderPromotion='Y'")
                            If DrSubjectAdditional.Length > 0 Then
                                DectotalTer = DrSubjectAdditional(0)("ConsiderPromotion")
                            End If

                            ' Unlike the internal loop, the mark lookup and cell write happen for
                            ' every terminal assessment, whether or not a set-up row was found for
                            ' this subject.
                            dr = dtStudentMarkDetails.Select("AssessmentId=" & drt(loopCount)("AssessmentId") & " AND SubjectId=" & dtSubjectsTerm.Rows(mainLoop)("SubjectId") & " AND AdmissionNo=" & AdmnNo & " And ConsiderPromotion='Y'")
                            If dr.Length > 0 Then
                                ' terminalCounted works as the "already counted" flag for
                                ' TerminalMark, so only the first terminal row with marks adds it.
                                If Not terminalCounted Then
                                    terminalCounted = True
                                    ' The subject's TerminalMark counts toward totalTerminalMark
                                    ' only when DectotalTer is "Y". A null TerminalMark adds 0.
                                    If DectotalTer = "Y" Then
                                        If IsDBNull(dr(0)("TerminalMark")) Then
                                            totalTerminalMark = totalTerminalMark + 0
                                        Else
                                            totalTerminalMark = totalTerminalMark + Val(dr(0)("TerminalMark"))
                                        End If
                                    End If

                                    If IsDBNull(dr(0)("TerminalGrade")) Then
                                        terminalGrade = ""
                                    Else
                                        terminalGrade = dr(0)("TerminalGrade")
                                    End If
                                End If

                                ' This uses the same display rule as the internal cells. The
                                ' column is rowNo, carried on from the internal block, or column 1
                                ' when there are no internal assessments.
                                If IsDBNull(dr(0)("Attendance")) Then
                                    If IsDBNull(dr(0)("Mark")) OrElse dr(0)("Mark") = "" Then
                                        .Rows(mainLoop).Cells(rowNo).Value = ""
                                    Else
                                        .Rows(mainLoop).Cells(rowNo).Value = dr(0)("Mark")
                                    End If
                                Else
                                    If dr(0)("Attendance") = "A" Then
                                        .Rows(mainLoop).Cells(rowNo).Value = AbsentChar
                                    Else
                                        .Rows(mainLoop).Cells(rowNo).Value = dr(0)("Mark")
                                    End If
                                End If
                            Else
                                .Rows(mainLoop).Cells(rowNo).Value = ""
                            End If

                            .Rows(mainLoop).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            rowNo = rowNo + 1
                        Next
                    End If
                End If

                ' Cleared per subject so that a subject with no mark rows shows blank Grand Total,
                ' % and grade cells rather than the previous subject's values.
                percentageMark = "" : percentageTotalMarkTer = "" : terminalGrade = ""

                ' This lookup has no assessment or ConsiderPromotion filter. The first mark row
                ' for the subject supplies the term-level TermMark, TermMarkInPer and grade.
                dr = dtStudentMarkDetails.Select("SubjectId=" & dtSubjectsTerm.Rows(mainLoop)("SubjectId") & " AND AdmissionNo=" & AdmnNo)

                If dr.Length > 0 Then
                    If IsDBNull(dr(0)("TermMark")) Then

                        percentageMark = ""
                    Else
                        percentageMark = dr(0)("TermMark")
                    End If
                    If IsDBNull(dr(0)("TermMarkInPer")) Then
                        percentageTotalMarkTer = ""
                    Else
                        percentageTotalMarkTer = ourRound(dr(0)("TermMarkInPer"))
                    End If

                    ' PromotionGrade is shown only when promotionMethod is exactly
                    ' "Internal/Terminal". Any other setting shows TermGrade.
                    If promotionMethod = "Internal/Terminal" Then
                        If IsDBNull(dr(0)("PromotionGrade")) Then
                            terminalGrade = ""
                        Else
                            terminalGrade = dr(0)("PromotionGrade")
                        End If
                    Else
                        If IsDBNull(dr(0)("TermGrade")) Then
                            terminalGrade = ""
                        Else
                            terminalGrade = dr(0)("TermGrade")
                        End If
                    End If

                    ' This builds a comma-terminated list. Grades A, then empty, then B give "A,",
                    ' then "A,,", then "A,,B,". An empty grade while the list is still empty adds
                    ' neither text nor a comma.
                    subjectGrade &= terminalGrade
                    If subjectGrade <> "" Then
                        subjectGrade &= ","
                    End If
                End If

                ' The last three cells are written at the running index, so they follow directly
                ' after the last terminal column.
                .Rows(mainLoop).Cells(rowNo).Value = percentageMark
                .Rows(mainLoop).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                rowNo = rowNo + 1
                .Rows(mainLoop).Cells(rowNo).Value = percentageTotalMarkTer
                .Rows(mainLoop).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                rowNo = rowNo + 1

                .Rows(mainLoop).Cells(rowNo).Value = terminalGrade
                .Rows(mainLoop).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            Next

            ' The totals row is added only when at least one subject was listed. rowNo1 takes the
            ' current RowCount, which is the index the new row receives.
            If dtSubjectsTerm.Rows.Count > 0 Then
                rowNo = 0 : rowNo1 = 0

                rowNo1 = .RowCount
                .Rows.Add()

                .Rows(rowNo1).Cells(rowNo).Value = "Total Marks"
                .Rows(rowNo1).Cells(rowNo).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                ' The maximum obtainable internal marks are PromotionalSubjectCountTerm subjects
                ' times internalTotal each. A result of zero skips the internal total cell and
                ' leaves rowNo at 1.
                AverageAllInternal = CDec(PromotionalSubjectCountTerm) * internalTotal

                rowNo = rowNo + 1
                If AverageAllInternal <> 0 Then
                    percentage = (totalInternalMark / AverageAllInternal) * 100
                    percentage = ourRound(Convert.ToDouble(percentage))
                    terminalGrade = getGradeTerm(percentage)

                    ' The internal sum is placed at drs.Length + 1, the internal Total column, so
                    ' rowNo then points at the first terminal column.
                    rowNo = drs.Length + 1
                    .Rows(rowNo1).Cells(rowNo).Value = totalInternalMark
                    .Rows(rowNo1).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Rows(rowNo1).Cells(rowNo).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    rowNo = rowNo + 1

                End If

                ' When the internal step was skipped, rowNo is still 1, so the terminal sum lands
                ' in column 1. Otherwise it lands in the first terminal column, drs.Length + 2.
                AverageAllTerminal = CDec(PromotionalSubjectCountTerm) * terminalTotal
                If AverageAllTerminal <> 0 Then
                    percentage = (totalTerminalMark / AverageAllTerminal) * 100
                    percentage = ourRound(Convert.ToDouble(percentage))
                    terminalGrade = getGradeTerm(percentage)

                    .Rows(rowNo1).Cells(rowNo).Value = totalTerminalMark
                    .Rows(rowNo1).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Rows(rowNo1).Cells(rowNo).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    rowNo = rowNo + 1

                End If
                Dim PercentageColumn As Integer

                ' With no promotional subjects, no grand total, percentage or overall grade is
                ' written; the Else branch only zeroes the locals.
                If PromotionalSubjectCountTerm <> 0 Then

                    AverageTotal = CDec(PromotionalSubjectCountTerm) * termTotal

                    If AverageTotal <> 0 Then
                        AverageAllTotal = totalInternalMark + totalTerminalMark
                        ' The overall percentage is the combined sums over the maximum. For 5
                        ' subjects with termTotal 100, sums of 150 and 250 give 400 / 500 * 100 =
                        ' 80, which is then passed through ourRound.
                        TotalPercentage = (AverageAllTotal / AverageTotal) * 100
                        TotalPercentage = ourRound(Convert.ToDouble(TotalPercentage))
                        ' The sum and percentage go at the running index left by the internal and
                        ' terminal steps and the column after it, not at a position looked up from
                        ' the headers.
                        .Rows(rowNo1).Cells(rowNo).Value = AverageAllTotal
                        .Rows(rowNo1).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(rowNo1).Cells(rowNo).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        rowNo = rowNo + 1
                        .Rows(rowNo1).Cells(rowNo).Value = TotalPercentage
                        .Rows(rowNo1).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(rowNo1).Cells(rowNo).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                        ' The lowest grade band is the row with the smallest MinPercentage. If the
                        ' grade table is empty, minPer becomes 0 and dr stays empty, so no overall
                        ' grade is written.
                        dtGrade = getGradeT()
                        If dtGrade.Rows.Count > 0 Then
                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                        Else
                            minPer = 0
                        End If
                        dr = dtGrade.Select("MinPercentage=" & minPer)

                        ' The overall grade is written only when a lowest band exists and at least
                        ' one subject added to subjectGrade. Otherwise its cell stays blank.
                        If dr.Length > 0 And subjectGrade <> "" Then

                            ' subjectGrade is replaced here by the Boolean result of Contains,
                            ' stored as a string and then tested as a Boolean below (this needs
                            ' Option Strict Off). After this line it no longer holds the grade
                            ' list. The search is made on whole comma-separated entries, so a
                            ' grade name inside another grade name does not match.
                            subjectGrade = ("," & subjectGrade).Contains("," & dr(0)("gradename") & ",")
                            dt = dr.CopyToDataTable
                            DrReport = dtStudentMarkDetails.Select("AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & dr(0)("GradeId"))
                            ' With subject-wise promotion, any subject holding the lowest grade
                            ' makes that grade the overall one. Otherwise, and always without
                            ' subject-wise promotion, getGradeTerm works the grade out from the
                            ' rounded overall percentage, in the cell after the percentage.
                            If subjectWisePromotionMethod = True Then
                                If subjectGrade Then
                                    rowNo = rowNo + 1
                                    .Rows(rowNo1).Cells(rowNo).Value = dr(0)("gradename")
                                Else
                                    rowNo = rowNo + 1

                                    .Rows(rowNo1).Cells(rowNo).Value = getGradeTerm(TotalPercentage)
                                End If

                            Else
                                rowNo = rowNo + 1

                                .Rows(rowNo1).Cells(rowNo).Value = getGradeTerm(TotalPercentage)

                            End If
                            .Rows(rowNo1).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(rowNo1).Cells(rowNo).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                        End If
                    End If
                Else
                    AverageTotal = 0
                    AverageAllTotal = 0
                    TotalPercentage = 0
                    TotalPercentage = 0

                End If
            End If
            'Additional SUbject ******************************************************************************************

            rowNo1 = rowNo1 + 1
            rowNo = 0
            ' The additional-subject block needs both subjects and assessments. It reuses the main
            ' grid's columns and puts its own headings in a red separator row rather than in the
            ' column headers.
            If dtSubjectAdditionalTerm.Rows.Count > 0 AndAlso dtAssAdditionalTerm.Rows.Count > 0 Then

                rowNo1 = .RowCount
                .Rows.Add()

                .Rows(rowNo1).Cells(rowNo).Value = "Additional Subject"
                .Rows(rowNo1).Cells(rowNo).Style.ForeColor = Color.Red
                .Rows(rowNo1).Height = 35
                .Rows(rowNo1).Cells(rowNo).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rowNo = rowNo + 1
                Dim previous As String = ""
                If dtAssAdditionalTerm.Rows.Count > 0 Then
                    ' dtAssAdditionalTerm can repeat an AssessmentId on consecutive rows. A
                    ' heading is written only when the id changes, but rowNo advances for every
                    ' row, so ids A, A, B put A in column 1, leave column 2 blank and put B in
                    ' column 3.
                    previous = dtAssAdditionalTerm.Rows(0)("AssessmentId")
                    For loopCount As Integer = 0 To dtAssAdditionalTerm.Rows.Count - 1
                        If loopCount <> 0 Then

                            If previous <> dtAssAdditionalTerm.Rows(loopCount)("AssessmentId") Then

                                previous = dtAssAdditionalTerm.Rows(loopCount)("AssessmentId")
                                .Rows(rowNo1).Cells(rowNo).Value = dtAssAdditionalTerm.Rows(loopCount)("AssessmentShort")
                            End If
                        Else
                            .Rows(rowNo1).Cells(rowNo).Value = dtAssAdditionalTerm.Rows(loopCount)("AssessmentShort")
                        End If

                        .Rows(rowNo1).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(rowNo1).Cells(rowNo).Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        rowNo = rowNo + 1
                    Next
                End If

                ' rowNo1 now points at the first additional-subject row, which is added at the top
                ' of the loop below. Each pass adds one row and then advances rowNo1 to match it.
                rowNo1 = rowNo1 + 1
                rowNo = 0

                For mainLoop As Integer = 0 To dtSubjectAdditionalTerm.Rows.Count - 1
                    rowNo = 0

                    .Rows.Add()

                    ' The name comes from the same option-row lookup as the main subjects, matched
                    ' here on the additional subject's CourseSubjectId.
                    dr = dtStudentOptionDetTerm.Select("CourseSubjectId=" & dtSubjectAdditionalTerm.Rows(mainLoop)("CourseSubjectId") & " And AdmissionNo=" & AdmnNo)
                    If dr.Length > 0 Then
                        .Rows(rowNo1).Cells(rowNo).Value = dr(0)("SubjectName")
                    Else
                        .Rows(rowNo1).Cells(rowNo).Value = dtSubjectAdditionalTerm.Rows(mainLoop)("SubjectName")
                    End If
                    rowNo = rowNo + 1
                    Dim asmntid As String = ""
                    ' Data cells follow the same run-of-ids rule as the heading row, so each mark
                    ' sits under its heading, and a repeated id leaves its cell untouched.
                    asmntid = dtAssAdditionalTerm.Rows(0)("AssessmentId")

                    For loopCount As Integer = 0 To dtAssAdditionalTerm.Rows.Count - 1
                        If loopCount <> 0 Then
                            If asmntid <> dtAssAdditionalTerm.Rows(loopCount)("AssessmentId") Then
                                asmntid = dtAssAdditionalTerm.Rows(loopCount)("AssessmentId")
                                ' Additional marks are matched by CourseSubjectId with
                                ' ConsiderPromotion 'N', unlike the main section's SubjectId with
                                ' 'Y'. They never feed the totals row.
                                DrSubjectAdditional = dtStudentMarkDetails.Select("AssessmentId=" & asmntid & " And CourseSubjectId=" & dtSubjectAdditionalTerm.Rows(mainLoop)("CourseSubjectId") & " And AdmissionNo=" & AdmnNo & " And ConsiderPromotion='N'")
                                If DrSubjectAdditional.Length > 0 Then
                                    Dim dt3 As DataTable = DrSubjectAdditional.CopyToDataTable
                                    If IsDBNull(DrSubjectAdditional(0)("Attendance")) Then
                                        If IsDBNull(DrSubjectAdditional(0)("Mark")) OrElse DrSubjectAdditional(0)("Mark") = "" Then
                                            .Rows(rowNo1).Cells(rowNo).Value = ""
                                        Else
                                            ' Additional marks are shown as mark over maximum, the
                                            ' maximum passed through ourRound, so each cell
                                            ' carries its own scale in the absence of a bracketed
                                            ' header.
                                            .Rows(rowNo1).Cells(rowNo).Value = DrSubjectAdditional(0)("Mark") & "/" & ourRound(DrSubjectAdditional(0)("MaxMark"))
                                        End If
                                    Else
                                        If DrSubjectAdditional(0)("Attendance") = "A" Then
                                            .Rows(rowNo1).Cells(rowNo).Value = AbsentChar

                                        Else
                                            .Rows(rowNo1).Cells(rowNo).Value = DrSubjectAdditional(0)("Mark") & "/" & ourRound(DrSubjectAdditional(0)("MaxMark"))

                                        End If
                                    End If
                                Else
                                    .Rows(rowNo1).Cells(rowNo).Value = ""
                                End If
                                .Rows(rowNo1).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            End If
                        Else
                            ' The first assessment row has no earlier id to compare against, so it
                            ' always gets the same lookup and display as a changed id above.
                            DrSubjectAdditional = dtStudentMarkDetails.Select("AssessmentId=" & asmntid & " And CourseSubjectId=" & dtSubjectAdditionalTerm.Rows(mainLoop)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='N'")
                            If DrSubjectAdditional.Length > 0 Then
                                Dim dt3 As DataTable = DrSubjectAdditional.CopyToDataTable
                                If IsDBNull(DrSubjectAdditional(0)("Attendance")) Then
                                    If IsDBNull(DrSubjectAdditional(0)("Mark")) OrElse DrSubjectAdditional(0)("Mark") = "" Then
                                        .Rows(rowNo1).Cells(rowNo).Value = ""
                                    Else
                                        .Rows(rowNo1).Cells(rowNo).Value = DrSubjectAdditional(0)("Mark") & "/" & ourRound(DrSubjectAdditional(0)("MaxMark"))

                                    End If
                                Else
                                    If DrSubjectAdditional(0)("Attendance") = "A" Then
                                        .Rows(rowNo1).Cells(rowNo).Value = AbsentChar

                                    Else
                                        .Rows(rowNo1).Cells(rowNo).Value = DrSubjectAdditional(0)("Mark") & "/" & ourRound(DrSubjectAdditional(0)("MaxMark"))
                                    End If

                                End If
                            Else
                                .Rows(rowNo1).Cells(rowNo).Value = ""
                            End If
                            .Rows(rowNo1).Cells(rowNo).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        End If
                        rowNo = rowNo + 1

                    Next
                    rowNo1 = rowNo1 + 1
                Next
            End If


        End With
    End Sub
End Class
