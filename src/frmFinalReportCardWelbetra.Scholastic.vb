Partial Public Class frmFinalReportCardWelbetra
    Inherits Form

    ''' <summary>
    ''' Writes the combined term-1/term-2 scholastic block from the form-level xRow downward. The
    ''' block holds a spacer, the term banner and caption rows, one row per subject, optional total,
    ''' rank and attendance rows, additional subjects, borders and a closing row. Layout and content
    ''' follow the form's check boxes and radio buttons.
    ''' </summary>
    Private Sub term1_term2_Scholastic(ByVal shXL As Microsoft.Office.Interop.Excel.Worksheet, ByVal name As String, ByVal admNo As String, ByVal innerBorderEnd As String)
        ' Progress moves through 20, 30, 40, 50 and 60. 50 is reached only when the grand-total
        ' rows are written, and 40 is set again for every subject.
        pgbTermRC.Value = 20
        ' The label changes together with each progress step, and name appears only in these label
        ' texts. No worksheet cell uses it.
        lblProgressPercentage.Text = "20 % of " & name
        ' Each array takes the result of a DataTable.Select call. dr3 is reused for several
        ' different lookups in turn: one assessment's mark, the subject-wide term row, and the
        ' lowest-band check on the total row. Its contents therefore always belong to the latest
        ' Select. drStu holds the lowest grade band from dtGrade, not a student row.
        Dim dr1(), dr3(), drStuMark1(), drStuMark2(), drAssessments(), drAssessmentsTerm2(), drStu() As DataRow
        ' These Decimal locals start at zero on each call. dbltermMark1 and dbltermMark2 grow
        ' across the whole subject loop and are read only after it, for the Total Marks cells and
        ' as the percentage numerators. totTerMark1 and totTerMark2 are likewise never reset
        ' between subjects.
        Dim totMark1, totTerMark1, grandTotTotalMark1, grandTotMark1, totMark2, totTerMark2, grandTotTotalMark2, grandTotMark2, dbltermMark1, dbltermMark2 As Decimal

        ' Rank and attendance rows are looked up once per student after the subject loop, with one
        ' array per term.
        Dim drRank1(), drRank2(), drAttendance1(), drAttendance2() As DataRow
        ' These are assigned and read only inside the additional-subject section, which runs only
        ' when both additional tables have rows.
        Dim drAddAssess(), drAddAssessTerm2() As DataRow
        ' assessCol is the running column number where caption and mark cells are written. It is
        ' reset to the term's start column before each term of the caption row and of each subject
        ' row. intStart and rowCount bound the bordered area, and intEnd keeps the term-1 grade
        ' column fixed on the caption row.
        Dim i, j, intStart, intEnd, assessCol, assessColTerm2, rowCount As Integer
        ' These keep the term-2 Total column and the term-2 grade column as placed on the caption
        ' row. Every subject row, the Total Marks row and the Max.Marks row write under the same
        ' captions through them.
        Dim intInPerTotal, intInPerTotal_Term2, intEnd_Term2 As Integer
        ' strGrade receives the grade name looked up in dtGrade for a single assessment cell in
        ' grade-only mode.
        Dim strGrade, strInner, strInner1 As String
        ' These hold each subject's term percentage text for the graph tables. If a term has no
        ' assessments they are never assigned, so every graph row of that term gets an empty
        ' MarkInPer.
        strInner = ""
        strInner1 = ""
        ' These are used only in the additional-subject section. dblMark1 and dblMark2 hold the
        ' raw mark for the "mark/max" text. dblMarkInPer1 and dblMarkInPer2 also hold the raw
        ' mark; the percentage is computed inline when the grade is looked up.
        Dim dblMark1, dblMark2, dblMarkInPer1, dblMarkInPer2 As Double
        ' Every fill, merge, rank cell and attendance cell of this block is addressed through
        ' these letters. The numeric columns set below (assessColTerm2 and the border end) must
        ' change together with them, or the term areas drift apart.
        Dim strBorderEnd, strTermCell, strTermCell2 As String

        ' With newTabulation, term 1 spans E..K and term 2 spans L..R; otherwise the spans are
        ' E..J and K..P. strTermCell must match assessColTerm2 below (L = 12, K = 11), and
        ' strTermCell2 must match the border end column at the end (18 or 16).
        If newTabulation Then
            ' strBorderEnd is the last term-1 column, strTermCell the first term-2 column, and
            ' strTermCell2 the last term-2 column.
            strBorderEnd = "K"
            strTermCell = "L"
            strTermCell2 = "R"
        Else
            strBorderEnd = "J"
            strTermCell = "K"
            strTermCell2 = "P"
        End If

        ' A thin spacer row separates this block from the rows above it; xRow then moves to the
        ' banner row.
        shXL.Rows(xRow).RowHeight = 2.25
        ' xRow is form-level and shared with the code that writes the rest of the sheet. Every row
        ' this method adds increments it before writing, so on return it points at the closing
        ' row.
        xRow += 1
        ' rgbColor is a form-level colour string passed to setCellValues on each write. It is
        ' reassigned right before most writes, so each cell takes the colour chosen just before
        ' it. With fill off, an empty string is passed here.
        If Not chkShowFillColor.Checked Then
            rgbColor = ""
        Else
            ' With fill on, the whole banner row from C to the last term-2 column gets a
            ' background before any label is written on it.
            shXL.Range("C" & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(228, 223, 236)
            rgbColor = "228, 223, 236"
        End If
        ' First row of the block; the borders drawn at the end start here.
        intStart = xRow

        ' Column C of the banner row is filled whatever the fill setting.
        shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        ' rgbColor is replaced here, so the "Part 1-Scholastic" label always gets this colour,
        ' with or without the fill option.
        rgbColor = "177,160,199"
        ' The label goes into column D alone. Column C keeps the interior colour set just above.
        setCellValues(shXL, "D" & CStr(xRow), "D" & CStr(xRow), True, True, 10, False, "Part 1-Scholastic", False, rgbColor, False)

        ' Each term has its own banner colour when fill is on, and white otherwise. The banner
        ' text is spread over that term's whole column span.
        If chkShowFillColor.Checked Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255, 255, 255"
        End If
        ' The term-1 banner covers E to strBorderEnd, so its width follows the newTabulation
        ' choice above.
        setCellValues(shXL, "E" & CStr(xRow), strBorderEnd & CStr(xRow), True, False, 11, True, "Term-1", False, rgbColor, False)
        If chkShowFillColor.Checked Then
            rgbColor = "253,203,61"
        Else
            rgbColor = "255, 255, 255"
        End If
        ' The term-2 banner covers strTermCell to strTermCell2, the same span the term-2 captions,
        ' ranks and attendance use below.
        setCellValues(shXL, strTermCell & CStr(xRow), strTermCell2 & CStr(xRow), True, False, 11, True, "Term-2", False, rgbColor, False)

        ' Caption row. Its height of 38 leaves room for the two-line captions built below.
        xRow += 1
        ' Only column E is set to wrap here. The other two-line captions rely on the taller row
        ' and on setCellValues.
        shXL.Range("E" & xRow, "E" & xRow).Cells.WrapText = True
        If chkShowFillColor.Checked Then
            rgbColor = "231,227,249"
        Else
            rgbColor = "255, 255, 255"
        End If
        shXL.Rows(xRow).RowHeight = 38

        ' The Subject caption spans C and D, the same two columns that hold each subject name
        ' below.
        setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "Subject", False, rgbColor, False)

        ' Term-1 columns always start at E (5). Term-2 columns start at a fixed column, not after
        ' the last term-1 column. So the term-1 assessments plus their two total/grade columns
        ' must fit inside E..strBorderEnd, or they overwrite the term-2 block. Example without
        ' newTabulation: E..J is 6 columns, so at most 4 term-1 assessments fit. With
        ' newTabulation, E..K allows 5.
        assessCol = 5
        If newTabulation Then
            assessColTerm2 = 12
        Else
            assessColTerm2 = 11
        End If

        ' The caption row is painted term by term: 224,228,170 marks term-1 cells and 254,229,160
        ' marks term-2 cells. The same pair recurs on the subject, rank, attendance and additional
        ' rows, and white replaces both when fill is off.
        If chkShowFillColor.Checked Then
            shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(224, 228, 170)
            shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(254, 229, 160)
        Else
            shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
            shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
        End If
        ' With no assessment rows, drAssessments and drAssessmentsTerm2 stay Nothing. No mark
        ' columns are then written for any subject, and the per-subject code tests for Nothing for
        ' this reason.
        If dtAssessments.Rows.Count > 0 Then
            ' Select returns the matching rows in table order, and each subject row walks this
            ' same array. Every mark therefore lands under its own assessment's caption. The term
            ' id is placed unquoted in the filter text.
            drAssessments = dtAssessments.Select("TermId=" & gcnstTerm1Id)

            ' With no term-1 assessments the array is empty rather than Nothing. The subject rows
            ' then skip term 1, and intEnd and intInPerTotal stay 0.
            If drAssessments.Length > 0 Then
                If chkShowFillColor.Checked Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If
                ' Grade-only captions carry just the short name, without the bracketed maximum
                ' mark.
                If chkGradeOnly.Checked Then
                    For i = 0 To drAssessments.Length - 1
                        ' getExcelColumnChar turns the running column number into the letter used
                        ' in the address. The start and end address are the same cell, so each
                        ' assessment takes exactly one column.
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, True, 10, True, drAssessments(i)("AssessmentShort"), True, rgbColor, False)
                        If drAssessments(i)("AssessmentType") = "E" Then
                        End If
                        assessCol = assessCol + 1
                    Next
                    setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol + 1) & xRow, True, True, 10, True, "Grade", True, rgbColor, False)
                    intEnd = assessCol
                    ' assessCol moves past both Grade columns, but term 2 restarts at its own
                    ' fixed column below, so this value is not read again for term 1.
                    assessCol = assessCol + 2
                Else
                    ' In the marks modes each caption also shows its maximum mark in brackets on a
                    ' second line.
                    For i = 0 To drAssessments.Length - 1
                        ' Caption is the short name, with the maximum mark through getTwoDecimals
                        ' on a second line.
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, True, 10, True, drAssessments(i)("AssessmentShort") & vbNewLine & " (" & getTwoDecimals(drAssessments(i)("MaxMark")) & ")", True, rgbColor, False)
                        If drAssessments(i)("AssessmentType") = "E" Then
                        End If
                        assessCol = assessCol + 1
                    Next
                    ' Marks-only: Total is merged over two columns and there is no grade column,
                    ' so intEnd is not assigned. Otherwise Total and "Gr." take one column each.
                    ' Example: 3 assessments, then Total at H (intInPerTotal = 8) and Gr. at I
                    ' (intEnd = 9).
                    If chkShowMarkOnly.Checked Then
                        ' term1Total is the maximum of one subject's term-1 total. The same value
                        ' times the subject count becomes the divisor of the term-1 percentage.
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol + 1) & xRow, True, True, 10, True, "Total" & vbNewLine & " (" & term1Total & ")", True, rgbColor, False)
                        ' intInPerTotal keeps the first of the two merged Total columns. Each
                        ' subject row writes its TermMark into this same pair, and the Total Marks
                        ' and Max.Marks rows write there too.
                        intInPerTotal = assessCol
                        assessCol = assessCol + 2
                    Else
                        ' Marks-and-grade mode: Total takes one column and Gr. the next. Each
                        ' subject row later writes TermMark at intInPerTotal and the grade at
                        ' intEnd.
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, True, 10, True, "Total" & vbNewLine & " (" & term1Total & ")", True, rgbColor, False)
                        intInPerTotal = assessCol
                        assessCol = assessCol + 1
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, True, 10, True, "Gr.", True, rgbColor, False)
                        intEnd = assessCol
                        assessCol = assessCol + 1
                    End If
                End If
            End If
            ' Term 2 is selected whether or not term 1 had assessments. An empty result leaves the
            ' term-2 captions unwritten and makes every subject row skip term 2, even though the
            ' array is not Nothing.
            drAssessmentsTerm2 = dtAssessments.Select("TermId=" & gcnstTerm2Id)
            If drAssessmentsTerm2.Length > 0 Then
                If chkShowFillColor.Checked Then
                    rgbColor = "254,229,160"
                Else
                    rgbColor = "255,255,255"
                End If
                ' Term-2 captions begin at the fixed term-2 start column.
                assessCol = assessColTerm2

                ' Grade-only term-2 captions mirror term 1: short names, then a Grade caption
                ' merged over two columns.
                If chkGradeOnly.Checked Then
                    For i = 0 To drAssessmentsTerm2.Length - 1
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, True, 10, True, drAssessmentsTerm2(i)("AssessmentShort"), True, rgbColor, False)
                        If drAssessmentsTerm2(i)("AssessmentType") = "E" Then
                        End If
                        assessCol = assessCol + 1
                    Next
                    ' As in term 1, intEnd_Term2 is the first of the two merged Grade columns.
                    ' intInPerTotal_Term2 is assigned only in the marks modes.
                    setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol + 1) & xRow, True, True, 10, True, "Grade", True, rgbColor, False)
                    ' Example with newTabulation: three term-2 assessments fill L to N, so Grade
                    ' covers O and P and intEnd_Term2 is 15.
                    intEnd_Term2 = assessCol
                Else
                    For i = 0 To drAssessmentsTerm2.Length - 1
                        ' The term-2 caption puts two spaces before the bracketed maximum where
                        ' term 1 puts one. Otherwise the content is the same.
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, True, 10, True, drAssessmentsTerm2(i)("AssessmentShort") & vbNewLine & "  (" & getTwoDecimals(drAssessmentsTerm2(i)("MaxMark")) & ")", True, rgbColor, False)
                        If drAssessmentsTerm2(i)("AssessmentType") = "E" Then
                        End If
                        assessCol = assessCol + 1
                    Next
                    If chkShowMarkOnly.Checked Then
                        ' Unlike term 1, the term-2 Total caption has no line break before the
                        ' bracketed term2Total.
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol + 1) & xRow, True, True, 10, True, "Total (" & term2Total & ")", True, rgbColor, False)
                        ' intInPerTotal_Term2 is the first of the two merged term-2 Total columns.
                        ' The subject, Total Marks and Max.Marks rows all merge the same pair.
                        intInPerTotal_Term2 = assessCol
                        assessCol = assessCol + 2
                    Else
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, True, 10, True, "Total (" & term2Total & ")", True, rgbColor, False)
                        ' Example without newTabulation: four assessments fill K to N, Total goes
                        ' to O (15) and Gr. to P (16). P is also strTermCell2, so the term-2 block
                        ' ends exactly at the border.
                        intInPerTotal_Term2 = assessCol
                        assessCol = assessCol + 1
                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, True, 10, True, "Gr.", True, rgbColor, False)
                        intEnd_Term2 = assessCol
                    End If
                End If
            End If
        End If

        ' The caption row is complete; the subject rows follow directly beneath it.
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & name
        ' One worksheet row per subject in dtSubjects, in table order.
        For j = 0 To dtSubjects.Rows.Count - 1

            ' dtGrade is reloaded for each subject, and grade ids on mark rows are resolved
            ' against it.
            dtGrade = getGrade()
            ' admNo is placed unquoted in every filter in this method, so it must read as a number
            ' in DataColumn expression syntax.
            dr1 = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(j)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
            ' Each subject gets exactly one worksheet row, directly under the captions or the
            ' previous subject.
            xRow += 1

            ' With fill off, no interior colour is set on this row's mark areas. Only the colour
            ' string passed to setCellValues applies.
            If Not chkShowFillColor.Checked Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            ' With fill on, both term spans take their term colours before any cell of the row is
            ' written.
            If chkShowFillColor.Checked Then
                shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(224, 228, 170)
                shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(254, 229, 160)
            End If
            ' A matching option row supplies the subject name and the keys for the graph values.
            ' Without one, the name comes from dtSubjects and the graph values are matched by
            ' subject name.
            If dr1.Length > 0 Then
                ' The subject name spans C and D beside its marks.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, dr1(0)("SubjectName"), False, rgbColor, False)
                ' The graph-value lookup uses both the CourseSubjectId and the SubjectId of the
                ' option row. Each passes through strSQL before it is placed in the filter text.
                drStuMark1 = dtGraphValuesTerm1.Select("CourseSubjectId=" & strSQL(dr1(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(dr1(0)("SubjectId")))
                drStuMark2 = dtGraphValuesTerm2.Select("CourseSubjectId=" & strSQL(dr1(0)("CourseSubjectId")) & " And SubjectId=" & strSQL(dr1(0)("SubjectId")))
            Else
                ' The fallback name comes straight from the current dtSubjects row.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, dtSubjects.Rows(j)("SubjectName"), False, rgbColor, False)
                ' With matching by SubjectName, two subjects of the same name find the same graph
                ' rows, and only the first match is read when the graph tables are filled.
                drStuMark1 = dtGraphValuesTerm1.Select("SubjectName=" & strSQL(dtSubjects.Rows(j)("SubjectName")))
                drStuMark2 = dtGraphValuesTerm2.Select("SubjectName=" & strSQL(dtSubjects.Rows(j)("SubjectName")))

            End If

            ' Mark cells restart at E on every subject row.
            assessCol = 5
            ' The Nothing test covers the case where dtAssessments had no rows and Select never
            ' ran.
            If Not IsNothing(drAssessments) Then
                ' Term-1 mark cells are written only when the term has assessments. Otherwise this
                ' row's term-1 span keeps only its fill.
                If drAssessments.Length > 0 Then
                    If Not chkShowFillColor.Checked Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "224,228,170"
                    End If
                    assessCol = 5
                    ' One cell per assessment, in caption order. assessCol advances by one on
                    ' every path, so a missing row, an empty mark or an absence still holds its
                    ' column.
                    For i = 0 To drAssessments.Length - 1

                        ' Only promotional (ConsiderPromotion 'Y') term-1 marks for this
                        ' assessment, subject and student are used, and only the first matching
                        ' row is read.
                        dr3 = dtStudentMarkDetails.Select("AssessmentId=" & drAssessments(i)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(j)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm1Id)
                        ' This dr3 serves only this one assessment. After the loop it is replaced
                        ' by the subject-wide term lookup.
                        If dr3.Length > 0 Then
                            ' Grade-only mode: each cell shows a grade name resolved from
                            ' AssessmentGradeId, never the raw mark.
                            If chkGradeOnly.Checked Then
                                ' A DBNull attendance shows the mark, or in grade-only mode its
                                ' grade. 'A' shows abValue. Any other attendance value also shows
                                ' the mark or grade.
                                If IsDBNull(dr3(0)("Attendance")) Then
                                    If IsDBNull(dr3(0)("Mark")) Then
                                        ' A DBNull mark leaves the cell empty.
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    Else
                                        strGrade = ""
                                        ' A mark without a grade id yields an empty cell even
                                        ' though the mark exists.
                                        If Not IsDBNull(dr3(0)("AssessmentGradeId")) Then

                                            ' AssessmentGradeId is converted to Integer so the
                                            ' dtGrade filter receives a plain number.
                                            Dim intGradeId As Integer = dr3(0)("AssessmentGradeId")
                                            ' The grade id must exist in dtGrade. An unmatched id
                                            ' yields an empty array, and indexing it throws.
                                            strGrade = dtGrade.Select("GradeId=" & intGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        End If
                                    End If
                                Else
                                    ' Attendance is compared with the single letter "A". Any other
                                    ' value takes the grade path and, for type "E", adds to
                                    ' totTerMark1.
                                    If dr3(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        strGrade = ""
                                        If Not IsDBNull(dr3(0)("AssessmentGradeId")) Then
                                            Dim intGradeId As Integer = dr3(0)("AssessmentGradeId")
                                            strGrade = dtGrade.Select("GradeId=" & intGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        End If
                                        ' Only 'E' type assessments with an attendance value other
                                        ' than 'A' add to totTerMark1.
                                        If drAssessments(i)("AssessmentType") = "E" Then
                                            totTerMark1 = totTerMark1 + Val(dr3(0)("Mark"))
                                        End If
                                    End If
                                End If
                                ' Grade-only paths advance the column here, once per assessment
                                ' that has a mark row.
                                assessCol = assessCol + 1
                            Else
                                ' Marks modes: the cell shows the mark as returned by
                                ' getOriginalVal, abValue for "A", and empty for a DBNull mark.
                                If IsDBNull(dr3(0)("Attendance")) Then
                                    If IsDBNull(dr3(0)("Mark")) Then
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, getOriginalVal(dr3(0)("Mark")), True, rgbColor, False)
                                    End If
                                Else
                                    ' An absence shows abValue in place of a mark, and nothing is
                                    ' added to totTerMark1.
                                    If dr3(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        ' The "E" rule for totTerMark1 holds here as in grade-only
                                        ' mode. The mark is added only on this path, not on the
                                        ' DBNull-attendance path above.
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, getOriginalVal(dr3(0)("Mark")), True, rgbColor, False)
                                        If drAssessments(i)("AssessmentType") = "E" Then
                                            totTerMark1 = totTerMark1 + Val(dr3(0)("Mark"))
                                        End If
                                    End If
                                End If
                                assessCol = assessCol + 1
                            End If
                        Else
                            ' With no mark row the cell is written empty and the column still
                            ' advances, keeping later assessments under their captions.
                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                            assessCol = assessCol + 1
                        End If
                    Next


                    ' Term-level figures (TermMark, TermMarkInPer, TermGrade, PromotionGrade) come
                    ' from the first promotional term-1 row of this subject, whatever its
                    ' assessment. They must therefore carry the same values on every assessment
                    ' row of that subject and term.
                    dr3 = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(j)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm1Id)
                    ' Grade-only mode has no Total caption. This block therefore writes the Total
                    ' cell only in the marks modes, while the grade-only block below handles the
                    ' grade.
                    If Not chkGradeOnly.Checked Then
                        If dr3.Length > 0 Then
                            If chkShowMarkOnly.Checked Then
                                ' The merge over two columns matches the two-column Total caption
                                ' of marks-only mode.
                                setCellValues(shXL, getExcelColumnChar(intInPerTotal) & xRow, getExcelColumnChar(intInPerTotal + 1) & xRow, True, False, 10, True, getOriginalVal(dr3(0)("TermMark")), True, rgbColor, False)
                                ' dbltermMark1 sums TermMark over all subjects. It becomes the
                                ' Total Marks cell and the numerator of the term-1 percentage.
                                dbltermMark1 += Val(dr3(0)("TermMark"))
                                ' An empty strInner leaves this subject's MarkInPer empty in the
                                ' term-1 graph table.
                                If IsDBNull(dr3(0)("TermMarkInPer")) Then
                                    strInner = ""
                                Else
                                    ' The rounded term percentage goes to the graph table's
                                    ' MarkInPer, not to the worksheet.
                                    strInner = ourRound(dr3(0)("TermMarkInPer"))
                                End If
                            Else
                                ' In marks-and-grade mode, TermMark fills the single Total column.
                                ' The grade is written in its own block further down.
                                setCellValues(shXL, getExcelColumnChar(intInPerTotal) & xRow, getExcelColumnChar(intInPerTotal) & xRow, True, False, 10, True, getOriginalVal(dr3(0)("TermMark")), True, rgbColor, False)
                                dbltermMark1 += Val(dr3(0)("TermMark"))
                                If IsDBNull(dr3(0)("TermMarkInPer")) Then
                                    strInner = ""
                                Else
                                    strInner = ourRound(dr3(0)("TermMarkInPer"))
                                End If
                            End If

                        Else
                            ' With no term-1 row for this subject, the Total cell is written empty
                            ' and nothing is added to dbltermMark1. The divisor, built from
                            ' promotionalSubjectCount, is unchanged by this.
                            If chkShowMarkOnly.Checked Then
                                setCellValues(shXL, getExcelColumnChar(intInPerTotal) & xRow, getExcelColumnChar(intInPerTotal + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                strInner = ""
                            Else
                                setCellValues(shXL, getExcelColumnChar(intInPerTotal) & xRow, getExcelColumnChar(intInPerTotal) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                strInner = ""
                            End If
                        End If
                    End If

                    ' Grade-only mode: the grade fills both Grade columns, intEnd and intEnd + 1,
                    ' as on the caption row.
                    If chkGradeOnly.Checked Then
                        If dr3.Length > 0 Then
                            ' TermMark is summed even in grade-only mode, because the grade-only
                            ' branch after the loop computes the term-1 percentage from
                            ' dbltermMark1.
                            dbltermMark1 += Val(dr3(0)("TermMark"))
                            If rdbPromotionGrade.Checked Then
                                ' The grade is merged over intEnd and intEnd + 1 to match the
                                ' two-column Grade caption. The radio button picks PromotionGrade
                                ' or TermGrade, and DBNull prints as empty.
                                setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd + 1) & xRow, True, False, 10, True, IIf(IsDBNull(dr3(0)("PromotionGrade")), "", dr3(0)("PromotionGrade")), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd + 1) & xRow, True, False, 10, True, IIf(IsDBNull(dr3(0)("TermGrade")), "", dr3(0)("TermGrade")), True, rgbColor, False)
                            End If

                            ' The term percentage text still goes to the graph table in grade-only
                            ' mode, so the graph does not depend on the display mode.
                            If IsDBNull(dr3(0)("TermMarkInPer")) Then
                                strInner = ""
                            Else
                                strInner = ourRound(dr3(0)("TermMarkInPer"))
                            End If
                        Else
                            ' With no term-1 row, the merged Grade cell is written empty and
                            ' MarkInPer is cleared.
                            setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                            strInner = ""
                        End If
                    Else
                        ' Marks-only mode has no grade column, so nothing is written at intEnd.
                        If Not chkShowMarkOnly.Checked Then
                            ' Marks-and-grade mode: the single Gr. cell at intEnd shows
                            ' PromotionGrade or TermGrade, as the radio button selects, and empty
                            ' when that value is DBNull.
                            If dr3.Length > 0 Then
                                If rdbPromotionGrade.Checked Then
                                    setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd) & xRow, False, False, 10, True, IIf(IsDBNull(dr3(0)("PromotionGrade")), "", dr3(0)("PromotionGrade")), True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd) & xRow, False, False, 10, True, IIf(IsDBNull(dr3(0)("TermGrade")), "", dr3(0)("TermGrade")), True, rgbColor, False)
                                End If
                            Else
                                ' With no term-1 row, the Gr. cell is still written, empty.
                                setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd) & xRow, False, False, 10, True, "", True, rgbColor, False)
                            End If
                        End If


                    End If
                End If
            End If
            ' Term 2 repeats the term-1 flow against drAssessmentsTerm2, with its own colour and
            ' starting at the fixed term-2 column.
            If Not IsNothing(drAssessmentsTerm2) Then

                If drAssessmentsTerm2.Length > 0 Then
                    If Not chkShowFillColor.Checked Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "254,229,160"
                    End If
                    ' Term-2 cells restart at assessColTerm2 on every subject row, however many
                    ' term-1 columns were used.
                    assessCol = assessColTerm2
                    For i = 0 To drAssessmentsTerm2.Length - 1

                        ' Same lookup as term 1, against term-2 rows.
                        dr3 = dtStudentMarkDetails.Select("AssessmentId=" & drAssessmentsTerm2(i)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(j)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                        ' Here the grade-only test sits outside the row check, the reverse of term
                        ' 1. Each case ends with the same cell content and column advance.
                        If chkGradeOnly.Checked Then
                            If dr3.Length > 0 Then
                                If IsDBNull(dr3(0)("Attendance")) Then
                                    If IsDBNull(dr3(0)("Mark")) Then
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    Else
                                        strGrade = ""
                                        If Not IsDBNull(dr3(0)("AssessmentGradeId")) Then
                                            Dim intGradeId As Integer = dr3(0)("AssessmentGradeId")
                                            ' As in term 1, the grade id must exist in dtGrade,
                                            ' because the first element of the result is read
                                            ' directly.
                                            strGrade = dtGrade.Select("GradeId=" & intGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        End If
                                    End If
                                Else
                                    ' An absence shows abValue. Any other non-null attendance
                                    ' value shows the grade and, for type "E", adds the mark to
                                    ' totTerMark2.
                                    If dr3(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        strGrade = ""
                                        If Not IsDBNull(dr3(0)("AssessmentGradeId")) Then
                                            Dim intGradeId As Integer = dr3(0)("AssessmentGradeId")
                                            strGrade = dtGrade.Select("GradeId=" & intGradeId)(0)("GradeName")
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, strGrade, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                        End If
                                        If drAssessmentsTerm2(i)("AssessmentType") = "E" Then
                                            totTerMark2 = totTerMark2 + Val(dr3(0)("Mark"))
                                        End If
                                    End If
                                End If
                                ' The column advances once per assessment, keeping term-2 marks
                                ' under their captions.
                                assessCol = assessCol + 1
                            Else
                                setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                assessCol = assessCol + 1
                            End If
                        Else
                            ' Marks modes: the mark comes through getOriginalVal, abValue is shown
                            ' for "A", and the cell is empty when the mark or the row is missing.
                            If dr3.Length > 0 Then
                                If IsDBNull(dr3(0)("Attendance")) Then
                                    If IsDBNull(dr3(0)("Mark")) Then
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, getOriginalVal(dr3(0)("Mark")), True, rgbColor, False)
                                    End If
                                Else
                                    If dr3(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, getOriginalVal(dr3(0)("Mark")), True, rgbColor, False)
                                        If drAssessmentsTerm2(i)("AssessmentType") = "E" Then
                                            totTerMark2 = totTerMark2 + Val(dr3(0)("Mark"))
                                        End If
                                    End If
                                End If
                                assessCol = assessCol + 1
                            Else
                                setCellValues(shXL, getExcelColumnChar(assessCol) & xRow, getExcelColumnChar(assessCol) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                assessCol = assessCol + 1
                            End If
                        End If
                    Next
                    ' Term-2 figures also come from the first promotional row of the subject.
                    dr3 = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(j)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                    ' Unlike term 1, the term-2 Total cell and grade cell are handled in one block
                    ' per mode.
                    If chkGradeOnly.Checked Then
                        If dr3.Length > 0 Then
                            ' In grade-only mode TermMark is still added to dbltermMark2 here.
                            dbltermMark2 += Val(dr3(0)("TermMark"))
                            If IsDBNull(dr3(0)("TermMarkInPer")) Then
                                strInner1 = ""
                            Else
                                strInner1 = ourRound(dr3(0)("TermMarkInPer"))
                            End If

                            ' The grade merges over intEnd_Term2 and the column after it, matching
                            ' the two-column Grade caption.
                            If rdbPromotionGrade.Checked Then
                                setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2 + 1) & xRow, True, False, 10, True, IIf(IsDBNull(dr3(0)("PromotionGrade")), "", dr3(0)("PromotionGrade")), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2 + 1) & xRow, True, False, 10, True, IIf(IsDBNull(dr3(0)("TermGrade")), "", dr3(0)("TermGrade")), True, rgbColor, False)
                            End If
                        Else
                            ' With no term-2 row, the merged Grade cell is written empty and
                            ' MarkInPer for term 2 is cleared.
                            setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2 + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                            strInner1 = ""
                        End If

                    Else
                        ' Marks modes: the Total cell takes TermMark, and dbltermMark2 grows only
                        ' when a term-2 row exists.
                        If dr3.Length > 0 Then
                            If chkShowMarkOnly.Checked Then
                                ' Marks-only mode: TermMark spans the two merged Total columns,
                                ' and no grade is written for term 2.
                                setCellValues(shXL, getExcelColumnChar(intInPerTotal_Term2) & xRow, getExcelColumnChar(intInPerTotal_Term2 + 1) & xRow, True, False, 10, True, getOriginalVal(dr3(0)("TermMark")), True, rgbColor, False)
                                dbltermMark2 += Val(dr3(0)("TermMark"))
                                If IsDBNull(dr3(0)("TermMarkInPer")) Then
                                    strInner1 = ""
                                Else
                                    strInner1 = ourRound(dr3(0)("TermMarkInPer"))
                                End If
                            Else
                                ' Marks-and-grade mode: TermMark goes into the single Total column
                                ' at intInPerTotal_Term2.
                                setCellValues(shXL, getExcelColumnChar(intInPerTotal_Term2) & xRow, getExcelColumnChar(intInPerTotal_Term2) & xRow, False, False, 10, True, getOriginalVal(dr3(0)("TermMark")), True, rgbColor, False)
                                dbltermMark2 += Val(dr3(0)("TermMark"))
                                If IsDBNull(dr3(0)("TermMarkInPer")) Then
                                    strInner1 = ""
                                Else
                                    strInner1 = ourRound(dr3(0)("TermMarkInPer"))
                                End If
                                ' The term-2 grade is written right after its Total, in the same
                                ' branch. Term 1 writes its grade in a separate block after its
                                ' Total.
                                If rdbPromotionGrade.Checked Then
                                    setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2) & xRow, False, False, 10, True, IIf(IsDBNull(dr3(0)("PromotionGrade")), "", dr3(0)("PromotionGrade")), True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2) & xRow, False, False, 10, True, IIf(IsDBNull(dr3(0)("TermGrade")), "", dr3(0)("TermGrade")), True, rgbColor, False)
                                End If
                            End If
                        Else
                            If chkShowMarkOnly.Checked Then
                                ' Marks-only mode with no term-2 row: only the merged Total cell
                                ' is written, empty.
                                setCellValues(shXL, getExcelColumnChar(intInPerTotal_Term2) & xRow, getExcelColumnChar(intInPerTotal_Term2 + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                strInner1 = ""
                            Else
                                ' With no term-2 row in marks-and-grade mode, both the Total and
                                ' the Gr. cells are written empty.
                                setCellValues(shXL, getExcelColumnChar(intInPerTotal_Term2) & xRow, getExcelColumnChar(intInPerTotal_Term2) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2) & xRow, False, False, 10, True, "", True, rgbColor, False)
                                strInner1 = ""
                            End If
                        End If
                    End If
                End If
            End If
            ' Progress is set back to 40 on every subject, so the bar does not grow inside the
            ' loop.
            pgbTermRC.Value = 40
            lblProgressPercentage.Text = "40  % of " & name

            ' Both graph tables get one row per subject and are indexed with the term-1 row count.
            ' They must enter this method with equal row counts, or term-2 values land on another
            ' row or past the end.
            dtGraphTerm1.Rows.Add()
            ' A row is appended to each graph table for every subject, whatever marks were found.
            ' The graph rows therefore follow the subject order of this call.
            dtGraphTerm2.Rows.Add()

            ' Example: if dtGraphTerm1 held 3 rows before this subject, nRowCount is 3, and row 3
            ' of both graph tables is filled for it.
            Dim nRowCount As Integer = dtGraphTerm1.Rows.Count - 1


            ' MaxPer and AvgPer take MaxMark and AvgMark from the graph value row. Without a row
            ' they are empty strings, and the name falls back to the option row's or dtSubjects'
            ' ShortName.
            If drStuMark1.Length > 0 Then
                ' The graph's SubjectName is the short name from the graph value row, not the full
                ' name written on the sheet.
                dtGraphTerm1.Rows(nRowCount)("SubjectName") = drStuMark1(0)("ShortName")
                dtGraphTerm1.Rows(nRowCount)("MaxPer") = drStuMark1(0)("MaxMark")
                dtGraphTerm1.Rows(nRowCount)("AvgPer") = drStuMark1(0)("AvgMark")
            Else
                If dr1.Length > 0 Then
                    dtGraphTerm1.Rows(nRowCount)("SubjectName") = dr1(0)("ShortName")
                Else
                    dtGraphTerm1.Rows(nRowCount)("SubjectName") = dtSubjects.Rows(j)("ShortName")
                End If
                dtGraphTerm1.Rows(nRowCount)("MaxPer") = ""
                dtGraphTerm1.Rows(nRowCount)("AvgPer") = ""
            End If
            ' MarkInPer receives strInner, a String holding the text from ourRound, or an empty
            ' string.
            dtGraphTerm1.Rows(nRowCount)("MarkInPer") = strInner
            ' The term-2 graph row follows the same name and range rules against drStuMark2.
            If drStuMark2.Length > 0 Then
                dtGraphTerm2.Rows(nRowCount)("SubjectName") = drStuMark2(0)("ShortName")
                dtGraphTerm2.Rows(nRowCount)("MaxPer") = drStuMark2(0)("MaxMark")
                dtGraphTerm2.Rows(nRowCount)("AvgPer") = drStuMark2(0)("AvgMark")
            Else
                If dr1.Length > 0 Then
                    dtGraphTerm2.Rows(nRowCount)("SubjectName") = dr1(0)("ShortName")
                Else
                    dtGraphTerm2.Rows(nRowCount)("SubjectName") = dtSubjects.Rows(j)("ShortName")
                End If
                dtGraphTerm2.Rows(nRowCount)("MaxPer") = ""
                dtGraphTerm2.Rows(nRowCount)("AvgPer") = ""
            End If
            ' strInner1 carries the term-2 percentage text set in this subject's term-2 block.
            dtGraphTerm2.Rows(nRowCount)("MarkInPer") = strInner1

        Next

        ' Total and Max.Marks rows appear only in the marks modes with Grand Total checked. In
        ' grade-only mode the percentages and grades are still computed below, but no cell is
        ' written.
        If Not chkGradeOnly.Checked Then
            ' Grand Total adds two rows below the subjects: Total Marks, then Max.Marks.
            If chkShowGrandTotal.Checked Then
                xRow += 1
                If Not chkShowFillColor.Checked Then
                    rgbColor = "255,255,255"
                Else
                    rgbColor = "248,203,173"
                    ' With fill on, the Total Marks row gets one colour across both terms. With
                    ' fill off, white reaches its cells only through setCellValues.
                    shXL.Range("C" & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(248, 203, 173)
                End If
                ' The label spans C and D, like the subject names above it.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Total Marks", False, rgbColor, False)

                ' A zero subject count or a zero hfTotal skips the whole term-1 total. The
                ' percentage divides by promotionalSubjectCount * term1Total. Example: 5 subjects,
                ' term1Total 100 and TermMarks totalling 412 give 412 / 500 * 100 = 82.4.
                totMark1 = promotionalSubjectCount * hfTotal
                ' grandTotTotalMark1 is both the percentage divisor and the value shown on the
                ' Max.Marks row.
                grandTotTotalMark1 = promotionalSubjectCount * term1Total
                ' The guard tests hfTotal through totMark1, not the divisor. The division below
                ' needs promotionalSubjectCount and term1Total to be non-zero.
                If totMark1 <> 0 Then
                    If chkShowMarkOnly.Checked Then
                        ' The term-1 sum of TermMark goes under the Total caption, merged over two
                        ' columns in marks-only mode.
                        setCellValues(shXL, getExcelColumnChar(intInPerTotal) & xRow, getExcelColumnChar(intInPerTotal + 1) & xRow, True, True, 10, True, dbltermMark1, True, rgbColor, False)
                    Else
                        setCellValues(shXL, getExcelColumnChar(intInPerTotal) & xRow, getExcelColumnChar(intInPerTotal) & xRow, False, True, 10, True, dbltermMark1, True, rgbColor, False)
                    End If

                    ' Decimal arithmetic keeps the example exact: 412 / 500 = 0.824, and times 100
                    ' that is 82.4.
                    grandTotMark1 = (dbltermMark1 / grandTotTotalMark1) * 100

                    ' The percentage and its grade are kept in form-level fields. They are set
                    ' both here and in the grade-only branch.
                    grandTerm1Per = grandTotMark1
                    ' getGrade with a percentage returns a grade name, while getGrade with no
                    ' argument returns the grade table. Both forms are used in this method.
                    term1GrandGrade = getGrade(grandTotMark1)

                    ' Marks-only mode has no grade column, so no grade is written on the total
                    ' row.
                    If Not chkShowMarkOnly.Checked Then
                        If chkShowPromotionGrade.Checked Then

                            ' A lowest-grade override applies here. The lowest band is the dtGrade
                            ' row with the smallest MinPercentage. If any promotional term-1 row
                            ' of this student carries that band (PromotionGradeId or TermGradeId,
                            ' per the radio button), the total row shows that band's name.
                            ' Otherwise it shows the grade of the overall percentage. If dtGrade
                            ' is empty, minPer becomes 0, the band lookup finds nothing and the
                            ' grade cell is not written.
                            If rdbPromotionGrade.Checked Then
                                ' dtGrade is fetched again before the lookup, so the band comes
                                ' from a fresh table, not the one loaded for the last subject.
                                dtGrade = getGrade()
                                If dtGrade.Rows.Count > 0 Then
                                    ' Compute returns the smallest MinPercentage, which is kept in
                                    ' the form-level minPer.
                                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                Else
                                    minPer = 0
                                End If

                                ' The band is found by equality with minPer as written into the
                                ' filter text. The match therefore depends on that text equalling
                                ' the stored value.
                                drStu = dtGrade.Select("MinPercentage=" & minPer)
                                If drStu.Length > 0 Then
                                    ' The check spans every promotional term-1 row of the student,
                                    ' all subjects included. Example: one subject whose
                                    ' PromotionGradeId is the lowest band makes the whole term-1
                                    ' total show that band's name.
                                    dr3 = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND PromotionGradeId=" & drStu(0)("GradeId") & " And TermId=" & gcnstTerm1Id)
                                    If dr3.Length > 0 Then
                                        setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd) & xRow, True, True, 10, True, drStu(0)("GradeName"), True, rgbColor, False)
                                    Else
                                        ' getGrade(grandTotMark1) returns the same grade already
                                        ' stored in term1GrandGrade just above.
                                        setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd) & xRow, True, True, 10, True, getGrade(grandTotMark1), True, rgbColor, False)
                                    End If
                                End If
                            Else
                                ' This TermGrade variant takes the same steps, matching
                                ' TermGradeId instead of PromotionGradeId.
                                dtGrade = getGrade()
                                If dtGrade.Rows.Count > 0 Then
                                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                Else
                                    minPer = 0
                                End If

                                drStu = dtGrade.Select("MinPercentage=" & minPer)
                                If drStu.Length > 0 Then
                                    dr3 = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & drStu(0)("GradeId") & " And TermId=" & gcnstTerm1Id)
                                    If dr3.Length > 0 Then
                                        setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd) & xRow, True, True, 10, True, drStu(0)("GradeName"), True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd) & xRow, True, True, 10, True, getGrade(grandTotMark1), True, rgbColor, False)
                                    End If
                                End If
                            End If

                        Else
                            ' Without the promotion-grade option, the cell shows the grade of the
                            ' overall term-1 percentage.
                            setCellValues(shXL, getExcelColumnChar(intEnd) & xRow, getExcelColumnChar(intEnd) & xRow, True, True, 10, True, term1GrandGrade, True, rgbColor, False)
                        End If
                    End If
                End If

                ' Term 2 mirrors term 1. It is guarded by annualTotal and divides by
                ' promotionalSubjectCount * term2Total.
                totMark2 = promotionalSubjectCount * annualTotal
                ' grandTotTotalMark2 is the term-2 divisor and the term-2 value on the Max.Marks
                ' row.
                grandTotTotalMark2 = promotionalSubjectCount * term2Total
                ' As for term 1, the guard tests annualTotal. The division needs
                ' promotionalSubjectCount and term2Total to be non-zero.
                If totMark2 <> 0 Then
                    If chkShowMarkOnly.Checked Then
                        ' The term-2 sum of TermMark goes under the term-2 Total caption, with the
                        ' same merge rule as term 1.
                        setCellValues(shXL, getExcelColumnChar(intInPerTotal_Term2) & xRow, getExcelColumnChar(intInPerTotal_Term2 + 1) & xRow, True, True, 10, True, dbltermMark2, True, rgbColor, False)
                    Else
                        setCellValues(shXL, getExcelColumnChar(intInPerTotal_Term2) & xRow, getExcelColumnChar(intInPerTotal_Term2) & xRow, False, True, 10, True, dbltermMark2, True, rgbColor, False)
                    End If

                    ' Example: 6 subjects and term2Total 80 give a divisor of 480, so TermMarks
                    ' totalling 360 yield 360 / 480 * 100 = 75.
                    grandTotMark2 = (dbltermMark2 / grandTotTotalMark2) * 100
                    grandTerm2Per = grandTotMark2
                    ' The term-2 percentage and grade go into their own form-level fields,
                    ' separate from term 1.
                    term2GrandGrade = getGrade(grandTotMark2)
                    If Not chkShowMarkOnly.Checked Then
                        If chkShowPromotionGrade.Checked Then
                            ' Same lowest-band rule as term 1, checked against this student's
                            ' term-2 rows.
                            If rdbPromotionGrade.Checked Then
                                dtGrade = getGrade()
                                If dtGrade.Rows.Count > 0 Then
                                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                Else
                                    minPer = 0
                                End If

                                drStu = dtGrade.Select("MinPercentage=" & minPer)
                                If drStu.Length > 0 Then
                                    ' Only this student's term-2 rows are checked, so a lowest
                                    ' band in term 1 does not affect the term-2 cell.
                                    dr3 = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND PromotionGradeId=" & drStu(0)("GradeId") & " And TermId=" & gcnstTerm2Id)
                                    If dr3.Length > 0 Then
                                        setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2) & xRow, True, True, 10, True, drStu(0)("GradeName"), True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2) & xRow, True, True, 10, True, getGrade(grandTotMark2), True, rgbColor, False)
                                    End If
                                End If
                            Else
                                dtGrade = getGrade()
                                If dtGrade.Rows.Count > 0 Then
                                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                                Else
                                    minPer = 0
                                End If

                                drStu = dtGrade.Select("MinPercentage=" & minPer)
                                If drStu.Length > 0 Then
                                    ' This TermGrade variant matches TermGradeId against the
                                    ' lowest band within term 2.
                                    dr3 = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & drStu(0)("GradeId") & " And TermId=" & gcnstTerm2Id)
                                    If dr3.Length > 0 Then
                                        setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2) & xRow, True, True, 10, True, drStu(0)("GradeName"), True, rgbColor, False)
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2) & xRow, True, True, 10, True, getGrade(grandTotMark2), True, rgbColor, False)
                                    End If
                                End If
                            End If

                        Else
                            setCellValues(shXL, getExcelColumnChar(intEnd_Term2) & xRow, getExcelColumnChar(intEnd_Term2) & xRow, False, True, 10, True, term2GrandGrade, True, rgbColor, False)
                        End If
                    End If
                End If

                ' On the Max.Marks row the label is always written, while each term's maximum is
                ' written only when non-zero.
                xRow += 1
                ' The Max.Marks row is always white, whatever the fill setting.
                rgbColor = "255,255,255"
                ' The label spans C and D, like Total Marks above it.
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Max.Marks", True, rgbColor, False)

                ' The Max.Marks cells use the same columns and merges as the Total cells above
                ' them.
                If chkShowMarkOnly.Checked Then
                    ' Each maximum is promotionalSubjectCount times the term total. Example: 5
                    ' subjects and term1Total 100 show 500 under the term-1 Total.
                    If grandTotTotalMark1 <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(intInPerTotal) & xRow, getExcelColumnChar(intInPerTotal + 1) & xRow, True, True, 10, True, grandTotTotalMark1, True, rgbColor, False)
                    End If
                    If grandTotTotalMark2 <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(intInPerTotal_Term2) & xRow, getExcelColumnChar(intInPerTotal_Term2 + 1) & xRow, True, True, 10, True, grandTotTotalMark2, True, rgbColor, False)
                    End If
                Else
                    If grandTotTotalMark1 <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(intInPerTotal) & xRow, getExcelColumnChar(intInPerTotal) & xRow, False, True, 10, True, grandTotTotalMark1, True, rgbColor, False)
                    End If
                    If grandTotTotalMark2 <> 0 Then
                        setCellValues(shXL, getExcelColumnChar(intInPerTotal_Term2) & xRow, getExcelColumnChar(intInPerTotal_Term2) & xRow, False, True, 10, True, grandTotTotalMark2, True, rgbColor, False)
                    End If
                End If
                ' Progress reaches 50 only on this branch.
                pgbTermRC.Value = 50
                lblProgressPercentage.Text = "50 % of " & name
            End If
        Else
            ' Grade-only mode fills the same form-level percentage and grade fields, using the
            ' same formula, without writing cells.
            totMark1 = promotionalSubjectCount * hfTotal
            ' The same divisor as in the marks branch. It is kept in a local here and used only
            ' for the percentage.
            grandTotTotalMark1 = promotionalSubjectCount * term1Total
            If totMark1 <> 0 Then

                ' This is the same formula as the marks branch, so a mode switch does not change
                ' the stored percentage.
                grandTotMark1 = (dbltermMark1 / grandTotTotalMark1) * 100
                grandTerm1Per = grandTotMark1
                term1GrandGrade = getGrade(grandTotMark1)
            End If

            totMark2 = promotionalSubjectCount * annualTotal
            grandTotTotalMark2 = promotionalSubjectCount * term2Total
            If totMark2 <> 0 Then
                ' Term 2 is guarded by annualTotal and divides by promotionalSubjectCount times
                ' term2Total, as in the marks branch.
                grandTotMark2 = (dbltermMark2 / grandTotTotalMark2) * 100
                grandTerm2Per = grandTotMark2
                term2GrandGrade = getGrade(grandTotMark2)
            End If

        End If
        ' One row for rank, shown when either rank option is checked.
        If chkShowRank.Checked Or chkShowPercentileRank.Checked Then
            ' The rank row spans both terms, and each term's text sits in that term's merged
            ' range.
            xRow += 1
            If chkShowFillColor.Checked Then
                shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(224, 228, 170)
                shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(254, 229, 160)
            Else
                shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
                shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
            End If
            ' Text format keeps the rank strings exactly as written.
            shXL.Range("E" & CStr(xRow), strTermCell2 & CStr(xRow)).Cells.NumberFormat = "@"

            ' The C and D label cells take the subject-name colour.
            If chkShowFillColor.Checked Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If
            ' Columns C and D of the rank row are written empty, with no label.
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "", False, rgbColor, False)

            ' Ranks are looked up by admission number. A missing row leaves the term's merged cell
            ' empty.
            drRank1 = dtRankTerm1.Select("AdmissionNo = " & admNo)
            ' Each term's rank comes from its own table, and only the first matching row is read.
            drRank2 = dtRankTerm2.Select("AdmissionNo = " & admNo)

            If chkShowFillColor.Checked Then
                rgbColor = "224,228,170"
            Else
                rgbColor = "255,255,255"
            End If
            If drRank1.Length > 0 Then

                ' The radio button chooses course or division rank. With both options checked,
                ' "Rank : r/n, Percentile Rank : p" is written at size 10; a single option writes
                ' one part at size 11. A DBNull rank shows "Nil".
                If rdbCourseWiseRank.Checked Then
                    ' Course rank uses CourseRank over studentCountTerm1, plus CoursePercRank when
                    ' percentile is on. Example: rank 3 of 40 with both options gives "Rank :
                    ' 3/40, Percentile Rank : " followed by CoursePercRank.
                    If Not IsDBNull(drRank1(0)("CourseRank")) Then
                        If chkShowPercentileRank.Checked And chkShowRank.Checked Then
                            ' The three tests exclude one another, and the row appears only when
                            ' at least one option is checked. Exactly one of them writes.
                            setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 10, False, "Rank : " & drRank1(0)("CourseRank") & "/" & studentCountTerm1 & ", Percentile Rank : " & drRank1(0)("CoursePercRank"), True, rgbColor, False)
                        End If
                        If chkShowRank.Checked And Not chkShowPercentileRank.Checked Then
                            setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 11, False, "Rank : " & drRank1(0)("CourseRank") & "/" & studentCountTerm1, True, rgbColor, False)
                        End If
                        If chkShowPercentileRank.Checked And Not chkShowRank.Checked Then
                            setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 11, False, "Percentile Rank : " & drRank1(0)("CoursePercRank"), True, rgbColor, False)
                        End If
                    Else

                        ' A DBNull CourseRank shows "Nil" at size 10.
                        setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 10, False, "Nil", True, rgbColor, False)
                    End If
                Else
                    ' Division rank follows the same three cases with DivisionRank and
                    ' DivisionPercRank.
                    If Not IsDBNull(drRank1(0)("DivisionRank")) Then
                        If chkShowPercentileRank.Checked And chkShowRank.Checked Then
                            setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 10, False, "Rank : " & drRank1(0)("DivisionRank") & "/" & studentCountTerm1 & ", Percentile Rank : " & drRank1(0)("DivisionPercRank"), True, rgbColor, False)
                        End If
                        If chkShowRank.Checked And Not chkShowPercentileRank.Checked Then
                            setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 11, False, "Rank : " & drRank1(0)("DivisionRank") & "/" & studentCountTerm1, True, rgbColor, False)
                        End If
                        If chkShowPercentileRank.Checked And Not chkShowRank.Checked Then
                            setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 11, False, "Percentile Rank : " & drRank1(0)("DivisionPercRank"), True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 10, False, "Nil", True, rgbColor, False)
                    End If
                End If
            Else
                ' With no term-1 rank row, the merged term-1 cell is written empty.
                setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, True, True, 10, False, "", True, rgbColor, False)
            End If
            If chkShowFillColor.Checked Then
                rgbColor = "254,229,160"
            Else
                rgbColor = "255,255,255"
            End If
            ' Term 2 uses studentCountTerm2 as the denominator, so each term can have its own
            ' class size.
            If drRank2.Length > 0 Then
                If rdbCourseWiseRank.Checked Then
                    ' A DBNull term-2 rank shows "Nil", as for term 1.
                    If Not IsDBNull(drRank2(0)("CourseRank")) Then
                        If chkShowPercentileRank.Checked And chkShowRank.Checked Then
                            setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, True, 10, False, "Rank : " & drRank2(0)("CourseRank") & "/" & studentCountTerm2 & ", Percentile Rank : " & drRank2(0)("CoursePercRank"), True, rgbColor, False)
                        End If
                        If chkShowRank.Checked And Not chkShowPercentileRank.Checked Then
                            setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, True, 11, False, "Rank : " & drRank2(0)("CourseRank") & "/" & studentCountTerm2, True, rgbColor, False)
                        End If
                        If chkShowPercentileRank.Checked And Not chkShowRank.Checked Then
                            setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, True, 11, False, "Percentile Rank : " & drRank2(0)("CoursePercRank"), True, rgbColor, False)
                        End If
                    Else

                        ' A term-2 "Nil" is written at size 11, while the term-1 "Nil" is at size
                        ' 10.
                        setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, True, 11, False, "Nil", True, rgbColor, False)
                    End If
                Else
                    If Not IsDBNull(drRank2(0)("DivisionRank")) Then
                        If chkShowPercentileRank.Checked And chkShowRank.Checked Then
                            setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, True, 10, False, "Rank : " & drRank2(0)("DivisionRank") & "/" & studentCountTerm2 & ", Percentile Rank : " & drRank2(0)("DivisionPercRank"), True, rgbColor, False)
                        End If
                        If chkShowRank.Checked And Not chkShowPercentileRank.Checked Then
                            setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, True, 11, False, "Rank : " & drRank2(0)("DivisionRank") & "/" & studentCountTerm2, True, rgbColor, False)
                        End If
                        If chkShowPercentileRank.Checked And Not chkShowRank.Checked Then
                            setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, True, 11, False, "Percentile Rank : " & drRank2(0)("DivisionPercRank"), True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, True, 11, True, "Nil", True, rgbColor, False)
                    End If
                End If
            Else
                ' With no term-2 rank row, the merged term-2 cell is written empty.
                setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, True, False, 11, True, "", True, rgbColor, False)
            End If
        End If

        ' The attendance row appears once dtAttendance has any rows. A term with no row for this
        ' student gets an empty merged cell.
        If dtAttendance.Rows.Count > 0 Then
            ' The attendance row uses the same two-term split and colours as the rank row.
            xRow += 1
            If chkShowFillColor.Checked Then
                shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(224, 228, 170)
                shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(254, 229, 160)
            Else
                shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
                shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
            End If
            ' Text format keeps the attendance strings exactly as written.
            shXL.Range("E" & CStr(xRow), strTermCell2 & CStr(xRow)).Cells.NumberFormat = "@"

            If chkShowFillColor.Checked Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If
            ' Columns C and D of the attendance row are written empty, with no label.
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "", False, rgbColor, False)

            ' Attendance is filtered by student and term, and only the first row per term is read.
            drAttendance1 = dtAttendance.Select("AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
            If drAttendance1.Length > 0 Then

                If chkShowFillColor.Checked Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If
                ' Format is "Attendance : days/max  (pct%)", with each number through
                ' getTwoDecimals.
                setCellValues(shXL, "E" & CStr(xRow), strBorderEnd & CStr(xRow), True, True, 10, False, "Attendance : " & getTwoDecimals(drAttendance1(0)("NoofDays")) & "/" & getTwoDecimals(drAttendance1(0)("MaxDays")) & "  (" & getTwoDecimals(drAttendance1(0)("AttPercentage")) & "%)", False, rgbColor, False)
            Else
                ' With no term-1 attendance row, the merged term-1 cell is written empty.
                setCellValues(shXL, "E" & CStr(xRow), strBorderEnd & CStr(xRow), True, True, 10, False, "", True, rgbColor, False)
            End If

            drAttendance2 = dtAttendance.Select("AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
            If chkShowFillColor.Checked Then
                rgbColor = "254,229,160"
            Else
                rgbColor = "255,255,255"
            End If
            ' Term 2 writes the same attendance text into its own merged range, strTermCell to
            ' strTermCell2.
            If drAttendance2.Length > 0 Then
                setCellValues(shXL, strTermCell & CStr(xRow), strTermCell2 & CStr(xRow), True, True, 10, False, "Attendance : " & getTwoDecimals(drAttendance2(0)("NoofDays")) & "/" & getTwoDecimals(drAttendance2(0)("MaxDays")) & "  (" & getTwoDecimals(drAttendance2(0)("AttPercentage")) & "%)", False, rgbColor, False)
            Else
                setCellValues(shXL, strTermCell & CStr(xRow), strTermCell2 & CStr(xRow), True, True, 10, False, "", True, rgbColor, False)
            End If
        End If

        ' The additional-subject section needs both subjects and assessments; otherwise it is left
        ' out.
        If dtSubjectAdditional.Rows.Count > 0 Then
            ' The header row of the additional section is written only when both additional tables
            ' have rows.
            If dtAssessmentsAdditional.Rows.Count > 0 Then
                xRow += 1

                If Not chkShowFillColor.Checked Then
                    rgbColor = "228,223,236"
                    shXL.Range("D" & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(228, 223, 236)
                Else
                    rgbColor = "255,255,255"
                    shXL.Range("D" & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
                End If
                ' The Addl.Subjects label always uses the same colour as the Part 1-Scholastic
                ' label, whatever the fill option.
                rgbColor = "177,160,199"
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Addl.Subjects", True, rgbColor, False)
                If chkShowFillColor.Checked Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If
                ' The term areas of the header row are written empty first. The assessment
                ' captions then fill them from their start columns.
                setCellValues(shXL, "E" & xRow, strBorderEnd & xRow, False, True, 10, False, "", True, rgbColor, False)
                If chkShowFillColor.Checked Then
                    rgbColor = "254,229,160"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shXL, strTermCell & xRow, strTermCell2 & xRow, False, True, 10, False, "", True, rgbColor, False)
                ' proAssmTitle holds the AssessmentId of the last caption written, as a string.
                Dim proAssmTitle As String = ""
                If chkShowFillColor.Checked Then
                    shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(224, 228, 170)
                    shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(254, 229, 160)
                Else
                    shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
                    shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(255, 255, 255)
                End If

                ' Each additional assessment takes two merged columns. Term 1 starts at E, and
                ' term 2 starts at the fixed term-2 column.
                drAddAssess = dtAssessmentsAdditional.Select("TermId=" & gcnstTerm1Id)
                ' Term-2 additional assessments are selected here even when term 1 has none.
                drAddAssessTerm2 = dtAssessmentsAdditional.Select("TermId=" & gcnstTerm2Id)

                If drAddAssess.Length > 0 Then
                    assessCol = 5
                    ' Starting from the first id ensures the first caption is always written.
                    proAssmTitle = drAddAssess(0)("AssessmentId")
                    ' Example: term-1 rows with ids 7, 7 and 9 produce two captions, E:F for 7 and
                    ' G:H for 9.
                    If chkShowFillColor.Checked Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Consecutive rows with the same AssessmentId produce a single caption. Only
                    ' the previous id is compared, so rows must be grouped by AssessmentId, or a
                    ' repeated id gets another two-column caption.
                    For c1 As Integer = 0 To drAddAssess.Length - 1
                        If c1 = 0 Then
                            setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, drAddAssess(c1)("AssessmentShort"), True, rgbColor, False)
                            assessCol = assessCol + 2
                        Else
                            If proAssmTitle <> drAddAssess(c1)("AssessmentId") Then
                                proAssmTitle = drAddAssess(c1)("AssessmentId")
                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, drAddAssess(c1)("AssessmentShort"), True, rgbColor, False)
                                assessCol = assessCol + 2
                            End If
                        End If
                    Next
                End If
                ' Term-2 captions begin at assessColTerm2 and follow the same two-column,
                ' id-change rule.
                If drAddAssessTerm2.Length > 0 Then
                    assessCol = assessColTerm2

                    proAssmTitle = drAddAssessTerm2(0)("AssessmentId")
                    If chkShowFillColor.Checked Then
                        rgbColor = "254,229,160"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    For c1 As Integer = 0 To drAddAssessTerm2.Length - 1
                        If c1 = 0 Then
                            setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, drAddAssessTerm2(c1)("AssessmentShort"), True, rgbColor, False)
                            assessCol = assessCol + 2
                        Else
                            If proAssmTitle <> drAddAssessTerm2(c1)("AssessmentId") Then
                                proAssmTitle = drAddAssessTerm2(c1)("AssessmentId")
                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, drAddAssessTerm2(c1)("AssessmentShort"), True, rgbColor, False)
                                assessCol = assessCol + 2
                            End If
                        End If
                    Next
                End If
                ' proAssTermTwoTitle holds the previous AssessmentId while mark cells are written,
                ' for term 1 as well as term 2.
                Dim proAssTermTwoTitle As String = ""
                ' drAddMark holds the mark lookup for one additional assessment.
                Dim drAddMark() As DataRow
                ' Example: with the caption row at 30 and 3 additional subjects, E31:P34 is set to
                ' text, and the subjects take rows 31 to 33. Text format keeps "mark/max" strings
                ' such as 4/5 from being read as dates.
                Dim sSubRow As Integer = xRow + 1
                Dim EndsubRow As Integer = dtSubjectAdditional.Rows.Count + sSubRow

                shXL.Range("E" & CStr(sSubRow), strTermCell2 & CStr(EndsubRow)).Cells.NumberFormat = "@"

                ' One row per additional subject.
                For s As Integer = 0 To dtSubjectAdditional.Rows.Count - 1
                    ' Each additional subject adds one row below the header row.
                    xRow += 1
                    ' The option row supplies the subject name when present, the same as for the
                    ' main subjects.
                    dr1 = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(s)("CourseSubjectId") & " And AdmissionNo=" & admNo)
                    assessCol = 5
                    ' With fill on, E to the last term-2 column is painted. The two term spans are
                    ' then painted again in the term colours just below.
                    If Not chkShowFillColor.Checked Then
                        rgbColor = ""
                    Else
                        rgbColor = "231,227,249"
                        shXL.Range("E" & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(226, 239, 218)
                    End If
                    ' The subject name spans C and D, matching the main subject rows.
                    If dr1.Length > 0 Then
                        setCellValues(shXL, "C" & CStr(xRow), "D" & CStr(xRow), True, False, 10, False, dr1(0)("SubjectName"), False, rgbColor, False)
                    Else
                        setCellValues(shXL, "C" & CStr(xRow), "D" & CStr(xRow), True, False, 10, False, dtSubjectAdditional.Rows(s)("SubjectName"), False, rgbColor, False)
                    End If

                    If chkShowFillColor.Checked Then
                        shXL.Range("E" & CStr(xRow), strBorderEnd & CStr(xRow)).Interior.Color = RGB(224, 228, 170)
                        shXL.Range(strTermCell & CStr(xRow), strTermCell2 & CStr(xRow)).Interior.Color = RGB(254, 229, 160)
                    End If
                    ' Term-1 cells of an additional subject walk drAddAssess exactly like the
                    ' caption row, so each mark sits under its caption.
                    If drAddAssess.Length > 0 Then
                        assessCol = 5

                        ' The walk starts from the first id, so the first assessment is always
                        ' written.
                        proAssTermTwoTitle = drAddAssess(0)("AssessmentId")

                        ' Additional subjects read non-promotional rows (ConsiderPromotion 'N') by
                        ' CourseSubjectId, unlike the main subjects, and only the first matching
                        ' row.
                        For c1 As Integer = 0 To drAddAssess.Length - 1
                            If chkShowFillColor.Checked Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If c1 = 0 Then
                                ' AssessmentId and CourseSubjectId are placed unquoted in the
                                ' filter, and the term is fixed to term 1.
                                drAddMark = dtStudentMarkDetails.Select("AssessmentId=" & proAssTermTwoTitle & " And CourseSubjectId=" & dtSubjectAdditional.Rows(s)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & "  And TermId=" & gcnstTerm1Id)
                                If drAddMark.Length > 0 Then
                                    ' When Attendance is DBNull, a DBNull mark gives an empty
                                    ' cell. Otherwise the mark is shown according to the mode.
                                    If IsDBNull(drAddMark(0)("Attendance")) Then
                                        If IsDBNull(drAddMark(0)("Mark")) Then
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked Then
                                                dblMarkInPer1 = drAddMark(0)("Mark")
                                                ' Grade-only mode shows the grade of Mark / MaxMark
                                                ' * 100, with MaxMark passed through ourRound.
                                                ' Example: 18 of 20 gives getGrade(90).
                                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, getGrade(((dblMarkInPer1 / ourRound(drAddMark(0)("MaxMark"))) * 100)), True, rgbColor, False)
                                            Else
                                                ' Marks-only mode shows "18/20"; otherwise the grade
                                                ' of the same percentage follows in brackets.
                                                If chkShowMarkOnly.Checked Then
                                                    dblMark1 = drAddMark(0)("Mark")
                                                    ' Example: a mark of 18 with a rounded maximum of 20
                                                    ' reads "18/20". In marks-and-grade mode the same
                                                    ' cell adds the grade of 90 in brackets.
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark1 & "/" & ourRound(drAddMark(0)("MaxMark")), True, rgbColor, False)
                                                Else
                                                    dblMark1 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark1 & "/" & ourRound(drAddMark(0)("MaxMark")) & " (" & getGrade(((dblMark1 / ourRound(drAddMark(0)("MaxMark"))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If

                                        End If
                                    Else
                                        ' "A" shows abValue over both columns. Any other
                                        ' attendance value is shown like an unset one.
                                        If drAddMark(0)("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked Then
                                                dblMarkInPer1 = drAddMark(0)("Mark")
                                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, getGrade(((dblMarkInPer1 / ourRound(drAddMark(0)("MaxMark"))) * 100)), True, rgbColor, False)
                                            Else
                                                If chkShowMarkOnly.Checked Then
                                                    dblMark1 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark1 & "/" & ourRound(drAddMark(0)("MaxMark")), True, rgbColor, False)
                                                Else
                                                    dblMark1 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark1 & "/" & ourRound(drAddMark(0)("MaxMark")) & " (" & getGrade(((dblMark1 / ourRound(drAddMark(0)("MaxMark"))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' With no mark row, the two-column cell is written empty and
                                    ' the column still advances.
                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, "", True, rgbColor, False)
                                End If

                                ' Each caption spans two columns, so cells advance by 2.
                                assessCol = assessCol + 2
                            Else
                                ' Repeated ids are skipped here as in the caption row, which keeps
                                ' mark cells under their captions.
                                If proAssTermTwoTitle <> drAddAssess(c1)("AssessmentId") Then
                                    proAssTermTwoTitle = drAddAssess(c1)("AssessmentId")
                                    ' This is the same lookup as for the first assessment, now for
                                    ' the new id.
                                    drAddMark = dtStudentMarkDetails.Select("AssessmentId=" & proAssTermTwoTitle & " And CourseSubjectId=" & dtSubjectAdditional.Rows(s)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & gcnstTerm1Id)
                                    If drAddMark.Length > 0 Then
                                        If IsDBNull(drAddMark(0)("Attendance")) Then
                                            If IsDBNull(drAddMark(0)("Mark")) Then
                                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                If chkGradeOnly.Checked Then
                                                    dblMarkInPer1 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, getGrade(((dblMarkInPer1 / ourRound(drAddMark(0)("MaxMark"))) * 100)), True, rgbColor, False)
                                                Else
                                                    If chkShowMarkOnly.Checked Then
                                                        dblMark1 = drAddMark(0)("Mark")
                                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark1 & "/" & ourRound(drAddMark(0)("MaxMark")), True, rgbColor, False)
                                                    Else
                                                        dblMark1 = drAddMark(0)("Mark")
                                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark1 & "/" & ourRound(drAddMark(0)("MaxMark")) & " (" & getGrade(((dblMark1 / ourRound(drAddMark(0)("MaxMark"))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If drAddMark(0)("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                If chkGradeOnly.Checked Then
                                                    dblMarkInPer1 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, getGrade(((dblMarkInPer1 / ourRound(drAddMark(0)("MaxMark"))) * 100)), True, rgbColor, False)
                                                Else
                                                    If chkShowMarkOnly.Checked Then
                                                        dblMark1 = drAddMark(0)("Mark")
                                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark1 & "/" & ourRound(drAddMark(0)("MaxMark")), True, rgbColor, False)
                                                    Else
                                                        dblMark1 = drAddMark(0)("Mark")
                                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark1 & "/" & ourRound(drAddMark(0)("MaxMark")) & " (" & getGrade(((dblMark1 / ourRound(drAddMark(0)("MaxMark"))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' With no mark row for the new id, its two-column cell is
                                        ' written empty.
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, "", True, rgbColor, False)
                                    End If
                                    ' assessCol advances only when a new id was written, matching
                                    ' the caption row.
                                    assessCol = assessCol + 2
                                End If
                            End If
                        Next

                    End If
                    ' Term 2 uses drAddAssessTerm2 from assessColTerm2, with the same rules
                    ' against term-2 rows.
                    If drAddAssessTerm2.Length > 0 Then
                        assessCol = assessColTerm2

                        proAssTermTwoTitle = drAddAssessTerm2(0)("AssessmentId")

                        For c1 As Integer = 0 To drAddAssessTerm2.Length - 1
                            If chkShowFillColor.Checked Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If c1 = 0 Then

                                ' Same layout and rules as term 1, against term-2 rows.
                                drAddMark = dtStudentMarkDetails.Select("AssessmentId=" & proAssTermTwoTitle & " And CourseSubjectId=" & dtSubjectAdditional.Rows(s)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & " And TermId=" & gcnstTerm2Id)
                                ' Term-2 cells follow the same attendance and mode branches as
                                ' term 1.
                                If drAddMark.Length > 0 Then
                                    If IsDBNull(drAddMark(0)("Attendance")) Then
                                        If IsDBNull(drAddMark(0)("Mark")) Then
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked Then
                                                dblMarkInPer2 = drAddMark(0)("Mark")
                                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, getGrade(((dblMarkInPer2 / ourRound(drAddMark(0)("MaxMark"))) * 100)), True, rgbColor, False)
                                            Else
                                                If chkShowMarkOnly.Checked Then
                                                    dblMark2 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark2 & "/" & ourRound(drAddMark(0)("MaxMark")), True, rgbColor, False)

                                                Else
                                                    dblMark2 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark2 & "/" & ourRound(drAddMark(0)("MaxMark")) & " (" & getGrade(((dblMark2 / ourRound(drAddMark(0)("MaxMark"))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        End If
                                    Else
                                        If drAddMark(0)("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            If chkGradeOnly.Checked Then
                                                dblMarkInPer2 = drAddMark(0)("Mark")
                                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, getGrade(((dblMarkInPer2 / ourRound(drAddMark(0)("MaxMark"))) * 100)), True, rgbColor, False)
                                            Else
                                                If chkShowMarkOnly.Checked Then
                                                    dblMark2 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark2 & "/" & ourRound(drAddMark(0)("MaxMark")), True, rgbColor, False)

                                                Else
                                                    dblMark2 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark2 & "/" & ourRound(drAddMark(0)("MaxMark")) & " (" & getGrade(((dblMark2 / ourRound(drAddMark(0)("MaxMark"))) * 100)) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, "", True, rgbColor, False)
                                End If
                                assessCol = assessCol + 2
                            Else
                                If proAssTermTwoTitle <> drAddAssessTerm2(c1)("AssessmentId") Then
                                    proAssTermTwoTitle = drAddAssessTerm2(c1)("AssessmentId")
                                    ' This is the same term-2 lookup as for the first assessment,
                                    ' now for the new id.
                                    drAddMark = dtStudentMarkDetails.Select("AssessmentId=" & proAssTermTwoTitle & " And CourseSubjectId=" & dtSubjectAdditional.Rows(s)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & gcnstTerm2Id)
                                    If drAddMark.Length > 0 Then
                                        If IsDBNull(drAddMark(0)("Attendance")) Then
                                            If IsDBNull(drAddMark(0)("Mark")) Then
                                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                If chkGradeOnly.Checked Then
                                                    dblMarkInPer2 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, getGrade(((dblMarkInPer2 / ourRound(drAddMark(0)("MaxMark"))) * 100)), True, rgbColor, False)
                                                Else
                                                    If chkShowMarkOnly.Checked Then
                                                        dblMark2 = drAddMark(0)("Mark")
                                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark2 & "/" & ourRound(drAddMark(0)("MaxMark")), True, rgbColor, False)

                                                    Else
                                                        dblMark2 = drAddMark(0)("Mark")
                                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark2 & "/" & ourRound(drAddMark(0)("MaxMark")) & " (" & getGrade(((dblMark2 / ourRound(drAddMark(0)("MaxMark"))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If drAddMark(0)("Attendance") = "A" Then
                                                setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, abValue, True, rgbColor, False)
                                            Else
                                                If chkGradeOnly.Checked Then
                                                    dblMarkInPer2 = drAddMark(0)("Mark")
                                                    setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, getGrade(((dblMarkInPer2 / ourRound(drAddMark(0)("MaxMark"))) * 100)), True, rgbColor, False)
                                                Else
                                                    If chkShowMarkOnly.Checked Then
                                                        dblMark2 = drAddMark(0)("Mark")
                                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark2 & "/" & ourRound(drAddMark(0)("MaxMark")), True, rgbColor, False)

                                                    Else
                                                        dblMark2 = drAddMark(0)("Mark")
                                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, dblMark2 & "/" & ourRound(drAddMark(0)("MaxMark")) & " (" & getGrade(((dblMark2 / ourRound(drAddMark(0)("MaxMark"))) * 100)) & ")", True, rgbColor, False)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(assessCol) & CStr(xRow), getExcelColumnChar(assessCol + 1) & CStr(xRow), True, False, 10, True, "", True, rgbColor, False)
                                    End If
                                    ' Term-2 cells also advance by two only when a new id is
                                    ' written.
                                    assessCol = assessCol + 2
                                End If
                            End If
                        Next
                    End If
                Next

            End If
        End If


        ' Last row inside the borders; the closing row written below is outside them.
        rowCount = xRow
        ' Progress reaches 60 here, before the borders and the closing row.
        pgbTermRC.Value = 60
        lblProgressPercentage.Text = "60 % of " & name

        ' This grey is used for the border lines.
        rgbColor = "166,166,166"
        ' Borders run from column C (3) to R (18) or P (16), matching strTermCell2.
        If newTabulation Then
            ' The borders cover rows intStart to rowCount and columns C (3) to R (18).
            xlDrawLines(shXL, intStart, rowCount, 3, 18, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            ' Without newTabulation, the borders stop at column P (16).
            xlDrawLines(shXL, intStart, rowCount, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

        End If
        ' The closing row sits one row below the bordered area.
        xRow += 1
        ' With fill off, the closing row receives an empty colour string.
        If Not chkShowFillColor.Checked Then
            rgbColor = ""
        Else
            rgbColor = "252,213,180"
        End If

        ' The closing row is merged over C..strTermCell2 with internalFullName, and xRow is left
        ' on this row.
        setCellValues(shXL, "C" & xRow, strTermCell2 & xRow, True, False, 10, True, internalFullName, False, rgbColor, False)
    End Sub

End Class
