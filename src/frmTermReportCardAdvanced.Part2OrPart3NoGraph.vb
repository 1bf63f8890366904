Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Drawing2D
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Partial Public Class frmTermReportCardAdvanced
    Inherits Form

    ''' <summary>
    ''' xRow is the last row already used on shXl, and strInnerBorder is the column letter where
    ''' every full-width band ends. The result is the final row of the grade description block.
    ''' </summary>
    Private Function part2OrPart3_NoGraph(shXl As Worksheet, xRow As Integer, admNo As String, strInnerBorder As String, shXL2 As Worksheet) As Integer
        Dim Part2ToolMarkRow() As DataRow = Nothing
        Dim part3ToolMarkRow() As DataRow = Nothing
        Dim part2TrialMarkRow() As DataRow = Nothing
        Dim part3TrialMarkRow() As DataRow = Nothing
        Dim part2ToolMarks() As DataRow
        Dim part3ToolMarks() As DataRow
        Dim part2ShowTools As Boolean = False
        Dim termText As String = "Grade"
        ' The label shown over the grade columns defaults to "Grade". The three checks run in term
        ' order, so the last term id found in the tag wins: a tag holding both the term 1 and term
        ' 2 ids shows "Term2".
        Dim term() As String = Split(cbocoScholasticTerm.Tag, ",")
        If term.Contains(gcnstTerm1Id) Then termText = "Term1"
        If term.Contains(gcnstTerm2Id) Then termText = "Term2"
        If term.Contains(gcnstTerm3Id) Then termText = "Term3"
        Dim Term_I As String = termText
        Dim Part2BackBoneStartColumn As String = ""
        Dim Part2BackBoneEndColumn As String = ""
        Dim Part3BackBoneEndColumn As String = ""
        Dim Part2CellEndColumnIndex As Integer
        If newTabulation Then
            Part2BackBoneStartColumn = "O"
            Part2BackBoneEndColumn = "P"
            Part3BackBoneEndColumn = "Q"
            Part2CellEndColumnIndex = 17
        Else
            Part2BackBoneStartColumn = "N"
            Part2BackBoneEndColumn = "O"
            Part3BackBoneEndColumn = "P"
            Part2CellEndColumnIndex = 16
        End If


        ' Leaves a 2.25-point spacer row between the previous block and this section's header.
        xRow += 1
        shXl.Rows(xRow).RowHeight = "2.25"
        xRow += 1
        ' The header band is coloured only when at least one of the two parts has subjects. Column
        ' C gets the orange border colour, and D through the border column get lavender.
        If (dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0) Then
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10) ' To maintain border blank cell color
            shXl.Range("D" & xRow & ":" & strInnerBorder & xRow).Interior.Color = RGB(177, 160, 199)
        End If
        rgbColor = "177, 160, 199"
        If dtPart2Subjects.Rows.Count > 0 Then
            Call setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor)
            Call setCellValues(shXl, "G" & xRow, "H" & xRow, True, True, 10, True, Term_I, False, rgbColor)
        End If
        If dtPart3Subjects.Rows.Count > 0 Then
            ' When Part 3 exists, its title, its term label and a blank filler out to the border
            ' are written on the same header row as Part 2's title.
            Call setCellValues(shXl, "I" & xRow, Part2BackBoneStartColumn & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor)
            Call setCellValues(shXl, Part2BackBoneEndColumn & xRow, Part3BackBoneEndColumn & xRow, True, True, 10, True, Term_I, False, rgbColor)
            Call setCellValues(shXl, getExcelColumnChar(Part2CellEndColumnIndex + 1) & xRow, strInnerBorder & xRow, True, True, 10, True, "", False, rgbColor)
        ElseIf (dtPart2Subjects.Rows.Count > 0 And dtPart3Subjects.Rows.Count = 0) Then
            Call setCellValues(shXl, "I" & xRow, strInnerBorder & xRow, True, True, 10, True, "", False, rgbColor)
        End If
        ' Remembers the header row. Part 3 later restarts from here so it lines up beside Part 2,
        ' and the striping loop starts just below it.
        Dim part2xRow As Integer = xRow
        If dtPart2Subjects.Rows.Count > 0 Then
            For Part2SubCount = 0 To dtPart2Subjects.Rows.Count - 1
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' A subject's tools are listed only when the Show Tools box is ticked and the
                ' first tool row for its TrialId and SubjectId has ShowToolInReportCard = "Y".
                ' Every other case turns tools off for that subject.
                If chkShowTools.Checked Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        Part2ToolMarkRow = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(Part2SubCount)("TrialId") & "And SubjectId=" & dtPart2Subjects.Rows(Part2SubCount)("SubjectId"))
                        If Part2ToolMarkRow.Length > 0 Then
                            If Part2ToolMarkRow(0).Item("ShowToolInReportCard") = "Y" Then
                                part2ShowTools = True
                            Else
                                part2ShowTools = False
                            End If
                        Else
                            part2ShowTools = False
                        End If
                    Else
                        part2ShowTools = False
                    End If
                Else
                    part2ShowTools = False
                End If
                ' admNo is concatenated without quotes, so the filter compares it as a number and
                ' admNo must be numeric text.
                part2TrialMarkRow = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(Part2SubCount)("TrialId") & " And AdmissionNo=" & admNo)
                xRow += 1


                Dim Part2SubjectNameLIst As String = dtPart2Subjects.Rows(Part2SubCount)("SubjectName")
                Dim Part2SubjectNameLen As Integer = Part2SubjectNameLIst.Length
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                shXl.Rows(xRow).RowHeight = "14.25"
                ' Each subject takes one row of 14.25 points, with its name in C to F wrapped, and
                ' its overall grade (or a blank cell when no trial mark row matches) in G to H.
                Call setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart2Subjects.Rows(Part2SubCount)("SubjectName"), False, rgbColor) ' Part-2 SubjectName
                shXl.Range("C" & xRow & ":" & "F" & xRow).Cells.WrapText = True
                If part2TrialMarkRow.Length > 0 Then
                    Call setCellValues(shXl, "G" & xRow, "H" & xRow, True, True, 10, True, part2TrialMarkRow(0)("OverAllGrade"), False, rgbColor)

                Else
                    Call setCellValues(shXl, "G" & xRow, "H" & xRow, True, True, 10, True, "", False, rgbColor)
                End If
                'Tools of part 2
                If part2ShowTools Then
                    ' Tool rows follow their subject, with the name indented by three spaces and
                    ' the grade in G to H. A missing mark row or a DBNull ToolGrade leaves the
                    ' grade cell blank.
                    For Part2ToolCount = 0 To Part2ToolMarkRow.Length - 1
                        part2ToolMarks = dtPart2ToolMarks.Select("ToolId=" & Part2ToolMarkRow(Part2ToolCount)("ToolId") & " And AdmissionNo=" & admNo & "And SubjectId=" & dtPart2Subjects.Rows(Part2SubCount)("SubjectId"))
                        xRow += 1
                        If Not chkShowFillColor.Checked Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"
                        End If
                        Dim Part2ToolNameList As String = Part2ToolMarkRow(Part2ToolCount)("ToolName")
                        Dim Part2ToolNameLen As Integer = Part2ToolNameList.Length
                        shXl.Rows(xRow).RowHeight = "14.25"
                        Call setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & Part2ToolMarkRow(Part2ToolCount)("ToolName"), False, rgbColor) ' Part-2 Tools
                        shXl.Range("C" & xRow & ":" & "F" & xRow).Cells.WrapText = True
                        If part2ToolMarks.Length > 0 Then
                            If IsDBNull(part2ToolMarks(0)("ToolGrade")) Then
                                Call setCellValues(shXl, "G" & xRow, "H" & xRow, True, False, 10, True, "", False, rgbColor)
                            Else
                                Call setCellValues(shXl, "G" & xRow, "H" & xRow, True, False, 10, True, part2ToolMarks(0)("ToolGrade"), False, rgbColor)
                            End If

                        Else
                            Call setCellValues(shXl, "G" & xRow, "H" & xRow, True, False, 10, True, "", False, rgbColor)
                        End If
                    Next
                End If

            Next
        End If
        ' Saves where Part 2 ended, then rewinds xRow to the header row so Part 3 fills the
        ' right-hand columns starting from the same first row.
        Dim part2NewXrow As Integer = xRow
        Dim part3xRow As Integer
        Dim part3ShowTools As Boolean = False
        xRow = part2xRow
        If dtPart3Subjects.Rows.Count > 0 Then
            For Part3SubCount = 0 To dtPart3Subjects.Rows.Count - 1
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        ' Unlike Part 2, Part 3 tools are looked up by TrialId alone, and their
                        ' marks by ToolId and admNo only.
                        part3ToolMarkRow = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(Part3SubCount)("TrialId"))
                        If part3ToolMarkRow.Length > 0 Then
                            If part3ToolMarkRow(0).Item("ShowToolInReportCard") = "Y" Then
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
                If Not part3ShowTools Then ' If there is no tools Part3
                    part3TrialMarkRow = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(Part3SubCount)("TrialId") & " And AdmissionNo=" & admNo)
                    xRow += 1
                    Call setCellValues(shXl, "I" & xRow, Part2BackBoneStartColumn & xRow, True, False, 10, False, dtPart3Subjects.Rows(Part3SubCount)("SubjectName"), False, rgbColor) ' Part-3 SubjectName row(19-9)
                    'Grade
                    If part3TrialMarkRow.Length > 0 Then
                        If IsDBNull(part3TrialMarkRow(0)("OverAllGrade")) Then
                            Call setCellValues(shXl, Part2BackBoneEndColumn & xRow, Part3BackBoneEndColumn & xRow, True, True, 10, False, "", False, rgbColor)
                        Else
                            Call setCellValues(shXl, Part2BackBoneEndColumn & xRow, Part3BackBoneEndColumn & xRow, True, True, 10, True, part3TrialMarkRow(0)("OverAllGrade"), False, rgbColor)
                        End If
                    Else
                        Call setCellValues(shXl, Part2BackBoneEndColumn & xRow, Part3BackBoneEndColumn & xRow, True, True, 10, False, "", False, rgbColor)
                    End If
                Else
                    ' With tools the subject's own name row is not written. Each tool gets a row,
                    ' followed by an "Overall Discipline" row.
                    Dim Part3OverAllGrade As String = ""
                    For Part3ToolCount = 0 To part3ToolMarkRow.Length - 1
                        part3ToolMarks = dtPart3ToolMarks.Select("ToolId=" & part3ToolMarkRow(Part3ToolCount)("ToolId") & " And AdmissionNo=" & admNo)
                        xRow += 1
                        Dim part3ToolNameList As String = part3ToolMarkRow(Part3ToolCount)("ToolName")
                        Call setCellValues(shXl, "I" & xRow, Part2BackBoneStartColumn & xRow, True, False, 10, False, "   " & part3ToolMarkRow(Part3ToolCount)("ToolName"), False, rgbColor) ' Part-3 Tools name row(20-10)
                        'Tool Grade
                        If part3ToolMarks.Length > 0 Then
                            If IsDBNull(part3ToolMarks(0)("ToolGrade")) Then
                                Call setCellValues(shXl, Part2BackBoneEndColumn & xRow, Part3BackBoneEndColumn & xRow, True, False, 10, True, "", False, rgbColor)
                            Else
                                Call setCellValues(shXl, Part2BackBoneEndColumn & xRow, Part3BackBoneEndColumn & xRow, True, False, 10, True, part3ToolMarks(0)("ToolGrade"), False, rgbColor)
                            End If
                            ' The overall grade is overwritten by each tool that has a mark row,
                            ' so the last such tool's OverAllGrade is the one shown. If no tool
                            ' has marks, it stays empty.
                            Part3OverAllGrade = part3ToolMarks(0)("OverAllGrade")
                        Else
                            Call setCellValues(shXl, Part2BackBoneEndColumn & xRow, Part3BackBoneEndColumn & xRow, True, False, 10, True, "", False, rgbColor)
                        End If
                    Next
                    xRow += 1
                    Call setCellValues(shXl, "I" & xRow, Part2BackBoneStartColumn & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor)
                    Call setCellValues(shXl, Part2BackBoneEndColumn & xRow, Part3BackBoneEndColumn & xRow, True, True, 10, True, Part3OverAllGrade, False, rgbColor)
                End If
            Next
            ' part3xRow is only set here. When there are no Part 3 subjects it keeps its default
            ' of 0, so the comparison below always picks Part 2's end row.
            part3xRow = xRow
        End If
        ' Continues from whichever column ended lower. For example, Part 2 ending at row 30 and
        ' Part 3 at row 27 gives xRow = 30.
        If part2NewXrow > part3xRow Then ' LArgest Part row will becme the xRow
            xRow = part2NewXrow
        Else
            xRow = part3xRow
        End If
        ' With fill colour on, every row of the side-by-side block from C to the border is
        ' striped: even sheet rows are light lavender and odd rows white. This overrides the
        ' per-cell fills set above.
        For BkColIndx = part2xRow + 1 To xRow
            If (BkColIndx Mod 2 = 0) Then
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & BkColIndx & ":" & strInnerBorder & BkColIndx).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & BkColIndx & ":" & strInnerBorder & BkColIndx).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next
        ' The remarks block is a 1-point spacer, a "Remarks" header row, and then one tall row
        ' holding the remark text.
        If showRemarks Then
            xRow += 1
            shXl.Rows(xRow).RowHeight = 1
            xRow += 1 ' After 1 Space , Remark will be show
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10) ' To maintain border blank cell color
            rgbColor = "177, 160, 199"
            Call setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, False, "Remarks", False, rgbColor)
            xRow += 1

            'remark height
            If txtRemarksHeight.Text <> "" Then
                ' The height box is read in centimetres and converted to points by Excel. An empty
                ' box gives 2 cm.
                shXl.Range("C" & xRow & ":" & strInnerBorder & xRow).RowHeight = appXL.CentimetersToPoints(txtRemarksHeight.Text)
            Else
                shXl.Range("C" & xRow & ":" & strInnerBorder & xRow).RowHeight = appXL.CentimetersToPoints(2)
            End If
            If Not chkShowFillColor.Checked Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            ' Remarks come either from the remarks-entry text (termRemarks, written only when
            ' dtRemarks has rows) or from the grade table. When the Remarks box is unticked, a
            ' blank remark cell is written.
            If chkRemarks.Checked Then
                If rdbFromRemarksEntry.Checked Then
                    If dtRemarks.Rows.Count > 0 Then
                        Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termRemarks, True, rgbColor) ' Remark(12-22)
                    Else
                        Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor) ' Remark(12-22)
                    End If

                Else
                    ' Per-term mode is used when overall totals are not shown. It collects one
                    ' entry for each term listed in the term-remark tag, using that term's grand
                    ' grade name.
                    If dtRemarksFromGrade.Rows.Count > 0 And (Not chkShowOverallTotal.Checked) Then
                        termGrade_Remarks = ""
                        Dim Remark_TermList As String() = Split(cboTermRemark.Tag, ",")
                        Dim FoundToolIdRemarks_From_Grade As DataRow()
                        For Each Remark_Term In Remark_TermList
                            ' Each comma-separated piece of the tag is converted with CDbl, so
                            ' every piece must be numeric.
                            If CDbl(Remark_Term) = gcnstTerm1Id Then
                                FoundToolIdRemarks_From_Grade = dtRemarksFromGrade.Select("GradeName=" & strSQL(t1terminalGrandGradeName))
                                If FoundToolIdRemarks_From_Grade.Length > 0 AndAlso Not IsDBNull(FoundToolIdRemarks_From_Grade(0)("GradeRemarks")) AndAlso Not String.IsNullOrEmpty(FoundToolIdRemarks_From_Grade(0)("GradeRemarks").ToString()) Then
                                    ' An entry is added only when the grade has a non-empty
                                    ' remark. A term 1 grade "A1" with the remark "Excellent" adds
                                    ' "TERM 1 :- A1 : Excellent" followed by four spaces.
                                    termGrade_Remarks += "TERM 1 :- " & FoundToolIdRemarks_From_Grade(0)("GradeName") & " : " & FoundToolIdRemarks_From_Grade(0)("GradeRemarks") & "    "
                                End If
                            ElseIf CDbl(Remark_Term) = gcnstTerm2Id Then
                                FoundToolIdRemarks_From_Grade = dtRemarksFromGrade.Select("GradeName=" & strSQL(t2terminalGrandGradeName))
                                If FoundToolIdRemarks_From_Grade.Length > 0 AndAlso Not IsDBNull(FoundToolIdRemarks_From_Grade(0)("GradeRemarks")) AndAlso Not String.IsNullOrEmpty(FoundToolIdRemarks_From_Grade(0)("GradeRemarks").ToString()) Then
                                    termGrade_Remarks += "TERM 2 :- " & FoundToolIdRemarks_From_Grade(0)("GradeName") & " : " & FoundToolIdRemarks_From_Grade(0)("GradeRemarks") & "    "
                                End If
                            ElseIf CDbl(Remark_Term) = gcnstTerm3Id Then
                                FoundToolIdRemarks_From_Grade = dtRemarksFromGrade.Select("GradeName=" & strSQL(t3terminalGrandGradeName))
                                If FoundToolIdRemarks_From_Grade.Length > 0 AndAlso Not IsDBNull(FoundToolIdRemarks_From_Grade(0)("GradeRemarks")) AndAlso Not String.IsNullOrEmpty(FoundToolIdRemarks_From_Grade(0)("GradeRemarks").ToString()) Then
                                    termGrade_Remarks += "TERM 3 :- " & FoundToolIdRemarks_From_Grade(0)("GradeName") & " : " & FoundToolIdRemarks_From_Grade(0)("GradeRemarks") & "    "
                                End If
                            End If
                        Next
                        Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor) ' Remark(12-22)
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked And chkAvoidGrade.Checked Then
                        termGrade_Remarks = ""
                        Dim FoundToolIdRemarks_From_Grade As DataRow()
                        FoundToolIdRemarks_From_Grade = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                        ' Element (0) is read directly, so a grade row named after the computed
                        ' grade must exist in dtRemarksFromGrade.
                        If Not IsDBNull(FoundToolIdRemarks_From_Grade(0)("GradeRemarks")) Then
                            termGrade_Remarks = FoundToolIdRemarks_From_Grade(0)("GradeRemarks")
                            Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor) ' Remark(12-22)
                        Else
                            Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor) ' Remark(12-22)

                        End If
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked And Not chkShowOnlyGrade.Checked Then
                        termGrade_Remarks = ""
                        Dim FoundToolIdRemarks_From_Grade As DataRow()
                        FoundToolIdRemarks_From_Grade = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                        If Not IsDBNull(FoundToolIdRemarks_From_Grade(0)("GradeRemarks")) Then
                            termGrade_Remarks = FoundToolIdRemarks_From_Grade(0)("GradeRemarks")
                            Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor) ' Remark(12-22)
                        Else
                            Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor) ' Remark(12-22)

                        End If
                    ElseIf dtRemarksFromGrade.Rows.Count > 0 And chkShowOverallTotal.Checked And chkShowOnlyGrade.Checked And Not chkAvoidGrade.Checked Then
                        termGrade_Remarks = ""
                        Dim FoundToolIdRemarks_From_Grade As DataRow()
                        FoundToolIdRemarks_From_Grade = dtRemarksFromGrade.Select("GradeName=" & strSQL(getGrade(overallTermTotalPer)))
                        If Not IsDBNull(FoundToolIdRemarks_From_Grade(0)("GradeRemarks")) Then
                            termGrade_Remarks = FoundToolIdRemarks_From_Grade(0)("GradeRemarks")
                            Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, termGrade_Remarks, True, rgbColor) ' Remark(12-22)
                        Else
                            Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor) ' Remark(12-22)

                        End If
                    Else
                        Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor) ' Remark(12-22)
                    End If
                End If
            Else
                Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, "", True, rgbColor) ' Remark(12-22)
            End If
        End If
        ' The result block sets the shared flagResult field. It writes a 2.25-point spacer, a
        ' "Result" header, and one row with the text from getPromotionalRemarks for this admission
        ' number.
        If chkPromotionalRemarks.Checked Then
            flagResult = True
            Dim admissionNoPromotionalRemarks As String = getPromotionalRemarks(admNo)
            xRow += 1
            shXl.Rows(xRow).RowHeight = 2.25 'Space
            xRow += 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            Call setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, False, "Result", False, rgbColor)
            xRow += 1
            If Not chkShowFillColor.Checked Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If

            Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow, True, False, 10, False, admissionNoPromotionalRemarks, True, rgbColor)

        End If
        ' The grade description footer is always written: a 1-point spacer, a header row, and a
        ' description block three rows tall.
        xRow += 1
        shXl.Rows(xRow).RowHeight = 1 'Space
        xRow += 1
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        rgbColor = "177, 160, 199"

        shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)
        If chkShowMarkOnly.Checked Then
            Call setCellValues(shXl, "D" & xRow, strInnerBorder & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor) ' Grade Description Color
        Else
            Call setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor) ' Grade Description Color
            Call setCellValues(shXl, "I" & xRow, strInnerBorder & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor) ' Grade Description Color
        End If
        xRow += 1
        If Not chkShowFillColor.Checked Then
            rgbColor = ""
        Else
            rgbColor = "231,227,249"
        End If
        ' xRow2 holds the first row of the three-row description block, which the row-height logic
        ' and the divider lines below use.
        Dim xRow2 As String = xRow
        If chkShowMarkOnly.Checked Then
            If Not chkCoSchoRemarks.Checked Then
                Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
            Else
                ' When co-scholastic remarks are included, the middle row of the block grows with
                ' the text. A remark of exactly 35 characters sets it to 35 points.
                If gradeRemarks_Co_Scholastic.Length = 35 Then
                    shXl.Rows(xRow2 + 1).RowHeight = "35"
                ElseIf gradeRemarks_Co_Scholastic.Length > 35 Then
                    ' Each pass overwrites the height, so only the last one counts. A 40-character
                    ' remark runs i from 1 to 20 and leaves 15 + 20 × 0.5 = 25 points.
                    For i As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                        shXl.Rows(xRow2 + 1).RowHeight = 15 + i * 0.5
                    Next
                ElseIf gradeValue_Co_Scholastic.Length > 35 Then
                    For i As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                        shXl.Rows(xRow2 + 1).RowHeight = 15 + i * 0.5
                    Next
                End If
                Call setCellValues(shXl, "C" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor)
            End If
        Else
            Call setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor)
            shXl.Range("C" & xRow & ":" & "H" & xRow + 2).WrapText = True
            If Not chkCoSchoRemarks.Checked Then
                Call setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
            Else
                If gradeRemarks_Co_Scholastic.Length = 35 Then
                    shXl.Rows(xRow2 + 1).RowHeight = "35"
                ElseIf gradeRemarks_Co_Scholastic.Length > 35 Then
                    For i As Double = 1 To gradeRemarks_Co_Scholastic.Length / 2
                        shXl.Rows(xRow2 + 1).RowHeight = 15 + i * 0.5
                    Next
                ElseIf gradeValue_Co_Scholastic.Length > 35 Then
                    For i As Double = 1 To gradeValue_Co_Scholastic.Length / 2
                        shXl.Rows(xRow2 + 1).RowHeight = 15 + i * 0.5
                    Next
                End If
                Call setCellValues(shXl, "I" & xRow, strInnerBorder & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic & vbNewLine & gradeRemarks_Co_Scholastic, True, rgbColor)
            End If
        End If

        ' Moves to the last row of the description block, which is the row returned to the caller.
        xRow += 2
        rgbColor = "166,166,166"
        ' Lines are drawn only when the block is split in two, across the three description rows
        ' from column 9 (I), where the co-scholastic side starts.
        If newTabulation = True Then
            If Not chkShowMarkOnly.Checked Then
                xlDrawLines(shXl, xRow2, xRow2 + 2, 9, innerBorder, 1, False, False, False, True, False, False, False, 2, rgbColor)
            End If
        Else
            If Not chkShowMarkOnly.Checked Then
                xlDrawLines(shXl, xRow2, xRow2 + 2, 9, innerBorder, 1, False, False, False, True, False, False, False, 2, rgbColor)
            End If
        End If
        ' The caller continues writing after this row.
        Return xRow
    End Function

End Class
