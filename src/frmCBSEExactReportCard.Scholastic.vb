' Writes the scholastic-marks block of a two-term report card for one student into an Excel
' worksheet. It starts at the form-level row cursor xRow and leaves xRow on the last row it fills.
' First a header row lays out assessment columns per term from dtAssessments, then one row per
' subject in dtSubjects with marks from dtStudentMarkDetails, then optional Total Marks and
' Max.Marks rows, then a separate block for additional subjects. Column positions found while
' writing the header are kept in local indexes and reused by every later row, so the header pass
' has to run first. Form checkboxes and radio buttons choose fills, the grade source, merged cells
' and whether grades print.
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Reporting.WinForms
Imports Microsoft.VisualBasic.ApplicationServices
Imports eSSOnline
Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' shXL is the target sheet and name is used only in the progress label. admNo is pasted
    ''' unquoted into every DataTable filter, so it must be text that the filter parser reads as a
    ''' value, such as a plain number. innerBorderEnd is the column letter used as the right edge of
    ''' full-width fills. xRow is read and advanced here and left on the last written row, which
    ''' later writers of the same sheet depend on.
    ''' </summary>
    Private Sub term1_term2_Scholastic(ByVal shXL As Excel.Worksheet, ByVal name As String, ByVal admNo As String, ByVal innerBorderEnd As String)
        ' drFAs holds the term-1 assessments and drTERMs the term-2 assessments. They are declared
        ' at method level because the header pass fills them and the subject loop reads them
        ' again, so both passes walk the same rows in the same order.
        Dim drFAs() As DataRow, drTERMs() As DataRow, drAdditional() As DataRow, drSAs() As DataRow, drStudentMark() As DataRow, drSA3() As DataRow
        Dim totalFA, totalSA1, totalSA2 As Decimal
        Dim totalOverallFA, totalOverallSA1, totalOverallSA2 As Decimal
        Dim yearlyCourseId As String = ""
        ' term1FATotalColIndex is not a fixed position. It is a moving column cursor reused for
        ' both terms in the header, the subject rows and the additional block. The other integers
        ' record the positions the header pass discovers: the term-1 Total column goes into
        ' tempColumnIdx, the term-1 grade column into term1YearlyFirstColIndex, and the term-2
        ' Total and grade columns into term2FATotalColIndex and term2YearlyFirstColIndex.
        Dim term1FATotalColIndex, term1SATotalColIndex, term1YearlyFirstColIndex, term1YearlySecondColIndex As Integer
        Dim term2FATotalColIndex, term2SATotalColIndex, term2YearlyFirstColIndex, term2YearlySecondColIndex As Integer
        Dim startingRow, tempRow, tempColumnIdx As Integer
        Dim drStudentMarkDetails() As DataRow, drStudentOptionDetail() As DataRow
        Dim drAddlSubjectMarkDetails() As DataRow
        ' As New Decimal starts these at zero, so the grand-total sums below can be added to
        ' without explicit initialisation.
        Dim totalTerm1Perc, totalTerm2Perc As New Decimal
        Dim totaltotalTerm1Perc, totaltotalTerm2Perc As New Decimal
        Dim totalOverallTerm1Perc, totalOverallTerm2Perc As Decimal
        Dim Total1Yearly, Total2Yearly As New Decimal
        Dim paperGrade As String
        ' These letters mark the outer edges of the two term bands. They are used for the term
        ' captions and for the band fills on every row, so they must agree with the numeric start
        ' column held in term1SATotalColIndex.
        Dim term1FAColIndex, term1SAColIndex, term1YearlyColIndex As String
        Dim term2FAColIndex, term2SAColIndex, term2YearlyColIndex As String

        ' The progress bar and label advance in fixed steps (20, 30, 40, 50, 60) as each stage of
        ' this block finishes.
        pgbTermRC.Value = 20

        lblProgressPercentage.Text = "20 % of " & name

        ' The two layouts differ by one column per band. With newTabulation the Term-1 band is E
        ' to K and the Term-2 band is L to R. Otherwise they are E to J and K to P, which the
        ' final border call matches with column 18 or 16.
        If newTabulation = True Then
            term1FAColIndex = "K"
            term1SAColIndex = "L"
            term1YearlyColIndex = "R"
        Else
            term1FAColIndex = "J"
            term1SAColIndex = "K"
            term1YearlyColIndex = "P"
        End If

        ' A very short spacer row separates this block from whatever was written above it. The
        ' cursor then moves to the block's heading row.
        shXL.Rows(xRow).RowHeight = 2.25
        xRow = xRow + 1

        ' rgbColor is a form-level string handed to setCellValues as a comma-separated RGB triple.
        ' It is empty when fills are off. The worksheet range fill is applied directly here only
        ' when fills are on.
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            shXL.Range("C" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(228, 223, 236)
            rgbColor = "228, 223, 236"
        End If

        ' startingRow records the top of the bordered area; xlDrawLines uses it at the end of the
        ' method.
        startingRow = xRow

        ' Column C of the heading row gets this fill on every run, whether or not chkShowFillColor
        ' is checked.
        shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

        ' This assignment replaces whatever the fill branch above chose, so the "Scholastic
        ' Areas:" label always gets the same colour.
        rgbColor = "177,160,199"
        setCellValues(shXL, "D" & xRow, "D" & xRow, True, True, 10, False, "Scholastic Areas:", False, rgbColor, False)

        ' The two term captions get different fills when fills are on and white when they are off.
        ' rgbColor has to be set before each caption because setCellValues reads it per call.
        If chkShowFillColor.Checked = True Then
            rgbColor = "201,208,110" 'term 1
        Else
            rgbColor = "255, 255, 255"
        End If

        ' Spans from E to the end of the Term-1 band and shows term1Total in the caption; for
        ' example, term1Total = 100 gives "Term-1(100 marks)".
        setCellValues(shXL, "E" & xRow, term1FAColIndex & xRow, True, False, 11, True, "Term-1" & "(" & term1Total & " marks)", False, rgbColor, False)

        If chkShowFillColor.Checked = True Then
            rgbColor = "253,203,61" 'term 2
        Else
            rgbColor = "255, 255, 255"
        End If

        ' The Term-2 caption covers term1SAColIndex to term1YearlyColIndex, which is L to R or K
        ' to P depending on the layout.
        setCellValues(shXL, term1SAColIndex & xRow, term1YearlyColIndex & xRow, True, False, 11, True, "Term-2" & "(" & term2Total & " marks)", False, rgbColor, False)

        ' Moves to the row that carries "Sub Name" and one heading per assessment. Every subject
        ' row below reuses the columns fixed on this row.
        xRow = xRow + 1
        shXL.Range("E" & xRow, "E" & xRow).Cells.WrapText = True

        If chkShowFillColor.Checked = True Then
            rgbColor = "231,227,249"
        Else
            rgbColor = "255, 255, 255"
        End If

        ' This height is later overridden by the 39 applied to the same row once the assessment
        ' headings are written.
        shXL.Rows(xRow).RowHeight = 25

        setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "Sub Name", False, rgbColor, False)

        ' 5 is column E, the first assessment column of Term-1. From here the cursor steps right
        ' once per heading.
        term1FATotalColIndex = 5

        ' The Term-2 band's first column as a number: 12 for L in the new layout, 11 for K
        ' otherwise. It has to stay in step with term1SAColIndex set above.
        If newTabulation = True Then
            term1SATotalColIndex = 12 'L
        Else
            term1SATotalColIndex = 11 'K
        End If

        ' Paints the two band backgrounds on the heading row. Without fills they are set to white
        ' explicitly, so a fill left from an earlier run on the same sheet is cleared.
        If chkShowFillColor.Checked = True Then
            shXL.Range("E" & xRow, term1FAColIndex & xRow).Interior.Color = RGB(224, 228, 170)
            shXL.Range(term1SAColIndex & xRow, term1YearlyColIndex & xRow).Interior.Color = RGB(254, 229, 160)
        Else
            shXL.Range("E" & xRow, term1FAColIndex & xRow).Interior.Color = RGB(255, 255, 255)
            shXL.Range(term1SAColIndex & xRow, term1YearlyColIndex & xRow).Interior.Color = RGB(255, 255, 255)
        End If


        'FAs
        If dtAssessments.Rows.Count > 0 Then

            ' Term-1 assessments, in the order DataTable.Select returns them. The subject loop
            ' uses the same array, so heading and mark columns line up.
            drFAs = dtAssessments.Select("TermId=" & gcnstTerm1Id)

            If drFAs.Length > 0 Then

                If chkShowFillColor.Checked = True Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If

                ' One heading per assessment: the short name followed by MaxMark in brackets. With
                ' three Term-1 assessments the headings land in E, F and G (5, 6, 7). With 5 + n +
                ' 1 as the last column used, at most 5 assessments fit inside E to K in the new
                ' layout and 4 inside E to J in the old one before running into the Term-2 band.
                For i As Integer = 0 To drFAs.Length - 1
                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, True, 10, True, drFAs(i)("AssessmentShort") & " (" & getTwoDecimals(drFAs(i)("MaxMark")) & ")", True, rgbColor, False)
                    If drFAs(i)("AssessmentType") = "E" Then
                        'total
                    End If
                    term1FATotalColIndex = term1FATotalColIndex + 1
                Next

                ' The Total heading sits right after the last assessment: H in the
                ' three-assessment example. It shows term1Total in brackets.
                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, True, 10, True, "Total (" & term1Total & ")", True, rgbColor, False)

                ' tempColumnIdx keeps the Term-1 Total column (8 = H in the example). The subject
                ' rows and the Total Marks and Max.Marks rows write into it, so it is only set
                ' when Term-1 assessments exist.
                tempColumnIdx = term1FATotalColIndex
                term1FATotalColIndex = term1FATotalColIndex + 1

                ' The grade heading follows the Total: I (9) in the example.
                ' term1YearlyFirstColIndex keeps that column for each subject's grade and for the
                ' grand grade.
                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, True, 10, True, "Gr.", True, rgbColor, False)
                term1YearlyFirstColIndex = term1FATotalColIndex
                term1FATotalColIndex = term1FATotalColIndex + 1

            End If

            ' Term-2 assessments are looked up only inside the same dtAssessments.Rows.Count > 0
            ' check. If the table is empty, both drFAs and drTERMs stay Nothing, and the subject
            ' loop tests for that.
            drTERMs = dtAssessments.Select("TermId=" & gcnstTerm2Id)
            If drTERMs.Length > 0 Then

                If chkShowFillColor.Checked = True Then
                    rgbColor = "254,229,160"
                Else
                    rgbColor = "255,255,255"
                End If

                ' The cursor jumps to the fixed start of the Term-2 band instead of continuing
                ' from where Term-1 ended. This keeps Term-2 aligned under its caption however
                ' many Term-1 assessments there are.
                term1FATotalColIndex = term1SATotalColIndex

                For i As Integer = 0 To drTERMs.Length - 1
                    ' Term-2 headings use the same short name and bracketed MaxMark form. With
                    ' three assessments in the new layout they occupy L, M and N (12 to 14). At
                    ' most 5 fit in L to R and 4 in K to P.
                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, True, 10, True, drTERMs(i)("AssessmentShort") & "  (" & getTwoDecimals(drTERMs(i)("MaxMark")) & ")", True, rgbColor, False)
                    If drTERMs(i)("AssessmentType") = "E" Then
                        'total
                    End If
                    term1FATotalColIndex = term1FATotalColIndex + 1
                Next

                ' The Term-2 Total heading follows the last Term-2 assessment: O (15) in the
                ' example. term2FATotalColIndex keeps that column for the subject rows and the
                ' totals rows.
                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, True, 10, True, "Total (" & term2Total & ")", True, rgbColor, False)
                term2FATotalColIndex = term1FATotalColIndex

                term1FATotalColIndex = term1FATotalColIndex + 1

                ' The Term-2 grade heading comes next: P (16) in the example.
                ' term2YearlyFirstColIndex records it for the subject and grand-grade cells.
                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, True, 10, True, "Gr.", True, rgbColor, False)
                term2YearlyFirstColIndex = term1FATotalColIndex
            End If

        End If

        ' The heading row ends up 39 points high, which overrides the 25 set earlier, so wrapped
        ' assessment names have room.
        shXL.Range("C" & xRow, "P" & xRow).RowHeight = 39
        pgbTermRC.Value = 30

        lblProgressPercentage.Text = "30 % of " & name


        ' One worksheet row per dtSubjects row, in table order. Each row reuses the column
        ' positions recorded in the header pass.
        For i As Integer = 0 To dtSubjects.Rows.Count - 1

            ' A student-specific option row for this course subject, if one exists, supplies the
            ' subject name instead of the generic one; see the branch below.
            drStudentOptionDetail = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
            xRow = xRow + 1

            ' The subject-name cell uses the row colour when fills are on and no colour when they
            ' are off. The band fills are applied separately just below.
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If

            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & xRow, term1FAColIndex & xRow).Interior.Color = RGB(224, 228, 170)
                shXL.Range(term1SAColIndex & xRow, term1YearlyColIndex & xRow).Interior.Color = RGB(254, 229, 160)
            End If

            ' Prefers the student's own option name, so for example a chosen elective shows its
            ' selected name. Otherwise it falls back to dtSubjects.
            If drStudentOptionDetail.Length > 0 Then
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, drStudentOptionDetail(0)("SubjectName"), False, rgbColor, False)
            Else
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, dtSubjects.Rows(i)("SubjectName"), False, rgbColor, False)
            End If

            'term1

            term1FATotalColIndex = 5
            ' drFAs is Nothing when dtAssessments had no rows, because the header pass never
            ' assigned it. This check avoids reading Length on Nothing.
            If Not IsNothing(drFAs) Then
                If drFAs.Length > 0 Then

                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "224,228,170"
                    End If

                    ' Resetting to E makes this subject's marks start in the same column as the
                    ' first Term-1 heading.
                    term1FATotalColIndex = 5
                    For tempFAs As Integer = 0 To drFAs.Length - 1
                        ' Finds this student's mark for one assessment of this subject in Term-1,
                        ' limited to rows flagged ConsiderPromotion='Y'. Only the first match is
                        ' used if several rows qualify.
                        drStudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & drFAs(tempFAs)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm1Id)
                        If drStudentMarkDetails.Length > 0 Then
                            ' How a cell is filled: Attendance null and Mark null gives a blank;
                            ' Attendance null with a Mark shows the mark; Attendance "A" shows
                            ' abValue; any other Attendance shows the mark. Only that last case
                            ' adds an E-type assessment's mark into totalFA, using Val.
                            If IsDBNull(drStudentMarkDetails(0)("Attendance")) = True Then
                                If IsDBNull(drStudentMarkDetails(0)("Mark")) = True Then
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetails(0)("Mark")), True, rgbColor, False)
                                End If
                            Else
                                If drStudentMarkDetails(0)("Attendance") = "A" Then
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetails(0)("Mark")), True, rgbColor, False)
                                    If drFAs(tempFAs)("AssessmentType") = "E" Then
                                        totalFA = totalFA + Val(drStudentMarkDetails(0)("Mark"))
                                    End If
                                End If
                            End If
                            ' The cursor moves one column whether a mark row was found or not, so
                            ' a missing mark leaves a blank cell and does not shift later marks
                            ' left.
                            term1FATotalColIndex = term1FATotalColIndex + 1
                        Else
                            setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, "", True, rgbColor, False)
                            term1FATotalColIndex = term1FATotalColIndex + 1
                        End If
                    Next

                    ' Drops the AssessmentId condition and takes the first of the subject's Term-1
                    ' rows. The term mark, percentage and grade are therefore read from whichever
                    ' assessment row comes first.
                    drStudentMarkDetails = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm1Id)
                    If drStudentMarkDetails.Length > 0 Then
                        ' TermMark goes under the Term-1 Total heading. Total1Yearly sums it
                        ' across subjects for the Total Marks row; for example, 78 + 85 + 90
                        ' builds up to 253.
                        setCellValues(shXL, getExcelColumnChar(tempColumnIdx) & xRow, getExcelColumnChar(tempColumnIdx) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetails(0)("TermMark")), True, rgbColor, False)
                        Total1Yearly = Total1Yearly + Val(drStudentMarkDetails(0)("TermMark"))
                        ' totalTerm1Perc is assigned, not summed, so it holds the rounded
                        ' percentage of the last subject that had one.
                        If IsDBNull((drStudentMarkDetails(0)("TermMarkInPer"))) = False Then
                            totalTerm1Perc = ourRound((drStudentMarkDetails(0)("TermMarkInPer")))
                        End If
                    Else
                        setCellValues(shXL, getExcelColumnChar(tempColumnIdx) & xRow, getExcelColumnChar(tempColumnIdx) & xRow, False, False, 10, True, "", True, rgbColor, False)
                    End If

                    ' The grade column shows PromotionGrade when the promotion-grade radio is
                    ' selected and TermGrade otherwise. A DBNull grade is shown as an empty
                    ' string, and no matching rows also gives an empty cell.
                    If drStudentMarkDetails.Length > 0 Then

                        If rdbPromotionGrade.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, False, False, 10, True, IIf(IsDBNull(drStudentMarkDetails(0)("PromotionGrade")) = True, "", drStudentMarkDetails(0)("PromotionGrade")), True, rgbColor, False)
                        Else
                            setCellValues(shXL, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, False, False, 10, True, IIf(IsDBNull(drStudentMarkDetails(0)("TermGrade")) = True, "", drStudentMarkDetails(0)("TermGrade")), True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, False, False, 10, True, "", True, rgbColor, False)

                    End If
                End If
            End If

            ' Term-2 repeats the Term-1 pattern. It is skipped when drTERMs is Nothing because
            ' dtAssessments was empty, or when there are no Term-2 assessments.
            If Not IsNothing(drTERMs) Then
                If drTERMs.Length > 0 Then

                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "254,229,160"
                    End If

                    ' Starts at the first Term-2 column (L or K) so the marks sit under the Term-2
                    ' headings.
                    term1FATotalColIndex = term1SATotalColIndex
                    For tempFAs As Integer = 0 To drTERMs.Length - 1
                        ' Same lookup as Term-1 but with gcnstTerm2Id; the same first-match and
                        ' ConsiderPromotion='Y' rules apply.
                        drStudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & drTERMs(tempFAs)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                        If drStudentMarkDetails.Length > 0 Then
                            If IsDBNull(drStudentMarkDetails(0)("Attendance")) = True Then
                                If IsDBNull(drStudentMarkDetails(0)("Mark")) = True Then
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetails(0)("Mark")), True, rgbColor, False)
                                End If
                            Else
                                If drStudentMarkDetails(0)("Attendance") = "A" Then
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetails(0)("Mark")), True, rgbColor, False)
                                    ' E-type Term-2 marks are added into totalSA2, and only when
                                    ' attendance is present and not "A".
                                    If drTERMs(tempFAs)("AssessmentType") = "E" Then
                                        totalSA2 = totalSA2 + Val(drStudentMarkDetails(0)("Mark"))
                                    End If
                                End If
                            End If
                            term1FATotalColIndex = term1FATotalColIndex + 1
                        Else
                            setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, False, False, 10, True, "", True, rgbColor, False)
                            term1FATotalColIndex = term1FATotalColIndex + 1
                        End If
                    Next

                    ' The subject-level Term-2 row, again the first of the subject's Term-2 rows
                    ' whatever its assessment.
                    drStudentMarkDetails = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)

                    If drStudentMarkDetails.Length > 0 Then
                        ' The Term-2 TermMark goes into the recorded Term-2 Total column.
                        ' Total2Yearly sums it across subjects for the Total Marks row.
                        setCellValues(shXL, getExcelColumnChar(term2FATotalColIndex) & xRow, getExcelColumnChar(term2FATotalColIndex) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetails(0)("TermMark")), True, rgbColor, False)
                        Total2Yearly = Total2Yearly + Val(drStudentMarkDetails(0)("TermMark"))

                        If IsDBNull((drStudentMarkDetails(0)("TermMarkInPer"))) = False Then
                            totalTerm2Perc = ourRound((drStudentMarkDetails(0)("TermMarkInPer")))
                        End If
                        ' The grade choice follows the same radio-button rule as Term-1, with
                        ' DBNull shown as an empty string.
                        If rdbPromotionGrade.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, False, False, 10, True, IIf(IsDBNull(drStudentMarkDetails(0)("PromotionGrade")) = True, "", drStudentMarkDetails(0)("PromotionGrade")), True, rgbColor, False)
                        Else
                            setCellValues(shXL, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, False, False, 10, True, IIf(IsDBNull(drStudentMarkDetails(0)("TermGrade")) = True, "", drStudentMarkDetails(0)("TermGrade")), True, rgbColor, False)
                        End If
                    Else
                        ' With no Term-2 rows for the subject, both the Total and grade cells are
                        ' written blank. This keeps their formatting consistent with the other
                        ' rows.
                        setCellValues(shXL, getExcelColumnChar(term2FATotalColIndex) & xRow, getExcelColumnChar(term2FATotalColIndex) & xRow, False, False, 10, True, "", True, rgbColor, False)
                        setCellValues(shXL, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, False, False, 10, True, "", True, rgbColor, False)
                    End If
                End If
            End If


            ' The value is set to 40 on every pass, so the bar stays at 40 for the whole loop and
            ' does not grow with each subject.
            pgbTermRC.Value = 40
            lblProgressPercentage.Text = "40  % of " & name

        Next

        ' The Total Marks and Max.Marks rows are written only when chkShowGrandTotal is checked.
        ' When it is not, the additional-subjects block follows the last subject row directly.
        If chkShowGrandTotal.Checked = True Then
            xRow = xRow + 1

            If chkShowFillColor.Checked = False Then
                rgbColor = "255,255,255"
            Else
                rgbColor = "248,203,173"

                ' When fills are on, the whole Total Marks row from C to innerBorderEnd is
                ' coloured before its cells are written.
                shXL.Range("C" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(248, 203, 173)
            End If

            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Total Marks", False, rgbColor, False)

            ' The Term-1 maximum is the subject count times the per-subject term total: 5 subjects
            ' × 100 = 500. It is printed on the Max.Marks row.
            totaltotalTerm1Perc = promotionalSubjectCount * term1Total

            ' The Term-1 total and grade are written only when promotionalSubjectCount * hfTotal
            ' is non-zero. The percentage itself divides by promotionalSubjectCount * term1Total.
            If promotionalSubjectCount * hfTotal <> 0 Then

                setCellValues(shXL, getExcelColumnChar(tempColumnIdx) & xRow, getExcelColumnChar(tempColumnIdx) & xRow, False, True, 10, True, Total1Yearly, True, rgbColor, False)
                ' Worked example: Total1Yearly = 420, 5 subjects, term1Total = 100 gives 420 / 500
                ' × 100 = 84.
                totalOverallTerm1Perc = ((Total1Yearly / (promotionalSubjectCount * term1Total)) * 100)

                ' term1GrandGrade is a form-level field, so the grade computed here stays
                ' available after this method returns. It is also what the plain branch prints.
                term1GrandGrade = getGrade(totalOverallTerm1Perc)

                ' With chkShowPromotionGrade checked, the grand grade can be replaced by the
                ' lowest grade band when the student earned that band in any subject. Otherwise
                ' the percentage grade is printed as is.
                If chkShowPromotionGrade.Checked = True Then

                    If rdbPromotionGrade.Checked = True Then

                        ' getGrade without an argument returns the grade table. Its smallest
                        ' MinPercentage identifies the lowest band; an empty table gives 0.
                        dtGrade = getGrade()

                        If dtGrade.Rows.Count > 0 Then
                            ' CInt rounds the computed minimum to a whole number. A MinPercentage
                            ' with a fraction would therefore not match the equality filter on the
                            ' next lines.
                            minPer = CInt(dtGrade.Compute("MIN(MinPercentage)", ""))
                        Else
                            minPer = 0
                        End If

                        Dim drTempGrades() As DataRow
                        ' Only the first row at that minimum is used. If none matches, nothing is
                        ' written to the grade cell.
                        drTempGrades = dtGrade.Select("MinPercentage=" & minPer)

                        If drTempGrades.Length > 0 Then
                            ' Checks whether any Term-1 promotion row of this student carries the
                            ' lowest band's GradeId. For example, if the lowest band has
                            ' MinPercentage 0 and one subject's PromotionGradeId equals it, that
                            ' band's name is printed even when the overall 84% would grade higher.
                            drStudentMarkDetails = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND PromotionGradeId=" & drTempGrades(0)("GradeId") & " And TermId=" & gcnstTerm1Id)
                            If drStudentMarkDetails.Length > 0 Then
                                ' Written with the lowest band's name when the student holds that
                                ' grade in at least one subject.
                                setCellValues(shXL, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, True, True, 10, True, drTempGrades(0)("GradeName"), True, rgbColor, False)
                            Else
                                ' No subject is in the lowest band, so the grade follows the
                                ' overall percentage computed above.
                                setCellValues(shXL, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, True, True, 10, True, getGrade(totalOverallTerm1Perc), True, rgbColor, False)
                            End If
                        End If
                    Else
                        ' Same lowest-band rule as the branch above, but matched on TermGradeId,
                        ' because the subject rows show TermGrade when the promotion-grade radio
                        ' is off.
                        dtGrade = getGrade()

                        If dtGrade.Rows.Count > 0 Then
                            minPer = CInt(dtGrade.Compute("MIN(MinPercentage)", ""))
                        Else
                            minPer = 0
                        End If

                        Dim drTempGrades() As DataRow
                        drTempGrades = dtGrade.Select("MinPercentage=" & minPer)

                        If drTempGrades.Length > 0 Then
                            drStudentMarkDetails = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermGradeId=" & drTempGrades(0)("GradeId") & " And TermId=" & gcnstTerm1Id)
                            If drStudentMarkDetails.Length > 0 Then
                                setCellValues(shXL, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, True, True, 10, True, drTempGrades(0)("GradeName"), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, True, True, 10, True, getGrade(totalOverallTerm1Perc), True, rgbColor, False)
                            End If
                        End If
                    End If
                Else
                    ' With promotion grades hidden, the grand grade is simply the band for the
                    ' overall percentage.
                    setCellValues(shXL, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, getExcelColumnChar(term1YearlyFirstColIndex) & xRow, False, True, 10, True, term1GrandGrade, True, rgbColor, False)
                End If
            End If

            ' The Term-2 maximum, for example 5 subjects × 100 = 500, is kept for the Max.Marks
            ' row.
            totaltotalTerm2Perc = promotionalSubjectCount * term2Total

            ' The Term-2 totals are guarded by annualTotal while the percentage divides by
            ' term2Total, the same pattern Term-1 uses with hfTotal.
            If promotionalSubjectCount * annualTotal <> 0 Then

                setCellValues(shXL, getExcelColumnChar(term2FATotalColIndex) & xRow, getExcelColumnChar(term2FATotalColIndex) & xRow, False, True, 10, True, Total2Yearly, True, rgbColor, False)
                ' Worked example: Total2Yearly = 390 over 5 × 100 gives 78.
                totalOverallTerm2Perc = ((Total2Yearly / (promotionalSubjectCount * term2Total)) * 100)

                ' term2GrandGrade is kept in a form-level field, like term1GrandGrade.
                term2GrandGrade = getGrade(totalOverallTerm2Perc)
                If chkShowPromotionGrade.Checked = True Then

                    ' Same lowest-band override as Term-1, filtered to Term-2 rows by
                    ' gcnstTerm2Id.
                    If rdbPromotionGrade.Checked = True Then
                        dtGrade = getGrade()

                        If dtGrade.Rows.Count > 0 Then
                            minPer = CInt(dtGrade.Compute("MIN(MinPercentage)", ""))
                        Else
                            minPer = 0
                        End If

                        Dim drTempGrades() As DataRow
                        drTempGrades = dtGrade.Select("MinPercentage=" & minPer)

                        If drTempGrades.Length > 0 Then
                            ' A Term-2 promotion row holding the lowest band's GradeId means that
                            ' band's name is printed.
                            drStudentMarkDetails = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND PromotionGradeId=" & drTempGrades(0)("GradeId") & " And TermId=" & gcnstTerm2Id)
                            If drStudentMarkDetails.Length > 0 Then
                                setCellValues(shXL, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, True, True, 10, True, drTempGrades(0)("GradeName"), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, True, True, 10, True, getGrade(totalOverallTerm2Perc), True, rgbColor, False)
                            End If
                        End If
                    Else
                        dtGrade = getGrade()

                        If dtGrade.Rows.Count > 0 Then
                            minPer = CInt(dtGrade.Compute("MIN(MinPercentage)", ""))
                        Else
                            minPer = 0
                        End If

                        Dim drTempGrades() As DataRow
                        drTempGrades = dtGrade.Select("MinPercentage=" & minPer)

                        If drTempGrades.Length > 0 Then
                            ' Term-2 variant matched on TermGradeId, used when subject rows show
                            ' TermGrade.
                            drStudentMarkDetails = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermGradeId=" & drTempGrades(0)("GradeId") & " And TermId=" & gcnstTerm2Id)
                            If drStudentMarkDetails.Length > 0 Then
                                setCellValues(shXL, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, True, True, 10, True, drTempGrades(0)("GradeName"), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, True, True, 10, True, getGrade(totalOverallTerm2Perc), True, rgbColor, False)
                            End If
                        End If
                    End If
                Else
                    ' With promotion grades hidden, the Term-2 grand grade is the band for the
                    ' overall percentage.
                    setCellValues(shXL, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, getExcelColumnChar(term2YearlyFirstColIndex) & xRow, False, True, 10, True, term2GrandGrade, True, rgbColor, False)
                End If

            End If

            'MAX
            xRow = xRow + 1
            ' The Max.Marks row always uses a white fill, whatever the fill setting.
            rgbColor = "255,255,255"
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Max.Marks", True, rgbColor, False)

            ' A zero maximum (no subjects or no term total) leaves the cell empty rather than
            ' printing 0.
            If totaltotalTerm1Perc <> 0 Then
                setCellValues(shXL, getExcelColumnChar(tempColumnIdx) & xRow, getExcelColumnChar(tempColumnIdx) & xRow, False, True, 10, True, totaltotalTerm1Perc, True, rgbColor, False)
            End If


            If totaltotalTerm2Perc <> 0 Then
                ' Written under the Term-2 Total column recorded in the header pass, alongside
                ' Total2Yearly on the row above.
                setCellValues(shXL, getExcelColumnChar(term2FATotalColIndex) & xRow, getExcelColumnChar(term2FATotalColIndex) & xRow, False, True, 10, True, totaltotalTerm2Perc, True, rgbColor, False)
            End If

            ' Reported only when the totals rows were written. When they were not, the bar jumps
            ' from 40 to 60 below.
            pgbTermRC.Value = 50
            lblProgressPercentage.Text = "50 % of " & name
        End If

        'Additional Please
        If dtSubjectAdditional.Rows.Count > 0 Then
            ' The additional block needs both additional subjects and additional assessments. If
            ' either table is empty, none of its rows are written and the border stops at the last
            ' subject or totals row.
            If dtAssessmentsAdditional.Rows.Count > 0 Then

                xRow = xRow + 1

                If chkShowFillColor.Checked = True Then
                    rgbColor = "228,223,236"

                    ' When fills are on, this fill starts at D, not C, unlike the scholastic
                    ' heading row.
                    shXL.Range("D" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(228, 223, 236)
                Else
                    rgbColor = "255,255,255"
                    shXL.Range("D" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
                End If

                ' This replaces the fill choice above, so the "Addl.Subjects" label always gets
                ' the same colour.
                rgbColor = "177,160,199"

                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Addl.Subjects", True, rgbColor, False)

                ' A taller row leaves room for the assessment headings written further along this
                ' row.
                shXL.Rows(xRow).RowHeight = "38.5"

                If chkShowFillColor.Checked = True Then
                    rgbColor = "224,228,170" ''term 1

                Else
                    rgbColor = "255,255,255"
                End If
                ' Empty spans over each band carry the band colours onto this heading row before
                ' individual assessment headings are written over them.
                setCellValues(shXL, "E" & xRow, term1FAColIndex & xRow, False, True, 10, False, "", True, rgbColor, False)

                If chkShowFillColor.Checked = True Then
                    rgbColor = "254,229,160" ' term 2

                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shXL, term1SAColIndex & xRow, term1YearlyColIndex & xRow, False, True, 10, False, "", True, rgbColor, False)

                Dim tempAssesName1 As String = ""

                ' The band backgrounds are applied to the worksheet range directly as well, and
                ' reset to white when fills are off.
                If chkShowFillColor.Checked = True Then
                    shXL.Range("E" & xRow, term1FAColIndex & xRow).Interior.Color = RGB(224, 228, 170)
                    shXL.Range(term1SAColIndex & xRow, term1YearlyColIndex & xRow).Interior.Color = RGB(254, 229, 160)
                Else
                    shXL.Range("E" & xRow, term1FAColIndex & xRow).Interior.Color = RGB(255, 255, 255)
                    shXL.Range(term1SAColIndex & xRow, term1YearlyColIndex & xRow).Interior.Color = RGB(255, 255, 255)
                End If

                Dim addlStartingRow As Integer = xRow

                ' The additional assessments are split by term. The headings here and the marks
                ' per subject below each walk these same two arrays, so their columns line up.
                Dim drAdlFAs() As DataRow = dtAssessmentsAdditional.Select("TermId=" & gcnstTerm1Id)
                Dim drAdlTERMs() As DataRow = dtAssessmentsAdditional.Select("TermId=" & gcnstTerm2Id)

                If drAdlFAs.Length > 0 Then

                    ' In merged mode each assessment heading spans two columns and shows only the
                    ' short name. In unmerged mode each takes one column and also shows MaxMark.
                    If chkMergeAddSubjects.Checked = True Then
                        term1FATotalColIndex = 5 'E
                        ' tempAssesName1 tracks the previous AssessmentId, so only consecutive
                        ' repeats are skipped. If the same AssessmentId shows up again later with
                        ' another in between, it gets a second heading.
                        tempAssesName1 = drAdlFAs(0)("AssessmentId")
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        For r1 As Integer = 0 To drAdlFAs.Length - 1
                            If r1 <> 0 Then
                                If tempAssesName1 <> drAdlFAs(r1)("AssessmentId") Then
                                    tempAssesName1 = drAdlFAs(r1)("AssessmentId")
                                    ' Merged headings step two columns at a time: the first
                                    ' assessment covers E to F, the next G to H, and so on.
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, drAdlFAs(r1)("AssessmentShort"), True, rgbColor, False)
                                    term1FATotalColIndex = term1FATotalColIndex + 2
                                End If
                            Else
                                ' The first row always gets a heading because there is no previous
                                ' AssessmentId to compare with.
                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, drAdlFAs(r1)("AssessmentShort"), True, rgbColor, False)
                                term1FATotalColIndex = term1FATotalColIndex + 2
                            End If
                        Next
                    Else

                        term1FATotalColIndex = 5
                        tempAssesName1 = drAdlFAs(0)("AssessmentId")
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        For r1 As Integer = 0 To drAdlFAs.Length - 1
                            If r1 <> 0 Then
                                If tempAssesName1 <> drAdlFAs(r1)("AssessmentId") Then
                                    tempAssesName1 = drAdlFAs(r1)("AssessmentId")
                                    ' Unmerged headings take one column each and show MaxMark
                                    ' passed through ourRound. The consecutive-duplicate rule is
                                    ' the same as in merged mode.
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, drAdlFAs(r1)("AssessmentShort") & " (" & ourRound(drAdlFAs(r1)("MaxMark")) & ")", True, rgbColor, False)
                                    term1FATotalColIndex = term1FATotalColIndex + 1
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, drAdlFAs(r1)("AssessmentShort") & " (" & ourRound(drAdlFAs(r1)("MaxMark")) & ")", True, rgbColor, False)
                                term1FATotalColIndex = term1FATotalColIndex + 1
                            End If
                        Next
                    End If

                End If

                If drAdlTERMs.Length > 0 Then

                    If chkMergeAddSubjects.Checked = True Then
                        ' Term-2 additional headings start at the first Term-2 column (L or K), as
                        ' the main Term-2 headings do.
                        term1FATotalColIndex = term1SATotalColIndex
                        tempAssesName1 = drAdlTERMs(0)("AssessmentId")

                        If chkShowFillColor.Checked = True Then
                            rgbColor = "254,229,160"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        For r1 As Integer = 0 To drAdlTERMs.Length - 1
                            If r1 <> 0 Then
                                If tempAssesName1 <> drAdlTERMs(r1)("AssessmentId") Then
                                    tempAssesName1 = drAdlTERMs(r1)("AssessmentId")
                                    ' Merged Term-2 headings also span two columns, for example L
                                    ' to M and then N to O.
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, drAdlTERMs(r1)("AssessmentShort"), True, rgbColor, False)
                                    term1FATotalColIndex = term1FATotalColIndex + 2
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, drAdlTERMs(r1)("AssessmentShort"), True, rgbColor, False)
                                term1FATotalColIndex = term1FATotalColIndex + 2
                            End If
                        Next
                    Else
                        term1FATotalColIndex = term1SATotalColIndex

                        tempAssesName1 = drAdlTERMs(0)("AssessmentId")
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "254,229,160"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        For r1 As Integer = 0 To drAdlTERMs.Length - 1
                            If r1 <> 0 Then
                                If tempAssesName1 <> drAdlTERMs(r1)("AssessmentId") Then
                                    tempAssesName1 = drAdlTERMs(r1)("AssessmentId")
                                    ' Unmerged Term-2 headings take one column each and show the
                                    ' rounded MaxMark.
                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, drAdlTERMs(r1)("AssessmentShort") & " (" & ourRound(drAdlTERMs(r1)("MaxMark")) & ")", True, rgbColor, False)
                                    term1FATotalColIndex = term1FATotalColIndex + 1
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, drAdlTERMs(r1)("AssessmentShort") & " (" & ourRound(drAdlTERMs(r1)("MaxMark")) & ")", True, rgbColor, False)
                                term1FATotalColIndex = term1FATotalColIndex + 1
                            End If
                        Next
                    End If

                End If

                Dim validateAssesment As String = ""

                ' The text-format range runs from the row after the heading down to the heading
                ' row plus the subject count. With the heading on row 20 and three additional
                ' subjects, that is E21 to innerBorderEnd23 plus one more row, 24.
                Dim AddFirstRow As Integer = xRow + 1
                Dim AddTotalRow As Integer = dtSubjectAdditional.Rows.Count + AddFirstRow

                ' Text format makes Excel keep entries such as 18/25 exactly as written, so they
                ' are not turned into a date or number when assigned.
                shXL.Range("E" & AddFirstRow, innerBorderEnd & AddTotalRow).Cells.NumberFormat = "@"

                ' One row per additional subject. Its marks are read with ConsiderPromotion='N',
                ' so they never reach the promotional totals above.
                For i As Integer = 0 To dtSubjectAdditional.Rows.Count - 1
                    xRow = xRow + 1

                    ' Additional subjects use the same name-override lookup as promotional
                    ' subjects, matched on CourseSubjectId and the student.
                    drStudentOptionDetail = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " And AdmissionNo=" & admNo)
                    term1FATotalColIndex = 5

                    ' When fills are on, the whole row from E is filled first. The band fills
                    ' below then repaint the part inside the two term bands.
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                        shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(226, 239, 218)
                    End If

                    ' The student's option name wins over the generic additional subject name.
                    If drStudentOptionDetail.Length > 0 Then
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, drStudentOptionDetail(0)("SubjectName"), False, rgbColor, False)
                    Else
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtSubjectAdditional.Rows(i)("SubjectName"), False, rgbColor, False)
                    End If

                    If chkShowFillColor.Checked = True Then

                        shXL.Range("E" & xRow, term1FAColIndex & xRow).Interior.Color = RGB(224, 228, 170)
                        shXL.Range(term1SAColIndex & xRow, term1YearlyColIndex & xRow).Interior.Color = RGB(254, 229, 160)
                    End If

                    '-------------------------------------------------------------------------------ADDITIONAL-MARKS

                    Dim tempAssesName001 As String = ""

                    ' Term-1 marks for the additional subject. The walk repeats the header's
                    ' skipping of consecutive duplicate AssessmentIds, so each mark lands under
                    ' its heading.
                    If drAdlFAs.Length > 0 Then 'Term-1

                        ' Merged layout: each mark cell spans two columns and shows mark/max,
                        ' optionally followed by a grade.
                        If chkMergeAddSubjects.Checked = True Then
                            term1FATotalColIndex = 5 'E
                            ' Primed with the first AssessmentId so that the r456 = 0 branch looks
                            ' up that assessment. Later iterations compare against it to skip
                            ' consecutive repeats.
                            tempAssesName001 = drAdlFAs(0)("AssessmentId")
                            For r456 As Integer = 0 To drAdlFAs.Length - 1

                                If chkShowFillColor.Checked = True Then
                                    rgbColor = "224,228,170"
                                Else
                                    rgbColor = "255,255,255"
                                End If

                                If r456 <> 0 Then
                                    If tempAssesName001 <> drAdlFAs(r456)("AssessmentId") Then
                                        tempAssesName001 = drAdlFAs(r456)("AssessmentId")
                                        ' Additional marks are matched by CourseSubjectId rather
                                        ' than SubjectId, and only rows with ConsiderPromotion='N'
                                        ' count.
                                        drAddlSubjectMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & tempAssesName001 & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & gcnstTerm1Id)

                                        If drAddlSubjectMarkDetails.Length > 0 Then
                                            ' The same attendance rules as the main block: null
                                            ' attendance with no mark gives a blank, "A" gives
                                            ' abValue, and any other case shows the mark.
                                            If IsDBNull(drAddlSubjectMarkDetails(0)("Attendance")) = True Then
                                                If IsDBNull(drAddlSubjectMarkDetails(0)("Mark")) = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                                Else
                                                    ' Worked example: Mark 18 with MaxMark 25 shows
                                                    ' "18/25". With grades enabled it shows "18/25"
                                                    ' followed by the grade for 72% in brackets, since
                                                    ' 18 / 25 × 100 = 72.
                                                    Dim mrk As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                    ' chkAvoidGradeAddSubject drops the bracketed grade
                                                    ' and leaves just mark/max.
                                                    If chkAvoidGradeAddSubject.Checked = True Then
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))), True, rgbColor, False)
                                                    Else
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))) & " (" & getGrade(((mrk / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            Else
                                                If drAddlSubjectMarkDetails(0)("Attendance") = "A" Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                                Else
                                                    Dim mrk As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                    If chkAvoidGradeAddSubject.Checked = True Then
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))), True, rgbColor, False)
                                                    Else
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))) & " (" & getGrade(((mrk / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        End If

                                        ' Moves past both merged columns, so the next assessment
                                        ' starts two columns to the right. This matches the
                                        ' header's two-column step.
                                        term1FATotalColIndex = term1FATotalColIndex + 2
                                    End If
                                Else
                                    ' The r456 = 0 case reads the first assessment, whose id
                                    ' tempAssesName001 already holds.
                                    drAddlSubjectMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & tempAssesName001 & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & "  And TermId=" & gcnstTerm1Id)

                                    If drAddlSubjectMarkDetails.Length > 0 Then
                                        If IsDBNull(drAddlSubjectMarkDetails(0)("Attendance")) = True Then
                                            If IsDBNull(drAddlSubjectMarkDetails(0)("Mark")) = True Then
                                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim mrk As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))), True, rgbColor, False)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))) & " (" & getGrade(((mrk / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        Else
                                            If drAddlSubjectMarkDetails(0)("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                Dim mrk As Double = drAddlSubjectMarkDetails(0)("Mark")
                                                Dim xcjck As Double = mrk / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))

                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))), True, rgbColor, False)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))) & " (" & getGrade(((mrk / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    End If

                                    ' The first merged cell also advances two columns, whether or
                                    ' not a mark row was found.
                                    term1FATotalColIndex = term1FATotalColIndex + 2
                                End If
                            Next
                        Else

                            ' Unmerged layout: one column per assessment. The cell shows the mark
                            ' alone, or the mark plus the grade in brackets, without the /max
                            ' part.
                            term1FATotalColIndex = 5
                            tempAssesName001 = drAdlFAs(0)("AssessmentId")
                            For r456 As Integer = 0 To drAdlFAs.Length - 1
                                If chkShowFillColor.Checked = True Then
                                    rgbColor = "224,228,170"
                                Else
                                    rgbColor = "255,255,255"
                                End If
                                If r456 <> 0 Then
                                    If tempAssesName001 <> drAdlFAs(r456)("AssessmentId") Then
                                        tempAssesName001 = drAdlFAs(r456)("AssessmentId")
                                        drAddlSubjectMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & tempAssesName001 & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & gcnstTerm1Id)

                                        If drAddlSubjectMarkDetails.Length > 0 Then
                                            If IsDBNull(drAddlSubjectMarkDetails(0)("Attendance")) = True Then
                                                If IsDBNull(drAddlSubjectMarkDetails(0)("Mark")) = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                                Else
                                                    Dim mrk1 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                    If chkAvoidGradeAddSubject.Checked = True Then
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1, True, rgbColor, False)
                                                    Else
                                                        ' Worked example: Mark 18 with MaxMark 25 shows "18"
                                                        ' followed by the grade for 72% in brackets, because
                                                        ' the grade is computed against the rounded MaxMark.
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1 & " (" & getGrade(((mrk1 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            Else
                                                If drAddlSubjectMarkDetails(0)("Attendance") = "A" Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                                Else
                                                    Dim mrk1 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                    If chkAvoidGradeAddSubject.Checked = True Then
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1, True, rgbColor, False)
                                                    Else
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1 & " (" & getGrade(((mrk1 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If

                                            End If
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        End If
                                        ' One column per assessment in unmerged mode, matching the
                                        ' header's one-column step.
                                        term1FATotalColIndex = term1FATotalColIndex + 1
                                    End If
                                Else
                                    ' First unmerged Term-1 assessment; the rules are the same as
                                    ' for the later ones.
                                    drAddlSubjectMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & tempAssesName001 & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & "  And TermId=" & gcnstTerm1Id)

                                    If drAddlSubjectMarkDetails.Length > 0 Then
                                        If IsDBNull(drAddlSubjectMarkDetails(0)("Attendance")) = True Then
                                            If IsDBNull(drAddlSubjectMarkDetails(0)("Mark")) = True Then
                                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim mrk3 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk3, True, rgbColor, False)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk3 & " (" & getGrade(((mrk3 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        Else
                                            If drAddlSubjectMarkDetails(0)("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                Dim mrk1 As Double = drAddlSubjectMarkDetails(0)("Mark")
                                                Dim marks2 As Double = drAddlSubjectMarkDetails(0)("MaxMark")

                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    ' With grades suppressed, only the raw mark is
                                                    ' written.
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1, True, rgbColor, False)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1 & " (" & getGrade(((mrk1 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                End If

                                            End If
                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    End If

                                    term1FATotalColIndex = term1FATotalColIndex + 1
                                End If

                            Next

                        End If
                    End If

                    ' Term-2 marks for the additional subject, walked the same way as Term-1 but
                    ' starting in the Term-2 band.
                    If drAdlTERMs.Length > 0 Then
                        If chkMergeAddSubjects.Checked = True Then
                            ' Starts at L or K so merged Term-2 cells sit under the merged Term-2
                            ' headings.
                            term1FATotalColIndex = term1SATotalColIndex
                            tempAssesName001 = drAdlTERMs(0)("AssessmentId")

                            For r456 As Integer = 0 To drAdlTERMs.Length - 1

                                If chkShowFillColor.Checked = True Then
                                    rgbColor = "254,229,160"
                                Else
                                    rgbColor = "255,255,255"
                                End If

                                If r456 <> 0 Then
                                    If tempAssesName001 <> drAdlTERMs(r456)("AssessmentId") Then
                                        tempAssesName001 = drAdlTERMs(r456)("AssessmentId")
                                        ' Term-2 lookup uses gcnstTerm2Id with the same
                                        ' CourseSubjectId and ConsiderPromotion='N' conditions as
                                        ' Term-1.
                                        drAddlSubjectMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & tempAssesName001 & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & gcnstTerm2Id)

                                        If drAddlSubjectMarkDetails.Length > 0 Then
                                            If IsDBNull(drAddlSubjectMarkDetails(0)("Attendance")) = True Then
                                                If IsDBNull(drAddlSubjectMarkDetails(0)("Mark")) = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                                Else
                                                    Dim mrk As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                    If chkAvoidGradeAddSubject.Checked = True Then
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))), True, rgbColor, False)
                                                    Else
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))) & " (" & getGrade(((mrk / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            Else
                                                If drAddlSubjectMarkDetails(0)("Attendance") = "A" Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                                Else
                                                    Dim mrk As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                    If chkAvoidGradeAddSubject.Checked = True Then
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))), True, rgbColor, False)
                                                    Else
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))) & " (" & getGrade(((mrk / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        End If

                                        ' Two-column step, matching the merged Term-2 headings.
                                        term1FATotalColIndex = term1FATotalColIndex + 2
                                    End If
                                Else
                                    ' The first merged Term-2 assessment, found by the id primed
                                    ' from drAdlTERMs(0).
                                    drAddlSubjectMarkDetails = dtStudentMarkDetails.Select("AssessmentId= " & tempAssesName001 & " And CourseSubjectId =" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & " And TermId=" & gcnstTerm2Id)

                                    If drAddlSubjectMarkDetails.Length > 0 Then
                                        If IsDBNull(drAddlSubjectMarkDetails(0)("Attendance")) = True Then
                                            If IsDBNull(drAddlSubjectMarkDetails(0)("Mark")) = True Then
                                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim mrk4 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk4 & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))), True, rgbColor, False)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk4 & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))) & " (" & getGrade(((mrk4 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        Else
                                            If drAddlSubjectMarkDetails(0)("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                Dim mrk4 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk4 & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))), True, rgbColor, False)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, mrk4 & "/" & ourRound((drAddlSubjectMarkDetails(0)("MaxMark"))) & " (" & getGrade(((mrk4 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If

                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    End If

                                    term1FATotalColIndex = term1FATotalColIndex + 2
                                End If
                            Next
                        Else

                            ' Unmerged Term-2 marks start at the first Term-2 column and take one
                            ' column each.
                            term1FATotalColIndex = term1SATotalColIndex
                            tempAssesName001 = drAdlTERMs(0)("AssessmentId")
                            For r456 As Integer = 0 To drAdlTERMs.Length - 1
                                If chkShowFillColor.Checked = True Then
                                    rgbColor = "254,229,160"
                                Else
                                    rgbColor = "255,255,255"
                                End If
                                If r456 <> 0 Then
                                    If tempAssesName001 <> drAdlTERMs(r456)("AssessmentId") Then
                                        tempAssesName001 = drAdlTERMs(r456)("AssessmentId")
                                        drAddlSubjectMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & tempAssesName001 & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & gcnstTerm2Id)

                                        If drAddlSubjectMarkDetails.Length > 0 Then
                                            If IsDBNull(drAddlSubjectMarkDetails(0)("Attendance")) = True Then
                                                If IsDBNull(drAddlSubjectMarkDetails(0)("Mark")) = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                                Else
                                                    Dim mrk1 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                    If chkAvoidGradeAddSubject.Checked = True Then
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1, True, rgbColor, False)
                                                    Else
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1 & " (" & getGrade(((mrk1 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            Else
                                                If drAddlSubjectMarkDetails(0)("Attendance") = "A" Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                                Else
                                                    Dim mrk1 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                    If chkAvoidGradeAddSubject.Checked = True Then
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1, True, rgbColor, False)
                                                    Else
                                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1 & " (" & getGrade(((mrk1 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If

                                            End If
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        End If
                                        ' One-column step for unmerged Term-2 marks.
                                        term1FATotalColIndex = term1FATotalColIndex + 1
                                    End If
                                Else
                                    ' The first unmerged Term-2 assessment uses the primed id, in
                                    ' the same way as the later rows.
                                    drAddlSubjectMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & tempAssesName001 & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & " And TermId=" & gcnstTerm2Id)

                                    If drAddlSubjectMarkDetails.Length > 0 Then
                                        If IsDBNull(drAddlSubjectMarkDetails(0)("Attendance")) = True Then
                                            If IsDBNull(drAddlSubjectMarkDetails(0)("Mark")) = True Then
                                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim mrk3 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk3, True, rgbColor, False)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk3 & " (" & getGrade(((mrk3 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        Else
                                            If drAddlSubjectMarkDetails(0)("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                Dim mrk1 As Double = drAddlSubjectMarkDetails(0)("Mark")

                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1, True, rgbColor, False)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, mrk1 & " (" & getGrade(((mrk1 / ourRound((drAddlSubjectMarkDetails(0)("MaxMark")))) * 100)) & ")", True, rgbColor, False)
                                                End If

                                            End If
                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(term1FATotalColIndex) & xRow, getExcelColumnChar(term1FATotalColIndex) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    End If

                                    term1FATotalColIndex = term1FATotalColIndex + 1
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If

        ' tempRow is the last row written: the last additional-subject row, or the totals or
        ' subject rows when those sections were skipped. It is the bottom edge of the grid border.
        tempRow = xRow

        Dim starttRow2 As Integer = xRow

        ' The bar moves to 60 once all rows are written, before the grid lines are drawn.
        pgbTermRC.Value = 60

        lblProgressPercentage.Text = "60 % of " & name

        ' The grid-line colour handed to xlDrawLines as an RGB triple string.
        rgbColor = "166,166,166"

        ' Draws the grid from startingRow to tempRow between column 3 (C) and 18 (R) in the new
        ' layout, or 16 (P) in the old one. This is the right edge of the Term-2 band for each
        ' layout.
        If newTabulation Then
            xlDrawLines(shXL, startingRow, tempRow, 3, 18, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            xlDrawLines(shXL, startingRow, tempRow, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If

    End Sub

End Class
