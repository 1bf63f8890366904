' Writes the co-scholastic (Part 2) and discipline (Part 3) blocks of a single-page report card
' into an Excel worksheet for one admission number. Part 2 subjects and their optional tool rows
' go down columns C to I. Then xRow is moved back so that Part 3 subjects fill the columns from J
' onward on the same rows, side by side. Grades come from DataTable.Select lookups on form-level
' tables, keyed by trial, subject, tool, admission number and term. Cell colours reach
' SetCellValues through the shared rgbColor field, and a final pass repaints the whole block down
' to the taller of the two columns.
Imports Microsoft.Reporting.WinForms
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On entry xRow must hold the last row already used on the sheet. On exit it holds the last
    ''' row this block used, so the caller can continue below it. Nothing is written, and xRow is
    ''' left unchanged, unless the co-scholastic checkbox is ticked.
    ''' </summary>
    Private Sub part2AndPart3SinglePage(ByVal shxl As Excel.Worksheet,
                                     ByRef xRow As Integer, ByVal admNo As String)
        ' This flag is set again for every subject in both loops, so a value from one subject
        ' never carries into the next.
        Dim toolAvailable As Boolean = False
        Dim dRowsTrialTerm1() As DataRow
        Dim dRowsTrialTerm2() As DataRow
        Dim dRowsToolTerm1() As DataRow
        Dim dRowsToolTerm2() As DataRow
        Dim dRowsToolShow() As DataRow
        ' Both parts start on the same row. The end row of Part 2 is kept so it can be compared
        ' with the end row of Part 3 after xRow is moved back.
        Dim coScholasticStartRow, coScholasticEndRow As Integer
        ' These letters locate the Part 3 block. The name cell spans J to sGradeCol1, the Term 1
        ' grade spans sGradeCol2 to sGradeCol3, and the Term 2 grade spans sGradeCol4 to
        ' sGradeCol5.
        Dim sGradeCol1, sGradeCol2, sGradeCol3, sGradeCol4, sGradeCol5 As String
        'set cell for new tabulation or old tabulation
        If newTabulation = True Then
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                sGradeCol1 = "M"
                sGradeCol2 = "N"
                sGradeCol3 = "O"
                sGradeCol4 = "P"
                sGradeCol5 = "Q"
            Else
                sGradeCol1 = "N"
                sGradeCol2 = "O"
                sGradeCol3 = "P"
                sGradeCol4 = "Q"
                sGradeCol5 = "R"
            End If
        Else
            sGradeCol1 = "L"
            sGradeCol2 = "M"
            sGradeCol3 = "N"
            sGradeCol4 = "O"
            sGradeCol5 = "P"
        End If
        'add data for Part-2 and Part-3 Co_Scholastic and Subject 
        Dim dRowsToolTermShow() As DataRow = Nothing
        ' The whole Part 2 / Part 3 section, including the final repaint, depends on this
        ' checkbox.
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            ' One shared header row is added when either part has subjects. Column C on that row
            ' gets a solid accent colour, and rgbColor is primed for the first header cell.
            If dtPart3Subjects.Rows.Count > 0 Or dtPart2Subjects.Rows.Count > 0 Then
                xRow += 1
                shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                rgbColor = "177,160,199"
            End If
            ' The Part 2 header fills D to I. It also writes blank, coloured cells across the Part
            ' 3 header columns, so the row stays formatted even when Part 3 has no subjects.
            If dtPart2Subjects.Rows.Count > 0 Then
                SetCellValues(shxl, "D" & xRow, "E" & xRow, True, True, 10, False,
                          "Part 2-Co-Scholastic", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                SetCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True,
                              "Term 1", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                SetCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True,
                              "Term 2", False, rgbColor, False)
                rgbColor = "177,160,199"
                ' These blank cells are overwritten on the same row by the Part 3 header below
                ' whenever Part 3 has subjects.
                SetCellValues(shxl, "J" & xRow, sGradeCol1 & xRow, True, True, 10, False,
                              "", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, True, 10, True,
                              "", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, True, 10, True,
                              "", False, rgbColor, False)

            End If

            ' The Part 3 header is written on the same header row as Part 2. Each of its three
            ' cells uses the plain white colour when fill colour is off.
            If dtPart3Subjects.Rows.Count > 0 Then
                If chkShowFillColor.Checked = True Then
                    rgbColor = "177,160,199"
                Else
                    rgbColor = "255,255,255"
                End If
                SetCellValues(shxl, "J" & xRow, sGradeCol1 & xRow, True, True, 10, False,
                              "Part 3-Discipline", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, True, 10, True,
                              "Term 1", False, rgbColor, False)
                If chkShowFillColor.Checked = True Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
                SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, True, 10, True,
                              "Term 2", False, rgbColor, False)
            End If
            ' The header row is the anchor. Both parts write their first data row at
            ' coScholasticStartRow + 1.
            coScholasticStartRow = xRow
            If dtPart2Subjects.Rows.Count > 0 Then
                For i As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Tool rows are shown only when the Show Tools option is on and a tool row
                    ' exists for this trial and subject. Only the first matching row's
                    ' ShowToolInReportCard value decides it, and that value must be exactly "Y".
                    If chkShowTools.Checked = True Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            dRowsToolShow = dtPart2Tools.
                                Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId"))
                            If dRowsToolShow.Length > 0 Then
                                If dRowsToolShow(0)("ShowToolInReportCard") = "Y" Then
                                    toolAvailable = True
                                Else
                                    toolAvailable = False
                                End If
                            Else
                                toolAvailable = False
                            End If
                        Else
                            toolAvailable = False
                        End If
                    Else
                        toolAvailable = False
                    End If
                    ' Term 1 and Term 2 grades are found by trial, admission number and term. Only
                    ' the first matching row is read, so duplicate rows beyond the first are
                    ' ignored.
                    dRowsTrialTerm1 = dtPart2TrialMarks.
                        Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    dRowsTrialTerm2 = dtPart2TrialMarks.
                        Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)

                    xRow += 1
                    ' Subject names longer than 27 characters get a double-height row (28.5
                    ' points) and wrapped text. Shorter names use the single height of 14.25
                    ' points.
                    Dim textLen As Integer = CStr(dtPart2Subjects.Rows(i)("SubjectName")).Length
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"
                    End If
                    If textLen > 27 Then
                        shxl.Rows(xRow).RowHeight = "28.5"
                    Else
                        shxl.Rows(xRow).RowHeight = "14.25"
                    End If
                    SetCellValues(shxl, "C" & xRow, "E" & xRow, True, False, 10, False,
                          dtPart2Subjects.Rows(i)("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, "E" & xRow).Cells.WrapText = True
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "224,228,170"
                    End If
                    ' A missing term row still writes an empty, coloured cell, so the grid has no
                    ' gaps.
                    If dRowsTrialTerm1.Length > 0 Then

                        SetCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True,
                                      dRowsTrialTerm1(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        SetCellValues(shxl, "F" & xRow, "G" & xRow, True, True, 10, True,
                                      "", False, rgbColor, False)
                    End If
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "254,229,160"
                    End If
                    If dRowsTrialTerm2.Length > 0 Then

                        SetCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True,
                                      dRowsTrialTerm2(0)("OverAllGrade"), False, rgbColor, False)
                    Else
                        SetCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True,
                                      "", False, rgbColor, False)
                    End If
                    ' Each shown tool gets its own row directly under its subject, with its name
                    ' indented by three spaces. Each tool also moves xRow down, so a subject with
                    ' three tools uses four rows.
                    If toolAvailable = True Then
                        For j As Integer = 0 To dRowsToolShow.Length - 1
                            dRowsToolTerm1 = dtPart2ToolMarks.Select("ToolId=" & dRowsToolShow(j)("ToolId") &
                                                             " AND AdmissionNo=" & admNo &
                                                             "AND SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            dRowsToolTerm2 = dtPart2ToolMarks.Select("ToolId=" & dRowsToolShow(j)("ToolId") &
                                                             " AND AdmissionNo=" & admNo &
                                                             "AND SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId") & " And TermId=" & gcnstTerm2Id)
                            xRow += 1
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If
                            ' Tool names over 25 characters get the double height of 28.5 points,
                            ' using a lower limit than subject names because of the three-space
                            ' indent.
                            If CStr(dRowsToolShow(j)("ToolName")).Length > 25 Then
                                shxl.Rows(xRow).RowHeight = "28.5"
                            Else
                                shxl.Rows(xRow).RowHeight = "14.25"
                            End If
                            SetCellValues(shxl, "C" & xRow, "E" & xRow, True, False, 10, False,
                                    "   " & dRowsToolShow(j)("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "224,228,170"
                            End If
                            If dRowsToolTerm1.Length > 0 Then
                                ' A tool mark row whose ToolGrade is DBNull is written as an empty
                                ' cell rather than passing DBNull to SetCellValues.
                                If IsDBNull(dRowsToolTerm1(0)("ToolGrade")) = True Then
                                    SetCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True,
                                                 "", False, rgbColor, False)
                                Else
                                    SetCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True,
                                                    dRowsToolTerm1(0)("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                SetCellValues(shxl, "F" & xRow, "G" & xRow, True, False, 10, True,
                                              "", False, rgbColor, False)
                            End If
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "254,229,160"
                            End If
                            If dRowsToolTerm2.Length > 0 Then
                                If IsDBNull(dRowsToolTerm2(0)("ToolGrade")) = True Then
                                    SetCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True,
                                                 "", False, rgbColor, False)
                                Else
                                    SetCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True,
                                                  dRowsToolTerm2(0)("ToolGrade"), False, rgbColor, False)
                                End If

                            Else
                                SetCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True,
                                              "", False, rgbColor, False)
                            End If
                        Next
                    End If
                Next
            End If
            ' Part 2 stops here. xRow is moved back to the header row so Part 3 is written beside
            ' Part 2 in the J-onward columns, not below it.
            coScholasticEndRow = xRow
            xRow = coScholasticStartRow
            If dtPart3Subjects.Rows.Count > 0 Then
                For i As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If chkShowTools.Checked = True Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            ' Part 3 tools are matched by TrialId alone, while Part 2 matches by
                            ' trial and subject. The same first-row ShowToolInReportCard check
                            ' then decides whether tools are shown.
                            dRowsToolShow = dtPart3Tools.
                                Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId"))

                            If dRowsToolShow.Length > 0 Then
                                If dRowsToolShow(0)("ShowToolInReportCard") = "Y" Then
                                    toolAvailable = True
                                Else
                                    toolAvailable = False
                                End If
                            Else
                                toolAvailable = False
                            End If
                        Else
                            toolAvailable = False
                        End If
                    Else
                        toolAvailable = False
                    End If
                    ' Without tools, a Part 3 subject takes one row: its name and its two term
                    ' grades. A DBNull or missing grade gives an empty cell.
                    If toolAvailable = False Then
                        dRowsTrialTerm1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") &
                            " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        dRowsTrialTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") &
                           " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        xRow += 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        SetCellValues(shxl, "J" & xRow, sGradeCol1 & xRow, True, False, 10, False,
                       dtPart3Subjects.Rows(i)("SubjectName"), False, rgbColor, False)
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "224,228,170"
                        End If
                        If dRowsTrialTerm1.Length > 0 Then
                            If IsDBNull(dRowsTrialTerm1(0)("OverAllGrade")) = True Then
                                SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, True, 10, False,
                              "", False, rgbColor, False)
                            Else
                                SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, True, 10, True,
                              dRowsTrialTerm1(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, True, 10, False,
                              "", False, rgbColor, False)
                        End If
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "254,229,160"
                        End If
                        If dRowsTrialTerm2.Length > 0 Then
                            If IsDBNull(dRowsTrialTerm2(0)("OverAllGrade")) = True Then
                                SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, True, 10, False,
                              "", False, rgbColor, False)
                            Else
                                SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, True, 10, True,
                             dRowsTrialTerm2(0)("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, True, 10, False,
                              "", False, rgbColor, False)
                        End If
                    Else
                        ' With tools, the subject is shown as one row per tool and then an
                        ' "Overall Discipline" row. The two overall strings start empty and stay
                        ' empty if nothing below fills them.
                        Dim overallTerm1Mark As String = ""
                        Dim overallTerm2Mark As String = ""
                        ' These term-wide selects are not narrowed by student or tool. The trial's
                        ' OverAllGrade is used as the fallback only when the tool-mark table has
                        ' no row at all for that term.
                        dRowsToolTerm1 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        dRowsToolTerm2 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim dRowsToolTerm3 As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                        If dRowsToolTerm1.Length = 0 Then
                            dRowsTrialTerm1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") &
                                " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If dRowsTrialTerm1.Length > 0 AndAlso Not IsDBNull(dRowsTrialTerm1(0)("OverAllGrade")) Then
                                overallTerm1Mark = dRowsTrialTerm1(0)("OverAllGrade")
                            End If
                        End If
                        If dRowsToolTerm2.Length = 0 Then
                            dRowsTrialTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") &
                               " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If dRowsTrialTerm2.Length > 0 AndAlso Not IsDBNull(dRowsTrialTerm2(0)("OverAllGrade")) Then
                                overallTerm2Mark = dRowsTrialTerm2(0)("OverAllGrade")
                            End If
                        End If
                        ' For each tool, that student's Term 1 and Term 2 tool marks are found by
                        ' tool, admission number and term.
                        For j As Integer = 0 To dRowsToolShow.Length - 1
                            dRowsToolTerm1 = dtPart3ToolMarks.Select("ToolId=" & dRowsToolShow(j)("ToolId") &
                                                              " AND AdmissionNo=" & admNo &
                                                             " And TermId=" & gcnstTerm1Id)
                            dRowsToolTerm2 = dtPart3ToolMarks.Select("ToolId=" & dRowsToolShow(j)("ToolId") &
                                                             " AND AdmissionNo=" & admNo &
                                                             " And TermId=" & gcnstTerm2Id)
                            xRow += 1
                            ' The row height is only raised (to 21.75 points) for long tool names
                            ' and is never reset. On a row that Part 2 also used, the height Part
                            ' 2 set stays unless this raises it.
                            If Len(CStr(dRowsToolShow(j)("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            SetCellValues(shxl, "J" & xRow, sGradeCol1 & xRow, True, False, 10, False,
                                         "   " & dRowsToolShow(j)("ToolName"), False, rgbColor, False)
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "224,228,170"
                            End If
                            If dRowsToolTerm1.Length > 0 Then
                                If IsDBNull(dRowsToolTerm1(0)("ToolGrade")) = True Then
                                    SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, False, 10, True,
                                              "", False, rgbColor, False)
                                Else
                                    SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, False, 10, True,
                                                  dRowsToolTerm1(0)("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Every tool that has a mark overwrites the overall value, so the
                                ' last tool in dRowsToolShow with a mark decides it. For example,
                                ' if tools A then B both have Term 1 rows, B's OverAllGrade is
                                ' shown.
                                overallTerm1Mark = dRowsToolTerm1(0)("OverAllGrade")
                            Else
                                SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, False, 10, True,
                                              "", False, rgbColor, False)
                            End If
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "254,229,160"
                            End If
                            If dRowsToolTerm2.Length > 0 Then
                                If IsDBNull(dRowsToolTerm2(0)("ToolGrade")) = True Then
                                    SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, False, 10, True,
                                             "", False, rgbColor, False)
                                Else
                                    SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, False, 10, True,
                                                  dRowsToolTerm2(0)("ToolGrade"), False, rgbColor, False)
                                End If
                                overallTerm2Mark = dRowsToolTerm2(0)("OverAllGrade")
                            Else
                                SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, False, 10, True,
                                              "", False, rgbColor, False)
                            End If
                        Next
                        ' The "Overall Discipline" row comes after the tool rows and shows the
                        ' overall values collected above, empty when neither source had one.
                        xRow += 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        SetCellValues(shxl, "J" & xRow, sGradeCol1 & xRow, True, True, 10, False,
                                         "Overall Discipline", False, rgbColor, False)
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "224,228,170"
                        End If
                        SetCellValues(shxl, sGradeCol2 & xRow, sGradeCol3 & xRow, True, True, 10, True,
                                      overallTerm1Mark, False, rgbColor, False)
                        If chkShowFillColor.Checked = False Then
                            rgbColor = "255,255,255"
                        Else
                            rgbColor = "254,229,160"
                        End If
                        SetCellValues(shxl, sGradeCol4 & xRow, sGradeCol5 & xRow, True, True, 10, True,
                                      overallTerm2Mark, False, rgbColor, False)

                    End If
                Next
            End If
            ' The block ends at whichever part reached the lower row. For example, if the header
            ' is row 20, Part 2 ends at 25 and Part 3 at 23, then xRow becomes 25 and
            ' coSCholasticSpace becomes 5.
            Dim coSCholasticEndRowMax As Integer
            Dim coSCholasticSpace As Integer
            coSCholasticEndRowMax = xRow
            If coScholasticEndRow > coSCholasticEndRowMax Then
                xRow = coScholasticEndRow
                coSCholasticSpace = coScholasticEndRow - coScholasticStartRow
            Else
                xRow = coSCholasticEndRowMax
                coSCholasticSpace = coSCholasticEndRowMax - coScholasticStartRow
            End If

            ' This repaint runs last, so it decides the final background of all six column groups
            ' for rows start+1 to start+space. That includes the empty cells on the shorter side,
            ' so both halves end on the same row.
            If dtPart3Subjects.Rows.Count > 0 Or dtPart2Subjects.Rows.Count > 0 Then
                If chkShowFillColor.Checked = True Then
                    ' With fill colour on, the name columns get lavender, the Term 1 columns olive
                    ' and the Term 2 columns amber. These match the colours used for the data
                    ' cells above.
                    shxl.Range("C" & coScholasticStartRow + 1, "E" & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(231, 227, 249)
                    shxl.Range("J" & coScholasticStartRow + 1, sGradeCol1 & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(231, 227, 249)
                    shxl.Range("F" & coScholasticStartRow + 1, "G" & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(224, 228, 170)
                    shxl.Range(sGradeCol2 & coScholasticStartRow + 1, sGradeCol3 & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(224, 228, 170)
                    shxl.Range("H" & coScholasticStartRow + 1, "I" & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(254, 229, 160)
                    shxl.Range(sGradeCol4 & coScholasticStartRow + 1, sGradeCol5 & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(254, 229, 160)
                Else
                    ' With fill colour off, the same ranges are set to white, clearing any earlier
                    ' fill across the full height of the block.
                    shxl.Range("C" & coScholasticStartRow + 1, "E" & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(255, 255, 255)
                    shxl.Range("J" & coScholasticStartRow + 1, sGradeCol1 & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(255, 255, 255)
                    shxl.Range("F" & coScholasticStartRow + 1, "G" & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(255, 255, 255)
                    shxl.Range(sGradeCol2 & coScholasticStartRow + 1, sGradeCol3 & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(255, 255, 255)
                    shxl.Range("H" & coScholasticStartRow + 1, "I" & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(255, 255, 255)
                    shxl.Range(sGradeCol4 & coScholasticStartRow + 1, sGradeCol5 & coScholasticStartRow + coSCholasticSpace).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        End If
    End Sub
End Class
