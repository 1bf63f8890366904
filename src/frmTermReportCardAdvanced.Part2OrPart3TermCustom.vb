' Writes the Part 2 (Co-Scholastic) and Part 3 (Discipline) sections of one student's term report
' card onto an Excel worksheet, plus a grade-description block and, optionally, a performance
' chart. Columns are chosen from the tools setting and how many terms are shown. Rows are then
' filled from form-level DataTables filtered by trial, subject, tool, admission number and term
' id. Writing moves down through a row cursor that is passed in and returned, so the caller
' continues below the last row written. Form-level state is shared with other methods: termEndCol,
' rgbColor, part2endingRow, xChartRow and imgNo are all read or updated here.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ApplicationServices


Partial Public Class frmTermReportCardAdvanced
    Inherits Form

    ''' <summary>
    ''' Starts on the row after xRow and returns the final row reached. Part 2 writes a header, then
    ''' a subject row per dtPart2Subjects entry with optional tool rows under it. Part 3 works the
    ''' same way from dtPart3Subjects. After both, alternate rows get banded fills and a
    ''' grade-description block is placed below (tools on) or to the right (tools off). shXL2 only
    ''' receives chart data.
    ''' </summary>
    Private Function part2OrPart3TermCustom(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, ByVal strInnerBorder As String, ByVal shXL2 As Excel.Worksheet, ByVal termCount As Integer) As Integer
        Dim drToolsPart2() As DataRow
        Dim drTrialsPart2() As DataRow
        ' Recomputed for every Part 2 subject; when it is True, the tool rows come from
        ' drToolsPart2 as selected for that same subject.
        Dim showTools As Boolean = False
        Dim drToolSub() As DataRow
        Dim part1endingRow As Integer

        Dim showTerm1 As Boolean = False
        Dim showTerm2 As Boolean = False
        Dim showTerm3 As Boolean = False
        ' The combo's Tag holds a comma-separated list of term ids; each gcnstTermNId found in it
        ' turns on that term's column, so any combination of the three terms can be shown.
        Dim arrSplit() As String = Split(Me.cbocoScholasticTerm.Tag, ",")
        Dim subjectRowCount As Integer
        Dim part2ToolRowStart As Integer
        If arrSplit.Contains(gcnstTerm1Id) Then showTerm1 = True
        If arrSplit.Contains(gcnstTerm2Id) Then showTerm2 = True
        If arrSplit.Contains(gcnstTerm3Id) Then showTerm3 = True
        Dim subjectEndCol As String
        Dim startTerm1subCol As String
        Dim endTerm1subCol As String

        Dim startTerm2subCol As String
        Dim endTerm2subCol As String

        Dim startTerm3subCol As String
        Dim endTerm3subCol As String
        Dim termEndCol1 As Integer
        Dim termEndCol2 As Integer
        Dim termEndCol3 As Integer
        ' Chooses where the subject name ends and which single column holds each shown term. In
        ' the two-term layouts only the pair whose flags are both set gets columns: without tools,
        ' Terms 1 and 3 go to H and I (termEndCol 8 and 9), and with tools to G and H (7 and 8).
        ' Any other termCount uses E for the subject end and F, G, H for Terms 1 to 3 in both
        ' settings.
        If Not chkShowTools.Checked Then
            If termCount = 2 Then
                subjectEndCol = "G"

                If showTerm1 And showTerm2 Then
                    startTerm1subCol = "H"
                    endTerm1subCol = "H"
                    startTerm2subCol = "I"
                    endTerm2subCol = "I"
                    termEndCol1 = 8
                    termEndCol2 = 9
                End If
                If showTerm2 And showTerm3 Then
                    startTerm2subCol = "H"
                    endTerm2subCol = "H"
                    startTerm3subCol = "I"
                    endTerm3subCol = "I"
                    termEndCol2 = 8
                    termEndCol3 = 9
                End If
                If showTerm1 And showTerm3 Then
                    startTerm1subCol = "H"
                    endTerm1subCol = "H"
                    startTerm3subCol = "I"
                    endTerm3subCol = "I"
                    termEndCol1 = 8
                    termEndCol3 = 9
                End If

            Else
                subjectEndCol = "E"
                startTerm1subCol = "F"

                endTerm1subCol = "F"

                startTerm2subCol = "G"
                endTerm2subCol = "G"

                startTerm3subCol = "H"
                endTerm3subCol = "H"
                termEndCol1 = 6
                termEndCol2 = 7
                termEndCol3 = 8
            End If
        Else
            If termCount = 2 Then
                subjectEndCol = "F"

                If showTerm1 And showTerm2 Then
                    startTerm1subCol = "G"
                    endTerm1subCol = "G"

                    startTerm2subCol = "H"
                    endTerm2subCol = "H"
                    termEndCol1 = 7
                    termEndCol2 = 8
                End If

                If showTerm1 And showTerm3 Then
                    startTerm1subCol = "G"
                    endTerm1subCol = "G"

                    startTerm3subCol = "H"
                    endTerm3subCol = "H"
                    termEndCol1 = 7
                    termEndCol3 = 8
                End If

                If showTerm2 And showTerm3 Then
                    startTerm2subCol = "G"

                    endTerm2subCol = "G"
                    startTerm3subCol = "H"

                    endTerm3subCol = "H"
                    termEndCol2 = 7
                    termEndCol3 = 8
                End If

            Else
                subjectEndCol = "E"
                startTerm1subCol = "F"


                endTerm1subCol = "F"

                startTerm2subCol = "G"
                endTerm2subCol = "G"

                startTerm3subCol = "H"
                endTerm3subCol = "H"
                termEndCol1 = 6
                termEndCol2 = 7
                termEndCol3 = 8
            End If
        End If
        ' xRow arrives pointing at the last row already used, so the first new row is the one
        ' below it; when Part 2 is empty this row stays unwritten and Part 3 starts on it.
        xRow = xRow + 1
        If dtPart2Subjects.Rows.Count > 0 Then
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, subjectEndCol & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor, False)
            ' Remembers the Part 2 header row; the performance graph heading is later placed on
            ' this row and the chart starts just below it.
            part2ToolRowStart = xRow
            shXl.Rows(xRow).RowHeight = "15.75"

            ' The purple band runs from D to strInnerBorder, so it also covers the filler cells
            ' written after the term headers.
            shXl.Range("D" & xRow, strInnerBorder & xRow).Interior.Color = RGB(177, 160, 199)
            If showTerm1 Then
                setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, True, 10, True, "Term1", False, rgbColor, False)
                ' Each shown term overwrites termEndCol, so it ends as the column number of the
                ' rightmost shown term, e.g. 9 for Terms 1 and 3 in the two-term layout without
                ' tools. Part 3 and the grade-description block read this form-level value later.
                termEndCol = termEndCol1
            End If
            If showTerm2 Then
                setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, True, "Term2", False, rgbColor, False)

                termEndCol = termEndCol2
            End If

            If showTerm3 Then
                setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, True, "Term3", False, rgbColor, False)
                termEndCol = termEndCol3
            End If
            ' Fills the header from the column after the last term through strInnerBorder with an
            ' empty styled cell, e.g. from J when termEndCol is 9.
            setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & xRow, strInnerBorder & xRow, True, True, 10, True, "", False, rgbColor, False)

        End If
        ' Header row of Part 2 (or the unused row prepared above when Part 2 is empty); subject
        ' banding starts one row below it, and the side grade description is anchored here when
        ' tools are off.
        part1endingRow = xRow
        If dtPart2Subjects.Rows.Count > 0 Then
            For sCount As Integer = 0 To dtPart2Subjects.Rows.Count - 1

                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"

                End If
                ' Tool rows appear only when the Tools option is on, tool definitions exist, and
                ' the first tool row for this trial and subject has ShowToolInReportCard set to
                ' "Y". That one flag decides for all of the subject's tools.
                If chkShowTools.Checked Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        drToolsPart2 = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(sCount).Item("TrialId") & "And SubjectId=" & dtPart2Subjects.Rows(sCount).Item("SubjectId"))
                        If drToolsPart2.Length > 0 Then
                            If drToolsPart2(0).Item("ShowToolInReportCard") = "Y" Then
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

                ' Marks for all three terms are fetched whatever terms are shown; only the first
                ' matching row of each result is used.
                drTrialsPart2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                Dim drTrialsPart2Term2() As DataRow = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                Dim drTrialsPart2Term3() As DataRow = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                xRow = xRow + 1
                Dim subnameLen As Integer = CStr(dtPart2Subjects.Rows(sCount).Item("SubjectName")).Length

                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"

                End If
                shXl.Rows(xRow).RowHeight = "14.25"
                ' The subject name spans C to subjectEndCol, one column left of where the header
                ' label starts.
                setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, False, 10, False, dtPart2Subjects.Rows(sCount).Item("SubjectName"), False, rgbColor, False)
                If showTerm1 Then
                    If drTrialsPart2.Length > 0 Then
                        setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, True, 10, True, drTrialsPart2(0).Item("OverAllGrade"), False, rgbColor, False)
                    End If
                End If
                If showTerm2 Then
                    If drTrialsPart2Term2.Length > 0 Then
                        ' A missing Term 2 mark row still writes an empty cell, so the styling
                        ' covers the whole row.
                        setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, True, drTrialsPart2Term2(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If
                If showTerm3 Then
                    If drTrialsPart2Term3.Length > 0 Then
                        setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, True, drTrialsPart2Term3(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If

                ' Each tool is given its own row under the subject, with the name indented by
                ' three spaces and one grade per shown term.
                If showTools Then


                    For iCount As Integer = 0 To drToolsPart2.Length - 1
                        ' Tool grades are matched on tool, student, subject and term, so the same
                        ' tool can carry different grades under different subjects.
                        drToolSub = dtPart2ToolMarks.Select("ToolId=" & drToolsPart2(iCount).Item("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(sCount).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                        Dim drToolSubTeam2() As DataRow = dtPart2ToolMarks.Select("ToolId=" & drToolsPart2(iCount).Item("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(sCount).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)
                        Dim drToolSubTeam3() As DataRow = dtPart2ToolMarks.Select("ToolId=" & drToolsPart2(iCount).Item("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(sCount).Item("SubjectId") & " And TermId=" & gcnstTerm3Id)

                        xRow = xRow + 1
                        If Not chkShowFillColor.Checked Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"

                        End If
                        Dim tollNameLen As Integer = CStr(drToolsPart2(iCount).Item("ToolName")).Length
                        shXl.Rows(xRow).RowHeight = "14.25"

                        shXl.Range("C" & xRow, subjectEndCol & xRow).Cells.WrapText = False
                        setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, False, 10, False, "   " & drToolsPart2(iCount).Item("ToolName"), False, rgbColor, False)

                        If showTerm1 Then
                            If drToolSub.Length > 0 Then
                                ' A grade stored as DBNull and a missing mark row both produce an
                                ' empty cell.
                                If IsDBNull(drToolSub(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, False, 10, True, drToolSub(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                            Else
                                setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        If showTerm2 Then
                            If drToolSubTeam2.Length > 0 Then
                                If IsDBNull(drToolSubTeam2(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, False, 10, True, drToolSubTeam2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                            Else
                                setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        If showTerm3 Then
                            If drToolSubTeam3.Length > 0 Then
                                If IsDBNull(drToolSubTeam3(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, False, 10, True, drToolSubTeam3(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                            Else
                                setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' part2LastRow ends the Part 2 banding range; the form-level part2endingRow is set to the
        ' row after it and is not read again in this function.
        Dim part2LastRow As Integer = xRow
        part2endingRow = xRow + 1


        Dim showDisFormT2 As Boolean = False
        Dim part3ToolRowStart As Integer

        ' Only when Part 2 wrote rows does the cursor move; otherwise Part 3's header reuses the
        ' unused row left after the first increment.
        If dtPart2Subjects.Rows.Count > 0 Then
            xRow = xRow + 1
        End If

        Dim dtSubNameLen As Integer
        Dim drTempTools() As DataRow
        Dim drSubMarksDisT1 As DataRow()
        Dim drSubMarksDisT2 As DataRow()
        Dim drSubMarksDisT3 As DataRow()
        If dtPart3Subjects.Rows.Count > 0 Then
            ' The purple fill is fixed to D through G here, whereas the Part 2 header fills
            ' through strInnerBorder.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            shXl.Range("D" & xRow, "G" & xRow).Interior.Color = RGB(177, 160, 199)
            rgbColor = "177, 160, 199"


            ' Both branches of this tools check write the same cells. When Part 2 exists, its
            ' header already shows the term names, so the Part 3 label spans D to the last term
            ' column taken from termEndCol. Only when Part 2 is empty is the label cut at
            ' subjectEndCol and the term headers written here, which also sets termEndCol.
            If chkShowTools.Checked Then
                If dtPart2Subjects.Rows.Count = 0 Then
                    setCellValues(shXl, "D" & xRow, subjectEndCol & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                Else
                    setCellValues(shXl, "D" & xRow, getExcelColumnChar(termEndCol) & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                End If


                If dtPart2Subjects.Rows.Count = 0 Then
                    If showTerm1 Then
                        setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, True, 10, True, "Term1", False, rgbColor, False)
                        termEndCol = termEndCol1
                    End If
                    If showTerm2 Then
                        setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, True, "Term2", False, rgbColor, False)

                        termEndCol = termEndCol2
                    End If

                    If showTerm3 Then
                        setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, True, "Term3", False, rgbColor, False)
                        termEndCol = termEndCol3
                    End If
                End If
            Else
                If dtPart2Subjects.Rows.Count = 0 Then
                    setCellValues(shXl, "D" & xRow, subjectEndCol & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                Else
                    setCellValues(shXl, "D" & xRow, getExcelColumnChar(termEndCol) & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                End If


                If dtPart2Subjects.Rows.Count = 0 Then
                    If showTerm1 Then
                        setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, True, 10, True, "Term1", False, rgbColor, False)
                        termEndCol = termEndCol1
                    End If
                    If showTerm2 Then
                        setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, True, "Term2", False, rgbColor, False)

                        termEndCol = termEndCol2
                    End If

                    If showTerm3 Then
                        setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, True, "Term3", False, rgbColor, False)
                        termEndCol = termEndCol3
                    End If
                End If
            End If


        End If


        ' With Part 3 present, the start is its header row; otherwise it is the row after xRow, so
        ' the banding loop below covers no Part 3 rows.
        If dtPart3Subjects.Rows.Count > 0 Then
            part3ToolRowStart = xRow
        Else
            part3ToolRowStart = xRow + 1
        End If


        If dtPart3Subjects.Rows.Count > 0 Then
            For sCount As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If

                ' The same first-row ShowToolInReportCard rule as Part 2 applies. Here tools are
                ' matched by TrialId only, not by subject.
                If chkShowTools.Checked Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        drTempTools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId"))
                        If drTempTools.Length > 0 Then
                            If drTempTools(0).Item("ShowToolInReportCard") = "Y" Then
                                showDisFormT2 = True
                            Else
                                showDisFormT2 = False
                            End If
                        Else
                            showDisFormT2 = False
                        End If
                    Else
                        showDisFormT2 = False
                    End If
                Else
                    showDisFormT2 = False
                End If

                ' Without tools, each discipline subject becomes one row: its name and the
                ' OverAllGrade for each shown term from dtPart3TrialMarks, left blank when the row
                ' is missing or DBNull.
                If showDisFormT2 = False Then
                    Dim drPart3OverAllTrialClass() As DataRow
                    Dim drPart3OverAllTrialClassTerm2() As DataRow
                    Dim drPart3OverAllTrialClassTerm3() As DataRow


                    drPart3OverAllTrialClass = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drPart3OverAllTrialClassTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    drPart3OverAllTrialClassTerm3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                    xRow = xRow + 1

                    setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, False, 10, False, dtPart3Subjects.Rows(sCount).Item("SubjectName"), False, rgbColor, False)


                    If showTerm1 Then
                        If drPart3OverAllTrialClass.Length > 0 Then
                            If IsDBNull(drPart3OverAllTrialClass(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, True, 10, True, drPart3OverAllTrialClass(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If

                        Else
                            setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If


                    If showTerm2 Then
                        If drPart3OverAllTrialClassTerm2.Length > 0 Then
                            If IsDBNull(drPart3OverAllTrialClassTerm2(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, True, drPart3OverAllTrialClassTerm2(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If
                    If showTerm3 Then
                        If drPart3OverAllTrialClassTerm3.Length > 0 Then
                            If IsDBNull(drPart3OverAllTrialClassTerm3(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, True, drPart3OverAllTrialClassTerm3(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If

                Else
                    ' With tools on, no subject-name row is written. Instead, one row is written
                    ' per tool, followed by an "Overall Discipline" row whose per-term values are
                    ' collected in these three strings, which stay empty when nothing is found.
                    Dim part3OverAllTerm1 As String = ""
                    Dim part3OverAllTerm2 As String = ""
                    Dim part3OverAllTerm3 As String = ""
                    Dim drTempT1() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                    Dim drTempT2() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                    Dim drTempT3() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                    ' The fallback to the trial-level OverAllGrade is used only when
                    ' dtPart3ToolMarks has no rows at all for that term, for any tool or student.
                    ' If even one tool mark exists for Term 1, this lookup is skipped and the Term
                    ' 1 overall comes from the tool loop below.
                    If drTempT1.Length = 0 Then
                        Dim drPart3OverAllTrialClass() As DataRow = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        If drPart3OverAllTrialClass.Length > 0 AndAlso Not IsDBNull(drPart3OverAllTrialClass(0).Item("OverAllGrade")) Then
                            part3OverAllTerm1 = drPart3OverAllTrialClass(0).Item("OverAllGrade")
                        End If
                    End If

                    If drTempT2.Length = 0 Then
                        Dim drPart3OverAllTrialClassTerm2() As DataRow = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        If drPart3OverAllTrialClassTerm2.Length > 0 AndAlso Not IsDBNull(drPart3OverAllTrialClassTerm2(0).Item("OverAllGrade")) Then
                            part3OverAllTerm2 = drPart3OverAllTrialClassTerm2(0).Item("OverAllGrade")
                        End If
                    End If

                    If drTempT3.Length = 0 Then
                        Dim drPart3OverAllTrialClassTerm3() As DataRow = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        If drPart3OverAllTrialClassTerm3.Length > 0 AndAlso Not IsDBNull(drPart3OverAllTrialClassTerm3(0).Item("OverAllGrade")) Then
                            part3OverAllTerm3 = drPart3OverAllTrialClassTerm3(0).Item("OverAllGrade")
                        End If
                    End If


                    ' drTempTools still holds this subject's tools here, because showDisFormT2 can
                    ' only be True after drTempTools was selected in the same iteration.
                    For iCount As Integer = 0 To drTempTools.Length - 1

                        ' Discipline tool marks are matched on tool, student and term only; unlike
                        ' Part 2 there is no SubjectId condition.
                        drSubMarksDisT1 = dtPart3ToolMarks.Select("ToolId=" & drTempTools(iCount).Item("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drSubMarksDisT2 = dtPart3ToolMarks.Select("ToolId=" & drTempTools(iCount).Item("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        drSubMarksDisT3 = dtPart3ToolMarks.Select("ToolId=" & drTempTools(iCount).Item("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        xRow = xRow + 1

                        dtSubNameLen = CStr(drTempTools(iCount).Item("ToolName")).Length

                        shXl.Range("C" & xRow, subjectEndCol & xRow).Cells.WrapText = False
                        setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, False, 10, False, "   " & drTempTools(iCount).Item("ToolName"), False, rgbColor, False)

                        If showTerm1 Then
                            If drSubMarksDisT1.Length > 0 Then
                                If IsDBNull(drSubMarksDisT1(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, False, 10, True, drSubMarksDisT1(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                                ' Every tool with a mark row overwrites the term's overall value
                                ' with that row's OverAllGrade. The last such tool in drTempTools
                                ' therefore sets what the Overall Discipline row shows, replacing
                                ' any trial-level fallback.
                                part3OverAllTerm1 = drSubMarksDisT1(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If
                        If showTerm2 Then
                            If drSubMarksDisT2.Length > 0 Then
                                If IsDBNull(drSubMarksDisT2(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, False, 10, True, drSubMarksDisT2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                                part3OverAllTerm2 = drSubMarksDisT2(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, False, 11, True, "", False, rgbColor, False)

                            End If
                        End If
                        If showTerm3 Then
                            If drSubMarksDisT3.Length > 0 Then
                                If IsDBNull(drSubMarksDisT3(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, False, 10, True, drSubMarksDisT3(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                                part3OverAllTerm3 = drSubMarksDisT3(0).Item("OverAllGrade")
                            Else

                                setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, False, 11, True, "", False, rgbColor, False)

                            End If
                        End If
                    Next
                    ' The Overall Discipline row goes directly under the last tool row and shows
                    ' the collected strings for each shown term.
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)

                    If showTerm1 Then

                        setCellValues(shXl, startTerm1subCol & xRow, endTerm1subCol & xRow, True, True, 10, True, part3OverAllTerm1, False, rgbColor, False)

                    End If
                    If showTerm2 Then
                        setCellValues(shXl, startTerm2subCol & xRow, endTerm2subCol & xRow, True, True, 10, True, part3OverAllTerm2, False, rgbColor, False)

                    End If
                    If showTerm3 Then
                        setCellValues(shXl, startTerm3subCol & xRow, endTerm3subCol & xRow, True, True, 10, True, part3OverAllTerm3, False, rgbColor, False)

                    End If
                End If

            Next
            ' Steps one row past the last Part 3 row. That row counts as part3endingRow, so it is
            ' included in the banding, and it is the row returned when tools are off.
            xRow = xRow + 1
        End If

        Dim part3endingRow As Integer
        part3endingRow = xRow

        ' Banding starts on the first row below the Part 2 header.
        subjectRowCount = part1endingRow + 1


        ' With fill colours on, even sheet rows get light purple and odd rows white across C to
        ' strInnerBorder; e.g. rows 21 to 25 give white, purple, white, purple, white. The loop
        ' runs either way, but only paints when the option is checked.
        For iCount As Integer = subjectRowCount To part2LastRow
            If iCount Mod 2 = 0 Then
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & iCount, strInnerBorder & iCount).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & iCount, strInnerBorder & iCount).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next
        ' Same banding for Part 3, starting one row below its header; the colour depends on the
        ' sheet row number, not on the position within the section.
        subjectRowCount = part3ToolRowStart + 1

        For iCount As Integer = subjectRowCount To part3endingRow
            If iCount Mod 2 = 0 Then
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & iCount, strInnerBorder & iCount).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & iCount, strInnerBorder & iCount).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next
        Dim gradeColChar As String
        ' gradeColChar is the right edge of the Co-Scholastic grade-description cells and of the
        ' graph heading: Q for the new tabulation layout, otherwise P.
        If newTabulation = True Then
            gradeColChar = "Q"
        Else
            gradeColChar = "P"
        End If
        If chkShowTools.Checked Then
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor, False)
            setCellValues(shXl, "I" & xRow, gradeColChar & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor, False)


            xRow = xRow + 1
            If Not chkShowFillColor.Checked Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            Dim startG As Integer
            startG = xRow
            ' The scholastic text covers rows startG to startG+2 with wrapping on, so long
            ' descriptions flow within that fixed block.
            setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
            shXl.Range("C" & xRow, "H" & xRow + 2).WrapText = True

            If Not chkShowFillColor.Checked Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            If Not chkCoSchoRemarks.Checked Then
                setCellValues(shXl, "I" & xRow, gradeColChar & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)

            Else
                ' With remarks shown, only the middle row of the block is resized. Remarks of
                ' exactly 35 characters give 35 points. For longer remarks the loop's last pass
                ' sets 15 + 0.5 × the largest whole number not above length/2; e.g. 41 characters:
                ' the loop runs 1 to 20 and gives 25. The value text's length is used only when
                ' the remarks are shorter than 35 characters.
                If gradeRemarks_Co_Scholastic.Length = 35 Then
                    shXl.Rows(startG + 1).RowHeight = "35"
                ElseIf gradeRemarks_Co_Scholastic.Length > 35 Then
                    For iCount As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                        shXl.Rows(startG + 1).RowHeight = 15 + iCount * 0.5
                    Next
                ElseIf gradeValue_Co_Scholastic.Length > 35 Then
                    For iCount As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                        shXl.Rows(startG + 1).RowHeight = 15 + iCount * 0.5
                    Next
                End If
                setCellValues(shXl, "I" & xRow, gradeColChar & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic & vbCrLf & gradeRemarks_Co_Scholastic, True, rgbColor, False)

            End If

            ' The cursor now rests on the last row of the three-row block, and that row is what
            ' the function returns on this path.
            xRow = xRow + 2
            rgbColor = "166,166,166"
            xlDrawLines(shXl, startG, startG + 2, 9, 16, 1, False, False, False, True, False, False, False, 2, rgbColor)
            ' The chart needs Co-Scholastic subjects, Tools and Graph all checked, so it is drawn
            ' only in the tools-on layout.
            If chkShowCo_Scholastic_Subjects.Checked And chkShowTools.Checked And Me.chkGraph.Checked Then
                shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                ' The heading is placed on the Part 2 header row at the right. part2ToolRowStart
                ' is then moved down one row so that the chart's top lines up with the first row
                ' under the heading.
                setCellValues(shXl, "I" & part2ToolRowStart, gradeColChar & part2ToolRowStart, True, True, 11, False, "Performance Graph", False, rgbColor, False)
                part2ToolRowStart += 1
                imgNo += 1
                Dim xClassAvg As Long
                ' xChartRow is a form-level cursor on shXL2, so each call appends its own data
                ' block below the previous one. xClassAvg keeps this block's header row, which
                ' gives the series names for columns B to D.
                xClassAvg = xChartRow
                shXL2.Cells(xChartRow, 2).Value = "Class Avg.%"
                shXL2.Cells(xChartRow, 3).Value = "Class Top %"
                shXL2.Cells(xChartRow, 4).Value = "Student %"
                For iCount As Integer = 0 To dtGraph.Rows.Count - 1
                    xChartRow += 1
                    shXL2.Cells(xChartRow, 1).Value = dtGraph.Rows(iCount).Item("SubjectName")
                    shXL2.Cells(xChartRow, 2).Value = dtGraph.Rows(iCount).Item("AvgPer")
                    shXL2.Cells(xChartRow, 3).Value = dtGraph.Rows(iCount).Item("MaxPer")
                    shXL2.Cells(xChartRow, 4).Value = dtGraph.Rows(iCount).Item("MarkInPer")
                Next
                ' Short data sets are padded with blank rows, which keeps the chart's category
                ' axis from collapsing. With 2 graph rows the loop runs from 1 to 4, adding 4
                ' blanks, so there are 6 data rows; with 5 or more rows no padding is added.
                If dtGraph.Rows.Count - 1 < 4 Then
                    For iCount As Integer = dtGraph.Rows.Count - 1 To 4
                        xChartRow += 1
                        shXL2.Cells(xChartRow, 1).Value = ""
                        shXL2.Cells(xChartRow, 2).Value = ""
                        shXL2.Cells(xChartRow, 3).Value = ""
                        shXL2.Cells(xChartRow, 4).Value = ""
                    Next
                End If
                Dim xClassEnd As Long
                xClassEnd = xChartRow
                ' Leaves xChartRow on the first free row after this block, ready for the next
                ' call.
                xChartRow += 1

                ' Left, width and height come from the text boxes in centimetres and are converted
                ' to points; Val gives 0 for text that isn't numeric. The top is taken from column
                ' C of the row under the heading, so the chart sits beside the Part 2 rows.
                Dim perChart As Excel.ChartObject = CType(shXl.ChartObjects, Excel.ChartObjects).Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), shXl.Cells(part2ToolRowStart, 3).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                Dim objChart As Excel.Chart = perChart.Chart
                Dim dataYRange As Excel.Range = shXL2.Range("A" & xClassAvg, "D" & xClassEnd)

                ' The range A:D from the header row down uses column A's subject names as
                ' categories and columns B, C and D as three series (class average, class top,
                ' student).
                objChart.SetSourceData(dataYRange)
                objChart.ChartType = Excel.XlChartType.xlColumnClustered
                Dim vertAxis As Excel.Axis = perChart.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                ' The value axis is fixed at 0 to 100 because all three series are percentages, so
                ' charts for different students stay comparable.
                vertAxis.MinimumScale = 0
                vertAxis.MaximumScale = 100
                ' In pattern mode all three series share one colour and differ only by hatch
                ' pattern.
                If rdbPattern.Checked Then
                    objChart.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                    objChart.SeriesCollection(1).Interior.Pattern = Excel.XlPattern.xlPatternLightUp
                    objChart.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                    objChart.SeriesCollection(2).Interior.Pattern = Excel.XlPattern.xlPatternLightVertical
                    objChart.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                    objChart.SeriesCollection(3).Interior.Pattern = Excel.XlPattern.xlPatternSemiGray75
                End If
            End If
        Else
            ' With tools off, the grade description sits to the right of the Part 2 and Part 3
            ' rows, from the column after termEndCol to strInnerBorder, starting at the Part 2
            ' header row.
            Dim part1EndingInner As Integer = part1endingRow
            rgbColor = "177,160,199"

            Dim newRowCount As Integer = 0
            Dim oldRowCount As Integer = 0
            Dim extraHeight As Integer = 0

            ' Counts the rows between the header and the row above xRow, which decides how many
            ' rows the scholastic text gets. E.g. header at 20 and xRow 26 gives 5, so newRowCount
            ' is 3 and extraHeight is 1. Zero or fewer rows leave newRowCount at 0, which takes
            ' the multi-row path.
            oldRowCount = xRow - 1 - part1EndingInner
            If oldRowCount = 1 Then
                newRowCount = 1
                extraHeight = 0
            ElseIf oldRowCount = 2 Then
                newRowCount = 2
                extraHeight = 0
            ElseIf oldRowCount > 2 Then
                newRowCount = 3
                extraHeight = 1
            End If
            ' The "Grade Description" title takes the header row's cells to the right of the last
            ' term column.
            setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & part1EndingInner, True, True, 10, True, "Grade Description", True, rgbColor, False)
            part1EndingInner = part1EndingInner + 1
            If Not chkShowMarkOnly.Checked Then
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' With two or more rows available, the scholastic text gets its own block: one row
                ' when extraHeight is 0, or two rows when it is 1. The co-scholastic text takes
                ' the remaining rows down to xRow - 1.
                If newRowCount <> 1 Then

                    If extraHeight = 0 Then

                        ' The height here is computed from the co-scholastic text's length even
                        ' though the test is on the scholastic length. rowHeight is an Integer, so
                        ' 18 + 0.5 × n is rounded; e.g. a 45-character text runs the loop to 22
                        ' and sets 29.
                        If gradeValue_Scholastic.Length > 92 Then
                            Dim rowHeight As Integer
                            For iCout As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                                rowHeight = 18 + iCout * 0.5

                            Next
                            shXl.Rows(part1EndingInner).RowHeight = rowHeight
                        Else
                            shXl.Rows(part1EndingInner).RowHeight = 14.25
                        End If
                    Else
                        shXl.Rows(part1EndingInner).RowHeight = 14.25
                    End If

                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & part1EndingInner + extraHeight, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
                    ' The block's borders are cleared and then a grey right edge is drawn;
                    ' BorderStyle.FixedSingle has the value 1, the same number as Excel's
                    ' continuous line style. The left edge gets a colour but keeps the cleared
                    ' line style.
                    With shXl.Range(getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & part1EndingInner + extraHeight)
                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(System.Drawing.Color.FromArgb(166, 166, 166))
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(System.Drawing.Color.FromArgb(166, 166, 166))

                    End With

                    ' Moves below the scholastic block, e.g. from row 21 to 23 when extraHeight is
                    ' 1, so the co-scholastic text starts on the next free row.
                    part1EndingInner = part1EndingInner + (extraHeight + 1)

                    ' xRow - 1 is the last Part 3 row (or the last Part 2 row when Part 3 is
                    ' empty), because xRow was left one row past the content.
                    If Not chkCoSchoRemarks.Checked Then
                        setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)

                    Else

                        ' The threshold allows about 7 characters per column of the block's width.
                        ' E.g. innerBorder 14 and termEndCol 8 give 42. Remarks of 60 characters
                        ' then run the loop to 30, and the first co-scholastic row becomes 14.25 +
                        ' 15 = 29.25 points.
                        If gradeRemarks_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then

                            For iCout As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2

                                shXl.Rows(part1EndingInner).RowHeight = 14.25 + iCout * 0.5
                            Next
                        ElseIf gradeValue_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                            For iCout As Double = 1 To gradeValue_Co_Scholastic.Length / 2

                                shXl.Rows(part1EndingInner).RowHeight = 14.25 + iCout * 0.5
                            Next
                        End If
                        setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic & vbCrLf & gradeRemarks_Co_Scholastic, True, rgbColor, False)
                    End If


                    rgbColor = "166,166,166"
                    ' Same border treatment as the scholastic block, here with both side edges
                    ' drawn grey and the top, bottom and inside lines cleared.
                    With shXl.Range(getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & xRow - 1)
                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(System.Drawing.Color.FromArgb(166, 166, 166))
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(System.Drawing.Color.FromArgb(166, 166, 166))
                    End With
                Else
                    ' With only one row available, the scholastic, co-scholastic and (optionally)
                    ' remark texts are joined by line breaks into one cell.
                    If newRowCount = 1 Then
                        Dim gradeDesc As String = ""
                        gradeDesc = gradeValue_Scholastic

                        If Not chkCoSchoRemarks.Checked Then

                            gradeDesc = gradeDesc & vbCrLf & gradeValue_Co_Scholastic
                            ' The check always passes here because a line break was just appended.
                            ' The height is 30 + 0.5 × the largest whole number not above
                            ' length/2; e.g. 61 characters give 30 + 15 = 45. The remarks variant
                            ' below starts from 35.
                            If gradeDesc <> "" And gradeDesc.Contains(vbCrLf) Then
                                For iCount As Double = 1 To gradeDesc.Length / 2
                                    shXl.Rows(part1EndingInner).RowHeight = 30 + iCount * 0.5
                                Next
                            End If

                        ElseIf chkCoSchoRemarks.Checked Then


                            gradeDesc = gradeDesc & vbCrLf & gradeValue_Co_Scholastic & vbCrLf & gradeRemarks_Co_Scholastic
                            If gradeDesc <> "" And gradeDesc.Contains(vbCrLf) Then
                                For iCount As Double = 1 To gradeDesc.Length / 2
                                    shXl.Rows(part1EndingInner).RowHeight = 35 + iCount * 0.5
                                Next
                            End If
                        End If
                        setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & part1EndingInner + extraHeight, True, False, 10, False, gradeDesc, True, rgbColor, False)
                        rgbColor = "166,166,166"
                        ' Lines are drawn over the single row from the column after the last term
                        ' to innerBorder, and the borders are then reset so that only grey side
                        ' edges remain.
                        xlDrawLines(shXl, part1EndingInner, part1EndingInner + extraHeight, termEndCol + 1, innerBorder, 1, False, False, False, False, False, False, False, 2, rgbColor)
                        With shXl.Range(getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & part1EndingInner + extraHeight)
                            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                            .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                            .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                            .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(System.Drawing.Color.FromArgb(166, 166, 166))
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                            .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(System.Drawing.Color.FromArgb(166, 166, 166))
                        End With
                        part1EndingInner = part1EndingInner + (extraHeight + 1)
                    End If
                End If
            ElseIf chkShowMarkOnly.Checked Then
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Mark-only mode skips the scholastic text. The co-scholastic text, with optional
                ' remarks, fills from the row under the title down to xRow - 1, using the same
                ' 7-characters-per-column rule with a 15-point base.
                If Not chkCoSchoRemarks.Checked Then

                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                Else

                    If gradeRemarks_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then

                        For iCout As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2

                            shXl.Rows(part1EndingInner).RowHeight = 15 + iCout * 0.5
                        Next
                    ElseIf gradeValue_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                        For iCout As Double = 1 To gradeValue_Co_Scholastic.Length / 2

                            shXl.Rows(part1EndingInner).RowHeight = 15 + iCout * 0.5
                        Next
                    End If
                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic & vbCrLf & gradeRemarks_Co_Scholastic, True, rgbColor, False)

                End If
                rgbColor = "166,166,166"
                With shXl.Range(getExcelColumnChar(termEndCol + 1) & part1EndingInner, strInnerBorder & xRow - 1)
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(System.Drawing.Color.FromArgb(166, 166, 166))
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(System.Drawing.Color.FromArgb(166, 166, 166))
                End With
                ' part1EndingInner is advanced here but not used again before the function
                ' returns.
                part1EndingInner = part1EndingInner + 1

            End If
        End If

        ' On the tools-off path xRow was not moved after the banding, so the result is
        ' part3endingRow; on the tools-on path it is the last row of the grade-description block.
        part2OrPart3TermCustom = xRow
    End Function

End Class
