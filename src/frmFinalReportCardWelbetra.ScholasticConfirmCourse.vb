Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms
Imports System.Math
Imports Microsoft.Office.Interop.Excel

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

#Region "Term1,Term2 and Scholastic "
    ''' <summary>
    ''' Writes Part 1 of the report for one student, starting at the current xRow and advancing it
    ''' as rows are written. The order is: a heading row, one row per subject in dtSubjects,
    ''' optional total and Max. Marks rows, rank, attendance and additional subjects, then borders
    ''' and a three-row footer. Layout follows rdbPromotionGrade, chkGradeOnly and chkShowMarkOnly,
    ''' and the heading and subject rows must step through the same column widths. It also appends
    ''' one chart row per subject to dtGraphTerm1 and dtGraphTerm2, sets grandTermPer, and moves the
    ''' progress bar from 20 to 60.
    ''' </summary>
    Private Sub term1_term2_Scholastic_ConfirmCourse(shXL As Microsoft.Office.Interop.Excel.Worksheet, name As String, admNo As String, innerBorderEnd As String)
        ' The progress bar and its label are set together at each stage of the method. name
        ' appears only in this label text. The student is identified in the data filters by admNo
        ' alone, so two students sharing a name still get their own rows.
        pgbTermRC.Value = 20
        lblProgressPercentage.Text = "20 % of " & name

        ' drStudentMarkDetailsPromotion is reused for several unrelated queries: per assessment,
        ' per subject and term, and the bottom-grade checks on the totals row. Its contents only
        ' mean something right after the Select that last filled it, so read it straight after
        ' that Select.
        Dim drStudentOptionDetails(), drStudentMarkDetailsPromotion() As DataRow
        Dim TempTermMark As String = ""
        Dim TempTermPer As String = ""
        Dim TempTermGrade As String = ""
        Dim TempPromotionGrade As String = ""
        ' These locals start at zero on every call, so the sums built in the subject loop cover
        ' only this student's subjects. Nothing carries over from a previous student, as long as
        ' it stays a local and does not become a form field.
        Dim AssetsFullMark As Decimal = 0
        Dim AssetsFullMarkPerOne As Decimal = 0
        Dim AssetsFullMarkPer As Decimal = 0
        Dim drGraphValuesTerm1(), drGraphValuesTerm2() As DataRow
        Dim TempInternalMark As String = ""
        Dim TempInternalPer As String = ""
        Dim TempInternalGrade As String = ""
        Dim TempTerminalGrade As String = ""
        ' AssetsFullInternalMark collects at most one InternalMark per subject, because of the
        ' guard in the internal loop. It is the numerator of the internal total percentage and one
        ' of the two parts of AssetsFullMark in the overall percentage.
        Dim AssetsFullInternalMark As Decimal = 0
        Dim TotalMaxPerformPromotion As Decimal = 0
        ' TotalFinalGradeCode and TotalFinalTermGradeCodeTotal change only when the grade table
        ' yields a bottom grade. With an empty grade table they stay empty, and the totals row
        ' then shows an empty grade cell.
        Dim TotalFinalGradeCode As String = ""
        Dim AssetsInternalMaxMark As Decimal = 0
        ' AssetsFullTerminalMark is the terminal counterpart of AssetsFullInternalMark. It is
        ' filled from TerminalMark in the exam loop and feeds the terminal total, its percentage
        ' and the overall mark.
        Dim AssetsFullTerminalMark As Decimal = 0
        Dim TotalMaxPerformance As Decimal = 0
        Dim AssetsTerminalMaxMark As Decimal = 0
        Dim TotalFinalTermGradeCodeTotal As String = ""
        ' Both arrays are filled once during the heading pass and then reused unchanged for every
        ' subject row. That shared source is what keeps the order of the heading cells and the
        ' subject cells identical.
        Dim drAssessments(), drExamam() As DataRow
        ' These column positions are Integer and start at 0, and 0 means the layout never placed
        ' that column. The totals and Max. Marks rows test for <> 0 before writing there. Every
        ' position recorded below is 5 or more, so 0 never collides with a real column.
        Dim totalTerm1Col, percTerm1Col, promoGradeTerm1Col As Integer
        ' The TB and PB positions are for terminal and overall cells. They are recorded once while
        ' writing headings and again for each subject row. The totals and Max. Marks rows read
        ' whatever value was stored last, usually from the final subject row.
        Dim totalTerm1TB_Col, perTerm1PB_Col, gradeTerm1TB_Col As Integer
        Dim termTotalTerm1TB_Col, percTeTerm1PB_Col, totalTerm1PB_Col As Integer
        Dim drSubTerment1() As DataRow
        Dim drSubTerment2() As DataRow
        ' drSubTerment and drSubTermentExam start as Nothing. In Visual Basic, Nothing = "Y" is
        ' False, so no marks are accumulated until some assessment has matched a
        ' ConsiderPromotion='Y' row in dtSubjectaAndAssessments.
        Dim drSubTerment As String
        Dim drSubTermentExam As String
        ' TempTotalMark only feeds the text of the internal Total heading. The totals row takes
        ' the same per-subject maximum again, through TempInternalTotalfrmTerment1.
        Dim TempTotalMark As Decimal
        Dim colGradeId As Integer
        Dim TempInternalTotalfrmTerment1 As Decimal
        Dim TempTerminalTotalfrmTerment1 As Decimal
        Dim drGrade() As DataRow
        Dim drrankTerm1(), drrankTerm2() As DataRow
        Dim drAttendance() As DataRow
        Dim drAssessmentsAdditional() As DataRow
        Dim drStudentMarkDetails() As DataRow


        ' A thin spacer row at the current position; the section itself starts on the next row.
        shXL.Rows(xRow).RowHeight = 2.25

        ' This moves to the Part 1 title row. xRow is not a local, so code that runs after this
        ' method sees the row where this method leaves it, which is the first footer row.
        xRow += 1
        ' An empty rgbColor is the colour passed to setCellValues when fill is off. With fill on,
        ' the whole title row from C to innerBorderEnd is painted before any cell is written.
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            shXL.Range("C" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(228, 223, 236)
            rgbColor = "228, 223, 236"
        End If

        ' rowStart is the first bordered row. The border call at the end runs from here to the
        ' last written row.
        Dim rowStart As Integer = xRow
        ' Column C of the title row is painted orange whether or not chkShowFillColor is checked.
        ' It is the one fixed accent in the section.
        shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        ' This replaces the value chosen just above, so the "Part 1-Scholastic" cell gets this
        ' colour whether or not fill is shown. The range fill set above stays.
        rgbColor = "177,160,199"
        setCellValues(shXL, "D" & xRow, "D" & xRow, True, True, 10, False, "Part 1-Scholastic", False, rgbColor)
        ' The term name cell takes a fill-dependent colour again, after the fixed colour used for
        ' the Part 1 label. White is used when fill is off.
        If chkShowFillColor.Checked = True Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255, 255, 255"
        End If

        ' The title shows the combo's visible text. Every data filter below uses
        ' cboTerm.SelectedValue instead, so the two must describe the same term.
        setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, False, 11, True, cboTerm.Text, False, rgbColor)

        ' The next row carries the column headings that every subject row must line up with.
        xRow += 1
        ' Only column E is set to wrap here, and the row height of 40 leaves room for two-line
        ' headings such as a name followed by its maximum.
        shXL.Range("E" & xRow, "E" & xRow).Cells.WrapText = True
        ' This colour is for the Subject label and the heading cells. In each case the band fill
        ' is applied to the range before cells are written.
        If chkShowFillColor.Checked = True Then
            rgbColor = "231,227,249"
        Else
            rgbColor = "255, 255, 255"
        End If
        shXL.Rows(xRow).RowHeight = 40
        ' C:D carry the Subject label, and the same two columns hold each subject's name in the
        ' loop below. Marks start at column E, which is why pc starts at 5.
        setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "Subject", False, rgbColor)
        ' Column pointer for the heading row, starting at 5 (column E). Every branch below
        ' advances pc by exactly the number of columns it merged. The subject rows restart at 5
        ' and must advance by the same widths in the same order, otherwise marks land under the
        ' wrong headings.
        Dim pc As Integer = 5

        ' The heading band from E to innerBorderEnd is filled before any heading is placed in it,
        ' so columns the layout leaves unused still carry the band colour.
        If chkShowFillColor.Checked Then
            shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
        Else
            shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
        End If
        ' With no assessments no headings are written, drAssessments and drExamam stay Nothing,
        ' and the subject loop skips both blocks through its IsNothing checks.
        If dtAssessments.Rows.Count > 0 Then
            ' 'I' rows feed the internal columns and 'E' rows the terminal ones.
            drAssessments = dtAssessments.Select("AssessmentType='I'")

            ' Internal headings are written only when there is at least one 'I' assessment.
            ' Otherwise the internal Total heading is skipped too, and totalTerm1Col, percTerm1Col
            ' and promoGradeTerm1Col stay 0, since the subject rows skip the internal block as
            ' well.
            If drAssessments.Length > 0 Then
                ' The promotion layouts come first, then the plain ones. The same four-way split,
                ' promotion or not and grade-only or not, is repeated for each block of the
                ' subject rows. A width change in one place has to be repeated in the other.
                If rdbPromotionGrade.Checked = True Then
                    If chkGradeOnly.Checked = True Then
                        ' Example: three internal assessments are placed at E, F and G:H, which
                        ' leaves pc at 9 for the Internal Gr. heading.
                        For pcolrow = 0 To drAssessments.Length - 1
                            ' Promotion grade-only headings: every internal assessment takes one
                            ' column except the last, which is merged over two.
                            If pcolrow <> drAssessments.Length - 1 Then

                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, drAssessments(pcolrow)("AssessmentShort"), True, rgbColor)
                                pc += 1
                            Else

                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, drAssessments(pcolrow)("AssessmentShort"), True, rgbColor)
                                pc += 2
                            End If

                        Next
                    Else
                        ' In mark mode each internal assessment has one column, labelled with its
                        ' short name and its maximum, as formatted by getTwoDecimals, in brackets.
                        For pcolrow = 0 To drAssessments.Length - 1
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, drAssessments(pcolrow)("AssessmentShort") & " (" & getTwoDecimals(drAssessments(pcolrow)("MaxMark")) & ")", True, rgbColor)
                            pc += 1
                        Next
                    End If
                Else
                    If chkGradeOnly.Checked = True Then
                        For pcolrow = 0 To drAssessments.Length - 1
                            ' The test is on the row count of the whole dtAssessments table
                            ' (internal and exam together), not on drAssessments. Seven or five
                            ' assessments select the compact layout with one column per heading;
                            ' any other count uses the wider merges and fixed widths below. The
                            ' same test recurs in every grade-only branch and in the border call
                            ' at the end, so a new compact count has to be added everywhere at
                            ' once.
                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, drAssessments(pcolrow)("AssessmentShort"), True, rgbColor)
                                pc += 1
                            ElseIf pcolrow = drAssessments.Length - 1 Then
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, True, 10, True, drAssessments(pcolrow)("AssessmentShort"), True, rgbColor)
                                shXL.Columns(pc).columnwidth = 5
                                shXL.Columns(pc + 1).columnwidth = 5
                                shXL.Columns(pc + 2).columnwidth = 5
                                pc += 3
                            Else
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, drAssessments(pcolrow)("AssessmentShort"), True, rgbColor)
                                shXL.Columns(pc).columnwidth = 11
                                pc += 1
                            End If
                        Next
                    Else
                        ' In non-promotion mark mode each internal assessment takes one column
                        ' labelled with its maximum. The widths set by the grade-only branch are
                        ' not applied here.
                        For pcolrow = 0 To drAssessments.Length - 1
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, drAssessments(pcolrow)("AssessmentShort") & " (" & getTwoDecimals(drAssessments(pcolrow)("MaxMark")) & ")", True, rgbColor)
                            pc += 1
                        Next
                    End If
                End If
                ' Any term value other than gcnstTerm1Id is treated as term 2. termTotal is
                ' assigned again before the Overall headings, which read it.
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    TempTotalMark = internalTotalTerm1
                    termTotal = term1Total
                Else
                    TempTotalMark = internalTotalTerm2
                    termTotal = term2Total
                End If
                ' The internal summary headings follow the internal assessments. Each branch
                ' records the columns that the totals row and the Max. Marks row will later write
                ' into.
                If rdbPromotionGrade.Checked = True Then
                    If chkGradeOnly.Checked = True Then
                        ' In promotion grade-only mode there is one merged Internal Gr. heading
                        ' over two columns and no Total or % heading, so totalTerm1Col and
                        ' percTerm1Col stay 0 in this layout.
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "Internal Gr.", True, rgbColor)
                        promoGradeTerm1Col = pc
                        pc += 2
                    Else
                        ' The Total heading shows the term's internal maximum in brackets, for
                        ' example "Total (40)" when TempTotalMark is 40.
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, "Total (" & TempTotalMark & ")", True, rgbColor)
                        totalTerm1Col = pc
                        pc += 1
                        ' Both variants use two columns: % merged across two when only marks are
                        ' shown, or % and Gr. one each. Keeping the width equal leaves every
                        ' following column in the same place.
                        If chkShowMarkOnly.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "%", True, rgbColor)
                            percTerm1Col = pc
                            pc += 2
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, "%", True, rgbColor)
                            percTerm1Col = pc
                            pc += 1
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, "Gr.", True, rgbColor)
                            promoGradeTerm1Col = pc
                            pc += 1
                        End If
                    End If
                Else
                    ' Non-promotion layouts get an internal Total only in mark mode. Both
                    ' chkShowMarkOnly branches write the same two-column heading, so that checkbox
                    ' does not move any later column here.
                    If chkGradeOnly.Checked = False Then
                        If chkShowMarkOnly.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "Total (" & TempTotalMark & ")", True, rgbColor)
                            totalTerm1Col = pc
                            pc += 2
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "Total (" & TempTotalMark & ")", True, rgbColor)
                            totalTerm1Col = pc
                            pc += 2
                        End If
                    End If
                End If

            End If


            ' Exam ('E') headings come after the internal block and continue from the current pc.
            ' Their order in dtAssessments is the order the subject rows follow.
            drExamam = dtAssessments.Select("AssessmentType='E'")
            If drExamam.Length > 0 Then
                If rdbPromotionGrade.Checked = True Then

                    ' Promotion grade-only exams take one column each, except the last, which
                    ' spans two. Then comes a two-column Terminal Gr. heading, whose start is
                    ' stored in gradeTerm1TB_Col.
                    If chkGradeOnly.Checked = True Then
                        For pcolrow = 0 To drExamam.Length - 1
                            If pcolrow <> drExamam.Length - 1 Then

                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, drExamam(pcolrow)("AssessmentShort"), True, rgbColor)
                                pc += 1
                            Else

                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, drExamam(pcolrow)("AssessmentShort"), True, rgbColor)
                                pc += 2
                            End If
                        Next
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "Terminal Gr.", True, rgbColor)
                        gradeTerm1TB_Col = pc
                        pc += 2
                    Else
                        ' In promotion mark mode each exam has one column, then the terminal %
                        ' block follows. There is no terminal Total heading: the totals row puts
                        ' the summed terminal mark under the last exam's column, which is where
                        ' totalTerm1TB_Col ends up.
                        For pcolrow = 0 To drExamam.Length - 1
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, drExamam(pcolrow)("AssessmentShort") & "  (" & getTwoDecimals(drExamam(pcolrow)("MaxMark")) & ")", True, rgbColor)
                            pc += 1


                        Next
                        ' The % block is two columns wide either way: two merged columns with
                        ' chkShowMarkOnly, or one % column and one Gr. column.
                        If chkShowMarkOnly.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "%", True, rgbColor)
                            perTerm1PB_Col = pc
                            pc += 2
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, "%", True, rgbColor)
                            perTerm1PB_Col = pc
                            pc += 1
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, "Gr.", True, rgbColor)
                            gradeTerm1TB_Col = pc
                            pc += 1
                        End If
                    End If

                Else
                    ' Non-promotion grade-only exams. In the compact layout each exam has one
                    ' column. In the wide layout the other exams span two columns and the last
                    ' spans four.
                    If chkGradeOnly.Checked = True Then
                        For pcolrow = 0 To drExamam.Length - 1
                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                ' In the compact layout each exam heading is a single cell, so
                                ' headings, rows and the border width stay within the narrower
                                ' sheet.
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, True, 10, True, drExamam(pcolrow)("AssessmentShort"), True, rgbColor)
                                pc += 1
                            ElseIf pcolrow = drExamam.Length - 1 Then
                                ' The last exam heading spans four columns with fixed widths;
                                ' other exams span two.
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 3) & xRow, True, True, 10, True, drExamam(pcolrow)("AssessmentShort"), True, rgbColor)
                                shXL.Columns(pc).columnwidth = 6.14
                                shXL.Columns(pc + 1).columnwidth = 6.14
                                shXL.Columns(pc + 2).columnwidth = 2.45
                                shXL.Columns(pc + 3).columnwidth = 0.49
                                pc += 4
                            Else
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, drExamam(pcolrow)("AssessmentShort"), True, rgbColor)
                                pc += 2
                            End If

                        Next

                    Else
                        ' In mark mode each exam heading spans two columns and shows its maximum
                        ' in brackets.
                        For pcolrow = 0 To drExamam.Length - 1
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, drExamam(pcolrow)("AssessmentShort") & "  (" & getTwoDecimals(drExamam(pcolrow)("MaxMark")) & ")", True, rgbColor)
                            pc += 2
                        Next
                    End If
                End If


            End If


            ' Overall headings. The variant chosen here must match the overall cells written per
            ' subject after the terminal block.
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                ' termTotal is the selected term's overall maximum per subject. It appears in the
                ' Overall heading text and later multiplies promotionalSubjectCount to give the
                ' overall maximum.
                termTotal = term1Total
            Else
                termTotal = term2Total
            End If
            ' The overall headings for non-promotion layouts. Their widths must match the overall
            ' cells written after the terminal block of each subject row.
            If rdbPromotionGrade.Checked = False Then
                If chkGradeOnly.Checked = True Then
                    If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                        ' In the compact grade-only layout, Overall Grade is a single column of
                        ' width 9. Its position goes to totalTerm1PB_Col.
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, True, 10, True, "Overall Grade", True, rgbColor)
                        totalTerm1PB_Col = pc
                        shXL.Columns(pc).columnwidth = 9
                        pc += 1
                    Else
                        ' In the wide grade-only layout, Overall Grade spans three columns. With
                        ' two internal and two exam assessments the heading row runs E, F:H, I:J,
                        ' K:N, then O:Q. In that layout the last column reached is also the 17
                        ' passed to the border call at the end.
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, True, 10, True, "Overall Grade", True, rgbColor)
                        totalTerm1PB_Col = pc
                        shXL.Columns(pc).columnwidth = 7
                        shXL.Columns(pc + 1).columnwidth = 6.57
                        shXL.Columns(pc + 2).columnwidth = 5
                        pc += 3
                    End If
                Else
                    ' In non-promotion mark mode the Overall heading shows termTotal in brackets
                    ' and spans two columns. termTotalTerm1TB_Col receives its first column.
                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "Overall  (" & termTotal & ")", True, rgbColor)
                    termTotalTerm1TB_Col = pc
                    pc += 2
                    ' % takes three columns, or two plus an Overall Grade column; either way three
                    ' in total. Overall Grade is the last heading, so pc is not advanced after it.
                    If chkShowMarkOnly.Checked = True Then
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, True, 10, True, "%", True, rgbColor)
                        percTeTerm1PB_Col = pc
                        pc += 3
                    Else
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "%", True, rgbColor)
                        percTeTerm1PB_Col = pc
                        pc += 2
                        ' Last heading of the row, so pc is not advanced.
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, "Overall Grade", True, rgbColor)
                        totalTerm1PB_Col = pc
                    End If
                End If

            Else
                ' Overall headings for promotion layouts. In grade-only mode only a grade heading
                ' is written. In mark mode the Overall total, the % block and the grade follow one
                ' another.
                If chkGradeOnly.Checked = True Then
                    If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, True, 10, True, "Overall Grade", True, rgbColor)
                        totalTerm1PB_Col = pc
                        shXL.Columns(pc).columnwidth = 9
                        pc += 1
                    Else
                        ' In the wide promotion grade-only layout, Overall Grade spans two
                        ' columns, matching the two-column promotion grade cell in the subject
                        ' rows.
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "Overall Grade", True, rgbColor)
                        totalTerm1PB_Col = pc
                        pc += 2
                    End If
                Else
                    ' In promotion mark mode the Overall total is one column of width 6.29.
                    ' Example with two internal and two exam assessments and chkShowMarkOnly off:
                    ' E and F internals, G Total, H %, I Gr., J and K exams, L %, M Gr., then N
                    ' Overall, O % and P Overall Grade.
                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, True, 10, True, "Overall  (" & termTotal & ")", True, rgbColor)
                    termTotalTerm1TB_Col = pc
                    shXL.Columns(pc).columnwidth = 6.29
                    pc += 1
                    If chkShowMarkOnly.Checked = True Then
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, True, 10, True, "%", True, rgbColor)
                        percTeTerm1PB_Col = pc
                        pc += 2
                    Else
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, "%", True, rgbColor)
                        percTeTerm1PB_Col = pc
                        pc += 1
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, True, 10, True, "Overall Grade", True, rgbColor)
                        totalTerm1PB_Col = pc
                    End If
                End If

            End If

        End If

        ' The progress bar reaches 30 once the headings are done and before the first subject row.
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & name
        ' There is one sheet row per row of dtSubjects, in that table's order. pc, the per-subject
        ' temporaries and the chart rows are all handled inside this loop.
        For drTerm1Sb = 0 To dtSubjects.Rows.Count - 1
            'get grade info
            dtGrade = getGrade()
            ' admNo is spliced into the filter without quotes, so it has to be a numeric literal
            ' for DataTable.Select to parse the expression. The same holds for every filter below
            ' that uses it.
            drStudentOptionDetails = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(drTerm1Sb)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
            ' Each subject takes the next row. xRow is advanced before writing, so the heading row
            ' is never overwritten.
            xRow += 1

            ' This colour is for the subject name cell. The band colour for E onwards is applied
            ' separately below.
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If

            ' With fill off nothing paints this row's band here. Only the individual cells written
            ' later carry a colour.
            If chkShowFillColor.Checked Then
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
            End If

            ' Option details, when present, supply the subject name and the ids used to find chart
            ' values. Otherwise the name from dtSubjects is shown and chart rows are matched by
            ' SubjectName.
            If drStudentOptionDetails.Length > 0 Then
                ' The option details name is preferred over the course subject's name, so a
                ' student's chosen option shows under its own title.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, drStudentOptionDetails(0)("SubjectName"), False, rgbColor)
                ' The chart lookups by id pass their values through strSQL. The student filters
                ' instead splice admNo and the ids in directly.
                drGraphValuesTerm1 = dtGraphValuesTerm1.Select("CourseSubjectId=" & strSQL(drStudentOptionDetails(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drStudentOptionDetails(0)("SubjectId")))
                drGraphValuesTerm2 = dtGraphValuesTerm2.Select("CourseSubjectId=" & strSQL(drStudentOptionDetails(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(drStudentOptionDetails(0)("SubjectId")))
            Else
                ' With no option details the name comes from dtSubjects, and the chart values are
                ' found by name instead of by id.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, dtSubjects.Rows(drTerm1Sb)("SubjectName"), False, rgbColor)
                drGraphValuesTerm1 = dtGraphValuesTerm1.Select("SubjectName=" & strSQL(dtSubjects.Rows(drTerm1Sb)("SubjectName")))
                drGraphValuesTerm2 = dtGraphValuesTerm2.Select("SubjectName=" & strSQL(dtSubjects.Rows(drTerm1Sb)("SubjectName")))
            End If


            ' Restart at column E for each subject so this row steps through the same widths the
            ' heading row used. The internal block, then the terminal block, then the overall
            ' block must follow the heading order.
            pc = 5

            ' Cleared per subject because both serve as first-value guards in the loops below.
            TempInternalMark = ""
            TempTerminalGrade = ""


            ' The internal block runs only when internal headings were written, so the row never
            ' gains columns that the heading row lacks.
            If Not IsNothing(drAssessments) AndAlso drAssessments.Length > 0 Then
                ' This colour is used for every internal cell of this subject. The exam block sets
                ' its own colour below.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "224,228,170"
                End If
                ' TempInternalPer and TempInternalGrade are reset together with the mark. A
                ' subject with no usable internal row therefore shows blank summary cells instead
                ' of the previous subject's values.
                TempInternalMark = ""
                TempInternalPer = ""
                TempInternalGrade = ""

                ' Ial walks the internal assessments in heading order. Each pass writes one cell
                ' group and advances pc by exactly its width, whether or not a mark row exists.
                For Ial = 0 To drAssessments.Length - 1
                    ' The filter already demands ConsiderPromotion='Y', so drSubTerment can only
                    ' ever be set to "Y". When no row matches it is left as it was, including a
                    ' value from an earlier assessment or subject, since it is declared outside
                    ' both loops.
                    drSubTerment1 = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjects.Rows(drTerm1Sb)("SubjectId") & " And " & "AssessmentId=" & drAssessments(Ial)("AssessmentId") & " And " & " ConsiderPromotion='Y'")
                    ' Without a match, drSubTerment keeps its earlier value, so whether this
                    ' assessment's mark is counted can depend on an earlier assessment or subject.
                    If drSubTerment1.Length > 0 Then
                        drSubTerment = drSubTerment1(0)("ConsiderPromotion")
                    End If

                    ' Only marks counted for promotion appear in the main grid. When no row
                    ' matches, the Else branch writes a blank of the right width.
                    drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("AssessmentId=" & drAssessments(Ial)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(drTerm1Sb)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    ' Only the first matching row is used for this student, subject, assessment
                    ' and term, with ConsiderPromotion='Y'.
                    If drStudentMarkDetailsPromotion.Length > 0 Then
                        ' TempInternalMark doubles as a "taken" flag. It is cleared per subject,
                        ' and the first assessment row with a non-null InternalMark fills it,
                        ' after which later assessments of the subject skip this block.
                        ' InternalMark is therefore added to AssetsFullInternalMark once per
                        ' subject. A null InternalMark leaves the flag empty, so the next
                        ' assessment row of the subject is tried.
                        If TempInternalMark = "" Then
                            ' The mark is added to the running total only when drSubTerment is
                            ' "Y". The display values below are read whether or not it is added.
                            If drSubTerment = "Y" Then
                                If IsDBNull(drStudentMarkDetailsPromotion(0)("InternalMark")) Then

                                    ' Adding zero leaves the sum unchanged, so a null InternalMark
                                    ' contributes nothing and the next assessment gets its turn
                                    ' through the guard.
                                    AssetsFullInternalMark += 0
                                Else

                                    ' Val gives 0 for text that does not start with a number,
                                    ' instead of throwing.
                                    AssetsFullInternalMark += Val(drStudentMarkDetailsPromotion(0)("InternalMark"))
                                End If


                            End If
                            ' The displayed internal total comes from the same row and is passed
                            ' through getOriginalVal. The sum above uses Val instead, so the two
                            ' can differ in format.
                            If IsDBNull(drStudentMarkDetailsPromotion(0)("InternalMark")) Then

                                TempInternalMark = ""
                            Else

                                TempInternalMark = getOriginalVal(drStudentMarkDetailsPromotion(0)("InternalMark"))
                            End If
                            ' The internal percentage is passed through ourRound for display. The
                            ' totals row computes its own percentage from the summed marks, not
                            ' from these per-subject values.
                            If IsDBNull(drStudentMarkDetailsPromotion(0)("InternalMarkInPer")) Then

                                TempInternalPer = ""
                            Else

                                TempInternalPer = ourRound(drStudentMarkDetailsPromotion(0)("InternalMarkInPer"))
                            End If
                            ' TempInternalGrade is read from the row here, but later grade-only
                            ' cells in the exam loop reuse this variable. The internal summary is
                            ' written before that loop, so it still shows this value.
                            If IsDBNull(drStudentMarkDetailsPromotion(0)("InternalGrade")) Then

                                TempInternalGrade = ""
                            Else

                                TempInternalGrade = drStudentMarkDetailsPromotion(0)("InternalGrade")
                            End If
                        End If
                        ' The cell for this assessment is written on every pass, independent of
                        ' the guard above. The guard only decides which row supplies the summary
                        ' values.
                        If rdbPromotionGrade.Checked = True Then

                            If chkGradeOnly.Checked = True Then
                                ' The last internal assessment is two columns wide in the wide
                                ' layout and one in the compact layout, matching its heading.
                                If Ial = drAssessments.Length - 1 Then
                                    ' Rules shared by every mark cell: a null Attendance with a
                                    ' null Mark leaves the cell blank, and Attendance "A" shows
                                    ' abValue. Any other case shows the grade in grade-only mode
                                    ' or the mark otherwise. A non-null Attendance other than "A"
                                    ' is treated as present.
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                            End If
                                        Else
                                            TempTermGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            ' Select(...)(0) throws when no grade has this
                                            ' GradeId. colGradeId is an Integer, so a null
                                            ' AssessmentGradeId fails on assignment. A non-null
                                            ' Mark therefore has to come with an AssessmentGradeId
                                            ' that exists in dtGrade.
                                            TempTermGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                                            End If
                                        End If
                                    Else
                                        ' Attendance "A" shows abValue instead of a grade. Any
                                        ' other non-null Attendance falls through to the grade
                                        ' lookup.
                                        If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            End If
                                        Else
                                            TempTermGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempTermGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                                            End If
                                        End If

                                    End If
                                    ' pc advances by the width just merged: one column in the
                                    ' compact layout, two otherwise.
                                    If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                        pc += 1
                                    Else
                                        pc += 2
                                    End If
                                Else
                                    ' Internal assessments other than the last take a single
                                    ' column holding the grade, a blank or abValue.
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)
                                        Else
                                            TempTermGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempTermGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")

                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTermGrade, True, rgbColor)
                                        End If
                                    Else
                                        If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                        Else
                                            TempTermGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempTermGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTermGrade, True, rgbColor)
                                        End If
                                    End If


                                    pc += 1
                                End If
                            Else
                                ' Mark mode shows the raw mark through getOriginalVal, not a
                                ' grade, so no grade lookup and no AssessmentGradeId is needed
                                ' here.
                                If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetailsPromotion(0)("Mark")), True, rgbColor)
                                    End If
                                Else
                                    If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetailsPromotion(0)("Mark")), True, rgbColor)
                                    End If
                                End If
                                pc += 1
                            End If
                        Else
                            If chkGradeOnly.Checked = True Then
                                If Ial = drAssessments.Length - 1 Then
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, "", True, rgbColor)
                                            End If
                                        Else
                                            TempTermGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempTermGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                                            End If
                                        End If
                                    Else
                                        If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            End If
                                        Else
                                            TempTermGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempTermGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                                            End If
                                        End If

                                    End If
                                    ' pc advances by three after the wide last internal cell,
                                    ' matching the three columns at width 5 set in the heading.
                                    If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                        pc += 1
                                    Else
                                        pc += 3
                                    End If
                                Else
                                    ' Internal assessments other than the last take a single
                                    ' column, like their headings of width 11.
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)
                                        Else
                                            TempTermGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempTermGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTermGrade, True, rgbColor)
                                        End If
                                    Else
                                        If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                        Else
                                            TempTermGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempTermGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTermGrade, True, rgbColor)
                                        End If
                                    End If
                                    pc += 1
                                End If
                            Else
                                ' Non-promotion mark mode has one column per internal assessment,
                                ' like its heading with the maximum in brackets.
                                If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetailsPromotion(0)("Mark")), True, rgbColor)
                                    End If
                                Else
                                    If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetailsPromotion(0)("Mark")), True, rgbColor)
                                    End If
                                End If
                                pc += 1
                            End If
                        End If


                    Else
                        ' No promotion-counted mark row for this assessment, so a blank cell of
                        ' matching width keeps later columns aligned. In grade-only mode the last
                        ' internal assessment takes the widened last internal column.
                        If chkGradeOnly.Checked = True Then
                            ' In grade-only mode the blank for the last internal assessment takes
                            ' that assessment's widened width. The other assessments take one
                            ' column.
                            If Ial = drAssessments.Length - 1 Then
                                If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                    pc += 1
                                Else
                                    ' The wide last internal blank is two columns in the promotion
                                    ' layout and three otherwise, matching the two heading widths.
                                    If rdbPromotionGrade.Checked = True Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                        pc += 2
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, "", True, rgbColor)
                                        pc += 3

                                    End If
                                End If

                            Else
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)

                                pc += 1
                            End If
                        Else
                            ' At pc 8 (column H) the call passes True as the fourth argument,
                            ' elsewhere False. Both paths advance pc by one, so the columns that
                            ' follow are not affected.
                            If pc = 8 Then
                                If rdbPromotionGrade.Checked = True Then
                                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                    pc += 1
                                Else
                                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                    pc += 1

                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)
                                pc += 1
                            End If
                        End If
                    End If

                Next
                ' Internal summary cells follow the assessments. Column positions are recorded
                ' again from this row's own pc, and the total row writes into whatever was
                ' recorded last.
                If rdbPromotionGrade.Checked = True Then
                    If chkGradeOnly.Checked = True Then
                        If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                            ' In the compact layout the internal grade takes one column. It comes
                            ' from the subject's first row with a non-null InternalMark.
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)

                            promoGradeTerm1Col = pc
                            pc += 1
                        Else
                            ' In the wide promotion grade-only layout the internal grade spans two
                            ' columns, under the merged Internal Gr. heading.
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)

                            promoGradeTerm1Col = pc
                            pc += 2
                        End If
                    Else

                        ' In promotion mark mode the internal total comes first, then the % and
                        ' grade cells, at the same widths as the heading. Their positions are
                        ' re-recorded for the totals row.
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempInternalMark, True, rgbColor)

                        totalTerm1Col = pc
                        pc += 1
                        If chkShowMarkOnly.Checked = True Then
                            ' With chkShowMarkOnly the % spans two columns and no grade is
                            ' written, matching the merged % heading.
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempInternalPer, True, rgbColor)
                            percTerm1Col = pc
                            pc += 2
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempInternalPer, True, rgbColor)

                            percTerm1Col = pc
                            pc += 1
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempInternalGrade, True, rgbColor)


                            promoGradeTerm1Col = pc
                            pc += 1
                        End If

                    End If
                Else
                    ' In the non-promotion grade-only layout no internal total is written, as the
                    ' heading row had none.
                    If chkGradeOnly.Checked = False Then


                        ' In non-promotion mark mode the internal total is one column when
                        ' dtAssessments has seven or five rows, and two otherwise.
                        If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempInternalMark, True, rgbColor)

                            totalTerm1Col = pc
                            pc += 1
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempInternalMark, True, rgbColor)

                            totalTerm1Col = pc
                            pc += 2
                        End If

                    End If
                End If

            End If


            ' The terminal block runs only when exam headings exist. pc continues from where the
            ' internal summary left it.
            If Not IsNothing(drExamam) AndAlso drExamam.Length > 0 Then
                ' This colour is for every terminal cell of this subject.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,242,204"
                End If

                ' TempTerminalGrade is reset here and also at the top of the subject, so each
                ' subject starts with no terminal grade read.
                TempTerminalGrade = ""

                ' Ex walks the exams in heading order. As in the internal loop, every pass writes
                ' one cell group, whether or not a mark row exists.
                For Ex = 0 To drExamam.Length - 1
                    ' As with drSubTerment, only "Y" is ever stored here, and the previous value
                    ' survives when nothing matches.
                    drSubTerment2 = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjects.Rows(drTerm1Sb)("SubjectId") & " And " & "AssessmentId=" & drExamam(Ex)("AssessmentId") & " And ConsiderPromotion='Y'")
                    If drSubTerment2.Length > 0 Then
                        drSubTermentExam = drSubTerment2(0)("ConsiderPromotion")
                    End If
                    ' This is the same lookup as in the internal block, keyed on the exam's
                    ' AssessmentId, and again only the first row is used.
                    drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("AssessmentId=" & drExamam(Ex)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(drTerm1Sb)("SubjectId") & " AND AdmissionNo=" & admNo & " And ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    If drStudentMarkDetailsPromotion.Length > 0 Then
                        ' Same guard as for internal marks, but keyed on TempTerminalGrade rather
                        ' than the mark. Every exam row reached while no TerminalGrade has been
                        ' read adds its TerminalMark. Once a TerminalGrade is read, the remaining
                        ' exam rows of the subject add nothing.
                        If TempTerminalGrade = "" Then
                            ' Terminal marks are added only once some exam has matched a promotion
                            ' row, which drSubTermentExam tracks.
                            If drSubTermentExam = "Y" Then
                                If IsDBNull(drStudentMarkDetailsPromotion(0)("TerminalMark")) Then

                                    AssetsFullTerminalMark += 0
                                Else

                                    ' Val turns text without a leading number into 0, so such a
                                    ' TerminalMark adds nothing instead of raising an error.
                                    AssetsFullTerminalMark += Val(drStudentMarkDetailsPromotion(0)("TerminalMark"))
                                End If

                            End If

                            ' A null TerminalGrade keeps the guard open, so the next exam row of
                            ' the subject adds its TerminalMark too and is tried for a grade.
                            If IsDBNull(drStudentMarkDetailsPromotion(0)("TerminalGrade")) Then

                                TempTerminalGrade = ""
                            Else

                                TempTerminalGrade = drStudentMarkDetailsPromotion(0)("TerminalGrade")
                            End If
                        End If
                        ' Exam cells follow the same four-way split as the headings: promotion or
                        ' not, grade-only or not.
                        If rdbPromotionGrade.Checked = True Then

                            If chkGradeOnly.Checked = True Then
                                ' The last exam in promotion grade-only mode is two columns wide,
                                ' or one in the compact layout. totalTerm1TB_Col records its first
                                ' column.
                                If Ex = drExamam.Length - 1 Then
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                            End If
                                            totalTerm1TB_Col = pc
                                            ' Advance equals the width just merged: one column in
                                            ' the compact layout, two otherwise.
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)


                                        Else
                                            ' The exam grade is built in TempInternalGrade. The
                                            ' internal summary was written before this loop, so
                                            ' reusing the variable does not change any cell
                                            ' already written.
                                            TempInternalGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempInternalGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)

                                            End If

                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)

                                        End If
                                    Else
                                        ' An absent student shows abValue in the exam's cell at
                                        ' the same width, so the Terminal Gr. column keeps its
                                        ' place.
                                        If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            End If

                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)

                                        Else
                                            TempInternalGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempInternalGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            End If

                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)

                                        End If
                                    End If
                                Else
                                    ' Exams other than the last take one column each in promotion
                                    ' grade-only mode.
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)


                                        Else
                                            TempInternalGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempInternalGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempInternalGrade, True, rgbColor)
                                        End If
                                    Else
                                        If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                        Else
                                            TempInternalGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempInternalGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempInternalGrade, True, rgbColor)
                                        End If
                                    End If
                                    ' totalTerm1TB_Col follows pc through every exam, so after the
                                    ' loop it points at the last exam's column.
                                    totalTerm1TB_Col = pc
                                    pc += 1
                                End If
                            Else
                                ' In promotion mark mode each exam writes its mark. After the last
                                ' exam its terminal percentage follows: one column, or two with
                                ' chkShowMarkOnly, as the heading's single % block.
                                If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                    ' In promotion mark mode the exam's mark is written and
                                    ' totalTerm1TB_Col is recorded. After the last exam the
                                    ' terminal percentage is also written next to it.
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)
                                        totalTerm1TB_Col = pc
                                        ' Example with two exams starting at J: the first goes to
                                        ' J and pc becomes K. The second goes to K, its % to L (or
                                        ' L:M), and pc ends at M (or N).
                                        If Ex < drExamam.Length - 1 Then
                                            pc += 1
                                        ElseIf chkShowMarkOnly.Checked = True Then
                                            setCellValues(shXL, getExcelColumnChar(pc + 1) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, "", True, rgbColor)
                                            perTerm1PB_Col = pc + 1
                                            pc += 3
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(pc + 1) & xRow, getExcelColumnChar(pc + 1) & xRow, False, False, 10, True, "", True, rgbColor)
                                            perTerm1PB_Col = pc + 1
                                            pc += 2
                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetailsPromotion(0)("Mark")), True, rgbColor)
                                        totalTerm1TB_Col = pc
                                        If Ex < drExamam.Length - 1 Then
                                            pc += 1
                                        ElseIf chkShowMarkOnly.Checked = True Then
                                            ' The percentage cell comes from TerminalMarkInper
                                            ' through ourRound. It is read from the last exam's
                                            ' row, since it is written only after the last exam.
                                            setCellValues(shXL, getExcelColumnChar(pc + 1) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, ourRound(drStudentMarkDetailsPromotion(0)("TerminalMarkInper")), True, rgbColor)
                                            perTerm1PB_Col = pc + 1
                                            pc += 3
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(pc + 1) & xRow, getExcelColumnChar(pc + 1) & xRow, False, False, 10, True, ourRound(drStudentMarkDetailsPromotion(0)("TerminalMarkInper")), True, rgbColor)
                                            perTerm1PB_Col = pc + 1
                                            pc += 2
                                        End If
                                    End If
                                Else
                                    ' An absent student shows abValue in both the mark cell and
                                    ' the percentage cell of the last exam.
                                    If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                        totalTerm1TB_Col = pc
                                        If Ex < drExamam.Length - 1 Then
                                            pc += 1
                                        ElseIf chkShowMarkOnly.Checked = True Then
                                            setCellValues(shXL, getExcelColumnChar(pc + 1) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            perTerm1PB_Col = pc + 1
                                            pc += 3
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(pc + 1) & xRow, getExcelColumnChar(pc + 1) & xRow, False, False, 10, True, abValue, True, rgbColor)
                                            perTerm1PB_Col = pc + 1
                                            pc += 2
                                        End If
                                    Else
                                        ' A non-null Attendance other than "A" counts as present,
                                        ' so the mark and percentage are shown.
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, getOriginalVal(drStudentMarkDetailsPromotion(0)("Mark")), True, rgbColor)
                                        totalTerm1TB_Col = pc
                                        If Ex < drExamam.Length - 1 Then
                                            pc += 1
                                        ElseIf chkShowMarkOnly.Checked = True Then
                                            setCellValues(shXL, getExcelColumnChar(pc + 1) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, ourRound(drStudentMarkDetailsPromotion(0)("TerminalMarkInper")), True, rgbColor)
                                            perTerm1PB_Col = pc + 1
                                            pc += 3
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(pc + 1) & xRow, getExcelColumnChar(pc + 1) & xRow, False, False, 10, True, ourRound(drStudentMarkDetailsPromotion(0)("TerminalMarkInper")), True, rgbColor)
                                            perTerm1PB_Col = pc + 1
                                            pc += 2
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Non-promotion grade-only exams: one column in the compact layout. In
                            ' the wide layout the last exam is four columns wide and the others
                            ' two.
                            If chkGradeOnly.Checked = True Then
                                ' The last exam spans four columns, K:N in the example with two
                                ' internal and two exam assessments, or one column in the compact
                                ' layout.
                                If Ex = drExamam.Length - 1 Then
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 3) & xRow, True, False, 10, True, "", True, rgbColor)
                                            End If
                                            totalTerm1TB_Col = pc
                                            ' pc moves by four after the wide last exam, which
                                            ' lands on the first column of the Overall Grade
                                            ' heading.
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 4)

                                        Else
                                            TempInternalGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempInternalGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")


                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)

                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 3) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)

                                            End If
                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 4)

                                        End If
                                    Else
                                        If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 3) & xRow, True, False, 10, True, abValue, True, rgbColor)

                                            End If
                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 4)

                                        Else
                                            TempInternalGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempInternalGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 3) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            End If
                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 4)

                                        End If
                                    End If
                                Else
                                    ' Exams other than the last are two columns wide, or one
                                    ' column in the compact layout, matching their headings.
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                            End If
                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)

                                        Else
                                            TempInternalGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempInternalGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            End If
                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)

                                        End If
                                    Else
                                        If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            End If
                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)

                                        Else
                                            TempInternalGrade = ""
                                            colGradeId = drStudentMarkDetailsPromotion(0)("AssessmentGradeId")


                                            TempInternalGrade = dtGrade.Select("GradeId=" & colGradeId)(0)("GradeName")
                                            If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempInternalGrade, True, rgbColor)
                                            End If
                                            totalTerm1TB_Col = pc
                                            pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)

                                        End If


                                    End If


                                End If
                            Else
                                ' Non-promotion mark mode: each exam cell spans two columns,
                                ' matching its two-column heading.
                                If IsDBNull(drStudentMarkDetailsPromotion(0)("Attendance")) Then
                                    If IsDBNull(drStudentMarkDetailsPromotion(0)("Mark")) Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                        totalTerm1TB_Col = pc
                                        pc += 2
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, getOriginalVal(drStudentMarkDetailsPromotion(0)("Mark")), True, rgbColor)
                                        totalTerm1TB_Col = pc
                                        pc += 2
                                    End If
                                Else
                                    If drStudentMarkDetailsPromotion(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                        totalTerm1TB_Col = pc
                                        pc += 2
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, getOriginalVal(drStudentMarkDetailsPromotion(0)("Mark")), True, rgbColor)
                                        totalTerm1TB_Col = pc
                                        pc += 2
                                    End If
                                End If

                            End If
                        End If


                    Else
                        ' With no mark row for this exam, blanks of the same width keep the
                        ' following columns aligned with their headings.
                        If chkGradeOnly.Checked = True Then
                            If rdbPromotionGrade.Checked = True Then
                                ' In promotion grade-only mode the blank is one column for exams
                                ' other than the last and in the compact layout, and two columns
                                ' for the wide last exam.
                                If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Or Ex < drExamam.Length - 1 Then
                                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                End If

                                totalTerm1TB_Col = pc
                                pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Or Ex < drExamam.Length - 1, pc + 1, pc + 2)

                            Else
                                ' In the wide layout the last exam heading gets a four-column blank
                                ' and the others two, as their headings. The compact layout takes
                                ' pc = 11 (column K) as the last exam heading.
                                If If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc = 11, Ex = drExamam.Length - 1) Then
                                    ' This blank spans two columns in the compact layout and four
                                    ' in the wide one, while pc advances by one or four.
                                    If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 3) & xRow, True, False, 10, True, "", True, rgbColor)
                                    End If

                                    totalTerm1TB_Col = pc
                                    pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 4)

                                Else
                                    ' Exams other than the last get one-column blanks in the
                                    ' compact layout and two-column blanks in the wide one.
                                    If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, "", True, rgbColor)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                    End If

                                    totalTerm1TB_Col = pc
                                    pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)

                                End If
                            End If

                        Else
                            ' Blank exam cells in promotion mark mode cover the mark column, and
                            ' after the last exam the % column too, so the grade column stays in
                            ' place.
                            If rdbPromotionGrade.Checked = True Then
                                ' In promotion mark mode a missing exam row still records
                                ' totalTerm1TB_Col, so the terminal total keeps its place under
                                ' the last exam.
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)
                                totalTerm1TB_Col = pc
                                pc += 1
                                If Ex < drExamam.Length - 1 Then
                                    ' The percentage follows the last exam only.
                                ElseIf chkShowMarkOnly.Checked = True Then
                                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                    perTerm1PB_Col = pc
                                    pc += 2
                                Else
                                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, "", True, rgbColor)
                                    perTerm1PB_Col = pc
                                    pc += 1
                                End If

                            Else
                                ' Non-promotion mark mode: a two-column blank, like the exam
                                ' heading.
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                totalTerm1TB_Col = pc
                                pc += 2
                            End If

                        End If

                    End If
                Next
                ' Terminal summary: a grade column in grade-only mode, or the Gr. column when
                ' marks and grades are both shown. With chkShowMarkOnly nothing is added, matching
                ' the heading.
                If rdbPromotionGrade.Checked = True Then
                    ' In promotion grade-only mode the terminal grade gets its own column
                    ' (compact) or two merged columns, under Terminal Gr.
                    If chkGradeOnly.Checked = True Then
                        If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                            ' In the compact layout this cell is one column, and pc still advances
                            ' by one.
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempTerminalGrade, True, rgbColor)

                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempTerminalGrade, True, rgbColor)

                        End If
                        gradeTerm1TB_Col = pc
                        pc = If(dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5, pc + 1, pc + 2)
                    Else
                        ' With chkShowMarkOnly no Gr. column exists in the heading, so the
                        ' terminal grade is not written.
                        If chkShowMarkOnly.Checked = False Then


                            ' The terminal grade comes from the first row of the subject that
                            ' carried one.
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTerminalGrade, True, rgbColor)

                            gradeTerm1TB_Col = pc
                            pc += 1
                        End If


                    End If
                End If
            End If



            ' The overall values are reset per subject, so a subject without any mark row for the
            ' term gets blank overall cells.
            TempTermMark = ""
            TempTermPer = ""
            TempTermGrade = ""
            TempPromotionGrade = ""
            ' Unlike the assessment lookups, this filter has no ConsiderPromotion condition. Only
            ' the first matching row is read, so TermMark, TermMarkInPer, TermGrade and
            ' PromotionGrade must hold the same values on every row of the subject and term.
            drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("SubjectId=" & dtSubjects.Rows(drTerm1Sb)("SubjectId") & " AND AdmissionNo=" & admNo & " AND TermId=" & cboTerm.SelectedValue)
            ' All four overall values stay empty when no mark row exists for the subject in this
            ' term.
            If drStudentMarkDetailsPromotion.Length > 0 Then
                If IsDBNull(drStudentMarkDetailsPromotion(0)("TermMark")) Then
                    TempTermMark = ""
                Else
                    TempTermMark = getOriginalVal(drStudentMarkDetailsPromotion(0)("TermMark"))
                End If
                If IsDBNull(drStudentMarkDetailsPromotion(0)("TermMarkInPer")) Then
                    TempTermPer = ""
                Else
                    ' The term percentage is passed through ourRound. The same value also feeds
                    ' both chart tables below.
                    TempTermPer = ourRound(drStudentMarkDetailsPromotion(0)("TermMarkInPer"))
                End If
                If IsDBNull(drStudentMarkDetailsPromotion(0)("TermGrade")) Then
                    TempTermGrade = ""
                Else
                    TempTermGrade = drStudentMarkDetailsPromotion(0)("TermGrade")
                End If
                ' PromotionGrade is shown in promotion mode. TermGrade is used in the other
                ' layouts.
                If IsDBNull(drStudentMarkDetailsPromotion(0)("PromotionGrade")) Then
                    TempPromotionGrade = ""
                Else
                    TempPromotionGrade = drStudentMarkDetailsPromotion(0)("PromotionGrade")
                End If
            End If
            ' This colour is for the overall cells of the subject.
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "226,239,218"
            End If
            ' Overall cells for the subject. Widths mirror the Overall headings: one or two
            ' columns for the mark, then the % block and grade.
            If rdbPromotionGrade.Checked = True Then
                ' Promotion grade-only mode writes only the promotion grade, in one column
                ' (compact) or two, under Overall Grade.
                If chkGradeOnly.Checked = True Then
                    If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                        ' Inside this branch rdbPromotionGrade is checked, so TempPromotionGrade
                        ' is the value written.
                        If rdbPromotionGrade.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempPromotionGrade, True, rgbColor)
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                        End If

                    Else
                        If rdbPromotionGrade.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempPromotionGrade, True, rgbColor)
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                        End If
                    End If
                Else
                    ' In promotion mark mode the overall mark takes one column, matching the
                    ' 6.29-wide heading. termTotalTerm1TB_Col receives its position.
                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTermMark, True, rgbColor)
                    termTotalTerm1TB_Col = pc
                    pc += 1
                    If chkShowMarkOnly.Checked = True Then
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempTermPer, True, rgbColor)
                        percTeTerm1PB_Col = pc
                        pc += 2
                    Else
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTermPer, True, rgbColor)
                        percTeTerm1PB_Col = pc
                        pc += 1
                        ' In promotion mode the grade in the last overall column is
                        ' TempPromotionGrade.
                        If rdbPromotionGrade.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempPromotionGrade, True, rgbColor)
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTermGrade, True, rgbColor)
                        End If
                    End If
                End If
            Else
                ' In non-promotion mark mode the overall mark spans two columns, then the % block
                ' follows.
                If chkGradeOnly.Checked = False Then
                    setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempTermMark, True, rgbColor)
                    termTotalTerm1TB_Col = pc
                    pc += 2
                    If chkShowMarkOnly.Checked = True Then
                        ' With chkShowMarkOnly the % spans three columns and no grade follows,
                        ' matching the heading.
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, TempTermPer, True, rgbColor)
                        percTeTerm1PB_Col = pc
                        pc += 3
                    Else
                        setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 1) & xRow, True, False, 10, True, TempTermPer, True, rgbColor)
                        percTeTerm1PB_Col = pc
                        pc += 2
                        ' Here rdbPromotionGrade is unchecked, so TempTermGrade is the value
                        ' written.
                        If rdbPromotionGrade.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempPromotionGrade, True, rgbColor)
                        Else
                            setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, False, False, 10, True, TempTermGrade, True, rgbColor)
                        End If
                    End If
                Else
                    ' With grade-only and chkShowMarkOnly both set, no overall cell is written,
                    ' matching the heading.
                    If chkShowMarkOnly.Checked = False Then
                        ' In the compact layout the overall grade is one column. In the wide
                        ' layout it spans the three Overall Grade columns.
                        If dtAssessments.Rows.Count = 7 Or dtAssessments.Rows.Count = 5 Then
                            If rdbPromotionGrade.Checked = True Then
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempPromotionGrade, True, rgbColor)
                            Else
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                            End If
                        Else
                            If rdbPromotionGrade.Checked = True Then
                                ' The grade is merged over three columns, O:Q in the example with
                                ' two internal and two exam assessments.
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, TempPromotionGrade, True, rgbColor)
                            Else
                                setCellValues(shXL, getExcelColumnChar(pc) & xRow, getExcelColumnChar(pc + 2) & xRow, True, False, 10, True, TempTermGrade, True, rgbColor)
                            End If
                        End If

                    End If

                End If
            End If

            ' Set for every subject, so the bar stays at 40 throughout the loop.
            pgbTermRC.Value = 40
            ' The label carries two spaces after 40, unlike the other stages.
            lblProgressPercentage.Text = "40  % of " & name
            ' One row is added to each chart table per subject, but the index is taken from
            ' dtGraphTerm1 alone. Both tables must therefore enter the method with equal row
            ' counts, or the term 2 values are written to a different row than the one just added.
            dtGraphTerm1.Rows.Add()
            dtGraphTerm2.Rows.Add()
            Dim rw = dtGraphTerm1.Rows.Count - 1
            ' The chart row copies the source's ShortName, and its MaxMark and AvgMark go into
            ' MaxPer and AvgPer.
            If drGraphValuesTerm1.Length > 0 Then
                dtGraphTerm1.Rows(rw)("SubjectName") = drGraphValuesTerm1(0)("ShortName")
                dtGraphTerm1.Rows(rw)("MaxPer") = drGraphValuesTerm1(0)("MaxMark")
                dtGraphTerm1.Rows(rw)("AvgPer") = drGraphValuesTerm1(0)("AvgMark")
            Else
                ' Without chart values the short name falls back to the option details first, then
                ' to dtSubjects, matching the name chosen for the sheet row.
                If drStudentOptionDetails.Length > 0 Then
                    dtGraphTerm1.Rows(rw)("SubjectName") = drStudentOptionDetails(0)("ShortName")
                Else
                    dtGraphTerm1.Rows(rw)("SubjectName") = dtSubjects.Rows(drTerm1Sb)("ShortName")
                End If
                ' When no chart row is found, MaxPer and AvgPer receive an empty string, so those
                ' columns must accept "".
                dtGraphTerm1.Rows(rw)("MaxPer") = ""
                dtGraphTerm1.Rows(rw)("AvgPer") = ""
            End If
            ' Both chart tables receive the selected term's TermMarkInPer.
            dtGraphTerm1.Rows(rw)("MarkInPer") = TempTermPer
            ' The term 2 chart table is filled the same way, from its own source rows.
            If drGraphValuesTerm2.Length > 0 Then
                dtGraphTerm2.Rows(rw)("SubjectName") = drGraphValuesTerm2(0)("ShortName")
                dtGraphTerm2.Rows(rw)("MaxPer") = drGraphValuesTerm2(0)("MaxMark")
                dtGraphTerm2.Rows(rw)("AvgPer") = drGraphValuesTerm2(0)("AvgMark")
            Else
                If drStudentOptionDetails.Length > 0 Then
                    dtGraphTerm2.Rows(rw)("SubjectName") = drStudentOptionDetails(0)("ShortName")
                Else
                    dtGraphTerm2.Rows(rw)("SubjectName") = dtSubjects.Rows(drTerm1Sb)("ShortName")
                End If
                dtGraphTerm2.Rows(rw)("MaxPer") = ""
                dtGraphTerm2.Rows(rw)("AvgPer") = ""
            End If
            dtGraphTerm2.Rows(rw)("MarkInPer") = TempTermPer
        Next
        ' The total and Max. Marks rows appear only when marks are shown and chkShowGrandTotal is
        ' checked. In grade-only mode the Else branch computes the same figures without writing
        ' cells, so grandTermPer and term1grandgrade_CourseConfirm are still set.
        If chkGradeOnly.Checked = False Then
            If chkShowGrandTotal.Checked = True Then
                ' The Total Marks row comes directly after the last subject row, before rank and
                ' attendance.
                xRow += 1
                ' This colour fills the whole totals row, C to innerBorderEnd, when fill is on.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "252,228,214"
                    shXL.Range("C" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(252, 228, 214)
                End If

                ' The label sits in C:D like the subject names. The totals below go into the
                ' recorded columns.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, True, "Total Marks", False, rgbColor)
                ' This is the per-subject internal maximum of the selected term. Like the
                ' headings, any value other than term 1 counts as term 2.
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    TempInternalTotalfrmTerment1 = internalTotalTerm1
                Else
                    TempInternalTotalfrmTerment1 = internalTotalTerm2
                End If
                ' The maximum for the internal total is the selected term's per-subject internal
                ' maximum times promotionalSubjectCount. Example: 6 subjects with 20 internal
                ' marks each give 120, and an accumulated 96 gives 96 / 120 * 100 = 80.
                ' promotionalSubjectCount has to count the same subjects whose marks were
                ' accumulated (rows with ConsiderPromotion='Y') for the percentage to hold.
                AssetsInternalMaxMark = promotionalSubjectCount * TempInternalTotalfrmTerment1
                ' With a zero maximum the division is skipped, TotalMaxPerformPromotion stays 0,
                ' and no internal total cells are written on this row.
                If AssetsInternalMaxMark <> 0 Then
                    ' Decimal division gives the percentage, which is rounded by ourRound before
                    ' it is graded and shown.
                    TotalMaxPerformPromotion = (AssetsFullInternalMark / AssetsInternalMaxMark) * 100
                    TotalMaxPerformPromotion = ourRound(TotalMaxPerformPromotion)


                    ' The grade table is loaded again before each grade decision in this section.
                    dtGrade = getGrade()
                    If dtGrade.Rows.Count > 0 Then
                        ' minPer is the lowest MinPercentage in the grade table, so drGrade is the
                        ' bottom grade. If any promotion-counted row of this student for the term
                        ' has that grade as InternalGradeId, the total's grade is the bottom grade
                        ' whatever the percentage. Otherwise it is derived from the rounded
                        ' percentage. With an empty grade table drGrade is empty and
                        ' TotalFinalGradeCode keeps its earlier value.
                        minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                    Else
                        ' For an empty table minPer is 0, and the Select below then finds no rows,
                        ' so no grade is set.
                        minPer = 0
                    End If
                    ' This selects the grade rows whose MinPercentage equals the lowest, and the
                    ' first of them is taken as the bottom grade.
                    drGrade = dtGrade.Select("MinPercentage=" & minPer)
                    If drGrade.Length > 0 Then
                        drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND InternalGradeId=" & drGrade(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                        If drStudentMarkDetailsPromotion.Length > 0 Then
                            Dim dtTemp = drStudentMarkDetailsPromotion.CopyToDataTable()
                            TotalFinalGradeCode = drGrade(0)("GradeName")
                        Else
                            ' getGrade called with a percentage gives the grade name written here,
                            ' while getGrade() without arguments supplies the table.
                            TotalFinalGradeCode = getGrade(TotalMaxPerformPromotion)
                        End If
                    End If
                    If rdbPromotionGrade.Checked = True Then
                        ' Totals go into the columns recorded while laying out the rows, so they
                        ' sit under the matching headings.
                        setCellValues(shXL, getExcelColumnChar(totalTerm1Col) & xRow, getExcelColumnChar(totalTerm1Col) & xRow, False, True, 10, True, AssetsFullInternalMark, True, rgbColor)
                        If chkShowMarkOnly.Checked = True Then
                            ' With chkShowMarkOnly the percentage spans two columns and no grade
                            ' is written, matching the merged % heading.
                            setCellValues(shXL, getExcelColumnChar(percTerm1Col) & xRow, getExcelColumnChar(percTerm1Col + 1) & xRow, True, True, 10, True, TotalMaxPerformPromotion, True, rgbColor)
                        Else
                            setCellValues(shXL, getExcelColumnChar(percTerm1Col) & xRow, getExcelColumnChar(percTerm1Col) & xRow, False, True, 10, True, TotalMaxPerformPromotion, True, rgbColor)
                            setCellValues(shXL, getExcelColumnChar(promoGradeTerm1Col) & xRow, getExcelColumnChar(promoGradeTerm1Col) & xRow, False, True, 10, True, TotalFinalGradeCode, True, rgbColor)
                        End If
                    Else
                        ' In this mode the internal total spans two columns, as its heading did.
                        setCellValues(shXL, getExcelColumnChar(totalTerm1Col) & xRow, getExcelColumnChar(totalTerm1Col + 1) & xRow, True, True, 10, True, AssetsFullInternalMark, True, rgbColor)

                    End If

                End If
                ' The terminal maximum per subject for the selected term.
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    TempTerminalTotalfrmTerment1 = terminalTotalTerm1
                Else
                    TempTerminalTotalfrmTerment1 = terminalTotalTerm2
                End If
                ' Same scheme for the terminal total. Example: 6 subjects with an 80-mark terminal
                ' maximum give 480, and an accumulated 384 gives 80.
                AssetsTerminalMaxMark = promotionalSubjectCount * TempTerminalTotalfrmTerment1
                ' A zero terminal maximum skips the percentage, the grade and every terminal total
                ' cell.
                If AssetsTerminalMaxMark <> 0 Then
                    TotalMaxPerformance = (AssetsFullTerminalMark / AssetsTerminalMaxMark) * 100
                    TotalMaxPerformance = ourRound(TotalMaxPerformance)
                    dtGrade = getGrade()
                    If dtGrade.Rows.Count > 0 Then
                        minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                    Else
                        minPer = 0
                    End If
                    drGrade = dtGrade.Select("MinPercentage=" & minPer)
                    If drGrade.Length > 0 Then
                        ' Bottom-grade rule as for the internal total, tested against
                        ' TerminalGradeId.
                        drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TerminalGradeId=" & drGrade(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                        If drStudentMarkDetailsPromotion.Length > 0 Then
                            Dim dtTemp = drStudentMarkDetailsPromotion.CopyToDataTable()
                            TotalFinalTermGradeCodeTotal = drGrade(0)("GradeName")
                        Else
                            TotalFinalTermGradeCodeTotal = getGrade(TotalMaxPerformance)
                        End If
                    End If
                    If rdbPromotionGrade.Checked = True Then
                        ' Each write is guarded, because a column that the chosen layout never
                        ' placed is still 0.
                        If totalTerm1TB_Col <> 0 Then
                            ' The summed terminal mark goes into the last exam's column, as
                            ' recorded in totalTerm1TB_Col.
                            setCellValues(shXL, getExcelColumnChar(totalTerm1TB_Col) & xRow, getExcelColumnChar(totalTerm1TB_Col) & xRow, False, True, 10, True, AssetsFullTerminalMark, True, rgbColor)
                        End If
                        If chkShowMarkOnly.Checked = True Then
                            If perTerm1PB_Col <> 0 Then
                                setCellValues(shXL, getExcelColumnChar(perTerm1PB_Col) & xRow, getExcelColumnChar(perTerm1PB_Col + 1) & xRow, True, True, 10, True, TotalMaxPerformance, True, rgbColor)
                            End If
                        Else
                            If perTerm1PB_Col <> 0 Then
                                setCellValues(shXL, getExcelColumnChar(perTerm1PB_Col) & xRow, getExcelColumnChar(perTerm1PB_Col) & xRow, False, True, 10, True, TotalMaxPerformance, True, rgbColor)

                            End If
                            If gradeTerm1TB_Col <> 0 Then
                                setCellValues(shXL, getExcelColumnChar(gradeTerm1TB_Col) & xRow, getExcelColumnChar(gradeTerm1TB_Col) & xRow, False, True, 10, True, TotalFinalTermGradeCodeTotal, True, rgbColor)
                            End If
                        End If
                    Else
                        ' In the non-promotion layout the terminal total spans two columns, like
                        ' the exam cell it sits under.
                        If totalTerm1TB_Col <> 0 Then
                            setCellValues(shXL, getExcelColumnChar(totalTerm1TB_Col) & xRow, getExcelColumnChar(totalTerm1TB_Col + 1) & xRow, True, True, 10, True, AssetsFullTerminalMark, True, rgbColor)
                        End If
                    End If

                End If

                ' The progress bar reaches 50 once the internal and terminal totals are done.
                pgbTermRC.Value = 50
                lblProgressPercentage.Text = "50 % of " & name
                ' termTotal is reassigned here because the overall maximum below depends on it.
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    termTotal = term1Total
                Else
                    termTotal = term2Total
                End If
                ' With no promotional subjects the Else branch zeroes the overall figures and
                ' skips every overall cell.
                If promotionalSubjectCount <> 0 Then
                    ' The overall maximum is the subject count times the term total, and the
                    ' overall mark is the sum of both accumulations. Example: 6 × 100 = 600; 96
                    ' internal + 384 terminal = 480, giving 80. grandTermPer receives the rounded
                    ' result.
                    AssetsFullMarkPer = promotionalSubjectCount * termTotal
                    ' A zero term total also skips the overall cells. grandTermPer then keeps
                    ' whatever value it held before this call.
                    If AssetsFullMarkPer <> 0 Then
                        ' Example: 96 internal plus 384 terminal gives 480, which against a
                        ' maximum of 600 gives 80.
                        AssetsFullMark = AssetsFullInternalMark + AssetsFullTerminalMark
                        AssetsFullMarkPerOne = (AssetsFullMark / AssetsFullMarkPer) * 100
                        AssetsFullMarkPerOne = ourRound(AssetsFullMarkPerOne)
                        grandTermPer = AssetsFullMarkPerOne
                        ' chkShowPromotionGrade selects the grade logic with the bottom-grade
                        ' check. Without it, the grade comes straight from the rounded percentage.
                        If chkShowPromotionGrade.Checked = True Then
                            If rdbPromotionGrade.Checked = True Then
                                ' Each overall write checks its column for 0, because the
                                ' grade-only branches never set these positions.
                                If termTotalTerm1TB_Col <> 0 Then
                                    setCellValues(shXL, getExcelColumnChar(termTotalTerm1TB_Col) & xRow, getExcelColumnChar(termTotalTerm1TB_Col) & xRow, False, True, 10, True, AssetsFullMark, True, rgbColor)
                                End If
                                If chkShowMarkOnly.Checked = True Then
                                    If percTeTerm1PB_Col <> 0 Then
                                        setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col + 1) & xRow, True, True, 10, True, AssetsFullMarkPerOne, True, rgbColor)
                                    End If
                                Else
                                    If percTeTerm1PB_Col <> 0 Then
                                        setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col) & xRow, False, True, 10, True, AssetsFullMarkPerOne, True, rgbColor)
                                    End If
                                    ' The bottom-grade test for the overall grade uses
                                    ' PromotionGradeId.
                                    dtGrade = getGrade()
                                    If dtGrade.Rows.Count > 0 Then
                                        minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                    Else
                                        minPer = 0
                                    End If
                                    drGrade = dtGrade.Select("MinPercentage=" & minPer)
                                    If drGrade.Length > 0 Then
                                        ' In promotion mode the bottom-grade rule is tested
                                        ' against PromotionGradeId. In the other mode below it is
                                        ' tested against TermGradeId.
                                        drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND PromotionGradeId=" & drGrade(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                                        If drStudentMarkDetailsPromotion.Length > 0 Then

                                            ' A promotion-counted row with the bottom grade forces
                                            ' that grade into the overall grade cell.
                                            If totalTerm1PB_Col <> 0 Then
                                                setCellValues(shXL, getExcelColumnChar(totalTerm1PB_Col) & xRow, getExcelColumnChar(totalTerm1PB_Col) & xRow, True, True, 10, True, drGrade(0)("GradeName"), True, rgbColor)
                                            End If
                                        Else
                                            If totalTerm1PB_Col <> 0 Then
                                                ' Otherwise the grade comes from the rounded overall
                                                ' percentage, 80 in the running example.
                                                setCellValues(shXL, getExcelColumnChar(totalTerm1PB_Col) & xRow, getExcelColumnChar(totalTerm1PB_Col) & xRow, True, True, 10, True, getGrade(AssetsFullMarkPerOne), True, rgbColor)
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' In the non-promotion layout with promotion grades shown, the
                                ' overall mark spans two columns and the bottom-grade test uses
                                ' TermGradeId.
                                If termTotalTerm1TB_Col <> 0 Then
                                    setCellValues(shXL, getExcelColumnChar(termTotalTerm1TB_Col) & xRow, getExcelColumnChar(termTotalTerm1TB_Col + 1) & xRow, True, True, 10, True, AssetsFullMark, True, rgbColor)
                                End If
                                If chkShowMarkOnly.Checked = True Then
                                    If percTeTerm1PB_Col <> 0 Then
                                        setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col + 2) & xRow, True, True, 10, True, AssetsFullMarkPerOne, True, rgbColor)
                                    End If

                                Else
                                    If percTeTerm1PB_Col <> 0 Then
                                        setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col + 1) & xRow, True, True, 10, True, AssetsFullMarkPerOne, True, rgbColor)
                                    End If
                                    ' The grade lookup runs only when an Overall Grade column
                                    ' exists.
                                    If totalTerm1PB_Col <> 0 Then
                                        dtGrade = getGrade()
                                        If dtGrade.Rows.Count > 0 Then
                                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                        Else
                                            minPer = 0
                                        End If
                                        drGrade = dtGrade.Select("MinPercentage=" & minPer)
                                        If drGrade.Length > 0 Then
                                            drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & drGrade(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                                            If drStudentMarkDetailsPromotion.Length > 0 Then
                                                If totalTerm1PB_Col <> 0 Then
                                                    setCellValues(shXL, getExcelColumnChar(totalTerm1PB_Col) & xRow, getExcelColumnChar(totalTerm1PB_Col) & xRow, True, True, 10, True, drGrade(0)("GradeName"), True, rgbColor)
                                                End If
                                            Else
                                                If totalTerm1PB_Col <> 0 Then
                                                    setCellValues(shXL, getExcelColumnChar(totalTerm1PB_Col) & xRow, getExcelColumnChar(totalTerm1PB_Col) & xRow, True, True, 10, True, getGrade(AssetsFullMarkPerOne), True, rgbColor)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Without chkShowPromotionGrade the overall mark and percentage use
                            ' the non-promotion widths, two and three columns, whichever layout
                            ' radio is selected.
                            If termTotalTerm1TB_Col <> 0 Then
                                setCellValues(shXL, getExcelColumnChar(termTotalTerm1TB_Col) & xRow, getExcelColumnChar(termTotalTerm1TB_Col + 1) & xRow, True, True, 10, True, AssetsFullMark, True, rgbColor)
                            End If
                            If chkShowMarkOnly.Checked = True Then
                                If percTeTerm1PB_Col <> 0 Then
                                    setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col + 2) & xRow, True, True, 10, True, AssetsFullMarkPerOne, True, rgbColor)
                                End If

                            Else
                                If percTeTerm1PB_Col <> 0 Then
                                    setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col + 1) & xRow, True, True, 10, True, AssetsFullMarkPerOne, True, rgbColor)
                                End If
                                If totalTerm1PB_Col <> 0 Then
                                    ' term1grandgrade_CourseConfirm is assigned only on this path
                                    ' and in the grade-only path further down. With
                                    ' chkShowPromotionGrade checked it is not assigned in this
                                    ' method.
                                    term1grandgrade_CourseConfirm = getGrade(AssetsFullMarkPerOne)
                                    setCellValues(shXL, getExcelColumnChar(totalTerm1PB_Col) & xRow, getExcelColumnChar(totalTerm1PB_Col) & xRow, True, True, 10, True, term1grandgrade_CourseConfirm, True, rgbColor)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Without promotional subjects all overall figures are zeroed, no overall
                    ' cells are written, and the Max. Marks row shows 0 in the overall column.
                    AssetsFullMarkPer = 0
                    AssetsFullMark = 0
                    AssetsFullMarkPerOne = 0
                    grandTermPer = AssetsFullMarkPerOne
                End If

                ' The Max. Marks row sits directly below the totals row and shows the maxima that
                ' the totals were divided by.
                xRow += 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' This fill ends at the fixed column P, while the other row ranges end at
                ' innerBorderEnd.
                shXL.Range("C" & xRow, "P" & xRow).Interior.Color = RGB(255, 255, 255)

                ' This row's cells are written with False as the ninth argument, where the other
                ' rows pass True.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, True, "Max. Marks", False, rgbColor)
                If rdbPromotionGrade.Checked = True Then
                    If totalTerm1Col <> 0 Then
                        ' Example: 120 under the internal Total column. The internal % cells
                        ' beside it are blanked.
                        setCellValues(shXL, getExcelColumnChar(totalTerm1Col) & xRow, getExcelColumnChar(totalTerm1Col) & xRow, False, False, 10, True, AssetsInternalMaxMark, False, rgbColor)
                        ' The percentage cells beside each maximum are cleared. percTerm1Col is
                        ' used whenever totalTerm1Col is set.
                        setCellValues(shXL, getExcelColumnChar(percTerm1Col) & xRow, getExcelColumnChar(percTerm1Col + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                    End If

                    ' The terminal maximum goes under the last exam's column, and the two cells
                    ' from perTerm1PB_Col onwards are cleared.
                    If totalTerm1TB_Col <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(totalTerm1TB_Col) & xRow, getExcelColumnChar(totalTerm1TB_Col) & xRow, False, False, 10, True, AssetsTerminalMaxMark, False, rgbColor)
                        setCellValues(shXL, getExcelColumnChar(perTerm1PB_Col) & xRow, getExcelColumnChar(perTerm1PB_Col + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                    End If

                    ' The overall maximum, for example 600, goes under the Overall heading, and
                    ' the overall % cells are cleared.
                    If termTotalTerm1TB_Col <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(termTotalTerm1TB_Col) & xRow, getExcelColumnChar(termTotalTerm1TB_Col) & xRow, False, False, 10, True, AssetsFullMarkPer, False, rgbColor)
                        setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                    End If
                Else
                    ' In the non-promotion layout each maximum spans two columns, under the
                    ' two-column totals.
                    If totalTerm1Col <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(totalTerm1Col) & xRow, getExcelColumnChar(totalTerm1Col + 1) & xRow, True, False, 10, True, AssetsInternalMaxMark, False, rgbColor)
                    End If
                    If totalTerm1TB_Col <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(totalTerm1TB_Col) & xRow, getExcelColumnChar(totalTerm1TB_Col + 1) & xRow, True, False, 10, True, AssetsTerminalMaxMark, False, rgbColor)
                    End If
                    ' The % clearing matches the overall % width: three columns with
                    ' chkShowMarkOnly, otherwise two.
                    If (termTotalTerm1TB_Col) <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(termTotalTerm1TB_Col) & xRow, getExcelColumnChar(termTotalTerm1TB_Col + 1) & xRow, True, False, 10, True, AssetsFullMarkPer, False, rgbColor)
                        If chkShowMarkOnly.Checked = True Then
                            setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col + 2) & xRow, True, False, 10, True, "", False, rgbColor)
                        Else
                            setCellValues(shXL, getExcelColumnChar(percTeTerm1PB_Col) & xRow, getExcelColumnChar(percTeTerm1PB_Col + 1) & xRow, True, False, 10, True, "", False, rgbColor)
                        End If
                    End If
                End If

            End If

        Else
            ' In grade-only mode the same sums and grades are computed as above, but nothing is
            ' written to the sheet.
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                TempInternalTotalfrmTerment1 = internalTotalTerm1
            Else
                TempInternalTotalfrmTerment1 = internalTotalTerm2
            End If
            ' Same maximum as above: the subject count times the term's internal maximum per
            ' subject.
            AssetsInternalMaxMark = promotionalSubjectCount * TempInternalTotalfrmTerment1
            If AssetsInternalMaxMark <> 0 Then
                TotalMaxPerformPromotion = (AssetsFullInternalMark / AssetsInternalMaxMark) * 100
                TotalMaxPerformPromotion = ourRound(TotalMaxPerformPromotion)


                dtGrade = getGrade()
                If dtGrade.Rows.Count > 0 Then
                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                Else
                    minPer = 0
                End If
                drGrade = dtGrade.Select("MinPercentage=" & minPer)
                If drGrade.Length > 0 Then
                    drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND InternalGradeId=" & drGrade(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                    If drStudentMarkDetailsPromotion.Length > 0 Then
                        Dim dtTemp = drStudentMarkDetailsPromotion.CopyToDataTable()
                        TotalFinalGradeCode = drGrade(0)("GradeName")
                    Else
                        TotalFinalGradeCode = getGrade(TotalMaxPerformPromotion)
                    End If
                End If

            End If
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                TempTerminalTotalfrmTerment1 = terminalTotalTerm1
            Else
                TempTerminalTotalfrmTerment1 = terminalTotalTerm2
            End If
            ' The terminal maximum is computed in the same way, for the terminal grade.
            AssetsTerminalMaxMark = promotionalSubjectCount * TempTerminalTotalfrmTerment1
            If AssetsTerminalMaxMark <> 0 Then
                TotalMaxPerformance = (AssetsFullTerminalMark / AssetsTerminalMaxMark) * 100
                TotalMaxPerformance = ourRound(TotalMaxPerformance)
                dtGrade = getGrade()
                If dtGrade.Rows.Count > 0 Then
                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                Else
                    minPer = 0
                End If
                drGrade = dtGrade.Select("MinPercentage=" & minPer)
                If drGrade.Length > 0 Then
                    drStudentMarkDetailsPromotion = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TerminalGradeId=" & drGrade(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                    If drStudentMarkDetailsPromotion.Length > 0 Then
                        Dim dtTemp = drStudentMarkDetailsPromotion.CopyToDataTable()
                        TotalFinalTermGradeCodeTotal = drGrade(0)("GradeName")
                    Else
                        TotalFinalTermGradeCodeTotal = getGrade(TotalMaxPerformance)
                    End If
                End If

            End If
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                termTotal = term1Total
            Else
                termTotal = term2Total
            End If
            ' grandTermPer is set here even though no totals row is shown in grade-only mode.
            If promotionalSubjectCount <> 0 Then
                AssetsFullMarkPer = promotionalSubjectCount * termTotal

                If AssetsFullMarkPer <> 0 Then
                    AssetsFullMark = AssetsFullInternalMark + AssetsFullTerminalMark
                    AssetsFullMarkPerOne = (AssetsFullMark / AssetsFullMarkPer) * 100
                    AssetsFullMarkPerOne = ourRound(AssetsFullMarkPerOne)
                    grandTermPer = AssetsFullMarkPerOne
                    ' In grade-only mode the overall grade comes straight from the rounded
                    ' percentage, with no bottom-grade check.
                    term1grandgrade_CourseConfirm = getGrade(AssetsFullMarkPerOne)
                End If
            Else
                AssetsFullMarkPer = 0
                AssetsFullMark = 0
                AssetsFullMarkPerOne = 0
                grandTermPer = AssetsFullMarkPerOne
                ' With no promotional subjects the grade is taken for a percentage of 0.
                term1grandgrade_CourseConfirm = getGrade(AssetsFullMarkPerOne)
            End If

        End If
        'Rank
        If chkShowRank.Checked = True Or chkShowPercentileRank.Checked = True Then
            ' The rank row is added when either checkbox is checked. The outer test guarantees
            ' that at least one of the two is on.
            xRow += 1
            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
                rgbColor = "224,228,170"
            Else
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
                rgbColor = "255,255,255"
            End If

            ' Text format keeps the rank line as written instead of letting Excel interpret it.
            shXL.Range("E" & xRow, innerBorderEnd & xRow).Cells.NumberFormat = "@"

            ' This colour is for the empty C:D label of the rank row.
            If chkShowFillColor.Checked = True Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If
            ' C:D stay empty on the rank row, and the rank text goes into E to innerBorderEnd.
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "", False, rgbColor)
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                ' Rank rows come from the table of the selected term and are matched by
                ' AdmissionNo. No match gives a blank row.
                drrankTerm1 = dtRankTerm1.Select("AdmissionNo = " & admNo)
                ' Without a rank row for the student, an empty merged cell is written so the row
                ' still exists.
                If drrankTerm1.Length > 0 Then

                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    'Course   Wise Rank
                    If rdbCourseWiseRank.Checked = True Then
                        ' Course-wise rank reads CourseRank and CoursePercRank, and division-wise
                        ' rank reads DivisionRank and DivisionPercRank. A null rank leaves the
                        ' cell blank.
                        If Not IsDBNull(drrankTerm1(0)("CourseRank")) Then
                            ' The three Ifs cover the three combinations of the two checkboxes, so
                            ' exactly one text is written.
                            If chkShowRank.Checked = True And chkShowPercentileRank.Checked = True Then
                                ' Example: CourseRank 3, studentCountTerm1 40 and CoursePercRank
                                ' 92 give "Rank : 3/40, Percentile Rank : 92".
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Rank : " & drrankTerm1(0)("CourseRank") & "/" & studentCountTerm1 & ", Percentile Rank : " & drrankTerm1(0)("CoursePercRank"), True, rgbColor)
                            End If

                            If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Rank : " & drrankTerm1(0)("CourseRank") & "/" & studentCountTerm1, True, rgbColor)

                            End If

                            If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, " Percentile Rank:  " & drrankTerm1(0)("CoursePercRank"), True, rgbColor)

                            End If
                        Else
                            setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor)
                        End If
                    Else
                        ' Division-wise rank reads DivisionRank. Its denominator is still
                        ' studentCountTerm1.
                        If Not IsDBNull(drrankTerm1(0)("DivisionRank")) Then
                            If chkShowRank.Checked = True And chkShowPercentileRank.Checked = True Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Rank : " & drrankTerm1(0)("DivisionRank") & "/" & studentCountTerm1 & ", Percentile Rank : " & drrankTerm1(0)("DivisionPercRank"), True, rgbColor)
                            End If

                            If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Rank : " & drrankTerm1(0)("DivisionRank") & "/" & studentCountTerm1, True, rgbColor)

                            End If
                            If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Percentile Rank : " & drrankTerm1(0)("DivisionPercRank"), True, rgbColor)
                            End If
                        Else
                            setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor)
                        End If

                    End If
                Else
                    setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor)
                End If

            Else
                ' Any term other than term 1 reads dtRankTerm2 and studentCountTerm2.
                drrankTerm2 = dtRankTerm2.Select("AdmissionNo = " & admNo)
                If drrankTerm2.Length > 0 Then
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If rdbCourseWiseRank.Checked = True Then
                        If Not IsDBNull(drrankTerm2(0)("CourseRank")) Then
                            If chkShowRank.Checked = True And chkShowPercentileRank.Checked = True Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Rank : " & drrankTerm2(0)("CourseRank") & "/" & studentCountTerm2 & ", Percentile Rank : " & drrankTerm2(0)("CoursePercRank"), True, rgbColor)
                            End If

                            If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Rank : " & drrankTerm2(0)("CourseRank") & "/" & studentCountTerm2, True, rgbColor)

                            End If

                            If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, " Percentile Rank : " & drrankTerm2(0)("CoursePercRank"), True, rgbColor)

                            End If
                        Else
                            setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor)
                        End If
                    Else
                        If Not IsDBNull(drrankTerm2(0)("DivisionRank")) Then
                            If chkShowRank.Checked = True And chkShowPercentileRank.Checked = True Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Rank : " & drrankTerm2(0)("DivisionRank") & "/" & studentCountTerm2 & ", Percentile Rank : " & drrankTerm2(0)("DivisionPercRank"), True, rgbColor)
                            End If

                            If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Rank : " & drrankTerm2(0)("DivisionRank") & "/" & studentCountTerm2, True, rgbColor)

                            End If
                            If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 11, True, "Percentile Rank : " & drrankTerm2(0)("DivisionPercRank"), True, rgbColor)
                            End If
                        Else
                            setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor)
                        End If

                    End If
                Else
                    setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor)
                End If
            End If
        End If

        'Attendance
        If dtAttendance.Rows.Count > 0 Then
            ' The attendance row is added whenever the attendance table has any rows. A student
            ' without an entry for the term gets a blank cell.
            xRow += 1
            ' The attendance band is painted before the text is written into it.
            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
            Else
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
            End If
            ' Text format keeps the "x/y" attendance text from being interpreted by Excel.
            shXL.Range("E" & xRow, innerBorderEnd & xRow).Cells.NumberFormat = "@"
            If chkShowFillColor.Checked = True Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If
            ' C:D stay empty on the attendance row.
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "", False, rgbColor)
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                ' The filter uses gcnstTerm1Id directly. This branch runs only when the selected
                ' term equals it.
                drAttendance = dtAttendance.Select("AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                If drAttendance.Length > 0 Then
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Shows NoofDays/MaxDays followed by AttPercentage in brackets, each passed
                    ' through getTwoDecimals.
                    setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Attendance : " & getTwoDecimals(drAttendance(0)("NoofDays")) & "/" & getTwoDecimals(drAttendance(0)("MaxDays")) & "  (" & getTwoDecimals(drAttendance(0)("AttPercentage")) & "%)", False, rgbColor)
                Else
                    setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor)
                End If
            Else
                ' Any other selected term reads the rows stored under gcnstTerm2Id.
                drAttendance = dtAttendance.Select("AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                ' This colour is chosen before checking for a row, so an empty attendance cell for
                ' term 2 also gets it.
                If chkShowFillColor.Checked = True Then
                    rgbColor = "254,229,160"
                Else
                    rgbColor = "255,255,255"
                End If
                If drAttendance.Length > 0 Then
                    setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "Attendance : " & getTwoDecimals(drAttendance(0)("NoofDays")) & "/" & getTwoDecimals(drAttendance(0)("MaxDays")) & "  (" & getTwoDecimals(drAttendance(0)("AttPercentage")) & "%)", False, rgbColor)
                Else
                    setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, True, 10, False, "", True, rgbColor)
                End If

            End If


        End If
        'Additional Subject
        If dtSubjectAdditional.Rows.Count > 0 Then
            ' Additional subjects need both subjects and assessments; otherwise no row is added.
            If dtAssessmentsAdditional.Rows.Count > 0 Then
                ' The additional-subjects heading row follows attendance, or the totals if there
                ' is no attendance.
                xRow += 1

                ' The range here starts at D, not C. It is lavender when fill is off and white
                ' when fill is on.
                If chkShowFillColor.Checked = False Then
                    rgbColor = "228,223,236"
                    shXL.Range("D" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(228, 223, 236)
                Else
                    rgbColor = "255,255,255"
                    shXL.Range("D" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
                End If

                ' rgbColor is replaced before use, so the Addl.Subjects label takes this colour
                ' whatever chkShowFillColor says.
                rgbColor = "177,160,199"
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Addl.Subjects", True, rgbColor)

                If chkShowFillColor.Checked = True Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If
                ' E to innerBorderEnd is first written as one blank cell. The assessment headings
                ' below are then written into those same cells.
                setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, False, True, 10, False, "", True, rgbColor)
                ' assessID holds the previous AssessmentId, used to skip repeated rows.
                Dim assessID = ""
                If chkShowFillColor.Checked = True Then
                    shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
                Else
                    shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
                End If

                ' pcc is the column pointer for this section. It is separate from pc and restarts
                ' at 5.
                Dim pcc As Integer

                ' Only assessments of the selected term are used. Repeated AssessmentIds are
                ' skipped by comparing with the previous row only, so rows of one assessment must
                ' be adjacent in the table's order. Each distinct assessment gets a two-column
                ' heading.
                drAssessmentsAdditional = dtAssessmentsAdditional.Select("TermId=" & cboTerm.SelectedValue)
                ' With no assessments for the term, the heading row has no assessment headings and
                ' the subject rows get no cells.
                If drAssessmentsAdditional.Length > 0 Then
                    pcc = 5
                    ' Seeding with the first id lets the loop treat the first row as a new heading
                    ' without comparing it.
                    assessID = drAssessmentsAdditional(0)("AssessmentId")
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If

                    ' Example: AssessmentIds 4, 4, 7 in order give headings at E:F and G:H, with
                    ' pcc ending at 9.
                    For pcolrow = 0 To drAssessmentsAdditional.Length - 1
                        If pcolrow <> 0 Then
                            If assessID <> drAssessmentsAdditional(pcolrow)("AssessmentId") Then
                                assessID = drAssessmentsAdditional(pcolrow)("AssessmentId")

                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, drAssessmentsAdditional(pcolrow)("AssessmentShort"), True, rgbColor)
                                pcc += 2
                            End If
                        Else

                            setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, drAssessmentsAdditional(pcolrow)("AssessmentShort"), True, rgbColor)
                            pcc += 2
                        End If

                    Next
                    ' The rest of the row up to innerBorderEnd is merged into one blank cell.
                    setCellValues(shXL, getExcelColumnChar(pcc) & xRow, innerBorderEnd & xRow, True, False, 10, True, "", True, rgbColor)

                End If



                ' SubId plays the same role for the subject rows that assessID played for the
                ' heading row.
                Dim SubId = ""
                ' The first subject row is the row below the heading.
                Dim firstrowinst As Integer = xRow + 1
                Dim lastrowinst As Integer = dtSubjectAdditional.Rows.Count + firstrowinst
                ' Text format is set before writing, so values such as "4/5" stay text instead of
                ' being turned into dates by Excel. The range runs one row past the last subject:
                ' with 3 subjects and xRow at 40 it covers rows 41 to 44.
                shXL.Range("E" & firstrowinst, innerBorderEnd & lastrowinst).Cells.NumberFormat = "@"
                ' Each additional subject gets a row, written with the same column steps as the
                ' heading above.
                For zadd = 0 To dtSubjectAdditional.Rows.Count - 1
                    xRow += 1
                    ' Option details give the student's own name for the subject when present.
                    drStudentOptionDetails = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(zadd)("CourseSubjectId") & " And AdmissionNo=" & admNo)
                    ' pcc restarts at E for each subject row.
                    pcc = 5
                    ' With fill on, this band colour is replaced a few lines below by the later
                    ' fill of the same range.
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                        shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(226, 239, 218)
                    End If
                    ' The subject name goes into C:D, preferring the option details name.
                    If drStudentOptionDetails.Length > 0 Then
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, drStudentOptionDetails(0)("SubjectName"), False, rgbColor)
                    Else
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtSubjectAdditional.Rows(zadd)("SubjectName"), False, rgbColor)
                    End If
                    ' This fill is applied last, so it is the colour that stays on the band.
                    If chkShowFillColor.Checked = True Then

                        shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
                    End If


                    ' Same adjacency-based skipping as the heading row above, so each subject's
                    ' mark lands under its heading.
                    If drAssessmentsAdditional.Length > 0 Then
                        ' pcc is reset again right before the cells, matching the heading's start.
                        pcc = 5
                        ' Seeding SubId with the first id means the first row is handled by the
                        ' Else branch without a comparison.
                        SubId = drAssessmentsAdditional(0)("AssessmentId")

                        For pcolrow = 0 To drAssessmentsAdditional.Length - 1
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' Repeated ids are skipped without writing, so pcc advances once per
                            ' distinct assessment.
                            If pcolrow <> 0 Then
                                If SubId <> drAssessmentsAdditional(pcolrow)("AssessmentId") Then
                                    SubId = drAssessmentsAdditional(pcolrow)("AssessmentId")
                                    ' Additional-subject marks are the rows with
                                    ' ConsiderPromotion='N', matched by CourseSubjectId rather
                                    ' than SubjectId.
                                    drStudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & SubId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(zadd)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & cboTerm.SelectedValue)
                                    ' No mark row gives a two-column blank, which keeps later
                                    ' assessments under their headings.
                                    If drStudentMarkDetails.Length > 0 Then
                                        If IsDBNull(drStudentMarkDetails(0)("Attendance")) Then
                                            ' A null Mark without Attendance shows blank.
                                            If IsDBNull(drStudentMarkDetails(0)("Mark")) Then
                                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                            Else
                                                If chkGradeOnly.Checked = True Then
                                                    ' The grade is looked up for Mark / MaxMark * 100;
                                                    ' for Mark 45 and MaxMark 50 that is 90. The other
                                                    ' two forms show "45/50" or "45/50 (grade)".
                                                    setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, getGrade(CDbl(drStudentMarkDetails(0)("Mark")) / ourRound(drStudentMarkDetails(0)("MaxMark")) * 100), True, rgbColor)
                                                ElseIf chkShowMarkOnly.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, CDbl(drStudentMarkDetails(0)("Mark")) & "/" & ourRound(drStudentMarkDetails(0)("MaxMark")), True, rgbColor)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, CDbl(drStudentMarkDetails(0)("Mark")) & "/" & ourRound(drStudentMarkDetails(0)("MaxMark")) & " (" & getGrade(CDbl(drStudentMarkDetails(0)("Mark")) / ourRound(drStudentMarkDetails(0)("MaxMark")) * 100) & ")", True, rgbColor)

                                                End If
                                            End If

                                        Else
                                            ' Attendance "A" shows abValue whatever the display
                                            ' mode.
                                            If drStudentMarkDetails(0)("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                            Else
                                                If chkGradeOnly.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, getGrade(CDbl(drStudentMarkDetails(0)("Mark")) / ourRound(drStudentMarkDetails(0)("MaxMark")) * 100), True, rgbColor)
                                                ElseIf chkShowMarkOnly.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, CDbl(drStudentMarkDetails(0)("Mark")) & "/" & ourRound(drStudentMarkDetails(0)("MaxMark")), True, rgbColor)
                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, CDbl(drStudentMarkDetails(0)("Mark")) & "/" & ourRound(drStudentMarkDetails(0)("MaxMark")) & " (" & getGrade(CDbl(drStudentMarkDetails(0)("Mark")) / ourRound(drStudentMarkDetails(0)("MaxMark")) * 100) & ")", True, rgbColor)

                                                End If
                                            End If
                                        End If
                                    Else
                                        ' The blank keeps the two-column step for this assessment.
                                        setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, "", True, rgbColor)

                                    End If

                                    ' Advances by two after each distinct assessment, like the
                                    ' heading row.
                                    pcc += 2
                                End If
                            Else
                                ' For the first assessment SubId already holds its id from above,
                                ' so no comparison is made.
                                drStudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & SubId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(zadd)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & "  And TermId=" & cboTerm.SelectedValue)
                                ' The lookup for the first assessment uses the same filter as for
                                ' later ones.
                                If drStudentMarkDetails.Length > 0 Then
                                    If IsDBNull(drStudentMarkDetails(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarkDetails(0)("Mark")) Then
                                            setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                        Else
                                            If chkGradeOnly.Checked = True Then
                                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, getGrade(CDbl(drStudentMarkDetails(0)("Mark")) / ourRound(drStudentMarkDetails(0)("MaxMark")) * 100), True, rgbColor)
                                            ElseIf chkShowMarkOnly.Checked = True Then
                                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, CDbl(drStudentMarkDetails(0)("Mark")) & "/" & ourRound(drStudentMarkDetails(0)("MaxMark")), True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, CDbl(drStudentMarkDetails(0)("Mark")) & "/" & ourRound(drStudentMarkDetails(0)("MaxMark")) & " (" & getGrade(CDbl(drStudentMarkDetails(0)("Mark")) / ourRound(drStudentMarkDetails(0)("MaxMark")) * 100) & ")", True, rgbColor)

                                            End If
                                        End If

                                    Else
                                        If drStudentMarkDetails(0)("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, abValue, True, rgbColor)
                                        Else
                                            If chkGradeOnly.Checked = True Then
                                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, getGrade(CDbl(drStudentMarkDetails(0)("Mark")) / ourRound(drStudentMarkDetails(0)("MaxMark")) * 100), True, rgbColor)
                                            ElseIf chkShowMarkOnly.Checked = True Then
                                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, CDbl(drStudentMarkDetails(0)("Mark")) & "/" & ourRound(drStudentMarkDetails(0)("MaxMark")), True, rgbColor)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, CDbl(drStudentMarkDetails(0)("Mark")) & "/" & ourRound(drStudentMarkDetails(0)("MaxMark")) & " (" & getGrade(CDbl(drStudentMarkDetails(0)("Mark")) / ourRound(drStudentMarkDetails(0)("MaxMark")) * 100) & ")", True, rgbColor)

                                            End If
                                        End If
                                    End If
                                Else
                                    setCellValues(shXL, getExcelColumnChar(pcc) & xRow, getExcelColumnChar(pcc + 1) & xRow, True, False, 10, True, "", True, rgbColor)
                                End If
                                ' The first assessment advances by two columns, like later ones.
                                pcc += 2
                            End If


                        Next
                        ' After the last assessment, the rest of the subject row up to
                        ' innerBorderEnd becomes one blank cell.
                        setCellValues(shXL, getExcelColumnChar(pcc) & xRow, innerBorderEnd & xRow, True, False, 10, True, "", True, rgbColor)
                    End If
                Next
            End If
        End If
        'END Additional Subject
        Dim drwend As Integer = xRow

        ' The progress bar reaches 60 after additional subjects, before borders and footer.
        pgbTermRC.Value = 60
        lblProgressPercentage.Text = "60 % of " & name
        ' Grey is the colour passed with the border call.
        rgbColor = "166,166,166"

        ' Border extent depends on the same seven/five assessment counts as the layout: 12 for
        ' seven, 10 for five and 17 otherwise are passed with rowStart and drwend. drwend is taken
        ' before the footer, so the footer rows are outside the bordered range.
        If dtAssessments.Rows.Count = 7 Then
            ' Seven assessments give 12, the last column of the compact overall grade when three
            ' internals and four exams are laid out from E.
            xlDrawLines(shXL, rowStart, drwend, 3, 12, 1, True, True, True, True, True, True, True, 2, rgbColor)
        ElseIf dtAssessments.Rows.Count = 5 Then
            xlDrawLines(shXL, rowStart, drwend, 3, 10, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            xlDrawLines(shXL, rowStart, drwend, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If

        ' The footer starts on the row after the last bordered row.
        xRow += 1


        ' The footer fill follows chkShowFillColor. An empty colour is passed when fill is off.
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            rgbColor = "252,213,180"
        End If
        ' The footer is merged over C to innerBorderEnd and three rows. xRow is left on the first
        ' of those rows.
        setCellValues(shXL, "C" & xRow, innerBorderEnd & (xRow + 2), True, False, 10, True, internalFullName, False, rgbColor)



        ' Lets the form repaint the progress bar and label while the export runs on the UI thread.
        System.Windows.Forms.Application.DoEvents()


    End Sub

#End Region

End Class
