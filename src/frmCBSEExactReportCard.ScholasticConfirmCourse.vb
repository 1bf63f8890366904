' Writes the scholastic block of one student's report card into an Excel worksheet for the term
' chosen in cboTerm. It starts at the form-level row cursor xRow and leaves xRow on the last row
' it fills. The block holds a title row and a column-header row built from the term's assessments.
' It then has one row per main subject with marks, term total and grade, an optional Total Marks /
' Max.Marks pair, and an optional section for additional subjects whose marks are read with
' ConsiderPromotion='N'. Column positions are fixed while the headers are drawn, with index i
' starting at 5 and two columns per assessment, and every subject row reuses them. Borders are
' drawn last, over every row from the title down.
Imports Microsoft.Office.Interop

Partial Public Class frmCBSEExactReportCard
    Inherits Form

    ''' <summary>
    ''' xRow must already point at the row above where the block should start. admNo is concatenated
    ''' unquoted into every DataTable Select filter. innerBorderEnd is the column letter that closes
    ''' each filled or labelled range on the right.
    ''' </summary>
    Private Sub term1_term2_Scholastic_ConfirmCourse(ByVal shXL As Excel.Worksheet, ByVal name As String, ByVal admNo As String, ByVal innerBorderEnd As String)
        pgbTermRC.Value = 20
        lblProgressPercentage.Text = "20 % of " + name
        Dim drStudentMarks() As DataRow
        Dim drs() As DataRow
        Dim drStudentOptions() As DataRow
        Dim drGrade() As DataRow
        Dim dblGrandTotal As Decimal = 0
        ' dblGrandTotal adds raw marks of type "E" assessments across subjects.
        ' dblOverAllPercentage adds each subject's TermMark, so it holds a sum of marks, not a
        ' percentage, until it is divided at the Total Marks row.
        Dim dblOverAllPercentage As Decimal = 0
        Dim dblPercentage As Decimal = 0
        Dim dblMaxMarks As Decimal = 0
        Dim r As Integer
        Dim rowTopicAvg As String
        Dim i As Integer
        Dim curRow As Integer
        Dim lastRow As Integer
        ' xlResultColumnAt is the column index of the Total column and xlResultColumnByPromotion
        ' that of the grade column. Both are set only while the header row is drawn, and the
        ' subject rows and total row reuse them. If the term has no assessments, they stay 0.
        Dim xlResultColumnAt As Integer
        Dim lastSubjectRow As Integer
        Dim xlResultColumnByPromotion As Integer

        ' A 2.25-point spacer row separates this block from the rows above it; xRow then moves
        ' onto the title row.
        shXL.Rows(xRow).RowHeight = 2.25
        xRow += 1
        ' With fill enabled the whole title row from C to innerBorderEnd is shaded; otherwise
        ' rgbColor is cleared. The value set here is overwritten before the title text is written.
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            shXL.Range("C" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(228, 223, 236)
            rgbColor = "228, 223, 236"
        End If


        ' lastRow remembers the title row as the top edge of the border grid drawn at the end of
        ' the method.
        lastRow = xRow
        ' Column C of the title row always gets the orange marker fill, whatever chkShowFillColor
        ' says.
        shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        rgbColor = "177,160,199"
        setCellValues(shXL, "D" & xRow, "D" & xRow, True, True, 10, False, "Scholastic Areas:", False, rgbColor, False)

        If chkShowFillColor.Checked = True Then
            rgbColor = "201,208,110"
        Else
            rgbColor = "255, 255, 255"
        End If
        ' The marks caption uses term1Total only when the selected term equals gcnstTerm1Id; any
        ' other term value falls to term2Total.
        If cboTerm.SelectedValue = gcnstTerm1Id Then
            setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, False, 11, True, "Academic Year (" & term1Total & ") marks", False, rgbColor, False)
        Else
            setCellValues(shXL, "E" & xRow, innerBorderEnd & xRow, True, False, 11, True, "Academic Year (" & term2Total & ") marks", False, rgbColor, False)
        End If
        ' The next row is the column-header row: subject name in C:D, then one header per
        ' assessment, then Total, then Gr.
        xRow += 1
        shXL.Range("E" & xRow, "E" & xRow).Cells.WrapText = True
        If chkShowFillColor.Checked = True Then
            rgbColor = "231,227,249"
        Else
            rgbColor = "255, 255, 255"
        End If
        shXL.Rows(xRow).RowHeight = 25
        setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "Sub Name", False, rgbColor, False)
        ' Index 5 is the same column that the literal "E" ranges start from, so the assessment
        ' headers line up with the shaded area.
        i = 5
        If chkShowFillColor.Checked = True Then
            shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
        Else
            shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
        End If
        If dtAssessments.Rows.Count > 0 Then
            ' drs holds the selected term's assessments in the order Select returns them. The
            ' subject loop walks this same array, so this order fixes the column order for every
            ' subject. If dtAssessments is empty, drs stays Nothing and subject rows show only
            ' their names.
            drs = dtAssessments.Select("TermId=" & cboTerm.SelectedValue)
            If drs.Length > 0 Then
                If chkShowFillColor.Checked = True Then
                    rgbColor = "224,228,170"
                Else
                    rgbColor = "255,255,255"
                End If
                For r = 0 To drs.Length - 1
                    ' Each assessment takes two columns labelled with its short name and max mark.
                    ' With three assessments the labels go to index pairs 5-6, 7-8 and 9-10, Total
                    ' goes to 11-12 (xlResultColumnAt = 11) and Gr. goes to 13, or 13-14 in the
                    ' older layout.
                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, True, 10, True, drs(r)("AssessmentShort") & " (" & getTwoDecimals(CDec(drs(r)("MaxMark"))) & ")", True, rgbColor, False)

                    If drs(r)("AssessmentType") = "E" Then

                    End If

                    i = i + 2
                Next
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, True, 10, True, "Total (" & term1Total & ")", True, rgbColor, False)
                Else
                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, True, 10, True, "Total (" & term2Total & ")", True, rgbColor, False)
                End If

                xlResultColumnAt = i
                i = i + 2

                ' With newTabulation the grade column is one cell wide and i moves by 1; otherwise
                ' it spans two columns and i moves by 2. The grade writes below follow the same
                ' width rule.
                If newTabulation Then
                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i) & xRow, True, True, 10, True, "Gr.", True, rgbColor, False)
                    xlResultColumnByPromotion = i
                    i = i + 1
                Else
                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, True, 10, True, "Gr.", True, rgbColor, False)
                    xlResultColumnByPromotion = i
                    i = i + 2
                End If
            End If
        End If

        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " + name
        ' One worksheet row per main subject; each iteration advances xRow before writing.
        For r = 0 To dtSubjects.Rows.Count - 1
            ' If the student has an option row for this CourseSubjectId, that row's SubjectName
            ' replaces the subject's default name in column C.
            drStudentOptions = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(r)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
            xRow += 1

            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else

                rgbColor = "231,227,249"

            End If

            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
            End If
            If drStudentOptions.Length > 0 Then
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, drStudentOptions(0)("SubjectName"), False, rgbColor, False)
            Else
                setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 11, False, dtSubjects.Rows(r)("SubjectName"), False, rgbColor, False)
            End If


            ' i is reset to 5 so this subject's marks fall under the headers drawn from the same
            ' drs array.
            i = 5

            If Not IsNothing(drs) Then
                If drs.Length > 0 Then
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else


                        rgbColor = "224,228,170"

                    End If

                    i = 5

                    For j As Integer = 0 To drs.Length - 1
                        ' The first matching row is used, looked up by assessment, subject,
                        ' student, term and ConsiderPromotion='Y'.
                        drStudentMarks = dtStudentMarkDetails.Select("AssessmentId=" & drs(j)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(r)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                        If drStudentMarks.Length > 0 Then
                            ' Null attendance shows the mark, or a blank when the mark is also
                            ' null. Attendance "A" shows abValue. Any other attendance value shows
                            ' the mark and, for type "E" assessments, adds it to dblGrandTotal.
                            If IsDBNull(drStudentMarks(0)("Attendance")) Then
                                If IsDBNull(drStudentMarks(0)("Mark")) Then
                                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, getOriginalVal(drStudentMarks(0)("Mark")), True, rgbColor, False)
                                End If

                            ElseIf drStudentMarks(0)("Attendance") = "A" Then
                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)

                            Else
                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, getOriginalVal(drStudentMarks(0)("Mark")), True, rgbColor, False)
                                If drs(j)("AssessmentType") = "E" Then
                                    dblGrandTotal = dblGrandTotal + Val(drStudentMarks(0)("Mark"))
                                End If
                            End If
                            ' i moves two columns whether or not a mark row exists, so a missing
                            ' mark leaves a blank pair instead of shifting later marks left.
                            i = i + 2
                        Else
                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                            i = i + 2
                        End If

                    Next
                    ' A second lookup drops AssessmentId and reads TermMark from the first row for
                    ' this subject and term. That value fills the Total column and is added to
                    ' dblOverAllPercentage.
                    drStudentMarks = dtStudentMarkDetails.Select(" SubjectId=" & dtSubjects.Rows(r)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    If drStudentMarks.Length > 0 Then
                        setCellValues(shXL, getExcelColumnChar(xlResultColumnAt) & xRow, getExcelColumnChar(xlResultColumnAt + 1) & xRow, True, False, 10, True, getOriginalVal(drStudentMarks(0)("TermMark")), True, rgbColor, False)
                        dblOverAllPercentage = dblOverAllPercentage + Val(drStudentMarks(0)("TermMark"))
                        ' rowTopicAvg is only assigned when TermMarkInPer is not null.
                        If Not IsDBNull(drStudentMarks(0)("TermMarkInPer")) Then
                            rowTopicAvg = ourRound(drStudentMarks(0)("TermMarkInPer"))
                        End If
                    Else
                        setCellValues(shXL, getExcelColumnChar(xlResultColumnAt) & xRow, getExcelColumnChar(xlResultColumnAt + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                    End If

                    ' rdbPromotionGrade selects PromotionGrade, otherwise TermGrade, and a null
                    ' grade prints as empty. The cell spans one column under newTabulation and two
                    ' otherwise, matching the header.
                    If drStudentMarks.Length > 0 Then
                        If newTabulation = True Then
                            If rdbPromotionGrade.Checked = True Then
                                setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion) & xRow, True, False, 10, True, IIf(IsDBNull(drStudentMarks(0)("PromotionGrade")), "", drStudentMarks(0)("PromotionGrade")), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion) & xRow, True, False, 10, True, IIf(IsDBNull(drStudentMarks(0)("TermGrade")), "", drStudentMarks(0)("TermGrade")), True, rgbColor, False)
                            End If

                        Else
                            If rdbPromotionGrade.Checked = True Then
                                setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion + 1) & xRow, True, False, 10, True, IIf(IsDBNull(drStudentMarks(0)("PromotionGrade")), "", drStudentMarks(0)("PromotionGrade")), True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion + 1) & xRow, True, False, 10, True, IIf(IsDBNull(drStudentMarks(0)("TermGrade")), "", drStudentMarks(0)("TermGrade")), True, rgbColor, False)
                            End If
                        End If

                    Else
                        ' With no mark rows for the subject, a single blank grade cell is written.
                        setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion) & xRow, True, False, 10, True, "", True, rgbColor, False)

                    End If

                End If
            End If

            ' The progress value stays at 40 for every subject; it marks the stage, not progress
            ' through the list.
            pgbTermRC.Value = 40
            lblProgressPercentage.Text = "40  % of " + name

        Next
        ' The Total Marks and Max.Marks rows are added only when chkShowGrandTotal is ticked.
        If chkShowGrandTotal.Checked = True Then
            xRow += 1

            If chkShowFillColor.Checked = False Then
                rgbColor = "255,255,255"
            Else
                rgbColor = "248,203,173"
                shXL.Range("C" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(248, 203, 173)
            End If
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Total Marks", False, rgbColor, False)

            Dim CalFromTotalMarks As Decimal
            ' CalFromTotalMarks is only used to decide whether the total and grade cells are
            ' written.
            CalFromTotalMarks = promotionalSubjectCount * hfTotal
            ' The maximum is the promotional subject count times the term's total. For example, 5
            ' subjects with a term total of 100 give dblMaxMarks = 500.
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                dblMaxMarks = (promotionalSubjectCount * term1Total)
            Else
                dblMaxMarks = (promotionalSubjectCount * term2Total)
            End If
            If CalFromTotalMarks <> 0 Then
                setCellValues(shXL, getExcelColumnChar(xlResultColumnAt) & xRow, getExcelColumnChar(xlResultColumnAt + 1) & xRow, True, True, 10, True, dblOverAllPercentage, True, rgbColor, False)
                ' Continuing the example, TermMarks summing to 400 out of 500 give 400 / 500 * 100
                ' = 80. That percentage is passed to getGrade for termGrandGrade.
                dblPercentage = dblOverAllPercentage / dblMaxMarks * 100
                termGrandGrade = getGrade(dblPercentage)
                If chkShowPromotionGrade.Checked = True Then
                    If rdbPromotionGrade.Checked = True Then
                        ' The grade table is reloaded and its lowest MinPercentage found; with an
                        ' empty table minPer falls back to 0 and the Select below then matches
                        ' nothing.
                        dtGrade = getGrade()
                        If dtGrade.Rows.Count > 0 Then
                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                        Else
                            minPer = 0
                        End If
                        drGrade = dtGrade.Select("MinPercentage=" & minPer)
                        If drGrade.Length > 0 Then
                            ' If any of the student's rows for this term carries the lowest grade
                            ' as PromotionGradeId, that grade's name is printed. Otherwise the
                            ' grade computed from dblPercentage is printed.
                            drStudentMarks = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND PromotionGradeId=" & drGrade(0)("GradeId") & " And TermId=" & cboTerm.SelectedValue)
                            If newTabulation = True Then
                                If drStudentMarks.Length > 0 Then
                                    setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion) & xRow, True, True, 10, True, drGrade(0)("GradeName"), True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion) & xRow, True, True, 10, True, getGrade(dblPercentage), True, rgbColor, False)
                                End If
                            Else
                                If drStudentMarks.Length > 0 Then
                                    setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion + 1) & xRow, True, True, 10, True, drGrade(0)("GradeName"), True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion + 1) & xRow, True, True, 10, True, getGrade(dblPercentage), True, rgbColor, False)
                                End If
                            End If

                        End If
                    Else
                        ' Same lookup as the promotion-grade branch, but matched on TermGradeId
                        ' when term grades are chosen.
                        dtGrade = getGrade()
                        If dtGrade.Rows.Count > 0 Then
                            minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                        Else
                            minPer = 0
                        End If
                        drGrade = dtGrade.Select("MinPercentage=" & minPer)
                        If drGrade.Length > 0 Then
                            drStudentMarks = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TermGradeId=" & drGrade(0)("GradeId") & " And TermId=" & cboTerm.SelectedValue)
                            If newTabulation = True Then
                                If drStudentMarks.Length > 0 Then
                                    setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion) & xRow, True, True, 10, True, drGrade(0)("GradeName"), True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion) & xRow, True, True, 10, True, getGrade(dblPercentage), True, rgbColor, False)
                                End If
                            Else
                                If drStudentMarks.Length > 0 Then
                                    setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion + 1) & xRow, True, True, 10, True, drGrade(0)("GradeName"), True, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion + 1) & xRow, True, True, 10, True, getGrade(dblPercentage), True, rgbColor, False)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' With chkShowPromotionGrade off, the total row shows the grade derived from
                    ' the overall percentage.
                    If newTabulation = True Then
                        setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion) & xRow, True, True, 10, True, termGrandGrade, True, rgbColor, False)
                    Else
                        setCellValues(shXL, getExcelColumnChar(xlResultColumnByPromotion) & xRow, getExcelColumnChar(xlResultColumnByPromotion + 1) & xRow, True, True, 10, True, termGrandGrade, True, rgbColor, False)
                    End If
                End If
            End If

            ' The Max.Marks label is always written with the total row, but its value only when
            ' dblMaxMarks is non-zero.
            xRow += 1
            rgbColor = "255,255,255"
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Max.Marks", True, rgbColor, False)
            If dblMaxMarks <> 0 Then
                setCellValues(shXL, getExcelColumnChar(xlResultColumnAt) & xRow, getExcelColumnChar(xlResultColumnAt + 1) & xRow, True, True, 10, True, dblMaxMarks, True, rgbColor, False)
            End If

            pgbTermRC.Value = 50
            lblProgressPercentage.Text = "50 % of " + name


        End If

        Dim drAssessments() As DataRow
        Dim strAssessmentId As String
        Dim strAdditionsAssessmentId As String

        ' The additional-subjects section needs rows in both dtSubjectAdditional and
        ' dtAssessmentsAdditional. These counts cover all terms, so the section can appear with no
        ' assessment columns for the selected term.
        If dtSubjectAdditional.Rows.Count > 0 AndAlso dtAssessmentsAdditional.Rows.Count > 0 Then

            xRow += 1
            If chkShowFillColor.Checked = False Then
                rgbColor = "228,223,236"
                shXL.Range("D" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(228, 223, 236)
            Else
                rgbColor = "255,255,255"
                shXL.Range("D" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
            End If
            ' The label colour is set here after the branch above, so the "Addl.Subjects" text
            ' always uses this lavender value.
            rgbColor = "177,160,199"
            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 10, False, "Addl.Subjects", True, rgbColor, False)
            shXL.Rows(xRow).RowHeight = "38.5"
            If chkShowFillColor.Checked = True Then
                rgbColor = "224,228,170"
            Else
                rgbColor = "255,255,255"
            End If
            ' Columns E:J and K:innerBorderEnd of the header row are first written empty, each
            ' with its own colour, before the assessment labels go in.
            setCellValues(shXL, "E" & xRow, "J" & xRow, False, True, 10, False, "", True, rgbColor, False)
            If chkShowFillColor.Checked = True Then
                rgbColor = "254,229,160"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shXL, "K" & xRow, innerBorderEnd & xRow, False, True, 10, False, "", True, rgbColor, False)

            strAdditionsAssessmentId = ""

            If chkShowFillColor.Checked = True Then
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
            Else
                shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(255, 255, 255)
            End If

            lastSubjectRow = xRow

            ' drAssessments is read once and reused for every additional subject, so header
            ' columns and mark columns come from the same ordered list.
            drAssessments = dtAssessmentsAdditional.Select("TermId=" & cboTerm.SelectedValue)
            If drAssessments.Length > 0 Then
                ' In merged mode the header shows only the short name, and each mark cell carries
                ' "mark/max". Otherwise the header includes the rounded max mark and each cell
                ' shows the mark alone.
                If chkMergeAddSubjects.Checked = True Then
                    i = 5
                    strAdditionsAssessmentId = drAssessments(0)("AssessmentId")
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    For k1 = 0 To drAssessments.Length - 1
                        If k1 <> 0 Then

                            ' A column is added only when AssessmentId differs from the previous
                            ' row's, so consecutive repeats collapse. For example, ids 7, 7, 9
                            ' produce two header columns at index pairs 5-6 and 7-8.
                            If strAdditionsAssessmentId <> drAssessments(k1)("AssessmentId") Then

                                strAdditionsAssessmentId = drAssessments(k1)("AssessmentId")
                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, drAssessments(k1)("AssessmentShort"), True, rgbColor, False)
                                i = i + 2
                            End If

                        Else
                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, drAssessments(k1)("AssessmentShort"), True, rgbColor, False)
                            i = i + 2
                        End If
                    Next
                Else
                    i = 5
                    strAdditionsAssessmentId = drAssessments(0)("AssessmentId")
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    For k1 = 0 To drAssessments.Length - 1
                        If k1 <> 0 Then

                            If strAdditionsAssessmentId <> drAssessments(k1)("AssessmentId") Then

                                strAdditionsAssessmentId = drAssessments(k1)("AssessmentId")
                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, drAssessments(k1)("AssessmentShort") & " (" & ourRound(drAssessments(k1)("MaxMark")) & ")", True, rgbColor, False)
                                i = i + 2
                            End If

                        Else
                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, drAssessments(k1)("AssessmentShort") & " (" & ourRound(drAssessments(k1)("MaxMark")) & ")", True, rgbColor, False)
                            i = i + 2
                        End If
                    Next
                End If
            End If
            strAssessmentId = ""
            Dim addlStartCellNo As Integer
            Dim addlEndCellNo As Integer

            ' The mark area of the additional rows is set to text format ("@") so strings such as
            ' "18/20" are kept as typed. With xRow = 20 and 3 subjects, the range covers rows 21
            ' through 24.
            addlStartCellNo = xRow + 1
            addlEndCellNo = dtSubjectAdditional.Rows.Count + addlStartCellNo
            shXL.Range("E" & addlStartCellNo, innerBorderEnd & addlEndCellNo).Cells.NumberFormat = "@"

            For sac As Integer = 0 To dtSubjectAdditional.Rows.Count - 1
                xRow += 1
                ' As for main subjects, an option row for this CourseSubjectId supplies the
                ' printed subject name.
                drStudentOptions = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(sac)("CourseSubjectId") & " And AdmissionNo=" & admNo)
                i = 5

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "231,227,249"
                    shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(226, 239, 218)
                End If

                If drStudentOptions.Length > 0 Then
                    setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, drStudentOptions(0)("SubjectName"), False, rgbColor, False)
                Else
                    setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtSubjectAdditional.Rows(sac)("SubjectName"), False, rgbColor, False)
                End If
                If chkShowFillColor.Checked = True Then
                    shXL.Range("E" & xRow, innerBorderEnd & xRow).Interior.Color = RGB(224, 228, 170)
                End If

                If drAssessments.Length > 0 Then
                    If chkMergeAddSubjects.Checked = True Then
                        i = 5
                        ' strAssessmentId is seeded with the first assessment so that the k1 = 0
                        ' pass looks up marks for it.
                        strAssessmentId = drAssessments(0)("AssessmentId")
                        For k1 = 0 To drAssessments.Length - 1
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' After the first pass a cell is written only when AssessmentId
                            ' changes, the same rule the header used, keeping marks under their
                            ' labels.
                            If k1 <> 0 Then
                                If strAssessmentId <> drAssessments(k1)("AssessmentId") Then
                                    strAssessmentId = drAssessments(k1)("AssessmentId")
                                    ' Additional-subject marks are matched by CourseSubjectId and
                                    ' ConsiderPromotion='N', unlike main subjects, which match by
                                    ' SubjectId and 'Y'.
                                    drStudentMarks = dtStudentMarkDetails.Select("AssessmentId=" & strAssessmentId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(sac)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & cboTerm.SelectedValue)
                                    If drStudentMarks.Length > 0 Then
                                        If IsDBNull(drStudentMarks(0)("Attendance")) Then
                                            If IsDBNull(drStudentMarks(0)("Mark")) Then
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                ' Unless chkAvoidGradeAddSubject is ticked, the
                                                ' grade comes from mark / rounded max * 100. A mark
                                                ' of 18 out of 20 prints "18/20 (" followed by
                                                ' getGrade(90) and ")".
                                                Dim dblMark As Double = drStudentMarks(0)("Mark")
                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drStudentMarks(0)("MaxMark")), True, rgbColor, False)

                                                Else
                                                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drStudentMarks(0)("MaxMark")) & " (" & getGrade(dblMark / ourRound(drStudentMarks(0)("MaxMark")) * 100) & ")", True, rgbColor, False)

                                                End If
                                            End If

                                        ElseIf drStudentMarks(0)("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)

                                        Else
                                            Dim dblMark As Double = drStudentMarks(0)("Mark")
                                            If chkAvoidGradeAddSubject.Checked = True Then
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drStudentMarks(0)("MaxMark")), True, rgbColor, False)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drStudentMarks(0)("MaxMark")) & " (" & getGrade(dblMark / ourRound(drStudentMarks(0)("MaxMark")) * 100) & ")", True, rgbColor, False)
                                            End If
                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    End If
                                    ' i advances only inside the changed-id branch, so collapsed
                                    ' duplicate assessments do not use up columns.
                                    i = i + 2

                                End If

                            Else
                                ' The k1 = 0 pass handles the first assessment with the same
                                ' attendance and mark rules, then always advances i by two.
                                drStudentMarks = dtStudentMarkDetails.Select("AssessmentId=" & strAssessmentId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(sac)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & "  And TermId=" & cboTerm.SelectedValue)
                                If drStudentMarks.Length > 0 Then
                                    If IsDBNull(drStudentMarks(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarks(0)("Mark")) Then
                                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            Dim dblMark As Double = drStudentMarks(0)("Mark")
                                            If chkAvoidGradeAddSubject.Checked = True Then
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drStudentMarks(0)("MaxMark")), True, rgbColor, False)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drStudentMarks(0)("MaxMark")) & " (" & getGrade(dblMark / ourRound(drStudentMarks(0)("MaxMark")) * 100) & ")", True, rgbColor, False)
                                            End If
                                        End If
                                    ElseIf drStudentMarks(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        Dim dblMark As Double = drStudentMarks(0)("Mark")
                                        If chkAvoidGradeAddSubject.Checked = True Then
                                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drStudentMarks(0)("MaxMark")), True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & "/" & ourRound(drStudentMarks(0)("MaxMark")) & " (" & getGrade(dblMark / ourRound(drStudentMarks(0)("MaxMark")) * 100) & ")", True, rgbColor, False)
                                        End If
                                    End If
                                Else
                                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)

                                End If
                                i = i + 2
                            End If
                        Next

                    Else

                        ' The non-merged layout repeats the merged loop, but prints the bare mark
                        ' because the max mark is already in the header.
                        i = 5
                        strAssessmentId = drAssessments(0)("AssessmentId")
                        For k1 = 0 To drAssessments.Length - 1
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If k1 <> 0 Then
                                If strAssessmentId <> drAssessments(k1)("AssessmentId") Then
                                    strAssessmentId = drAssessments(k1)("AssessmentId")
                                    drStudentMarks = dtStudentMarkDetails.Select("AssessmentId=" & strAssessmentId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(sac)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & cboTerm.SelectedValue)
                                    If drStudentMarks.Length > 0 Then
                                        If IsDBNull(drStudentMarks(0)("Attendance")) Then
                                            If IsDBNull(drStudentMarks(0)("Mark")) Then
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                            Else
                                                Dim dblMark As Double = drStudentMarks(0)("Mark")
                                                If chkAvoidGradeAddSubject.Checked = True Then
                                                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark, True, rgbColor, False)

                                                Else
                                                    ' Even without the max in the cell, the grade still
                                                    ' uses the row's MaxMark. For example, 18 with a max
                                                    ' of 20 prints 18 followed by the grade for 90 in
                                                    ' brackets.
                                                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & " (" & getGrade(dblMark / ourRound(drStudentMarks(0)("MaxMark")) * 100) & ")", True, rgbColor, False)
                                                End If
                                            End If
                                        ElseIf drStudentMarks(0)("Attendance") = "A" Then
                                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                        Else
                                            Dim dblMark As Double = drStudentMarks(0)("Mark")
                                            If chkAvoidGradeAddSubject.Checked = True Then
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark, True, rgbColor, False)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & " (" & getGrade(dblMark / ourRound(drStudentMarks(0)("MaxMark")) * 100) & ")", True, rgbColor, False)
                                            End If
                                        End If
                                    Else
                                        setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                    End If
                                    i = i + 2

                                End If
                            Else
                                ' The first assessment is looked up with the seeded
                                ' strAssessmentId; an absent mark row leaves a blank pair.
                                drStudentMarks = dtStudentMarkDetails.Select("AssessmentId=" & strAssessmentId & " And CourseSubjectId=" & dtSubjectAdditional.Rows(sac)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & "  And TermId=" & cboTerm.SelectedValue)
                                If drStudentMarks.Length > 0 Then
                                    If IsDBNull(drStudentMarks(0)("Attendance")) Then
                                        If IsDBNull(drStudentMarks(0)("Mark")) Then
                                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                        Else
                                            Dim dblMark As Double = drStudentMarks(0)("Mark")
                                            If chkAvoidGradeAddSubject.Checked = True Then
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark, True, rgbColor, False)
                                            Else
                                                setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & " (" & getGrade(dblMark / ourRound(drStudentMarks(0)("MaxMark")) * 100) & ")", True, rgbColor, False)

                                            End If

                                        End If
                                    ElseIf drStudentMarks(0)("Attendance") = "A" Then
                                        setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, abValue, True, rgbColor, False)
                                    Else
                                        Dim dblMark As Double = drStudentMarks(0)("Mark")
                                        If chkAvoidGradeAddSubject.Checked = True Then
                                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark, True, rgbColor, False)
                                        Else
                                            setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, dblMark & " (" & getGrade(dblMark / ourRound(drStudentMarks(0)("MaxMark")) * 100) & ")", True, rgbColor, False)

                                        End If
                                    End If
                                Else
                                    setCellValues(shXL, getExcelColumnChar(i) & xRow, getExcelColumnChar(i + 1) & xRow, True, False, 10, True, "", True, rgbColor, False)
                                End If
                                i = i + 2
                            End If
                        Next
                    End If
                End If
            Next

        End If

        ' curRow is the last row written, whether that is a subject, Max.Marks or additional row,
        ' and it closes the border grid that started at lastRow.
        curRow = xRow
        lastSubjectRow = xRow
        pgbTermRC.Value = 60
        lblProgressPercentage.Text = "60 % of " + name
        rgbColor = "166,166,166"
        ' Grey borders cover column indexes 3 to 17 under newTabulation and 3 to 16 otherwise,
        ' from the title row to curRow.
        If newTabulation = True Then
            xlDrawLines(shXL, lastRow, curRow, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)
        Else
            xlDrawLines(shXL, lastRow, curRow, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If

    End Sub


End Class
