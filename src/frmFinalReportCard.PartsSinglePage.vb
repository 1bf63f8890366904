' Writes one student's co-scholastic (Part 2) and discipline (Part 3) grade blocks into an Excel
' worksheet through Office interop, with the two parts side by side on shared rows. Part 2 fills
' columns C to I, and Part 3 fills columns from J onward, whose end letters depend on the form's
' tabulation flags. Both parts read subject, tool and mark rows from form-level DataTables,
' filtered by trial, subject, tool, admission number and term. Each cell is written through
' setCellValues using a colour string held in the shared rgbColor field. The caller passes the
' current row by reference and gets back the last row used by the taller part, after the whole
' body has been repainted in uniform column bands.
Imports Microsoft.Office.Interop

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is the last row already written. On return it holds the last row of this block, or
    ''' stays unchanged when the co-scholastic checkbox is off or both subject tables are empty.
    ''' admNo is spliced unquoted into every DataTable.Select filter, so the filter only parses when
    ''' it is a bare numeric literal.
    ''' </summary>
    Private Sub part2AndPart3SinglePage(ByVal shxl As Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        ' Decided afresh for each Part 2 subject. Every branch of the checks below assigns it, so
        ' no value carries over from the previous subject.
        Dim blnToolsShow As Boolean = False
        Dim drwPart2ToolMarks1(), drwPart2ToolMarks2(), drwPart3TrialMarks1(), drwPart3TrialMarks2() As DataRow
        Dim drwToolMarks1(), drwToolMarks2() As DataRow
        Dim drwPart3ToolMarks1(), drwPart3ToolMarks2(), drwPart3ToolMarks3() As DataRow
        Dim drwPart2Tools(), drwPart3Tools() As DataRow
        Dim xPart3Start, xPart3End As Integer
        Dim xPart2Start, xPart2End As Integer
        Dim xCnt As Integer

        ' The discipline label always starts at column J and ends at xDiscLabelEndCol. Term 1 and
        ' term 2 each take the next two columns after the label.
        Dim xDiscLabelEndCol As String
        Dim xDiscTerm1StartCol, xDiscTerm1EndCol As String
        Dim xDiscTerm2StartCol, xDiscTerm2EndCol As String

        ' All three layouts keep the same shape, with each term spanning two columns right after
        ' the label. New tabulation without the single-term 9/10 setting gives label J:N, term 1
        ' O:P and term 2 Q:R. With that setting the label is J:M, term 1 N:O and term 2 P:Q. The
        ' older layout shifts everything one more column left: J:L, M:N and O:P.
        If newTabulation Then
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                xDiscLabelEndCol = "M"
                xDiscTerm1StartCol = "N"
                xDiscTerm1EndCol = "O"
                xDiscTerm2StartCol = "P"
                xDiscTerm2EndCol = "Q"
            Else
                xDiscLabelEndCol = "N"
                xDiscTerm1StartCol = "O"
                xDiscTerm1EndCol = "P"
                xDiscTerm2StartCol = "Q"
                xDiscTerm2EndCol = "R"
            End If

        Else
            xDiscLabelEndCol = "L"
            xDiscTerm1StartCol = "M"
            xDiscTerm1EndCol = "N"
            xDiscTerm2StartCol = "O"
            xDiscTerm2EndCol = "P"
        End If

        ' When unchecked, nothing is written and xRow is left as the caller passed it.
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            ' One shared header row is added when either part has subjects, so both headers sit on
            ' the same row. Column C of that row gets a solid fill, and rgbColor is primed for the
            ' Part 2 title written next.
            If dtPart3Subjects.Rows.Count > 0 Or dtPart2Subjects.Rows.Count > 0 Then
                xRow = xRow + 1
                shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177,160,199"
            End If

            ' Besides its own titles, Part 2 writes empty cells across the discipline label and
            ' term columns, so those columns still get header colours when Part 3 has no subjects.
            ' If Part 3 has subjects, the next block overwrites the same cells with its titles.
            If dtPart2Subjects.Rows.Count > 0 Then
                'Part2 - CO_SCHOLASTIC
                setCellValues(shxl, "D" & xRow, "E" & xRow, True, True, 10, False, "Part 2-Co-Scholastic", False, rgbColor, False)
                ' Every section reuses one colour for term 1 and another for term 2, with a
                ' lighter pair for grade cells further down. Each falls back to white when the
                ' fill checkbox is off.
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                'F1,G1 term1  
                setCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                'H11,I11 termId2
                setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)
                rgbColor = "177,160,199"
                ' The placeholder over the discipline label columns always uses the fixed colour,
                ' regardless of the fill checkbox.
                setCellValues(shxl, "J" & xRow, xDiscLabelEndCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                'term1
                setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, True, 10, True, "", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                'term2
                setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, True, 10, True, "", False, rgbColor, False)
            End If

            ' Unlike the Part 2 title, this title's colour does follow the fill checkbox.
            If dtPart3Subjects.Rows.Count > 0 Then
                If chkShowFillColor.Checked = True Then
                    rgbColor = "177,160,199"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, "J" & xRow, xDiscLabelEndCol & xRow, True, True, 10, False, "Part 3-Discipline", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)
            End If

            'Part2 - CO_SCHOLASTIC
            xPart2Start = xRow
            ' xPart2Start, taken just above, is the header row. Subject rows begin one row below
            ' it, and Part 3 later restarts from the same row.
            If dtPart2Subjects.Rows.Count > 0 Then
                For i As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Tool rows are shown for a subject only when all of the following hold: the
                    ' tools checkbox is on, the tools table has rows, at least one tool matches
                    ' this trial and subject, and the first matching tool carries "Y". That first
                    ' row's flag decides for every tool of the subject.
                    If chkShowTools.Checked = True Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            ' drwPart2Tools is only refreshed here. The tool loop below runs only
                            ' when blnToolsShow is True, which can only happen after this line has
                            ' filled it for the current subject.
                            drwPart2Tools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId"))
                            If drwPart2Tools.Length > 0 Then
                                If drwPart2Tools(0)("ShowToolInReportCard") = "Y" Then
                                    blnToolsShow = True
                                Else
                                    blnToolsShow = False
                                End If
                            Else
                                blnToolsShow = False
                            End If
                        Else
                            blnToolsShow = False
                        End If
                    Else
                        blnToolsShow = False
                    End If
                    ' Only the first matching mark row per term is used. When there is none, the
                    ' grade cell is written empty so the row still gets its border colour.
                    drwPart2ToolMarks1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drwPart2ToolMarks2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    xRow = xRow + 1
                    ' Names longer than 27 characters get a double-height row so the wrapped text
                    ' fits in C:E. For example, a 30-character name gets 28.5 points, and a
                    ' 12-character name gets 14.25.
                    Dim xsubjectLen As Integer = CStr(dtPart2Subjects.Rows(i).Item("SubjectName")).Length
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"
                    End If
                    If xsubjectLen > 27 Then
                        shxl.Rows(xRow).RowHeight = "28.5"
                    Else
                        shxl.Rows(xRow).RowHeight = "14.25"
                    End If

                    ' The subject name spans C:E. Wrapping is turned on right after the merge so
                    ' long names break onto the taller row.
                    setCellValues(shxl, "C" & xRow, "E" & xRow, True, False, 10, False, dtPart2Subjects.Rows(i).Item("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, "E" & xRow).Cells.WrapText = True
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' The overall grade is written as read, with no DBNull check here, unlike the
                    ' tool grades below.
                    If drwPart2ToolMarks1.Length > 0 Then
                        setCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True, drwPart2ToolMarks1(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "254,229,160"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If drwPart2ToolMarks2.Length > 0 Then
                        setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, drwPart2ToolMarks2(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If
                    ' Tool rows are inserted directly under their subject row, and each one
                    ' advances xRow. A subject with three shown tools therefore uses four rows.
                    If blnToolsShow = True Then
                        For j As Integer = 0 To drwPart2Tools.Length - 1
                            ' Tool marks are matched on tool, student, subject and term together.
                            ' A tool shared by several subjects therefore shows each subject's own
                            ' grade.
                            drwToolMarks1 = dtPart2ToolMarks.Select("ToolId=" & drwPart2Tools(j).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            drwToolMarks2 = dtPart2ToolMarks.Select("ToolId=" & drwPart2Tools(j).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)
                            xRow = xRow + 1
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If

                            ' Tool names use a slightly lower threshold than subject names because
                            ' of the three-space indent added below.
                            If CStr(drwPart2Tools(j).Item("ToolName")).Length > 25 Then
                                shxl.Rows(xRow).RowHeight = "28.5"
                            Else
                                shxl.Rows(xRow).RowHeight = "14.25"
                            End If
                            ' The leading spaces indent the tool name visually under its subject
                            ' within the same C:E span.
                            setCellValues(shxl, "C" & xRow, "E" & xRow, True, False, 10, False, "   " & drwPart2Tools(j).Item("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If drwToolMarks1.Length > 0 Then
                                ' A mark row whose grade is DBNull is shown as an empty cell, the
                                ' same as a missing mark row.
                                If IsDBNull(drwToolMarks1(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True, drwToolMarks1(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            'H11,I11 termId2
                            If drwToolMarks2.Length > 0 Then
                                If IsDBNull(drwToolMarks2(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True, drwToolMarks2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        Next
                    End If

                Next
            End If

            ' The last row used by Part 2, which equals xPart2Start when Part 2 has no subjects.
            xPart2End = xRow

            'Part3 - DISCIPLINE
            Dim xRowFlag As Boolean = False
            ' Part 3 restarts from the Part 2 header row, so discipline rows fill columns J onward
            ' on the same rows as the co-scholastic rows. For example, with the header on row 20,
            ' both parts write their first body row on row 21.
            xPart3Start = xPart2Start
            xRow = xPart2Start

            ' Each discipline subject becomes either one grade row, or a list of tool rows
            ' followed by an "Overall Discipline" row.
            If dtPart3Subjects.Rows.Count > 0 Then
                For i As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' xRowFlag is decided like blnToolsShow, except tools are matched on TrialId
                    ' alone. The first matching tool's "Y" flag switches the subject into the tool
                    ' layout.
                    If chkShowTools.Checked = True Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            drwPart3Tools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId"))
                            If drwPart3Tools.Length > 0 Then
                                If drwPart3Tools(0)("ShowToolInReportCard") = "Y" Then
                                    xRowFlag = True
                                Else
                                    xRowFlag = False
                                End If
                            Else
                                xRowFlag = False
                            End If
                        Else
                            xRowFlag = False
                        End If
                    Else
                        xRowFlag = False
                    End If

                    ' Without tools, the subject name and its two term grades go on a single row.
                    ' DBNull or missing grades become empty cells.
                    If xRowFlag = False Then
                        drwPart3TrialMarks1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drwPart3TrialMarks2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "J" & xRow, xDiscLabelEndCol & xRow, True, False, 10, False, dtPart3Subjects.Rows(i).Item("SubjectName"), False, rgbColor, False)
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        If drwPart3TrialMarks1.Length > 0 Then
                            If IsDBNull(drwPart3TrialMarks1(0).Item("OverAllGrade")) Then
                                setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, True, 10, True, drwPart3TrialMarks1(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If

                        Else
                            setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "254,229,160"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        If drwPart3TrialMarks2.Length > 0 Then
                            If IsDBNull(drwPart3TrialMarks2(0).Item("OverAllGrade")) Then
                                setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, True, 10, True, drwPart3TrialMarks2(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    Else
                        ' The overall grades start empty and are filled either from the trial
                        ' marks or from the tool mark rows below.
                        Dim xTerm1Gr As String = ""
                        Dim xTerm2Gr As String = ""
                        ' These TermId-only selects look across the whole tool-marks table, not
                        ' just this student. When that table has no row at all for a term, the
                        ' overall grade for that term falls back to the trial mark's OverAllGrade.
                        drwPart3ToolMarks1 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        drwPart3ToolMarks2 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        drwPart3ToolMarks3 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                        If drwPart3ToolMarks1.Length = 0 Then
                            drwPart3TrialMarks1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If drwPart3TrialMarks1.Length > 0 AndAlso Not IsDBNull(drwPart3TrialMarks1(0).Item("OverAllGrade")) Then
                                xTerm1Gr = drwPart3TrialMarks1(0).Item("OverAllGrade")
                            End If
                        End If
                        If drwPart3ToolMarks2.Length = 0 Then
                            drwPart3TrialMarks2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If drwPart3TrialMarks2.Length > 0 AndAlso Not IsDBNull(drwPart3TrialMarks2(0).Item("OverAllGrade")) Then
                                xTerm2Gr = drwPart3TrialMarks2(0).Item("OverAllGrade")
                            End If
                        End If


                        ' One indented row per tool of this trial, each showing that student's
                        ' tool grade for both terms.
                        For j As Integer = 0 To drwPart3Tools.Length - 1
                            drwPart3ToolMarks1 = dtPart3ToolMarks.Select("ToolId=" & drwPart3Tools(j).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            drwPart3ToolMarks2 = dtPart3ToolMarks.Select("ToolId=" & drwPart3Tools(j).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            xRow = xRow + 1
                            ' Only long names raise the row height, so a shorter name leaves
                            ' whatever height the row already has. That includes a height Part 2
                            ' set on the same shared row, which a long tool name here replaces
                            ' with 21.75.
                            If Len(CStr(drwPart3Tools(j).Item("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, "J" & xRow, xDiscLabelEndCol & xRow, True, False, 10, False, "   " & drwPart3Tools(j).Item("ToolName"), False, rgbColor, False)
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            'N7,O7 termId1
                            If drwPart3ToolMarks1.Length > 0 Then
                                If IsDBNull(drwPart3ToolMarks1(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, False, 10, True, drwPart3ToolMarks1(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                ' The overall grade comes from the tool mark row itself. Each tool
                                ' with a term 1 mark overwrites xTerm1Gr, so the last such tool in
                                ' drwPart3Tools decides the value shown. For example, with two
                                ' tools both marked, the second tool's OverAllGrade is the one
                                ' written.
                                xTerm1Gr = drwPart3ToolMarks1(0).Item("OverAllGrade")
                            Else
                                setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            'P7,Q7 termId2
                            If drwPart3ToolMarks2.Length > 0 Then
                                If IsDBNull(drwPart3ToolMarks2(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, False, 10, True, drwPart3ToolMarks2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Same rule for term 2: the last tool with a term 2 mark supplies
                                ' the overall grade.
                                xTerm2Gr = drwPart3ToolMarks2(0).Item("OverAllGrade")
                            Else
                                setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        Next
                        ' The summary row comes after the last tool row and shows the term grades
                        ' gathered above.
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "J" & xRow, xDiscLabelEndCol & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, xDiscTerm1StartCol & xRow, xDiscTerm1EndCol & xRow, True, True, 10, True, xTerm1Gr, False, rgbColor, False)
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "254,229,160"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, xDiscTerm2StartCol & xRow, xDiscTerm2EndCol & xRow, True, True, 10, True, xTerm2Gr, False, rgbColor, False)
                    End If
                Next
            End If

            ' The last row used by Part 3, which equals xPart2Start when Part 3 has no subjects.
            xPart3End = xRow

            ' The block ends at whichever part ran longer, and xCnt is that part's body row count.
            ' For example, with the header on row 20, Part 2 ending on row 27 and Part 3 on row
            ' 25, xRow becomes 27 and xCnt 7.
            If xPart2End > xPart3End Then
                xRow = xPart2End
                xCnt = xPart2End - xPart2Start
            Else
                xRow = xPart3End
                xCnt = xPart3End - xPart3Start
            End If

            ' With both tables empty this is skipped. Otherwise xCnt of zero would make each range
            ' run backwards from one row below the header to the header row itself.
            If dtPart3Subjects.Rows.Count > 0 Or dtPart2Subjects.Rows.Count > 0 Then
                If chkShowFillColor.Checked = True Then
                    With shxl
                        ' Each column band is repainted from the first body row through xCnt rows
                        ' on both sides. The shorter part's blank rows therefore match the taller
                        ' part, and any per-cell fill set above, such as the tool-row shade, is
                        ' replaced by the band colour.
                        .Range("C" & xPart2Start + 1, "E" & xPart2Start + xCnt).Interior.Color = RGB(231, 227, 249)
                        .Range("J" & xPart2Start + 1, xDiscLabelEndCol & xPart2Start + xCnt).Interior.Color = RGB(231, 227, 249)
                        .Range("F" & xPart2Start + 1, "G" & xPart2Start + xCnt).Interior.Color = RGB(224, 228, 170)
                        .Range(xDiscTerm1StartCol & xPart2Start + 1, xDiscTerm1EndCol & xPart2Start + xCnt).Interior.Color = RGB(224, 228, 170)
                        .Range("H" & xPart2Start + 1, "I" & xPart2Start + xCnt).Interior.Color = RGB(254, 229, 160)
                        .Range(xDiscTerm2StartCol & xPart2Start + 1, xDiscTerm2EndCol & xPart2Start + xCnt).Interior.Color = RGB(254, 229, 160)
                    End With

                Else
                    ' With fill off, the same ranges are painted white, clearing any colour left
                    ' on the shorter part's unused rows.
                    With shxl
                        .Range("C" & xPart2Start + 1, "E" & xPart2Start + xCnt).Interior.Color = RGB(255, 255, 255)
                        .Range("J" & xPart2Start + 1, xDiscLabelEndCol & xPart2Start + xCnt).Interior.Color = RGB(255, 255, 255)
                        .Range("F" & xPart2Start + 1, "G" & xPart2Start + xCnt).Interior.Color = RGB(255, 255, 255)
                        .Range(xDiscTerm1StartCol & xPart2Start + 1, xDiscTerm1EndCol & xPart2Start + xCnt).Interior.Color = RGB(255, 255, 255)
                        .Range("H" & xPart2Start + 1, "I" & xPart2Start + xCnt).Interior.Color = RGB(255, 255, 255)
                        .Range(xDiscTerm2StartCol & xPart2Start + 1, xDiscTerm2EndCol & xPart2Start + xCnt).Interior.Color = RGB(255, 255, 255)
                    End With


                End If
            End If

        End If
    End Sub


End Class
