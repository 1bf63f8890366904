Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports System.Reflection

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders both blocks for the student admNo below the current xRow. xRow is ByRef and, on
    ''' return, holds the last row written by the taller block. When chkShowCo_Scholastic_Subjects
    ''' is unchecked, nothing is written and xRow is returned unchanged.
    ''' </summary>
    Private Sub part2AndPart3SinglePageSingleColumn(ByVal shxl As Microsoft.Office.Interop.Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        ' Decides, per Part 2 subject, whether that subject's tool rows are written beneath it.
        ' The value is recomputed for every subject in the loop.
        Dim isToolApply As Boolean = False
        Dim dr As DataRow()
        Dim drMarks1 As DataRow()
        Dim drMarks2 As DataRow()
        Dim drMarks3 As DataRow()
        Dim dr1 As DataRow()
        Dim dr2 As DataRow()
        Dim dr3 As DataRow()

        Dim term1ColumnName1 As String
        Dim term1ColumnName2 As String
        Dim term1ColumnName3 As String

        ' Picks the column letters for Part 3's right-hand area, which shift with the tabulation
        ' layout. The Part 3 name spans J to term1ColumnName1, and its grade spans
        ' term1ColumnName2 to term1ColumnName3. For example, with newTabulation true and the 9/10
        ' single-term condition false, the name is J:P and the grade is Q:R. With newTabulation
        ' false, the name is J:N and the grade is O:P.
        If newTabulation = True Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                term1ColumnName1 = "O"
                term1ColumnName2 = "P"
                term1ColumnName3 = "Q"
            Else
                term1ColumnName1 = "P"
                term1ColumnName2 = "Q"
                term1ColumnName3 = "R"
            End If
        Else
            term1ColumnName1 = "N"
            term1ColumnName2 = "O"
            term1ColumnName3 = "P"
        End If

        If chkShowCo_Scholastic_Subjects.Checked = True Then
            Dim part2EndRow As Integer
            Dim part3EndRow As Integer
            Dim dr1Part3 As DataRow()
            ' The header row is added only when at least one part has subjects. If both tables are
            ' empty, xRow stays where it was. The header marks column C in orange and starts the
            ' header cells in lavender.
            If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then
                xRow = xRow + 1
                shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177,160,199"
            End If
            ' Writes the Part 2 header: the title in D:G and "Grade" in H:I. It also styles the
            ' Part 3 header cells with blank text, so the header row is complete even when Part 3
            ' has no subjects. If Part 3 does have subjects, the block below rewrites those same
            ' cells with its own title.
            If dtPart2Subjects.Rows.Count > 0 Then
                setCellValues(shxl, "D" & xRow, "G" & xRow, True, True, 10, False, "Part 2-Co-Scholastic", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, "Grade", False, rgbColor, False)
                rgbColor = "177,160,199"
                setCellValues(shxl, "J" & xRow, term1ColumnName1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, term1ColumnName2 & xRow, term1ColumnName3 & xRow, True, True, 10, True, "", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
            End If
            ' Writes the Part 3 header into the same header row, in the J range and the grade
            ' columns chosen above.
            If dtPart3Subjects.Rows.Count > 0 Then
                rgbColor = "177,160,199"
                setCellValues(shxl, "J" & xRow, term1ColumnName1 & xRow, True, True, 10, False, "Part 3-Discipline", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, term1ColumnName2 & xRow, term1ColumnName3 & xRow, True, True, 10, True, "Grade", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
            End If
            ' Remembers the header row. Part 2 and Part 3 bodies both start on the row after it,
            ' so the two parts line up row for row.
            Dim backXr As Integer
            backXr = xRow
            If dtPart2Subjects.Rows.Count > 0 Then
                For row As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Tool rows are shown only when all of these hold: chkShowTools is checked,
                    ' dtPart2Tools has rows, some tool matches this subject's TrialId and
                    ' SubjectId, and the first matching tool has ShowToolInReportCard "Y". Only
                    ' dr(0) sets the flag, but every row in dr is later rendered as a tool row.
                    If chkShowTools.Checked = True Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            ' dr keeps the matching tool rows, and the tool loop further down
                            ' iterates them for this subject.
                            dr = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(row)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(row)("SubjectId"))
                            If dr.Length > 0 Then
                                If dr(0)("ShowToolInReportCard") = "Y" Then
                                    isToolApply = True
                                Else
                                    isToolApply = False
                                End If
                            Else
                                isToolApply = False
                            End If
                        Else
                            isToolApply = False
                        End If
                    Else
                        isToolApply = False
                    End If
                    ' Fetches this trial's marks for the student once per term. Only the first row
                    ' of each result is used. admNo is inserted into the filter expression without
                    ' quotes.
                    drMarks1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drMarks2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    drMarks3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                    ' Builds a comma-separated list of the grade points found, in term order, and
                    ' counts them in markslen. For example, if term 1 has point 8, term 2 has no
                    ' row and term 3 has point 6, then gradePoint is "8,6" and markslen is 2. A
                    ' missing term is skipped, not counted as zero.
                    Dim grade As String
                    Dim gradePoint As String
                    Dim markslen As Integer
                    grade = ""
                    gradePoint = ""
                    markslen = 0
                    If drMarks1.Length > 0 Then
                        gradePoint = drMarks1(0)("GradePoint")
                        markslen = markslen + 1
                    End If
                    If drMarks2.Length > 0 Then
                        If gradePoint = "" Then
                            gradePoint = drMarks2(0)("GradePoint")
                        Else
                            gradePoint = gradePoint + ("," & drMarks2(0)("GradePoint"))
                        End If
                        markslen = markslen + 1
                    End If
                    If drMarks3.Length > 0 Then
                        If gradePoint = "" Then
                            gradePoint = drMarks3(0)("GradePoint")
                        Else
                            gradePoint = gradePoint + ("," & drMarks3(0)("GradePoint"))
                        End If
                        markslen = markslen + 1
                    End If
                    ' chkBest takes precedence over chkAvg. If neither is checked, grade stays
                    ' empty. When no term has marks, the helpers are not called and the grade is
                    ' empty.
                    If chkBest.Checked = True Then
                        If markslen <> 0 Then
                            grade = getBestValue(gradePoint, markslen)
                        Else
                            grade = ""
                        End If
                    ElseIf chkAvg.Checked = True Then
                        If markslen <> 0 Then
                            grade = getAvgValue(gradePoint, markslen)
                        Else
                            grade = ""
                        End If
                    End If
                    ' Each subject takes one new row: the name goes in C:G with wrapping on, and
                    ' the combined grade goes in H:I.
                    xRow = xRow + 1

                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"
                    End If
                    setCellValues(shxl, "C" & xRow, "G" & xRow, True, False, 10, False, dtPart2Subjects.Rows(row)("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, "G" & xRow).Cells.WrapText = True
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, grade, False, rgbColor, False)

                    ' Writes one row per tool beneath the subject. Each tool name is indented by
                    ' three spaces. Its grade is built from ToolGradePoint across the three terms
                    ' in the same best/average way as the subject grade. Rows with a null
                    ' ToolGrade are excluded by the filter, so they add neither a point nor a
                    ' count.
                    If isToolApply = True Then
                        For kow As Integer = 0 To dr.Length - 1
                            dr1 = dtPart2ToolMarks.Select("ToolId=" & dr(kow)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(row)("SubjectId") & " And TermId=" & gcnstTerm1Id & " And ToolGrade is not null")
                            dr2 = dtPart2ToolMarks.Select("ToolId=" & dr(kow)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(row)("SubjectId") & " And TermId=" & gcnstTerm2Id & " And ToolGrade is not null")
                            dr3 = dtPart2ToolMarks.Select("ToolId=" & dr(kow)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(row)("SubjectId") & " And TermId=" & gcnstTerm3Id & " And ToolGrade is not null")
                            Dim newGrade1 As String
                            Dim newGradePoint1 As String
                            newGrade1 = ""
                            newGradePoint1 = ""
                            Dim newmarkslen1 As Integer
                            newmarkslen1 = 0
                            ' Merges the tool's term grade points in term order. For example, term
                            ' 1 at 7 and term 2 at 9 give "7,9" with newmarkslen1 at 2.
                            If dr1.Length > 0 Then
                                newGradePoint1 = dr1(0)("ToolGradePoint")
                                newmarkslen1 = newmarkslen1 + 1
                            End If
                            If dr2.Length > 0 Then
                                If newGradePoint1 = "" Then
                                    newGradePoint1 = dr2(0)("ToolGradePoint")
                                Else
                                    newGradePoint1 = newGradePoint1 + ("," & dr2(0)("ToolGradePoint"))
                                End If
                                newmarkslen1 = newmarkslen1 + 1
                            End If
                            If dr3.Length > 0 Then
                                If newGradePoint1 = "" Then
                                    newGradePoint1 = dr3(0)("ToolGradePoint")
                                Else
                                    newGradePoint1 = newGradePoint1 + ("," & dr3(0)("ToolGradePoint"))
                                End If
                                newmarkslen1 = newmarkslen1 + 1
                            End If
                            If chkBest.Checked = True Then
                                If newmarkslen1 <> 0 Then
                                    newGrade1 = getBestValue(newGradePoint1, newmarkslen1)
                                Else
                                    newGrade1 = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If newmarkslen1 <> 0 Then
                                    newGrade1 = getAvgValue(newGradePoint1, newmarkslen1)
                                Else
                                    newGrade1 = ""
                                End If
                            End If
                            ' Each tool row takes the next row, so the Part 2 block grows by one
                            ' row per subject plus one per shown tool.
                            xRow = xRow + 1

                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If
                            setCellValues(shxl, "C" & xRow, "G" & xRow, True, False, 10, False, "   " & dr(kow)("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, "G" & xRow).Cells.WrapText = True

                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If

                            setCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True, newGrade1, False, rgbColor, False)
                            newGrade1 = ""
                            newmarkslen1 = 0

                        Next
                    End If
                Next
            End If
            ' Saves the last Part 2 row. xRow is then rewound to the header row so that Part 3
            ' writes its rows alongside Part 2 instead of below it.
            part2EndRow = xRow
            ' gradeA, gradePointA and markslenA are declared outside the Part 3 loop. The
            ' plain-subject branch resets gradePointA and markslenA for each subject before using
            ' them.
            Dim gradeA As String
            gradeA = ""
            Dim gradePointA As String
            gradePointA = ""
            Dim markslenA As Integer
            markslenA = 0
            Dim checkFlag As Boolean = False
            Dim starRowXr1 As Integer = backXr
            xRow = backXr
            If dtPart3Subjects.Rows.Count > 0 Then

                ' Each Part 3 subject is written either as a single graded row or, when tools
                ' apply, as a list of tool rows followed by an "Overall Discipline" row.
                For row As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Part 3 tools apply under the same checkbox, table and "Y" conditions as Part
                    ' 2, but they are matched on TrialId only. dr1Part3 keeps the matched tools
                    ' for the tool loop.
                    If chkShowTools.Checked = True Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            dr1Part3 = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(row)("TrialId"))
                            If dr1Part3.Length > 0 Then
                                If dr1Part3(0)("ShowToolInReportCard") = "Y" Then
                                    checkFlag = True
                                Else
                                    checkFlag = False
                                End If
                            Else
                                checkFlag = False
                            End If
                        Else
                            checkFlag = False
                        End If
                    Else
                        checkFlag = False
                    End If
                    ' Without tools, the subject gets one row: the name in J to term1ColumnName1,
                    ' and the grade in the two grade columns. The grade comes from the per-term
                    ' GradePoint merge and the best/average choice, as in Part 2.
                    If checkFlag = False Then
                        drMarks1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drMarks2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        drMarks3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                        gradePointA = ""
                        markslenA = 0
                        ' Merges up to three term grade points in term order, counting how many
                        ' were found. For example, only term 2 at 5 gives "5" with a count of 1.
                        If drMarks1.Length > 0 Then
                            gradePointA = drMarks1(0)("GradePoint")
                            markslenA = markslenA + 1
                        End If
                        If drMarks2.Length > 0 Then
                            If gradePointA = "" Then
                                gradePointA = drMarks2(0)("GradePoint")
                            Else
                                gradePointA = gradePointA + ("," & drMarks2(0)("GradePoint"))
                            End If
                            markslenA = markslenA + 1
                        End If
                        If drMarks3.Length > 0 Then
                            If gradePointA = "" Then
                                gradePointA = drMarks3(0)("GradePoint")
                            Else
                                gradePointA = gradePointA + ("," & drMarks3(0)("GradePoint"))
                            End If
                            markslenA = markslenA + 1
                        End If

                        If chkBest.Checked = True Then
                            If markslenA <> 0 Then
                                gradeA = getBestValue(gradePointA, markslenA)
                            Else
                                gradeA = ""
                            End If
                        ElseIf chkAvg.Checked = True Then
                            If markslenA <> 0 Then
                                gradeA = getAvgValue(gradePointA, markslenA)
                            Else
                                gradeA = ""
                            End If
                        End If
                        ' The row advances for each plain Part 3 subject, starting from the header
                        ' row because xRow was rewound above.
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "J" & xRow, term1ColumnName1 & xRow, True, False, 10, False, dtPart3Subjects.Rows(row)("SubjectName"), False, rgbColor, False)
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, term1ColumnName2 & xRow, term1ColumnName3 & xRow, True, True, 10, True, gradeA, False, rgbColor, False)

                    Else
                        ' Tools branch: these accumulators collect the current tool's grade points
                        ' and the overall discipline grade points.
                        Dim gradeA1 As String
                        Dim gradePointA1 As String
                        Dim markslenA1 As Integer
                        Dim gradeOverAll As String
                        Dim gradePointOverAll As String
                        Dim to1 As Integer
                        gradeA1 = ""
                        gradePointA1 = ""
                        markslenA1 = 0
                        gradeOverAll = ""
                        gradePointOverAll = ""
                        to1 = 0
                        markslenA = 0

                        Dim row1 As DataRow()
                        Dim row2 As DataRow()
                        Dim row3 As DataRow()
                        ' row1 to row3 test whether dtPart3ToolMarks has any row at all for each
                        ' term, across the whole table rather than for this student or trial. The
                        ' trial-level GradePoint for a term contributes to the overall only when
                        ' that term has no tool marks anywhere in the table.
                        row1 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        row2 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        row3 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                        If row1.Length = 0 Then
                            drMarks1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If drMarks1.Length > 0 Then
                                gradePointOverAll = drMarks1(0)("GradePoint")
                                to1 = to1 + 1
                            End If
                        End If
                        If row2.Length = 0 Then
                            drMarks2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If drMarks2.Length > 0 Then
                                If gradePointOverAll = "" Then
                                    gradePointOverAll = drMarks2(0)("GradePoint")
                                Else
                                    gradePointOverAll = gradePointOverAll + ("," & drMarks2(0)("GradePoint"))
                                End If
                                to1 = to1 + 1
                            End If
                        End If
                        If row3.Length = 0 Then
                            drMarks3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(row)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If drMarks3.Length > 0 Then
                                If gradePointOverAll = "" Then
                                    gradePointOverAll = drMarks3(0)("GradePoint")
                                Else
                                    gradePointOverAll = gradePointOverAll + ("," & drMarks3(0)("GradePoint"))
                                End If
                                to1 = to1 + 1
                            End If
                        End If
                        ' The overall grade is computed from trial marks only when none of the
                        ' three terms has tool marks. Otherwise, gradeOverAll is produced inside
                        ' the tool loop below.
                        If row1.Length = 0 And row2.Length = 0 And row3.Length = 0 Then
                            If chkBest.Checked = True Then
                                If to1 <> 0 Then
                                    gradeOverAll = getBestValue(gradePointOverAll, to1)
                                Else
                                    gradeOverAll = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If to1 <> 0 Then
                                    gradeOverAll = getAvgValue(gradePointOverAll, to1)
                                Else
                                    gradeOverAll = ""
                                End If
                            End If
                        End If

                        ' For each tool, fetches the student's tool marks per term. ToolGradePoint
                        ' feeds the tool's own grade, and OverAllGradePoint from the same rows
                        ' feeds the overall. Both lists use the same count, markslenA1, so their
                        ' lengths match term for term.
                        For shox As Integer = 0 To dr1Part3.Length - 1
                            drMarks1 = dtPart3ToolMarks.Select("ToolId=" & dr1Part3(shox)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            drMarks2 = dtPart3ToolMarks.Select("ToolId=" & dr1Part3(shox)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            drMarks3 = dtPart3ToolMarks.Select("ToolId=" & dr1Part3(shox)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If drMarks1.Length > 0 Then
                                ' When term 1 is present, the tool list starts from its point, and
                                ' the overall list is replaced rather than appended to.
                                gradePointA1 = drMarks1(0)("ToolGradePoint")
                                gradePointOverAll = drMarks1(0)("OverAllGradePoint")
                                markslenA1 = markslenA1 + 1
                            End If
                            If drMarks2.Length > 0 Then
                                If gradePointA1 = "" Then
                                    gradePointA1 = drMarks2(0)("ToolGradePoint")
                                Else
                                    gradePointA1 = gradePointA1 + ("," & drMarks2(0)("ToolGradePoint"))
                                End If
                                If gradePointOverAll = "" Then
                                    gradePointOverAll = drMarks2(0)("OverAllGradePoint")
                                Else
                                    gradePointOverAll = gradePointOverAll + ("," & drMarks2(0)("OverAllGradePoint"))
                                End If
                                markslenA1 = markslenA1 + 1
                            End If
                            If drMarks3.Length > 0 Then
                                If gradePointA1 = "" Then
                                    gradePointA1 = drMarks3(0)("ToolGradePoint")
                                Else
                                    gradePointA1 = gradePointA1 + ("," & drMarks3(0)("ToolGradePoint"))
                                End If
                                If gradePointOverAll = "" Then
                                    gradePointOverAll = drMarks3(0)("OverAllGradePoint")
                                Else
                                    gradePointOverAll = gradePointOverAll + ("," & drMarks3(0)("OverAllGradePoint"))
                                End If
                                markslenA1 = markslenA1 + 1
                            End If
                            ' The tool and overall grades are recomputed on each iteration
                            ' whenever chkBest or chkAvg is checked. As a result, the Overall
                            ' Discipline row shows the value produced in the last tool's
                            ' iteration.
                            If chkBest.Checked = True Then
                                If markslenA1 <> 0 Then
                                    gradeA1 = getBestValue(gradePointA1, markslenA1)
                                    gradeOverAll = getBestValue(gradePointOverAll, markslenA1)
                                Else
                                    gradeA1 = ""
                                    gradeOverAll = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If markslenA1 <> 0 Then
                                    gradeA1 = getAvgValue(gradePointA1, markslenA1)
                                    gradeOverAll = getAvgValue(gradePointOverAll, markslenA1)
                                Else
                                    gradeA1 = ""
                                    gradeOverAll = ""
                                End If
                            End If

                            ' Each tool gets its own row in the Part 3 area, with the name
                            ' indented by three spaces.
                            xRow = xRow + 1
                            ' Tool names longer than 22 characters get a taller row of 21.75
                            ' points.
                            If Len(dr1Part3(shox)("ToolName")) > 22 Then
                                shxl.Rows(xRow, Missing.Value).RowHeight = 21.75
                            End If
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, "J" & xRow, term1ColumnName1 & xRow, True, False, 10, False, "   " & dr1Part3(shox)("ToolName"), False, rgbColor, False)
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, term1ColumnName2 & xRow, term1ColumnName3 & xRow, True, False, 10, True, gradeA1, False, rgbColor, False)
                            ' Resets the term count so the next tool's merge starts from zero.
                            markslenA1 = 0
                        Next
                        ' The "Overall Discipline" row follows the subject's tool rows and shows
                        ' gradeOverAll in the grade columns.
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "J" & xRow, term1ColumnName1 & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, term1ColumnName2 & xRow, term1ColumnName3 & xRow, True, True, 10, True, gradeOverAll, False, rgbColor, False)
                    End If
                Next
            End If
            ' Saves the last Part 3 row. If Part 3 wrote nothing, this is still the header row.
            part3EndRow = xRow

            ' Moves xRow to the lower of the two block ends so that later content starts below
            ' both blocks. ipl is the number of body rows in the taller block. For example, with
            ' the header at row 20, Part 2 ending at 27 and Part 3 ending at 24, xRow becomes 27
            ' and ipl is 7, covering rows 21 to 27. starRowXr1 equals backXr, so both branches
            ' measure from the same start row.
            Dim ipl As Integer
            If part2EndRow > part3EndRow Then
                xRow = part2EndRow
                ipl = part2EndRow - backXr
            Else
                xRow = part3EndRow
                ipl = part3EndRow - starRowXr1
            End If


            ' Recolours the body of both parts over the ipl rows, so the shorter block's unused
            ' rows match the taller block. With fill colour on, name columns become lavender and
            ' grade columns become pale green; with it off, they become white.
            If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then
                If chkShowFillColor.Checked = True Then
                    shxl.Range("C" & backXr + 1, "G" & backXr + ipl).Interior.Color = RGB(231, 227, 249)
                    shxl.Range("J" & backXr + 1, term1ColumnName1 & backXr + ipl).Interior.Color = RGB(231, 227, 249)
                    shxl.Range("H" & backXr + 1, "I" & backXr + ipl).Interior.Color = RGB(224, 228, 170)
                    shxl.Range(term1ColumnName2 & backXr + 1, term1ColumnName3 & backXr + ipl).Interior.Color = RGB(224, 228, 170)
                Else
                    shxl.Range("C" & backXr + 1, "G" & backXr + ipl).Interior.Color = RGB(255, 255, 255)
                    shxl.Range("J" & backXr + 1, term1ColumnName1 & backXr + ipl).Interior.Color = RGB(255, 255, 255)
                    shxl.Range("F" & backXr + 1, "I" & backXr + ipl).Interior.Color = RGB(255, 255, 255)
                    shxl.Range(term1ColumnName2 & backXr + 1, term1ColumnName3 & backXr + ipl).Interior.Color = RGB(255, 255, 255)
                End If
            End If

        End If
    End Sub

End Class
