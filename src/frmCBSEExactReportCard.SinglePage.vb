Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On entry xRow is the last row already used on the sheet, and on return it is the last row
    ''' this method wrote. admNo is placed into the Select filter expressions exactly as given,
    ''' without quotes.
    ''' </summary>
    Private Sub part2AndPart3SinglePage(shxl As Microsoft.Office.Interop.Excel.Worksheet, ByRef xRow As Integer, admNo As String)
        Dim drSubjectTools() As DataRow
        Dim drTrialMarksT1() As DataRow
        Dim drTrialMarksT2() As DataRow
        Dim drToolMarksT1() As DataRow
        Dim drToolMarksT2() As DataRow
        ' Set again for every Part 2 subject, so a subject that has tools never affects the next
        ' one.
        Dim IsShowTools As Boolean = False
        ' Head is the shared header row. part2Head and part3Head end up as the last row of each
        ' section, and Head_Part3 is given the same value as Head.
        Dim Head As Integer
        Dim part2Head As Integer
        Dim Head_Part3 As Integer
        Dim part3Head As Integer

        If chkShowCo_Scholastic_Subjects.Checked = True Then
            ' One new row holds the headers for both sections.
            xRow = xRow + 1

            shxl.Cells(xRow, 3).Interior.Color() = RGB(226, 107, 10)

            ' Each setCellValues call receives rgbColor as an argument, so rgbColor is assigned
            ' just before every call. Most term cells use green for Term 1 and yellow for Term 2
            ' when fill colour is on, and white otherwise.
            rgbColor = "177,160,199"
            setCellValues(shxl, "D" & xRow, "E" & xRow, True, True, 10, False, "Part 2-Co-Scholastic", False, rgbColor, False)

            If chkShowFillColor.Checked Then rgbColor = "201,208,110" Else rgbColor = "255,255,255"
            setCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)

            If chkShowFillColor.Checked Then rgbColor = "253,203,61" Else rgbColor = "255,255,255"
            setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)

            rgbColor = "177,160,199"
            setCellValues(shxl, "J" & xRow, "L" & xRow, True, True, 10, False, "Part 3-Discipline", False, rgbColor, False)
            If chkShowFillColor.Checked Then rgbColor = "201,208,110" Else rgbColor = "255,255,255"
            setCellValues(shxl, "M" & xRow, "N" & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)


            If chkShowFillColor.Checked Then rgbColor = "253,203,61" Else rgbColor = "255,255,255"
            setCellValues(shxl, "O" & xRow, "P" & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)

            ' Rows for both sections are counted from this header row. If a section writes no
            ' rows, its end row stays equal to Head.
            Head = xRow
            part2Head = Head
            part3Head = Head
            If dtPart2Subjects.Rows.Count > 0 Then
                For k As Integer = 0 To dtPart2Subjects.Rows.Count - 1

                    If chkShowFillColor.Checked = False Then rgbColor = "" Else rgbColor = "255,255,255"

                    If chkShowTools.Checked Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            ' Finds the tool rows for this subject's trial and subject. The
                            ' ShowToolInReportCard flag of the first matching row alone decides
                            ' whether every tool of the subject gets listed.
                            drSubjectTools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(k).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(k).Item("SubjectId"))
                            If drSubjectTools.Length > 0 Then
                                If drSubjectTools(0).Item("ShowToolInReportCard") = "Y" Then
                                    IsShowTools = True
                                Else
                                    IsShowTools = False
                                End If
                            Else
                                IsShowTools = False
                            End If
                        Else
                            IsShowTools = False
                        End If
                    Else
                        IsShowTools = False
                    End If

                    ' Gets this student's trial marks for Term 1 and Term 2. When there are
                    ' several matches, only the first row's grade is used further down.
                    drTrialMarksT1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drTrialMarksT2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)


                    ' Each subject takes one row, and each tool shown below it takes one more row.
                    xRow = xRow + 1
                    Dim sublength As Integer = CStr(dtPart2Subjects.Rows(k).Item("SubjectName")).Length
                    If chkShowFillColor.Checked = False Then rgbColor = "255,255,255" Else rgbColor = "231,227,249"
                    ' Names longer than 27 characters get a double row height of 28.5 so the
                    ' wrapped text shows on two lines. For example, a 30-character name gets 28.5,
                    ' while a 20-character name gets 14.25.
                    If sublength > 27 Then
                        shxl.Rows(xRow).RowHeight = "28.5"
                    Else
                        shxl.Rows(xRow).RowHeight = "14.25"
                    End If
                    setCellValues(shxl, "C" & xRow, "E" & xRow, True, False, 10, False, dtPart2Subjects.Rows(k).Item("SubjectName"), False, rgbColor, False)


                    shxl.Range("C" & xRow, "E" & xRow).Cells.WrapText = True

                    If chkShowFillColor.Checked Then rgbColor = "224,228,170" Else rgbColor = "255,255,255"
                    ' If the student has no Term 1 row, an empty value goes into the same range
                    ' with the same arguments. Every subject row therefore still writes both term
                    ' cells.
                    If drTrialMarksT1.Length > 0 Then
                        setCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True, drTrialMarksT1(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If

                    If chkShowFillColor.Checked Then rgbColor = "254,229,160" Else rgbColor = "255,255,255"
                    If drTrialMarksT2.Length > 0 Then
                        setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, drTrialMarksT2(0).Item("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If

                    ' drSubjectTools here is the result of this subject's lookup, because
                    ' IsShowTools can only become True after that Select ran in the same pass.
                    If IsShowTools = True Then
                        For T As Integer = 0 To drSubjectTools.Length - 1
                            ' Tool marks are filtered by tool, student, subject and term. Only the
                            ' first matching row is read.
                            drToolMarksT1 = dtPart2ToolMarks.Select("ToolId=" & drSubjectTools(T).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(k).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            drToolMarksT2 = dtPart2ToolMarks.Select("ToolId=" & drSubjectTools(T).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(k).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)
                            xRow = xRow + 1

                            If chkShowFillColor.Checked = False Then rgbColor = "255,255,255" Else rgbColor = "231, 227, 241"

                            ' Tool names use a 25-character limit for the taller row, while
                            ' subject names use 27.
                            If CStr(drSubjectTools(T).Item("ToolName")).Length > 25 Then
                                shxl.Rows(xRow).RowHeight = "28.5"
                            Else
                                shxl.Rows(xRow).RowHeight = "14.25"
                            End If
                            ' The three leading spaces indent the tool name under its subject.
                            setCellValues(shxl, "C" & xRow, "E" & xRow, True, False, 10, False, "   " & drSubjectTools(T).Item("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True

                            If chkShowFillColor.Checked Then rgbColor = "224,228,170" Else rgbColor = "255,255,255"
                            If drToolMarksT1.Length > 0 Then
                                ' A null tool grade is shown as an empty cell, in the same way as
                                ' a missing mark row.
                                If IsDBNull(drToolMarksT1(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True, drToolMarksT1(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                            If chkShowFillColor.Checked Then rgbColor = "254,229,160" Else rgbColor = "255,255,255"
                            If drToolMarksT2.Length > 0 Then
                                If IsDBNull(drToolMarksT2(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True, drToolMarksT2(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        Next
                    End If

                Next
                ' Last row of Part 2. It is compared with Part 3's last row at the end of the
                ' method.
                part2Head = xRow
            End If
            '----------------------------------------------Co-Scholastic----------

            Dim drSubjectToolsPart3() As DataRow
            Dim drTrialMarksT1Part3() As DataRow
            Dim drTrialMarksT2Part3() As DataRow
            Dim drToolMarksT1Part3() As DataRow
            Dim drToolMarksT2Part3() As DataRow
            Dim IsShowToolPart3 As Boolean = False
            Dim ogt As String
            Dim ogt2 As String
            Dim xRowOne As Integer

            IsShowToolPart3 = False
            ' xRow goes back to the header row so that Part 3 fills the same rows as Part 2, in
            ' columns J to P.
            Head_Part3 = Head
            xRow = Head
            If dtPart3Subjects.Rows.Count > 0 Then
                For k As Integer = 0 To dtPart3Subjects.Rows.Count - 1

                    If chkShowFillColor.Checked = False Then rgbColor = "" Else rgbColor = "255,255,255"

                    If chkShowTools.Checked Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            ' The Part 3 tool lookup filters only by TrialId. Part 2 filters by
                            ' both trial and subject.
                            drSubjectToolsPart3 = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(k).Item("TrialId"))
                            If drSubjectToolsPart3.Length > 0 Then
                                If drSubjectToolsPart3(0).Item("ShowToolInReportCard") = "Y" Then
                                    IsShowToolPart3 = True
                                Else
                                    IsShowToolPart3 = False
                                End If
                            Else
                                IsShowToolPart3 = False
                            End If
                        Else
                            IsShowToolPart3 = False
                        End If
                    Else
                        IsShowToolPart3 = False
                    End If
                    ' With no tools shown, a subject takes a single row that holds its overall
                    ' grade for each term.
                    If IsShowToolPart3 = False Then
                        drTrialMarksT1Part3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drTrialMarksT2Part3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)

                        xRow = xRow + 1
                        If chkShowFillColor.Checked Then rgbColor = "231,227,249" Else rgbColor = "255,255,255"
                        setCellValues(shxl, "J" & xRow, "L" & xRow, True, False, 10, False, dtPart3Subjects.Rows(k).Item("SubjectName"), False, rgbColor, False)

                        If chkShowFillColor.Checked Then rgbColor = "224,228,170" Else rgbColor = "255,255,255"
                        If drTrialMarksT1Part3.Length > 0 Then
                            ' Empty cells are written with the eighth argument set to False, and
                            ' cells that hold a grade with True.
                            If IsDBNull(drTrialMarksT1Part3(0).Item("OverAllGrade")) Then
                                setCellValues(shxl, "M" & xRow, "N" & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, "M" & xRow, "N" & xRow, True, True, 10, True, drTrialMarksT1Part3(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shxl, "M" & xRow, "N" & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If

                        If chkShowFillColor.Checked Then rgbColor = "254,229,160" Else rgbColor = "255,255,255"
                        If drTrialMarksT2Part3.Length > 0 Then
                            If IsDBNull(drTrialMarksT2Part3(0).Item("OverAllGrade")) Then
                                setCellValues(shxl, "O" & xRow, "P" & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, "O" & xRow, "P" & xRow, True, True, 10, True, drTrialMarksT2Part3(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shxl, "O" & xRow, "P" & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    Else
                        ' When tools are shown, each tool gets its own row, followed by an
                        ' "Overall Discipline" row. That row shows ogt and ogt2, which are reset
                        ' here for each subject.
                        ogt = ""
                        ogt2 = ""
                        ' These selects cover every student and tool in the table for the term.
                        ' drToolMarksT1T and drToolMarksT2T only decide whether the trial-mark
                        ' fallback below is used.
                        Dim drToolMarksT1T() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        Dim drToolMarksT2T() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim drToolMarksT3T() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                        ' The trial's overall grade is used only when the table has no tool marks
                        ' at all for Term 1. Otherwise ogt is taken from the tool rows in the
                        ' loop.
                        If drToolMarksT1T.Length = 0 Then
                            drTrialMarksT1Part3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If drTrialMarksT1Part3.Length > 0 Then
                                ogt = drTrialMarksT1Part3(0).Item("OverAllGrade")
                            End If
                        End If

                        If drToolMarksT2T.Length = 0 Then
                            drTrialMarksT2Part3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If drTrialMarksT2Part3.Length > 0 Then
                                ogt2 = drTrialMarksT2Part3(0).Item("OverAllGrade")
                            End If
                        End If

                        ' ogt and ogt2 are overwritten by every tool that has a mark row, so the
                        ' last such tool wins. For example, if tools A and B both have Term 1
                        ' rows, ogt ends as B's OverAllGrade.
                        For T As Integer = 0 To drSubjectToolsPart3.Length - 1
                            drToolMarksT1Part3 = dtPart3ToolMarks.Select("ToolId=" & drSubjectToolsPart3(T).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            drToolMarksT2Part3 = dtPart3ToolMarks.Select("ToolId=" & drSubjectToolsPart3(T).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            xRow = xRow + 1

                            ' A tool name longer than 22 characters sets the height to 21.75. A
                            ' shorter name leaves the height as it is, which may be the height
                            ' Part 2 already set on this shared row.
                            If Len(CStr(drSubjectToolsPart3(T).Item("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If

                            If chkShowFillColor.Checked Then rgbColor = "231,227,249" Else rgbColor = "255,255,255"
                            setCellValues(shxl, "J" & xRow, "L" & xRow, True, False, 10, False, "   " & drSubjectToolsPart3(T).Item("ToolName"), False, rgbColor, False)

                            If chkShowFillColor.Checked Then rgbColor = "224,228,170" Else rgbColor = "255,255,255"
                            If drToolMarksT1Part3.Length > 0 Then


                                If IsDBNull(drToolMarksT1Part3(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, "M" & xRow, "N" & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, "M" & xRow, "N" & xRow, True, False, 10, True, drToolMarksT1Part3(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                ' The overall grade stored on the tool mark row replaces any
                                ' earlier value, including the trial fallback.
                                ogt = drToolMarksT1Part3(0).Item("OverAllGrade")
                            Else
                                setCellValues(shxl, "M" & xRow, "N" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                            If chkShowFillColor.Checked Then rgbColor = "254,229,160" Else rgbColor = "255,255,255"
                            If drToolMarksT2Part3.Length > 0 Then
                                If IsDBNull(drToolMarksT2Part3(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, "O" & xRow, "P" & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, "O" & xRow, "P" & xRow, True, False, 10, True, drToolMarksT2Part3(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                ogt2 = drToolMarksT2Part3(0).Item("OverAllGrade")
                            Else
                                setCellValues(shxl, "O" & xRow, "P" & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                        Next
                        ' The summary row comes right after the last tool row of the subject.
                        xRow = xRow + 1
                        If chkShowFillColor.Checked Then rgbColor = "231,227,249" Else rgbColor = "255,255,255"
                        setCellValues(shxl, "J" & xRow, "L" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)

                        If chkShowFillColor.Checked Then rgbColor = "224,228,170" Else rgbColor = "255,255,255"
                        setCellValues(shxl, "M" & xRow, "N" & xRow, True, True, 10, True, ogt, False, rgbColor, False)

                        If chkShowFillColor.Checked Then rgbColor = "254,229,160" Else rgbColor = "255,255,255"
                        setCellValues(shxl, "O" & xRow, "P" & xRow, True, True, 10, True, ogt2, False, rgbColor, False)
                    End If
                Next
                ' Last row of Part 3. If Part 3 had no subjects, this stays equal to Head.
                part3Head = xRow
            End If

            ' The taller section decides where xRow ends. Since Head_Part3 equals Head, both
            ' branches measure from the same row. Example: Head = 20, Part 2 ends at 26 and Part 3
            ' at 23, so xRow = 26 and xRowOne = 6, which covers rows 21 to 26.
            If part2Head > part3Head Then
                xRow = part2Head
                xRowOne = part2Head - Head
            Else
                xRow = part3Head
                xRowOne = part3Head - Head_Part3
            End If
            ' If neither section wrote a row, xRowOne is 0 and no fill is applied. xRow is already
            ' set at this point.
            If xRowOne <= 0 Then Exit Sub
            ' Repaints the whole block down to the taller section's last row, so cells below the
            ' shorter section get the same column colours. This replaces the colours written cell
            ' by cell above.
            If chkShowFillColor.Checked Then
                shxl.Range("C" & Head + 1, "E" & Head + xRowOne).Interior.Color = RGB(231, 227, 249)
                shxl.Range("J" & Head + 1, "L" & Head + xRowOne).Interior.Color = RGB(231, 227, 249)

                shxl.Range("F" & Head + 1, "G" & Head + xRowOne).Interior.Color = RGB(224, 228, 170)
                shxl.Range("M" & Head + 1, "N" & Head + xRowOne).Interior.Color = RGB(224, 228, 170)

                shxl.Range("H" & Head + 1, "I" & Head + xRowOne).Interior.Color = RGB(254, 229, 160)
                shxl.Range("O" & Head + 1, "P" & Head + xRowOne).Interior.Color = RGB(254, 229, 160)
            Else

                shxl.Range("C" & Head + 1, "E" & Head + xRowOne).Interior.Color = RGB(255, 255, 255)
                shxl.Range("J" & Head + 1, "L" & Head + xRowOne).Interior.Color = RGB(255, 255, 255)

                shxl.Range("F" & Head + 1, "G" & Head + xRowOne).Interior.Color = RGB(255, 255, 255)
                shxl.Range("M" & Head + 1, "N" & Head + xRowOne).Interior.Color = RGB(255, 255, 255)

                shxl.Range("H" & Head + 1, "I" & Head + xRowOne).Interior.Color = RGB(255, 255, 255)
                shxl.Range("O" & Head + 1, "P" & Head + xRowOne).Interior.Color = RGB(255, 255, 255)

            End If
        End If
    End Sub

End Class
