Imports eSSOnline.Common
Imports Microsoft.Office.Interop
Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is the last row already written on entry, and the return value is the last row written
    ''' on exit. admNo and the table ids are pasted directly into DataTable.Select filter strings,
    ''' so they must be text the filter expression parser accepts without quotes.
    ''' </summary>
    Private Function part2OrPart3_NoGraph(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, ByVal shXL2 As Excel.Worksheet) As Integer
        Dim toolDrow() As DataRow
        Dim trialDrow() As DataRow
        Dim trialDrow2() As DataRow
        Dim Part2ToolCol As Boolean = False
        Dim Part3ToolCol As Boolean = False

        ' The header label defaults to "Grade" and is replaced when the comma-separated tag lists
        ' a term id. The checks run in order, so the last match wins: a tag that lists both the
        ' Term1 and Term3 ids gives "Term3".
        Dim term As String = "Grade"
        Dim gras() As String = Split(cbocoScholasticTerm.Tag, ",")

        If gras.Contains(gcnstTerm1Id) Then
            term = "Term1"
        End If
        If gras.Contains(gcnstTerm2Id) Then
            term = "Term2"
        End If
        If gras.Contains(gcnstTerm3Id) Then
            term = "Term3"
        End If
        term = term

        Dim part3Col1Data As String
        Dim part3Col2Data As String
        Dim part3Col3Data As String

        If newTabulation Then
            part3Col1Data = "O"
            part3Col2Data = "P"
            part3Col3Data = "Q"
        Else
            part3Col1Data = "N"
            part3Col2Data = "O"
            part3Col3Data = "P"
        End If

        ' A 2.25-point spacer row, followed by the header row for both parts.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = "2.25"
        xRow = xRow + 1
        If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then
            ' The orange marker in column C is drawn only when at least one of the two parts has
            ' subjects.
            shXl.Cells(xRow, 3).Interior.Color = Rgb(226, 107, 10)
        End If

        rgbColor = "177, 160, 199"

        If dtPart2Subjects.Rows.Count > 0 Then
            setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor, False)
            setCellValues(shXl, "G" & xRow, "H" & xRow, True, True, 10, True, term, False, rgbColor, False)
        End If
        If dtPart3Subjects.Rows.Count > 0 Then
            setCellValues(shXl, "I" & xRow, part3Col1Data & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor, False)
            setCellValues(shXl, part3Col2Data & xRow, part3Col3Data & xRow, True, True, 10, True, term, False, rgbColor, False)
        End If

        '*************************Part 2 (Co-Scholastic) Trial Marks********************************************
        Dim trialCount As Integer
        Dim part2EndRow As Integer
        Dim part3EndRow As Integer

        ' The header row is saved so that Part 3 can restart from it later and print beside Part 2
        ' rather than below it.
        trialCount = xRow
        If dtPart2Subjects.Rows.Count > 0 Then

            For i As Integer = 0 To dtPart2Subjects.Rows.Count - 1

                ' The fill is reset for every subject because tool rows of the previous subject
                ' left rgbColor set to the tool shade.
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If

                If chkShowTools.Checked Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        ' Only the first matching tool row's ShowToolInReportCard flag decides
                        ' whether this subject's tools are shown. All matching tools are then
                        ' printed under the subject.
                        toolDrow = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId"))
                        If toolDrow.Length > 0 Then
                            If toolDrow(0).Item("ShowToolInReportCard") = "Y" Then
                                Part2ToolCol = True
                            Else
                                Part2ToolCol = False
                            End If
                        Else
                            Part2ToolCol = False
                        End If
                    Else
                        Part2ToolCol = False
                    End If
                Else
                    Part2ToolCol = False
                End If

                ' Only the first matching trial-marks row is used for the overall grade. When
                ' there is none, an empty grade cell is still written so the row keeps its borders
                ' and fill.
                trialDrow = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo)
                'part2 trial column name
                xRow = xRow + 1
                Dim sbNameLen As Integer = CStr(dtPart2Subjects.Rows(i).Item("SubjectName")).Length
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Subject names longer than 27 characters get a double-height row so that the
                ' wrapped text fits. For example, a 30-character name gets 28.5 points, while a
                ' 20-character name gets 14.25.
                If sbNameLen > 27 Then
                    shXl.Rows(xRow).RowHeight = "28.5"
                Else
                    shXl.Rows(xRow).RowHeight = "14.25"
                End If
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart2Subjects.Rows(i).Item("SubjectName"), False, rgbColor, False)
                shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True

                'part2 trial column overall grade
                If trialDrow.Length > 0 Then
                    setCellValues(shXl, "G" & xRow, "H" & xRow, True, True, 10, True, trialDrow(0).Item("OverAllGrade"), False, rgbColor, False)
                Else
                    setCellValues(shXl, "G" & xRow, "H" & xRow, True, True, 10, True, "", False, rgbColor, False)
                End If

                'part2 tools column name and grade
                If Part2ToolCol = True Then
                    ' toolDrow here always comes from this subject's lookup, because Part2ToolCol
                    ' is True only when that lookup found rows.
                    For k As Integer = 0 To toolDrow.Length - 1
                        trialDrow2 = dtPart2ToolMarks.Select("ToolId=" & toolDrow(k).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i).Item("SubjectId"))
                        'part2 tools column name
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"
                        End If
                        ' Tool names use a 25-character limit for the taller row, lower than the
                        ' subject limit, to allow for the three-space indent added below.
                        If CStr(toolDrow(k).Item("ToolName")).Length > 25 Then
                            shXl.Rows(xRow).RowHeight = "28.5"
                        Else
                            shXl.Rows(xRow).RowHeight = "14.25"
                        End If
                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & toolDrow(k).Item("ToolName"), False, rgbColor, False)
                        shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True

                        'part2 tools column grade
                        If trialDrow2.Length > 0 Then
                            If IsDBNull(trialDrow2(0).Item("ToolGrade")) Then
                                setCellValues(shXl, "G" & xRow, "H" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, "G" & xRow, "H" & xRow, True, False, 10, True, trialDrow2(0).Item("ToolGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXl, "G" & xRow, "H" & xRow, True, False, 10, True, "", False, rgbColor, False)
                        End If
                    Next
                End If
            Next
        End If
        ' When there are no Part 2 subjects, xRow is still the header row, so part2EndRow equals
        ' trialCount.
        part2EndRow = xRow

        Dim part3OverAllGrade As String

        Part3ToolCol = False

        ' Part 3 rows start directly under the shared header, on the same rows as Part 2.
        xRow = trialCount

        If dtPart3Subjects.Rows.Count > 0 Then

            For i As Integer = 0 To dtPart3Subjects.Rows.Count - 1

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If

                If chkShowTools.Checked Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        ' Part 3 tools are looked up by trial only, not by subject as in Part 2.
                        toolDrow = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId"))
                        If toolDrow.Length > 0 Then
                            If toolDrow(0).Item("ShowToolInReportCard") = "Y" Then
                                Part3ToolCol = True
                            Else
                                Part3ToolCol = False
                            End If
                        Else
                            Part3ToolCol = False
                        End If
                    Else
                        Part3ToolCol = False
                    End If
                Else
                    Part3ToolCol = False
                End If

                ' Without tools, each subject takes one row holding its overall grade. With tools,
                ' each tool gets its own row, followed by an "Overall Discipline" row.
                If Part3ToolCol = False Then
                    trialDrow = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i).Item("TrialId") & " And AdmissionNo=" & admNo)
                    'part3 trial column name
                    xRow = xRow + 1
                    setCellValues(shXl, "I" & xRow, part3Col1Data & xRow, True, False, 10, False, dtPart3Subjects.Rows(i).Item("SubjectName"), False, rgbColor, False)
                    'part3 trial column overall grade
                    If trialDrow.Length > 0 Then
                        ' A null overall grade is written as an empty cell rather than passing
                        ' DBNull on to setCellValues.
                        If IsDBNull(trialDrow(0).Item("OverAllGrade")) Then
                            setCellValues(shXl, part3Col2Data & xRow, part3Col3Data & xRow, True, True, 10, False, "", False, rgbColor, False)
                        Else
                            setCellValues(shXl, part3Col2Data & xRow, part3Col3Data & xRow, True, True, 10, True, trialDrow(0).Item("OverAllGrade"), False, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXl, part3Col2Data & xRow, part3Col3Data & xRow, True, True, 10, False, "", False, rgbColor, False)
                    End If
                Else
                    ' Starts empty so that the "Overall Discipline" row shows a blank when no tool
                    ' has a marks row.
                    part3OverAllGrade = ""

                    For k As Integer = 0 To toolDrow.Length - 1
                        trialDrow2 = dtPart3ToolMarks.Select("ToolId=" & toolDrow(k).Item("ToolId") & " AND AdmissionNo=" & admNo)
                        'part3 tools column name
                        xRow = xRow + 1
                        ' Only long names raise the row, to 25.5 points; shorter names leave the
                        ' row at its current height.
                        If Len(CStr(toolDrow(k).Item("ToolName"))) > 36 Then
                            shXl.Rows(xRow).RowHeight = 25.5
                        End If
                        setCellValues(shXl, "I" & xRow, part3Col1Data & xRow, True, False, 10, False, "   " & toolDrow(k).Item("ToolName"), False, rgbColor, False)

                        'part3 tools column grade
                        If trialDrow2.Length > 0 Then
                            If IsDBNull(trialDrow2(0).Item("ToolGrade")) Then
                                setCellValues(shXl, part3Col2Data & xRow, part3Col3Data & xRow, True, False, 10, True, "", False, rgbColor, False)
                            Else
                                setCellValues(shXl, part3Col2Data & xRow, part3Col3Data & xRow, True, False, 10, True, trialDrow2(0).Item("ToolGrade"), False, rgbColor, False)
                            End If
                            ' Each tool with marks overwrites this value, so the overall row shows
                            ' the OverAllGrade from the last such tool.
                            part3OverAllGrade = trialDrow2(0).Item("OverAllGrade")
                        Else
                            setCellValues(shXl, part3Col2Data & xRow, part3Col3Data & xRow, True, False, 10, True, "", False, rgbColor, False)
                        End If

                    Next

                    'part3 tool overall grade
                    xRow = xRow + 1
                    setCellValues(shXl, "I" & xRow, part3Col1Data & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                    setCellValues(shXl, part3Col2Data & xRow, part3Col3Data & xRow, True, True, 10, True, part3OverAllGrade, False, rgbColor, False)
                End If
            Next
            ' When there are no Part 3 subjects, this assignment never runs and part3EndRow stays
            ' at its default of 0, so the comparison below picks part2EndRow.
            part3EndRow = xRow
        End If


        ' Writing continues below the longer part. For example, if Part 2 ends at row 20 and Part
        ' 3 at row 17, xRow becomes 20.
        If part2EndRow > part3EndRow Then
            xRow = part2EndRow
        Else
            xRow = part3EndRow
        End If

        'alternate color P2 and P3
        For i As Integer = trialCount + 1 To xRow
            ' The banding covers both parts across C to the last Part 3 column and overwrites the
            ' per-cell fills set above. For example, if trialCount is 11, row 12 is lavender, row
            ' 13 is white, and so on. Rows with no content in the shorter part are banded as well.
            If i Mod 2 = 0 Then
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & i, part3Col3Data & i).Interior.Color = Rgb(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked Then
                    shXl.Range("C" & i, part3Col3Data & i).Interior.Color = Rgb(255, 255, 255)
                End If
            End If
        Next

        ' The remarks block is a 1-point spacer, a header row, and then a single text row whose
        ' height comes from txtRemarksHeight.
        If showRemarks = True Then
            xRow = xRow + 1
            shXl.Rows(xRow).RowHeight = 1
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = Rgb(226, 107, 10)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, part3Col3Data & xRow, True, True, 11, False, "Remarks", False, rgbColor, False)
            xRow = xRow + 1

            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            ' The text is read as centimetres and converted to points. A blank or non-numeric
            ' box gives 2 cm.
            Dim remarksHeight As Double
            If Double.TryParse(txtRemarksHeight.Text, remarksHeight) Then
                shXl.Range("C" & xRow, part3Col3Data & xRow).RowHeight = appXL.CentimetersToPoints(remarksHeight)
            Else
                shXl.Range("C" & xRow, part3Col3Data & xRow).RowHeight = appXL.CentimetersToPoints(2)
            End If
            ' The text box is always drawn; it is filled only when chkRemarks is checked and
            ' dtRemarks has a row for this student. This keeps the layout the same whether or not
            ' remarks exist.
            If chkRemarks.Checked = True Then
                If dtRemarks.Rows.Count > 0 Then
                    Dim drRemarks() As System.Data.DataRow
                    drRemarks = dtRemarks.Select("AdmissionNo=" & admNo)
                    If drRemarks.Length > 0 Then
                        setCellValues(shXl, "C" & xRow, part3Col3Data & xRow, True, False, 10, False, drRemarks(0).Item("TrialRemarks"), True, rgbColor, False)
                    Else
                        setCellValues(shXl, "C" & xRow, part3Col3Data & xRow, True, False, 10, False, "", True, rgbColor, False)
                    End If
                Else
                    setCellValues(shXl, "C" & xRow, part3Col3Data & xRow, True, False, 10, False, "", True, rgbColor, False)
                End If
            Else
                setCellValues(shXl, "C" & xRow, part3Col3Data & xRow, True, False, 10, False, "", True, rgbColor, False)
            End If

        End If
        ' The result block has the same shape as the remarks block: a spacer, an orange-marked
        ' header, and one row holding the text from getPromotionalRemarks.
        If chkPromotionalRemarks.Checked Then
            Dim promote As String = getPromotionalRemarks(admNo)

            xRow = xRow + 1
            shXl.Rows(xRow).RowHeight = 2.25
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = Rgb(226, 107, 10)

            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, part3Col3Data & xRow, True, True, 11, False, "Result", False, rgbColor, False)

            xRow = xRow + 1

            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If

            setCellValues(shXl, "C" & xRow, part3Col3Data & xRow, True, False, 10, False, promote, True, rgbColor, False)

        End If
        ' The footer header row for the grade descriptions always follows, whether or not the
        ' remarks and result blocks were drawn.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = 1
        xRow = xRow + 1
        shXl.Cells(xRow, 3).Interior.Color = Rgb(226, 107, 10)

        rgbColor = "177, 160, 199"
        shXl.Cells(xRow, 8).Interior.Color = Rgb(177, 160, 199)

        ' When chkShowMarkOnly is checked, one co-scholastic header spans the full width.
        ' Otherwise the row is split between scholastic and co-scholastic headers.
        If chkShowMarkOnly.Checked Then
            setCellValues(shXl, "D" & xRow, part3Col3Data & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor, False)
        Else
            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor, False)
            setCellValues(shXl, "I" & xRow, part3Col3Data & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor, False)
        End If



        xRow = xRow + 1
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            rgbColor = "231,227,249"
        End If
        ' v keeps the first description row so that xlDrawLines can be given the same three-row
        ' range after xRow moves on.
        Dim v As String = xRow
        If chkShowMarkOnly.Checked Then
            ' Each description box covers three rows. Because + binds tighter than &, a starting
            ' row of 30 gives an end cell of "Q32" (or "P32") rather than "Q302".
            setCellValues(shXl, "C" & xRow, part3Col3Data & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
        Else
            setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor, False)
            shXl.Range("C" & xRow, "H" & xRow + 2).WrapText = True
            setCellValues(shXl, "I" & xRow, part3Col3Data & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor, False)
        End If

        ' xRow is moved to the last row of the three-row description block, so the returned row is
        ' the bottom of what was written.
        xRow = xRow + 2

        rgbColor = "166,166,166"
        If newTabulation Then
            If chkShowMarkOnly.Checked = False Then
                xlDrawLines(shXl, v, v + 2, 9, 17, 1, False, False, False, True, False, False, False, 2, rgbColor)
            End If
        Else
            If chkShowMarkOnly.Checked = False Then
                xlDrawLines(shXl, v, v + 2, 9, 16, 1, False, False, False, True, False, False, False, 2, rgbColor)
            End If
        End If


        ' The caller receives the last row written and can place further content below it.
        Return xRow

    End Function

End Class
