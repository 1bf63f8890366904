' Writes the co-scholastic section of one student's report card into an Excel worksheet, without
' graphs, and returns the last row it wrote. Below the caller's row it adds a header, then one row
' per part-2 subject with the student's overall grade, optionally followed by indented tool rows,
' and draws a grey border around that block. After a blank separator row it writes the part-3
' subjects in the same way and borders them too. The form-level tables for part 2 and part 3
' (subjects, tools, trial marks, tool marks) must be loaded before the call. The shared rgbColor
' field is overwritten throughout and passed to setCellValues and xlDrawLines as the colour
' string.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports RALLEREL_eSSLib
Partial Public Class frmCoScholasticReportCard
    Inherits System.Windows.Forms.Form

    Private Function part2OrPart3_NoGraph(ByVal shXl As Microsoft.Office.Interop.Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, _
                                  ByVal shXL2 As Excel.Worksheet) As Integer
        Dim rowS As Integer
        Dim rowE As Integer
        Dim drs() As DataRow
        Dim drWithTools() As DataRow
        Dim drNoTools() As DataRow
        Dim shPart3 As Boolean = False
        Dim title As String = "Grade"
        Dim gradeTitle As String
        Dim trms As String()

        ' The term ids come from the combo's Tag as a comma-separated list. The checks run in
        ' order and the last match wins, so a tag holding both the term 1 and term 3 ids gives
        ' "Term 3".
        trms = Split(cbocoScholasticTerm.Tag, ",")
        If trms.Contains(gcnstTerm1Id) Then
            title = "Term 1"
        End If
        If trms.Contains(gcnstTerm2Id) Then
            title = "Term 2"
        End If
        If trms.Contains(gcnstTerm3Id) Then
            title = "Term 3"
        End If

        gradeTitle = title
        ' The first new row is a 2.25-point spacer and the next is the header. For example, xRow =
        ' 10 on entry gives a spacer at 11, the header at 12 and rowS = 12.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = "2.25"
        xRow = xRow + 1
        ' Only column C of the header row gets the orange fill. D:M holds the area caption and N:P
        ' the "Grade" heading.
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)  'fill color
        rgbColor = "177, 160, 199"
        setCellValues(shXl, "D" & xRow, "M" & xRow, True, True, 10, False, _
                     "Co-Scholastic Areas [on a 5-point (A-E) grading scale]", False, rgbColor)
        setCellValues(shXl, "N" & xRow, "P" & xRow, True, True, 10, True, "Grade", False, rgbColor)
        rowS = xRow
        If dtPart2Subjects.Rows.Count > 0 Then
            For x As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Tool rows are shown only when the check box is ticked and the first tool row
                ' matched for this trial and subject has ShowToolInReportCard = "Y". That first
                ' row decides for every tool of the subject.
                If chkShowTools.Checked Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        drs = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(x)("TrialId") & _
                                "AND SubjectId=" & dtPart2Subjects.Rows(x)("SubjectId"))
                        If drs.Length > 0 Then
                            If drs(0)("ShowToolInReportCard") = "Y" Then
                                shPart3 = True
                            Else
                                shPart3 = False
                            End If
                        Else
                            shPart3 = False
                        End If
                    Else
                        shPart3 = False
                    End If
                Else
                    shPart3 = False
                End If
                ' The student's overall grade for the subject is looked up by trial and admission
                ' number. admNo is concatenated into the filter unquoted.
                drNoTools = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(x)("TrialId") & _
                                " And AdmissionNo=" & admNo)
                xRow = xRow + 1
                Dim stLen As Integer = dtPart2Subjects.Rows(x)("SubjectName").ToString.Length
                ' Get background color
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Names longer than 27 characters get a double-height row so the wrapped text
                ' fits. A 30-character name gets 28.5 points, and "Work Education" (14 characters)
                ' gets 14.25.
                If stLen > 27 Then
                    shXl.Rows(xRow).RowHeight = "28.5"
                Else
                    shXl.Rows(xRow).RowHeight = "14.25"
                End If
                setCellValues(shXl, "C" & xRow, "M" & xRow, True, False, 10, False, dtPart2Subjects.Rows(x)("SubjectName"), False, rgbColor)
                shXl.Range("C" & xRow, "M" & xRow).Cells.WrapText = True
                If drNoTools.Length > 0 Then
                    setCellValues(shXl, "N" & xRow, "P" & xRow, True, True, 10, True, drNoTools(0)("OverAllGrade"), False, rgbColor)
                Else
                    setCellValues(shXl, "N" & xRow, "P" & xRow, True, True, 10, True, "", False, rgbColor)
                End If
                ' drs still holds the tool rows selected above for this subject. Each tool adds
                ' one indented row, prefixed with three spaces, beneath the subject row.
                If shPart3 Then
                    For y As Integer = 0 To drs.Length - 1
                        drWithTools = dtPart2ToolMarks.Select("ToolId=" & drs(y)("ToolId") & _
                                                " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(x)("SubjectId"))
                        xRow = xRow + 1
                        If Not chkShowFillColor.Checked Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"
                        End If
                        If drs(y)("ToolName").ToString.Length > 25 Then
                            shXl.Rows(xRow).RowHeight = "28.5"
                        Else
                            shXl.Rows(xRow).RowHeight = "14.25"
                        End If
                        setCellValues(shXl, "C" & xRow, "M" & xRow, True, False, 10, False, "   " & drs(y)("ToolName"), False, rgbColor)
                        shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True
                        If drWithTools.Length > 0 Then
                            ' A NULL tool grade, or no mark row for this student, is written as an
                            ' empty cell. This keeps the bordered grid complete.
                            If IsDBNull(drWithTools(0)("ToolGrade")) Then
                                setCellValues(shXl, "N" & xRow, "P" & xRow, True, False, 10, True, "", False, rgbColor)
                            Else
                                setCellValues(shXl, "N" & xRow, "P" & xRow, True, False, 10, True, drWithTools(0)("ToolGrade"), False, rgbColor)
                            End If
                        Else
                            setCellValues(shXl, "N" & xRow, "P" & xRow, True, False, 10, True, "", False, rgbColor)
                        End If
                    Next
                End If
            Next
        End If
        rowE = xRow
        'Draw Box For sec 1
        rgbColor = "166,166,166"
        ' The border spans the header row through the last part-2 row, over columns 3 to 16 (C to
        ' P).
        xlDrawLines(shXl, rowS, rowE, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

        Dim tm As Boolean = False
        xRow = xRow + 1
        rgbColor = "255,255,255"
        setCellValues(shXl, "D" & xRow, "M" & xRow, True, True, 10, False, _
                     "", False, rgbColor)
        setCellValues(shXl, "N" & xRow, "P" & xRow, True, True, 10, True, "", False, rgbColor)
        ' Part 3 starts after the blank white separator row, so the separator sits outside both
        ' borders.
        Dim rowStartPart3 As Integer = xRow + 1
        'part 3
        If dtPart3Subjects.Rows.Count > 0 Then
            For x As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                If Not chkShowFillColor.Checked Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        ' Unlike part 2, the part-3 tools are matched by TrialId only. The first
                        ' match's ShowToolInReportCard flag again decides whether tool rows are
                        ' written.
                        drs = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(x)("TrialId"))
                        If drs.Length > 0 Then
                            If drs(0)("ShowToolInReportCard") = "Y" Then
                                tm = True
                            Else
                                tm = False
                            End If
                        Else
                            tm = False
                        End If
                    Else
                        tm = False
                    End If
                Else
                    tm = False
                End If
                If tm = False Then
                    drNoTools = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(x)("TrialId") & _
                                 " And AdmissionNo=" & admNo)
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "M" & xRow, True, False, 10, False, dtPart3Subjects.Rows(x)("SubjectName"), False, rgbColor)
                    If drNoTools.Length > 0 Then
                        ' A NULL overall grade is written as an empty cell with the last
                        ' formatting flag set to False rather than True.
                        If IsDBNull(drNoTools(0)("OverAllGrade")) Then
                            setCellValues(shXl, "N" & xRow, "P" & xRow, True, True, 10, False, "", False, rgbColor)
                        Else
                            setCellValues(shXl, "N" & xRow, "P" & xRow, True, True, 10, True, drNoTools(0)("OverAllGrade"), False, rgbColor)
                        End If

                    Else
                        setCellValues(shXl, "N" & xRow, "P" & xRow, True, True, 10, False, "", False, rgbColor)
                    End If
                Else
                    Dim xStr As String = ""
                    For y As Integer = 0 To drs.Length - 1
                        drWithTools = dtPart3ToolMarks.Select("ToolId=" & drs(y)("ToolId") & _
                                                " AND AdmissionNo=" & admNo)
                        xRow = xRow + 1
                        ' Only tool names longer than 36 characters get a taller row (25.5).
                        ' Shorter names keep whatever height the row already has.
                        If VB.Len(drs(y)("ToolName")) > 36 Then
                            shXl.Rows(xRow).RowHeight = 25.5
                        End If
                        setCellValues(shXl, "C" & xRow, "M" & xRow, True, False, 10, False, "   " & drs(y)("ToolName"), False, rgbColor)
                        If drWithTools.Length > 0 Then
                            If IsDBNull(drWithTools(0)("ToolGrade")) Then
                                setCellValues(shXl, "N" & xRow, "P" & xRow, True, False, 10, True, "", False, rgbColor)
                            Else
                                setCellValues(shXl, "N" & xRow, "P" & xRow, True, False, 10, True, drWithTools(0)("ToolGrade"), False, rgbColor)
                            End If

                            ' xStr takes the overall grade from each tool that has a mark row, so
                            ' the last such tool wins. For example, with three tools where only
                            ' the first two have marks, the second tool's value appears in the
                            ' "Overall Discipline" row.
                            xStr = drWithTools(0)("OverAllGrade")
                        Else
                            setCellValues(shXl, "N" & xRow, "P" & xRow, True, False, 10, True, "", False, rgbColor)
                        End If
                    Next
                    ' A closing "Overall Discipline" row follows each part-3 subject that was
                    ' shown with tools. If no tool had marks, its grade cell is empty.
                    xRow = xRow + 1
                    setCellValues(shXl, "C" & xRow, "M" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor)
                    setCellValues(shXl, "N" & xRow, "P" & xRow, True, True, 10, True, xStr, False, rgbColor)
                End If

            Next
        End If
        'END OF PART 3
        rowE = xRow
        rgbColor = "166,166,166"
        ' The part-3 border starts at the first part-3 row and ends at the last row written.
        xlDrawLines(shXl, rowStartPart3, rowE, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)


        'Reset the background color to white if fill bg is checked
        For x As Integer = rowS + 1 To rowE
            ' When fill colour is on, both branches give every row from just below the header to
            ' the end of part 3 a white C:P fill. This replaces the colours passed to
            ' setCellValues, including the light purple on tool rows; the header row keeps its
            ' colours.
            If x Mod 2 = 0 Then
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & x & ":P" & x).Interior.Color = RGB(255, 255, 255)
                End If
            Else
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & x & ":P" & x).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next

        'Reset the background color to white if fill bg is checked For Part 3
        For x As Integer = rowStartPart3 + 1 To rowE
            If x Mod 2 = 0 Then
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & x & ":P" & x).Interior.Color = RGB(255, 255, 255)
                End If
            Else
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & x & ":P" & x).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next
        ' The caller continues from this row, which is the last row written in part 3, or the
        ' separator row if part 3 has no subjects.
        Return xRow
    End Function
End Class
