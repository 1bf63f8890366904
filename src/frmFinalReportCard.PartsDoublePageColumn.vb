' Writes the co-scholastic ("Part 2") and discipline ("Part 3") sections of one student's final
' report card into an Excel worksheet, one row at a time, starting below the row passed in. The
' caller sees where writing stopped through the by-reference row counter. For each subject it
' looks up that student's GradePoint for up to three terms and joins the values into a
' comma-separated list. It then reduces the list through getBestValue or getAvgValue, depending on
' which option check box is ticked. Optional tool rows go under a subject, each with its own
' reduced value. Cell text and fill pass through setCellValues, with the fill colour carried in
' the shared rgbColor string. Nothing is written unless chkShowCo_Scholastic_Subjects is checked,
' and the Part 2 and Part 3 data tables must already be loaded.
Imports Microsoft.Office.Interop
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is ByRef: on entry it is the last row already used, and each header, subject, tool or
    ''' overall row adds one before being written, so on return it names the last row this method
    ''' filled. admNo is joined into DataTable.Select filters without quotes, so it is parsed as a
    ''' numeric literal in every filter.
    ''' </summary>
    Private Sub part2AndPart3DoublePageSingleColum(ByVal shxl As Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        ' One flag serves both the Part 2 and Part 3 subject loops; every branch of the nested
        ' checks below assigns it before it is read, so a value from an earlier subject never
        ' leaks into the next.
        Dim boolToolExists As Boolean = False
        Dim drToolExists() As DataRow

        '-- Part 2 Marks
        If (chkShowCo_Scholastic_Subjects.Checked = True) Then

            ' Section header row: column C gets a solid colour, the title spans D–J, and the two
            ' term captions take K–M and N–P.
            xRow = xRow + 1
            ' The first cell is coloured directly through the Interior.Color property with the
            ' integer that RGB returns, while every other cell goes through setCellValues with an
            ' "r,g,b" string.
            shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            ' rgbColor is a form-level field read by setCellValues at call time, so each colour
            ' assignment has to come immediately before the call it is meant for; reordering these
            ' pairs would paint cells with the previous colour.
            setCellValues(shxl, "D" & xRow, "J" & xRow, True, True, 10, False, "Part 2-Co-Scholastic", False, rgbColor, False)

            ' When fill colours are switched off, white is passed instead, so the same calls still
            ' run and only the colour changes.
            If (chkShowFillColor.Checked = True) Then

                rgbColor = "201,208,110"
            Else

                rgbColor = "255,255,255"
            End If

            setCellValues(shxl, "K" & xRow, "M" & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)
            If (chkShowFillColor.Checked = True) Then

                rgbColor = "253,203,61"
            Else

                rgbColor = "255,255,255"
            End If

            ' The N–P range captioned here is the same span into which every subject and tool
            ' value below is written.
            setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)
            Dim drSubjectTerm1(), drSubjectTerm2(), drSubjectTerm3(), drToolsTerm1(), drToolsTerm2(), drToolsTerm3() As DataRow
            Dim dblValueTerm1, dblValueTerm2, dblValueTerm3, dblFinalavg As Double
            Dim strAllMarks, strTermBestValue As String
            Dim intMarksCount, intTotCount As Integer
            ' An empty subject table leaves only the header row written for Part 2.
            If (dtPart2Subjects.Rows.Count > 0) Then
                For intSubjectList As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                    If Not (chkShowFillColor.Checked = True) Then

                        rgbColor = ""
                    Else

                        rgbColor = "255,255,255"
                    End If

                    If (chkShowTools.Checked = True) Then
                        If (dtPart2Tools.Rows.Count > 0) Then
                            ' Tool rows are matched on both TrialId and SubjectId. Only the first
                            ' match's ShowToolInReportCard decides whether all matches are listed:
                            ' with three tool rows where the first holds "N", none is shown even
                            ' if the others hold "Y".
                            drToolExists = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(intSubjectList).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(intSubjectList).Item("SubjectId"))
                            If (drToolExists.Length > 0) Then
                                If (drToolExists(0)("ShowToolInReportCard") = "Y") Then
                                    boolToolExists = True
                                Else
                                    boolToolExists = False
                                End If
                            Else
                                boolToolExists = False
                            End If
                        Else
                            boolToolExists = False
                        End If
                    Else
                        boolToolExists = False
                    End If

                    ' The marks list, the count and the result are reset for every subject, so one
                    ' subject's grades never mix into the next.
                    strTermBestValue = ""
                    strAllMarks = ""
                    intTotCount = 0
                    ' One lookup per term, each filtered by trial, student and term id; where
                    ' several rows match, only the first one's GradePoint is used.
                    drSubjectTerm1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drSubjectTerm2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    drSubjectTerm3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                    ' The list is built in term order and skips missing terms. Example: Term 1
                    ' gives "8", Term 2 has no row, and Term 3 gives "6", so strAllMarks becomes
                    ' "8,6" and intTotCount becomes 2.
                    If (drSubjectTerm1.Length > 0) Then
                        strAllMarks = drSubjectTerm1(0)("GradePoint")
                        intTotCount = intTotCount + 1
                    End If
                    If (drSubjectTerm2.Length > 0) Then
                        If (strAllMarks = "") Then
                            strAllMarks = drSubjectTerm2(0)("GradePoint")
                        Else
                            strAllMarks = strAllMarks + "," + drSubjectTerm2(0)("GradePoint")
                        End If
                        intTotCount = intTotCount + 1
                    End If
                    If (drSubjectTerm3.Length > 0) Then
                        If (strAllMarks = "") Then
                            strAllMarks = drSubjectTerm3(0)("GradePoint")
                        Else
                            strAllMarks = strAllMarks + "," + drSubjectTerm3(0)("GradePoint")
                        End If
                        intTotCount = intTotCount + 1
                    End If
                    ' Best is tested first, so it wins when both boxes are ticked. With neither
                    ' ticked, the value stays at the empty string set above. A count of zero also
                    ' yields an empty cell without calling the helper.
                    If (chkBest.Checked = True) Then
                        If (intTotCount = 0) Then
                            strTermBestValue = ""
                        Else
                            strTermBestValue = getBestValue(strAllMarks, intTotCount)
                        End If
                    ElseIf (chkAvg.Checked = True) Then
                        If (intTotCount = 0) Then
                            strTermBestValue = ""
                        Else
                            strTermBestValue = getAvgValue(strAllMarks, intTotCount)
                        End If
                    End If

                    ' Each subject takes exactly one row, and its tool rows, if any, follow
                    ' directly beneath it.
                    xRow = xRow + 1
                    Dim strSubjectName As String = dtPart2Subjects.Rows(intSubjectList).Item("SubjectName")
                    Dim intSubCharacterLength As Integer = strSubjectName.Length
                    If Not (chkShowFillColor.Checked = True) Then

                        rgbColor = "255,255,255"
                    Else

                        rgbColor = "231,227,249"
                    End If

                    ' The subject name fills the merged-looking span C–M with text wrapping on, so
                    ' long names grow downward instead of spilling into the value column.
                    setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, dtPart2Subjects.Rows(intSubjectList).Item("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, "M" & xRow).Cells.WrapText = True
                    If (chkShowFillColor.Checked = True) Then

                        rgbColor = "224,228,170"
                    Else

                        rgbColor = "255,255,255"
                    End If

                    ' The subject's reduced grade goes into N–P, under the second term caption.
                    setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, strTermBestValue, False, rgbColor, False)
                    Dim strAllToolMarks As String = ""
                    Dim strToolTermBestValue As String = ""
                    ' The count is cleared before the tool loop; the tool list starts empty
                    ' because it was just declared.
                    intTotCount = 0
                    If (boolToolExists = True) Then
                        ' Each tool matched above gets its own row; its marks are looked up by
                        ' tool, student, subject and term, three lookups per tool.
                        For intToolCount As Integer = 0 To drToolExists.Length - 1
                            drToolsTerm1 = dtPart2ToolMarks.Select("ToolId=" & drToolExists(intToolCount)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(intSubjectList).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            drToolsTerm2 = dtPart2ToolMarks.Select("ToolId=" & drToolExists(intToolCount)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(intSubjectList).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)
                            drToolsTerm3 = dtPart2ToolMarks.Select("ToolId=" & drToolExists(intToolCount)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(intSubjectList).Item("SubjectId") & " And TermId=" & gcnstTerm3Id)
                            If (drToolsTerm1.Length > 0) Then
                                ' Term 1 assigns rather than appends; this is correct only because
                                ' the list is emptied at the end of each tool iteration.
                                strAllToolMarks = drToolsTerm1(0)("GradePoint")
                                intTotCount = intTotCount + 1
                            End If
                            If (drToolsTerm2.Length > 0) Then
                                If (strAllToolMarks = "") Then
                                    strAllToolMarks = drToolsTerm2(0)("GradePoint")
                                Else
                                    strAllToolMarks = strAllToolMarks + "," + drToolsTerm2(0)("GradePoint")
                                End If
                                intTotCount = intTotCount + 1
                            End If
                            If (drToolsTerm3.Length > 0) Then
                                If (strAllToolMarks = "") Then
                                    strAllToolMarks = drToolsTerm3(0)("GradePoint")
                                Else
                                    strAllToolMarks = strAllToolMarks + "," + drToolsTerm3(0)("GradePoint")
                                End If
                                intTotCount = intTotCount + 1
                            End If
                            ' Tools use the same Best-over-Avg precedence and the same empty
                            ' result for zero terms as subjects do.
                            If (chkBest.Checked = True) Then
                                If (intTotCount = 0) Then
                                    strToolTermBestValue = ""
                                Else
                                    strToolTermBestValue = getBestValue(strAllToolMarks, intTotCount)
                                End If
                            ElseIf (chkAvg.Checked = True) Then
                                If (intTotCount = 0) Then
                                    strToolTermBestValue = ""
                                Else
                                    strToolTermBestValue = getAvgValue(strAllToolMarks, intTotCount)
                                End If
                            End If
                            xRow = xRow + 1

                            If Not (chkShowFillColor.Checked = True) Then

                                rgbColor = "255,255,255"
                            Else

                                rgbColor = "231, 227, 241"
                            End If

                            Dim strToolName As String = drToolExists(intToolCount)("ToolName")
                            Dim ssubNameLength As Integer = strToolName.Length
                            ' Three leading spaces indent the tool name so it reads as a child of
                            ' the subject row above.
                            setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, "   " & drToolExists(intToolCount)("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, "M" & xRow).Cells.WrapText = True
                            If (chkShowFillColor.Checked = True) Then

                                rgbColor = "224,228,170"
                            Else

                                rgbColor = "255,255,255"
                            End If

                            ' The tool's reduced grade is written in the same N–P span as its
                            ' subject's value.
                            setCellValues(shxl, "N" & xRow, "P" & xRow, True, False, 10, True, strToolTermBestValue, False, rgbColor, False)
                            ' The count and marks are reset after each tool row so the next tool
                            ' starts from zero.
                            intTotCount = 0
                            strAllToolMarks = ""

                        Next
                    End If
                    ' The count is cleared again after the subject so the next iteration starts
                    ' from zero, even when no tool loop ran.
                    intTotCount = 0
                Next

            End If
            '-- Part 2 Marks
            Dim bimShowFirstTermToolsSubjects, bimShowSecondTermToolsSubjects, bimShowThirdTermToolsSubjects As Boolean
            bimShowFirstTermToolsSubjects = False
            bimShowSecondTermToolsSubjects = False
            bimShowThirdTermToolsSubjects = False

            '-- Part 3 Marks
            xRow = xRow + 1

            ' Part 3 header: the title runs D–M, wider than the Part 2 title, because only one
            ' "Grade" column (N–P) follows.
            shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shxl, "D" & xRow, "M" & xRow, True, True, 10, False, "Part 3-Discipline", False, rgbColor, False)
            If (chkShowFillColor.Checked = True) Then

                rgbColor = "201,208,110"
            Else

                rgbColor = "255,255,255"
            End If

            setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, "Grade", False, rgbColor, False)

            ' An empty discipline subject table leaves only the Part 3 header written.
            If (dtPart3Subjects.Rows.Count > 0) Then
                For intSubjectList As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                    If Not (chkShowFillColor.Checked = True) Then

                        rgbColor = ""
                    Else

                        rgbColor = "255,255,255"
                    End If

                    If (chkShowTools.Checked = True) Then
                        If (dtPart3Tools.Rows.Count > 0) Then
                            ' Unlike Part 2, discipline tools are matched by TrialId only, with no
                            ' SubjectId condition; the first match's ShowToolInReportCard flag
                            ' again governs all of them.
                            drToolExists = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(intSubjectList).Item("TrialId"))
                            If (drToolExists.Length > 0) Then
                                If (drToolExists(0)("ShowToolInReportCard") = "Y") Then
                                    boolToolExists = True
                                Else
                                    boolToolExists = False
                                End If
                            Else
                                boolToolExists = False
                            End If
                        Else
                            boolToolExists = False
                        End If
                    Else
                        boolToolExists = False
                    End If

                    ' Without tools, a discipline subject produces a single row, computed exactly
                    ' like a Part 2 subject row.
                    If (boolToolExists = False) Then

                        strTermBestValue = ""
                        strAllMarks = ""
                        intTotCount = 0
                        ' Same three per-term lookups as in Part 2, against the discipline marks
                        ' table.
                        drSubjectTerm1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drSubjectTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        drSubjectTerm3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        strAllMarks = ""
                        intTotCount = 0
                        If (drSubjectTerm1.Length > 0) Then
                            strAllMarks = drSubjectTerm1(0)("GradePoint")
                            intTotCount = intTotCount + 1
                        End If
                        If (drSubjectTerm2.Length > 0) Then
                            If (strAllMarks = "") Then
                                strAllMarks = drSubjectTerm2(0)("GradePoint")
                            Else
                                strAllMarks = strAllMarks + "," + drSubjectTerm2(0)("GradePoint")
                            End If
                            intTotCount = intTotCount + 1
                        End If
                        If (drSubjectTerm3.Length > 0) Then
                            If (strAllMarks = "") Then
                                strAllMarks = drSubjectTerm3(0)("GradePoint")
                            Else
                                strAllMarks = strAllMarks + "," + drSubjectTerm3(0)("GradePoint")
                            End If
                            intTotCount = intTotCount + 1
                        End If
                        If (chkBest.Checked = True) Then
                            If (intTotCount = 0) Then
                                strTermBestValue = ""
                            Else
                                strTermBestValue = getBestValue(strAllMarks, intTotCount)
                            End If
                        ElseIf (chkAvg.Checked = True) Then
                            If (intTotCount = 0) Then
                                strTermBestValue = ""
                            Else
                                strTermBestValue = getAvgValue(strAllMarks, intTotCount)
                            End If
                        End If
                        xRow = xRow + 1
                        If (chkShowFillColor.Checked = True) Then

                            rgbColor = "231,227,249"
                        Else

                            rgbColor = "255,255,255"
                        End If

                        ' Here the subject name is placed in J–M rather than C–M, and no wrapping
                        ' is set for it.
                        setCellValues(shxl, "J" & xRow, "M" & xRow, True, False, 10, False, dtPart3Subjects.Rows(intSubjectList).Item("SubjectName"), False, rgbColor, False)
                        If (chkShowFillColor.Checked = True) Then

                            rgbColor = "224,228,170"
                        Else

                            rgbColor = "255,255,255"
                        End If

                        ' The grade fills N–P; an empty string leaves the cell blank apart from
                        ' its fill.
                        setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, False, strTermBestValue, False, rgbColor, False)
                    Else
                        ' With tools, the subject produces one row per tool followed by an
                        ' "Overall Discipline" row; no separate row carries the subject's own
                        ' name.
                        Dim strToolTermBestValue, strTotalAvgGradePoint As String
                        Dim strAllToolMarks, strTotalAllGradePoint As String
                        Dim intToolTotCount, intTotalGradeCount As Integer

                        strToolTermBestValue = ""
                        strAllToolMarks = ""
                        strTotalAvgGradePoint = ""
                        strTotalAllGradePoint = ""
                        intToolTotCount = 0
                        intTotalGradeCount = 0
                        intTotCount = 0

                        ' These three selects filter on TermId alone across the whole tool-marks
                        ' table, so they only tell whether any tool mark exists for that term,
                        ' regardless of student or trial.
                        Dim drTerm1Tools() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        Dim drTerm2Tools() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim drTerm3Tools() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                        ' For a term with no tool marks in the table, this student's trial-level
                        ' GradePoint for that term is collected into the overall list instead.
                        If (drTerm1Tools.Length = 0) Then
                            drSubjectTerm1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If (drSubjectTerm1.Length > 0) Then
                                strTotalAllGradePoint = drSubjectTerm1(0)("GradePoint")
                                intTotalGradeCount = intTotalGradeCount + 1
                            End If
                        End If
                        ' Term 2 appends to whatever Term 1 contributed, keeping the
                        ' comma-separated order.
                        If (drTerm2Tools.Length = 0) Then
                            drSubjectTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If (drSubjectTerm2.Length > 0) Then
                                If (strTotalAllGradePoint = "") Then
                                    strTotalAllGradePoint = drSubjectTerm2(0)("GradePoint")
                                Else
                                    strTotalAllGradePoint = strTotalAllGradePoint + "," + drSubjectTerm2(0)("GradePoint")
                                End If

                                intTotalGradeCount = intTotalGradeCount + 1
                            End If
                        End If
                        If (drTerm3Tools.Length = 0) Then
                            drSubjectTerm3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(intSubjectList).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If (drSubjectTerm3.Length > 0) Then
                                If (strTotalAllGradePoint = "") Then
                                    strTotalAllGradePoint = drSubjectTerm3(0)("GradePoint")
                                Else
                                    strTotalAllGradePoint = strTotalAllGradePoint + "," + drSubjectTerm3(0)("GradePoint")
                                End If

                                intTotalGradeCount = intTotalGradeCount + 1
                            End If
                        End If
                        ' The trial-only overall value is reduced here only when no term has any
                        ' tool marks; otherwise it comes from the tool loop.
                        If (drTerm1Tools.Length = 0 And drTerm2Tools.Length = 0 And drTerm3Tools.Length = 0) Then
                            If (chkBest.Checked = True) Then
                                If (intTotalGradeCount = 0) Then
                                    strTotalAvgGradePoint = ""
                                Else
                                    strTotalAvgGradePoint = getBestValue(strTotalAllGradePoint, intTotalGradeCount)
                                End If
                            ElseIf (chkAvg.Checked = True) Then
                                If (intTotalGradeCount = 0) Then
                                    strTotalAvgGradePoint = ""
                                Else
                                    strTotalAvgGradePoint = getAvgValue(strTotalAllGradePoint, intTotalGradeCount)
                                End If
                            End If
                        End If
                        ' drToolExists is non-empty here, because boolToolExists can only be True
                        ' when the lookup above returned rows.
                        For intToolCount As Integer = 0 To drToolExists.Length - 1
                            drToolsTerm1 = dtPart3ToolMarks.Select("ToolId=" & drToolExists(intToolCount)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            drToolsTerm2 = dtPart3ToolMarks.Select("ToolId=" & drToolExists(intToolCount)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            drToolsTerm3 = dtPart3ToolMarks.Select("ToolId=" & drToolExists(intToolCount)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If (drToolsTerm1.Length > 0) Then
                                ' Two lists are built in parallel: ToolGradePoint feeds this
                                ' tool's row, and OverAllGradePoint feeds the Overall Discipline
                                ' row. Assigning here replaces anything already in the overall
                                ' list, including trial grades gathered above.
                                strAllToolMarks = drToolsTerm1(0)("ToolGradePoint")
                                strTotalAllGradePoint = drToolsTerm1(0)("OverAllGradePoint")
                                intToolTotCount = intToolTotCount + 1
                            End If
                            ' Later terms append to both lists, so a term present for the tool
                            ' adds one entry to each list and one to the shared count.
                            If (drToolsTerm2.Length > 0) Then
                                If (strAllToolMarks = "") Then
                                    strAllToolMarks = drToolsTerm2(0)("ToolGradePoint")
                                Else
                                    strAllToolMarks = strAllToolMarks + "," + drToolsTerm2(0)("ToolGradePoint")
                                End If
                                If (strTotalAllGradePoint = "") Then
                                    strTotalAllGradePoint = drToolsTerm2(0)("OverAllGradePoint")
                                Else
                                    strTotalAllGradePoint = strTotalAllGradePoint + "," + drToolsTerm2(0)("OverAllGradePoint")
                                End If

                                intToolTotCount = intToolTotCount + 1
                            End If
                            If (drToolsTerm3.Length > 0) Then
                                If (strAllToolMarks = "") Then
                                    strAllToolMarks = drToolsTerm3(0)("ToolGradePoint")
                                Else
                                    strAllToolMarks = strAllToolMarks + "," + drToolsTerm3(0)("ToolGradePoint")
                                End If
                                If (strTotalAllGradePoint = "") Then
                                    strTotalAllGradePoint = drToolsTerm3(0)("OverAllGradePoint")
                                Else
                                    strTotalAllGradePoint = strTotalAllGradePoint + "," + drToolsTerm3(0)("OverAllGradePoint")
                                End If
                                intToolTotCount = intToolTotCount + 1
                            End If
                            ' Both lists are reduced with the same count. Example: Term 1 gives
                            ' tool 7 and overall 8, Term 3 gives tool 5 and overall 6, so the
                            ' lists are "7,5" and "8,6" with a count of 2. Under Best or Avg, a
                            ' tool with no marks clears the overall value too.
                            If (chkBest.Checked = True) Then
                                If (intToolTotCount = 0) Then
                                    strToolTermBestValue = ""
                                    strTotalAvgGradePoint = ""
                                Else
                                    strToolTermBestValue = getBestValue(strAllToolMarks, intToolTotCount)
                                    strTotalAvgGradePoint = getBestValue(strTotalAllGradePoint, intToolTotCount)
                                End If
                            ElseIf (chkAvg.Checked = True) Then
                                If (intToolTotCount = 0) Then
                                    strToolTermBestValue = ""
                                    strTotalAvgGradePoint = ""
                                Else
                                    strToolTermBestValue = getAvgValue(strAllToolMarks, intToolTotCount)
                                    strTotalAvgGradePoint = getAvgValue(strTotalAllGradePoint, intToolTotCount)
                                End If
                            End If
                            ' Each tool occupies the next row, directly after the previous tool or
                            ' the Part 3 header.
                            xRow = xRow + 1
                            ' Tool names longer than 22 characters get a taller row; this section
                            ' sets no text wrapping, so the height is the only adjustment made for
                            ' long names.
                            If Len(CStr(drToolExists(intToolCount)("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If
                            If (chkShowFillColor.Checked = True) Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' The name carries the same three-space indent as Part 2 tool rows.
                            setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, "   " & drToolExists(intToolCount)("ToolName"), False, rgbColor, False)

                            If (chkShowFillColor.Checked = True) Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' The tool's own reduced grade goes in N–P.
                            setCellValues(shxl, "N" & xRow, "P" & xRow, True, False, 10, True, strToolTermBestValue, False, rgbColor, False)
                            ' The count and both lists are reset per tool, so the next tool starts
                            ' from zero.
                            intToolTotCount = 0
                            strAllToolMarks = ""
                            strTotalAllGradePoint = ""
                        Next
                        ' The overall row follows the last tool row.
                        xRow = xRow + 1
                        If (chkShowFillColor.Checked = True) Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        ' The "Overall Discipline" caption spans C–M like the tool names but
                        ' passes True in the fifth argument, matching the header calls rather than
                        ' the tool rows.
                        setCellValues(shxl, "C" & xRow, "M" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                        If (chkShowFillColor.Checked = True) Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        ' strTotalAvgGradePoint holds whatever the last tool iteration set under
                        ' Best or Avg, so the overall grade reflects the last tool processed. If
                        ' neither box is ticked, it keeps the trial-only result or stays empty.
                        setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, strTotalAvgGradePoint, False, rgbColor, False)
                    End If
                Next
            End If
            '-- Part 3 Marks
        End If

    End Sub
End Class
