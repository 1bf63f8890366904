' Writes the Co-Scholastic (Part 2) and Discipline (Part 3) sections of one student's term report
' card into an Excel worksheet. It then adds grade descriptions: below both sections, with an
' optional column chart, when tools are shown, or otherwise in a panel to the right of the section
' rows. Rows come from form-level DataTables filtered by trial, subject, tool and admission
' number, and the form's check boxes choose tools, fill colour, remarks, mark-only layout and
' chart. The current row travels through xRow and the end row is returned to the caller. Form
' fields such as rgbColor, termEndCol, chartRowMark's companions part2EndingRow, xChartRow and
' imgNo are updated along the way. Chart source data is written into the second worksheet at
' xChartRow, which advances so that successive calls stack their data blocks.
Imports RALLEREL.mdlExcel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' shXl receives the report rows and shXL2 receives chart source data. xRow is the last row the
    ''' caller used. strInnerBorder is the letter of the rightmost report column and bounds every
    ''' fill, merge and border drawn here. The return value is the row the caller continues from.
    ''' </summary>
    Private Function part2OrPart3(ByVal shXl As Microsoft.Office.Interop.Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, ByVal strInnerBorder As String, ByVal shXL2 As Microsoft.Office.Interop.Excel.Worksheet) As Integer

        Dim relatedToolRow() As DataRow
        Dim relatedMarkRow() As DataRow
        Dim part2EndRow As Integer
        Dim chartRowMark2 As Integer
        Dim part3TotalMarks As Double
        Dim part3MaxMarks As Double
        Dim blnTool As Boolean = False
        Dim relatedGelement() As DataRow
        Dim relatedRelationRow() As DataRow
        Dim chartRowMark As Integer
        Dim part3EndRow As Integer
        Dim totalClassMark As Double
        Dim totalPercentageClassMark As Double
        Dim totOverallPercentage As Double
        Dim firstMark As Double
        Dim secondMark As Double
        Dim rowDataStartTodiscipline As Integer
        Dim strTermName As String = "Grade"
        ' The term label comes from the comma-separated ids in the combo's Tag. The three checks
        ' run in order, so the later term wins: a Tag holding both the Term1 and Term2 ids gives
        ' "Term2", and a Tag holding none of them leaves "Grade".
        Dim subrelationId() As String = Split(cbocoScholasticTerm.Tag, ",")
        If subrelationId.Contains(gcnstTerm1Id) Then strTermName = "Term1"
        If subrelationId.Contains(gcnstTerm2Id) Then strTermName = "Term2"
        If subrelationId.Contains(gcnstTerm3Id) Then strTermName = "Term3"
        strTermName = strTermName
        ' Moves past the caller's last row so the section starts on a fresh row.
        xRow = xRow + 1


        Dim part2overallFirstMAx As Double
        Dim part2overallSecondMAx As Double
        Dim part2overallThirdMAx As Double

        Dim part3overallFirstMAx As Double
        Dim part3overallSecondMAx As Double
        Dim part3overallThirdMAx As Double

        If dtPart2Subjects.Rows.Count > 0 Then
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor)
            chartRowMark = xRow
            shXl.Rows(xRow).RowHeight = "15.75"
            shXl.Range("D" & xRow, "P" & xRow).Interior.Color = RGB(177, 160, 199)
            setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, strTermName, False, rgbColor)
            termEndCol = 7
            rowDataStartTodiscipline = xRow
        End If


        ' Set to the current row whether or not a header was written. Banding and the description
        ' panel both start one row below it. When Part 2 is empty, this is the row where the Part
        ' 3 header will be placed, because no separator row is added in that case.
        rowDataStartTodiscipline = xRow
        Dim part2TotalMarks As Double
        Dim part2MaxMarks As Double
        If dtPart2Subjects.Rows.Count > 0 Then
            ' Each subject yields one row, with its name merged across C to F and its grade in G.
            ' When tools are shown for the subject, one indented row per tool follows.
            For i As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                'Check if tools are displayed

                If chkShowTools.Checked = True Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        relatedToolRow = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & "And SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId"))
                        If relatedToolRow.Length > 0 Then
                            If relatedToolRow(0)("ShowToolInReportCard") = "Y" Then
                                blnTool = True
                            Else
                                blnTool = False
                            End If
                        Else
                            blnTool = False
                        End If
                    Else
                        blnTool = False
                    End If
                Else
                    blnTool = False
                End If

                ' admNo is concatenated without quotes, so the filter expects a numeric
                ' AdmissionNo. Only the first matching row supplies the grade.
                relatedMarkRow = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo)
                xRow = xRow + 1
                Dim strLength As Integer = CStr(dtPart2Subjects.Rows(i)("SubjectName")).Length
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                shXl.Rows(xRow).RowHeight = "14.25"
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart2Subjects.Rows(i)("SubjectName"), False, rgbColor)
                ' A DBNull grade and a missing mark row both still write an empty G cell, so the
                ' row receives its formatting either way.
                If relatedMarkRow.Length > 0 Then
                    If IsDBNull(relatedMarkRow(0)("OverAllGrade")) Then
                        setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, "", False, rgbColor)
                    Else
                        setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, relatedMarkRow(0)("OverAllGrade"), False, rgbColor)
                    End If
                Else
                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor)
                End If
                ' relatedToolRow still holds the rows selected above for this same subject,
                ' because blnTool is True only when that select ran in this iteration.
                If blnTool = True Then
                    For j As Integer = 0 To relatedToolRow.Length - 1
                        ' Each tool's grade is looked up by tool, student and subject. A missing
                        ' row or a DBNull grade prints a blank.
                        relatedRelationRow = dtPart2ToolMarks.Select("ToolId=" & relatedToolRow(j)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId"))
                        xRow = xRow + 1

                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            ' Tool rows get a lavender fill here. When fill is on, the banding
                            ' pass further down repaints C to strInnerBorder on every Part 2 row
                            ' by row parity.
                            rgbColor = "231, 227, 241"
                        End If
                        Dim strElementLength As Integer = CStr(relatedToolRow(j)("ToolName")).Length
                        shXl.Rows(xRow).RowHeight = "14.25"
                        shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = False
                        ' The three leading spaces indent the tool under its subject, and turning
                        ' wrap off keeps the row at its fixed height.
                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & relatedToolRow(j)("ToolName"), False, rgbColor)

                        If relatedRelationRow.Length > 0 Then
                            If IsDBNull(relatedRelationRow(0)("ToolGrade")) Then
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor)
                            Else
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, relatedRelationRow(0)("ToolGrade"), False, rgbColor)
                            End If

                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor)
                        End If

                    Next j
                End If
            Next i

        End If
        ' part2xRow is the last row written for Part 2 and ends the first banding range. The form
        ' field part2EndingRow is set one row below it.
        Dim part2xRow As Integer = xRow
        part2EndingRow = xRow + 1

        '' Below calculation for part 2 end

        Dim blnToolPart3 As Boolean = False
        Dim overallPart3Grade As String
        Dim part3_startRowTodiscipline As Integer

        ' A blank separator row is added only when Part 2 was printed.
        If dtPart2Subjects.Rows.Count > 0 Then
            xRow = xRow + 1
        End If

        ' With Part 2 above it, the Part 3 header is only a title across D to H (tools shown) or D
        ' to G, and it reuses Part 2's term heading and chartRowMark. Without Part 2, this header
        ' takes the full role of the section header: it gets the term name in G, a lavender band
        ' across D to P, and chartRowMark. Both tool branches do the same thing there.
        If dtPart3Subjects.Rows.Count > 0 And dtPart2Subjects.Rows.Count > 0 Then
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            If chkShowTools.Checked = True Then
                setCellValues(shXl, "D" & xRow, "H" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor)
            Else
                setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor)
            End If

        ElseIf dtPart3Subjects.Rows.Count > 0 And dtPart2Subjects.Rows.Count = 0 Then

            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            If chkShowTools.Checked = True Then
                setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor)
                chartRowMark = xRow
                shXl.Rows(xRow).RowHeight = "15.75"
                shXl.Range("D" & xRow, "P" & xRow).Interior.Color = RGB(177, 160, 199)
                setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, strTermName, False, rgbColor)
                termEndCol = 7
            Else
                setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor)
                chartRowMark = xRow
                shXl.Rows(xRow).RowHeight = "15.75"
                shXl.Range("D" & xRow, "P" & xRow).Interior.Color = RGB(177, 160, 199)
                setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, strTermName, False, rgbColor)
                termEndCol = 7
            End If
        End If
        ' Marks the first Part 3 data row, which starts the second banding range. It is set even
        ' when there are no Part 3 subjects.
        part3_startRowTodiscipline = xRow + 1


        Dim totPart2Mark As Double
        Dim totPart2MaxMark As Double
        Dim part2OverAllGrade As String
        ' Each Part 3 subject prints either one row with its overall grade or, when tools are
        ' shown, one row per tool followed by an "Overall Discipline" row.
        If dtPart3Subjects.Rows.Count > 0 Then
            For i As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked = True Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        ' Unlike Part 2, Part 3 tools are matched by TrialId only, and their marks
                        ' below are matched by ToolId and AdmissionNo without a subject.
                        relatedToolRow = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId"))
                        If relatedToolRow.Length > 0 Then
                            If relatedToolRow(0)("ShowToolInReportCard") = "Y" Then
                                blnToolPart3 = True
                            Else
                                blnToolPart3 = False
                            End If
                        Else
                            blnToolPart3 = False
                        End If
                    Else
                        blnToolPart3 = False
                    End If
                Else
                    blnToolPart3 = False
                End If

                If blnToolPart3 = False Then
                    relatedMarkRow = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo)
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart3Subjects.Rows(i)("SubjectName"), False, rgbColor)
                    If relatedMarkRow.Length > 0 Then
                        If IsDBNull(relatedMarkRow(0)("OverAllGrade")) Then
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor)
                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, relatedMarkRow(0)("OverAllGrade"), False, rgbColor)
                        End If

                    Else
                        setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, False, "", False, rgbColor)
                    End If
                Else
                    overallPart3Grade = ""
                    ' When the tool marks hold no rows for any of the selected terms (the Tag list
                    ' inside the IN clause), the overall grade is taken from the trial mark row
                    ' instead. A DBNull grade there becomes an empty string.
                    If dtPart3ToolMarks.Select("TermId IN (" & cbocoScholasticTerm.Tag & ")").Length = 0 Then
                        relatedMarkRow = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo)
                        If relatedMarkRow.Length > 0 Then
                            overallPart3Grade = IIf(IsDBNull(relatedMarkRow(0)("OverAllGrade")), "", relatedMarkRow(0)("OverAllGrade"))
                        End If
                    End If

                    For j As Integer = 0 To relatedToolRow.Length - 1
                        relatedRelationRow = dtPart3ToolMarks.Select("ToolId=" & relatedToolRow(j)("ToolId") & " And AdmissionNo=" & admNo)
                        xRow = xRow + 1
                        Dim strElement As String = relatedToolRow(j)("ToolName")
                        shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = False
                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & relatedToolRow(j)("ToolName"), False, rgbColor)

                        If relatedRelationRow.Length > 0 Then
                            If IsDBNull(relatedRelationRow(0)("ToolGrade")) Then
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor)
                            Else
                                setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 10, True, relatedRelationRow(0)("ToolGrade"), False, rgbColor)
                            End If
                            ' Every tool that has a mark row replaces the overall grade, so the
                            ' last such tool, in relatedToolRow order, decides the "Overall
                            ' Discipline" value. If no tool has a mark row, the fallback from the
                            ' trial row, or a blank, remains.
                            overallPart3Grade = relatedRelationRow(0)("OverAllGrade")
                        Else
                            setCellValues(shXl, "G" & xRow, "G" & xRow, True, False, 11, True, "", False, rgbColor)
                        End If

                    Next

                    ' Each tooled subject is closed by its "Overall Discipline" row.
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor)
                    setCellValues(shXl, "G" & xRow, "G" & xRow, True, True, 10, True, overallPart3Grade, False, rgbColor)
                End If
            Next i
            ' part3EndRow ends up one row past the last Part 3 row, so the banding loop also
            ' paints that row. When there are no Part 3 subjects, part3EndRow stays 0 and the
            ' second banding loop does not run.
            xRow = xRow + 1
            part3EndRow = xRow
        End If
        'Border start
        For i As Integer = rowDataStartTodiscipline + 1 To part2xRow
            If i Mod 2 = 0 Then
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next

        For i As Integer = part3_startRowTodiscipline To part3EndRow
            If i Mod 2 = 0 Then
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & i, strInnerBorder & i).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next i

        'Border end
        Dim GraphEndRow As Integer

        ' With tools shown, the descriptions go below both parts as a header row plus a three-row
        ' block. Otherwise they go into a panel in columns H to strInnerBorder beside the Part 2
        ' and Part 3 rows.
        If chkShowTools.Checked = True Then

            xRow = xRow + 1

            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)
            rgbColor = "177, 160, 199"
            'Right side Gradevalue & Learning
            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor)
            setCellValues(shXl, "I" & xRow, strInnerBorder & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor)

            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            Dim originalxRow As Integer = xRow
            ' The scholastic description is merged over C to H across three rows with wrapping, so
            ' long text flows downward.
            setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor)
            shXl.Range("C" & xRow, "H" & xRow + 2).WrapText = True
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            ' With remarks on, the middle of the three rows grows with the text. Remarks of
            ' exactly 35 characters give a height of 35. For longer remarks the loop keeps the
            ' height from its last step, which is 15 plus 0.5 times the whole part of length/2: 50
            ' characters end at i = 25, giving 27.5. The value's length is used only when the
            ' remarks are shorter than 35.
            If chkCoSchoRemarks.Checked = False Then
                setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
            Else
                If gradeRemarks_Co_Scholastic.Length = 35 Then
                    shXl.Rows(originalxRow + 1).RowHeight = "35"
                ElseIf gradeRemarks_Co_Scholastic.Length > 35 Then
                    For i As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                        shXl.Rows(originalxRow + 1).RowHeight = 15 + (i * 0.5)
                    Next
                ElseIf gradeValue_Co_Scholastic.Length > 35 Then
                    For i As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                        shXl.Rows(originalxRow + 1).RowHeight = 15 + (i * 0.5)
                    Next
                End If
                setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor)
            End If
            ' Moves xRow to the last row of the three-row block. This is the row later returned on
            ' this path.
            xRow = xRow + 2
            rgbColor = "166,166,166"
            'Draw graph here
            If strInnerBorder = "P" Then

            End If
            ' The chart is drawn only when co-scholastic subjects, tools and the graph option are
            ' all checked.
            If chkShowCo_Scholastic_Subjects.Checked = True And chkShowTools.Checked = True Then
                If chkGraph.Checked = True Then
                    shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                    rgbColor = "177, 160, 199"
                    setCellValues(shXl, "I" & chartRowMark, strInnerBorder & chartRowMark, True, True, 11, False, "Performance Graph", False, rgbColor)
                    chartRowMark = chartRowMark + 1
                    Dim dtGraphClass As New DataTable
                    ' Chart rows are gathered term by term in cboTermGraph.Tag order. The first
                    ' term with rows creates the table with dtGraph's columns through
                    ' CopyToDataTable, and later terms are appended with ImportRow. Ids matching
                    ' none of the three term constants add nothing. If no term matches,
                    ' dtGraphClass stays empty with no columns.
                    Dim strTermIds() As String = Split(cboTermGraph.Tag, ",")
                    For Each catchRow As String In strTermIds
                        If CDbl(catchRow) = gcnstTerm1Id Then
                            Dim relatedRowsTerm1() As DataRow = dtGraph.Select("TermId=" & gcnstTerm1Id)
                            If relatedRowsTerm1.Length > 0 Then
                                If dtGraphClass.Columns.Count = 0 Then
                                    dtGraphClass = relatedRowsTerm1.CopyToDataTable
                                Else
                                    For Each drRow As DataRow In relatedRowsTerm1
                                        dtGraphClass.ImportRow(drRow)
                                    Next
                                End If
                            End If
                        ElseIf CDbl(catchRow) = gcnstTerm2Id Then
                            Dim relatedRowsTerm2() As DataRow = dtGraph.Select("TermId=" & gcnstTerm2Id)
                            If relatedRowsTerm2.Length > 0 Then
                                If dtGraphClass.Columns.Count = 0 Then
                                    dtGraphClass = relatedRowsTerm2.CopyToDataTable
                                Else
                                    For Each drRow As DataRow In relatedRowsTerm2
                                        dtGraphClass.ImportRow(drRow)
                                    Next
                                End If
                            End If
                        ElseIf CDbl(catchRow) = gcnstTerm3Id Then
                            Dim relatedRowsTerm3() As DataRow = dtGraph.Select("TermId=" & gcnstTerm3Id)
                            If relatedRowsTerm3.Length > 0 Then
                                If dtGraphClass.Columns.Count = 0 Then
                                    dtGraphClass = relatedRowsTerm3.CopyToDataTable
                                Else
                                    For Each drRow As DataRow In relatedRowsTerm3
                                        dtGraphClass.ImportRow(drRow)
                                    Next
                                End If

                            End If
                        End If
                    Next
                    imgNo += 1
                    ' xChartRow, a form field, is the next free row on shXL2. This header row
                    ' names the three series in B to D and leaves A blank above the subject names,
                    ' which act as category labels.
                    Dim intXrowSchoDataStart As Long = xChartRow 'Note: xChartRow is for graphData start row no.
                    shXL2.Cells(xChartRow, 2).Value = "Class Avg.%"
                    shXL2.Cells(xChartRow, 3).Value = "Class Top %"
                    shXL2.Cells(xChartRow, 4).Value = "Student %"

                    ' Each subject gets one row: name, class average, class top, and the student's
                    ' percentage.
                    For i As Integer = 0 To dtGraphClass.Rows.Count - 1 'MAX 4 are allowed
                        xChartRow += 1
                        shXL2.Cells(xChartRow, 1).Value = dtGraphClass.Rows(i)("SubjectName")
                        shXL2.Cells(xChartRow, 2).Value = dtGraphClass.Rows(i)("AvgPer")
                        shXL2.Cells(xChartRow, 3).Value = dtGraphClass.Rows(i)("MaxPer")
                        shXL2.Cells(xChartRow, 4).Value = dtGraphClass.Rows(i)("MarkInPer")

                    Next
                    ' Pads with blank rows. Up to four subjects give six data rows in total: with
                    ' 2 subjects, totalGraphLenth is 1 and the loop from 1 to 4 adds four blanks,
                    ' while zero subjects give six blanks. Five or more subjects get no padding.
                    Dim totalGraphLenth As Integer = dtGraphClass.Rows.Count - 1
                    If totalGraphLenth < 4 Then
                        For i As Integer = totalGraphLenth To 4
                            xChartRow += 1
                            shXL2.Cells(xChartRow, 1).Value = ""
                            shXL2.Cells(xChartRow, 2).Value = ""
                            shXL2.Cells(xChartRow, 3).Value = ""
                            shXL2.Cells(xChartRow, 4).Value = ""
                        Next
                    End If


                    Dim intXrowSchoDataEnd As Long = xChartRow
                    ' Steps xChartRow past the block, so the next chart's data begins on the
                    ' following row of shXL2.
                    xChartRow += 1

                    Dim chartObject As Excel.ChartObject
                    Dim newChart As Excel.Chart
                    ' Left, width and height are read from the text boxes in centimetres and
                    ' converted to points; Val gives 0 for non-numeric text. The top is taken from
                    ' the chartRowMark row, so the chart starts level with the first row below the
                    ' section header.
                    chartObject = CType(shXl.ChartObjects, Excel.ChartObjects).Add(appXL.CentimetersToPoints(Val(txtGraphLeft.Text)), shXl.Cells(chartRowMark, 3).Top, appXL.CentimetersToPoints(Val(txtGraphWidth.Text)), appXL.CentimetersToPoints(Val(txtGraphHeight.Text)))
                    newChart = chartObject.Chart
                    Dim chartRange As Excel.Range
                    chartRange = shXL2.Range("A" & intXrowSchoDataStart, "D" & intXrowSchoDataEnd)
                    newChart.SetSourceData(Source:=chartRange)
                    newChart.ChartType = Excel.XlChartType.xlColumnClustered
                    ' The value axis is fixed at 0 to 100 because all three series are
                    ' percentages, so every student's chart uses the same scale.
                    With CType(chartObject.Chart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary), Excel.Axis)
                        .MinimumScale = 0
                        .MaximumScale = 100
                    End With
                    ' With the pattern option, the three series share one dark colour and are told
                    ' apart only by three different fill pattern codes.
                    If rdbPattern.Checked = True Then
                        newChart.SeriesCollection(1).Interior.Color = RGB(151, 71, 6)
                        newChart.SeriesCollection(1).Interior.Pattern = 14
                        newChart.SeriesCollection(2).Interior.Color = RGB(151, 71, 6)
                        newChart.SeriesCollection(2).Interior.Pattern = 12
                        newChart.SeriesCollection(3).Interior.Color = RGB(151, 71, 6)
                        newChart.SeriesCollection(3).Interior.Pattern = 10
                    End If
                End If
            End If

            GraphEndRow = xRow
        Else
            'Grade Description merging of multiple Data
            Dim mergeRowOffset As Integer = 0
            Dim vPos As Integer
            Dim maxHeight As Integer

            ' The panel is anchored at the section header row, where "Grade Description" is
            ' written across H to strInnerBorder.
            Dim borderEndVal1 As Integer = rowDataStartTodiscipline
            rgbColor = "177,160,199"
            setCellValues(shXl, "H" & borderEndVal1, strInnerBorder & borderEndVal1, True, True, 10, True, "Grade Description", True, rgbColor)

            ' The span counts the data rows below the header, up to xRow - 1. For example, a
            ' header on row 20 with xRow at 26 gives 5, so vPos is 1 and the scholastic text takes
            ' rows 21 and 22 while the co-scholastic text takes the rest. A span of 2 gives the
            ' scholastic text one row. A span of 1 puts both texts in the single row. A span of 0
            ' or less leaves offset 0 and vPos 0 and goes down the span-2 path.
            If (xRow - 1 - borderEndVal1) = 2 Then
                vPos = 0 'Scholastic V-Pos i.e. 1st row
                mergeRowOffset = 2
            ElseIf (xRow - 1 - borderEndVal1) = 1 Then
                mergeRowOffset = 1
                vPos = 0
            ElseIf (xRow - 1 - borderEndVal1) > 2 Then
                vPos = 1 'Co-Scholastic V-Pos i.e. 2nd row
                mergeRowOffset = 3
            End If
            borderEndVal1 = borderEndVal1 + 1 'Row Stating Point Covered.

            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "255,255,255"
            End If
            ' In mark-only mode, one co-scholastic block covers every data row. xRow is stepped
            ' back to the last data row for the merge and is restored afterwards.
            If chkShowMarkOnly.Checked = True Then
                xRow = xRow - 1
                If chkCoSchoRemarks.Checked = False Then
                    setCellValues(shXl, "H" & borderEndVal1, strInnerBorder & xRow, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
                Else
                    ' The threshold allows seven characters per column from termEndCol to
                    ' innerBorder; for example, innerBorder 16 with termEndCol 7 gives 63. Longer
                    ' text sets the first row to 14.25 plus 0.5 times the whole part of length/2,
                    ' so 80 characters give 34.25. The remarks length is tested before the value
                    ' length.
                    If gradeRemarks_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                        For i As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                            shXl.Rows(borderEndVal1).RowHeight = 14.25 + (i * 0.5)
                        Next
                    ElseIf gradeValue_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                        For i As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                            shXl.Rows(borderEndVal1).RowHeight = 14.25 + (i * 0.5)
                        Next
                    End If
                    setCellValues(shXl, "H" & borderEndVal1, strInnerBorder & xRow, True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor)
                End If

                rgbColor = "166,166,166"
                ' Clears every edge inside the merged range, then redraws only the left and right
                ' edges in grey. The block therefore shows as a single outlined area with no inner
                ' lines and no top edge.
                With shXl.Range(getExcelColumnChar(8) & borderEndVal1, strInnerBorder & xRow)
                    .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                    .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                End With
                shXl.Range("H" & borderEndVal1, strInnerBorder & xRow).Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                ' Restores xRow to one past the last data row, which becomes the returned row.
                borderEndVal1 = borderEndVal1 + 3
                xRow = xRow + 1
            Else
                ' The two-block layout puts the scholastic text in the top vPos + 1 rows and the
                ' co-scholastic text below it, down to the last data row.
                If mergeRowOffset <> 1 Then
                    If vPos = 0 Then 'Scholastic V-Pos i.e. 1st row
                        ' maxHeight is an Integer. Scholastic text over 92 characters gives 18
                        ' plus 0.5 times the whole part of length/2, rounded when stored: 100
                        ' characters give 43, and 95 give 41.5, stored as 42.
                        If gradeValue_Scholastic.Length > 92 Then
                            For i As Double = 1 To gradeValue_Scholastic.Length / 2
                                maxHeight = 18 + (i * 0.5)
                            Next
                            shXl.Rows(borderEndVal1).RowHeight = maxHeight
                        Else
                            shXl.Rows(borderEndVal1).RowHeight = 14.25
                        End If

                    Else
                        shXl.Rows(borderEndVal1).RowHeight = 14.25
                    End If
                    setCellValues(shXl, "H" & borderEndVal1, strInnerBorder & borderEndVal1 + vPos, True, False, 10, False, gradeValue_Scholastic, True, rgbColor)
                    rgbColor = "166,166,166"
                    xlDrawLines(shXl, borderEndVal1, borderEndVal1 + vPos, 8, innerBorder, 1, False, False, False, True, False, False, False, 2, rgbColor)
                    With shXl.Range(getExcelColumnChar(8) & borderEndVal1, strInnerBorder & borderEndVal1 + vPos)
                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    End With
                    ' Removes the bottom edge of H to O over the three rows starting at the
                    ' scholastic block. The column letter O is fixed here, unlike the
                    ' strInnerBorder used elsewhere.
                    shXl.Range("H" & borderEndVal1, "O" & borderEndVal1 + 2).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                    ' Moves borderEndVal1 to the first row of the co-scholastic block, just below
                    ' the vPos + 1 scholastic rows.
                    borderEndVal1 = borderEndVal1 + (vPos + 1)


                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If chkCoSchoRemarks.Checked = False Then
                        setCellValues(shXl, "H" & borderEndVal1, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
                    Else
                        ' Uses the same seven-characters-per-column threshold as mark-only mode,
                        ' but with a base height of 15 on the first co-scholastic row.
                        If gradeRemarks_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                            For i As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                                shXl.Rows(borderEndVal1).RowHeight = 15 + (i * 0.5)
                            Next
                        ElseIf gradeValue_Co_Scholastic.Length > (innerBorder - termEndCol) * 7 Then
                            For i As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                                shXl.Rows(borderEndVal1).RowHeight = 15 + (i * 0.5)
                            Next
                        End If
                        setCellValues(shXl, "H" & borderEndVal1, strInnerBorder & xRow - 1, True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor)
                    End If


                    rgbColor = "166,166,166"
                    xlDrawLines(shXl, borderEndVal1, xRow, 8, innerBorder, 1, False, False, False, False, False, False, False, 2, rgbColor)
                    ' As above, the range's edges are reset and only grey left and right edges are
                    ' redrawn. The range ends at xRow - 1, the last data row.
                    With shXl.Range(getExcelColumnChar(8) & borderEndVal1, strInnerBorder & xRow - 1)
                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    End With

                    borderEndVal1 = borderEndVal1 + 1
                ElseIf mergeRowOffset = 1 Then
                    ' With a single data row, both descriptions, plus the remarks when that option
                    ' is on, share one cell separated by line breaks. The row height becomes 30
                    ' (or 35 with remarks) plus 0.5 times the whole part of length/2; for example,
                    ' 60 characters without remarks give 45.
                    Dim strValue As String = ""
                    strValue = gradeValue_Scholastic
                    If chkCoSchoRemarks.Checked = False Then
                        strValue = strValue & vbNewLine & gradeValue_Co_Scholastic
                        If strValue <> "" And strValue.Contains(vbNewLine) Then
                            For i As Double = 1 To strValue.Length / 2
                                shXl.Rows(borderEndVal1).RowHeight = 30 + (i * 0.5)
                            Next
                        End If
                    ElseIf chkCoSchoRemarks.Checked = True Then
                        strValue = strValue & vbNewLine & gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic
                        If strValue <> "" And strValue.Contains(vbNewLine) Then
                            For i As Double = 1 To strValue.Length / 2
                                shXl.Rows(borderEndVal1).RowHeight = 35 + (i * 0.5)
                            Next
                        End If
                    End If
                    setCellValues(shXl, "H" & borderEndVal1, strInnerBorder & borderEndVal1 + vPos, True, False, 10, False, strValue, True, rgbColor)
                    rgbColor = "166,166,166"
                    xlDrawLines(shXl, borderEndVal1, borderEndVal1 + vPos, 8, innerBorder, 1, False, False, False, True, False, False, False, 2, rgbColor)
                    With shXl.Range(getExcelColumnChar(8) & borderEndVal1, strInnerBorder & borderEndVal1 + vPos)
                        .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = BorderStyle.None
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = BorderStyle.FixedSingle
                        .Borders(Excel.XlBordersIndex.xlEdgeRight).Color = ColorTranslator.ToOle(Color.FromArgb(166, 166, 166))
                    End With
                    shXl.Range("H" & borderEndVal1, "O" & borderEndVal1 + 2).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlLineStyleNone
                    borderEndVal1 = borderEndVal1 + (vPos + 1)
                End If

            End If
            ' On this path the returned row is xRow, one row past the last Part 2 or Part 3 row.
            GraphEndRow = xRow
        End If
        Return GraphEndRow
    End Function


End Class
