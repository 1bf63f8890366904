' Writes the Part 2 (co-scholastic) and Part 3 (discipline) blocks of one student's report card
' into an Excel worksheet, starting just below the row the caller passes in. Column letters are
' chosen first from the tabulation flags. Each block then gets a header row followed by one row
' per subject with Term 1 and Term 2 grades, looked up with DataTable.Select filters over the
' form's Part 2 and Part 3 tables. Tool rows can be added beneath a subject. xRow is shared with
' the caller by reference and is advanced once for every row written, while the form's rgbColor
' field is reset before each setCellValues call that uses it.
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because xRow is ByRef, on return it holds the last row written, so the caller can continue
    ''' below it. It stays unchanged when the checkbox is off or both subject tables are empty.
    ''' admNo is placed directly into every Select filter, together with the form's term id
    ''' constants.
    ''' </summary>
    Private Sub part2AndPart3DoublePage(ByVal shxl As Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        Dim showToolInReportCard As Boolean = False
        Dim rowsTT As DataRow()
        Dim drTrialMarks1 As DataRow()
        Dim drTrialMarks2 As DataRow()
        Dim drToolMarks1 As DataRow()
        Dim drToolMarks2 As DataRow()
        Dim xToolCols1 As String
        Dim xToolCols2 As String
        Dim xTrialCols1 As String
        Dim xTrialCols2 As String
        Dim xTrialCols3 As String

        ' Picks the column layout as five letters: the end of the name span (from C), then the
        ' start and end of Term 1, then the start and end of Term 2. Example: with new tabulation
        ' plus single-term classes 9/10, names span C..K, Term 1 spans L..N and Term 2 spans O..Q.
        ' Other new tabulation uses C..L, M..O and P..R. The legacy layout uses C..J, K..M and
        ' N..P.
        If newTabulation Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                xToolCols1 = "K"
                xToolCols2 = "L"
                xTrialCols1 = "N"
                xTrialCols2 = "O"
                xTrialCols3 = "Q"
            Else
                xToolCols1 = "L"
                xToolCols2 = "M"
                xTrialCols1 = "O"
                xTrialCols2 = "P"
                xTrialCols3 = "R"
            End If

        Else
            xToolCols1 = "J"
            xToolCols2 = "K"
            xTrialCols1 = "M"
            xTrialCols2 = "N"
            xTrialCols3 = "P"
        End If

        ' Nothing in either part is written unless this checkbox is ticked.
        If chkShowCo_Scholastic_Subjects.Checked Then

            ' Opens a new row for the Part 2 header whenever either part has subjects. The Part 3
            ' block below adds its own header row again.
            If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then
                xRow = xRow + 1
                ' Only cell C of the header row is filled orange. The header text itself starts at
                ' column D, so C shows as a coloured marker beside it.
                shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                ' The header fill is fixed lavender, whether or not fill colour is switched on.
                rgbColor = "177,160,199"
            End If

            'ASSESSMENT-2 Co-Scholastic areas (Marks & Grades)
            If dtPart2Subjects.Rows.Count > 0 Then
                setCellValues(shxl, "D" & xRow, xToolCols1 & xRow, True, True, 10, False, "Part 2-Co-Scholastic", False, rgbColor, False)

                ' Term column headings use a green (Term 1) or amber (Term 2) fill only when fill
                ' colour is on, and plain white otherwise. The same pairing is reused for the
                ' grade cells below.
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)

                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)

                ' Each subject produces one row, plus one row per tool when its tools are shown.
                ' This keeps xRow strictly increasing as rows are added.
                For ctr = 0 To dtPart2Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Tools are shown only when the Show Tools box is ticked and the Part 2 tool
                    ' table has rows for this subject's TrialId and SubjectId. The decision rests
                    ' on the ShowToolInReportCard flag of the first matching tool alone. When it
                    ' is "Y", every matching tool is listed.
                    If chkShowTools.Checked = True Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            rowsTT = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(ctr)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(ctr)("SubjectId"))
                            If rowsTT.Length > 0 Then
                                If rowsTT(0)("ShowToolInReportCard") = "Y" Then
                                    showToolInReportCard = True
                                Else
                                    showToolInReportCard = False
                                End If
                            Else
                                showToolInReportCard = False
                            End If
                        Else
                            showToolInReportCard = False
                        End If
                    Else
                        showToolInReportCard = False
                    End If
                    ' The trial grade for each term is looked up per trial, student and term. Only
                    ' the first matching row is used, and a missing row leaves the cell blank but
                    ' still formatted.
                    drTrialMarks1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(ctr)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drTrialMarks2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(ctr)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)

                    xRow = xRow + 1
                    Dim xlen As Integer = CStr(dtPart2Subjects.Rows(ctr)("SubjectName")).Length
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"
                    End If
                    ' The subject name goes across column C to the end of the name span chosen
                    ' above.
                    setCellValues(shxl, "C" & xRow, xToolCols1 & xRow, True, False, 10, False, dtPart2Subjects.Rows(ctr)("SubjectName"), False, rgbColor, False)
                    ' Wrapping lets long subject names break inside the name span instead of
                    ' spilling into the grade columns.
                    shxl.Range("C" & xRow & ":" & xToolCols1 & xRow).Cells.WrapText = True


                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If

                    If drTrialMarks1.Length > 0 Then
                        setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, True, 10, True, drTrialMarks1(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If

                    If chkShowFillColor.Checked = True Then
                        rgbColor = "254,229,160"
                    Else
                        rgbColor = "255,255,255"
                    End If

                    If drTrialMarks2.Length > 0 Then
                        setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, True, 10, True, drTrialMarks2(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If

                    ' This branch is reached only when showToolInReportCard was set True in this
                    ' same iteration. That can happen only after rowsTT was filled for this
                    ' subject, so rowsTT never refers to another subject here.
                    If showToolInReportCard = True Then
                        For ctr1 = 0 To rowsTT.Length - 1
                            ' Tool marks are matched by tool, student, subject and term. Term 1
                            ' and Term 2 are fetched separately so each can be blank on its own.
                            drToolMarks1 = dtPart2ToolMarks.Select("ToolId=" & rowsTT(ctr1)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(ctr)("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            drToolMarks2 = dtPart2ToolMarks.Select("ToolId=" & rowsTT(ctr1)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(ctr)("SubjectId") & " And TermId=" & gcnstTerm2Id)
                            xRow = xRow + 1

                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If
                            Dim xlen1 As Integer = CStr(rowsTT(ctr1)("ToolName")).Length
                            ' The three leading spaces indent the tool name, setting it visually
                            ' under its subject.
                            setCellValues(shxl, "C" & xRow & "", xToolCols1 & xRow, True, False, 10, False, "   " & rowsTT(ctr1)("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow & ":" & xToolCols1 & xRow).Cells.WrapText = True

                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If

                            If drToolMarks1.Length > 0 Then
                                ' A stored null grade is written as an empty cell rather than
                                ' passed to setCellValues.
                                If IsDBNull(drToolMarks1(0)("ToolGrade")) Then
                                    setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, False, 10, True, drToolMarks1(0)("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                            If chkShowFillColor.Checked = True Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If

                            If drToolMarks2.Length > 0 Then
                                If IsDBNull(drToolMarks2(0)("ToolGrade")) Then
                                    setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, False, 10, True, drToolMarks2(0)("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                        Next ctr1

                    End If

                Next ctr
            End If

            'ASSESSMENT-3 Co-Scholastic areas (Marks & Grades)
            Dim displayTerm3Sub As Boolean = False
            ' Part 3 gets its own header row with the same orange marker in column C and the
            ' lavender fill as Part 2. The term heading cells follow the same colour rules.
            If dtPart3Subjects.Rows.Count > 0 Then
                xRow = xRow + 1
                shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177,160,199"
                setCellValues(shxl, "D" & xRow, xToolCols1 & xRow, True, True, 10, False, "Part 3-Discipline", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)
                For ctr = 0 To dtPart3Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If chkShowTools.Checked = True Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            ' Unlike Part 2, Part 3 tools are matched by TrialId only. All tools
                            ' of the trial are listed when the first one's flag is "Y".
                            rowsTT = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(ctr)("TrialId"))
                            If rowsTT.Length > 0 Then
                                If rowsTT(0)("ShowToolInReportCard") = "Y" Then
                                    displayTerm3Sub = True
                                Else
                                    displayTerm3Sub = False
                                End If
                            Else
                                displayTerm3Sub = False
                            End If
                        Else
                            displayTerm3Sub = False
                        End If
                    Else
                        displayTerm3Sub = False
                    End If
                    ' Without tools, a discipline subject is one row like a Part 2 subject. Here,
                    ' a null OverAllGrade is also turned into a blank cell.
                    If displayTerm3Sub = False Then
                        drTrialMarks1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(ctr)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drTrialMarks2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(ctr)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "231,227,249"
                        End If
                        setCellValues(shxl, "C" & xRow, xToolCols1 & xRow, True, False, 10, False, dtPart3Subjects.Rows(ctr)("SubjectName"), False, rgbColor, False)
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "224,228,170"
                        End If
                        If drTrialMarks1.Length > 0 Then
                            If IsDBNull(drTrialMarks1(0)("OverAllGrade")) Then
                                setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, True, 10, True, drTrialMarks1(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "254,229,160"
                        End If
                        If drTrialMarks2.Length > 0 Then
                            If IsDBNull(drTrialMarks2(0)("OverAllGrade")) Then
                                setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, True, 10, True, drTrialMarks2(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    Else
                        ' With tools shown, the subject name row is replaced by one row per tool
                        ' and a closing "Overall Discipline" row. The two strings collect the
                        ' grades for that closing row and stay empty when nothing is found.
                        Dim discOverAllgrade1 As String = ""
                        Dim discOverAllgrade2 As String = ""
                        Dim term3Marks1 As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        Dim term3Marks2 As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim term3Marks3 As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                        ' The trial-level grade is used only when the Part 3 tool table has no
                        ' rows at all for that term. The check covers the whole table, not just
                        ' this student. Example: if Term 1 has tool rows for other students only,
                        ' the trial grade is not read and the Term 1 overall grade stays empty
                        ' unless a tool of this student supplies one.
                        If term3Marks1.Length = 0 Then
                            drTrialMarks1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(ctr)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If drTrialMarks1.Length > 0 AndAlso Not IsDBNull(drTrialMarks1(0)("OverAllGrade")) Then
                                discOverAllgrade1 = drTrialMarks1(0)("OverAllGrade")
                            End If
                        End If
                        If term3Marks2.Length = 0 Then
                            drTrialMarks2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(ctr)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If drTrialMarks2.Length > 0 AndAlso Not IsDBNull(drTrialMarks2(0)("OverAllGrade")) Then
                                discOverAllgrade2 = drTrialMarks2(0)("OverAllGrade")
                            End If
                        End If

                        ' rowsTT here is the Part 3 tool list chosen at the top of this iteration.
                        ' This loop writes one indented row per tool.
                        For ctr1 = 0 To rowsTT.Length - 1
                            ' Part 3 tool marks are matched by tool, student and term, without a
                            ' SubjectId condition.
                            drToolMarks1 = dtPart3ToolMarks.Select("ToolId=" & rowsTT(ctr1)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            drToolMarks2 = dtPart3ToolMarks.Select("ToolId=" & rowsTT(ctr1)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)

                            xRow = xRow + 1
                            ' Tool names longer than 22 characters get a taller row so the text
                            ' has room for a second line.
                            If Len(CStr(rowsTT(ctr1)("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231,227,249"
                            End If
                            setCellValues(shxl, "C" & xRow & "", xToolCols1 & xRow, True, False, 10, False, "   " & rowsTT(ctr1)("ToolName"), False, rgbColor, False)
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "224,228,170"
                            End If
                            If drToolMarks1.Length > 0 Then
                                If IsDBNull(drToolMarks1(0)("ToolGrade")) Then
                                    setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, False, 10, True, drToolMarks1(0)("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Each tool that has a Term 1 mark overwrites the overall grade.
                                ' The value shown for Term 1 therefore comes from the last such
                                ' tool in rowsTT, replacing any trial grade found earlier.
                                discOverAllgrade1 = drToolMarks1(0)("OverAllGrade")
                            Else
                                setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "254,229,160"
                            End If

                            If drToolMarks2.Length > 0 Then
                                If IsDBNull(drToolMarks2(0)("ToolGrade")) Then
                                    setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, False, 10, True, drToolMarks2(0)("ToolGrade"), False, rgbColor, False)
                                End If

                                ' The same last-tool-wins rule applies to the Term 2 overall
                                ' grade.
                                discOverAllgrade2 = drToolMarks2(0)("OverAllGrade")
                            Else
                                setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                        Next ctr1
                        ' The summary row goes directly under the last tool row. It is written
                        ' even when no grade was found, in which case its grade cells are left
                        ' empty.
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "231,227,249"
                        End If
                        ' The label spans the same name columns as the tool rows. It uses the same
                        ' fill rules as the subject rows.
                        setCellValues(shxl, "C" & xRow, xToolCols1 & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "224,228,170"
                        End If
                        ' The Term 1 and Term 2 overall grades gathered above fill the two term
                        ' spans of the summary row.
                        setCellValues(shxl, xToolCols2 & xRow, xTrialCols1 & xRow, True, True, 10, True, discOverAllgrade1, False, rgbColor, False)
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "254,229,160"
                        End If
                        setCellValues(shxl, xTrialCols2 & xRow, xTrialCols3 & xRow, True, True, 10, True, discOverAllgrade2, False, rgbColor, False)
                    End If
                Next ctr
            End If
        End If
    End Sub
End Class
