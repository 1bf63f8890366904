' Fills the remarks mark-details grid for one student (AdmnNo) and the term chosen in cboTerm,
' using DataTables the form has already loaded. The selected term's assessments set the column
' layout. Each promotional subject then gets a row with its assessment marks, term mark, rounded
' percentage and grade, and those rows accumulate GrTotal and the comma list subjectGrade. A bold
' total row reads both values to show the overall total, percentage and grade, choosing between
' the lowest grade and a percentage-based grade. If additional subjects and assessments exist, a
' red caption row and one row per additional subject follow, each showing marks as mark over
' maximum.
Imports System.Data.SqlClient


Partial Public Class frmRemarksEntryMarkDetails
    Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Builds headers, widths and every row in one pass, with a running column index i inside
        ''' each row. It reads cboTerm.SelectedValue many times, so a term must be selected before
        ''' it is called, and it relies on form fields such as term1Total, term2Total, hfTotal,
        ''' annualTotal and PromotionalSubjectCount being set.
        ''' </summary>
        Private Sub FillGridFinal()
        Dim i As Integer = 0
        Dim k As Integer = 0
        ' Text shown in a mark cell whenever that mark row has Attendance 'A'.
        Dim AbsentChar As String = ""
        ' Sum of each subject's TermMark taken through Val; it is the number shown in the total
        ' row and the numerator of every percentage there.
        Dim GrTotal As Decimal = 0
        ' Sums TermMark too, but only for rows where it is not DBNull.
        Dim TERMTOTALORIGINAL As Decimal = 0
        Dim GrPercent As Decimal = 0
        Dim GrTotalMark As Decimal = 0
        ' Holds the rounded TermMarkInPer for the current subject, which goes under the '%' header
        ' rather than the grade column.
        Dim TermOneGrade As String = ""
        ' PromotionalSubjectCount times term1Total: the divisor for the first percentage when
        ' confirmCourse9Or10 is False.
        Dim GrTotal2 As Decimal = 0
        Dim GrPercent2 As Decimal = 0
        ' PromotionalSubjectCount times term2Total: the annual percentage divisor.
        Dim GrTotalMark2 As Decimal = 0

        'Passing Absent Charecter
        AbsentChar = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)

        ' With row headers hidden, cell index 0 is the visible subject column, which every row
        ' below writes first.
        dgvRemarksMarkDetails.RowHeadersVisible = False
            With dgvRemarksMarkDetails
                ' The form-level width list is rebuilt on each call: 30 for the subject, 12 per
                ' assessment, then 15, 10 and 10 for Total, % and Gr.
                ColumnWidth.Clear()
            ColumnWidth.Add(30.0)

            ' row holds the selected term's assessments and fixes the layout: column 0 is the
            ' subject, columns 1 to n the n assessments, then Total, % and grade. It stays Nothing
            ' if dtAssessments is empty, which the subject loop and total row both test.
            Dim row As DataRow()
            ' dRow is reused for every lookup in dtStudentMarkDetails, zRow for the lowest-grade
            ' row and oRow for the student's subject-name override.
            Dim dRow As DataRow()
            Dim zRow As DataRow()
            Dim oRow As DataRow()
            If dtAssessments.Rows.Count > 0 Then
                ' The term value is concatenated into the filter expression, so SelectedValue must
                ' be a numeric id for DataTable.Select to parse it.
                row = dtAssessments.Select("TermId=" & cboTerm.SelectedValue)
                If (row.Length > 0) Then
                    For intJ As Integer = 0 To row.Length - 1
                        ColumnWidth.Add(12.0)
                    Next
                End If
            End If
            ColumnWidth.Add(15.0)
            ColumnWidth.Add(10.0)
            ColumnWidth.Add(10.0)

            HeaderList.Clear()
            dgvRemarksMarkDetails.ColumnHeadersHeight = 35
            HeaderList.Add("Subject")
            If dtAssessments.Rows.Count > 0 Then
                row = dtAssessments.Select("TermId=" & cboTerm.SelectedValue)
                If (row.Length > 0) Then
                    For intJ As Integer = 0 To row.Length - 1
                        ' The header shows the assessment's short name with its maximum in
                        ' brackets. For example, MaxMark 20 puts getTwoDecimals(20) inside the
                        ' brackets.
                        HeaderList.Add((row(intJ)("AssessmentShort") & " (" & getTwoDecimals(CDec(row(intJ)("MaxMark"))) & ")"))
                    Next
                End If
            End If
            ' Total, % and Gr. headers are added only for the two known term ids, though the width
            ' list reserves three columns for them in every case. The Total header carries the
            ' per-subject term maximum when that value is non-zero.
            If (cboTerm.SelectedValue = gcnstTerm1Id) Then

                If term1Total = 0 Then
                    HeaderList.Add("Total")
                Else
                    HeaderList.Add("Total (" & term1Total & ")")
                End If
                    HeaderList.Add("%")
                    HeaderList.Add("Gr.")

                ElseIf (cboTerm.SelectedValue = gcnstTerm2Id) Then

                If term2Total = 0 Then
                    HeaderList.Add("Total")
                Else
                    HeaderList.Add("Total (" & term2Total & ")")
                End If
                    HeaderList.Add("%")
                    HeaderList.Add("Gr.")

                End If

            ' Headers and widths are built in the same column order, so widthArray(x) belongs to
            ' headerArray(x) whenever the term is one of the two handled above.
            Dim headerArray() As String = HeaderList.ToArray
            Dim widthArray() As Double = ColumnWidth.ToArray

            uDgdfillHeader(dgvRemarksMarkDetails, headerArray)
            uDgdSetColumnWidthAuto(dgvRemarksMarkDetails, widthArray)

            For j As Integer = 0 To HeaderList.Count - 1
                udgdColumnNotSortable(dgvRemarksMarkDetails, {j})
            Next

            ' Only the subject column header is left-aligned; data cells set MiddleCenter one by
            ' one as they are written.
            .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            'First
            i = 0
            k = 0
            ' subjectGrade collects each subject's grade with a trailing comma, so grades A, B and
            ' C give "A,B,C,". The total row later searches this string for the lowest grade.
            subjectGrade = ""
            ' One grid row per promotional subject. .Rows(M) is the row just added only when the
            ' grid has no rows before this loop.
            For M As Integer = 0 To dtSubjects.Rows.Count - 1
                i = 0
                dgvRemarksMarkDetails.Rows.Add()

                'Subject Name Row
                i = 0
                ' An entry in dtStudentOptionDetails for this course subject and student supplies
                ' the displayed name; otherwise the subject's own name is used.
                oRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(M)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo)
                If oRow.Length > 0 Then
                    .Rows(M).Cells(i).Value = oRow(0)("SubjectName")
                Else
                    .Rows(M).Cells(i).Value = dtSubjects.Rows(M)("SubjectName")
                End If
                i = i + 1
                ' Each assessment cell is looked up on its own. Only mark rows with
                ' ConsiderPromotion='Y' for this student, subject and term count.
                If Not IsNothing(row) AndAlso row.Length > 0 Then
                    For j As Integer = 0 To row.Length - 1


                        dRow = dtStudentMarkDetails.Select("AssessmentId=" & row(j)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(M)("SubjectId") & " AND AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                        ' No mark row gives a blank cell. A row with no Attendance shows Mark, or
                        ' a blank if Mark is DBNull or empty. Attendance 'A' shows AbsentChar, and
                        ' any other attendance shows Mark.
                        If Not dRow.Length > 0 Then
                            .Rows(M).Cells(i).Value = ""
                        ElseIf IsDBNull(dRow(0)("Attendance")) Then
                            If IsDBNull(dRow(0)("Mark")) Or dRow(0)("Mark") = "" Then
                                .Rows(M).Cells(i).Value = ""
                            Else
                                .Rows(M).Cells(i).Value = dRow(0)("Mark")
                            End If
                        ElseIf dRow(0)("Attendance") = "A" Then
                            .Rows(M).Cells(i).Value = AbsentChar
                        Else
                            .Rows(M).Cells(i).Value = dRow(0)("Mark")
                        End If
                        .Rows(M).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        ' i moves on once per assessment whether or not a mark exists, so the term
                        ' columns always start at n+1.
                        i = i + 1
                    Next

                    ' Term-level figures come from the first mark row for this subject, student
                    ' and term, whichever assessment that row belongs to.
                    dRow = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(M)("SubjectId") & " AND AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)

                    If dRow.Length > 0 Then
                        Dim dt As DataTable = dRow.CopyToDataTable()
                        ' With three assessments, TermMark lands in column 4, the rounded
                        ' percentage in column 5 and the grade in column 6.
                        .Rows(M).Cells(i).Value = dRow(0)("TermMark")
                        .Rows(M).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                        i = i + 1
                        'Totaling
                        If Not IsDBNull(dRow(0)("TermMark")) Then TERMTOTALORIGINAL = TERMTOTALORIGINAL + dRow(0)("TermMark")

                    ' Only subjects with at least one promotional mark row add to GrTotal.
                    GrTotal = GrTotal + Val(dRow(0)("TermMark"))
                    If IsDBNull(dRow(0)("TermMarkInPer")) Then
                        TermOneGrade = ""
                    Else
                        TermOneGrade = ourRound(CDbl(dRow(0)("TermMarkInPer")))
                    End If

                        .Rows(M).Cells(i).Value = TermOneGrade
                        .Rows(M).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        i = i + 1
                    Else
                        ' With no term mark row, both Total and % are blanked and i still steps
                        ' past them, keeping the grade in the same column as other rows.
                        .Rows(M).Cells(i).Value = ""
                        i = i + 1
                        .Rows(M).Cells(i).Value = ""
                        i = i + 1
                        TermOneGrade = ""
                    End If
                    If dRow.Length > 0 Then
                        ' With promotionMethod 'Internal/Terminal' the cell shows PromotionGrade;
                        ' any other method shows TermGrade. DBNull in either gives a blank.
                        If promotionMethod = "Internal/Terminal" Then
                            If IsDBNull(dRow(0)("PromotionGrade")) Then
                                .Rows(M).Cells(i).Value = ""
                            Else
                                .Rows(M).Cells(i).Value = dRow(0)("PromotionGrade")

                            End If
                        Else
                            If IsDBNull(dRow(0)("TermGrade")) Then
                                .Rows(M).Cells(i).Value = ""
                            Else
                                .Rows(M).Cells(i).Value = dRow(0)("TermGrade")
                            End If
                        End If
                        ' A blank grade still adds a comma once the string is non-empty, so "A,"
                        ' followed by a blank grade becomes "A,,".
                        subjectGrade += .Rows(M).Cells(i).Value
                        ' Ensure the subjectGrade string doesn't start with a comma
                        If subjectGrade <> "" Then
                            subjectGrade += ","
                        End If
                        .Rows(M).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        i = i + 1
                    Else
                        ' A subject with no mark rows gets a blank grade and adds nothing to
                        ' subjectGrade or GrTotal.
                        .Rows(M).Cells(i).Value = ""
                        i = i + 1
                    End If
                End If
            Next



            'Total Row starts here

            i = 0
            ' k is the row count before Rows.Add, which makes it the index of the total row about
            ' to be appended.
            k = dgvRemarksMarkDetails.RowCount
                If dtSubjects.Rows.Count > 0 Then
                    'Total of all Mark
                    dgvRemarksMarkDetails.Rows.Add()
                    .Rows(k).Cells(i).Value = "Total Marks"
                    .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                    ' i skips the label column and the n assessment columns, so with three
                    ' assessments the total lands in column 4, level with the subject rows.
                    i = If(IsNothing(row), 0, row.Length) + 1

                ' When confirmCourse9Or10 is False, the hfTotal block and the annualTotal block
                ' below both run and write into total row k. When it is True, only the selected
                ' term's figures are written.
                If confirmCourse9Or10 = False Then

                ' hfTotal decides whether this block runs at all, while term1Total sets the
                ' percentage divisor.
                GrTotalMark = PromotionalSubjectCount * hfTotal
                GrTotal2 = PromotionalSubjectCount * term1Total

                    If GrTotalMark <> 0 Then
                        .Rows(k).Cells(i).Value = GrTotal
                        .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                        i = i + 1

                    ' With PromotionalSubjectCount 5, term1Total 100 and GrTotal 412, GrTotal2 is
                    ' 500 and the percentage is 82.4. A zero GrTotal2 makes this Decimal division
                    ' throw.
                    GrPercent2 = ((GrTotal / GrTotal2) * 100)
                    Dim GrPercent2old As String = getGradeFinal(GrPercent2)

                        .Rows(k).Cells(i).Value = ourRound(CDbl(GrPercent2))
                        .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                        i = i + 1

                        ' getGradeFinal with no argument returns the grade table, and the row with
                        ' the smallest MinPercentage counts as the lowest grade. An empty table
                        ' sets minPer to 0, the Select then finds nothing, and the grade cell is
                        ' left unset.
                        dtGrade = getGradeFinal()
                        If dtGrade.Rows.Count > 0 Then
                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                        Else
                            minPer = 0
                        End If

                        zRow = dtGrade.Select("MinPercentage=" & minPer)
                        ' This block also requires a non-empty subjectGrade, so if no subject had
                        ' a mark row the grade cell stays unset.
                        If zRow.Length > 0 And subjectGrade <> "" Then
                        ' The leading comma lets the first entry match as a whole item: ",A,E,"
                        ' contains ",E," but ",A,EX," does not. The Boolean result is stored back
                        ' into subjectGrade as text and tested just below.
                        subjectGrade = (("," & subjectGrade).Contains("," & zRow(0)("gradename") & ","))
                        dRow = dtStudentMarkDetails.Select("AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & zRow(0)("GradeId") & " And TermId=" & cboTerm.SelectedValue)

                        'Subject Wise Promotion Method
                        If subjectWisePromotionMethod = True Then
                            ' Under subject-wise promotion, any subject holding the lowest grade
                            ' forces that grade onto the overall result. Otherwise the grade comes
                            ' from getGradeFinal of the overall percentage.
                            If (subjectGrade) Then

                                .Rows(k).Cells(i).Value = zRow(0)("gradename")
                            Else
                                .Rows(k).Cells(i).Value = getGradeFinal(GrPercent2)
                            End If
                        Else
                            .Rows(k).Cells(i).Value = getGradeFinal(GrPercent2)
                        End If

                        .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)

                    End If
                End If


                ' annualTotal decides whether this block runs, and term2Total times the subject
                ' count is the divisor. With 5 subjects, term2Total 100 and GrTotal 412, the
                ' divisor is 500 and the percentage 82.4.
                GrTotalMark = PromotionalSubjectCount * annualTotal
                GrTotalMark2 = PromotionalSubjectCount * term2Total
                If GrTotalMark <> 0 Then
                    .Rows(k).Cells(i).Value = GrTotal
                    .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                    i = i + 1

                    GrPercent2 = ((GrTotal / GrTotalMark2) * 100)
                    Dim GrPercent3old As String = getGradeFinal(GrPercent2)

                    .Rows(k).Cells(i).Value = ourRound(CDbl(GrPercent2))
                    .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                    i = i + 1

                    dtGrade = getGradeFinal()
                    If dtGrade.Rows.Count > 0 Then
                        minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                    Else
                        minPer = 0
                    End If

                    zRow = dtGrade.Select("MinPercentage=" & minPer)
                    If zRow.Length > 0 Then
                        dRow = dtStudentMarkDetails.Select("AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & zRow(0)("GradeId") & " And TermId=" & cboTerm.SelectedValue)
                        ' Here an empty subjectGrade, or a method that is not subject-wise, falls
                        ' through to the percentage grade instead of skipping the grade cell.
                        If (subjectWisePromotionMethod And subjectGrade <> "") Then
                            subjectGrade = (("," & subjectGrade).Contains("," & zRow(0)("gradename") & ","))
                            If subjectGrade Then
                                .Rows(k).Cells(i).Value = zRow(0)("gradename")

                            Else
                                .Rows(k).Cells(i).Value = getGradeFinal(GrPercent2)
                            End If

                            Else

                                .Rows(k).Cells(i).Value = getGradeFinal(GrPercent2)


                        End If

                        .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                    End If
                End If

                Else
                    ' The literal term value 1 uses term1Total as the per-subject maximum; any
                    ' other selected value takes the term2Total path.
                    If cboTerm.SelectedValue = 1 Then
                            GrTotalMark = PromotionalSubjectCount * term1Total
                            .Rows(k).Cells(i).Value = GrTotal
                            .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                            i = i + 1

                            ' GrTotalMark is the divisor, so a zero term1Total or
                            ' PromotionalSubjectCount makes this Decimal division throw.
                            GrPercent = ((GrTotal / GrTotalMark) * 100)
                            Dim GrPercentold As String = getGradeFinal(GrPercent)

                            .Rows(k).Cells(i).Value = ourRound(CDbl(GrPercent))
                            .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                            i = i + 1

                            dtGrade = getGradeFinal()

                            If dtGrade.Rows.Count > 0 Then
                                minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                            Else
                                minPer = 0
                            End If
                            zRow = dtGrade.Select("MinPercentage=" & minPer)
                            If zRow.Length > 0 Then
                            dRow = dtStudentMarkDetails.Select("AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & zRow(0)("GradeId") & " And TermId=" & cboTerm.SelectedValue)
                            ' Same lowest-grade rule as above: subject-wise promotion with a
                            ' non-empty grade list checks for the lowest grade, and otherwise
                            ' getGradeFinal of GrPercent decides.
                            If (subjectWisePromotionMethod And subjectGrade <> "") Then
                                subjectGrade = (("," & subjectGrade).Contains("," & zRow(0)("gradename") & ","))
                                If subjectGrade Then
                                    .Rows(k).Cells(i).Value = zRow(0)("gradename")
                                Else
                                    .Rows(k).Cells(i).Value = getGradeFinal(GrPercent)
                                End If
                            Else
                                        .Rows(k).Cells(i).Value = getGradeFinal(GrPercent)
                                End If

                                .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)

                        End If


                    Else
                            ' Mirrors the Term 1 path with term2Total as the per-subject maximum.
                            GrTotalMark2 = PromotionalSubjectCount * term2Total
                            .Rows(k).Cells(i).Value = GrTotal
                            .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                            i = i + 1

                            ' With 4 subjects, term2Total 50 and GrTotal 150, the divisor is 200
                            ' and the percentage 75.
                            GrPercent2 = ((GrTotal / GrTotalMark2) * 100)
                            Dim GrPercent2old As String = getGradeFinal(GrPercent2)

                            .Rows(k).Cells(i).Value = ourRound(CDbl(GrPercent2))
                            .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                            i = i + 1

                            dtGrade = getGradeFinal()
                            If dtGrade.Rows.Count > 0 Then
                                minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                            Else
                                minPer = 0
                            End If

                            zRow = dtGrade.Select("MinPercentage=" & minPer)
                            If zRow.Length > 0 Then
                            dRow = dtStudentMarkDetails.Select("AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & zRow(0)("GradeId") & " And TermId=" & cboTerm.SelectedValue)
                            If (subjectWisePromotionMethod And subjectGrade <> "") Then
                                subjectGrade = (("," & subjectGrade).Contains("," & zRow(0)("gradename") & ","))
                                If subjectGrade Then
                                    .Rows(k).Cells(i).Value = zRow(0)("gradename")
                                Else
                                    .Rows(k).Cells(i).Value = getGradeFinal(GrPercent2)
                                End If
                            Else
                                .Rows(k).Cells(i).Value = getGradeFinal(GrPercent2)
                            End If

                            .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                        End If

                    End If
                End If

            End If

            'Additional Subject row Starts here
            Dim subjectAssessmentId As String = ""
                Dim headerAssessmentId As String = ""
                ' This section is drawn only when both additional subjects and additional
                ' assessments exist. It adds no Total, % or grade cells and does not touch GrTotal
                ' or subjectGrade.
                If dtSubjectAdditional.Rows.Count > 0 AndAlso dtAssessmentsAdditional.Rows.Count > 0 Then
                    i = 0
                    k = dgvRemarksMarkDetails.RowCount

                    dgvRemarksMarkDetails.Rows.Add()
                    .Rows(k).Cells(i).Value = "Additional Subject"
                    .Rows(k).Cells(i).Style.ForeColor = Color.Red
                    .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                    i = i + 1
                ' One filtered array drives both the caption row and every subject row, so their
                ' columns line up.
                Dim drAssessment2 As DataRow() = dtAssessmentsAdditional.Select("TermId=" & cboTerm.SelectedValue)
                    If drAssessment2.Length > 0 Then
                        headerAssessmentId = drAssessment2(0)("AssessmentId")

                        ' A header is written only when AssessmentId differs from the previous
                        ' row's, so a consecutive repeat is shown once. i still moves on for every
                        ' row, leaving a styled blank cell for each repeat.
                        For m As Integer = 0 To drAssessment2.Length - 1
                            If m <> 0 Then
                                If headerAssessmentId <> drAssessment2(m)("AssessmentId") Then
                                    headerAssessmentId = drAssessment2(m)("AssessmentId")


                                    .Rows(k).Cells(i).Value = drAssessment2(m)("AssessmentShort")

                                End If
                            Else
                                .Rows(k).Cells(i).Value = drAssessment2(m)("AssessmentShort")

                            End If
                            .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(k).Cells(i).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10.0!, FontStyle.Bold)
                            i = i + 1
                        Next
                    End If
                    ' k now points at the first additional subject row, which the next Rows.Add
                    ' creates.
                    k = k + 1

                    i = 0
                    For j As Integer = 0 To dtSubjectAdditional.Rows.Count - 1
                        dgvRemarksMarkDetails.Rows.Add()

                        'Subject Name Row

                        oRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(j)("CourseSubjectId") & " And AdmissionNo=" & AdmnNo)
                        ' The name override works as in the main subject rows, matched on
                        ' CourseSubjectId and AdmissionNo.
                        If oRow.Length > 0 Then
                            .Rows(k).Cells(i).Value = oRow(0)("SubjectName")
                        Else
                            .Rows(k).Cells(i).Value = dtSubjectAdditional.Rows(j)("SubjectName")
                        End If
                        i = i + 1
                    If drAssessment2.Length > 0 Then
                        ' subjectAssessmentId restarts at the first assessment for each subject,
                        ' so the first column always looks up that assessment.
                        subjectAssessmentId = drAssessment2(0)("AssessmentId")

                        For m As Integer = 0 To drAssessment2.Length - 1
                            If m <> 0 Then
                                If subjectAssessmentId <> drAssessment2(m)("AssessmentId") Then
                                    subjectAssessmentId = drAssessment2(m)("AssessmentId")
                                    ' Additional marks are matched on CourseSubjectId with
                                    ' ConsiderPromotion='N', whereas promotional marks use
                                    ' SubjectId with 'Y'.
                                    dRow = dtStudentMarkDetails.Select("AssessmentId=" & subjectAssessmentId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(j)("CourseSubjectId") & " And AdmissionNo=" & AdmnNo & " And ConsiderPromotion='N'" & " And TermId=" & cboTerm.SelectedValue)
                                    If dRow.Length > 0 Then
                                        If IsDBNull(dRow(0)("Attendance")) Then
                                            If IsDBNull(dRow(0)("Mark")) Or dRow(0)("Mark") = "" Then
                                                .Rows(k).Cells(i).Value = ""
                                            Else
                                                Dim mk As Double = CDbl(dRow(0)("Mark"))
                                                ' The cell shows mark over maximum: a Mark of
                                                ' "18.50" becomes 18.5 through CDbl, followed by a
                                                ' slash and ourRound of MaxMark.
                                                .Rows(k).Cells(i).Value = mk & "/" & ourRound(CDbl(dRow(0)("MaxMark")))
                                            End If

                                        ElseIf dRow(0)("Attendance") = "A" Then
                                            .Rows(k).Cells(i).Value = AbsentChar
                                        Else
                                            Dim mk As Double = CDbl(dRow(0)("Mark"))
                                            .Rows(k).Cells(i).Value = mk & "/" & ourRound(CDbl(dRow(0)("MaxMark")))
                                        End If
                                    Else
                                        .Rows(k).Cells(i).Value = ""
                                    End If

                                    .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                                End If
                            Else

                                ' The first assessment column uses the id set just before this
                                ' loop, with the same attendance and blank rules as later columns.
                                dRow = dtStudentMarkDetails.Select("AssessmentId=" & subjectAssessmentId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(j)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo & " AND ConsiderPromotion='N'" & "  And TermId=" & cboTerm.SelectedValue)
                                If dRow.Length > 0 Then
                                    If IsDBNull(dRow(0)("Attendance")) Then
                                        If IsDBNull(dRow(0)("Mark")) Or dRow(0)("Mark") = "" Then
                                            .Rows(k).Cells(i).Value = ""
                                        Else
                                            Dim mk As Double = CDbl(dRow(0)("Mark"))
                                            .Rows(k).Cells(i).Value = mk & "/" & ourRound(CDbl(dRow(0)("MaxMark")))
                                        End If

                                    ElseIf dRow(0)("Attendance") = "A" Then
                                        .Rows(k).Cells(i).Value = AbsentChar
                                    Else
                                        Dim mk As Double = CDbl(dRow(0)("Mark"))
                                        .Rows(k).Cells(i).Value = mk & "/" & ourRound(CDbl(dRow(0)("MaxMark")))
                                    End If
                                Else
                                    .Rows(k).Cells(i).Value = ""
                                End If
                                .Rows(k).Cells(i).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                            End If
                            ' i moves on for every assessment row, repeats included, matching the
                            ' caption row's column positions.
                            i = i + 1
                        Next
                        End If
                        ' Resetting the column and moving k on makes the next subject write into
                        ' the row that the next Rows.Add appends.
                        i = 0
                        k = k + 1
                    Next
                End If
            End With
    End Sub
End Class
