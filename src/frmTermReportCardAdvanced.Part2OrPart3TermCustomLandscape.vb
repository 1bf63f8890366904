' Writes the co-scholastic part of one student's landscape term report card into an Excel
' worksheet, starting below the row it is given and returning the next free row. It reads Part 2
' and Part 3 subjects, tools and marks from the form's DataTables and puts one grade column per
' selected term at a position that depends on the term count and the tools checkbox. After shading
' alternate rows, it adds a grade-description block. With tools shown it ends there with a Part 4
' description block; otherwise it goes on to a performance chart whose data is written to the
' second worksheet, a remarks box and an optional result line. Form fields such as termEndCol,
' rgbColor, xChartRow and part2endingRow carry values from one step to the next, so the order of
' the steps matters.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class frmTermReportCardAdvanced
    ''' <summary>
    ''' shXl receives the report, xRow is the last row already used by the caller, and shXL2
    ''' collects the chart's source data. strInnerBorder is the column letter of the report's right
    ''' edge, and termCount picks between the two-term and three-term column layouts. admNo is
    ''' joined unquoted into every DataTable.Select filter on AdmissionNo. The return value is the
    ''' row after everything written here.
    ''' </summary>
    Private Function part2OrPart3TermCustomLandScape(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, ByVal strInnerBorder As String, ByVal shXL2 As Excel.Worksheet, ByVal termCount As Integer) As Integer
        Dim drTermMarks1() As DataRow
        Dim drTermMarks2() As DataRow
        Dim drTermMarks3() As DataRow
        Dim drTools() As DataRow
        Dim drToolsPart3() As DataRow
        Dim drToolMarksPart3Term1() As DataRow
        Dim drToolMarksPart3Term2() As DataRow
        Dim drToolMarksPart3Term3() As DataRow
        ' Decided again for each Part 2 subject, so one subject's tools never carry over into the
        ' next subject's rows.
        Dim showToolNames As Boolean = False
        Dim showToolNamesPart3 As Boolean
        Dim hasTerm1 As Boolean = False
        Dim hasTerm2 As Boolean = False
        Dim hasTerm3 As Boolean = False
        ' Term ids taken from the comma-separated Tag of the co-scholastic term combo; each of
        ' hasTerm1..3 records whether that term's column is printed.
        Dim selectedTerms() As String
        Dim overAllp3Term1Grade As String = ""
        Dim overAllp3Term2Grade As String = ""
        Dim overAllp3Term3Grade As String = ""
        ' t1Col..t3Col are the column numbers behind the letters in t1GradeCol..t3GradeCol. The
        ' letters build cell addresses and the numbers feed termEndCol, which later places the
        ' grade-description block.
        Dim t1Col As Integer
        Dim t2Col As Integer
        Dim t3Col As Integer
        Dim subjectEndCol As String
        Dim t1GradeCol As String
        Dim t2GradeCol As String
        Dim t3GradeCol As String
        ' Row of the Part 2 header, or of the row reserved at the start when Part 2 is empty. Row
        ' striping and the grade description both start below it.
        Dim part2StartRow As Integer = 0
        ' Last row written by Part 2, which is the end of the Part 2 stripe range.
        Dim part2and3StartRowColor As Integer = 0
        ' row_PART3 and row_NO_OF_PART3_SUBJECTS bound the Part 3 stripe range; striping starts at
        ' the row after row_PART3.
        Dim row_PART3 As Integer
        Dim row_NO_OF_PART3_SUBJECTS As Integer
        Dim graphWidth As Integer
        Dim remarksRow As Integer
        ' Term ids are compared as strings against gcnstTerm1Id..gcnstTerm3Id, so the Tag must
        ' hold the same text as those constants.
        selectedTerms = Split(cbocoScholasticTerm.Tag, ",")
        ' Reset before anything is printed; it is given its real value once Part 2 has been
        ' written.
        part2endingRow = 0
        If selectedTerms.Contains(gcnstTerm1Id) Then
            hasTerm1 = True
        End If
        If selectedTerms.Contains(gcnstTerm2Id) Then
            hasTerm2 = True
        End If
        If selectedTerms.Contains(gcnstTerm3Id) Then
            hasTerm3 = True
        End If
        ' Without tools, two terms give the subject name C:G and grades in H and I. Three terms
        ' give the subject C:E and grades in F, G and H.
        If chkShowTools.Checked = False Then
            ' Only the If whose pair of terms is selected assigns columns, so the first selected
            ' term lands in H and the second in I. For example, terms 2 and 3 give t2Col 8 and
            ' t3Col 9, while t1Col stays 0.
            If termCount = 2 Then
                subjectEndCol = "G"
                If hasTerm1 And hasTerm2 Then
                    t1GradeCol = "H"
                    t2GradeCol = "I"
                    t1Col = 8
                    t2Col = 9
                End If
                If hasTerm2 And hasTerm3 Then
                    t2GradeCol = "H"
                    t3GradeCol = "I"
                    t2Col = 8
                    t3Col = 9
                End If
                If hasTerm1 And hasTerm3 Then
                    t1GradeCol = "H"
                    t3GradeCol = "I"
                    t1Col = 8
                    t3Col = 9
                End If
            Else
                subjectEndCol = "E"
                t1GradeCol = "F"
                t2GradeCol = "G"
                t3GradeCol = "H"
                t1Col = 6
                t2Col = 7
                t3Col = 8
            End If
        Else
            ' With tools shown and two terms, the subject narrows to C:F and the two grades move
            ' one column left to G and H.
            If termCount = 2 Then
                subjectEndCol = "F"
                If hasTerm1 And hasTerm2 Then
                    t1GradeCol = "G"
                    t2GradeCol = "H"
                    t1Col = 7
                    t2Col = 8
                End If
                If hasTerm1 And hasTerm3 Then
                    t1GradeCol = "G"
                    t3GradeCol = "H"
                    t1Col = 7
                    t3Col = 8
                End If
                If hasTerm2 And hasTerm3 Then
                    t2GradeCol = "G"
                    t3GradeCol = "H"
                    t2Col = 7
                    t3Col = 8
                End If
            Else
                subjectEndCol = "E"
                t1GradeCol = "F"
                t2GradeCol = "G"
                t3GradeCol = "H"
                t1Col = 6
                t2Col = 7
                t3Col = 8
            End If
        End If
        ' Moves below the caller's last row so the first header does not overwrite it.
        xRow = xRow + 1
        '=======================
        'PRINT PART 2
        '==================
        If dtPart2Subjects.Rows.Count > 0 Then
            'PART 2 HEADER
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            ' rgbColor is a form-level string passed into setCellValues for cell fill. Each block
            ' sets it before writing and may leave it changed for the next block.
            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, subjectEndCol & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor, False)
            ' Row heights are assigned as strings here and converted by Excel through COM late
            ' binding.
            shXl.Rows(xRow).RowHeight = "15.75"
            ' Fills the whole header band from D to the report's right edge, including the term
            ' header cells written next.
            shXl.Range("D" & xRow, strInnerBorder & xRow).Interior.Color = RGB(177, 160, 199)
            If hasTerm1 = True Then
                setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, True, 10, True, "Term1", False, rgbColor, False)
                ' termEndCol ends as the column of the last selected term in the order 1, 2, 3.
                ' For example, terms 1 and 3 without tools give 9 (I). The Part 3 header span and
                ' the grade-description block both read it.
                termEndCol = t1Col
            End If
            If hasTerm2 = True Then
                setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, True, 10, True, "Term2", False, rgbColor, False)
                termEndCol = t2Col
            End If
            If hasTerm3 = True Then
                setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, True, 10, True, "Term3", False, rgbColor, False)
                termEndCol = t3Col
            End If
        End If

        ' Captured after the header, so when Part 2 exists this is the header row; striping and
        ' the description start one row below it.
        part2StartRow = xRow

        'PART 2 SUBJECTS AND TOOLS
        If dtPart2Subjects.Rows.Count > 0 Then
            ' Each subject writes one row, plus one row per tool when tools are shown for that
            ' subject.
            For xSubject = 0 To dtPart2Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked = True Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        ' Tools match both TrialId and SubjectId. The ShowToolInReportCard flag of
                        ' the first matching tool decides for every tool of the subject.
                        drTools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(xSubject).Item("TrialId") & "And SubjectId=" & dtPart2Subjects.Rows(xSubject).Item("SubjectId"))
                        If drTools.Length > 0 Then
                            If drTools(0).Item("ShowToolInReportCard") = "Y" Then
                                showToolNames = True
                            Else
                                showToolNames = False
                            End If
                        Else
                            showToolNames = False
                        End If
                    Else
                        showToolNames = False
                    End If
                Else
                    showToolNames = False
                End If
                ' Marks are looked up for all three terms whatever is selected; only the first
                ' matching row of each lookup is used.
                drTermMarks1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                drTermMarks2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                drTermMarks3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                xRow = xRow + 1
                Dim subjectLen As Integer = 0
                subjectLen = CStr(dtPart2Subjects.Rows(xSubject).Item("SubjectName")).Length
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Row height for a subject row in points.
                shXl.Rows(xRow).RowHeight = "14.25"
                ' The subject name fills C through subjectEndCol, the same span as the header
                ' caption.
                setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, False, 10, False, dtPart2Subjects.Rows(xSubject).Item("SubjectName"), False, rgbColor, False)
                ' A selected term with no mark row still gets an empty cell written in the current
                ' fill, so the grid has no gaps.
                If hasTerm1 = True Then
                    If drTermMarks1.Length > 0 Then
                        setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, True, 10, True, drTermMarks1(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If
                If hasTerm2 = True Then
                    If drTermMarks2.Length > 0 Then
                        setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, True, 10, True, drTermMarks2(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If
                If hasTerm3 = True Then
                    If drTermMarks3.Length > 0 Then
                        setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, True, 10, True, drTermMarks3(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                End If
                ' drTools is still the array found for this subject, because showToolNames can
                ' only be True after that lookup succeeded.
                If showToolNames = True Then
                    For xTool = 0 To drTools.Length - 1
                        ' Tool marks are filtered by tool, student, subject and term. Only the
                        ' first row of each result is shown.
                        drToolMarksPart3Term1 = dtPart2ToolMarks.Select("ToolId=" & drTools(xTool).Item("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(xSubject).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                        drToolMarksPart3Term2 = dtPart2ToolMarks.Select("ToolId=" & drTools(xTool).Item("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(xSubject).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)
                        drToolMarksPart3Term3 = dtPart2ToolMarks.Select("ToolId=" & drTools(xTool).Item("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(xSubject).Item("SubjectId") & " And TermId=" & gcnstTerm3Id)
                        xRow = xRow + 1
                        ' Tool rows use a lighter lavender than the white subject rows when fill
                        ' colour is on.
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"
                        End If
                        Dim toolLen As Integer = 0
                        toolLen = CStr(drTools(xTool).Item("ToolName")).Length
                        shXl.Rows(xRow).RowHeight = "14.25"
                        ' Wrapping is turned off so a long tool name stays on one line at this
                        ' fixed row height.
                        shXl.Range("C" & xRow, subjectEndCol & xRow).Cells.WrapText = False
                        ' Three leading spaces indent the tool name under its subject.
                        setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, False, 10, False, "   " & drTools(xTool).Item("ToolName"), False, rgbColor, False)
                        If hasTerm1 = True Then
                            If drToolMarksPart3Term1.Length > 0 Then
                                ' A tool mark row whose ToolGrade is DBNull is shown as an empty
                                ' cell, the same as a missing row.
                                If IsDBNull(drToolMarksPart3Term1(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, False, 10, True, drToolMarksPart3Term1(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        If hasTerm2 = True Then
                            If drToolMarksPart3Term2.Length > 0 Then
                                If IsDBNull(drToolMarksPart3Term2(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, False, 10, True, drToolMarksPart3Term2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                        If hasTerm3 = True Then
                            If drToolMarksPart3Term3.Length > 0 Then
                                If IsDBNull(drToolMarksPart3Term3(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, False, 10, True, drToolMarksPart3Term3(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' Both values are taken after the last Part 2 row. With no Part 2 subjects they equal the
        ' row reserved at the start.
        part2and3StartRowColor = xRow
        part2endingRow = xRow + 1
        'DECLARING YET NO ONE AVAILABLE PART 2 SUBJECTS
        showToolNamesPart3 = False
        ' Skips one row after Part 2 so the Part 3 header does not overwrite the last Part 2 row.
        ' Without Part 2, the Part 3 header uses the row already reserved at the start.
        If dtPart2Subjects.Rows.Count <> 0 Then
            xRow = xRow + 1
        End If
        '=======================
        'PRINT  PART 3
        '=======================================================================================================================================================
        'PART 3 HEADER
        If dtPart3Subjects.Rows.Count > 0 Then
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            ' The fixed D:G fill is painted before the caption; the span of the caption itself is
            ' chosen below.
            shXl.Range("D" & xRow, "G" & xRow).Interior.Color = RGB(177, 160, 199)
            rgbColor = "177, 160, 199"
            If chkShowTools.Checked = True Then
                ' When Part 2 printed the term headers, termEndCol is already set and the caption
                ' spans D up to the last term column. With no Part 2 it spans only to
                ' subjectEndCol, because Part 3 writes its own term headers beside it.
                If dtPart2Subjects.Rows.Count <> 0 Then
                    setCellValues(shXl, "D" & xRow, getExcelColumnChar(termEndCol) & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                Else
                    setCellValues(shXl, "D" & xRow, subjectEndCol & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                End If
            Else
                If dtPart2Subjects.Rows.Count <> 0 Then
                    setCellValues(shXl, "D" & xRow, getExcelColumnChar(termEndCol) & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                Else
                    setCellValues(shXl, "D" & xRow, subjectEndCol & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
                End If

            End If

            ' With no Part 2, this header row also carries the Term1..Term3 captions and sets
            ' termEndCol for the blocks that follow.
            If dtPart2Subjects.Rows.Count = 0 Then
                shXl.Rows(xRow).RowHeight = "15.75"
                shXl.Range("D" & xRow, strInnerBorder & xRow).Interior.Color = RGB(177, 160, 199)
                If hasTerm1 = True Then
                    setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, True, 10, True, "Term1", False, rgbColor, False)
                    termEndCol = t1Col
                End If
                If hasTerm2 = True Then
                    setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, True, 10, True, "Term2", False, rgbColor, False)
                    termEndCol = t2Col
                End If
                If hasTerm3 = True Then
                    setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, True, 10, True, "Term3", False, rgbColor, False)
                    termEndCol = t3Col
                End If
            End If


        End If


        'PART 3 SUBJECTS AND TOOLS
        If dtPart3Subjects.Rows.Count > 0 Then
            ' With Part 3 subjects, xRow is the Part 3 header row, so striping starts below it.
            row_PART3 = xRow
        Else
            ' With no Part 3 subjects, row_PART3 is set to xRow + 1, so the Part 3 stripe loop
            ' from row_PART3 + 1 to xRow has no rows to shade.
            row_PART3 = xRow + 1
        End If
        If dtPart3Subjects.Rows.Count > 0 Then
            For xSubject = 0 To dtPart3Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Part 3 tools are matched on TrialId alone. The first tool's ShowToolInReportCard
                ' flag decides whether the subject expands into tool rows.
                If chkShowTools.Checked = True Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        drToolsPart3 = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(xSubject).Item("TrialId"))
                        If drToolsPart3.Length > 0 Then

                            If drToolsPart3(0).Item("ShowToolInReportCard") = "Y" Then
                                showToolNamesPart3 = True
                            Else
                                showToolNamesPart3 = False
                            End If
                        Else
                            showToolNamesPart3 = False
                        End If
                    Else
                        showToolNamesPart3 = False
                    End If
                Else
                    showToolNamesPart3 = False
                End If

                ' Without tools, each Part 3 subject is one row showing its overall grade per
                ' selected term.
                If showToolNamesPart3 = False Then
                    drTermMarks1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drTermMarks2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    drTermMarks3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, False, 10, False, dtPart3Subjects.Rows(xSubject).Item("SubjectName"), False, rgbColor, False)

                    If hasTerm1 = True Then
                        If drTermMarks1.Length > 0 Then
                            ' A DBNull OverAllGrade is printed as an empty cell, so a mark row
                            ' with no grade looks the same as a missing row.
                            If IsDBNull(drTermMarks1(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, True, 10, True, drTermMarks1(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If
                    If hasTerm2 = True Then
                        If drTermMarks2.Length > 0 Then
                            If IsDBNull(drTermMarks2(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, True, 10, True, drTermMarks2(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If
                    If hasTerm3 = True Then
                        If drTermMarks3.Length > 0 Then
                            If IsDBNull(drTermMarks3(0).Item("OverAllGrade")) Then
                                setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, True, 10, True, drTermMarks3(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    End If

                Else


                    ' Cleared for each subject so a grade from the previous subject cannot show on
                    ' this subject's overall row.
                    overAllp3Term1Grade = ""
                    overAllp3Term2Grade = ""
                    overAllp3Term3Grade = ""
                    ' These lookups take TermId alone and cover the whole tool-marks table, not
                    ' just this student. They test whether any tool mark exists for the term at
                    ' all.
                    drToolMarksPart3Term1 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                    drToolMarksPart3Term2 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                    drToolMarksPart3Term3 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                    ' When the table holds no tool marks for a term, the overall grade comes from
                    ' the subject's trial mark instead. For example, no Term 2 tool rows with a
                    ' Term 2 trial grade makes that trial grade the overall Term 2 value.
                    If drToolMarksPart3Term1.Length = 0 Then
                        drTermMarks1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        If drTermMarks1.Length > 0 Then
                            overAllp3Term1Grade = drTermMarks1(0).Item("OverAllGrade")
                        End If
                    End If
                    If drToolMarksPart3Term2.Length = 0 Then
                        drTermMarks2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        If drTermMarks2.Length > 0 Then
                            overAllp3Term2Grade = drTermMarks2(0).Item("OverAllGrade")
                        End If
                    End If
                    If drToolMarksPart3Term3.Length = 0 Then
                        drTermMarks3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(xSubject).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        If drTermMarks3.Length > 0 Then
                            overAllp3Term3Grade = drTermMarks3(0).Item("OverAllGrade")
                        End If
                    End If
                    ' Each tool gets its own row with the tool's grade per selected term.
                    For xTool = 0 To drToolsPart3.Length - 1
                        drToolMarksPart3Term1 = dtPart3ToolMarks.Select("ToolId=" & drToolsPart3(xTool).Item("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drToolMarksPart3Term2 = dtPart3ToolMarks.Select("ToolId=" & drToolsPart3(xTool).Item("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        drToolMarksPart3Term3 = dtPart3ToolMarks.Select("ToolId=" & drToolsPart3(xTool).Item("ToolId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        xRow = xRow + 1
                        ' Names over 36 characters get a 25.5-point row with wrapping on, so they
                        ' fit on two lines. Shorter names keep one unwrapped line.
                        If Len(CStr(drToolsPart3(xTool).Item("ToolName"))) > 36 Then
                            shXl.Rows(xRow).RowHeight = 25.5
                            shXl.Range("C" & xRow, subjectEndCol & xRow).Cells.WrapText = True
                        Else
                            shXl.Range("C" & xRow, subjectEndCol & xRow).Cells.WrapText = False
                        End If
                        ' The three leading spaces indent the tool under the discipline header.
                        setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, False, 10, False, "   " & drToolsPart3(xTool).Item("ToolName"), False, rgbColor, False)
                        If hasTerm1 = True Then
                            If drToolMarksPart3Term1.Length > 0 Then
                                If IsDBNull(drToolMarksPart3Term1(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, False, 10, True, drToolMarksPart3Term1(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                                ' The overall grade is overwritten by each tool that has a mark
                                ' for the term, so the last such tool sets the value shown on the
                                ' Overall Discipline row.
                                overAllp3Term1Grade = drToolMarksPart3Term1(0).Item("OverAllGrade")

                            Else
                                ' A tool with no mark row for the term gets an empty cell, and the
                                ' overall grade keeps whatever it held before.
                                setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If
                        If hasTerm2 = True Then
                            If drToolMarksPart3Term2.Length > 0 Then
                                If IsDBNull(drToolMarksPart3Term2(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, False, 10, True, drToolMarksPart3Term2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                overAllp3Term2Grade = drToolMarksPart3Term2(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If
                        If hasTerm3 = True Then
                            If drToolMarksPart3Term3.Length > 0 Then
                                If IsDBNull(drToolMarksPart3Term3(0).Item("ToolGrade")) Then
                                    setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, False, 10, True, drToolMarksPart3Term3(0).Item("ToolGrade"), False, rgbColor, False)
                                End If

                                overAllp3Term3Grade = drToolMarksPart3Term3(0).Item("OverAllGrade")
                            Else
                                setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, False, 11, True, "", False, rgbColor, False)
                            End If
                        End If
                    Next
                    'Overall Discipline Subject
                    xRow = xRow + 1
                    ' The summary row uses the grades gathered above; a term that got neither a
                    ' tool mark nor a trial mark shows an empty string.
                    setCellValues(shXl, "C" & xRow, subjectEndCol & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                    If hasTerm1 = True Then
                        setCellValues(shXl, t1GradeCol & xRow, t1GradeCol & xRow, True, True, 10, True, overAllp3Term1Grade, False, rgbColor, False)
                    End If
                    If hasTerm2 = True Then
                        setCellValues(shXl, t2GradeCol & xRow, t2GradeCol & xRow, True, True, 10, True, overAllp3Term2Grade, False, rgbColor, False)
                    End If
                    If hasTerm3 = True Then
                        setCellValues(shXl, t3GradeCol & xRow, t3GradeCol & xRow, True, True, 10, True, overAllp3Term3Grade, False, rgbColor, False)
                    End If

                End If
            Next
            ' Moves one past the last Part 3 row; the grade description below measures its height
            ' from this row.
            xRow = xRow + 1
        End If
        ' The Part 3 stripe range ends here, which is one row past the last Part 3 row when Part 3
        ' has subjects.
        row_NO_OF_PART3_SUBJECTS = xRow

        'ALTERNATE FILL COLOR OF PART 2 AND PART 3 ROWS
        For xColorRow As Integer = part2StartRow + 1 To part2and3StartRowColor
            If xColorRow Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & xColorRow, strInnerBorder & xColorRow).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & xColorRow, strInnerBorder & xColorRow).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next
        ' Applies the same parity striping to the Part 3 rows below the Part 3 header.
        For xColorRow As Integer = row_PART3 + 1 To row_NO_OF_PART3_SUBJECTS
            If xColorRow Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & xColorRow, strInnerBorder & xColorRow).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & xColorRow, strInnerBorder & xColorRow).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next

        '====================================================================================================================================================
        'PRINT PART 4 SCHOLASTIC
        '====================================================================================================================================================

        If chkShowTools.Checked = True Then
            xRow = xRow + 1
            ' The orange marker cell and lavender column H match the other section headers, and H
            ' sits between the two captions.
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)
            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor, False)
            setCellValues(shXl, "I" & xRow, strInnerBorder & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor, False)
            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            Dim rowx As Integer = xRow
            ' The scholastic description box covers rows xRow to xRow + 2 with wrapping so the
            ' text fits.
            setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
            shXl.Range("C" & xRow, "H" & xRow + 2).WrapText = True
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            ' When the co-scholastic remarks box is checked, the remarks follow the grade
            ' description on a new line inside the same box.
            If chkCoSchoRemarks.Checked = False Then
                setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
            Else
                setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor, False)
            End If
            ' xRow now points at the last of the three description rows, which is the row returned
            ' below.
            xRow = xRow + 2
            rgbColor = "166,166,166"
            ' Lines run from column 9 (I) to 16 when the right edge is P, and to 17 otherwise;
            ' xlDrawLines takes column numbers.
            If strInnerBorder = "P" Then
                xlDrawLines(shXl, rowx, rowx + 2, 9, 16, 1, False, False, False, True, False, False, False, 2, rgbColor)
            Else
                xlDrawLines(shXl, rowx, rowx + 2, 9, 17, 1, False, False, False, True, False, False, False, 2, rgbColor)
            End If
            ' This branch returns here, so with tools shown the graph, remarks and result block
            ' further down are never reached.
            Return xRow
        Else
            'HERE PRINTING GRADE DESCRIPTION OF PART2 AND PART3
            'getting start and end row to find difference 
            Dim startRow_CoScholastic As Integer
            Dim endRow_CoScholastic As Integer
            Dim currentRow As Integer
            ' Without tools, the grade description sits to the right of the grade columns, from
            ' the header row down to the last co-scholastic row.
            startRow_CoScholastic = part2StartRow
            endRow_CoScholastic = xRow
            currentRow = startRow_CoScholastic
            Dim getRowDifference As Integer = 0
            'finding row difference if one row then zero
            getRowDifference = endRow_CoScholastic - 1 - startRow_CoScholastic
            Dim rseCount As Integer = 0
            Dim rseNo As Integer = 0
            ' A difference of 2 gives one row for the scholastic text and one for co-scholastic
            ' (rseCount 0). A difference of 1 makes the two texts share one row (rseNo 1). Above
            ' 2, scholastic takes two rows (rseCount 1) and co-scholastic the rest. A difference
            ' of 0 or less leaves both at 0 and takes the rseCount 0 path.
            If getRowDifference = 2 Then
                rseCount = 0
                rseNo = 2
            ElseIf getRowDifference = 1 Then
                rseNo = 1
                rseCount = 0
            ElseIf getRowDifference > 2 Then
                rseCount = 1
                rseNo = 3
            End If

            rgbColor = "177,160,199"
            ' The "Grade Description" caption starts one column right of the last term column. For
            ' example, termEndCol 9 puts it from column 10 to the right edge on the header row.
            setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & startRow_CoScholastic, strInnerBorder & startRow_CoScholastic, True, True, 10, True, "Grade Description", True, rgbColor, False)
            currentRow = currentRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "255,255,255"
            End If
            'IF CHECK BOX SHOW MARKS ONLY IS CHECKED THEN PUTTING PART2 GRADE SCHOLASTIC AND CO-SCHOLASTIC GRADE WITH PART 3
            If chkShowMarkOnly.Checked = True Then
                ' Stepped back so the block ends on the last content row; it is stepped forward
                ' again at the end of the branch.
                xRow = xRow - 1
                If chkCoSchoRemarks.Checked = False Then
                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                Else
                    'm is incremented value number of lines after each line
                    Dim m As Double
                    'ln is incremented value from 1 onward
                    Dim ln As Double
                    ' The threshold allows about 7 characters per column of the block. The loop
                    ' leaves the row at 15 + ⌊len/2⌋ × 0.5 points. For example, remarks of 200
                    ' characters with innerBorder 16 and termEndCol 9 exceed 49, and the row ends
                    ' at 15 + 100 × 0.5 = 65.
                    If gradeRemarks_Co_Scholastic.Length > ((innerBorder - termEndCol) * 7) Then
                        For ln = 1 To gradeRemarks_Co_Scholastic.Length / 2
                            m = 15 + (ln * 0.5)
                            shXl.Rows(currentRow).RowHeight = m
                        Next
                    ElseIf gradeValue_Co_Scholastic.Length > ((innerBorder - termEndCol) * 7) Then
                        For ln = 1 To gradeValue_Co_Scholastic.Length / 2
                            m = 15 + (ln * 0.5)
                            shXl.Rows(currentRow).RowHeight = m
                        Next
                    End If


                    ' Grade values and remarks go into one wrapped box, separated by a line break.
                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow,
                                  True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor, False)

                End If
                rgbColor = "166,166,166"
                ' Draws grey lines across the block; the With block below then rebuilds its outer
                ' edges.
                xlDrawLines(shXl, currentRow, xRow, termEndCol + 1, innerBorder, 1, False, False, False, False, False, False, False, 2, rgbColor)
                ' Clears every border of the block, then redraws only the left and right edges in
                ' grey, so the box is open at top and bottom and joins the rows above and below.
                With shXl.Range(getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow)
                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                    .Borders(XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                    .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                    .Borders(XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                    .Borders(XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                    .Borders(XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                End With
                shXl.Range(getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow).Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlLineStyleNone
                ' currentRow is not read again on this path; xRow moves back to the row after the
                ' block.
                currentRow = currentRow + 3
                xRow = xRow + 1
            Else
                If rseNo <> 1 Then
                    ' Depending on rseCount, the scholastic text gets one row (rseCount 0) or two
                    ' rows (rseCount 1). The co-scholastic text takes the rows left down to xRow −
                    ' 1.
                    If rseCount = 0 Then
                        'decreasing the height
                        If gradeValue_Scholastic.Length > 92 Then
                            Dim m As Integer
                            Dim ln As Double
                            For ln = 1 To gradeValue_Co_Scholastic.Length / 2
                                m = 18 + (ln * 0.5)
                            Next
                            shXl.Rows(currentRow).RowHeight = m
                        Else
                            shXl.Rows(currentRow).RowHeight = 14.25
                        End If
                    Else
                        shXl.Rows(currentRow).RowHeight = 14.25
                    End If

                    ' The scholastic box runs from currentRow to currentRow + rseCount.
                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & currentRow + rseCount, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
                    rgbColor = "166,166,166"

                    ' Same edge treatment as the co-scholastic box: no top, bottom or inner lines,
                    ' and grey left and right edges.
                    With shXl.Range(getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & currentRow + rseCount)
                        .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                        .Borders(XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                        .Borders(XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    End With
                    ' Removes the bottom edge again so nothing separates the scholastic box from
                    ' the co-scholastic box below it.
                    shXl.Range(getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & currentRow + rseCount).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlLineStyleNone
                    ' Moves past the scholastic box. For example, with rseCount 1 and a start at
                    ' 21, the co-scholastic box starts at 23.
                    currentRow = currentRow + 1 + rseCount
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If chkCoSchoRemarks.Checked = False Then
                        ' The co-scholastic box fills whatever rows remain down to the last
                        ' content row, xRow − 1.
                        setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
                    Else
                        'm is incremented value number of lines after each line
                        Dim m As Double
                        'ln is incremented value from 1 onward
                        Dim ln As Double
                        ' Same growth rule as the show-marks-only case, applied to the first row
                        ' of the co-scholastic box.
                        If gradeRemarks_Co_Scholastic.Length > ((innerBorder - termEndCol) * 7) Then
                            For ln = 1 To gradeRemarks_Co_Scholastic.Length / 2
                                m = 15 + (ln * 0.5)
                                shXl.Rows(currentRow).RowHeight = m
                            Next
                        ElseIf gradeValue_Co_Scholastic.Length > ((innerBorder - termEndCol) * 7) Then
                            For ln = 1 To gradeValue_Co_Scholastic.Length / 2
                                m = 15 + (ln * 0.5)
                                shXl.Rows(currentRow).RowHeight = m
                            Next
                        End If


                        setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow - 1,
                                      True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor, False)

                    End If
                    rgbColor = "166,166,166"
                    xlDrawLines(shXl, currentRow, xRow - 1, termEndCol + 1, innerBorder, 1, True, False, False, False, False, False, False, 2, rgbColor)

                    With shXl.Range(getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow - 1)
                        .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                        .Borders(XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                        .Borders(XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    End With
                    ' currentRow is not read again after this point.
                    currentRow = currentRow + 1
                ElseIf rseNo = 1 Then
                    'only one row available, scholastic and co-scholastic descriptions share it
                    Dim gradeDescription As String = ""
                    Dim ln As Double
                    ' Scholastic text, co-scholastic text and, if requested, the co-scholastic
                    ' remarks are joined by line breaks into one wrapped cell.
                    gradeDescription = gradeValue_Scholastic
                    If chkCoSchoRemarks.Checked = False Then
                        gradeDescription = gradeDescription & vbNewLine & gradeValue_Co_Scholastic
                        ' The row height ends at 30 + ⌊len/2⌋ × 0.5 points, or 35 with remarks.
                        ' For example, a 121-character combined text without remarks gives 30 + 60
                        ' × 0.5 = 60.
                        If gradeDescription <> "" And gradeDescription.Contains(vbNewLine) Then
                            For ln = 1 To gradeDescription.Length / 2
                                shXl.Rows(currentRow).RowHeight = 30 + (ln * 0.5)
                            Next
                        End If
                    ElseIf chkCoSchoRemarks.Checked = True Then
                        gradeDescription = gradeDescription & vbNewLine & gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic
                        If gradeDescription <> "" And gradeDescription.Contains(vbNewLine) Then
                            For ln = 1 To gradeDescription.Length / 2
                                shXl.Rows(currentRow).RowHeight = 35 + (ln * 0.5)
                            Next
                        End If
                    End If
                    ' Both descriptions go into the single row under the caption, ending at xRow −
                    ' 1.
                    setCellValues(shXl, getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow - 1, True, False, 10, False, gradeDescription, True, rgbColor, False)
                    xlDrawLines(shXl, currentRow, xRow - 1, termEndCol + 1, innerBorder, 1, True, False, False, False, False, False, False, 2, rgbColor)

                    With shXl.Range(getExcelColumnChar(termEndCol + 1) & currentRow, strInnerBorder & xRow - 1)
                        .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                        .Borders(XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                        .Borders(XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    End With
                End If
            End If
        End If

        ' The chart, remarks and result blocks are reached only when tools are hidden, because the
        ' tools branch has already returned.
        If chkShowTools.Checked = False Then
            If chkGraph.Checked = True Then
                ' A right edge at column 19 or beyond gives the chart 8 columns from the edge, and
                ' anything narrower gives 6. For example, innerBorder 16 gives 6, so the header
                ' runs from D to column 10.
                If innerBorder - 4 >= 15 Then
                    graphWidth = 8
                ElseIf innerBorder - 4 <= 12 Or innerBorder - 4 < 15 Then
                    graphWidth = 6
                End If
                ' The graph header goes on the row just after the co-scholastic section, with the
                ' same orange marker and lavender caption as the other sections.
                shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177, 160, 199"
                'D2ROW
                setCellValues(shXl, "D" & xRow, getExcelColumnChar(innerBorder - graphWidth) & xRow, True, True, 11, False, "Performance Graph", False, rgbColor, False)
                ' The remarks header later reuses this row, so Remarks sits to the right of
                ' Performance Graph.
                remarksRow = xRow
                xRow = xRow + 1
                ' This row becomes the chart area; its height is the placeholder height in
                ' centimetres, converted to points by Excel.
                shXl.Rows(xRow).RowHeight = appXL.CentimetersToPoints(Val(txtGraphHeightPholder.Text))

                Dim dtTermWiseGraphData As New DataTable
                Dim graphTerms() As String
                ' Term ids for the chart come from the Tag of the graph term combo and are handled
                ' in that order, so subjects of earlier terms come first in the chart data.
                graphTerms = Split(cboTermGraph.Tag, ",")
                For Each st As String In graphTerms
                    If st = gcnstTerm1Id Then
                        Dim drowTermData() As DataRow
                        drowTermData = dtGraph.Select("TermId=" & gcnstTerm1Id)
                        If drowTermData.Length > 0 Then
                            ' The first non-empty term result is copied with CopyToDataTable to
                            ' take the schema of dtGraph; later terms are appended with ImportRow
                            ' into that table.
                            If dtTermWiseGraphData.Columns.Count = 0 Then
                                dtTermWiseGraphData = drowTermData.CopyToDataTable
                            Else
                                For Each dr In drowTermData
                                    dtTermWiseGraphData.ImportRow(dr)
                                Next
                            End If
                        End If
                    ElseIf st = gcnstTerm2Id Then
                        Dim drowTermData() As DataRow
                        drowTermData = dtGraph.Select("TermId=" & gcnstTerm2Id)
                        If drowTermData.Length > 0 Then
                            If dtTermWiseGraphData.Columns.Count = 0 Then
                                dtTermWiseGraphData = drowTermData.CopyToDataTable
                            Else
                                For Each dr In drowTermData
                                    dtTermWiseGraphData.ImportRow(dr)

                                Next
                            End If
                        End If
                    ElseIf st = gcnstTerm3Id Then
                        Dim drowTermData() As DataRow
                        drowTermData = dtGraph.Select("TermId=" & gcnstTerm3Id)
                        If drowTermData.Length > 0 Then
                            If dtTermWiseGraphData.Columns.Count = 0 Then
                                dtTermWiseGraphData = drowTermData.CopyToDataTable
                            Else
                                For Each dr In drowTermData
                                    dtTermWiseGraphData.ImportRow(dr)
                                Next
                            End If
                        End If
                    End If
                Next


                imgNo += 1
                'Putting Heading of chart Data
                Dim firstRowOfChart As Long = xChartRow
                shXL2.Cells(xChartRow, 2).Value = "Class Avg. %"
                shXL2.Cells(xChartRow, 3).Value = "Class Top %"
                shXL2.Cells(xChartRow, 4).Value = "Student %"
                'Putting Values of chart Data
                For n1 As Integer = 0 To dtTermWiseGraphData.Rows.Count - 1
                    xChartRow += 1
                    shXL2.Cells(xChartRow, 1).Value = dtTermWiseGraphData.Rows(n1).Item("SubjectName")
                    shXL2.Cells(xChartRow, 2).Value = dtTermWiseGraphData.Rows(n1).Item("AvgPer")
                    shXL2.Cells(xChartRow, 3).Value = dtTermWiseGraphData.Rows(n1).Item("MaxPer")
                    shXL2.Cells(xChartRow, 4).Value = dtTermWiseGraphData.Rows(n1).Item("MarkInPer")
                Next
                Dim subjectCount As Integer
                ' When there are fewer than five subject rows, blank rows are added. For example,
                ' 2 rows give subjectCount 1 and four blanks from 1 to 4, so the chart range has 7
                ' rows including the heading.
                subjectCount = dtTermWiseGraphData.Rows.Count - 1
                If subjectCount < 4 Then
                    For xc As Integer = subjectCount To 4
                        xChartRow += 1
                        shXL2.Cells(xChartRow, 1).Value = ""
                        shXL2.Cells(xChartRow, 2).Value = ""
                        shXL2.Cells(xChartRow, 3).Value = ""
                        shXL2.Cells(xChartRow, 4).Value = ""
                    Next
                End If
                Dim lastRowOfChart As Long = xChartRow
                ' Leaves the cursor one past this chart's data so the next chart starts on a fresh
                ' row.
                xChartRow += 1
                Dim xlCharts As Excel.ChartObjects
                xlCharts = shXl.ChartObjects
                Dim xlObj As Excel.ChartObject
                Dim xlChart As Excel.Chart
                'If actual Height and width CHanges from picture then following coding used
                If Not txtGraphWidth.Modified Then
                    txtGraphWidth.Text = innerBorder - graphWidth
                End If
                ' The chart's top is the top of the graph row, so it sits under the Performance
                ' Graph header; left, width and height come from the centimetre text boxes.
                xlObj = xlCharts.Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), CDbl(shXl.Cells(xRow, 3).Top), appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                xlChart = xlObj.Chart
                Dim cellRange As Excel.Range
                ' Column A gives the categories and B:D the three series, with the heading row as
                ' the series names.
                cellRange = shXL2.Range("A" & firstRowOfChart, "D" & lastRowOfChart)
                xlChart.SetSourceData(Source:=cellRange)
                xlChart.ChartType = Excel.XlChartType.xlColumnClustered

                Dim valAxis As Excel.Axis
                ' Fixes the value axis at 0 to 100 so bars of different students compare on the
                ' same percentage scale.
                valAxis = xlObj.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                valAxis.MinimumScale = 0
                valAxis.MaximumScale = 100

                ' In pattern mode all three series share one brown colour and are told apart by
                ' their Excel fill-pattern codes.
                If rdbPattern.Checked Then
                    If dtGraph.Rows.Count > 0 Then
                        xlChart.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                        xlChart.SeriesCollection(1).Interior.Pattern = 14
                        xlChart.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                        xlChart.SeriesCollection(2).Interior.Pattern = 12
                        xlChart.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                        xlChart.SeriesCollection(3).Interior.Pattern = 10
                    End If
                End If

            End If
        End If


        ' A 2.25-point spacer row separates the section above from what follows.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = 2.25
        'REMARKS PRINTING
        If showRemarks Then
            ' The remarks box keeps one column less from the right edge than the chart: 7 instead
            ' of 8, or 5 instead of 6. It therefore starts one column right of where the graph
            ' header ends. For example, innerBorder 16 gives 5, so the box starts at column 11.
            If innerBorder - 4 >= 15 Then
                graphWidth = 7
            ElseIf innerBorder - 4 <= 12 Or innerBorder - 4 < 15 Then
                graphWidth = 5
            End If
            rgbColor = "177, 160, 199"
            'D2ROW
            xRow = remarksRow
            setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, True, 11, False, "Remarks", False, rgbColor, False)
            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            If Me.showRemarks Then
                ' With the remarks checkbox cleared, an empty box of the same size is still drawn.
                If chkRemarks.Checked = False Then
                    setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                ElseIf rdbFromRemarksEntry.Checked = True Then

                    If dtRemarks.Rows.Count > 0 Then
                        setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, termRemarks, True, rgbColor, False)
                    Else
                        setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If

                ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = False Then

                    termGrade_Remarks = ""
                    Dim arrTerms() As String
                    ' Terms follow the order of the Tag of the remark term combo.
                    arrTerms = Split(cboTermRemark.Tag, ",")
                    Dim drGradeRemarks() As DataRow
                    For Each strTerms As String In arrTerms
                        If strTerms = gcnstTerm1Id Then
                            ' The grade name is passed through mdlGeneral.strSQL to form the
                            ' literal in the GradeName filter.
                            drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & mdlGeneral.strSQL(t1terminalGrandGradeName))
                            If drGradeRemarks.Length > 0 Then
                                If Not IsDBNull(drGradeRemarks(0).Item("GradeRemarks")) Then
                                    If Not String.IsNullOrEmpty(drGradeRemarks(0).Item("GradeRemarks").ToString) Then
                                        ' Each term adds "TERM n :- grade : remark" followed by
                                        ' four spaces, and a term with no remark adds nothing.
                                        termGrade_Remarks += "TERM 1 :- " & drGradeRemarks(0).Item("GradeName") & " : " & drGradeRemarks(0).Item("GradeRemarks") & "    "
                                    End If
                                End If
                            End If

                        ElseIf strTerms = gcnstTerm2Id Then
                            drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & mdlGeneral.strSQL(t2terminalGrandGradeName))
                            If drGradeRemarks.Length > 0 Then
                                If Not IsDBNull(drGradeRemarks(0).Item("GradeRemarks")) Then
                                    If Not String.IsNullOrEmpty(drGradeRemarks(0).Item("GradeRemarks").ToString) Then
                                        termGrade_Remarks += "TERM 2 :- " & drGradeRemarks(0).Item("GradeName") & " : " & drGradeRemarks(0).Item("GradeRemarks") & "    "
                                    End If
                                End If
                            End If
                        ElseIf strTerms = gcnstTerm3Id Then
                            drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & mdlGeneral.strSQL(t3terminalGrandGradeName))
                            If drGradeRemarks.Length > 0 Then
                                If Not IsDBNull(drGradeRemarks(0).Item("GradeRemarks")) Then
                                    If Not String.IsNullOrEmpty(drGradeRemarks(0).Item("GradeRemarks").ToString) Then
                                        termGrade_Remarks += "TERM 3 :- " & drGradeRemarks(0).Item("GradeName") & " : " & drGradeRemarks(0).Item("GradeRemarks") & "    "
                                    End If
                                End If
                            End If
                        End If
                    Next
                    setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)
                ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkAvoidGrade.Checked = True Then

                    termGrade_Remarks = ""
                    Dim drGradeRemarks() As DataRow
                    ' getGrade turns the overall percentage into a grade name, which is then
                    ' matched against GradeName.
                    drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & mdlGeneral.strSQL(getGrade(overallTermTotalPer)))
                    If Not IsDBNull(drGradeRemarks(0).Item("GradeRemarks")) Then
                        termGrade_Remarks = drGradeRemarks(0).Item("GradeRemarks")
                        setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)
                    Else
                        setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If
                ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkShowOnlyGrade.Checked = False Then

                    termGrade_Remarks = ""
                    Dim drGradeRemarks() As DataRow
                    drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & mdlGeneral.strSQL(getGrade(overallTermTotalPer)))
                    If Not IsDBNull(drGradeRemarks(0).Item("GradeRemarks")) Then
                        termGrade_Remarks = drGradeRemarks(0).Item("GradeRemarks")
                        setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)
                    Else
                        setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If
                ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked = True And chkShowOnlyGrade.Checked = True And chkAvoidGrade.Checked = False Then

                    termGrade_Remarks = ""
                    Dim drGradeRemarks() As DataRow
                    drGradeRemarks = dtRemarksFromGrade.Select("GradeName=" & mdlGeneral.strSQL(getGrade(overallTermTotalPer)))
                    If Not IsDBNull(drGradeRemarks(0).Item("GradeRemarks")) Then
                        termGrade_Remarks = drGradeRemarks(0).Item("GradeRemarks")
                        setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor, False)
                    Else
                        setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If

                Else
                    ' Any other state still draws an empty remarks box.
                    setCellValues(shXl, getExcelColumnChar(innerBorder - graphWidth) & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor, False)
                End If


            End If
        End If

        ' The result block adds a thin spacer, a "Result" header from D to the right edge and the
        ' promotional remark text on the row below.
        If chkPromotionalRemarks.Checked Then
            '===============================================================
            'CODING FOR PRINTING PROMOTIONAL REMARKS		
            '===============================================================
            Dim promRemarks As String
            ' Remarks come from getPromotionalRemarks for this admission number.
            promRemarks = getPromotionalRemarks(admNo)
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
            setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, promRemarks, True, rgbColor, False)
        End If

        ' Without the result block, the returned row is still moved down one, so the caller starts
        ' below the last row written here.
        If chkPromotionalRemarks.Checked = False Then
            xRow = xRow + 1
        End If

        ' Returns the last row used; for the result block that is the row holding the promotional
        ' remarks.
        part2OrPart3TermCustomLandScape = xRow
    End Function
End Class
