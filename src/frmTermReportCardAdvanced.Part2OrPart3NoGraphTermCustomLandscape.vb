' Writes one student's co-scholastic (Part 2) and discipline (Part 3) grade rows into an Excel
' worksheet, then a grade-description box beside them, an optional remarks row and an optional
' promotion result row. Control runs top to bottom. First the term column letters are chosen from
' termCount and the tools checkbox. Next each section advances xRow before writing. Finally the
' returned row lets the caller continue below. Form-level state is shared with other code:
' termEndCol, rgbColor, part2endingRow and termGrade_Remarks are written here, while the data
' tables, grade texts and checkboxes are read. All cell writing goes through setCellValues, which
' takes the start cell, end cell, text and fill colour string.
Imports System.Math
Imports Microsoft.reporting.winforms
Imports excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports word = Microsoft.Office.Interop.Word

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is the row just above where output begins, and every section increments it before
    ''' writing. The returned value is the last row used. admNo is concatenated unquoted into
    ''' DataTable.Select filters, so it has to read as a literal in filter syntax, for example a
    ''' number. strInnerBorder is the right-hand column letter that bounds fills, the grade box,
    ''' remarks and result rows.
    ''' </summary>
    Private Function part2OrPart3_NoGraphTermCustomLandSacpe(shXl As excel.Worksheet, xRow As Integer, admNo As String, strInnerBorder As String, shXL2 As excel.Worksheet, termCount As Integer) As Integer
        ' drTools is kept across loop iterations. In Part 3 the tool loop reads it only when
        ' part3showTool is True, and that happens only after the Select for the same subject
        ' returned rows.
        Dim drTools As DataRow() = Nothing
        Dim drTrialTerm1Marks As DataRow()
        Dim drTrialTerm2Marks As DataRow()
        Dim drTrialTerm3Marks As DataRow()
        Dim drToolTerm1Marks As DataRow()
        Dim drToolTerm2Marks As DataRow()
        Dim drToolTerm3Marks As DataRow()
        ' Recomputed for every Part 2 subject, so one subject's tool setting never carries into
        ' the next.
        Dim showTool As Boolean = False
        Dim scholasticterms() As String
        Dim isTerm1 As Boolean = False
        Dim isTerm2 As Boolean = False
        Dim isTerm3 As Boolean = False

        ' The combo's Tag holds the selected term ids separated by commas. The three flags decide
        ' which term columns get headers and grades throughout the method.
        scholasticterms = Split(cbocoScholasticTerm.Tag, ",")

        If scholasticterms.Contains(gcnstTerm1Id) Then
            isTerm1 = True
        End If
        If scholasticterms.Contains(gcnstTerm2Id) Then
            isTerm2 = True
        End If
        If scholasticterms.Contains(gcnstTerm3Id) Then
            isTerm3 = True
        End If

        Dim markCol As String
        Dim t1 As String
        Dim t2 As String
        Dim t3 As String
        Dim t1Col, t2Col, t3Col As Integer
        Dim bAu1 As Integer
        Dim bAu2 As Integer
        ' Layout table: without tools and with two terms, the subject text spans C..G and the two
        ' terms use H and I (8 and 9). With tools and two terms, the text spans C..F and the terms
        ' use G and H (7 and 8). Any other term count uses C..E for text and F, G, H (6, 7, 8) for
        ' terms 1 to 3. The numeric values are the column numbers of the matching letters.
        If chkShowTools.Checked = False Then
            If termCount = 2 Then
                markCol = "G"

                ' Only the pair of selected terms gets letters. For example, terms 2 and 3 without
                ' tools give t2="H" and t3="I", while t1 stays unset; isTerm1 is False, so t1 is
                ' never read.
                If isTerm1 = True And isTerm2 = True Then
                    t1 = "H"
                    t2 = "I"
                    t1Col = 8
                    t2Col = 9
                End If

                If isTerm2 = True And isTerm3 = True Then
                    t2 = "H"
                    t3 = "I"
                    t2Col = 8
                    t3Col = 9
                End If

                If isTerm1 = True And isTerm3 = True Then
                    t1 = "H"
                    t3 = "I"
                    t1Col = 8
                    t3Col = 9
                End If

            Else
                markCol = "E"
                t1 = "F"
                t2 = "G"
                t3 = "H"

                t1Col = 6
                t2Col = 7
                t3Col = 8

            End If

        Else
            If termCount = 2 Then
                markCol = "F"

                ' Same pairing as the no-tools case, shifted one column left because markCol is F
                ' here instead of G.
                If isTerm1 = True And isTerm2 = True Then
                    t1 = "G"
                    t2 = "H"
                    t1Col = 7
                    t2Col = 8
                End If

                If isTerm1 = True And isTerm3 = True Then
                    t1 = "G"
                    t3 = "H"
                    t1Col = 7
                    t3Col = 8
                End If

                If isTerm2 = True And isTerm3 = True Then
                    t2 = "G"
                    t3 = "H"
                    t2Col = 7
                    t3Col = 8
                End If
            Else
                markCol = "E"
                t1 = "F"
                t2 = "G"
                t3 = "H"

                t1Col = 6
                t2Col = 7
                t3Col = 8
            End If

        End If

        ' Moves to the header row. If there are no Part 2 subjects this row stays reserved, and
        ' Part 3 reuses it (see the xRow step after Part 2).
        xRow = xRow + 1

        ' The Part 2 header is written only when there is at least one co-scholastic subject.
        If dtPart2Subjects.Rows.Count > 0 Then

            ' An orange marker cell goes in column C and the section title spans D to markCol. The
            ' purple fill then runs on to strInnerBorder, so it also covers the term headers and
            ' the grade-description header placed later on this row.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, markCol & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor, False)
            shXl.Rows(xRow).RowHeight = "15.75"

            shXl.Range("D" & xRow, strInnerBorder & xRow).Interior.Color = RGB(177, 160, 199)

            ' The checks run in term order and each one overwrites termEndCol, so termEndCol ends
            ' as the rightmost selected term column. For example, terms 1 and 3 with no tools and
            ' termCount 2 give termEndCol 9 (column I). The grade-description box starts one
            ' column after termEndCol.
            If isTerm1 Then

                setCellValues(shXl, t1 & xRow, t1 & xRow, True, True, 10, True, "Term1", False, rgbColor, False)
                termEndCol = t1Col
            End If

            If isTerm2 Then
                setCellValues(shXl, t2 & xRow, t2 & xRow, True, True, 10, True, "Term2", False, rgbColor, False)
                termEndCol = t2Col
            End If

            If isTerm3 Then
                setCellValues(shXl, t3 & xRow, t3 & xRow, True, True, 10, True, "Term3", False, rgbColor, False)
                termEndCol = t3Col
            End If

        End If

        ' bAu1 holds the Part 2 header row, or the reserved empty row when Part 2 is empty. It
        ' anchors both the zebra striping and the grade-description box.
        bAu1 = xRow

        If dtPart2Subjects.Rows.Count > 0 Then

            ' Each subject produces one row. When showTool is True it also produces one indented
            ' row per tool beneath it.
            For rws As Integer = 0 To dtPart2Subjects.Rows.Count - 1

                ' An empty colour string means no fill, while the checkbox gives white. The colour
                ' is reset per subject because the tool rows below switch it to lavender.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        ' Tools are matched on both trial and subject. Only the first matching
                        ' tool row's ShowToolInReportCard flag decides whether every tool of the
                        ' subject is listed.
                        drTools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(rws)("TrialId") & "And SubjectId=" & dtPart2Subjects.Rows(rws)("SubjectId"))

                        If drTools.Length > 0 Then
                            ' Any value other than "Y" hides the tools for this subject.
                            If drTools(0)("ShowToolInReportCard") = "Y" Then
                                showTool = True
                            Else
                                showTool = False
                            End If
                        Else
                            showTool = False
                        End If

                    Else
                        showTool = False
                    End If

                Else
                    showTool = False
                End If

                ' One lookup per term for this student and trial. Only the first matching row of
                ' each is used, so duplicate mark rows are ignored.
                drTrialTerm1Marks = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                drTrialTerm2Marks = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                drTrialTerm3Marks = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                xRow = xRow + 1

                Dim l = dtPart2Subjects.Rows(rws)("SubjectName").ToString.Length
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If

                shXl.Rows(xRow).RowHeight = "14.25"
                ' The subject name occupies the merged-width span from C to markCol, to the left
                ' of the term columns.
                setCellValues(shXl, "C" & xRow, markCol & xRow, True, False, 10, False, dtPart2Subjects.Rows(rws)("SubjectName"), False, rgbColor, False)


                ' When no mark row exists, the term cell is still written with an empty string so
                ' it gets the same fill and formatting as filled cells.
                If isTerm1 Then
                    If drTrialTerm1Marks.Length > 0 Then

                        setCellValues(shXl, t1 & xRow, t1 & xRow, True, True, 10, True, drTrialTerm1Marks(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, t1 & xRow, t1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If

                If isTerm2 Then

                    If drTrialTerm2Marks.Length > 0 Then

                        setCellValues(shXl, t2 & xRow, t2 & xRow, True, True, 10, True, drTrialTerm2Marks(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, t2 & xRow, t2 & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If

                If isTerm3 Then
                    If drTrialTerm3Marks.Length > 0 Then

                        setCellValues(shXl, t3 & xRow, t3 & xRow, True, True, 10, True, drTrialTerm3Marks(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, t3 & xRow, t3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If

                If showTool = True Then
                    ' Each tool row is prefixed with three spaces so it reads as nested under its
                    ' subject.
                    For sp = 0 To drTools.Length - 1

                        ' Tool marks are filtered by tool, student, subject and term, each giving
                        ' at most the first row used below.
                        drToolTerm1Marks = dtPart2ToolMarks.Select("ToolId=" & drTools(sp)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(rws)("SubjectId") & " And TermId=" & gcnstTerm1Id)
                        drToolTerm2Marks = dtPart2ToolMarks.Select("ToolId=" & drTools(sp)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(rws)("SubjectId") & " And TermId=" & gcnstTerm2Id)
                        drToolTerm3Marks = dtPart2ToolMarks.Select("ToolId=" & drTools(sp)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(rws)("SubjectId") & " And TermId=" & gcnstTerm3Id)

                        xRow = xRow + 1

                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            ' Tool rows use the lavender fill that the striping pass also uses for
                            ' even rows.
                            rgbColor = "231, 227, 241"
                        End If
                        Dim n = drTools(sp)("ToolName").ToString.Length

                        shXl.Rows(xRow).RowHeight = "14.25"

                        ' Wrapping is turned off so a long tool name stays on one line at the
                        ' fixed 14.25 point height instead of growing the row.
                        shXl.Range("C" & xRow, markCol & xRow).Cells.WrapText = False
                        setCellValues(shXl, "C" & xRow, markCol & xRow, True, False, 10, False, "   " & drTools(sp)("ToolName"), False, rgbColor, False)

                        If isTerm1 Then
                            If drToolTerm1Marks.Length > 0 Then

                                ' A mark row whose ToolGrade is DBNull is shown blank, the same as
                                ' a missing row.
                                If IsDBNull(drToolTerm1Marks(0)("ToolGrade")) Then
                                    setCellValues(shXl, t1 & xRow, t1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t1 & xRow, t1 & xRow, True, False, 10, True, drToolTerm1Marks(0)("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, t1 & xRow, t1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        If isTerm2 Then
                            If drToolTerm2Marks.Length > 0 Then
                                If IsDBNull(drToolTerm2Marks(0)("ToolGrade")) Then
                                    setCellValues(shXl, t2 & xRow, t2 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t2 & xRow, t2 & xRow, True, False, 10, True, drToolTerm2Marks(0)("ToolGrade"), False, rgbColor, False)
                                End If

                            Else
                                setCellValues(shXl, t2 & xRow, t2 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        If isTerm3 Then
                            If drToolTerm3Marks.Length > 0 Then
                                If IsDBNull(drToolTerm3Marks(0)("ToolGrade")) Then
                                    setCellValues(shXl, t3 & xRow, t3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t3 & xRow, t3 & xRow, True, False, 10, True, drToolTerm3Marks(0)("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, t3 & xRow, t3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                        End If

                    Next
                End If

            Next
        End If
        ' bAu2 is the last Part 2 row written. When Part 2 is empty it equals bAu1, so the
        ' striping loop below does nothing.
        bAu2 = xRow
        ' Shared field giving the first row after Part 2 for other code in the class.
        part2endingRow = xRow + 1

        Dim part3showTool As Boolean = False

        ' With Part 2 present, Part 3 starts on a new row. Without it, the reserved row from the
        ' start is reused as the Part 3 header.
        If dtPart2Subjects.Rows.Count = 0 Then
            'no need increase xrow here
        Else
            xRow = xRow + 1
        End If
        '-----------------------------***********-----------part 3 below --------------------************----------

        If dtPart3Subjects.Rows.Count > 0 Then
            ' The Part 3 header fill is fixed at D..G, unlike the Part 2 header, which fills to
            ' strInnerBorder.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

            shXl.Range("D" & xRow, "G" & xRow).Interior.Color = RGB(177, 160, 199)
            rgbColor = "177, 160, 199"
            Dim splitTerms() As String
            splitTerms = Split(cbocoScholasticTerm.Tag, ",")
            If chkShowTools.Checked Then

                ' splitTerms.Length is the count of comma-separated selected terms. With one term,
                ' or with Part 2 present, the title spans to termEndCol. Otherwise it spans only
                ' to markCol, leaving the term headers written below free. The tools and no-tools
                ' branches make identical calls.
                If splitTerms.Length = 1 Then
                    setCellValues(shXl, "D" & xRow, getExcelColumnChar(termEndCol) & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                Else
                    ' Rows.Count is an Integer used as a condition, so any non-zero count is True.
                    If dtPart2Subjects.Rows.Count Then
                        setCellValues(shXl, "D" & xRow, getExcelColumnChar(termEndCol) & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                    Else
                        setCellValues(shXl, "D" & xRow, markCol & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                    End If

                End If
            Else
                If splitTerms.Length = 1 Then
                    setCellValues(shXl, "D" & xRow, getExcelColumnChar(termEndCol) & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                Else
                    If dtPart2Subjects.Rows.Count Then
                        setCellValues(shXl, "D" & xRow, getExcelColumnChar(termEndCol) & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                    Else
                        setCellValues(shXl, "D" & xRow, markCol & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                    End If

                End If

            End If

            ' When there was no Part 2 header, the term headers and termEndCol are set here on the
            ' Part 3 header row instead.
            If dtPart2Subjects.Rows.Count = 0 Then
                shXl.Rows(xRow).RowHeight = "15.75"
                shXl.Range("D" & xRow, strInnerBorder & xRow).Interior.Color = RGB(177, 160, 199)

                If isTerm1 Then
                    setCellValues(shXl, t1 & xRow, t1 & xRow, True, True, 10, True, "Term1", False, rgbColor, False)
                    termEndCol = t1Col
                End If

                If isTerm2 Then
                    setCellValues(shXl, t2 & xRow, t2 & xRow, True, True, 10, True, "Term2", False, rgbColor, False)
                    termEndCol = t2Col
                End If

                If isTerm3 Then
                    setCellValues(shXl, t3 & xRow, t3 & xRow, True, True, 10, True, "Term3", False, rgbColor, False)
                    termEndCol = t3Col
                End If
            End If

        End If
        ' bau is the Part 3 header row, used as the start of the Part 3 striping. With no Part 3
        ' it is one row past xRow.
        Dim bau As Integer

        If dtPart3Subjects.Rows.Count > 0 Then
            bau = xRow
        Else
            bau = xRow + 1
        End If
        If dtPart3Subjects.Rows.Count > 0 Then

            For rws As Integer = 0 To dtPart3Subjects.Rows.Count - 1

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked = True Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        ' Part 3 tools are matched on TrialId only, with no subject condition,
                        ' unlike Part 2.
                        drTools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(rws)("TrialId"))

                        If drTools.Length > 0 Then
                            If drTools(0)("ShowToolInReportCard") = "Y" Then
                                part3showTool = True
                            Else
                                part3showTool = False
                            End If
                        Else
                            part3showTool = False
                        End If

                    Else
                        part3showTool = False
                    End If

                Else
                    part3showTool = False
                End If


                ' Without tools, each discipline subject gets one row holding its overall grade
                ' per term. Both a missing row and a DBNull grade show as blank.
                If part3showTool = False Then
                    drTrialTerm1Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drTrialTerm2Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    drTrialTerm3Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                    xRow = xRow + 1

                    setCellValues(shXl, "C" & xRow, markCol & xRow, True, False, 10, False, dtPart3Subjects.Rows(rws)("SubjectName"), False, rgbColor, False)


                    If isTerm1 Then
                        If drTrialTerm1Marks.Length > 0 Then
                            If IsDBNull(drTrialTerm1Marks(0)("OverAllGrade")) Then
                                setCellValues(shXl, t1 & xRow, t1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, t1 & xRow, t1 & xRow, True, True, 10, True, drTrialTerm1Marks(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, t1 & xRow, t1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If

                    If isTerm2 Then
                        If drTrialTerm2Marks.Length > 0 Then

                            If IsDBNull(drTrialTerm2Marks(0)("OverAllGrade")) Then
                                setCellValues(shXl, t2 & xRow, t2 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, t2 & xRow, t2 & xRow, True, True, 10, True, drTrialTerm2Marks(0)("OverAllGrade"), False, rgbColor, False)
                            End If

                        Else
                            setCellValues(shXl, t2 & xRow, t2 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If


                    End If


                    If isTerm3 Then
                        If drTrialTerm3Marks.Length > 0 Then

                            If IsDBNull(drTrialTerm3Marks(0)("OverAllGrade")) Then
                                setCellValues(shXl, t3 & xRow, t3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else

                                setCellValues(shXl, t3 & xRow, t3 & xRow, True, True, 10, True, drTrialTerm3Marks(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, t3 & xRow, t3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If
                Else
                    ' In tool mode a subject becomes a list of tool rows followed by an "Overall
                    ' Discipline" row. These three strings collect the grade shown on that final
                    ' row.
                    Dim displayTerm1Grade As String = ""
                    Dim displayTerm2Grade As String = ""
                    Dim displayTerm3Grade As String = ""

                    ' These lookups check whether the tool marks table has any row at all for the
                    ' term, regardless of student or tool. Only when it has none does the trial's
                    ' OverAllGrade fill the overall row for that term.
                    Dim drToolTerm1 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                    Dim drToolTerm2 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                    Dim drToolTerm3 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)


                    If drToolTerm1.Length = 0 Then
                        drTrialTerm1Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        If drTrialTerm1Marks.Length > 0 AndAlso Not IsDBNull(drTrialTerm1Marks(0)("OverAllGrade")) Then
                            displayTerm1Grade = drTrialTerm1Marks(0)("OverAllGrade")
                        End If
                    End If


                    If drToolTerm2.Length = 0 Then
                        drTrialTerm2Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        If drTrialTerm2Marks.Length > 0 AndAlso Not IsDBNull(drTrialTerm2Marks(0)("OverAllGrade")) Then
                            displayTerm2Grade = drTrialTerm2Marks(0)("OverAllGrade")
                        End If
                    End If


                    If drToolTerm3.Length = 0 Then
                        drTrialTerm3Marks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rws)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        If drTrialTerm3Marks.Length > 0 AndAlso Not IsDBNull(drTrialTerm3Marks(0)("OverAllGrade")) Then
                            displayTerm3Grade = drTrialTerm3Marks(0)("OverAllGrade")
                        End If
                    End If


                    ' Each tool with a mark row for a term overwrites that term's overall grade
                    ' with the mark row's OverAllGrade. The last tool in drTools order that has a
                    ' row therefore decides the Overall Discipline value.
                    For tl As Integer = 0 To drTools.Length - 1

                        drToolTerm1Marks = dtPart3ToolMarks.Select("ToolId=" & drTools(tl)("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drToolTerm2Marks = dtPart3ToolMarks.Select("ToolId=" & drTools(tl)("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        drToolTerm3Marks = dtPart3ToolMarks.Select("ToolId=" & drTools(tl)("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                        xRow = xRow + 1

                        Dim z = drTools(tl)("ToolName").ToString.Length
                        shXl.Range("C" & xRow, markCol & xRow).Cells.WrapText = False
                        setCellValues(shXl, "C" & xRow, markCol & xRow, True, False, 10, False, "   " & drTools(tl)("ToolName"), False, rgbColor, False)

                        If isTerm1 Then
                            If drToolTerm1Marks.Length > 0 Then

                                If IsDBNull(drToolTerm1Marks(0)("ToolGrade")) Then
                                    setCellValues(shXl, t1 & xRow, t1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t1 & xRow, t1 & xRow, True, False, 10, True, drToolTerm1Marks(0)("ToolGrade"), False, rgbColor, False)
                                End If

                                displayTerm1Grade = drToolTerm1Marks(0)("OverAllGrade")
                            Else
                                ' A missing tool mark is written blank. It passes 11 where the
                                ' other tool-cell calls pass 10 in the same argument position.
                                setCellValues(shXl, t1 & xRow, t1 & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If

                        If isTerm2 Then
                            If drToolTerm2Marks.Length > 0 Then

                                If IsDBNull(drToolTerm2Marks(0)("ToolGrade")) Then
                                    setCellValues(shXl, t2 & xRow, t2 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t2 & xRow, t2 & xRow, True, False, 10, True, drToolTerm2Marks(0)("ToolGrade"), False, rgbColor, False)
                                End If

                                displayTerm2Grade = drToolTerm2Marks(0)("OverAllGrade")

                            Else

                                setCellValues(shXl, t2 & xRow, t2 & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If

                        If isTerm3 Then
                            If drToolTerm3Marks.Length > 0 Then
                                If IsDBNull(drToolTerm3Marks(0)("ToolGrade")) Then
                                    setCellValues(shXl, t3 & xRow, t3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t3 & xRow, t3 & xRow, True, False, 10, True, drToolTerm3Marks(0)("ToolGrade"), False, rgbColor, False)
                                End If

                                displayTerm3Grade = drToolTerm3Marks(0)("OverAllGrade")

                            Else
                                setCellValues(shXl, t3 & xRow, t3 & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If


                    Next

                    ' The Overall Discipline row follows the tool rows. Terms with nothing found
                    ' show the empty string the grade was initialised to.
                    xRow = xRow + 1

                    setCellValues(shXl, "C" & xRow, markCol & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)

                    If isTerm1 Then
                        setCellValues(shXl, t1 & xRow, t1 & xRow, True, True, 10, True, displayTerm1Grade, False, rgbColor, False)
                    End If
                    If isTerm2 Then
                        setCellValues(shXl, t2 & xRow, t2 & xRow, True, True, 10, True, displayTerm2Grade, False, rgbColor, False)
                    End If
                    If isTerm3 Then
                        setCellValues(shXl, t3 & xRow, t3 & xRow, True, True, 10, True, displayTerm3Grade, False, rgbColor, False)
                    End If

                End If
            Next

            ' Leaves xRow one row past the last Part 3 row. The grade box uses xRow - 1 as its
            ' bottom, and the remarks section starts on this spare row.
            xRow = xRow + 1

        End If

        ' bau3 is that spare row, so the Part 3 striping also covers it.
        Dim bau3 As Integer = xRow
        Dim btm2 = bAu1 + 1
        ' Zebra striping is applied only when fill colour is on: even row numbers get lavender and
        ' odd ones white. For example, bAu1 = 20 and bAu2 = 24 stripe rows 21 to 24, with 22 and
        ' 24 lavender. It overrides the per-cell fills set while writing.
        For m = btm2 To bAu2
            If m Mod 2 = 0 Then
                If chkShowFillColor.Checked Then shXl.Range("C" & m, strInnerBorder & m).Interior.Color = RGB(231, 227, 241)
            Else
                If chkShowFillColor.Checked Then shXl.Range("C" & m, strInnerBorder & m).Interior.Color = RGB(255, 255, 255)
            End If
        Next

        Dim btm3 = bau + 1

        For m = btm3 To bau3
            If m Mod 2 = 0 Then
                If chkShowFillColor.Checked Then shXl.Range("C" & m, strInnerBorder & m).Interior.Color = RGB(231, 227, 241)
            Else
                If chkShowFillColor.Checked Then shXl.Range("C" & m, strInnerBorder & m).Interior.Color = RGB(255, 255, 255)
            End If
        Next


        ' The grade-description box sits to the right of the term columns, starting on the Part 2
        ' header row (or the reserved row when Part 2 is empty).
        Dim displayGradeRange1 As Integer = bAu1
        rgbColor = "177,160,199"

        Dim mergeCount As Integer = 0
        Dim vSpace As Integer = 0

        ' The span is the number of rows between the box header and the last grade row. For
        ' example, a header at 20 with xRow at 26 gives 26 - 1 - 20 = 5, which is over 2, so
        ' vSpace = 1 and mergeCount = 3. A span of 1 or 2 keeps vSpace at 0. A span of 0 or less,
        ' as when neither part has subjects, leaves both at 0.
        If (xRow - 1 - displayGradeRange1) = 2 Then
            vSpace = 0
            mergeCount = 2
        ElseIf (xRow - 1 - displayGradeRange1) = 1 Then
            mergeCount = 1
            vSpace = 0
        ElseIf (xRow - 1 - displayGradeRange1) > 2 Then
            vSpace = 1
            mergeCount = 3
        End If

        ' The header cell runs from column termEndCol + 1 to strInnerBorder on the anchor row. The
        ' body of the box starts on the next row.
        setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & displayGradeRange1, True, True, 10, True, "Grade Description", True, rgbColor, False)
        displayGradeRange1 = displayGradeRange1 + 1

        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            rgbColor = "255,255,255"
        End If

        ' In mark-only mode only the co-scholastic scale is shown. xRow is stepped back to the
        ' last grade row so the box ends level with the grades, and it is restored to the spare
        ' row after the box.
        If chkShowMarkOnly.Checked = True Then
            xRow = xRow - 1
            If chkCoSchoRemarks.Checked = False Then
                setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & xRow, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                xlDrawLines(shXl, displayGradeRange1, xRow, termEndCol + 1, innerBorder, 1, False, False, False, False, False, False, False, 2, rgbColor)
                ' All borders of the box are cleared first, then only the left and right edges are
                ' drawn in grey 166. The stacked cells therefore read as one panel next to the
                ' grade table. ColorTranslator.ToOle gives the OLE colour value that Excel's Color
                ' property takes.
                With shXl.Range(getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & xRow)
                    .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                    'Set the inside borders of the selected cell
                    .Borders(excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                End With

            Else
                Dim R, Co As Double


                ' Height heuristic: text counts as too long when it exceeds 7 characters per
                ' column between termEndCol and innerBorder. Only the last loop pass matters,
                ' giving 15 + 0.5 × (length / 2) rounded down to the loop's last whole step. For
                ' example, 100 or 101 characters end at R = 50, which gives 40 points. The remarks
                ' length is tested before the scale length.
                If gradeRemarks_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then

                    For R = 1 To gradeRemarks_Co_Scholastic.Length / 2
                        shXl.Rows(displayGradeRange1).RowHeight = 15 + (0.5 * R)
                    Next
                ElseIf gradeValue_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then

                    For Co = 1 To gradeValue_Co_Scholastic.Length / 2
                        shXl.Rows(displayGradeRange1).RowHeight = 15 + (0.5 * Co)
                    Next
                End If

                ' The scale and the remarks share one cell, separated by a line break.
                setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & xRow, True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor, False)

                xlDrawLines(shXl, displayGradeRange1, xRow, termEndCol + 1, innerBorder, 1, False, False, False, False, False, False, False, 2, rgbColor)
                With shXl.Range(getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & xRow)
                    .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                    'Set the inside borders of the selected cell
                    .Borders(excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    shXl.Range(getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & xRow).Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = excel.XlLineStyle.xlLineStyleNone
                End With

                displayGradeRange1 = displayGradeRange1 + 3

            End If


            xRow = xRow + 1

        Else
            ' With a span of 0, 2 or more, the scholastic scale sits directly under the header.
            ' The co-scholastic scale or remarks fill the rows from there down to the last grade
            ' row.
            If mergeCount <> 1 Then
                If vSpace = 0 Then
                    ' The height comes from the loop's last pass, 18 + 0.5 × C rounded into an
                    ' Integer. For example, a 40-character co-scholastic text ends at C = 20,
                    ' which gives 28. The length test is on the scholastic text, but the loop runs
                    ' over the co-scholastic text. If that text has fewer than 2 characters, the
                    ' loop doesn't run and 0 is written as the row height.
                    If gradeValue_Scholastic.Length > 92 Then
                        Dim Co As Integer
                        For C = 1 To gradeValue_Co_Scholastic.Length / 2
                            Co = 18 + (0.5 * C)
                        Next
                        shXl.Rows(displayGradeRange1).RowHeight = Co
                    Else
                        shXl.Rows(displayGradeRange1).RowHeight = 14.25
                    End If
                Else
                    shXl.Rows(displayGradeRange1).RowHeight = 14.25
                End If


                ' The scholastic scale covers one row, or two when vSpace is 1.
                setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & (displayGradeRange1 + vSpace), True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)

                rgbColor = "166,166,166"
                ' Moves past the scholastic block. For example, with the header at 20 and vSpace
                ' 1, the scale fills 21..22 and the co-scholastic block starts at 23.
                displayGradeRange1 = displayGradeRange1 + (1 + vSpace)

                ' The border reset covers the first rows of the co-scholastic block, which are the
                ' rows just below the scholastic scale.
                With shXl.Range(getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & (displayGradeRange1 + vSpace))
                    .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                    'Set the inside borders of the selected cell
                    .Borders(excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                End With

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' The co-scholastic block always ends at xRow - 1, the last grade row, so the box
                ' bottom lines up with the table.
                If chkCoSchoRemarks.Checked = False Then
                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & (xRow - 1), True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                Else
                    Dim R, Co As Double


                    ' Same row-height heuristic as in mark-only mode, applied to the first row of
                    ' the co-scholastic block.
                    If gradeRemarks_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then

                        For R = 1 To gradeRemarks_Co_Scholastic.Length / 2
                            shXl.Rows(displayGradeRange1).RowHeight = 15 + (0.5 * R)
                        Next
                    ElseIf gradeValue_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then

                        For Co = 1 To gradeValue_Co_Scholastic.Length / 2
                            shXl.Rows(displayGradeRange1).RowHeight = 15 + (0.5 * Co)
                        Next
                    End If

                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & (xRow - 1), True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor, False)

                End If
                rgbColor = "166,166,166"
                With shXl.Range(getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & (xRow - 1))
                    .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                    'Set the inside borders of the selected cell
                    .Borders(excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                End With

                displayGradeRange1 = displayGradeRange1 + 1
            ElseIf mergeCount = 1 Then
                Dim gradeText As String = ""
                gradeText = gradeValue_Scholastic
                If chkCoSchoRemarks.Checked = False Then
                    gradeText = gradeText & vbNewLine & gradeValue_Co_Scholastic
                    ' The row height grows with text length from a base of 30 points, or 35 with
                    ' remarks, adding 0.5 per two characters. For example, 60 characters end at rh
                    ' = 30, which gives 45. The newline test is always met here because a line
                    ' break was just appended.
                    If gradeText <> "" And gradeText.Contains(vbNewLine) Then
                        For rh = 1 To gradeText.Length / 2
                            shXl.Rows(displayGradeRange1).RowHeight = 30 + (0.5 * rh)
                        Next
                    End If
                ElseIf chkCoSchoRemarks.Checked Then
                    gradeText = gradeText & vbNewLine & gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic
                    If gradeText <> "" And gradeText.Contains(vbNewLine) Then
                        For rh = 1 To gradeText.Length / 2
                            shXl.Rows(displayGradeRange1).RowHeight = 35 + (0.5 * rh)
                        Next
                    End If
                End If

                setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & (xRow - 1), True, False, 10, False, gradeText, True, rgbColor, False)

                xlDrawLines(shXl, displayGradeRange1, xRow - 1, termEndCol + 1, innerBorder, 1, True, False, False, False, False, False, False, 2, rgbColor)
                With shXl.Range(getExcelColumnChar(termEndCol + 1) & displayGradeRange1, strInnerBorder & (xRow - 1))
                    .Borders(excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                    'Set the inside borders of the selected cell
                    .Borders(excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    .Borders(excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                    .Borders(excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                End With
            End If
        End If

        ' showRemarks is a shared field. The spare row left after the sections is shrunk to 1
        ' point as a thin divider before the Remarks header.
        If showRemarks Then
            shXl.Rows(xRow).RowHeight = 1.0

            xRow = xRow + 1

            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, False, "Remarks", False, rgbColor, False)


            '-----------------------------***********-----------remakrs below --------------------************----------

            xRow = xRow + 1

            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            If showRemarks Then


                ' Three sources are possible: blank when remarks are off; typed remarks from
                ' termRemarks when remarks come from entry and dtRemarks has rows; otherwise
                ' grade-based remarks chosen by the overall-total options below.
                If chkRemarks.Checked = False Then
                    setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                ElseIf rdbFromRemarksEntry.Checked Then
                    If dtRemarks.Rows.Count > 0 Then
                        setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termRemarks, True, rgbColor, False)
                    Else
                        setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If
                Else


                    ' Per-term remarks cover each term id listed in cboTermRemark.Tag. Each term's
                    ' grand grade name is looked up, quoted by strSQL, and each non-empty remark
                    ' is appended as "TERM n :- grade : remark" followed by four spaces. For
                    ' example, two terms give "TERM 1 :- A : Good    TERM 2 :- B : Fair    ".
                    If dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = False Then
                        termGrade_Remarks = ""
                        Dim terms() As String

                        terms = Split(cboTermRemark.Tag, ",")

                        Dim drGradeRemarks As DataRow()

                        For Each term In terms
                            ' CDbl converts the id text from Tag so it can be compared numerically
                            ' with the term constants. Text that isn't numeric makes CDbl throw.
                            If CDbl(term) = gcnstTerm1Id Then
                                drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & strSQL(t1terminalGrandGradeName))

                                If drGradeRemarks.Length > 0 Then
                                    If Not IsDBNull(drGradeRemarks(0)("GradeRemarks")) Then
                                        If Not String.IsNullOrEmpty(drGradeRemarks(0)("GradeRemarks").ToString) Then
                                            termGrade_Remarks += "TERM 1 :- " & drGradeRemarks(0)("GradeName") & " : " & drGradeRemarks(0)("GradeRemarks") & "    "
                                        End If
                                    End If
                                End If

                            ElseIf CDbl(term) = gcnstTerm2Id Then
                                drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & strSQL(t2terminalGrandGradeName))
                                If drGradeRemarks.Length > 0 Then
                                    If Not IsDBNull(drGradeRemarks(0)("GradeRemarks")) Then
                                        If Not String.IsNullOrEmpty(drGradeRemarks(0)("GradeRemarks").ToString) Then
                                            termGrade_Remarks += "TERM 2 :- " & drGradeRemarks(0)("GradeName") & " : " & drGradeRemarks(0)("GradeRemarks") & "    "
                                        End If
                                    End If
                                End If

                            ElseIf CDbl(term) = gcnstTerm3Id Then
                                drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & strSQL(t3terminalGrandGradeName))
                                If drGradeRemarks.Length > 0 Then
                                    If Not IsDBNull(drGradeRemarks(0)("GradeRemarks")) Then
                                        If Not String.IsNullOrEmpty(drGradeRemarks(0)("GradeRemarks").ToString) Then
                                            termGrade_Remarks += "TERM 3 :- " & drGradeRemarks(0)("GradeName") & " : " & drGradeRemarks(0)("GradeRemarks") & "    "
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkAvoidGrade.Checked = True Then
                        termGrade_Remarks = ""
                        Dim drGradeRemarks As DataRow()
                        drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(New Decimal(overallTermTotalPer))))

                        If Not IsDBNull(drGradeRemarks(0)("GradeRemarks")) Then
                            termGrade_Remarks = drGradeRemarks(0)("GradeRemarks")
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)
                        Else
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                        End If
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkShowOnlyGrade.Checked = False Then
                        ' Reached when the overall total is shown, grades are not avoided, and
                        ' "only grade" is unchecked.
                        termGrade_Remarks = ""
                        Dim drGradeRemarks As DataRow()
                        drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(New Decimal(overallTermTotalPer))))
                        If Not IsDBNull(drGradeRemarks(0)("GradeRemarks")) Then
                            termGrade_Remarks = drGradeRemarks(0)("GradeRemarks")
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)
                        Else
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                        End If
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkShowOnlyGrade.Checked = True And chkAvoidGrade.Checked = False Then
                        ' Reached when the overall total is shown, "only grade" is checked, and
                        ' grades are not avoided.
                        termGrade_Remarks = ""
                        Dim drGradeRemarks As DataRow()
                        drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(New Decimal(overallTermTotalPer))))
                        If Not IsDBNull(drGradeRemarks(0)("GradeRemarks")) Then
                            termGrade_Remarks = drGradeRemarks(0)("GradeRemarks")
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)
                        Else
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If

                End If

                ' txtRemarksHeight is in centimetres. Empty or non-numeric text gives the 2 cm
                ' default, about 56.7 points.
                Dim remarksHeight As Double
                If Double.TryParse(txtRemarksHeight.Text, remarksHeight) Then
                    shXl.Range("C" & xRow, strInnerBorder & xRow).RowHeight = appXL.CentimetersToPoints(remarksHeight)
                Else
                    shXl.Range("C" & xRow, strInnerBorder & xRow).RowHeight = appXL.CentimetersToPoints(2)

                End If


            End If
        End If

        '-----------------------------***********-----------Promotion Result remarks below --------------------************----------
        If chkPromotionalRemarks.Checked Then


            ' The promotion result gets its own block: a 2.25-point spacer row, an orange-marked
            ' "Result" header, and then the remark text across C to strInnerBorder.
            Dim promoRemark As String
            promoRemark = getPromotionalRemarks(admNo)

            xRow = xRow + 1

            shXl.Rows(xRow).RowHeight = 2.25


            xRow = xRow + 1

            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, False, "Result", False, rgbColor, False)
            xRow = xRow + 1

            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, promoRemark, True, rgbColor, False)
        End If
        ' The last row written is returned: the result row, the remarks row, or the spare row
        ' after the grade sections, whichever came last.
        Return xRow
    End Function

End Class
