' Writes the co-scholastic section and the section after it onto an Excel report-card worksheet
' for one student, starting below a given row, and returns the last row it filled. The selected
' terms come from the comma-separated Tag of cbocoScholasticTerm and, together with termCount,
' decide which columns between K and P hold each term's grade. The first section lists each
' subject from dtPart2Subjects with its per-term grade from dtPart2TrialMarks and, when tools are
' enabled, indented tool rows from dtPart2Tools and dtPart2ToolMarks. The second section does the
' same with the dtPart3 tables and, when tools are shown, closes each subject with an Overall
' Discipline row. Cells are written through setCellValues, with the shared rgbColor variable
' carrying the fill, and xlDrawLines adds borders once each section's row span is known.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmCoScholasticReportCard
    Inherits Form

    ''' <summary>
    ''' xRow is passed by value, so the caller sees the new position only through the return value,
    ''' which is the last row written. admNo is concatenated unquoted into every DataTable.Select
    ''' filter below.
    ''' </summary>
    Private Function part2OrPart3_NoGraphTermCustom(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, ByVal shXL2 As Excel.Worksheet, ByVal termCount As Integer) As Integer
        Dim row1 As Integer, row2 As Integer
        ' dr holds the first section's tool definitions for the current subject and drives its
        ' tool loop; dr5 holds the second section's tool definitions and is read again in the
        ' tools branch further down.
        Dim dr() As DataRow, dr1() As DataRow, dr2() As DataRow, dr3() As DataRow, dr7() As DataRow, dr8() As DataRow, dr4() As DataRow, dr5() As DataRow, dr6() As DataRow
        Dim showTools As Boolean = False
        Dim term1Flag As Boolean = False
        Dim term2Flag As Boolean = False
        Dim term3Flag As Boolean = False
        Dim column1_Start As String
        Dim column1_End As String
        Dim column2_Start As String
        Dim column2_End As String
        Dim column3_Start As String
        Dim column3_End As String
        Dim column4_Start As String
        Dim column4_End As String
        Dim column5_Start As String
        Dim column5_End As String
        Dim column6_Start As String
        Dim column6_End As String

        ' A term is shown only if its id equals one of the comma-separated pieces as a whole; each
        ' flag later guards every header and grade write for that term.
        Dim terms() As String = Split(cbocoScholasticTerm.Tag, ",")

        If terms.Contains(mdlStart.gcnstTerm1Id) Then
            term1Flag = True
        End If
        If terms.Contains(mdlStart.gcnstTerm2Id) Then
            term2Flag = True
        End If
        If terms.Contains(mdlStart.gcnstTerm3Id) Then
            term3Flag = True
        End If

        ' Each term gets a slot of cells on the same row. With two terms each slot is three
        ' columns wide, otherwise two columns. column1 to column3 serve the first section and
        ' column4 to column6 the second, with identical letters in both sections.
        If termCount = 2 Then

            ' Of the two selected terms, the earlier one takes K:M and the later one takes N:P.
            ' For example, Term 2 and Term 3 put Term 2 in K:M and Term 3 in N:P. The slot of the
            ' unselected term stays unassigned, but it is only read behind that term's flag.
            If term1Flag = True And term2Flag = True Then
                column1_Start = "K"
                column1_End = "M"
                column2_Start = "N"
                column2_End = "P"
                column4_Start = "K"
                column4_End = "M"
                column5_Start = "N"
                column5_End = "P"
            End If

            If term2Flag = True And term3Flag = True Then
                column2_Start = "K"
                column2_End = "M"
                column3_Start = "N"
                column3_End = "P"
                column5_Start = "K"
                column5_End = "M"
                column6_Start = "N"
                column6_End = "P"
            End If
            If term1Flag = True And term3Flag = True Then
                column1_Start = "K"
                column1_End = "M"
                column3_Start = "N"
                column3_End = "P"
                column4_Start = "K"
                column4_End = "M"
                column6_Start = "N"
                column6_End = "P"
            End If
        Else
            ' Any termCount other than 2 uses three two-column slots: Term 1 in K:L, Term 2 in M:N
            ' and Term 3 in O:P.
            column1_Start = "K"
            column1_End = "L"
            column2_Start = "M"
            column2_End = "N"
            column3_Start = "O"
            column3_End = "P"
            column4_Start = "K"
            column4_End = "L"
            column5_Start = "M"
            column5_End = "N"
            column6_Start = "O"
            column6_End = "P"
        End If

        ' Leaves a 2.25-point-high row as a thin gap below whatever the caller wrote last, then
        ' uses the next row as the section header.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = "2.25"
        xRow = xRow + 1
        ' The header marks column C in orange and fills D:P in lavender. rgbColor is set to the
        ' same lavender so the title and term cells written by setCellValues match the fill.
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        shXl.Range("D" & xRow, "P" & xRow).Interior.Color = RGB(177, 160, 199)
        rgbColor = "177, 160, 199"
        setCellValues(shXl, "D" & xRow, "J" & xRow, True, True, 11, False, " Co-Scholastic Areas [on a 5-point (A-E) grading scale]", , rgbColor)
        If term1Flag = True Then
            setCellValues(shXl, column1_Start & xRow, column1_End & xRow, True, True, 11, True, "Term 1", , rgbColor)
        End If
        If term2Flag = True Then
            setCellValues(shXl, column2_Start & xRow, column2_End & xRow, True, True, 11, True, "Term 2", , rgbColor)
        End If
        If term3Flag = True Then
            setCellValues(shXl, column3_Start & xRow, column3_End & xRow, True, True, 10, True, "Term 3", , rgbColor)
        End If
        ' row1 is the header row, so the border grid drawn later includes the header as well as
        ' the subject rows.
        row1 = xRow 'draw lines
        Dim row3 As Integer, row4 As Integer
        Dim dr9() As DataRow, dr10() As DataRow, dr11() As DataRow, dr12() As DataRow, dr13() As DataRow
        Dim term1Grade As String, term2Grade As String, term3Grade As String
        If dtPart2Subjects.Rows.Count > 0 Then
            For r1 As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                ' rgbColor is reset at the top of each subject because the previous subject's tool
                ' rows leave it at the lighter tool shade. An empty string is passed when the fill
                ' option is off.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Tools appear only when the checkbox is on and some tool row matches both TrialId
                ' and SubjectId. The first matching row's ShowToolInReportCard must also be "Y",
                ' and that one flag decides for every tool of the subject.
                If chkShowTools.Checked = True Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        dr = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(r1).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(r1).Item("SubjectId"))
                        If dr.Length > 0 Then
                            If dr(0).Item("ShowToolInReportCard") = "Y" Then
                                showTools = True
                            Else
                                showTools = False
                            End If
                        Else
                            showTools = False
                        End If
                    Else
                        showTools = False
                    End If
                Else
                    showTools = False
                End If

                ' One lookup per term for this student and trial. Only the first matching row is
                ' used, and an empty result leaves that term's cell blank.
                dr1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(r1).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                dr2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(r1).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                dr7 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(r1).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                xRow = xRow + 1
                Dim totalSubjectNameChars As Integer = CStr(dtPart2Subjects.Rows(r1).Item("SubjectName")).Length
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' A subject name longer than 27 characters gets a double-height row of 28.5
                ' instead of 14.25, so wrapped text fits. For example, a 30-character name gets
                ' 28.5.
                If totalSubjectNameChars > 27 Then
                    shXl.Rows(xRow).RowHeight = "28.5"
                Else
                    shXl.Rows(xRow).RowHeight = "14.25"
                End If
                setCellValues(shXl, "C" & xRow, "J" & xRow, True, False, 10, False, dtPart2Subjects.Rows(r1).Item("SubjectName"), , rgbColor)
                shXl.Range("C" & xRow, "J" & xRow).Cells.WrapText = True
                ' A missing mark still writes an empty string to the slot, so it receives the same
                ' formatting as a filled one and the row looks uniform.
                If term1Flag = True Then
                    If dr1.Length > 0 Then
                        setCellValues(shXl, column1_Start & xRow, column1_End & xRow, True, True, 10, True, dr1(0).Item("OverAllGrade"), , rgbColor)
                    Else
                        setCellValues(shXl, column1_Start & xRow, column1_End & xRow, True, True, 10, True, "", , rgbColor)
                    End If
                End If
                If term2Flag = True Then
                    If dr2.Length > 0 Then
                        setCellValues(shXl, column2_Start & xRow, column2_End & xRow, True, True, 10, True, dr2(0).Item("OverAllGrade"), , rgbColor)
                    Else
                        setCellValues(shXl, column2_Start & xRow, column2_End & xRow, True, True, 10, True, "", , rgbColor)
                    End If
                End If
                If term3Flag = True Then
                    If dr7.Length > 0 Then
                        setCellValues(shXl, column3_Start & xRow, column3_End & xRow, True, True, 10, True, dr7(0).Item("OverAllGrade"), , rgbColor)
                    Else
                        setCellValues(shXl, column3_Start & xRow, column3_End & xRow, True, True, 10, True, "", , rgbColor)
                    End If
                End If
                ' One indented row follows the subject row for every tool in dr, in the order
                ' Select returned them.
                If showTools = True Then
                    For r As Integer = 0 To dr.Length - 1
                        dr3 = dtPart2ToolMarks.Select("ToolId=" & dr(r).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(r1).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                        dr8 = dtPart2ToolMarks.Select("ToolId=" & dr(r).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(r1).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)
                        dr4 = dtPart2ToolMarks.Select("ToolId=" & dr(r).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(r1).Item("SubjectId") & " And TermId=" & gcnstTerm3Id)
                        xRow = xRow + 1
                        ' Tool rows use a lighter lavender than subject rows when fill is on. This
                        ' value stays in rgbColor until the next subject resets it.
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"
                        End If

                        ' Tool names use a threshold of 25 characters rather than 27 before the
                        ' row height is doubled.
                        If CStr(dr(r).Item("ToolName")).Length > 25 Then
                            shXl.Rows(xRow).RowHeight = "28.5"
                        Else
                            shXl.Rows(xRow).RowHeight = "14.25"
                        End If

                        ' The three leading spaces set the tool name visually under its subject in
                        ' the same C:J block.
                        setCellValues(shXl, "C" & xRow, "J" & xRow, True, False, 10, False, "   " & dr(r).Item("ToolName"), , rgbColor)
                        shXl.Range("C" & xRow, "J" & xRow).Cells.WrapText = True
                        If term1Flag = True Then
                            If dr3.Length > 0 Then
                                ' A tool mark row with a null ToolGrade prints blank, the same as
                                ' having no mark row at all.
                                If IsDBNull(dr3(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, column1_Start & xRow, column1_End & xRow, True, False, 10, True, "", , rgbColor)
                                Else
                                    setCellValues(shXl, column1_Start & xRow, column1_End & xRow, True, False, 10, True, dr3(0).Item("ToolGrade"), , rgbColor)
                                End If
                            Else
                                setCellValues(shXl, column1_Start & xRow, column1_End & xRow, True, False, 10, True, "", , rgbColor)
                            End If
                        End If
                        If term2Flag = True Then
                            If dr8.Length > 0 Then
                                If IsDBNull(dr8(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, column2_Start & xRow, column2_End & xRow, True, False, 10, True, "", , rgbColor)
                                Else
                                    setCellValues(shXl, column2_Start & xRow, column2_End & xRow, True, False, 10, True, dr8(0).Item("ToolGrade"), , rgbColor)
                                End If
                            Else
                                setCellValues(shXl, column2_Start & xRow, column2_End & xRow, True, False, 10, True, "", , rgbColor)
                            End If
                        End If

                        If term3Flag = True Then
                            If dr4.Length > 0 Then
                                If IsDBNull(dr4(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, column3_Start & xRow, column3_End & xRow, True, False, 10, True, "", , rgbColor)
                                Else
                                    setCellValues(shXl, column3_Start & xRow, column3_End & xRow, True, False, 10, True, dr4(0).Item("ToolGrade"), , rgbColor)
                                End If
                            Else
                                setCellValues(shXl, column3_Start & xRow, column3_End & xRow, True, False, 10, True, "", , rgbColor)
                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' row2 closes the first section. Borders span row1 through row2 and columns 3 to 16, which
        ' is C to P.
        row2 = xRow 'draw lines
        rgbColor = "166,166,166"
        xlDrawLines(shXl, row1, row2, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

        Dim part3ShowTools As Boolean = False
        xRow = xRow + 1
        rgbColor = "255,255,255"
        ' Writes an empty, white D:J row as a gap between the sections. row3 starts after this
        ' row, so the gap row falls outside the second section's border grid.
        setCellValues(shXl, "D" & xRow, "J" & xRow, True, True, 11, False, "", , rgbColor)
        row3 = xRow + 1 'draw lines
        If dtPart3Subjects.Rows.Count > 0 Then
            For r2 As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Unlike the first section, tools here are matched on TrialId alone, and again
                ' only the first matching row's ShowToolInReportCard flag counts.
                If chkShowTools.Checked = True Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        dr5 = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(r2).Item("TrialId"))
                        If dr5.Length > 0 Then
                            If dr5(0).Item("ShowToolInReportCard") = "Y" Then
                                part3ShowTools = True
                            Else
                                part3ShowTools = False
                            End If
                        Else
                            part3ShowTools = False
                        End If
                    Else
                        part3ShowTools = False
                    End If
                Else
                    part3ShowTools = False
                End If

                ' Without tools, each subject becomes a single row carrying its per-term
                ' OverAllGrade. A missing mark row or a null grade leaves the slot blank.
                If part3ShowTools = False Then
                    dr6 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(r2).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    dr9 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(r2).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    dr10 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(r2).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "J" & xRow, True, False, 10, False, dtPart3Subjects.Rows(r2).Item("SubjectName"), , rgbColor)
                    If term1Flag = True Then
                        If dr6.Length > 0 Then
                            If IsDBNull(dr6(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, column4_Start & xRow, column4_End & xRow, True, True, 10, False, "", , rgbColor)
                            Else
                                setCellValues(shXl, column4_Start & xRow, column4_End & xRow, True, True, 10, True, dr6(0).Item("OverAllGrade"), , rgbColor)
                            End If
                        Else
                            setCellValues(shXl, column4_Start & xRow, column4_End & xRow, True, True, 10, False, "", , rgbColor)
                        End If
                    End If
                    If term2Flag = True Then
                        If dr9.Length > 0 Then
                            If IsDBNull(dr9(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, column5_Start & xRow, column5_End & xRow, True, True, 10, False, "", , rgbColor)
                            Else
                                setCellValues(shXl, column5_Start & xRow, column5_End & xRow, True, True, 10, True, dr9(0).Item("OverAllGrade"), , rgbColor)
                            End If
                        Else
                            setCellValues(shXl, column5_Start & xRow, column5_End & xRow, True, True, 10, False, "", , rgbColor)
                        End If
                    End If
                    If term3Flag = True Then
                        If dr10.Length > 0 Then
                            If IsDBNull(dr10(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, column6_Start & xRow, column6_End & xRow, True, True, 10, False, "", , rgbColor)
                            Else
                                setCellValues(shXl, column6_Start & xRow, column6_End & xRow, True, True, 10, True, dr10(0).Item("OverAllGrade"), , rgbColor)
                            End If
                        Else
                            setCellValues(shXl, column6_Start & xRow, column6_End & xRow, True, True, 10, False, "", , rgbColor)
                        End If
                    End If
                Else
                    ' The term grades start empty, so the Overall Discipline row shows blank for a
                    ' term where nothing below supplies a value.
                    term1Grade = ""
                    term2Grade = ""
                    term3Grade = ""
                    ' These queries test only whether dtPart3ToolMarks has any row at all for a
                    ' term, for any student or tool. Only when it has none does the trial's own
                    ' OverAllGrade become that term's overall value.
                    Dim drTerm1Tools() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                    Dim drTerm2Tools() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                    Dim drTerm3Tools() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                    If drTerm1Tools.Length = 0 Then
                        dr6 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(r2).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        If dr6.Length > 0 Then
                            term1Grade = dr6(0).Item("OverAllGrade").ToString()
                        End If
                    End If
                    If drTerm2Tools.Length = 0 Then
                        dr9 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(r2).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        If dr9.Length > 0 Then
                            term2Grade = dr9(0).Item("OverAllGrade").ToString()
                        End If
                    End If
                    If drTerm3Tools.Length = 0 Then
                        dr10 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(r2).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        If dr10.Length > 0 Then
                            term3Grade = dr10(0).Item("OverAllGrade").ToString()
                        End If
                    End If
                    ' Each tool gets its own row. When a tool mark exists for a term, that row's
                    ' OverAllGrade overwrites the term grade. So the last tool in dr5 with a mark
                    ' decides the Overall Discipline value for that term.
                    For r3 As Integer = 0 To dr5.Length - 1
                        dr11 = dtPart3ToolMarks.Select("ToolId=" & dr5(r3).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        dr12 = dtPart3ToolMarks.Select("ToolId=" & dr5(r3).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        dr13 = dtPart3ToolMarks.Select("ToolId=" & dr5(r3).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        xRow = xRow + 1
                        ' Names longer than 36 characters raise the row to 25.5. Shorter names
                        ' leave the row at whatever height it already has, as there is no else
                        ' branch here.
                        If Len(CStr(dr5(r3).Item("ToolName"))) > 36 Then
                            shXl.Rows(xRow).RowHeight = 25.5
                        End If
                        setCellValues(shXl, "C" & xRow, "J" & xRow, True, False, 10, False, "   " & dr5(r3).Item("ToolName"), , rgbColor)
                        If term1Flag = True Then
                            If dr11.Length > 0 Then
                                If IsDBNull(dr11(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, column4_Start & xRow, column4_End & xRow, True, False, 10, True, "", , rgbColor)
                                Else
                                    setCellValues(shXl, column4_Start & xRow, column4_End & xRow, True, False, 10, True, dr11(0).Item("ToolGrade"), , rgbColor)
                                End If
                                term1Grade = dr11(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, column4_Start & xRow, column4_End & xRow, True, False, 10, True, "", , rgbColor)
                            End If
                        End If
                        If term2Flag = True Then
                            If dr12.Length > 0 Then
                                If IsDBNull(dr12(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, column5_Start & xRow, column5_End & xRow, True, False, 10, True, "", , rgbColor)
                                Else
                                    setCellValues(shXl, column5_Start & xRow, column5_End & xRow, True, False, 10, True, dr12(0).Item("ToolGrade"), , rgbColor)
                                End If
                                term2Grade = dr12(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, column5_Start & xRow, column5_End & xRow, True, False, 10, True, "", , rgbColor)
                            End If
                        End If
                        If term3Flag = True Then
                            If dr13.Length > 0 Then
                                If IsDBNull(dr13(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, column6_Start & xRow, column6_End & xRow, True, False, 10, True, "", , rgbColor)
                                Else
                                    setCellValues(shXl, column6_Start & xRow, column6_End & xRow, True, False, 10, True, dr13(0).Item("ToolGrade"), , rgbColor)
                                End If
                                term3Grade = dr13(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, column6_Start & xRow, column6_End & xRow, True, False, 10, True, "", , rgbColor)
                            End If
                        End If
                    Next
                    ' After the tools, a summary row labelled Overall Discipline shows the term
                    ' grades collected above, only in the slots of selected terms.
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "J" & xRow, True, True, 10, False, "Overall Discipline", , rgbColor)
                    If term1Flag = True Then
                        setCellValues(shXl, column4_Start & xRow, column4_End & xRow, True, True, 10, True, term1Grade, , rgbColor)
                    End If
                    If term2Flag = True Then
                        setCellValues(shXl, column5_Start & xRow, column5_End & xRow, True, True, 10, True, term2Grade, , rgbColor)
                    End If
                    If term3Flag = True Then
                        setCellValues(shXl, column6_Start & xRow, column6_End & xRow, True, True, 10, True, term3Grade, , rgbColor)
                    End If
                End If
            Next
        End If
        ' row4 is the last row written. The second section gets the same border style as the
        ' first, from row3 to row4.
        row4 = xRow 'draw lines
        rgbColor = "166,166,166"
        xlDrawLines(shXl, row3, row4, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

        ' Repaints rows row1 + 1 through row2 white when fill is on. Both branches of the parity
        ' test use the same colour, so every row in the range is painted.
        Dim part3_startrow As Integer = row1 + 1
        For i As Integer = part3_startrow To row2
            If i Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, "P" & i).Interior.Color = RGB(255, 255, 255)
                End If

            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, "P" & i).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next

        ' Applies the same white repaint to rows from row3 + 1 through row4 when chkShowFillColor
        ' is checked.
        Dim part3_row2 As Integer = row3 + 1
        For i As Integer = part3_row2 To row4

            If i Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, "P" & i).Interior.Color = RGB(255, 255, 255)
                End If

            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, "P" & i).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next

        ' Returns the last row used, so the caller can place the next block directly below it.
        Return xRow
    End Function

End Class
