' Writes the co-scholastic (Part 2) and discipline (Part 3) sections of one student's term report
' card into an Excel worksheet, starting one row below xRow, and returns the last row it used so
' the caller can keep writing below it. Grades come from form-level DataTables filtered by trial,
' tool, admission number and term. The terms shown come from the comma-separated ids in
' cbocoScholasticTerm.Tag, and the column layout depends on chkShowTools and termCount. The order
' is: Part 2 heading and rows, Part 3 heading and rows, zebra fill over both bodies, then the
' grade descriptions, placed below the tables when tools are shown and beside Part 2 otherwise.
' When tools and the graph are on, chart data is appended to shXL2 at the shared xChartRow and a
' chart is placed on shXl; the shared rgbColor variable is reset before each styled write.
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class frmTermReportCard
    Inherits Form

    'TERM REPORT CARD EXCEL-----------------------------------------------------------------------
    '=======================================================================================
    'Name :     part2OrPart3TermCustom
    'Descpn :   This will Load Part 2 and 3 of Term Exam of Classwise for Standards
    'Parameters:ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String
    'Returns :  Integer
    '=======================================================================================
    Private Function part2OrPart3TermCustom(shXl As Excel.Worksheet, xRow As Integer, admNo As String, shXL2 As Excel.Worksheet, termCount As Integer) As Integer
        ' termCount comes in as the number of terms the layout must hold (2 picks the two-term
        ' layout, any other value the three-term one) and is overwritten with the last row
        ' written, which is what the function returns.
        Dim trialMarkRow1() As DataRow
        Dim trialMarkRow2() As DataRow
        Dim trialMarkRow3() As DataRow
        Dim toolMarkRow1() As DataRow
        Dim toolMarkRow2() As DataRow
        Dim toolMarkRow3() As DataRow
        Dim toolRow() As DataRow

        ' Row of the Part 2 heading; the graph branch later reuses it to place the "Performance
        ' Graph" label and the top of the chart beside Part 2.
        Dim part2FirstRow As Integer
        ' Set to the last row of the Part 2 body, which is the end of the first zebra-fill range.
        Dim part3FirstRow As Integer
        Dim xCol As String
        Dim showTool As Boolean = False
        Dim i2 As Integer
        Dim templateRespectiveCol As String
        Dim showTerm1 As Boolean = False
        Dim showTerm2 As Boolean = False
        Dim showTerm3 As Boolean = False
        Dim splitTermId() As String
        ' Ends up holding the last row of the Part 3 body, the end of the second zebra-fill range.
        Dim lastColPos As Integer

        ' Each showTerm flag is true when that term's id appears in the comma-separated Tag; for
        ' example, a Tag listing only the first and third term ids turns on showTerm1 and
        ' showTerm3.
        splitTermId = Split(cbocoScholasticTerm.Tag, ",")

        If splitTermId.Contains(gcnstTerm1Id) Then
            showTerm1 = True
        End If
        If splitTermId.Contains(gcnstTerm2Id) Then
            showTerm2 = True
        End If
        If splitTermId.Contains(gcnstTerm3Id) Then
            showTerm3 = True
        End If

        ' Column letters for each term's mark and grade cells; when both letters are the same, the
        ' grade is written into a single column.
        Dim xcolGrade1 As String
        Dim xcolMark1 As String
        Dim xcolGrade2 As String
        Dim xcolMark2 As String
        Dim xcolGrade3 As String
        Dim xcolMark3 As String


        ' Without tools, each term takes two columns: in the two-term layout the subject label
        ' spans C to G and the terms fill H–K, and in the three-term layout the label ends at E
        ' and the terms fill F–K.
        If chkShowTools.Checked = False Then
            ' Only the If block whose pair matches the two selected terms should apply; the
            ' unselected term's columns stay unassigned and are read only behind its false show
            ' flag.
            If termCount = 2 Then
                xCol = "G"
                If showTerm1 = True And showTerm2 = True Then
                    xcolMark1 = "H"
                    xcolGrade1 = "I"
                    xcolMark2 = "J"
                    xcolGrade2 = "K"
                End If
                If showTerm2 = True And showTerm3 = True Then
                    xcolMark2 = "H"
                    xcolGrade2 = "I"
                    xcolMark3 = "J"
                    xcolGrade3 = "K"
                End If
                If showTerm1 = True And showTerm3 = True Then
                    xcolMark1 = "H"
                    xcolGrade1 = "I"
                    xcolMark3 = "J"
                    xcolGrade3 = "K"
                End If
            Else
                xCol = "E"
                xcolMark1 = "F"
                xcolGrade1 = "G"
                xcolMark2 = "H"
                xcolGrade2 = "I"
                xcolMark3 = "J"
                xcolGrade3 = "K"
            End If
        Else
            ' With tools, each term gets one column: the label ends at F and the terms use G–H for
            ' two terms, or the label ends at E and the terms use F–H for three.
            If termCount = 2 Then
                xCol = "F"
                If showTerm1 = True And showTerm2 = True Then
                    xcolMark1 = "G"
                    xcolGrade1 = "G"
                    xcolMark2 = "H"
                    xcolGrade2 = "H"
                End If
                If showTerm1 = True And showTerm3 = True Then
                    xcolMark1 = "G"
                    xcolGrade1 = "G"
                    xcolMark3 = "H"
                    xcolGrade3 = "H"
                End If
                If showTerm2 = True And showTerm3 = True Then
                    xcolMark2 = "G"
                    xcolGrade2 = "G"
                    xcolMark3 = "H"
                    xcolGrade3 = "H"
                End If
            Else
                xCol = "E"
                xcolMark1 = "F"
                xcolGrade1 = "F"
                xcolMark2 = "G"
                xcolGrade2 = "G"
                xcolMark3 = "H"
                xcolGrade3 = "H"
            End If
        End If

        'PART 2 HEADING
        xRow = xRow + 1

        'Heading Label
        If dtPart2Subjects.Rows.Count > 0 Then
            ' Heading row: an orange marker in column C, the title merged from D to xCol, a purple
            ' band from D to P, then each visible term's label over its own columns.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, xCol & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor, False)

            part2FirstRow = xRow

            ' RowHeight is assigned as text here and is left for Excel to convert to a number.
            shXl.Rows(xRow).RowHeight = "15.75"
            shXl("D" & xRow, "P" & xRow).Interior.Color = RGB(177, 160, 199)

            If showTerm1 = True Then
                setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, True, 10, True, "Term1", False, rgbColor, False)
            End If
            If showTerm2 = True Then
                setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, True, 10, True, "Term2", False, rgbColor, False)
            End If
            If showTerm3 = True Then
                setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, True, 10, True, "Term3", False, rgbColor, False)
            End If
        End If
        '--------------------------------------------------------------------------------------------------------

        'Grade Part Loop is Starting From Here

        'PART 2 LABEL
        Dim getLastSrNo As Integer
        Dim i As Integer
        ' Remembers the Part 2 heading row; zebra fill starts one row below it, and the no-tools
        ' grade description starts on it.
        getLastSrNo = xRow

        'First Loop To Print Co-Scholastic Subjects


        If dtPart2Subjects.Rows.Count > 0 Then

            ' Each subject writes one row, followed by one indented row per tool when that
            ' subject's tools are shown.
            For i = 0 To dtPart2Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Tools appear only when chkShowTools is ticked and the first tool row matching
                ' the subject's TrialId and SubjectId has ShowToolInReportCard = "Y"; that first
                ' row decides for all of the subject's tools.
                If chkShowTools.Checked = True Then

                    If dtPart2Tools.Rows.Count > 0 Then
                        toolRow = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId"))

                        If toolRow.Length > 0 Then
                            If toolRow(0).Item("ShowToolInReportCard") = "Y" Then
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

                ' admNo and the ids are pasted unquoted into the DataTable filter expressions, so
                ' they must be numeric text for the expressions to parse; only the first matching
                ' row of each lookup is used.
                trialMarkRow1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                trialMarkRow2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                trialMarkRow3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                xRow = xRow + 1
                ' Names longer than 27 characters get a double-height row (28.5 instead of 14.25);
                ' for example, a 30-character subject name gets 28.5.
                i2 = CStr(dtPart2Subjects.Rows(i).Item("SubjectName")).Length
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If i2 > 27 Then
                    shXl.Rows(xRow).RowHeight = "28.5"
                Else
                    shXl.Rows(xRow).RowHeight = "14.25"
                End If

                setCellValues(shXl, "C" & xRow, xCol & xRow, True, False, 10, False, dtPart2Subjects.Rows(i).Item("SubjectName"), False, rgbColor, False)
                If showTerm1 = True Then
                    ' A missing trial mark writes an empty value, so the term cells are still
                    ' written with the row's colour instead of being left untouched.
                    If trialMarkRow1.Length > 0 Then
                        setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, True, 10, True, trialMarkRow1(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If
                If showTerm2 = True Then
                    If trialMarkRow2.Length > 0 Then
                        setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, True, 10, True, trialMarkRow2(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If
                If showTerm3 = True Then
                    If trialMarkRow3.Length > 0 Then
                        setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, True, 10, True, trialMarkRow3(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If
                ' toolRow still holds the subject's tool rows from the lookup above, so each tool
                ' becomes its own row below the subject.
                If showTool = True Then
                    For xr = 0 To toolRow.Length - 1
                        ' Tool marks are matched by tool, student, subject and term, and only the
                        ' first match is read.
                        toolMarkRow1 = dtPart2ToolMarks.Select("ToolId=" & toolRow(xr).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                        toolMarkRow2 = dtPart2ToolMarks.Select("ToolId=" & toolRow(xr).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)
                        toolMarkRow3 = dtPart2ToolMarks.Select("ToolId=" & toolRow(xr).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId") & " And TermId=" & gcnstTerm3Id)

                        xRow = xRow + 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            ' With fill on, tool rows get the lighter purple, setting them apart
                            ' from the white subject rows until the zebra pass recolours whole
                            ' rows.
                            rgbColor = "231, 227, 241"
                        End If
                        ' The wrap threshold for tool names is 25 characters; longer names get a
                        ' 28.5 row with wrapping, and shorter ones get 14.25 with wrapping off.
                        If CStr(toolRow(xr).Item("ToolName")).Length > 25 Then
                            shXl.Rows(xRow).RowHeight = "28.5"
                            shXl("C" & xRow, xCol & xRow).Cells.WrapText = True
                        Else
                            shXl.Rows(xRow).RowHeight = "14.25"
                            shXl("C" & xRow, xCol & xRow).Cells.WrapText = False
                        End If
                        ' The three leading spaces indent the tool name under its subject.
                        setCellValues(shXl, "C" & xRow, xCol & xRow, True, False, 10, False, "   " & toolRow(xr).Item("ToolName"), False, rgbColor, False)

                        If showTerm1 = True Then
                            If toolMarkRow1.Length > 0 Then
                                ' A DBNull grade is written as an empty string so that no null
                                ' reaches the cell.
                                If IsDBNull(toolMarkRow1(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, False, 10, True, toolMarkRow1(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        If showTerm2 = True Then
                            If toolMarkRow2.Length > 0 Then
                                If IsDBNull(toolMarkRow2(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, False, 10, True, toolMarkRow2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        If showTerm3 = True Then


                            If toolMarkRow3.Length > 0 Then
                                If IsDBNull(toolMarkRow3(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, False, 10, True, toolMarkRow3(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                        End If
                    Next
                End If
            Next

        End If
        ' xRow is now the last Part 2 row, whether or not any Part 2 subjects were written.
        part3FirstRow = xRow


        showTool = False

        'PART 3 MAIN HEADING
        xRow = xRow + 1
        ' The orange marker here, like the purple D–G band set below, is drawn even when there are
        ' no Part 3 subjects; only the title depends on rows existing.
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

        'PART 3 LABEL
        If dtPart3Subjects.Rows.Count > 0 Then
            rgbColor = "177, 160, 199"
            ' The title runs D–H with tools (one column per term) and D–K without (two columns per
            ' term).
            If chkShowTools.Checked = True Then
                setCellValues(shXl, "D" & xRow, "H" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
            Else
                setCellValues(shXl, "D" & xRow, "K" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
            End If

        End If

        shXl("D" & xRow, "G" & xRow).Interior.Color = RGB(177, 160, 199)
        Dim startRowPart3 As Integer

        ' First Part 3 body row, and the start of the second zebra-fill range.
        startRowPart3 = xRow + 1

        '-----------------------------------------------------------------------------------------------

        'Second Loop TO Print Discipline
        If dtPart3Subjects.Rows.Count > 0 Then
            For i = 0 To dtPart3Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Part 3 tools are matched by TrialId only, and the first matching row's
                ' ShowToolInReportCard flag decides for the whole subject.
                If chkShowTools.Checked = True Then

                    If dtPart3Tools.Rows.Count > 0 Then
                        toolRow = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId"))

                        If toolRow.Length > 0 Then
                            If toolRow(0).Item("ShowToolInReportCard") = "Y" Then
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

                ' Without tools, each discipline subject gets one row holding its OverAllGrade per
                ' visible term; a missing row or a DBNull grade writes an empty value.
                If showTool = False Then

                    trialMarkRow1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    trialMarkRow2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    trialMarkRow3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, xCol & xRow, True, False, 10, False, dtPart3Subjects.Rows(i).Item("SubjectName"), False, rgbColor, False)
                    If showTerm1 = True Then
                        If trialMarkRow1.Length > 0 Then
                            If IsDBNull(trialMarkRow1(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, True, 10, True, trialMarkRow1(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If
                    If showTerm2 = True Then
                        If trialMarkRow2.Length > 0 Then
                            If IsDBNull(trialMarkRow2(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, True, 10, True, trialMarkRow2(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If
                    If showTerm3 = True Then

                        If trialMarkRow3.Length > 0 Then
                            If IsDBNull(trialMarkRow3(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, True, 10, True, trialMarkRow3(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If

                    End If
                Else
                    ' In tool mode, the subject produces one row per tool and then an "Overall
                    ' Discipline" summary row whose per-term values are gathered in these three
                    ' strings.
                    Dim overallGrade1, overallGrade2, overallGrade3 As String
                    overallGrade1 = ""
                    overallGrade2 = ""
                    overallGrade3 = ""

                    ' These selects filter on term only, across all students and subjects, so they
                    ' test whether the table holds any tool marks at all for each term.
                    Dim toolMarkRow1Term1() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                    Dim toolMarkRow1Term2() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                    Dim toolMarkRow1Term3() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                    ' When a term has no tool marks anywhere, the summary falls back to the
                    ' subject's trial OverAllGrade for this student and term, left empty if that
                    ' is missing or DBNull.
                    If toolMarkRow1Term1.Length = 0 Then
                        trialMarkRow1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        If trialMarkRow1.Length > 0 AndAlso Not IsDBNull(trialMarkRow1(0).Item("OverAllGrade")) Then
                            overallGrade1 = trialMarkRow1(0).Item("OverAllGrade")
                        End If
                    End If

                    If toolMarkRow1Term2.Length = 0 Then
                        trialMarkRow2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        If trialMarkRow2.Length > 0 AndAlso Not IsDBNull(trialMarkRow2(0).Item("OverAllGrade")) Then
                            overallGrade2 = trialMarkRow2(0).Item("OverAllGrade")
                        End If
                    End If

                    If toolMarkRow1Term3.Length = 0 Then
                        trialMarkRow3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        If trialMarkRow3.Length > 0 AndAlso Not IsDBNull(trialMarkRow3(0).Item("OverAllGrade")) Then
                            overallGrade3 = trialMarkRow3(0).Item("OverAllGrade")
                        End If
                    End If

                    ' For each tool, its per-term grades are written, and the summary value is
                    ' updated from that tool's mark rows.
                    For xr = 0 To toolRow.Length - 1

                        toolMarkRow1 = dtPart3ToolMarks.Select("ToolId=" & toolRow(xr).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        toolMarkRow2 = dtPart3ToolMarks.Select("ToolId=" & toolRow(xr).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        toolMarkRow3 = dtPart3ToolMarks.Select("ToolId=" & toolRow(xr).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                        xRow = xRow + 1

                        ' Part 3 wraps names longer than 36 characters at height 25.5; shorter
                        ' names keep whatever height the row already has.
                        If Len(toolRow(xr).Item("ToolName")) > 36 Then
                            shXl.Rows(xRow).RowHeight = 25.5
                            shXl("C" & xRow, xCol & xRow).Cells.WrapText = True
                        Else
                            shXl("C" & xRow, xCol & xRow).Cells.WrapText = False
                        End If

                        setCellValues(shXl, "C" & xRow, xCol & xRow, True, False, 10, False, "   " & toolRow(xr).Item("ToolName"), False, rgbColor, False)
                        If showTerm1 = True Then
                            If toolMarkRow1.Length > 0 Then
                                If IsDBNull(toolMarkRow1(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, False, 10, True, toolMarkRow1(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Every tool with a mark for this term overwrites overallGrade1,
                                ' so the summary shows the OverAllGrade of the last tool that has
                                ' one, replacing any trial-mark fallback.
                                overallGrade1 = toolMarkRow1(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If
                        If showTerm2 = True Then
                            If toolMarkRow2.Length > 0 Then
                                If IsDBNull(toolMarkRow2(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, False, 10, True, toolMarkRow2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                overallGrade2 = toolMarkRow2(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If
                        ' In a numeric comparison a Boolean becomes 0 or -1, so this test never
                        ' equals 3; term-3 tool cells are therefore never written, and
                        ' overallGrade3 keeps its trial-mark fallback.
                        If showTerm3 = 3 Then 'Show Term3 Hidden due to Marging All Term Grade tp One Based on c.sencholastic exam term hidden field value


                            If toolMarkRow3.Length > 0 Then
                                If IsDBNull(toolMarkRow3(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, False, 10, True, toolMarkRow3(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                                overallGrade3 = toolMarkRow3(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If
                    Next
                    ' Summary row placed directly after the last tool row, using the grades
                    ' gathered above.
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, xCol & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                    If showTerm1 = True Then setCellValues(shXl, xcolMark1 & xRow, xcolGrade1 & xRow, True, True, 10, True, overallGrade1, False, rgbColor, False)
                    If showTerm2 = True Then setCellValues(shXl, xcolMark2 & xRow, xcolGrade2 & xRow, True, True, 10, True, overallGrade2, False, rgbColor, False)
                    ' The term-3 summary is still written when showTerm3 is set, even though the
                    ' term-3 tool cells above were skipped.
                    If showTerm3 = True Then setCellValues(shXl, xcolMark3 & xRow, xcolGrade3 & xRow, True, True, 10, True, overallGrade3, False, rgbColor, False)
                End If
            Next
        End If

        ' Last row of the Part 3 body, which closes the second zebra-fill range.
        lastColPos = xRow

        ' Zebra fill across C–P, applied only when chkShowFillColor is ticked: even sheet rows get
        ' light purple and odd rows white. For example, body rows 11–14 give 12 and 14 purple and
        ' 11 and 13 white, so the pattern follows sheet row numbers, not the order of subjects.
        For k = getLastSrNo + 1 To part3FirstRow
            If k Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then shXl("C" & k, "P" & k).Interior.Color = RGB(231, 227, 241)
            Else
                If chkShowFillColor.Checked = True Then shXl("C" & k, "P" & k).Interior.Color = RGB(255, 255, 255)
            End If
        Next

        ' Same striping over the Part 3 body; the Part 3 heading row is excluded because the range
        ' starts below it.
        For k = startRowPart3 To lastColPos
            If k Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then shXl("C" & k, "P" & k).Interior.Color = RGB(231, 227, 241)
            Else
                If chkShowFillColor.Checked = True Then shXl("C" & k, "P" & k).Interior.Color = RGB(255, 255, 255)
            End If
        Next

        ' Right edge of the right-hand description blocks: Q when newTabulation is set, otherwise
        ' P.
        If newTabulation = True Then
            templateRespectiveCol = "Q"
        Else
            templateRespectiveCol = "P"
        End If
        ' With tools, the grade descriptions go in a new section below both tables; without tools,
        ' they go beside Part 2 in columns L onward.
        If chkShowTools.Checked = True Then
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)
            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor, False)
            setCellValues(shXl, "I" & xRow, templateRespectiveCol & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor, False)
            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            Dim startRowGradeDes As Integer
            startRowGradeDes = xRow
            setCellValues(shXl, "C" & xRow, "H" & (xRow + 2), True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
            shXl("C" & xRow, "H" & (xRow + 2)).WrapText = True
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            setCellValues(shXl, "I" & xRow, templateRespectiveCol & (xRow + 2), True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
            ' xRow ends on the last row of the three-row description block.
            xRow = xRow + 2
            rgbColor = "166,166,166"
            Call mdlExcel.xlDrawLines(shXl, startRowGradeDes, startRowGradeDes + 2, 9, 16, 1, False, False, False, True, False, False, False, 2, rgbColor)

            ' chkShowTools is always true inside this branch, so the graph depends on the
            ' co-scholastic and graph checkboxes.
            If chkShowCo_Scholastic_Subjects.Checked And chkShowTools.Checked = True Then
                If chkGraph.Checked = True Then
                    shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                    rgbColor = "177, 160, 199"
                    setCellValues(shXl, "I" & part2FirstRow, templateRespectiveCol & part2FirstRow, True, True, 11, False, "Performance Graph", False, rgbColor, False)
                    part2FirstRow = part2FirstRow + 1

                    Dim chtObj As ChartObject
                    Dim chrt As Excel.Chart
                    Dim tarng As Excel.Range
                    ' imgNo and xChartRow carry over between calls, so each student's chart data
                    ' is appended on shXL2 below the previous block, and earlier charts keep their
                    ' source ranges.
                    imgNo += 1
                    Dim firstRowChart As Long = xChartRow

                    ' The header row leaves column A empty and names the three series in B–D; each
                    ' data row below holds a subject name in A and its three percentages.
                    shXL2.Cells(xChartRow, 2).Value = "Class Avg.%"
                    shXL2.Cells(xChartRow, 3).Value = "Class Top %"
                    shXL2.Cells(xChartRow, 4).Value = "Student %"
                    For rRw = 0 To dtGraph.Rows.Count - 1
                        xChartRow += 1
                        shXL2.Cells(xChartRow, 1).Value = dtGraph.Rows(rRw).Item("SubjectName")
                        shXL2.Cells(xChartRow, 2).Value = dtGraph.Rows(rRw).Item("AvgPer")
                        shXL2.Cells(xChartRow, 3).Value = dtGraph.Rows(rRw).Item("MaxPer")
                        shXL2.Cells(xChartRow, 4).Value = dtGraph.Rows(rRw).Item("MarkInPer")
                    Next
                    ' Pads short data so the chart range has a minimum size. For example, with 3
                    ' subjects Count - 1 is 2, and the loop from 2 to 4 adds 3 empty rows, giving
                    ' 6 data rows. With 5 or more subjects, no padding is added.
                    If dtGraph.Rows.Count - 1 < 4 Then
                        For rBlank = dtGraph.Rows.Count - 1 To 4
                            xChartRow += 1
                            shXL2.Cells(xChartRow, 1).Value = ""
                            shXL2.Cells(xChartRow, 2).Value = ""
                            shXL2.Cells(xChartRow, 3).Value = ""
                            shXL2.Cells(xChartRow, 4).Value = ""
                        Next

                    End If
                    ' Last data row of this block; the chart range runs from the header row to
                    ' here across A–D.
                    Dim lastRowChart As Long = xChartRow

                    ' Moves past this block so the next call's data starts on a fresh row.
                    xChartRow += 1

                    ' Left, width and height are read as centimetres from the text boxes and
                    ' converted to points, and Val turns non-numeric text into 0. The top matches
                    ' column C of the row after the graph label.
                    chtObj = CType(shXl.ChartObjects, Excel.ChartObjects).Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), shXl.Cells(part2FirstRow, 3).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                    chrt = chtObj.Chart
                    tarng = shXL2.Range("A" & firstRowChart, "D" & lastRowChart)

                    chrt.SetSourceData(tarng)
                    ' The value axis is fixed at 0–100 because all three series are percentages,
                    ' which keeps charts from different students comparable.
                    chrt.ChartType = Excel.XlChartType.xlColumnClustered
                    Dim yAxis As Microsoft.Office.Interop.Excel.Axis
                    yAxis = chtObj.Chart.Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary)
                    yAxis.MinimumScale = 0
                    yAxis.MaximumScale = 100
                    ' In pattern mode, all three series get the same brown and are told apart by
                    ' different fill pattern codes instead of colour.
                    If rdbPattern.Checked = True Then

                        chrt.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                        chrt.SeriesCollection(1).Interior.Pattern = 14
                        chrt.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                        chrt.SeriesCollection(2).Interior.Pattern = 12
                        chrt.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                        chrt.SeriesCollection(3).Interior.Pattern = 10
                    End If

                End If
            End If

            ' termCount is reused to carry the last written row back to the caller.
            termCount = xRow

        Else
            'else start

            Dim startThis As Integer
            ' Without tools, the description block starts on the Part 2 heading row, to the right
            ' of the table in column L.
            startThis = getLastSrNo
            rgbColor = "177,160,199"

            setCellValues(shXl, "L" & startThis, templateRespectiveCol & startThis, True, True, 10, True, "Grade Description", True, rgbColor, False)
            startThis = startThis + 1
            ' When chkShowMarkOnly is ticked, the scholastic description is left out; otherwise it
            ' fills three rows (L–P) and startThis moves past them.
            If chkShowMarkOnly.Checked = False Then
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shXl, "L" & startThis, "P" & startThis + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
                rgbColor = "166,166,166"
                startThis = startThis + 3
            End If
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "255,255,255"
            End If

            ' The co-scholastic description covers two rows, and startThis is then moved onto its
            ' last row.
            setCellValues(shXl, "L" & startThis, templateRespectiveCol & startThis + 1, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
            rgbColor = "166,166,166"
            startThis = startThis + 1

            ' Returns whichever is lower on the sheet, the tables or the side block. For example,
            ' with a heading row of 10 and mark-only off, the block ends at row 15, so a table
            ' ending at row 12 still returns 15.
            If startThis > xRow Then
                xRow = startThis
            Else
                xRow = xRow
            End If

            termCount = xRow
        End If

        Return termCount
    End Function

End Class
