' Writes the co-scholastic (Part 2) and discipline (Part 3) sections of one student's report card
' into an Excel worksheet. Each subject gets a row, and tools can add indented rows under it, with
' Term 1 and Term 2 grades in merged column ranges to the right. The method reads subject, tool,
' trial-mark and tool-mark tables held outside it, filtering them by trial, subject, admission
' number and term ids. It passes each range, text and colour string to setCellValues. It advances
' the caller's row counter by reference, so the caller keeps writing below the last row filled
' here.
Imports Microsoft.Office.Interop
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow must point at the last row already used, because every block increments it before
    ''' writing; on return it holds the last row this method wrote. admNo is concatenated into
    ''' DataTable.Select filters without quotes, so it must be text the filter parser reads as a
    ''' value comparable to the AdmissionNo column. The check boxes chkShowCo_Scholastic_Subjects,
    ''' chkShowTools and chkShowFillColor, read live from the form, decide what is written and how
    ''' it is coloured.
    ''' </summary>
    Private Sub part2AndPart3DoublePage(ByVal shxl As Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        Dim trialHasTools As Boolean = False
        ' Holds the Part 3 tool rows for the current subject. It is assigned in the selection
        ' block and read later in the same loop pass.
        Dim tools() As DataRow

        ' Despite its name, this holds the Part 2 tool rows matched for the current subject; the
        ' loop further down walks it to emit one row per tool.
        Dim currentCourseType() As DataRow
        Dim t1Marks() As DataRow
        Dim t2Marks() As DataRow

        Dim t1ToolMarks() As DataRow
        Dim t2ToolMarks() As DataRow

        ' Five column letters shape every row. The label runs from C (or D for headers) to column
        ' 1, Term 1 spans columns 2 to 3, and Term 2 spans columns 4 to 5. For example, with the
        ' new tabulation and no single-term layout, a subject row merges C:L for the name, M:O for
        ' Term 1 and P:R for Term 2.
        Dim scholasticColumn1, scholasticColumn2, scholasticColumn3, scholasticColumn4, scholasticColumn5 As String
        If newTabulation Then
            ' The single-term layout for classes 9 and 10 shifts all five columns one letter left
            ' of the other new-tabulation layout, so the grades line up with that sheet's narrower
            ' scholastic table above.
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                scholasticColumn1 = "K"
                scholasticColumn2 = "L"
                scholasticColumn3 = "N"
                scholasticColumn4 = "O"
                scholasticColumn5 = "Q"
            Else
                scholasticColumn1 = "L"
                scholasticColumn2 = "M"
                scholasticColumn3 = "O"
                scholasticColumn4 = "P"
                scholasticColumn5 = "R"
            End If
        Else
            ' The older tabulation layout sits two letters further left again: the label ends at
            ' J, Term 1 spans K:M and Term 2 spans N:P.
            scholasticColumn1 = "J"
            scholasticColumn2 = "K"
            scholasticColumn3 = "M"
            scholasticColumn4 = "N"
            scholasticColumn5 = "P"
        End If
        ' When this box is unchecked nothing is written and xRow is returned unchanged.
        If chkShowCo_Scholastic_Subjects.Checked Then
            If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then
                ' The section header takes a fresh row. Column C is painted orange as a marker,
                ' and the title itself starts in column D.
                xRow += 1
                shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                ' rgbColor is shared state outside this method. It holds a comma-separated "r,g,b"
                ' string that is handed to setCellValues and reassigned before nearly every call,
                ' so each cell's colour depends on the assignment just above it.
                rgbColor = "177,160,199"
            End If
            If dtPart2Subjects.Rows.Count > 0 Then
                ' The Part 2 header row carries the section title and the two term captions, each
                ' caption spanning the same merged range its grades use below.
                setCellValues(shxl, "D" & xRow, scholasticColumn1 & xRow, True, True, 10, False, "Part 2-Co-Scholastic", False, rgbColor, False)
                ' With fill colours off, every colour here falls back to white "255,255,255", so
                ' the layout is the same and only the shading changes.
                If chkShowFillColor.Checked Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)

                If chkShowFillColor.Checked Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)
                ' One pass per Part 2 subject. Each pass writes one subject row, then one extra
                ' row per tool when that subject's tools are shown.
                For index = 0 To dtPart2Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' The subject's tools are shown only if the tool check box is on, the tool
                    ' table has rows, at least one tool matches this subject's TrialId and
                    ' SubjectId, and the first match has ShowToolInReportCard = "Y". That first
                    ' row's flag decides for every matched tool.
                    If chkShowTools.Checked Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            currentCourseType = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(index).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(index).Item("SubjectId"))
                            If currentCourseType.Length > 0 Then
                                If currentCourseType(0).Item("ShowToolInReportCard") = "Y" Then
                                    trialHasTools = True
                                Else
                                    trialHasTools = False
                                End If
                            Else
                                trialHasTools = False
                            End If
                        Else
                            trialHasTools = False
                        End If
                    Else
                        trialHasTools = False
                    End If

                    ' Term grades come from the trial marks for this trial, student and term. Only
                    ' the first matching row is used; if nothing matches, the grade cell is
                    ' written empty.
                    t1Marks = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(index).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    t2Marks = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(index).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)

                    xRow += 1
                    Dim lengthOfCourseName As Integer = CStr(dtPart2Subjects.Rows(index).Item("SubjectName")).Length
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"
                    End If
                    ' Subject names wrap inside the merged C-to-column-1 range, so a long name
                    ' grows the row's height instead of spilling into the grade columns.
                    setCellValues(shxl, "C" & xRow, scholasticColumn1 & xRow, True, False, 10, False, dtPart2Subjects.Rows(index).Item("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, scholasticColumn1 & xRow).Cells.WrapText = True

                    If chkShowFillColor.Checked Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Term 1 grade cell, shaded green when fill colour is on.
                    If t1Marks.Length > 0 Then
                        setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, True, 10, True, t1Marks(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If
                    If chkShowFillColor.Checked Then
                        rgbColor = "254,229,160"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Term 2 grade cell, shaded amber when fill colour is on, in the same pattern
                    ' as Term 1.
                    If t2Marks.Length > 0 Then
                        setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, True, 10, True, t2Marks(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If
                    ' currentCourseType still holds every tool row matched for this subject. Each
                    ' one becomes its own row directly under the subject row, and xRow moves down
                    ' once per tool.
                    If trialHasTools = True Then
                        For toolIndex = 0 To currentCourseType.Length - 1
                            ' Tool marks are matched on tool, student, subject and term, so two
                            ' subjects sharing a tool id keep separate grades.
                            t1ToolMarks = dtPart2ToolMarks.Select("ToolId=" & currentCourseType(toolIndex).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(index).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            t2ToolMarks = dtPart2ToolMarks.Select("ToolId=" & currentCourseType(toolIndex).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(index).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)

                            xRow += 1
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If
                            Dim lengthOfToolName As Integer = CStr(currentCourseType(toolIndex).Item("ToolName")).Length
                            ' The three leading spaces indent the tool name under its subject
                            ' within the same merged label range.
                            setCellValues(shxl, "C" & xRow, scholasticColumn1 & xRow, True, False, 10, False, "   " & currentCourseType(toolIndex).Item("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, scholasticColumn1 & xRow).Cells.WrapText = True

                            If chkShowFillColor.Checked Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If t1ToolMarks.Length > 0 Then
                                ' A matching mark row whose ToolGrade is DBNull is written as an
                                ' empty cell, the same as when there is no row at all.
                                If IsDBNull(t1ToolMarks(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, False, 10, True, t1ToolMarks(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                            Else
                                setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                            If chkShowFillColor.Checked Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If t2ToolMarks.Length > 0 Then
                                If IsDBNull(t2ToolMarks(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, False, 10, True, t2ToolMarks(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                            Else
                                setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        Next
                    End If

                Next
            End If
            ' Plays the role of trialHasTools for Part 3. It is recomputed on every subject pass
            ' before it is read.
            Dim part3showTools As Boolean = False
            ' Part 3 gets its own header row with the same orange marker, title colour and term
            ' captions as Part 2, written whether or not Part 2 was written.
            If dtPart3Subjects.Rows.Count > 0 Then
                xRow += 1
                shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177,160,199"
                setCellValues(shxl, "D" & xRow, scholasticColumn1 & xRow, True, True, 10, False, "Part 3-Discipline", False, rgbColor, False)
                If chkShowFillColor.Checked Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)

                If chkShowFillColor.Checked Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)
                For index = 0 To dtPart3Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If chkShowTools.Checked Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            ' Unlike Part 2, Part 3 tools are matched on TrialId alone, and the
                            ' first matched row's ShowToolInReportCard flag decides whether tools
                            ' are shown for this subject.
                            tools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(index).Item("TrialId"))
                            If tools.Length > 0 Then
                                If tools(0).Item("ShowToolInReportCard") = "Y" Then
                                    part3showTools = True
                                Else
                                    part3showTools = False
                                End If
                            Else
                                part3showTools = False
                            End If
                        Else
                            part3showTools = False
                        End If
                    Else
                        part3showTools = False
                    End If

                    ' Without tools, a discipline subject is a single row of overall grades. A
                    ' DBNull OverAllGrade is written as an empty cell.
                    If part3showTools = False Then
                        t1Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(index).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        t2Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(index).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        xRow += 1
                        If chkShowFillColor.Checked Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "C" & xRow, scholasticColumn1 & xRow, True, False, 10, False, dtPart3Subjects.Rows(index).Item("SubjectName"), False, rgbColor, False)

                        If chkShowFillColor.Checked Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        If t1Marks.Length > 0 Then
                            If IsDBNull(t1Marks(0).Item("OverAllGrade")) Then
                                setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, True, 10, True, t1Marks(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If

                        Else
                            setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                        If chkShowFillColor.Checked Then
                            rgbColor = "254,229,160"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        If t2Marks.Length > 0 Then
                            If IsDBNull(t2Marks(0).Item("OverAllGrade")) Then
                                setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, True, 10, True, t2Marks(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If

                        Else
                            setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    Else
                        ' With tools, the subject's name row is not written. Instead there is one
                        ' indented row per tool, followed by an "Overall Discipline" row whose
                        ' grades are gathered in these two strings.
                        Dim overallT1Grade As String = ""
                        Dim overallT2Grade As String = ""

                        ' These selects ignore student and tool and serve only as emptiness tests.
                        ' If the tool-mark table has no Term 1 rows at all, the overall Term 1
                        ' grade is taken from the trial marks instead; Term 2 works the same way.
                        Dim term1ToolMarks() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        Dim term2ToolMarks() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim term3ToolMarks() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                        If term1ToolMarks.Length = 0 Then
                            t1Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(index).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If t1Marks.Length > 0 AndAlso Not IsDBNull(t1Marks(0).Item("OverAllGrade")) Then
                                overallT1Grade = t1Marks(0).Item("OverAllGrade")
                            End If
                        End If
                        If term2ToolMarks.Length = 0 Then
                            t2Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(index).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If t2Marks.Length > 0 AndAlso Not IsDBNull(t2Marks(0).Item("OverAllGrade")) Then
                                overallT2Grade = t2Marks(0).Item("OverAllGrade")
                            End If
                        End If

                        ' tools is the array selected earlier in this same pass, since this branch
                        ' runs only when that selection returned rows flagged "Y".
                        For toolIndex = 0 To tools.Length - 1

                            t1ToolMarks = dtPart3ToolMarks.Select("ToolId=" & tools(toolIndex).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            t2ToolMarks = dtPart3ToolMarks.Select("ToolId=" & tools(toolIndex).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            xRow += 1
                            ' Tool names longer than 22 characters get a taller row. For example,
                            ' a 30-character name sets the height to 21.75 points, while a
                            ' 22-character name keeps the sheet's default height.
                            If Len(CStr(tools(toolIndex).Item("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If
                            If chkShowFillColor.Checked Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If

                            setCellValues(shxl, "C" & xRow, scholasticColumn1 & xRow, True, False, 10, False, "   " & tools(toolIndex).Item("ToolName"), False, rgbColor, False)

                            If chkShowFillColor.Checked Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If t1ToolMarks.Length > 0 Then
                                If IsDBNull(t1ToolMarks(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, False, 10, True, t1ToolMarks(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Each tool that has a Term 1 mark row overwrites the overall Term
                                ' 1 grade, so the summary row shows the OverAllGrade from the last
                                ' such tool in the loop, replacing any value taken from trial
                                ' marks above.
                                overallT1Grade = t1ToolMarks(0).Item("OverAllGrade")
                            Else
                                setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                            If chkShowFillColor.Checked Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            If t2ToolMarks.Length > 0 Then
                                If IsDBNull(t2ToolMarks(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, False, 10, True, t2ToolMarks(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                ' The overall Term 2 grade is overwritten the same way, so the
                                ' last tool with a Term 2 mark row decides the summary's Term 2
                                ' cell.
                                overallT2Grade = t2ToolMarks(0).Item("OverAllGrade")
                            Else
                                setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        Next
                        ' The summary row goes directly below the last tool row. If no tool had
                        ' marks and the trial-mark fallback did not apply, its grade cells are
                        ' written empty.
                        xRow += 1
                        If chkShowFillColor.Checked Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        ' The summary label starts at column C like the subject rows and uses the
                        ' same colour, while the grades beneath reuse the Term 1 and Term 2
                        ' shades.
                        setCellValues(shxl, "C" & xRow, scholasticColumn1 & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                        If chkShowFillColor.Checked Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, scholasticColumn2 & xRow, scholasticColumn3 & xRow, True, True, 10, True, overallT1Grade, False, rgbColor, False)
                        If chkShowFillColor.Checked Then
                            rgbColor = "254,229,160"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, scholasticColumn4 & xRow, scholasticColumn5 & xRow, True, True, 10, True, overallT2Grade, False, rgbColor, False)

                    End If

                Next
            End If
        End If
    End Sub

End Class
