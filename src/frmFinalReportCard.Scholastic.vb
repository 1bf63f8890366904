Imports eSSOnline
Imports eSSOnline.Common
Imports eSSOnline.Configuration
Imports eSSOnline.DBOperations
Imports eSSOnline.Reports
Imports Microsoft.Office.Interop
Imports Microsoft.Reporting.WinForms
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Security.Cryptography

Partial Public Class frmFinalReportCard
    Inherits Form

    ''' <summary>
    ''' Writes the Part 1 (scholastic) block of the report card for one student, starting at the
    ''' shared row cursor xRow and leaving xRow on the last row written. Besides filling cells, it
    ''' sets grandTerm1Per, grandTerm2Per, term1GrandGrade and term2GrandGrade and adds one row per
    ''' subject to dtGraphTerm1 and dtGraphTerm2. Code that runs after it depends on those values,
    ''' so they must be set before the later parts of the card are built.
    ''' </summary>
    Private Sub term1_term2_Scholastic(ByVal shXL As Excel.Worksheet, ByVal name As String,
                                       ByVal admNo As String, ByVal innerBorderEnd As String)

        ' The bar and label are set to fixed values rather than incremented, so each call for a
        ' new student starts its progress again at 20 percent. The label text is built from name,
        ' the student name passed in.
        pgbTermRC.Value = 20
        lblProgressPercentage.Text = "20 % of " & name
        ' Each DataRow array below holds the result of a DataTable.Select on one of the form's
        ' tables. Most are reassigned many times as the method moves from headers to subject rows,
        ' totals, rank, attendance and additional subjects, so a value read from one reflects only
        ' the last filter applied to it. DataTable.Select returns an empty array, not Nothing,
        ' when no row matches.
        Dim drTerm1MarkList(), drTerm2MarkList(), drTerm1StudentMarkList(), drTerm1StudentMarkDetails(),
            drTerm2StudentMarkList(), drTerm2StudentMarkDetails(), drGraphValuesTerm1(), drGraphValuesTerm2(),
            drTerm1Attendance(),
            drTerm2Attendance(), drInitial() As DataRow
        ' totalMark adds Val(Mark) for each assessment whose Attendance is neither DBNull nor "A"
        ' and whose AssessmentType is "E", across both terms and every subject. It is local to
        ' this call and starts at zero for each student.
        Dim totalMark As Decimal = 0
        ' These two sums take Val(TermMark) from the first promotional row of each subject, one
        ' addition per subject per term, and become the numerators of the grand term percentages.
        ' A subject with no promotional row adds nothing, yet the divisor still counts
        ' promotionalSubjectCount subjects, so a missing row lowers the percentage.
        Dim totalTermMarkTerm1 As Decimal = 0
        Dim totalTermMarkTerm2 As Decimal = 0
        Dim totalPer As Decimal = 0
        ' totPromotionSubjMarks has no initializer, but each comparison of it follows an
        ' assignment in the same branch. It acts only as a gate and is built from hfTotal for term
        ' 1 and annualTotal for term 2, not from the term totals used as divisors.
        Dim totPromotionSubjMarks As Decimal
        Dim totPromotionSubjTerm1Marks As Decimal = 0
        Dim totPromotionSubjTerm2Marks As Decimal = 0
        Dim drRankTerm1(), drRankTerm2() As DataRow
        ' These four numbers record the 1-based columns where each term's Total and grade headers
        ' were written. Each stays at 0 when its header is not written: totTerm1StartCol in
        ' grade-only mode, grTerm1StartCol in mark-only mode, and all four for a term that has no
        ' assessments.
        Dim totTerm1StartCol As Integer = 0
        Dim grTerm1StartCol As Integer = 0
        Dim totTerm2StartCol As Integer = 0
        Dim grTerm2StartCol As Integer = 0
        ' x indexes the header loops first and then the subject loop, so the loops nested inside
        ' the subject loop use i and j instead.
        Dim x As Integer = 0
        ' markStr holds a grade name looked up from dtGrade. perStr and term2Mark carry each
        ' subject's rounded term-1 and term-2 percentage from the mark lookups down to the chart
        ' rows at the end of the subject iteration. When a term has no assessments its block never
        ' runs, so the value stays at its initial empty string for every subject.
        Dim markStr As String = ""
        Dim perStr As String = ""
        Dim term2Mark As String = ""
        ' term1StartCol is the last Term-1 column letter, term2StartCol the first Term-2 letter
        ' and term2ColSpan the last Term-2 letter. Most fill, merge and text-format ranges in this
        ' method are built from these three letters together with the fixed columns C, D and E.
        Dim term1StartCol As String
        Dim term2StartCol As String
        Dim term2ColSpan As String
        Dim firstStartRow As Integer

        ' newTabulation picks one of two fixed grids. The new layout puts Term-1 in E:K (columns 5
        ' to 11) and Term-2 in L:R (12 to 18), seven columns each. The old layout puts Term-1 in
        ' E:J (5 to 10) and Term-2 in K:P (11 to 16), six columns each. term2StartColCount and the
        ' border end column must agree with the letters chosen here.
        If newTabulation = True Then
            term1StartCol = "K"
            term2StartCol = "L"
            term2ColSpan = "R"
        Else
            term1StartCol = "J"
            term2StartCol = "K"
            term2ColSpan = "P"
        End If

        ' This thin spacer row separates the block from whatever was written above it.
        shXL.Rows(xRow).RowHeight = 2.25
        ' After this step xRow is the band row that carries the "Part 1-Scholastic" label and the
        ' two term captions. xRow is a form field, so each increment made here persists after the
        ' method returns.
        xRow += 1
        ' rgbColor is a form-level string of comma-separated RGB components that is handed to
        ' setCellValues. Interior.Color, in contrast, takes the numeric colour produced by RGB().
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            shXL.Range("C" & xRow, term2ColSpan & xRow).Interior.Color = RGB(228, 223, 236)
            rgbColor = "228, 223, 236"
        End If
        ' firstStartRow is the top of the grid that gets borders at the end of the method.
        firstStartRow = xRow
        ' Column 3 is C. It gets its own fill here, while the label goes into D.
        shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        ' This color is assigned regardless of chkShowFillColor, so the "Part 1-Scholastic" label
        ' cell always gets it.
        rgbColor = "177,160,199"
        setCellValues(shXL, "D" & xRow, "D" & xRow, True, True, 10, False, "Part 1-Scholastic", False, rgbColor, False)
        If chkShowFillColor.Checked = True Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255, 255, 255"
        End If
        ' The Term-1 caption covers E to term1StartCol, and the Term-2 caption covers
        ' term2StartCol to term2ColSpan, so each caption spans exactly its term's block. With
        ' newTabulation set, these are E:K and L:R.
        setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, False, 11, True, "Term-1", False, rgbColor, False)
        If chkShowFillColor.Checked = True Then
            rgbColor = "253,203,61"
        Else
            rgbColor = "255, 255, 255"
        End If
        setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, False, 11, True, "Term-2", False, rgbColor, False)

        ' This is the column-header row. It holds "Subject" over C:D, one header per assessment,
        ' and the Total and grade headers of each term.
        xRow += 1
        ' Header texts contain vbNewLine (name, then max mark). The 38-point row height leaves
        ' room for two lines.
        shXL.Range("E" & xRow, "E" & xRow).Cells.WrapText = True
        If chkShowFillColor.Checked = True Then
            rgbColor = "231,227,249"
        Else
            rgbColor = "255, 255, 255"
        End If
        shXL.Rows(xRow).RowHeight = 38
        setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "Subject", False, rgbColor, False)
        ' These counters are 1-based column numbers that getExcelColumnChar turns into letters
        ' when each address is built. term1StartColCount is the running write column for both
        ' terms. term2StartColCount is a fixed start that the term-2 loops reset to.
        Dim term1StartColCount As Integer
        Dim term2StartColCount As Integer

        ' Term-1 assessment columns always start at column 5, which is E, next to the subject name
        ' merged over C:D.
        term1StartColCount = 5
        ' 11 is the number of column K and 12 is the number of column L, so this mirrors the
        ' earlier choice of term2StartCol.
        If newTabulation = False Then
            term2StartColCount = 11
        Else
            term2StartColCount = 12
        End If
        ' The header row gets each term's background across its whole block. Columns left without
        ' a header after the last assessment therefore still carry the term colour.
        If chkShowFillColor.Checked = True Then
            shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(224, 228, 170)
            shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(254, 229, 160)
        Else
            shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(255, 255, 255)
            shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(255, 255, 255)
        End If

        ' Builds the header row for each term's columns. There is one column per assessment, then
        ' one of three layouts. Grade-only adds one "Grade" cell spanning two columns. Mark-only
        ' adds one "Total" cell spanning two columns. Otherwise a "Total" column and a "Gr."
        ' column follow. totTerm1StartCol and grTerm1StartCol record where these land, and the
        ' subject rows write to those same columns.
        If dtAssessments.Rows.Count > 0 Then
            ' gcnstTerm1Id is joined into the filter without quotes, so TermId is compared as a
            ' number. The order of the returned rows fixes the column order of the headers. The
            ' subject loop walks this same array, which keeps each mark cell in the same column as
            ' its header.
            drTerm1MarkList = dtAssessments.Select("TermId=" & gcnstTerm1Id)
            If drTerm1MarkList.Length > 0 Then
                If chkShowFillColor.Checked = True Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If
                ' Worked example of grade-only: with 3 term-1 assessments, the short names go to
                ' E, F and G, and "Grade" merges H:I. grTerm1StartCol becomes 8 (H), and the
                ' counter ends at 10. This layout shows only AssessmentShort, with no max mark
                ' line.
                If chkGradeOnly.Checked = True Then
                    For x = 0 To drTerm1MarkList.Length - 1
                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, True, 10, True, drTerm1MarkList(x).Item("AssessmentShort"), True, rgbColor, False)
                        If drTerm1MarkList(x).Item("AssessmentType") = "E" Then
                        End If
                        term1StartColCount = term1StartColCount + 1
                    Next
                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, True, 10, True, "Grade", True, rgbColor, False)
                    grTerm1StartCol = term1StartColCount
                    term1StartColCount = term1StartColCount + 2
                Else
                    ' Example of the mark and grade layout: 3 term-1 assessments fill E, F and G,
                    ' Total goes in H and Gr. in I. The assessments must fit before term2StartCol,
                    ' or term-2 cells will overwrite them.
                    For x = 0 To drTerm1MarkList.Length - 1
                        ' In the mark layouts, each header shows AssessmentShort, a line break,
                        ' and then MaxMark in brackets, passed through getTwoDecimals.
                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, True, 10, True, drTerm1MarkList(x).Item("AssessmentShort") & vbNewLine & " (" & getTwoDecimals(drTerm1MarkList(x).Item("MaxMark")) & ")", True, rgbColor, False)
                        If drTerm1MarkList(x).Item("AssessmentType") = "E" Then
                        End If
                        term1StartColCount = term1StartColCount + 1
                    Next


                    ' In mark-only mode the Total header spans two columns, filling the space a
                    ' grade column would use.
                    If chkShowMarkOnly.Checked = True Then
                        ' Worked example of mark-only: 3 assessments fill E:G, Total merges H:I,
                        ' and totTerm1StartCol becomes 8. term1Total appears in brackets here, and
                        ' the same value is the per-subject divisor for the grand term-1
                        ' percentage.
                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, True, 10, True, "Total" & vbNewLine & " (" & term1Total & ")", True, rgbColor, False)
                        totTerm1StartCol = term1StartColCount
                        term1StartColCount = term1StartColCount + 2
                    Else
                        ' The positions saved in totTerm1StartCol and grTerm1StartCol are how the
                        ' subject rows, the Total Marks row and the Max.Marks row reach these
                        ' columns later.
                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, True, 10, True, "Total" & vbNewLine & " (" & term1Total & ")", True, rgbColor, False)
                        totTerm1StartCol = term1StartColCount
                        term1StartColCount = term1StartColCount + 1


                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, True, 10, True, "Gr.", True, rgbColor, False)
                        grTerm1StartCol = term1StartColCount
                        term1StartColCount = term1StartColCount + 1
                    End If
                End If
            End If


            ' drTerm2MarkList, like drTerm1MarkList, is assigned only when dtAssessments has rows.
            ' Otherwise both stay Nothing, which is why the subject loop checks IsNothing before
            ' reading Length.
            drTerm2MarkList = dtAssessments.Select("TermId=" & gcnstTerm2Id)
            ' Term 2 repeats the three layouts of term 1. This Select runs even when term 1 has no
            ' assessments, so term 2 can have headers while term 1 has none.
            If drTerm2MarkList.Length > 0 Then
                If chkShowFillColor.Checked = True Then
                    rgbColor = "254,229,160"
                Else
                    rgbColor = "255,255,255"
                End If
                ' term1StartColCount is reused as the running column for term 2. It restarts at
                ' term2StartColCount (K = 11, or L = 12), which must match term2StartCol.
                term1StartColCount = term2StartColCount
                ' Worked example of grade-only in the new layout: 3 term-2 assessments fill L, M
                ' and N, "Grade" merges O:P, and grTerm2StartCol becomes 15. Unlike term 1, the
                ' counter is not moved past the Grade columns. It is reset to 5 before it is read
                ' again.
                If chkGradeOnly.Checked = True Then
                    For x = 0 To drTerm2MarkList.Length - 1
                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, True, 10, True, drTerm2MarkList(x).Item("AssessmentShort"), True, rgbColor, False)
                        If drTerm2MarkList(x).Item("AssessmentType") = "E" Then

                        End If
                        term1StartColCount = term1StartColCount + 1
                    Next
                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, True, 10, True, "Grade", True, rgbColor, False)
                    grTerm2StartCol = term1StartColCount
                Else
                    For x = 0 To drTerm2MarkList.Length - 1
                        ' Term-2 headers put two spaces before the opening bracket, where term 1
                        ' uses one. In the old layout, 4 term-2 assessments fill K:N, Total takes
                        ' O and Gr. takes P, which is the last column of the block.
                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, True, 10, True, drTerm2MarkList(x).Item("AssessmentShort") & vbNewLine & "  (" & getTwoDecimals(drTerm2MarkList(x).Item("MaxMark")) & ")", True, rgbColor, False)

                        If drTerm2MarkList(x).Item("AssessmentType") = "E" Then

                        End If
                        term1StartColCount = term1StartColCount + 1
                    Next
                    If chkShowMarkOnly.Checked = True Then
                        ' The term-2 Total header is written on one line as "Total (term2Total)".
                        ' The term-1 header puts a line break before the bracket.
                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, True, 10, True, "Total (" & term2Total & ")", True, rgbColor, False)
                        totTerm2StartCol = term1StartColCount
                        term1StartColCount = term1StartColCount + 2
                    Else
                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, True, 10, True, "Total (" & term2Total & ")", True, rgbColor, False)
                        totTerm2StartCol = term1StartColCount
                        term1StartColCount = term1StartColCount + 1

                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, True, 10, True, "Gr.", True, rgbColor, False)
                        grTerm2StartCol = term1StartColCount
                    End If
                End If
            End If
        End If

        ' The progress bar and label are advanced at fixed points: 20, 30, 40, 50 and 60 percent
        ' of this student's card.
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & name

        ' Each subject gets one sheet row. Subjects are written in dtSubjects order, and that same
        ' order fixes the order of the chart rows.
        For x = 0 To dtSubjects.Rows.Count - 1
            ' dtGrade is fetched again from getGrade() for every subject, and the grade-name
            ' lookups in this row read that table.
            dtGrade = getGrade()
            ' admNo is inserted into the filter without quotes, so it must be a value the
            ' DataTable expression parser reads as a number. The same applies to every filter
            ' below that uses it.
            drTerm1StudentMarkList = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(x).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo)

            ' Each subject starts a new row, and every cell written in this iteration uses this
            ' xRow.
            xRow += 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(224, 228, 170)
                shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(254, 229, 160)
            End If
            ' When the student has an option row for this subject, its name is used, and the graph
            ' values are matched by CourseSubjectId and SubjectId. Otherwise the name from
            ' dtSubjects is used, and the graph values are matched by SubjectName.
            If drTerm1StudentMarkList.Length > 0 Then
                ' Only the first option row is used. The graph filters wrap their values with
                ' strSQL, whereas the mark filters join ids straight into the expression.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, drTerm1StudentMarkList(0).Item("SubjectName"), False, rgbColor, False)
                drGraphValuesTerm1 = dtGraphValuesTerm1.Select("CourseSubjectId=" & strSQL(drTerm1StudentMarkList(0).Item("CourseSubjectId")) & " And SubjectId=" & strSQL(drTerm1StudentMarkList(0).Item("SubjectId")))
                drGraphValuesTerm2 = dtGraphValuesTerm2.Select("CourseSubjectId=" & strSQL(drTerm1StudentMarkList(0).Item("CourseSubjectId")) & " And SubjectId=" & strSQL(drTerm1StudentMarkList(0).Item("SubjectId")))
            Else
                ' Without an option row, the name comes from dtSubjects. If two graph rows share a
                ' SubjectName, only the first one reaches the chart.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, dtSubjects.Rows(x).Item("SubjectName"), False, rgbColor, False)
                drGraphValuesTerm1 = dtGraphValuesTerm1.Select("SubjectName=" & strSQL(dtSubjects.Rows(x).Item("SubjectName")))
                drGraphValuesTerm2 = dtGraphValuesTerm2.Select("SubjectName=" & strSQL(dtSubjects.Rows(x).Item("SubjectName")))
            End If
            ' Each subject row restarts at column E. The header loop left this counter past the
            ' last header column.
            term1StartColCount = 5
            If IsNothing(drTerm1MarkList) = False Then
                If drTerm1MarkList.Length > 0 Then
                    ' Data cells use the same term colours as the header row, so a filled card
                    ' shows one colour down each term block.
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "224,228,170"
                    End If
                    term1StartColCount = 5
                    ' Every path through this loop body writes exactly one cell and then moves the
                    ' counter one column right. The n-th assessment therefore lands under the n-th
                    ' header even when the student has no mark for it.
                    For i = 0 To drTerm1MarkList.Length - 1
                        ' Only marks flagged ConsiderPromotion='Y' for this assessment, subject,
                        ' student and term are shown here. Every assessment column gets a cell,
                        ' blank when there is no match, so the columns stay aligned with the
                        ' header.
                        drTerm1StudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & drTerm1MarkList(i).Item("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(x).Item("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm1Id)

                        ' Only the first row of each lookup is read. Further rows for the same
                        ' assessment, subject, student and term do not change the card.
                        If drTerm1StudentMarkDetails.Length > 0 Then
                            ' Grade-only mode shows a grade name taken from AssessmentGradeId. The
                            ' other modes show the stored Mark.
                            If chkGradeOnly.Checked = True Then
                                ' A DBNull Attendance means no attendance flag was recorded. In
                                ' that case the cell is blank only when Mark is also DBNull.
                                If IsDBNull(drTerm1StudentMarkDetails(0).Item("Attendance")) = True Then
                                    If IsDBNull(drTerm1StudentMarkDetails(0).Item("Mark")) = True Then
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    Else
                                        markStr = ""
                                        If IsDBNull(drTerm1StudentMarkDetails(0).Item("AssessmentGradeId")) = False Then
                                            ' The id is converted to Integer before it is joined
                                            ' into the filter, so GradeId is compared as a number.
                                            Dim gId As Integer = drTerm1StudentMarkDetails(0).Item("AssessmentGradeId")
                                            ' The grade name is looked up by GradeId in the table
                                            ' from getGrade(). If that id is missing from the
                                            ' table, indexing (0) of the empty result throws.
                                            markStr = dtGrade.Select("GradeId=" & gId)(0).Item("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, markStr, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        End If
                                    End If ' If IsDBNull(drTerm1StudentMarkDetails(0).Item("Mark")) = True Then
                                Else
                                    ' An "A" attendance shows abValue in place of the mark. Only
                                    ' rows that are not absent and have AssessmentType "E" are
                                    ' added to totalMark.
                                    If drTerm1StudentMarkDetails(0).Item("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        markStr = ""
                                        If IsDBNull(drTerm1StudentMarkDetails(0).Item("AssessmentGradeId")) = False Then
                                            Dim gId As Integer = drTerm1StudentMarkDetails(0).Item("AssessmentGradeId")
                                            markStr = dtGrade.Select("GradeId=" & gId)(0).Item("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, markStr, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        End If 'If IsDBNull(drTerm1StudentMarkDetails(0).Item("AssessmentGradeId")) = False Then
                                        ' Only the present path adds to totalMark. A row with
                                        ' DBNull Attendance shows its grade or mark but adds
                                        ' nothing, even when Mark holds a value.
                                        If drTerm1MarkList(i).Item("AssessmentType") = "E" Then
                                            totalMark = totalMark + Val(drTerm1StudentMarkDetails(0).Item("Mark"))
                                        End If
                                    End If '  If drTerm1StudentMarkDetails(0).Item("Attendance") = "A" Then
                                End If ' If IsDBNull(drTerm1StudentMarkDetails(0).Item("Attendance")) = True Then
                                term1StartColCount = term1StartColCount + 1
                            Else
                                ' In the mark layouts the cell shows getOriginalVal of Mark
                                ' instead of a grade name. The DBNull and "A" rules are the same
                                ' as in grade-only mode.
                                If IsDBNull(drTerm1StudentMarkDetails(0).Item("Attendance")) = True Then
                                    If IsDBNull(drTerm1StudentMarkDetails(0).Item("Mark")) = True Then
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, getOriginalVal(drTerm1StudentMarkDetails(0).Item("Mark")), True, rgbColor, False)
                                    End If '  If IsDBNull(drTerm1StudentMarkDetails(0).Item("Mark")) = True Then
                                Else
                                    If drTerm1StudentMarkDetails(0).Item("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, getOriginalVal(drTerm1StudentMarkDetails(0).Item("Mark")), True, rgbColor, False)
                                        If drTerm1MarkList(i).Item("AssessmentType") = "E" Then
                                            totalMark = totalMark + Val(drTerm1StudentMarkDetails(0).Item("Mark"))
                                        End If
                                    End If
                                End If
                                term1StartColCount = term1StartColCount + 1
                            End If
                        Else
                            ' With no matching promotional row, the cell is still written with an
                            ' empty value, so the counter advances and later assessments stay
                            ' under their headers.
                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                            term1StartColCount = term1StartColCount + 1
                        End If
                    Next

                    ' The term total, percentage and grades are read from the first promotional
                    ' row for this subject and term, whatever its assessment.
                    drTerm1StudentMarkDetails = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(x).Item("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm1Id)
                    ' Display and summing are kept apart. The If chain decides what is shown, but
                    ' in every mode with a matching row, TermMark is summed and perStr is set, so
                    ' the grand percentage and the chart do not depend on the display mode.
                    If chkGradeOnly.Checked = False Then
                        If drTerm1StudentMarkDetails.Length > 0 Then
                            ' In mark-only mode the total spans two merged columns, matching the
                            ' header. Otherwise it takes one column and the grade takes the next.
                            If chkShowMarkOnly.Checked = True Then
                                ' The shown total and the summed total come from the same TermMark
                                ' field of the same row. getOriginalVal supplies the displayed
                                ' value, and Val turns the field into a number for the sum.
                                setCellValues(shXL, getExcelColumnChar(totTerm1StartCol) & xRow, getExcelColumnChar(totTerm1StartCol + 1) & xRow, True, False, 10, True, getOriginalVal(drTerm1StudentMarkDetails(0).Item("TermMark")), True, rgbColor, False)
                                totalTermMarkTerm1 = totalTermMarkTerm1 + Val(drTerm1StudentMarkDetails(0).Item("TermMark"))
                                If IsDBNull(drTerm1StudentMarkDetails(0).Item("TermMarkInPer")) = True Then
                                    perStr = ""
                                Else
                                    perStr = ourRound(drTerm1StudentMarkDetails(0).Item("TermMarkInPer"))
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(totTerm1StartCol) & xRow, getExcelColumnChar(totTerm1StartCol) & xRow, True, False, 10, True, getOriginalVal(drTerm1StudentMarkDetails(0).Item("TermMark")), True, rgbColor, False)
                                totalTermMarkTerm1 = totalTermMarkTerm1 + Val(drTerm1StudentMarkDetails(0).Item("TermMark"))
                                If IsDBNull(drTerm1StudentMarkDetails(0).Item("TermMarkInPer")) = True Then
                                    perStr = ""
                                Else
                                    perStr = ourRound(drTerm1StudentMarkDetails(0).Item("TermMarkInPer"))
                                End If
                            End If
                        Else
                            ' With no promotional row, the Total cell is still written blank and
                            ' perStr is cleared. The chart then gets an empty percentage for this
                            ' subject, not the previous subject's value.
                            If chkShowMarkOnly.Checked = True Then
                                setCellValues(shXL, getExcelColumnChar(totTerm1StartCol) & xRow, getExcelColumnChar(totTerm1StartCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                perStr = ""
                            Else
                                setCellValues(shXL, getExcelColumnChar(totTerm1StartCol) & xRow, getExcelColumnChar(totTerm1StartCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                perStr = ""
                            End If
                        End If
                    Else
                        ' In grade-only mode no total is written, but the term mark is still
                        ' summed into totalTermMarkTerm1 for the grand percentage, and perStr is
                        ' still set for the chart.
                        If drTerm1StudentMarkDetails.Length > 0 Then
                            totalTermMarkTerm1 = totalTermMarkTerm1 + Val(drTerm1StudentMarkDetails(0).Item("TermMark"))
                            If IsDBNull(drTerm1StudentMarkDetails(0).Item("TermMarkInPer")) = True Then
                                perStr = ""
                            Else
                                perStr = ourRound(drTerm1StudentMarkDetails(0).Item("TermMarkInPer"))
                            End If
                        End If
                    End If

                    ' The grade cell is written after the total, using grTerm1StartCol from the
                    ' header pass, so its position follows the layout chosen there.
                    If chkGradeOnly.Checked = True Then
                        If drTerm1StudentMarkDetails.Length > 0 Then
                            ' rdbPromotionGrade chooses which stored grade is shown:
                            ' PromotionGrade, or otherwise TermGrade. A DBNull grade shows as
                            ' blank.
                            If rdbPromotionGrade.Checked = True Then
                                ' In grade-only mode the grade spans grTerm1StartCol and the next
                                ' column, matching the two-column "Grade" header. For example,
                                ' with 3 assessments it is H:I.
                                setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol + 1) & xRow, True, False, 10, True, IIf(IsDBNull(drTerm1StudentMarkDetails(0).Item("PromotionGrade")) = True, "", drTerm1StudentMarkDetails(0).Item("PromotionGrade")), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol + 1) & xRow, True, False, 10, True, IIf(IsDBNull(drTerm1StudentMarkDetails(0).Item("TermGrade")) = True, "", drTerm1StudentMarkDetails(0).Item("TermGrade")), True, rgbColor, False)
                            End If
                            If IsDBNull(drTerm1StudentMarkDetails(0).Item("TermMarkInPer")) = True Then
                                perStr = ""
                            Else
                                perStr = ourRound(drTerm1StudentMarkDetails(0).Item("TermMarkInPer"))
                            End If
                        Else
                            ' No promotional row in grade-only mode gives a blank merged grade
                            ' pair and an empty chart percentage.
                            setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                            perStr = ""
                        End If
                    Else
                        ' In mark-only mode nothing is written here, since that layout has no
                        ' grade column. Otherwise the single Gr. cell gets PromotionGrade or
                        ' TermGrade, or blank.
                        If chkShowMarkOnly.Checked = False Then
                            If drTerm1StudentMarkDetails.Length > 0 Then
                                If rdbPromotionGrade.Checked = True Then
                                    setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol) & xRow, False, False, 10, True, IIf(IsDBNull(drTerm1StudentMarkDetails(0).Item("PromotionGrade")) = True, "", drTerm1StudentMarkDetails(0).Item("PromotionGrade")), True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol) & xRow, False, False, 10, True, IIf(IsDBNull(drTerm1StudentMarkDetails(0).Item("TermGrade")) = True, "", drTerm1StudentMarkDetails(0).Item("TermGrade")), True, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                            End If
                        End If
                    End If
                End If
            End If
            ' Term 2 follows the same rules as term 1, but it starts at term2StartColCount and
            ' uses the term-2 colour.
            If IsNothing(drTerm2MarkList) = False Then
                If drTerm2MarkList.Length > 0 Then
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "254,229,160"
                    End If
                    ' For example, in the new layout the counter restarts at 12 (L), right after
                    ' the Term-1 block that ends at K.
                    term1StartColCount = term2StartColCount
                    For i = 0 To drTerm2MarkList.Length - 1
                        ' This is the term-2 form of the per-assessment lookup, using the same
                        ' promotional filter.
                        drTerm2StudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & drTerm2MarkList(i).Item("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(x).Item("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)

                        ' Here the mode is tested before the lookup result, the reverse of the
                        ' term-1 loop. Each path still writes one cell and advances one column, so
                        ' the cells line up with the term-2 header.
                        If chkGradeOnly.Checked = True Then
                            If drTerm2StudentMarkDetails.Length > 0 Then
                                If IsDBNull(drTerm2StudentMarkDetails(0).Item("Attendance")) = True Then
                                    If IsDBNull(drTerm2StudentMarkDetails(0).Item("Mark")) = True Then

                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)

                                    Else
                                        markStr = ""
                                        If IsDBNull(drTerm2StudentMarkDetails(0).Item("AssessmentGradeId")) = False Then
                                            Dim gId As Integer = drTerm2StudentMarkDetails(0).Item("AssessmentGradeId")
                                            markStr = dtGrade.Select("GradeId=" & gId)(0).Item("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, markStr, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        End If
                                    End If 'If IsDBNull(drTerm2StudentMarkDetails(0).Item("Mark")) = True Then
                                Else
                                    If drTerm2StudentMarkDetails(0).Item("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        markStr = ""
                                        If IsDBNull(drTerm2StudentMarkDetails(0).Item("AssessmentGradeId")) = False Then
                                            Dim gId As Integer = drTerm2StudentMarkDetails(0).Item("AssessmentGradeId")
                                            markStr = dtGrade.Select("GradeId=" & gId)(0).Item("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, markStr, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        End If
                                        ' As in term 1, only present "E" assessments add to
                                        ' totalMark. The same totalMark collects both terms.
                                        If drTerm2MarkList(i).Item("AssessmentType") = "E" Then
                                            totalMark = totalMark + Val(drTerm2StudentMarkDetails(0).Item("Mark"))
                                        End If
                                    End If
                                End If
                                term1StartColCount = term1StartColCount + 1
                            Else
                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                term1StartColCount = term1StartColCount + 1
                            End If
                        Else
                            If drTerm2StudentMarkDetails.Length > 0 Then
                                If IsDBNull(drTerm2StudentMarkDetails(0).Item("Attendance")) = True Then
                                    If IsDBNull(drTerm2StudentMarkDetails(0).Item("Mark")) = True Then

                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    Else

                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, getOriginalVal(drTerm2StudentMarkDetails(0).Item("Mark")), True, rgbColor, False)
                                    End If
                                Else
                                    If drTerm2StudentMarkDetails(0).Item("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, getOriginalVal(drTerm2StudentMarkDetails(0).Item("Mark")), True, rgbColor, False)
                                        If drTerm2MarkList(i).Item("AssessmentType") = "E" Then
                                            totalMark = totalMark + Val(drTerm2StudentMarkDetails(0).Item("Mark"))
                                        End If
                                    End If

                                End If
                                term1StartColCount = term1StartColCount + 1
                            Else
                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                term1StartColCount = term1StartColCount + 1
                            End If
                        End If
                    Next

                    ' This is the term-2 form of the per-subject term lookup. Its first matching
                    ' row supplies the total, percentage and grades.
                    drTerm2StudentMarkDetails = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(x).Item("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                    If chkGradeOnly.Checked = False Then
                        If drTerm2StudentMarkDetails.Length > 0 Then
                            ' Mark-only writes the term-2 total into the merged two-column cell
                            ' and writes no grade.
                            If chkShowMarkOnly.Checked = True Then
                                setCellValues(shXL, getExcelColumnChar(totTerm2StartCol) & xRow, getExcelColumnChar(totTerm2StartCol + 1) & xRow, True, False, 10, True, getOriginalVal(drTerm2StudentMarkDetails(0).Item("TermMark")), True, rgbColor, False)
                                totalTermMarkTerm2 = totalTermMarkTerm2 + Val(drTerm2StudentMarkDetails(0).Item("TermMark"))
                                If IsDBNull(drTerm2StudentMarkDetails(0).Item("TermMarkInPer")) = True Then
                                    term2Mark = ""
                                Else
                                    term2Mark = ourRound(drTerm2StudentMarkDetails(0).Item("TermMarkInPer"))
                                End If
                            Else
                                setCellValues(shXL, getExcelColumnChar(totTerm2StartCol) & xRow, getExcelColumnChar(totTerm2StartCol) & xRow, False, False, 10, True, getOriginalVal(drTerm2StudentMarkDetails(0).Item("TermMark")), True, rgbColor, False)
                                totalTermMarkTerm2 = totalTermMarkTerm2 + Val(drTerm2StudentMarkDetails(0).Item("TermMark"))
                                If IsDBNull(drTerm2StudentMarkDetails(0).Item("TermMarkInPer")) = True Then
                                    term2Mark = ""
                                Else
                                    term2Mark = ourRound(drTerm2StudentMarkDetails(0).Item("TermMarkInPer"))
                                End If

                                ' For term 2, the grade in the mark and grade layout is written
                                ' inside the total branch. The grade-only layout writes it further
                                ' down.
                                If rdbPromotionGrade.Checked = True Then
                                    ' For example, in the old layout with 4 term-2 assessments,
                                    ' the total lands in O and this grade lands in P.
                                    setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol) & xRow, False, False, 10, True, IIf(IsDBNull(drTerm2StudentMarkDetails(0).Item("PromotionGrade")) = True, "", drTerm2StudentMarkDetails(0).Item("PromotionGrade")), True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol) & xRow, False, False, 10, True, IIf(IsDBNull(drTerm2StudentMarkDetails(0).Item("TermGrade")) = True, "", drTerm2StudentMarkDetails(0).Item("TermGrade")), True, rgbColor, False)
                                End If
                            End If
                        Else
                            ' With no term-2 promotional row, term2Mark is cleared so the chart
                            ' row for this subject gets an empty percentage.
                            If chkShowMarkOnly.Checked = True Then
                                setCellValues(shXL, getExcelColumnChar(totTerm2StartCol) & xRow, getExcelColumnChar(totTerm2StartCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                term2Mark = ""
                            Else
                                ' With no term-2 row, both the Total cell and the Gr. cell are
                                ' blanked, so the row keeps its borders and fill.
                                setCellValues(shXL, getExcelColumnChar(totTerm2StartCol) & xRow, getExcelColumnChar(totTerm2StartCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                term2Mark = ""
                            End If
                        End If

                    Else
                        ' In grade-only mode the term-2 total is summed and term2Mark is set, but
                        ' only the grade below is displayed.
                        If drTerm2StudentMarkDetails.Length > 0 Then
                            totalTermMarkTerm2 = totalTermMarkTerm2 + Val(drTerm2StudentMarkDetails(0).Item("TermMark"))
                            If IsDBNull(drTerm2StudentMarkDetails(0).Item("TermMarkInPer")) = True Then
                                term2Mark = ""
                            Else
                                term2Mark = ourRound(drTerm2StudentMarkDetails(0).Item("TermMarkInPer"))
                            End If
                            ' The grade-only term-2 grade spans two columns, matching the
                            ' two-column "Grade" header.
                            If rdbPromotionGrade.Checked = True Then
                                setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol + 1) & xRow, True, False, 10, True, IIf(IsDBNull(drTerm2StudentMarkDetails(0).Item("PromotionGrade")) = True, "", drTerm2StudentMarkDetails(0).Item("PromotionGrade")), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol + 1) & xRow, True, False, 10, True, IIf(IsDBNull(drTerm2StudentMarkDetails(0).Item("TermGrade")) = True, "", drTerm2StudentMarkDetails(0).Item("TermGrade")), True, rgbColor, False)
                            End If
                        Else
                            ' No row gives a blank merged grade pair, and term2Mark is cleared for
                            ' the chart.
                            setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                            term2Mark = ""
                        End If

                    End If

                End If
            End If

            ' These points are set inside the subject loop, so the bar shows 40 after the first
            ' subject and stays there until the totals.
            pgbTermRC.Value = 40
            lblProgressPercentage.Text = "40  % of " & name

            ' One row is added to each graph table for every subject, so both tables grow in step.
            ' k is taken from dtGraphTerm1 and used to index dtGraphTerm2 as well, so both tables
            ' must hold the same number of rows on entry.
            dtGraphTerm1.Rows.Add()
            dtGraphTerm2.Rows.Add()
            ' k is the index of the row just added. The same k is used for both graph tables.
            Dim k As Integer
            k = dtGraphTerm1.Rows.Count - 1

            ' Max and average come from the graph-values row when one exists. Otherwise they are
            ' left as empty strings, and only the short name is taken from the option row or the
            ' subject row.
            If drGraphValuesTerm1.Length > 0 Then
                ' The graph row's MaxMark and AvgMark fields are stored as they stand in the
                ' MaxPer and AvgPer columns of the chart table.
                dtGraphTerm1.Rows(k).Item("SubjectName") = drGraphValuesTerm1(0).Item("ShortName")
                dtGraphTerm1.Rows(k).Item("MaxPer") = drGraphValuesTerm1(0).Item("MaxMark")
                dtGraphTerm1.Rows(k).Item("AvgPer") = drGraphValuesTerm1(0).Item("AvgMark")
            Else
                ' The fallback short name comes first from the student's option row, then from
                ' dtSubjects, in the same order used for the sheet name.
                If drTerm1StudentMarkList.Length > 0 Then
                    dtGraphTerm1.Rows(k).Item("SubjectName") = drTerm1StudentMarkList(0).Item("ShortName")
                Else
                    dtGraphTerm1.Rows(k).Item("SubjectName") = dtSubjects.Rows(x).Item("ShortName")
                End If
                dtGraphTerm1.Rows(k).Item("MaxPer") = ""
                dtGraphTerm1.Rows(k).Item("AvgPer") = ""
            End If
            ' perStr holds the rounded term-1 percentage for this subject, or "" when no term row
            ' was found. It is written as-is into the chart data.
            dtGraphTerm1.Rows(k).Item("MarkInPer") = perStr
            ' The term-2 chart row is filled by the same rules, so both chart tables list the
            ' subjects in the same order.
            If drGraphValuesTerm2.Length > 0 Then
                dtGraphTerm2.Rows(k).Item("SubjectName") = drGraphValuesTerm2(0).Item("ShortName")
                dtGraphTerm2.Rows(k).Item("MaxPer") = drGraphValuesTerm2(0).Item("MaxMark")
                dtGraphTerm2.Rows(k).Item("AvgPer") = drGraphValuesTerm2(0).Item("AvgMark")
            Else
                If drTerm1StudentMarkList.Length > 0 Then
                    dtGraphTerm2.Rows(k).Item("SubjectName") = drTerm1StudentMarkList(0).Item("ShortName")
                Else
                    dtGraphTerm2.Rows(k).Item("SubjectName") = dtSubjects.Rows(x).Item("ShortName")
                End If
                dtGraphTerm2.Rows(k).Item("MaxPer") = ""
                dtGraphTerm2.Rows(k).Item("AvgPer") = ""
            End If
            ' term2Mark plays the same role for term 2 that perStr plays for term 1.
            dtGraphTerm2.Rows(k).Item("MarkInPer") = term2Mark
        Next
        ' The "Total Marks" and "Max.Marks" rows appear only when marks are shown and
        ' chkShowGrandTotal is checked.
        If chkGradeOnly.Checked = False Then
            If chkShowGrandTotal.Checked = True Then
                ' The Total Marks row goes directly below the last subject row.
                xRow += 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = "255,255,255"
                Else
                    rgbColor = "248,203,173"
                    shXL.Range("C" & xRow, term2ColSpan & xRow).Interior.Color = RGB(248, 203, 173)
                End If
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Total Marks", False, rgbColor, False)
                ' totPromotionSubjMarks (subject count × hfTotal) only decides whether the term-1
                ' totals are written. The percentage below divides by the term-1 maximum (subject
                ' count × term1Total).
                totPromotionSubjMarks = promotionalSubjectCount * hfTotal
                ' promotionalSubjectCount is a form value, not counted from dtSubjects here, so
                ' the maximum can differ from the number of subject rows written above. Worked
                ' example of the gate: with hfTotal 0, nothing is written or computed for term 1
                ' on this row, whatever term1Total holds.
                totPromotionSubjTerm1Marks = promotionalSubjectCount * term1Total
                ' When this gate passes, term1Total must be nonzero. Both operands of the division
                ' below are Decimal, and Decimal division by zero throws rather than giving
                ' infinity.
                If totPromotionSubjMarks <> 0 Then
                    If chkShowMarkOnly.Checked = True Then
                        setCellValues(shXL, getExcelColumnChar(totTerm1StartCol) & xRow, getExcelColumnChar(totTerm1StartCol + 1) & xRow, True, True, 10, True, totalTermMarkTerm1, True, rgbColor, False)
                    Else
                        setCellValues(shXL, getExcelColumnChar(totTerm1StartCol) & xRow, getExcelColumnChar(totTerm1StartCol) & xRow, False, True, 10, True, totalTermMarkTerm1, True, rgbColor, False)
                    End If
                    ' Worked example: 5 promotional subjects with term1Total 100 give a maximum of
                    ' 500. A summed TermMark of 412 gives 412 / 500 × 100 = 82.4. This percentage
                    ' is kept in grandTerm1Per.
                    totalPer = ((totalTermMarkTerm1 / totPromotionSubjTerm1Marks) * 100)
                    grandTerm1Per = totalPer
                    ' term1GrandGrade is set from the computed percentage before the cell content
                    ' is chosen. The field therefore keeps the computed grade even when the cell
                    ' shows the lowest band instead.
                    term1GrandGrade = getGrade(totalPer)
                    ' The grand grade cell exists only in the mark and grade layout. Mark-only has
                    ' no grade column.
                    If chkShowMarkOnly.Checked = False Then
                        If chkShowPromotionGrade.Checked = True Then
                            If rdbPromotionGrade.Checked = True Then
                                dtGrade = getGrade()
                                If dtGrade.Rows.Count > 0 Then
                                    ' The grade band with the lowest MinPercentage takes priority
                                    ' over the computed grade. If any promotional subject of this
                                    ' student in term 1 has that band as its PromotionGradeId, the
                                    ' grand grade cell shows that band. Otherwise it shows the
                                    ' grade for the overall percentage. For example, if the lowest
                                    ' band starts at 0 and one subject carries it, the cell shows
                                    ' that band even at an overall 82%.
                                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                Else
                                    ' On an empty grade table minPer is 0, the Select below finds
                                    ' nothing, and no grand grade cell is written for term 1.
                                    minPer = 0
                                End If
                                ' If more than one band shares the lowest MinPercentage, only the
                                ' first row returned is used for both the id check and the
                                ' displayed name.
                                drInitial = dtGrade.Select("MinPercentage=" & minPer)
                                If drInitial.Length > 0 Then
                                    ' This reuses drTerm1StudentMarkList. The per-subject value it
                                    ' held is no longer needed once the subject loop has ended.
                                    drTerm1StudentMarkList = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND PromotionGradeId=" & drInitial(0).Item("GradeId") & " And TermId=" & gcnstTerm1Id)
                                    If drTerm1StudentMarkList.Length > 0 Then
                                        setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol) & xRow, True, True, 10, True, drInitial(0).Item("GradeName"), True, rgbColor, False)
                                    Else
                                        ' getGrade(totalPer) is called again here with the same
                                        ' percentage that produced term1GrandGrade, so both give
                                        ' the grade for the overall term-1 percentage.
                                        setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol) & xRow, True, True, 10, True, getGrade(totalPer), True, rgbColor, False)
                                    End If
                                End If
                            Else
                                dtGrade = getGrade()
                                If dtGrade.Rows.Count > 0 Then
                                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                Else
                                    minPer = 0
                                End If
                                drInitial = dtGrade.Select("MinPercentage=" & minPer)
                                If drInitial.Length > 0 Then
                                    ' This is the same lowest-band rule, but checked against
                                    ' TermGradeId because term grades were chosen instead of
                                    ' promotion grades.
                                    drTerm1StudentMarkList = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & drInitial(0).Item("GradeId") & " And TermId=" & gcnstTerm1Id)
                                    If drTerm1StudentMarkList.Length > 0 Then

                                        setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol) & xRow, True, True, 10, True, drInitial(0).Item("GradeName"), True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol) & xRow, True, True, 10, True, getGrade(totalPer), True, rgbColor, False)
                                    End If
                                End If
                            End If
                        Else
                            ' Without chkShowPromotionGrade, the grand grade is simply the grade
                            ' for the overall percentage.
                            setCellValues(shXL, getExcelColumnChar(grTerm1StartCol) & xRow, getExcelColumnChar(grTerm1StartCol) & xRow, True, True, 10, True, term1GrandGrade, True, rgbColor, False)
                        End If
                    End If
                End If

                ' The term-2 gate uses subject count × annualTotal. The percentage below divides
                ' by subject count × term2Total.
                totPromotionSubjMarks = promotionalSubjectCount * annualTotal
                ' The same divide-by-zero rule applies as for term 1: term2Total must be nonzero
                ' whenever annualTotal is, because the gate reads annualTotal and the division
                ' reads term2Total.
                totPromotionSubjTerm2Marks = promotionalSubjectCount * term2Total
                If totPromotionSubjMarks <> 0 Then
                    If chkShowMarkOnly.Checked = True Then
                        ' The term-2 total is passed through CStr, while the term-1 total is
                        ' passed as the Decimal itself.
                        setCellValues(shXL, getExcelColumnChar(totTerm2StartCol) & xRow, getExcelColumnChar(totTerm2StartCol + 1) & xRow, True, True, 10, True, CStr(totalTermMarkTerm2), True, rgbColor, False)
                    Else
                        setCellValues(shXL, getExcelColumnChar(totTerm2StartCol) & xRow, getExcelColumnChar(totTerm2StartCol) & xRow, False, True, 10, True, CStr(totalTermMarkTerm2), True, rgbColor, False)
                    End If
                    ' Worked example: 5 subjects with term2Total 100 and a summed TermMark of 390
                    ' give 390 / 500 × 100 = 78. This percentage is kept in grandTerm2Per.
                    totalPer = ((totalTermMarkTerm2 / totPromotionSubjTerm2Marks) * 100)
                    grandTerm2Per = totalPer
                    ' As with term 1, term2GrandGrade keeps the computed grade even when the
                    ' lowest-band rule changes what the cell shows.
                    term2GrandGrade = getGrade(totalPer)
                    If chkShowMarkOnly.Checked = False Then
                        If chkShowPromotionGrade.Checked = True Then
                            If rdbPromotionGrade.Checked = True Then
                                ' The grade table is fetched again, and the lowest band is found
                                ' by the same Compute and Select steps used for term 1.
                                dtGrade = getGrade()
                                If dtGrade.Rows.Count > 0 Then
                                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                Else
                                    minPer = 0
                                End If
                                drInitial = dtGrade.Select("MinPercentage=" & minPer)
                                If drInitial.Length > 0 Then
                                    ' This is the term-2 form of the lowest-band rule, checked
                                    ' against PromotionGradeId.
                                    drTerm2StudentMarkList = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND PromotionGradeId=" & drInitial(0).Item("GradeId") & " And TermId=" & gcnstTerm2Id)
                                    If drTerm2StudentMarkList.Length > 0 Then


                                        setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol) & xRow, True, True, 10, True, drInitial(0).Item("GradeName"), True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol) & xRow, True, True, 10, True, getGrade(totalPer), True, rgbColor, False)
                                    End If
                                End If

                            Else
                                dtGrade = getGrade()
                                If dtGrade.Rows.Count > 0 Then
                                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                Else
                                    minPer = 0
                                End If
                                drInitial = dtGrade.Select("MinPercentage=" & minPer)
                                If drInitial.Length > 0 Then
                                    ' This is the term-2 form of the lowest-band rule, checked
                                    ' against TermGradeId.
                                    drTerm2StudentMarkList = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & drInitial(0).Item("GradeId") & " And TermId=" & gcnstTerm2Id)
                                    If drTerm2StudentMarkList.Length > 0 Then
                                        setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol) & xRow, True, True, 10, True, drInitial(0).Item("GradeName"), True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol) & xRow, True, True, 10, True, getGrade(totalPer), True, rgbColor, False)
                                    End If
                                End If
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(grTerm2StartCol) & xRow, getExcelColumnChar(grTerm2StartCol) & xRow, False, True, 10, True, term2GrandGrade, True, rgbColor, False)
                        End If
                    End If
                End If
                ' The Max.Marks row shows each term's maximum (subject count × term total). A term
                ' whose maximum is 0 is left blank.
                xRow += 1
                ' The Max.Marks row is always white, whatever chkShowFillColor says, and it gets
                ' no term background.
                rgbColor = "255,255,255"
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Max.Marks", True, rgbColor, False)
                If chkShowMarkOnly.Checked = True Then
                    ' Worked example: 5 promotional subjects with term1Total 100 put 500 under the
                    ' term-1 Total column. With term2Total 0, the term-2 Total cell on this row is
                    ' not written.
                    If totPromotionSubjTerm1Marks <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(totTerm1StartCol) & xRow, getExcelColumnChar(totTerm1StartCol + 1) & xRow, True, True, 10, True, totPromotionSubjTerm1Marks, True, rgbColor, False)
                    End If
                    If totPromotionSubjTerm2Marks <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(totTerm2StartCol) & xRow, getExcelColumnChar(totTerm2StartCol + 1) & xRow, True, True, 10, True, totPromotionSubjTerm2Marks, True, rgbColor, False)
                    End If

                Else
                    If totPromotionSubjTerm1Marks <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(totTerm1StartCol) & xRow, getExcelColumnChar(totTerm1StartCol) & xRow, False, True, 10, True, totPromotionSubjTerm1Marks, True, rgbColor, False)
                    End If
                    If totPromotionSubjTerm2Marks <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(totTerm2StartCol) & xRow, getExcelColumnChar(totTerm2StartCol) & xRow, False, True, 10, True, totPromotionSubjTerm2Marks, True, rgbColor, False)
                    End If

                End If
                ' The 50 percent point is reached only when the total rows are written. In the
                ' other modes the bar moves from 40 straight to 60.
                pgbTermRC.Value = 50
                lblProgressPercentage.Text = "50 % of " & name
            End If
        Else
            ' In grade-only mode no total rows are written. The grand percentages and grades are
            ' still computed here, because they are read after this method returns.
            totPromotionSubjMarks = promotionalSubjectCount * hfTotal
            totPromotionSubjTerm1Marks = promotionalSubjectCount * term1Total
            ' When a gate is zero, these fields are not assigned here, so they keep the values
            ' they held before this call.
            If totPromotionSubjMarks <> 0 Then
                totalPer = ((totalTermMarkTerm1 / totPromotionSubjTerm1Marks) * 100)
                grandTerm1Per = totalPer
                term1GrandGrade = getGrade(totalPer)
            End If
            totPromotionSubjMarks = promotionalSubjectCount * annualTotal
            totPromotionSubjTerm2Marks = promotionalSubjectCount * term2Total
            If totPromotionSubjMarks <> 0 Then
                totalPer = ((totalTermMarkTerm2 / totPromotionSubjTerm2Marks) * 100)
                grandTerm2Per = totalPer
                term2GrandGrade = getGrade(totalPer)
            End If
        End If

        ' The rank row is written when either rank option is checked. Which text appears depends
        ' on the combination: both options give rank with total and percentile, otherwise only one
        ' of them.
        If chkShowRank.Checked = True Or chkShowPercentileRank.Checked = True Then
            ' The rank row goes directly after the last row written so far, which is the Max.Marks
            ' row or the last subject row, depending on the total options.
            xRow += 1
            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(224, 228, 170)
                shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(254, 229, 160)
            Else
                shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(255, 255, 255)
                shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(255, 255, 255)
            End If
            ' The cells are set to text format before writing, so a value such as "3/40" stays as
            ' written and is not turned into a date or a fraction.
            shXL.Range("E" & xRow, term2ColSpan & xRow).Cells.NumberFormat = "@"
            If chkShowFillColor.Checked = True Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If
            ' C:D is written with an empty value, so the rank row has no caption. Only the term
            ' blocks carry text.
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "", False, rgbColor, False)
            ' A student with no rank row gets an empty cell. A rank row whose rank is DBNull gets
            ' "Nil".
            drRankTerm1 = dtRankTerm1.Select("AdmissionNo = " & admNo)
            drRankTerm2 = dtRankTerm2.Select("AdmissionNo = " & admNo)
            If chkShowFillColor.Checked = True Then
                rgbColor = "224,228,170"
            Else
                rgbColor = "255,255,255"
            End If
            If drRankTerm1.Length > 0 Then
                ' rdbCourseWiseRank chooses course-level rank columns. Otherwise division-level
                ' rank columns are used.
                If rdbCourseWiseRank.Checked = True Then
                    If IsDBNull(drRankTerm1(0).Item("CourseRank")) = False Then
                        ' The outer If guarantees that at least one of the two boxes is checked.
                        ' The three Ifs below cover the three possible combinations, so exactly
                        ' one of them writes the cell.
                        If chkShowPercentileRank.Checked = True And chkShowRank.Checked = True Then
                            ' Worked example: CourseRank 3 and studentCountTerm1 40 give "Rank :
                            ' 3/40, Percentile Rank : " followed by CoursePercRank as stored. The
                            ' combined text uses size 10, and the single-value texts use 11.
                            setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 10, False, "Rank : " & drRankTerm1(0).Item("CourseRank") & "/" & studentCountTerm1 & ", Percentile Rank : " & drRankTerm1(0).Item("CoursePercRank"), True, rgbColor, False)
                        End If
                        If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                            setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 11, False, "Rank : " & drRankTerm1(0).Item("CourseRank") & "/" & studentCountTerm1, True, rgbColor, False)
                        End If
                        If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                            setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 11, False, "Percentile Rank : " & drRankTerm1(0).Item("CoursePercRank"), True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 10, False, "Nil", True, rgbColor, False)
                    End If
                Else
                    ' The division path mirrors the course path with DivisionRank and
                    ' DivisionPercRank. studentCountTerm1 is still the denominator.
                    If IsDBNull(drRankTerm1(0).Item("DivisionRank")) = False Then
                        If chkShowPercentileRank.Checked = True And chkShowRank.Checked = True Then
                            setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 10, False, "Rank : " & drRankTerm1(0).Item("DivisionRank") & "/" & studentCountTerm1 & ", Percentile Rank : " & drRankTerm1(0).Item("DivisionPercRank"), True, rgbColor, False)
                        End If
                        If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                            setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 11, False, "Rank : " & drRankTerm1(0).Item("DivisionRank") & "/" & studentCountTerm1, True, rgbColor, False)
                        End If
                        If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                            setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 11, False, "Percentile Rank : " & drRankTerm1(0).Item("DivisionPercRank"), True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 10, False, "Nil", True, rgbColor, False)
                    End If
                End If
            Else
                ' A student with no row in dtRankTerm1 gets the merged term-1 block written blank.
                ' This is unlike a DBNull rank, which shows "Nil".
                setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 10, False, "", True, rgbColor, False)
            End If
            If chkShowFillColor.Checked = True Then
                rgbColor = "254,229,160"
            Else
                rgbColor = "255,255,255"
            End If
            ' Term-2 ranks follow the same rules, with studentCountTerm2 as the denominator and
            ' the text merged over term2StartCol to term2ColSpan.
            If drRankTerm2.Length > 0 Then
                If rdbCourseWiseRank.Checked = True Then
                    If IsDBNull(drRankTerm2(0).Item("CourseRank")) = False Then
                        If chkShowPercentileRank.Checked = True And chkShowRank.Checked = True Then
                            setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 10, False, "Rank : " & drRankTerm2(0).Item("CourseRank") & "/" & studentCountTerm2 & ", Percentile Rank : " & drRankTerm2(0).Item("CoursePercRank"), True, rgbColor, False)
                        End If
                        If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                            setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 11, False, "Rank : " & drRankTerm2(0).Item("CourseRank") & "/" & studentCountTerm2, True, rgbColor, False)
                        End If
                        If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                            setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 11, False, "Percentile Rank : " & drRankTerm2(0).Item("CoursePercRank"), True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 11, False, "Nil", True, rgbColor, False)
                    End If
                Else
                    If IsDBNull(drRankTerm2(0).Item("DivisionRank")) = False Then
                        If chkShowPercentileRank.Checked = True And chkShowRank.Checked = True Then
                            setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 10, False, "Rank : " & drRankTerm2(0).Item("DivisionRank") & "/" & studentCountTerm2 & ", Percentile Rank : " & drRankTerm2(0).Item("DivisionPercRank"), True, rgbColor, False)
                        End If
                        If chkShowRank.Checked = True And chkShowPercentileRank.Checked = False Then
                            setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 11, False, "Rank : " & drRankTerm2(0).Item("DivisionRank") & "/" & studentCountTerm2, True, rgbColor, False)
                        End If
                        If chkShowPercentileRank.Checked = True And chkShowRank.Checked = False Then
                            setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 11, False, "Percentile Rank : " & drRankTerm2(0).Item("DivisionPercRank"), True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 11, True, "Nil", True, rgbColor, False)
                    End If
                End If
            Else
                setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, False, 11, True, "", True, rgbColor, False)
            End If
        End If
        ' The attendance row is written only when dtAttendance has rows. Each term cell shows days
        ' present, maximum days and percentage, or stays blank when that term has no row.
        If dtAttendance.Rows.Count > 0 Then
            xRow += 1
            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(224, 228, 170)
                shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(254, 229, 160)
            Else
                shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(255, 255, 255)
                shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(255, 255, 255)
            End If
            ' Text format keeps the "days/max" text as written.
            shXL.Range("E" & xRow, term2ColSpan & xRow).Cells.NumberFormat = "@"
            If chkShowFillColor.Checked = True Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "", False, rgbColor, False)
            ' Only the first attendance row for this student and term is used.
            drTerm1Attendance = dtAttendance.Select("AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)

            If drTerm1Attendance.Length > 0 Then
                If chkShowFillColor.Checked = True Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If
                ' The text reads "Attendance : days/max  (percentage%)", with each number passed
                ' through getTwoDecimals and merged over the term-1 block.
                setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 10, False, "Attendance : " & getTwoDecimals(drTerm1Attendance(0).Item("NoofDays")) & "/" & getTwoDecimals(drTerm1Attendance(0).Item("MaxDays")) & "  (" & getTwoDecimals(drTerm1Attendance(0).Item("AttPercentage")) & "%)", False, rgbColor, False)

            Else
                setCellValues(shXL, "E" & xRow, term1StartCol & xRow, True, True, 10, False, "", True, rgbColor, False)
            End If
            drTerm2Attendance = dtAttendance.Select("AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
            If chkShowFillColor.Checked = True Then
                rgbColor = "254,229,160"
            Else
                rgbColor = "255,255,255"
            End If
            If drTerm2Attendance.Length > 0 Then

                setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 10, False, "Attendance : " & getTwoDecimals(drTerm2Attendance(0).Item("NoofDays")) & "/" & getTwoDecimals(drTerm2Attendance(0).Item("MaxDays")) & "  (" & getTwoDecimals(drTerm2Attendance(0).Item("AttPercentage")) & "%)", False, rgbColor, False)

            Else
                setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, True, True, 10, False, "", True, rgbColor, False)
            End If
        End If
        ' The additional-subjects block needs both subjects and assessments to be present. Each
        ' additional assessment takes two merged columns, unlike the one column per assessment in
        ' the scholastic block.
        If dtSubjectAdditional.Rows.Count > 0 Then
            ' With additional subjects but no additional assessments, the whole block is skipped
            ' and no caption row is written.
            If dtAssessmentsAdditional.Rows.Count > 0 Then
                ' The additional block starts with a caption row that shows "Addl.Subjects" over
                ' C:D and each term's assessment names.
                xRow += 1

                Dim initialAssessmentId As String

                If chkShowFillColor.Checked = False Then
                    rgbColor = "228,223,236"
                    shXL.Range("D" & xRow, term2ColSpan & xRow).Interior.Color = RGB(228, 223, 236)
                Else
                    rgbColor = "255,255,255"
                    shXL.Range("D" & xRow, term2ColSpan & xRow).Interior.Color = RGB(255, 255, 255)
                End If
                ' rgbColor is replaced here whichever branch ran above, so the caption cell always
                ' uses this colour.
                rgbColor = "177,160,199"
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Addl.Subjects", True, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If
                ' The term blocks are first written blank across their whole width, and then the
                ' assessment headers are written over them.
                setCellValues(shXL, "E" & xRow, term1StartCol & xRow, False, True, 10, False, "", True, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "254,229,160"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shXL, term2StartCol & xRow, term2ColSpan & xRow, False, True, 10, False, "", True, rgbColor, False)

                ' initialAssessmentId tracks the current header group. It is set from the first
                ' row of each term before any comparison is made.
                initialAssessmentId = ""
                If chkShowFillColor.Checked = True Then
                    shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(224, 228, 170)
                    shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(254, 229, 160)
                Else
                    shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(255, 255, 255)
                    shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(255, 255, 255)
                End If
                ' These lines reuse drTerm1MarkList and drTerm2MarkList for the additional
                ' assessments, since the scholastic lists are not read after the subject loop.
                ' Select always returns an array, so Length is read here without an IsNothing
                ' check.
                drTerm1MarkList = dtAssessmentsAdditional.Select("TermId=" & gcnstTerm1Id)
                drTerm2MarkList = dtAssessmentsAdditional.Select("TermId=" & gcnstTerm2Id)
                If drTerm1MarkList.Length > 0 Then
                    term1StartColCount = 5
                    ' AssessmentId is stored in a String, so the comparisons below compare the
                    ' text form of the ids.
                    initialAssessmentId = drTerm1MarkList(0).Item("AssessmentId")

                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Worked example of the grouping: rows with AssessmentId 7, 7, 9 give header
                    ' E:F for 7, skip the second 7, and give G:H for 9, leaving the counter at 9
                    ' (I).
                    For i = 0 To drTerm1MarkList.Length - 1
                        If i <> 0 Then
                            ' Consecutive rows with the same AssessmentId share one header cell.
                            ' Only a change from the previous row starts a new two-column cell, so
                            ' repeats must be adjacent to be merged.
                            If initialAssessmentId <> drTerm1MarkList(i).Item("AssessmentId") Then
                                ' Updating the group id before writing means that a later run of
                                ' the same id directly after this one is also merged into this
                                ' header.
                                initialAssessmentId = drTerm1MarkList(i).Item("AssessmentId")
                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, drTerm1MarkList(i).Item("AssessmentShort"), True, rgbColor, False)
                                term1StartColCount = term1StartColCount + 2
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, drTerm1MarkList(i).Item("AssessmentShort"), True, rgbColor, False)
                            term1StartColCount = term1StartColCount + 2
                        End If
                    Next
                End If
                If drTerm2MarkList.Length > 0 Then
                    ' Additional term-2 headers start at term2StartColCount, the same first column
                    ' as the scholastic term-2 block.
                    term1StartColCount = term2StartColCount
                    ' Term 2 restarts the group at its own first row, so an id shared across terms
                    ' still gets a header in each term.
                    initialAssessmentId = drTerm2MarkList(0).Item("AssessmentId")
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "254,229,160"
                    Else
                        rgbColor = "255,255,255"
                    End If

                    For i = 0 To drTerm2MarkList.Length - 1
                        If i <> 0 Then
                            If initialAssessmentId <> drTerm2MarkList(i).Item("AssessmentId") Then
                                initialAssessmentId = drTerm2MarkList(i).Item("AssessmentId")
                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, drTerm2MarkList(i).Item("AssessmentShort"), True, rgbColor, False)
                                term1StartColCount = term1StartColCount + 2
                            End If
                        Else
                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, drTerm2MarkList(i).Item("AssessmentShort"), True, rgbColor, False)
                            term1StartColCount = term1StartColCount + 2
                        End If
                    Next
                End If

                ' assessmentIdValue is the term-1 group id for the body rows. It is set again from
                ' the first term-1 row for every subject.
                Dim assessmentIdValue As String = ""
                Dim stRow As Integer
                Dim endRow As Integer
                ' Worked example: with xRow 20 and 3 additional subjects, stRow is 21 and endRow
                ' is 24. The text format covers rows 21 to 24, while the body rows written are 21
                ' to 23.
                stRow = xRow + 1
                endRow = dtSubjectAdditional.Rows.Count + stRow
                ' Text format is applied to the whole additional-subject body before writing. This
                ' keeps "mark/max" strings such as "18/25" as written.
                shXL.Range("E" & stRow, term2ColSpan & endRow).Cells.NumberFormat = "@"
                ' i indexes the additional subjects, so the assessment loops inside use j.
                For i = 0 To dtSubjectAdditional.Rows.Count - 1
                    xRow += 1
                    ' The option row, matched by CourseSubjectId and admNo, supplies the subject
                    ' name when present. Otherwise the name from dtSubjectAdditional is used.
                    drTerm1StudentMarkList = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(i).Item("CourseSubjectId") & " And AdmissionNo=" & admNo)
                    term1StartColCount = 5
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                        shXL.Range("E" & xRow, term2ColSpan & xRow).Interior.Color = RGB(226, 239, 218)
                    End If
                    If drTerm1StudentMarkList.Length > 0 Then
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, drTerm1StudentMarkList(0).Item("SubjectName"), False, rgbColor, False)
                    Else
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtSubjectAdditional.Rows(i).Item("SubjectName"), False, rgbColor, False)
                    End If
                    If chkShowFillColor.Checked = True Then
                        shXL.Range("E" & xRow, term1StartCol & xRow).Interior.Color = RGB(224, 228, 170)
                        shXL.Range(term2StartCol & xRow, term2ColSpan & xRow).Interior.Color = RGB(254, 229, 160)
                    End If
                    If drTerm1MarkList.Length > 0 Then
                        term1StartColCount = 5
                        ' assessmentIdValue follows the same grouping as the header loop. Cells
                        ' are written only when the id changes, so each cell lines up with its
                        ' header.
                        assessmentIdValue = drTerm1MarkList(0).Item("AssessmentId")
                        For j = 0 To drTerm1MarkList.Length - 1
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If j <> 0 Then
                                If assessmentIdValue <> drTerm1MarkList(j).Item("AssessmentId") Then
                                    assessmentIdValue = drTerm1MarkList(j).Item("AssessmentId")
                                    ' Additional subjects use marks flagged ConsiderPromotion='N'
                                    ' and are matched by CourseSubjectId. They never add to the
                                    ' scholastic totals.
                                    drTerm1StudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & assessmentIdValue & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i).Item("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & gcnstTerm1Id)

                                    If drTerm1StudentMarkDetails.Length > 0 Then
                                        If IsDBNull(drTerm1StudentMarkDetails(0).Item("Attendance")) = True Then
                                            If IsDBNull(drTerm1StudentMarkDetails(0).Item("Mark")) = True Then
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                ' The three modes are tested in this order, so
                                                ' grade-only wins when both boxes are checked. The
                                                ' scholastic block uses the same precedence.
                                                If chkGradeOnly.Checked = True Then
                                                    Dim markValue As Double

                                                    ' Mark is converted to Double, and MaxMark goes
                                                    ' through ourRound before the division that produces
                                                    ' the percentage passed to getGrade.
                                                    markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                    ' The grade is taken from the percentage of this
                                                    ' assessment. For example, 18 out of 25 gives 18 /
                                                    ' 25 × 100 = 72, which is passed to getGrade.
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, getGrade((markValue / ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) * 100)), True, rgbColor, False)
                                                ElseIf chkShowMarkOnly.Checked = True Then
                                                    Dim markValue As Double

                                                    markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                    ' In mark-only mode the cell shows "mark/max", for
                                                    ' example "18/25".
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")), True, rgbColor, False)
                                                Else
                                                    Dim markValue As Double

                                                    markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                    ' In the default mode the cell shows mark, max and
                                                    ' grade, for example "18/25 (B)" when getGrade(72)
                                                    ' returns B.
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) & " (" & getGrade((markValue / ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If ' If IsDBNull(drTerm1StudentMarkDetails(0).Item("Mark")) = True Then
                                        Else
                                            ' An absent mark shows abValue, merged over the two
                                            ' columns of its group, as in the scholastic cells.
                                            If drTerm1StudentMarkDetails(0).Item("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                If chkGradeOnly.Checked = True Then
                                                    Dim markValue As Double

                                                    markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, getGrade((markValue / ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) * 100)), True, rgbColor, False)
                                                ElseIf chkShowMarkOnly.Checked = True Then
                                                    Dim markValue As Double

                                                    markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")), True, rgbColor, False)
                                                Else
                                                    Dim markValue As Double

                                                    markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) & " (" & getGrade((markValue / ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' With no matching row, the merged pair is written blank,
                                        ' and the counter still advances by two below.
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    End If
                                    ' The counter moves by two only after a cell is written, which
                                    ' keeps each body cell under its two-column header.
                                    term1StartColCount = term1StartColCount + 2
                                End If
                            Else
                                ' The first assessment of the group always gets a cell. Later rows
                                ' get one only when the id changes.
                                drTerm1StudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & assessmentIdValue & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & "  And TermId=" & gcnstTerm1Id)

                                If drTerm1StudentMarkDetails.Length > 0 Then
                                    If IsDBNull(drTerm1StudentMarkDetails(0).Item("Attendance")) = True Then
                                        If IsDBNull(drTerm1StudentMarkDetails(0).Item("Mark")) = True Then
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked = True Then
                                                Dim markValue As Double

                                                markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, getGrade((markValue / ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) * 100)), True, rgbColor, False)
                                            ElseIf chkShowMarkOnly.Checked = True Then
                                                Dim markValue As Double

                                                markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")), True, rgbColor, False)
                                            Else
                                                Dim markValue As Double

                                                markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) & " (" & getGrade((markValue / ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) * 100)) & ")", True, rgbColor, False)
                                            End If
                                        End If
                                    Else
                                        If drTerm1StudentMarkDetails(0).Item("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked = True Then
                                                Dim markValue As Double

                                                markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, getGrade((markValue / ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) * 100)), True, rgbColor, False)
                                            ElseIf chkShowMarkOnly.Checked = True Then
                                                Dim markValue As Double

                                                markValue = drTerm1StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")), True, rgbColor, False)
                                            Else
                                                Dim markval As Double

                                                markval = drTerm1StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markval & "/" & ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) & " (" & getGrade((markval / ourRound(drTerm1StudentMarkDetails(0).Item("MaxMark")) * 100)) & ")", True, rgbColor, False)
                                            End If
                                        End If
                                    End If
                                Else
                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                End If
                                term1StartColCount = term1StartColCount + 2
                            End If

                        Next j

                    End If
                    If drTerm2MarkList.Length > 0 Then
                        ' The term-2 body restarts at term2StartColCount, the same column where
                        ' the term-2 additional headers began.
                        term1StartColCount = term2StartColCount
                        ' The term-2 loop reuses initialAssessmentId as its running group id. It
                        ' is reset to this term's first assessment for every subject row.
                        initialAssessmentId = drTerm2MarkList(0).Item("AssessmentId")

                        For j = 0 To drTerm2MarkList.Length - 1

                            If chkShowFillColor.Checked = True Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If j <> 0 Then
                                If initialAssessmentId <> drTerm2MarkList(j).Item("AssessmentId") Then
                                    initialAssessmentId = drTerm2MarkList(j).Item("AssessmentId")
                                    ' initialAssessmentId serves both as the group tracker and as
                                    ' the filter value, so the lookup always uses the id of the
                                    ' group just started.
                                    drTerm2StudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & initialAssessmentId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i).Item("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & gcnstTerm2Id)
                                    If drTerm2StudentMarkDetails.Length > 0 Then
                                        If IsDBNull(drTerm2StudentMarkDetails(0).Item("Attendance")) = True Then
                                            If IsDBNull(drTerm2StudentMarkDetails(0).Item("Mark")) = True Then
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                If chkGradeOnly.Checked = True Then
                                                    Dim markValue As Double

                                                    markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, getGrade((markValue / ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) * 100)), True, rgbColor, False)
                                                ElseIf chkShowMarkOnly.Checked = True Then
                                                    Dim markValue As Double

                                                    markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")), True, rgbColor, False)
                                                Else
                                                    Dim markValue As Double

                                                    markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) & " (" & getGrade((markValue / ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) * 100)) & ")", True, rgbColor, False)

                                                End If
                                            End If
                                        Else
                                            If drTerm2StudentMarkDetails(0).Item("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                If chkGradeOnly.Checked = True Then
                                                    Dim markValue As Double

                                                    markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, getGrade((markValue / ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) * 100)), True, rgbColor, False)
                                                ElseIf chkShowMarkOnly.Checked = True Then
                                                    Dim markValue As Double

                                                    markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")), True, rgbColor, False)
                                                Else
                                                    Dim markValue As Double

                                                    markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) & " (" & getGrade((markValue / ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    End If
                                    term1StartColCount = term1StartColCount + 2
                                End If
                            Else
                                drTerm2StudentMarkDetails = dtStudentMarkDetails.Select("AssessmentId=" & initialAssessmentId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(i).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & " And TermId=" & gcnstTerm2Id)
                                If drTerm2StudentMarkDetails.Length > 0 Then
                                    If IsDBNull(drTerm2StudentMarkDetails(0).Item("Attendance")) = True Then
                                        If IsDBNull(drTerm2StudentMarkDetails(0).Item("Mark")) = True Then
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked = True Then
                                                Dim markValue As Double

                                                markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, getGrade((markValue / ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) * 100)), True, rgbColor, False)
                                            ElseIf chkShowMarkOnly.Checked = True Then
                                                Dim markValue As Double

                                                markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")), True, rgbColor, False)
                                            Else
                                                Dim markValue As Double

                                                markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) & " (" & getGrade((markValue / ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) * 100)) & ")", True, rgbColor, False)
                                            End If
                                        End If
                                    Else
                                        If drTerm2StudentMarkDetails(0).Item("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked = True Then
                                                Dim markValue As Double

                                                markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, getGrade((markValue / ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) * 100)), True, rgbColor, False)
                                            ElseIf chkShowMarkOnly.Checked = True Then
                                                Dim markValue As Double

                                                markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")), True, rgbColor, False)
                                            Else
                                                Dim markValue As Double

                                                markValue = drTerm2StudentMarkDetails(0).Item("Mark")
                                                setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, markValue & "/" & ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) & " (" & getGrade((markValue / ourRound(drTerm2StudentMarkDetails(0).Item("MaxMark")) * 100)) & ")", True, rgbColor, False)
                                            End If
                                        End If
                                    End If
                                Else
                                    setCellValues(shXL, getExcelColumnChar(term1StartColCount) & xRow, getExcelColumnChar(term1StartColCount + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                End If
                                term1StartColCount = term1StartColCount + 2
                            End If
                        Next j
                    End If

                Next i

            End If
        End If


        ' secondStartRow is the last row inside the bordered grid. The name row written below it
        ' falls outside the borders.
        Dim secondStartRow As Integer
        secondStartRow = xRow


        ' The 60 percent point is set once per student, after all rows of this block are written.
        pgbTermRC.Value = 60
        lblProgressPercentage.Text = "60 % of " & name

        ' This grey is passed to xlDrawLines as the border colour.
        rgbColor = "166,166,166"

        ' Borders run from column 3 (C) to the last Term-2 column: 18 is R when newTabulation is
        ' set, 16 is P otherwise. These must match term2ColSpan.
        If newTabulation = True Then
            ' The borders cover every row from firstStartRow, the band row, down to
            ' secondStartRow. This includes the total, rank, attendance and additional rows when
            ' they were written.
            xlDrawLines(shXL, firstStartRow, secondStartRow, 3, 18, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            xlDrawLines(shXL, firstStartRow, secondStartRow, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If
        ' The name row sits one row below the grid. xRow is left on it when the method returns.
        xRow += 1
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            rgbColor = "252,213,180"
        End If
        ' internalFullName is written on its own row merged across C to the last Term-2 column,
        ' below the grid.
        setCellValues(shXL, "C" & xRow, term2ColSpan & xRow, True, False, 10, True, internalFullName, False, rgbColor, False)

    End Sub

End Class
