Imports Microsoft.Office.Interop
Imports eSSOnline.Common
Imports Microsoft.Reporting.WinForms
Partial Public Class frmTermReportCardAdvanced
    Inherits Form

    ''' <summary>
    ''' Returns the last worksheet row written. xRow is the caller's last used row, and this block
    ''' starts two rows below it. shXL2 is not read in this method. admNo is joined unquoted into
    ''' DataTable.Select filter strings, so it must already be in a form that the filter expression
    ''' parses as a value comparable with AdmissionNo.
    ''' </summary>
    Private Function part2OrPart3_NoGraphTermCustom(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, _
                                                    ByVal strInnerBorder As String, ByVal shXL2 As Excel.Worksheet, ByVal termCount As Integer) As Integer

        'To arrange the Scholastic field for all the Terms
        Dim dRowsPart2Tool() As DataRow, dRowsPart2TrialTotTerm1() As DataRow, dRowsPart2TrialTotTerm2() As DataRow, dRowsPart2TrialTotTerm3() As DataRow, dRowsPart2ToolMarksTerm1() As DataRow, dRowsPart2ToolMarksTerm2() As DataRow, dRowsPart2ToolMarksTerm3() As DataRow
        ' These arrays are refilled for every subject or tool in the loops below. Only element 0
        ' of each trial-total or tool-mark array is ever read.
        Dim dRowsPart3Tool() As DataRow, dRowsPart3TrialTotTerm1() As DataRow, dRowsPart3TrialTotTerm2() As DataRow, dRowsPart3TrialTotTerm3() As DataRow, dRowsPart3ToolMarksTerm1() As DataRow, dRowsPart3ToolMarksTerm2() As DataRow, dRowsPart3ToolMarksTerm3() As DataRow
        ' showTool is recomputed for each Part 2 subject. It is True only when the tools checkbox
        ' is on and the subject's first tool row is flagged "Y".
        Dim showTool As Boolean = False
        Dim shoTrm1 As Boolean = False
        Dim shoTrm2 As Boolean = False
        Dim shoTrm3 As Boolean = False

        'Insert a new row to the excel for Part- 2- Co-Scholastic and Part 3- Discipline cell.
        Dim arCos() As String = Split(cbocoScholasticTerm.Tag, ",")
        ' Each flag decides whether that term's column is written in both parts and in every tool
        ' row. Contains compares whole comma-separated items, so an id that is only a substring of
        ' a listed item does not match.
        If arCos.Contains(gcnstTerm1Id) Then
            shoTrm1 = True
        End If
        If arCos.Contains(gcnstTerm2Id) Then
            shoTrm2 = True
        End If
        If arCos.Contains(gcnstTerm3Id) Then
            shoTrm3 = True
        End If

        ' Each start/end pair is passed as the two corners of a range to setCellValues. In every
        ' layout below the pair uses the same letter, so each term fills exactly one column.
        Dim startTerm1 As String
        Dim endTerm1 As String
        Dim startTerm2 As String
        Dim endTerm2 As String
        Dim startTerm3 As String
        Dim endTerm3 As String
        Dim startOverall As String
        Dim startGradeT1 As String
        Dim endGradeT1 As String
        Dim startGradeT2 As String
        Dim endGradeT2 As String
        Dim startGradeT3 As String
        Dim endGradeT3 As String
        'For Part -2 and Part-3
        If termCount = 2 Then
            ' startOverall is the right edge of every Part 3 name, tool and "Overall Discipline"
            ' label range, which always starts at column J.
            If newTabulation = True Then
                startOverall = "O"
            Else
                startOverall = "N"
            End If
            ' Terms 1 and 2 shown: term 1 goes first (G, and O or P), and term 2 goes second (H,
            ' and P or Q).
            If shoTrm1 = True And shoTrm2 = True Then
                startTerm1 = "G"
                endTerm1 = "G"
                startTerm2 = "H"
                endTerm2 = "H"
                If newTabulation = True Then
                    startGradeT1 = "P"
                Else
                    startGradeT1 = "O"
                End If
                If newTabulation = True Then
                    endGradeT1 = "P"
                Else
                    endGradeT1 = "O"
                End If
                If newTabulation = True Then
                    startGradeT2 = "Q"
                Else
                    startGradeT2 = "P"
                End If
                If newTabulation = True Then
                    endGradeT2 = "Q"
                Else
                    endGradeT2 = "P"
                End If
            End If

            ' Terms 2 and 3 shown: term 2 moves into the first slot and term 3 into the second.
            If shoTrm2 = True And shoTrm3 = True Then
                startTerm2 = "G"
                endTerm2 = "G"
                startTerm3 = "H"
                endTerm3 = "H"
                If newTabulation = True Then
                    startGradeT2 = "P"
                Else
                    startGradeT2 = "O"
                End If
                If newTabulation = True Then
                    endGradeT2 = "P"
                Else
                    endGradeT2 = "O"
                End If
                If newTabulation = True Then
                    startGradeT3 = "Q"
                Else
                    startGradeT3 = "P"
                End If
                If newTabulation = True Then
                    endGradeT3 = "Q"
                Else
                    endGradeT3 = "P"
                End If
            End If

            ' Terms 1 and 3 shown: term 1 takes the first slot and term 3 the second, leaving no
            ' column for term 2.
            If shoTrm1 = True And shoTrm3 = True Then
                startTerm1 = "G"
                endTerm1 = "G"
                startTerm3 = "H"
                endTerm3 = "H"
                If newTabulation = True Then
                    startGradeT1 = "P"
                Else
                    startGradeT1 = "O"
                End If
                If newTabulation = True Then
                    endGradeT1 = "P"
                Else
                    endGradeT1 = "O"
                End If
                If newTabulation = True Then
                    startGradeT3 = "Q"
                Else
                    startGradeT3 = "P"
                End If
                If newTabulation = True Then
                    endGradeT3 = "Q"
                Else
                    endGradeT3 = "P"
                End If
            End If

        Else
            ' Any termCount other than 2 gives a fixed three-term layout. Part 2 uses G, H and I,
            ' Part 3 uses N, O and P, and Part 3 labels span J to M. Both newTabulation branches
            ' assign the same letters here.
            If newTabulation = True Then
                startOverall = "M"
            Else
                startOverall = "M"
            End If
            startTerm1 = "G"
            startTerm2 = "H"
            startTerm3 = "I"
            If newTabulation = True Then
                startGradeT1 = "N"
            Else
                startGradeT1 = "N"
            End If
            If newTabulation = True Then
                startGradeT2 = "O"
            Else
                startGradeT2 = "O"
            End If
            If newTabulation = True Then
                startGradeT3 = "P"
            Else
                startGradeT3 = "P"
            End If

            endTerm1 = "G"
            endTerm2 = "H"
            endTerm3 = "I"
            If newTabulation = True Then
                endGradeT1 = "N"
            Else
                endGradeT1 = "N"
            End If
            If newTabulation = True Then
                endGradeT2 = "O"
            Else
                endGradeT2 = "O"
            End If
            If newTabulation = True Then
                endGradeT3 = "P"
            Else
                endGradeT3 = "P"
            End If
        End If

        ' A 2.25-point spacer row separates this block from the caller's content. The row after it
        ' becomes the shared header row for both parts.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = "2.25"
        xRow = xRow + 1
        ' The header colours are applied only when at least one part has subjects. If both tables
        ' are empty the header row stays uncoloured, but xRow has still moved down two rows.
        If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10) ''Orange color
            shXl.Range("D" & xRow, strInnerBorder & xRow).Interior.Color = RGB(177, 160, 199) ''lavender color
        End If

        ' rgbColor is a form-level string handed to setCellValues as the fill. It is reset here so
        ' that both part headers use lavender, whatever the caller left in it.
        rgbColor = "177, 160, 199"
        If dtPart2Subjects.Rows.Count > 0 Then
            ' The Part 2 title spans D to F. Its term labels go on the same row, in the term
            ' columns chosen above.
            setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, 0, "Part 2- Co-Scholastic", False, rgbColor, False)
            'Term1 value of the Scholastic field of part -2
            If shoTrm1 = True Then
                ' A term label is written only for terms whose flag is set, so hidden terms leave
                ' their header cell empty.
                setCellValues(shXl, startTerm1 & xRow, endTerm1 & xRow, True, True, 10, 1, "Term 1", False, rgbColor, False)
            End If
            'Term2 value of the Scholastic field of part -2
            If shoTrm2 = True Then
                setCellValues(shXl, startTerm2 & xRow, endTerm2 & xRow, True, True, 10, 1, "Term 2", False, rgbColor, False)
            End If
            If shoTrm3 = True Then
                setCellValues(shXl, startTerm3 & xRow, endTerm3 & xRow, True, True, 10, 1, "Term 3", False, rgbColor, False)
            End If
        End If

        If dtPart3Subjects.Rows.Count > 0 Then
            ' The Part 3 title spans J to M on the same header row as Part 2, and its term labels
            ' use the grade columns.
            setCellValues(shXl, "J" & xRow, "M" & xRow, True, True, 10, 0, "Part 3- Discipline", False, rgbColor, False)
            'Term1 value of the Scholastic field of part -3
            If shoTrm1 = True Then
                setCellValues(shXl, startGradeT1 & xRow, endGradeT1 & xRow, True, True, 10, 1, "Term 1", False, rgbColor, False)
            End If
            'Term2 value of the Scholastic field of part -3
            If shoTrm2 = True Then
                setCellValues(shXl, startGradeT2 & xRow, endGradeT2 & xRow, True, True, 10, 1, "Term 2", False, rgbColor, False)
            End If
            If shoTrm3 = True Then
                setCellValues(shXl, startGradeT3 & xRow, endGradeT3 & xRow, True, True, 10, 1, "Term 3", False, rgbColor, False)
            End If
        End If

        ''
        Dim xRowPart3Start As Integer = xRow
        ''Part-2
        If dtPart2Subjects.Rows.Count > 0 Then
            ' xRowPart3Start holds the header row. Part 3 later rewinds xRow to it after Part 2
            ' has moved down, so both parts fill rows under the same header.
            For i As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                ' The fill is an empty string when colouring is off and white otherwise. It is
                ' reset for each subject because the tool rows below switch it to pale lavender.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked = True Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        ' Selects tools by both the subject's TrialId and SubjectId, with values
                        ' joined unquoted into the filter. Only the first match's
                        ' ShowToolInReportCard flag decides whether all of this subject's tools
                        ' are listed.
                        dRowsPart2Tool = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & "And SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId"))
                        If dRowsPart2Tool.Length > 0 Then
                            If dRowsPart2Tool(0)("ShowToolInReportCard") = "Y" Then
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

                ' Looks up the student's trial-total row for each term. An empty result writes a
                ' blank cell for that term instead of a grade.
                dRowsPart2TrialTotTerm1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                dRowsPart2TrialTotTerm2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                dRowsPart2TrialTotTerm3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                ' Each subject takes one row, and each listed tool adds one more row beneath it,
                ' so Part 2 ends at xRow after the last subject or tool.
                xRow = xRow + 1
                Dim subLength As Integer = CStr(dtPart2Subjects.Rows(i)("SubjectName")).Length

                If chkShowFillColor.Checked = False Then
                    rgbColor = "" ''White color
                Else
                    rgbColor = "255,255,255" ''White color
                End If
                ' The row gets a fixed 14.25-point height, and the name range C to F is set to
                ' wrap on the next line so longer subject names break within it.
                shXl.Rows(xRow).RowHeight = "14.25"
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, 0, dtPart2Subjects.Rows(i)("SubjectName"), False, rgbColor, False)

                shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True

                'Term1 value of the Scholastic field of part -2
                If shoTrm1 = True Then
                    ' Writes the OverAllGrade of the first matching row. Without a matching row
                    ' the cell is still written, but blank, so it keeps its border and fill.
                    If dRowsPart2TrialTotTerm1.Length > 0 Then
                        setCellValues(shXl, startTerm1 & xRow, endTerm1 & xRow, True, True, 10, 1, dRowsPart2TrialTotTerm1(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, startTerm1 & xRow, endTerm1 & xRow, True, True, 10, 1, "", False, rgbColor, False)
                    End If
                End If
                'Term2 value of the Scholastic field of part -2
                If shoTrm2 = True Then
                    If dRowsPart2TrialTotTerm2.Length > 0 Then
                        setCellValues(shXl, startTerm2 & xRow, endTerm2 & xRow, True, True, 10, 1, dRowsPart2TrialTotTerm2(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, startTerm2 & xRow, endTerm2 & xRow, True, True, 10, 1, "", False, rgbColor, False)
                    End If
                End If
                'Term3 value of the Scholastic field of part -2
                If shoTrm3 = True Then
                    If dRowsPart2TrialTotTerm3.Length > 0 Then
                        setCellValues(shXl, startTerm3 & xRow, endTerm3 & xRow, True, True, 10, 1, dRowsPart2TrialTotTerm3(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, startTerm3 & xRow, endTerm3 & xRow, True, True, 10, 1, "", False, rgbColor, False)
                    End If
                End If

                'Tool part of the Part-2 Term1 OverAllGrade
                If showTool = True Then
                    ' Every selected tool row is printed under its subject. Each tool's grade per
                    ' term is looked up by ToolId, student, SubjectId and term.
                    For j As Integer = 0 To dRowsPart2Tool.Length - 1
                        dRowsPart2ToolMarksTerm1 = dtPart2ToolMarks.Select("ToolId=" & dRowsPart2Tool(j)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId") & " And TermId=" & gcnstTerm1Id)
                        dRowsPart2ToolMarksTerm2 = dtPart2ToolMarks.Select("ToolId=" & dRowsPart2Tool(j)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId") & " And TermId=" & gcnstTerm2Id)
                        dRowsPart2ToolMarksTerm3 = dtPart2ToolMarks.Select("ToolId=" & dRowsPart2Tool(j)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId") & " And TermId=" & gcnstTerm3Id)

                        xRow = xRow + 1

                        If chkShowFillColor.Checked = False Then
                            rgbColor = "" ''White color
                        Else
                            ' When fill is on, the striping loop after both parts later repaints
                            ' columns C through strInnerBorder on every block row, replacing this
                            ' colour there.
                            rgbColor = "231, 227, 241" ''Pale lavender color
                        End If

                        Dim toolLength As Integer = CStr(dRowsPart2Tool(j)("ToolName")).Length

                        shXl.Rows(xRow).RowHeight = "14.25"
                        ' The three leading spaces indent tool names under their subject in the
                        ' same C to F range.
                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, 0, "   " & dRowsPart2Tool(j)("ToolName"), False, rgbColor, False)

                        shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True

                        'Tool's Term-1 value of the Scholastic field of part -2
                        If shoTrm1 = True Then
                            ' Both a missing mark row and a DBNull ToolGrade produce a blank cell,
                            ' so every shown term column gets a cell on every tool row.
                            If dRowsPart2ToolMarksTerm1.Length > 0 Then
                                If IsDBNull(dRowsPart2ToolMarksTerm1(0)("ToolGrade")) Then
                                    setCellValues(shXl, startTerm1 & xRow, endTerm1 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm1 & xRow, endTerm1 & xRow, True, False, 10, 1, dRowsPart2ToolMarksTerm1(0)("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, startTerm1 & xRow, endTerm1 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                            End If
                        End If
                        'Tool's Term-2 value of the Scholastic field of part -2
                        If shoTrm2 = True Then
                            If dRowsPart2ToolMarksTerm2.Length > 0 Then
                                If IsDBNull(dRowsPart2ToolMarksTerm2(0)("ToolGrade")) Then
                                    setCellValues(shXl, startTerm2 & xRow, endTerm2 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm2 & xRow, endTerm2 & xRow, True, False, 10, 1, dRowsPart2ToolMarksTerm2(0)("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, startTerm2 & xRow, endTerm2 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                            End If
                        End If
                        'Tool's Term-3 value of the Scholastic field of part -2
                        If shoTrm3 = True Then
                            If dRowsPart2ToolMarksTerm3.Length > 0 Then
                                If IsDBNull(dRowsPart2ToolMarksTerm3(0)("ToolGrade")) Then
                                    setCellValues(shXl, startTerm3 & xRow, endTerm3 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm3 & xRow, endTerm3 & xRow, True, False, 10, 1, dRowsPart2ToolMarksTerm3(0)("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, startTerm3 & xRow, endTerm3 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                            End If
                        End If
                    Next
                End If
            Next
        End If
        'Part3

        Dim xRowPart2 As Integer = xRow ''Last row updated from Part2
        ' xRowPart2 keeps the last row written by Part 2. xRowPart3 keeps the Integer default of 0
        ' when there are no Part 3 subjects, so the comparison further down then picks Part 2's
        ' row.
        Dim xRowPart3 As Integer
        ' showToolPart3 is recomputed for each Part 3 subject, following the same checkbox and
        ' first-row-flag rule as Part 2.
        Dim showToolPart3 As Boolean = False

        'Overall value of the overall Discipline Grade and Grade Remarks
        Dim tOverallGradeT1 As String
        ' These hold the overall discipline grade per term for a subject whose tools are listed.
        ' They are reset to empty at the start of each such subject.
        Dim tOverallGradeT2 As String
        Dim tOverallGradeT3 As String

        ' Rewinds to the shared header row so Part 3 fills the rows beside Part 2 instead of below
        ' it.
        xRow = xRowPart3Start
        If dtPart3Subjects.Rows.Count > 0 Then
            For i As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ''
                If chkShowTools.Checked = True Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        ' Part 3 tools are matched by TrialId only, not by SubjectId. Again only
                        ' the first match's flag decides.
                        dRowsPart3Tool = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId"))
                        If dRowsPart3Tool.Length > 0 Then
                            If dRowsPart3Tool(0)("ShowToolInReportCard") = "Y" Then
                                showToolPart3 = True
                            Else
                                showToolPart3 = False
                            End If
                        Else
                            showToolPart3 = False
                        End If
                    Else
                        showToolPart3 = False
                    End If
                Else
                    showToolPart3 = False
                End If

                ' Without tools, a subject is a single row: its name across J to startOverall,
                ' then each shown term's OverAllGrade. A missing row or DBNull grade leaves the
                ' cell blank.
                If showToolPart3 = False Then
                    dRowsPart3TrialTotTerm1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    dRowsPart3TrialTotTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    dRowsPart3TrialTotTerm3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                    xRow = xRow + 1

                    ' The name span depends on the layout. For example, termCount 3 gives J to M,
                    ' while termCount 2 with newTabulation gives J to O.
                    setCellValues(shXl, "J" & xRow, startOverall & xRow, True, False, 10, 0, dtPart3Subjects.Rows(i)("SubjectName"), False, rgbColor, False)

                    'Term1 value of the Scholastic field of part -3
                    If shoTrm1 = True Then
                        If dRowsPart3TrialTotTerm1.Length > 0 Then
                            If IsDBNull(dRowsPart3TrialTotTerm1(0)("OverAllGrade")) Then
                                setCellValues(shXl, startGradeT1 & xRow, endGradeT1 & xRow, True, True, 10, 0, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, startGradeT1 & xRow, endGradeT1 & xRow, True, True, 10, 1, dRowsPart3TrialTotTerm1(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, startGradeT1 & xRow, endGradeT1 & xRow, True, True, 10, 0, "", False, rgbColor, False)
                        End If
                    End If
                    'Term2 value of the Scholastic field of part -3
                    If shoTrm2 = True Then
                        If dRowsPart3TrialTotTerm2.Length > 0 Then
                            If IsDBNull(dRowsPart3TrialTotTerm2(0)("OverAllGrade")) Then
                                setCellValues(shXl, startGradeT2 & xRow, endGradeT2 & xRow, True, True, 10, 0, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, startGradeT2 & xRow, endGradeT2 & xRow, True, True, 10, 1, dRowsPart3TrialTotTerm2(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, startGradeT2 & xRow, endGradeT2 & xRow, True, True, 10, 0, "", False, rgbColor, False)
                        End If
                    End If
                    'Term3 value of the Scholastic field of part -3
                    If shoTrm3 = True Then
                        If dRowsPart3TrialTotTerm3.Length > 0 Then
                            If IsDBNull(dRowsPart3TrialTotTerm3(0)("OverAllGrade")) Then
                                setCellValues(shXl, startGradeT3 & xRow, endGradeT3 & xRow, True, True, 10, 0, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, startGradeT3 & xRow, endGradeT3 & xRow, True, True, 10, 1, dRowsPart3TrialTotTerm3(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, startGradeT3 & xRow, endGradeT3 & xRow, True, True, 10, 0, "", False, rgbColor, False)
                        End If
                    End If
                Else
                    ' With tools listed, the subject has no row of its own. It becomes its tool
                    ' rows followed by one "Overall Discipline" row, and the per-term overall
                    ' grades start empty.
                    tOverallGradeT1 = ""
                    tOverallGradeT2 = ""
                    tOverallGradeT3 = ""

                    ' These selects count a term's tool marks across all students and tools. If a
                    ' term has none at all, the subject's trial-total OverAllGrade serves as that
                    ' term's overall grade.
                    Dim toolMarkT1 As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                    Dim toolMarkT2 As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                    Dim toolMarkT3 As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                    ' The fallback grade is kept only when a trial-total row exists and its
                    ' OverAllGrade is not DBNull. Otherwise the term's overall value stays empty.
                    If toolMarkT1.Length = 0 Then
                        dRowsPart3TrialTotTerm1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        If dRowsPart3TrialTotTerm1.Length > 0 AndAlso Not IsDBNull(dRowsPart3TrialTotTerm1(0)("OverAllGrade")) Then
                            tOverallGradeT1 = dRowsPart3TrialTotTerm1(0)("OverAllGrade")
                        End If
                    End If

                    If toolMarkT2.Length = 0 Then
                        dRowsPart3TrialTotTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        If dRowsPart3TrialTotTerm2.Length > 0 AndAlso Not IsDBNull(dRowsPart3TrialTotTerm2(0)("OverAllGrade")) Then
                            tOverallGradeT2 = dRowsPart3TrialTotTerm2(0)("OverAllGrade")
                        End If
                    End If

                    If toolMarkT3.Length = 0 Then
                        dRowsPart3TrialTotTerm3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        If dRowsPart3TrialTotTerm3.Length > 0 AndAlso Not IsDBNull(dRowsPart3TrialTotTerm3(0)("OverAllGrade")) Then
                            tOverallGradeT3 = dRowsPart3TrialTotTerm3(0)("OverAllGrade")
                        End If
                    End If

                    'Tool part of the Part-3 Term1 OverAllGrade
                    For j As Integer = 0 To dRowsPart3Tool.Length - 1
                        ' Tool marks are matched by ToolId, student and term, without a SubjectId
                        ' condition.
                        dRowsPart3ToolMarksTerm1 = dtPart3ToolMarks.Select("ToolId=" & dRowsPart3Tool(j)("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        dRowsPart3ToolMarksTerm2 = dtPart3ToolMarks.Select("ToolId=" & dRowsPart3Tool(j)("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        dRowsPart3ToolMarksTerm3 = dtPart3ToolMarks.Select("ToolId=" & dRowsPart3Tool(j)("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                        ' Each tool takes the next row. Its indented name spans J to startOverall
                        ' and its grades go in the term grade columns.
                        xRow = xRow + 1

                        Dim toolLength As Integer = CStr(dRowsPart3Tool(j)("ToolName")).Length

                        'Tool's Term-1 value of the Scholastic field of part -3
                        setCellValues(shXl, "J" & xRow, startOverall & xRow, True, False, 10, 0, "   " & dRowsPart3Tool(j)("ToolName"), False, rgbColor, False)

                        If shoTrm1 = True Then
                            If dRowsPart3ToolMarksTerm1.Length > 0 Then
                                If IsDBNull(dRowsPart3ToolMarksTerm1(0)("ToolGrade")) Then
                                    setCellValues(shXl, startGradeT1 & xRow, endGradeT1 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startGradeT1 & xRow, endGradeT1 & xRow, True, False, 10, 1, dRowsPart3ToolMarksTerm1(0)("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Each tool that has a term-1 mark overwrites tOverallGradeT1 with
                                ' that row's OverAllGrade. The last such tool therefore wins and
                                ' replaces any fallback: with tools A and B both marked, B's value
                                ' is shown.
                                tOverallGradeT1 = dRowsPart3ToolMarksTerm1(0)("OverAllGrade")
                            Else
                                setCellValues(shXl, startGradeT1 & xRow, endGradeT1 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                            End If
                        End If

                        'Tool's Term-2 value of the Scholastic field of part -3
                        If shoTrm2 = True Then
                            If dRowsPart3ToolMarksTerm2.Length > 0 Then
                                If IsDBNull(dRowsPart3ToolMarksTerm2(0)("ToolGrade")) Then
                                    setCellValues(shXl, startGradeT2 & xRow, endGradeT2 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startGradeT2 & xRow, endGradeT2 & xRow, True, False, 10, 1, dRowsPart3ToolMarksTerm2(0)("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Term 2 follows the same last-tool-wins rule as term 1.
                                tOverallGradeT2 = dRowsPart3ToolMarksTerm2(0)("OverAllGrade")
                            Else
                                setCellValues(shXl, startGradeT2 & xRow, endGradeT2 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                            End If
                        End If
                        'Tool's Term-3 value of the Scholastic field of part -3
                        If shoTrm3 = True Then
                            If dRowsPart3ToolMarksTerm3.Length > 0 Then
                                If IsDBNull(dRowsPart3ToolMarksTerm3(0)("ToolGrade")) Then
                                    setCellValues(shXl, startGradeT3 & xRow, endGradeT3 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startGradeT3 & xRow, endGradeT3 & xRow, True, False, 10, 1, dRowsPart3ToolMarksTerm3(0)("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Term 3 follows the same last-tool-wins rule.
                                tOverallGradeT3 = dRowsPart3ToolMarksTerm3(0)("OverAllGrade")
                            Else
                                setCellValues(shXl, startGradeT3 & xRow, endGradeT3 & xRow, True, False, 10, 1, "", False, rgbColor, False)
                            End If
                        End If
                    Next
                    ' The "Overall Discipline" row closes the subject's tool list and holds the
                    ' per-term values gathered above. A term with neither a tool mark nor a
                    ' fallback shows blank.
                    xRow = xRow + 1
                    setCellValues(shXl, "J" & xRow, startOverall & xRow, True, True, 10, 0, "Overall Discipline", False, rgbColor, False)

                    If shoTrm1 = True Then
                        setCellValues(shXl, startGradeT1 & xRow, endGradeT1 & xRow, True, True, 10, 1, tOverallGradeT1, False, rgbColor, False)
                    End If

                    If shoTrm2 = True Then
                        setCellValues(shXl, startGradeT2 & xRow, endGradeT2 & xRow, True, True, 10, 1, tOverallGradeT2, False, rgbColor, False)
                    End If

                    If shoTrm3 = True Then
                        setCellValues(shXl, startGradeT3 & xRow, endGradeT3 & xRow, True, True, 10, 1, tOverallGradeT3, False, rgbColor, False)
                    End If
                End If
            Next
            ' Records where Part 3 ended. This is only set when Part 3 has subjects.
            xRowPart3 = xRow
        End If


        ' The block ends at the deeper of the two parts. For example, Part 2 ending at row 30 and
        ' Part 3 at row 27 gives xRow 30.
        If xRowPart2 > xRowPart3 Then
            xRow = xRowPart2
        Else
            xRow = xRowPart3
        End If

        'Fix the Column for Fill Color of Part2 and Part3
        For i As Integer = xRowPart3Start + 1 To xRow
            ' Every row from just below the header to the block end is striped by the parity of
            ' its sheet row number, even rows pale lavender and odd rows white, but only when fill
            ' is on. This applies across C to strInnerBorder and overrides the per-cell fills
            ' written above.
            If i Mod 2 = 0 Then ''To get the EVEN Rows
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(231, 227, 241) ''Pale lavender color
                End If
            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(255, 255, 255) ''White color
                End If
            End If
        Next

        'remarks for the Result Card 
        If showRemarks Then

            ' The Remarks section uses a 1-point spacer, then a header row with an orange marker
            ' in column C and the title across D to strInnerBorder.
            xRow = xRow + 1
            shXl.Rows(xRow).RowHeight = 1
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10) ''Orange color
            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, 0, "Remarks", False, rgbColor, False)

            ' The next row is the single content row that holds the remarks text.
            xRow = xRow + 1

            If chkShowFillColor.Checked = False Then
                rgbColor = "" ''White color
            Else
                rgbColor = "231,227,249" ''Pale lavender color
            End If
            ' The height is read in centimetres and converted to points by Excel, and blank text
            ' gives 2 cm. CDbl throws on text that is not numeric.
            If txtRemarksHeight.Text <> "" Then
                shXl.Range("C" & xRow, strInnerBorder & xRow).RowHeight = appXL.CentimetersToPoints(CDbl(txtRemarksHeight.Text))
            Else
                shXl.Range("C" & xRow, strInnerBorder & xRow).RowHeight = appXL.CentimetersToPoints(2)
            End If

            ' If chkRemarks is off, the content row is still written blank, so it keeps its height
            ' and fill.
            If chkRemarks.Checked = True Then
                If rdbFromRemarksEntry.Checked = True Then
                    If dtRemarks.Rows.Count > 0 Then
                        ' termRemarks is a form-level string that this method does not set. It is
                        ' written only when dtRemarks has rows.
                        setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, termRemarks, True, rgbColor, False)
                    Else
                        setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, "", True, rgbColor, False)
                    End If
                Else
                    ' The ElseIf conditions are tried in order and the first match decides.
                    ' Without the overall total, one entry is built per term id in
                    ' cboTermRemark.Tag, in Tag order. With the overall total, a single remark
                    ' comes from the grade returned by getGrade(overallTermTotalPer).
                    If dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = False Then
                        termGrade_Remarks = ""
                        Dim arGrd() As String = Split(cboTermRemark.Tag, ",")
                        Dim dr() As DataRow
                        ' Each matching term id looks up its grand grade name (passed through
                        ' strSQL) in dtRemarksFromGrade. Only a non-null, non-empty GradeRemarks
                        ' adds text, so a term with no remark simply contributes nothing.
                        For i As Integer = 0 To arGrd.Length - 1
                            If arGrd(i) = gcnstTerm1Id Then

                                dr = dtRemarksFromGrade.Select("GradeName=" & strSQL(t1terminalGrandGradeName))
                                If dr.Length > 0 Then
                                    If Not IsDBNull(dr(0)("GradeRemarks")) Then
                                        If Not String.IsNullOrEmpty(dr(0)("GradeRemarks").ToString) Then
                                            ' Entries are appended as "TERM n :- grade : remarks"
                                            ' plus four spaces. For example, Tag listing terms 1
                                            ' then 2 yields the term 1 entry followed directly by
                                            ' the term 2 entry in one string.
                                            termGrade_Remarks += "TERM 1 :- " & dr(0)("GradeName") & " : " & dr(0)("GradeRemarks") & "    "
                                        End If
                                    End If
                                End If
                            ElseIf arGrd(i) = gcnstTerm2Id Then

                                dr = dtRemarksFromGrade.Select("GradeName=" & strSQL(t2terminalGrandGradeName))
                                If dr.Length > 0 Then
                                    If Not IsDBNull(dr(0)("GradeRemarks")) Then
                                        If Not String.IsNullOrEmpty(dr(0)("GradeRemarks").ToString) Then
                                            termGrade_Remarks += "TERM 2 :- " & dr(0)("GradeName") & " : " & dr(0)("GradeRemarks") & "    "
                                        End If
                                    End If
                                End If
                            ElseIf arGrd(i) = gcnstTerm3Id Then
                                dr = dtRemarksFromGrade.Select("GradeName=" & strSQL(t3terminalGrandGradeName))
                                If dr.Length > 0 Then
                                    If Not IsDBNull(dr(0)("GradeRemarks")) Then
                                        If Not String.IsNullOrEmpty(dr(0)("GradeRemarks").ToString) Then
                                            termGrade_Remarks += "TERM 3 :- " & dr(0)("GradeName") & " : " & dr(0)("GradeRemarks") & "    "
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The combined text goes into a single cell range spanning C to
                        ' strInnerBorder, which may be an empty string if no term added anything.
                        setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, termGrade_Remarks, True, rgbColor, False)
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkAvoidGrade.Checked = True Then

                        termGrade_Remarks = ""
                        Dim dr() As DataRow

                        ' Only the first grade row is read, and its GradeRemarks is written
                        ' without any term prefix. A DBNull remark leaves the cell blank.
                        dr = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                        If Not IsDBNull(dr(0)("GradeRemarks")) Then
                            termGrade_Remarks = dr(0)("GradeRemarks")
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, termGrade_Remarks, True, rgbColor, False)
                        Else
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, "", True, rgbColor, False)
                        End If
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkShowOnlyGrade.Checked = False Then

                        termGrade_Remarks = ""
                        Dim dr() As DataRow

                        dr = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                        If Not IsDBNull(dr(0)("GradeRemarks")) Then
                            termGrade_Remarks = dr(0)("GradeRemarks")
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, termGrade_Remarks, True, rgbColor, False)
                        Else
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, "", True, rgbColor, False)
                        End If
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkShowOnlyGrade.Checked = True And chkAvoidGrade.Checked = False Then

                        termGrade_Remarks = ""
                        Dim dr() As DataRow

                        ' This branch and the two before it write the same remark. Together they
                        ' cover every case with the overall total shown: avoid-grade on goes to
                        ' the first of them, and with avoid-grade off the other two split on
                        ' only-grade.
                        dr = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                        If Not IsDBNull(dr(0)("GradeRemarks")) Then
                            termGrade_Remarks = dr(0)("GradeRemarks")
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, termGrade_Remarks, True, rgbColor, False)
                        Else
                            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, "", True, rgbColor, False)
                        End If
                    Else
                        ' Reached when dtRemarksFromGrade is empty, or when no checkbox
                        ' combination above matched, so the row is written blank.
                        setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, "", True, rgbColor, False)
                    End If
                End If
            Else
                setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, "", True, rgbColor, False)
            End If

        End If

        'Promotional remarks for the Result Card
        If chkPromotionalRemarks.Checked = True Then
            ' flagResult is set before the promotional remarks are fetched. This section repeats
            ' the Remarks layout: a spacer, a header row, then one content row holding the text
            ' from getPromotionalRemarks(admNo).
            flagResult = True
            Dim resultRemarks As String

            resultRemarks = getPromotionalRemarks(admNo)

            xRow = xRow + 1
            shXl.Rows(xRow).RowHeight = 2.25
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10) ''Orange color
            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, 0, "Result", False, rgbColor, False)

            xRow = xRow + 1

            If chkShowFillColor.Checked = False Then
                rgbColor = "" ''White color
            Else
                rgbColor = "231,227,249" ''Pale lavender color
            End If

            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, 0, resultRemarks, True, rgbColor, False)
        End If
        ' The grade-description footer is always written. It starts with a 1-point spacer and a
        ' header row, with column C orange and column H (column 8) lavender.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = 1
        xRow = xRow + 1
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10) ''Orange color
        rgbColor = "177, 160, 199"
        shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)

        'Grade value for Part 2 and Part 3.
        If chkShowMarkOnly.Checked = True Then
            ' In mark-only mode a single co-scholastic title spans D to strInnerBorder. Otherwise
            ' the scholastic title takes D to G and the co-scholastic title starts at I.
            setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, 0, "Co-Scholastic Grade Description", False, rgbColor, False)
        Else
            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, 0, "Scholastic Grade Description", False, rgbColor, False)
            setCellValues(shXl, "I" & xRow, strInnerBorder & xRow, True, True, 11, 0, "Co-Scholastic Grade Description", False, rgbColor, False)
        End If

        xRow = xRow + 1
        If chkShowFillColor.Checked = False Then
            rgbColor = "" ''White color
        Else
            rgbColor = "231,227,249" ''Pale lavender color
        End If
        ' vGrdRows holds the first description row as a string. The descriptions occupy three rows
        ' (xRow to xRow+2), and the value is converted back with CDbl or CInt for row-height and
        ' line calls.
        Dim vGrdRows As String = xRow
        ''Grade value for Part 2 and Part 3.
        If chkShowMarkOnly.Checked = True Then
            If chkCoSchoRemarks.Checked = False Then
                setCellValues(shXl, "C" & xRow, strInnerBorder & xRow + 2, True, False, 10, 0, gradeValue_Co_Scholastic, True, rgbColor, False)
            Else
                ' This sets the height of the middle description row. Remarks of exactly 35
                ' characters give 35 points. Longer remarks, or values longer than 35 when remarks
                ' are shorter, run a loop over half the length, and each pass overwrites the
                ' height, so the final height is 15 + 0.5 × last i. For example, 51 characters
                ' give NoOfDivision 25.5, a last i of 25, and 27.5 points.
                If gradeRemarks_Co_Scholastic.Length = 35 Then
                    shXl.Rows(CDbl(vGrdRows) + 1).RowHeight = "35"
                ElseIf gradeRemarks_Co_Scholastic.Length > 35 Then
                    Dim NoOfDivision As Double = gradeRemarks_Co_Scholastic.Length / 2
                    For i As Double = 1 To NoOfDivision
                        shXl.Rows(CDbl(vGrdRows) + 1).RowHeight = 15 + (i * 0.5)
                    Next
                ElseIf gradeValue_Co_Scholastic.Length > 35 Then
                    Dim NoOfDivision As Double = gradeValue_Co_Scholastic.Length / 2
                    For i As Double = 1 To NoOfDivision
                        shXl.Rows(CDbl(vGrdRows) + 1).RowHeight = 15 + (i * 0.5)
                    Next
                End If

                ' The values and remarks are joined by a newline in one range covering all three
                ' description rows.
                setCellValues(shXl, "C" & xRow, strInnerBorder & xRow + 2, True, False, 10, 0, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor, False)

            End If
        Else
            setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, 0, gradeValue_Scholastic, True, rgbColor, False)
            shXl.Range("C" & xRow, "H" & xRow + 2).WrapText = True

            If chkCoSchoRemarks.Checked = False Then
                setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, 0, gradeValue_Co_Scholastic, True, rgbColor, False)
            Else
                ' The same middle-row height rules as in mark-only mode apply before the
                ' co-scholastic text is written.
                If gradeRemarks_Co_Scholastic.Length = 35 Then
                    shXl.Rows(CDbl(vGrdRows) + 1).RowHeight = "35"
                ElseIf gradeRemarks_Co_Scholastic.Length > 35 Then
                    Dim NoOfDivision As Double = gradeRemarks_Co_Scholastic.Length / 2
                    For i As Double = 1 To NoOfDivision
                        shXl.Rows(CDbl(vGrdRows) + 1).RowHeight = 15 + (i * 0.5)
                    Next
                ElseIf gradeValue_Co_Scholastic.Length > 35 Then
                    Dim NoOfDivision As Double = gradeValue_Co_Scholastic.Length / 2
                    For i As Double = 1 To NoOfDivision
                        shXl.Rows(CDbl(vGrdRows) + 1).RowHeight = 15 + (i * 0.5)
                    Next
                End If
                setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, 0, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor, False)
            End If
        End If
        ' Moves xRow to the last of the three description rows, which is the row returned to the
        ' caller.
        xRow = xRow + 2
        rgbColor = "166,166,166"
        If chkShowMarkOnly.Checked = False Then
            If newTabulation Then
                ' Lines are drawn only in the two-description footer, over the three description
                ' rows. The two newTabulation branches differ only in the fifth argument, 17
                ' versus 16.
                xlDrawLines(shXl, CInt(vGrdRows), vGrdRows + 2, 9, 17, 1, False, False, False, True, False, False, False, 2, rgbColor)
            Else
                xlDrawLines(shXl, CInt(vGrdRows), vGrdRows + 2, 9, 16, 1, False, False, False, True, False, False, False, 2, rgbColor)
            End If
        End If
        ' The caller continues writing from the row after this one.
        Return xRow
    End Function


End Class
