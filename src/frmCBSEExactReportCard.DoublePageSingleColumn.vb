' Writes the co-scholastic and discipline sections of one student's report card into an Excel
' worksheet, one row at a time below a row the caller supplies. A single routine reads subject,
' tool and mark tables and checkbox settings held on the form. It filters marks by term with
' DataTable.Select and joins each subject's or tool's term grade points into a comma-separated
' string with a count. That string goes to getBestValue or getAvgValue, depending on which option
' is ticked. Every written row goes through setCellValues with a color string kept in the shared
' rgbColor field, and the row counter is passed by reference so the caller continues after the
' last row written.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports System.Drawing.Printing
Imports System.Web

Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is advanced once per written row and returned through ByRef, so on exit it points at
    ''' the last row used. When chkShowCo_Scholastic_Subjects is unchecked, nothing is written and
    ''' xRow comes back unchanged. admNo is inserted into every Select filter as it stands, without
    ''' quotes, and is compared against AdmissionNo.
    ''' </summary>
    Private Sub part2AndPart3DoublePageSingleColum(shxl As Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        Dim dr As DataRow() = Nothing
        Dim drTerm1 As DataRow()
        Dim drTerm2 As DataRow()
        Dim drTerm3 As DataRow()
        Dim drToolTerm1 As DataRow()
        Dim drToolTerm2 As DataRow()
        Dim drToolTerm3 As DataRow()
        ' Recomputed for each Part-2 subject. It becomes true only when tools are requested, the
        ' tool table has rows, a tool row matches the subject, and the first matching row is
        ' flagged "Y".
        Dim isShowTools As Boolean = False
        'part-2 start
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            ' Part-2 header row: column C gets its own solid fill, D to J carry the section title,
            ' and K to M and N to P carry the two term captions. The term fills become white when
            ' fill color is off.
            xRow = xRow + 1
            ' RGB here builds an Excel color number directly, while the other cells get their
            ' colors as "r,g,b" text in rgbColor, passed through setCellValues.
            shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shxl, "D" & xRow, "J" & xRow, True, True, 10, False, "Part-2  Co-Scholastic", False, rgbColor, False)
            If chkShowFillColor.Checked = True Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, "K" & xRow, "M" & xRow, True, True, 10, True, "Term 1", False, rgbColor, False)
            If chkShowFillColor.Checked = True Then
                rgbColor = "253,203,61"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, "Term 2", False, rgbColor, False)

            ' With no Part-2 subjects, only the header row above is written and Part 3 still
            ' follows.
            If dtPart2Subjects.Rows.Count > 0 Then
                For k As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If chkShowTools.Checked Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            ' Tool rows are matched on both the trial and the subject of the
                            ' current Part-2 subject. The matched rows stay in dr because the tool
                            ' loop further down iterates over exactly these rows.
                            dr = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId"))
                            If dr.Length > 0 Then
                                If dr(0)("ShowToolInReportCard") = "Y" Then
                                    isShowTools = True
                                Else
                                    isShowTools = False
                                End If
                            Else
                                isShowTools = False
                            End If
                        Else
                            isShowTools = False
                        End If
                    Else
                        isShowTools = False
                    End If

                    Dim strAvg As String = ""
                    Dim cp As String = ""
                    Dim cnt As Integer = 0
                    ' One Select per term for this trial and student. Only the first returned row
                    ' of each term is read, so extra mark rows for the same term have no effect.
                    drTerm1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drTerm2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    drTerm3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                    If drTerm1.Length > 0 Then
                        cp = drTerm1(0)("GradePoint")
                        cnt += 1
                    End If
                    ' Grade points are appended in term order with a comma only between entries,
                    ' so cnt equals the number of values in cp. Example: term 1 missing, term 2
                    ' "7" and term 3 "6" give cp "7,6" and cnt 2.
                    If drTerm2.Length > 0 Then
                        If cp = "" Then
                            cp = drTerm2(0)("GradePoint")
                        Else
                            cp += "," & drTerm2(0)("GradePoint")
                        End If
                        cnt += 1
                    End If
                    If drTerm3.Length > 0 Then
                        If cp = "" Then
                            cp = drTerm3(0)("GradePoint")
                        Else
                            cp += "," & drTerm3(0)("GradePoint")
                        End If
                        cnt += 1
                    End If
                    ' Best takes precedence over average when both are ticked. If neither is
                    ' ticked, or no term has a mark, strAvg stays empty and the value cell is
                    ' blank.
                    If chkBest.Checked = True Then
                        If cnt <> 0 Then
                            strAvg = getBestValue(cp, cnt)
                        Else
                            strAvg = ""
                        End If
                    ElseIf chkAvg.Checked = True Then
                        If cnt <> 0 Then
                            strAvg = getAvgValue(cp, cnt)
                        Else
                            strAvg = ""
                        End If
                    End If

                    ' One row per subject: the name spans C to M with wrapping turned on, and the
                    ' combined grade goes in N to P, the same columns as the Term 2 caption.
                    xRow = xRow + 1
                    Dim subjectLength As Integer = CStr(dtPart2Subjects.Rows(k)("SubjectName")).Length
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"
                    End If
                    setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, dtPart2Subjects.Rows(k)("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, "M" & xRow).Cells.WrapText = True
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, strAvg, False, rgbColor, False)


                    Dim strPart2ToolsAvg As String = ""
                    Dim part2ToolsGP As String = ""
                    Dim part2ToolsCnt As Integer = 0
                    ' Each matched tool gets its own row under the subject, with its term grades
                    ' combined the same way as the subject's.
                    If isShowTools = True Then
                        For m As Integer = 0 To dr.Length - 1
                            ' Tool marks are filtered by tool, student, subject and term, and only
                            ' the first row of each term is used, as for subjects.
                            drToolTerm1 = dtPart2ToolMarks.Select("ToolId=" & dr(m)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            drToolTerm2 = dtPart2ToolMarks.Select("ToolId=" & dr(m)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId") & " And TermId=" & gcnstTerm2Id)
                            drToolTerm3 = dtPart2ToolMarks.Select("ToolId=" & dr(m)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId") & " And TermId=" & gcnstTerm3Id)
                            If drToolTerm1.Length > 0 Then
                                part2ToolsGP = drToolTerm1(0)("GradePoint")
                                part2ToolsCnt += 1
                            End If
                            If drToolTerm2.Length > 0 Then
                                If part2ToolsGP = "" Then
                                    part2ToolsGP = drToolTerm2(0)("GradePoint")
                                Else
                                    part2ToolsGP += "," & drToolTerm2(0)("GradePoint")
                                End If
                                part2ToolsCnt += 1
                            End If
                            If drToolTerm3.Length > 0 Then
                                If part2ToolsGP = "" Then
                                    part2ToolsGP = drToolTerm3(0)("GradePoint")
                                Else
                                    part2ToolsGP += "," & drToolTerm3(0)("GradePoint")
                                End If
                                part2ToolsCnt += 1
                            End If
                            If chkBest.Checked = True Then
                                If part2ToolsCnt <> 0 Then
                                    strPart2ToolsAvg = getBestValue(part2ToolsGP, part2ToolsCnt)
                                Else
                                    strPart2ToolsAvg = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If part2ToolsCnt <> 0 Then
                                    strPart2ToolsAvg = getAvgValue(part2ToolsGP, part2ToolsCnt)
                                Else
                                    strPart2ToolsAvg = ""
                                End If
                            End If
                            xRow = xRow + 1
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If
                            Dim length As Integer = CStr(dr(m)("ToolName")).Length
                            ' The three leading spaces indent the tool name under its subject.
                            setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, "   " & dr(m)("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, "M" & xRow).Cells.WrapText = True
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, "N" & xRow, "P" & xRow, True, False, 10, True, strPart2ToolsAvg, False, rgbColor, False)
                            ' Reset so the next tool starts with an empty grade string and a zero
                            ' count; otherwise the next tool's grades would be joined onto this
                            ' one's. strPart2ToolsAvg is not reset but is reassigned on every pass
                            ' while best or average is ticked.
                            part2ToolsCnt = 0
                            part2ToolsGP = ""
                        Next
                    End If
                    cnt = 0
                Next
            End If
            'part-2 end
            'part-3 start
            Dim isPart3ShowTools As Boolean = False
            Dim drPart3Tools As DataRow()
            Dim drPart3ToolsMarksTerm1 _
            , drPart3ToolsMarksTerm2 _
            , drPart3ToolsMarksTerm3 As DataRow()
            ' Part-3 header row, laid out like Part 2's but with the title spanning D to M and a
            ' single Grade caption in N to P.
            xRow = xRow + 1
            shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shxl, "D" & xRow, "M" & xRow, True, True, 10, False, "Part 3-Discipline", False, rgbColor, False)
            If chkShowFillColor.Checked = True Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, "Grade", False, rgbColor, False)
            ' As in Part 2, an empty Part-3 subject table leaves only the header row.
            If dtPart3Subjects.Rows.Count > 0 Then
                For k As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If chkShowTools.Checked = True Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            ' Unlike Part 2, Part-3 tool rows are matched on the trial alone, not
                            ' on the subject. The matched rows in drPart3Tools drive the tool loop
                            ' below.
                            drPart3Tools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(k)("TrialId"))
                            If drPart3Tools.Length > 0 Then
                                If drPart3Tools(0)("ShowToolInReportCard") = "Y" Then
                                    isPart3ShowTools = True
                                Else
                                    isPart3ShowTools = False
                                End If
                            Else
                                isPart3ShowTools = False
                            End If
                        Else
                            isPart3ShowTools = False
                        End If
                    Else
                        isPart3ShowTools = False
                    End If
                    Dim part3Tool1TermMarks As String = ""
                    Dim part3GradePoint As String = ""
                    Dim part3GradePointcnt As Integer = 0
                    ' Without tools, the subject's grade comes only from the trial marks, combined
                    ' across terms exactly as in Part 2. Its name is placed in J to M rather than
                    ' C to M.
                    If isPart3ShowTools = False Then
                        part3Tool1TermMarks = ""
                        part3GradePoint = ""
                        part3GradePointcnt = 0
                        drPart3ToolsMarksTerm1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drPart3ToolsMarksTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        drPart3ToolsMarksTerm3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        part3GradePoint = ""
                        part3GradePointcnt = 0
                        If drPart3ToolsMarksTerm1.Length > 0 Then
                            part3GradePoint = drPart3ToolsMarksTerm1(0)("GradePoint")
                            part3GradePointcnt += 1
                        End If
                        If drPart3ToolsMarksTerm2.Length > 0 Then
                            If part3GradePoint = "" Then
                                part3GradePoint = drPart3ToolsMarksTerm2(0)("GradePoint")
                            Else
                                part3GradePoint += "," & drPart3ToolsMarksTerm2(0)("GradePoint")
                            End If
                            part3GradePointcnt += 1
                        End If
                        If drPart3ToolsMarksTerm3.Length > 0 Then
                            If part3GradePoint = "" Then
                                part3GradePoint = drPart3ToolsMarksTerm3(0)("GradePoint")
                            Else
                                part3GradePoint += "," & drPart3ToolsMarksTerm3(0)("GradePoint")
                            End If
                            part3GradePointcnt += 1
                        End If
                        If chkBest.Checked = True Then
                            If part3GradePointcnt <> 0 Then
                                part3Tool1TermMarks = getBestValue(part3GradePoint, part3GradePointcnt)
                            Else
                                part3Tool1TermMarks = ""
                            End If
                        ElseIf chkAvg.Checked = True Then
                            If part3GradePointcnt <> 0 Then
                                part3Tool1TermMarks = getAvgValue(part3GradePoint, part3GradePointcnt)
                            Else
                                part3Tool1TermMarks = ""
                            End If
                        End If
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "J" & xRow, "M" & xRow, True, False, 10, False, dtPart3Subjects.Rows(k)("SubjectName"), False, rgbColor, False)
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, False, part3Tool1TermMarks, False, rgbColor, False)
                    Else
                        ' With tools, a term that has no tool marks at all falls back to the
                        ' subject's trial mark for that term.
                        Dim arrPart3ToolsTerm1 As DataRow()
                        Dim arrPart3ToolsTerm2 As DataRow()
                        Dim arrPart3ToolsTerm3 As DataRow()

                        Dim part3TermMarks As String = ""
                        Dim part3TermGradePoint As String = ""
                        Dim part3TermGradePointCnt As Integer = 0

                        Dim subPart3ToolTermMarks As String = ""
                        Dim subPart3ToolGradePointCnt As Integer = 0

                        part3GradePointcnt = 0
                        ' These selects filter on term only, so they test whether any tool marks
                        ' exist for a term, for any student or tool, not whether this student has
                        ' them.
                        arrPart3ToolsTerm1 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        arrPart3ToolsTerm2 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        arrPart3ToolsTerm3 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                        If arrPart3ToolsTerm1.Length = 0 Then
                            drPart3ToolsMarksTerm1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If drPart3ToolsMarksTerm1.Length > 0 Then
                                part3TermGradePoint = drPart3ToolsMarksTerm1(0)("GradePoint")
                                part3TermGradePointCnt += 1
                            End If
                        End If
                        If arrPart3ToolsTerm2.Length = 0 Then
                            drPart3ToolsMarksTerm2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If drPart3ToolsMarksTerm2.Length > 0 Then
                                If part3TermGradePoint = "" Then
                                    part3TermGradePoint = drPart3ToolsMarksTerm2(0)("GradePoint")
                                Else
                                    part3TermGradePoint += "," & drPart3ToolsMarksTerm2(0)("GradePoint")
                                End If
                                part3TermGradePointCnt += 1
                            End If
                        End If
                        If arrPart3ToolsTerm3.Length = 0 Then
                            drPart3ToolsMarksTerm3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If drPart3ToolsMarksTerm3.Length > 0 Then
                                If part3TermGradePoint = "" Then
                                    part3TermGradePoint = drPart3ToolsMarksTerm3(0)("GradePoint")
                                Else
                                    part3TermGradePoint += "," & drPart3ToolsMarksTerm3(0)("GradePoint")
                                End If
                                part3TermGradePointCnt += 1
                            End If
                        End If
                        ' Only when none of the three terms has any tool marks is an overall grade
                        ' computed here from the trial marks.
                        If arrPart3ToolsTerm1.Length = 0 And arrPart3ToolsTerm2.Length = 0 And arrPart3ToolsTerm3.Length = 0 Then
                            If chkBest.Checked = True Then
                                If part3TermGradePointCnt <> 0 Then
                                    part3TermMarks = getBestValue(part3TermGradePoint, part3TermGradePointCnt)
                                Else
                                    part3TermMarks = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If part3TermGradePointCnt <> 0 Then
                                    part3TermMarks = getAvgValue(part3TermGradePoint, part3TermGradePointCnt)
                                Else
                                    part3TermMarks = ""
                                End If
                            End If
                        End If

                        ' For each tool, two grades are read per term from the student's same mark
                        ' row: ToolGradePoint builds the tool's own string and OverAllGradePoint
                        ' builds the overall string. Both share one count and are combined with
                        ' the same best-or-average option.
                        For i1 As Integer = 0 To drPart3Tools.Length - 1
                            drPart3ToolsMarksTerm1 = dtPart3ToolMarks.Select("ToolId=" & drPart3Tools(i1)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            drPart3ToolsMarksTerm2 = dtPart3ToolMarks.Select("ToolId=" & drPart3Tools(i1)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            drPart3ToolsMarksTerm3 = dtPart3ToolMarks.Select("ToolId=" & drPart3Tools(i1)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If drPart3ToolsMarksTerm1.Length > 0 Then
                                subPart3ToolTermMarks = drPart3ToolsMarksTerm1(0)("ToolGradePoint")
                                ' The first term assigns rather than appends, so any trial-mark
                                ' grade points gathered above are replaced once this term has a
                                ' tool mark for the student.
                                part3TermGradePoint = drPart3ToolsMarksTerm1(0)("OverAllGradePoint")
                                subPart3ToolGradePointCnt += 1

                            End If
                            If drPart3ToolsMarksTerm2.Length > 0 Then
                                If subPart3ToolTermMarks = "" Then
                                    subPart3ToolTermMarks = drPart3ToolsMarksTerm2(0)("ToolGradePoint")
                                Else
                                    subPart3ToolTermMarks += "," & drPart3ToolsMarksTerm2(0)("ToolGradePoint")
                                End If
                                If part3TermGradePoint = "" Then
                                    part3TermGradePoint = drPart3ToolsMarksTerm2(0)("OverAllGradePoint")
                                Else
                                    part3TermGradePoint += "," & drPart3ToolsMarksTerm2(0)("OverAllGradePoint")
                                End If
                                subPart3ToolGradePointCnt += 1
                            End If
                            If drPart3ToolsMarksTerm3.Length > 0 Then
                                If subPart3ToolTermMarks = "" Then
                                    subPart3ToolTermMarks = drPart3ToolsMarksTerm3(0)("ToolGradePoint")
                                Else
                                    subPart3ToolTermMarks += "," & drPart3ToolsMarksTerm3(0)("ToolGradePoint")
                                End If
                                If part3TermGradePoint = "" Then
                                    part3TermGradePoint = drPart3ToolsMarksTerm3(0)("OverAllGradePoint")
                                Else
                                    part3TermGradePoint += "," & drPart3ToolsMarksTerm3(0)("OverAllGradePoint")
                                End If
                                subPart3ToolGradePointCnt += 1
                            End If
                            ' Both results are computed with subPart3ToolGradePointCnt. Example
                            ' with average ticked: tool grades "8,6" from terms 1 and 2 reach
                            ' getAvgValue with count 2.
                            If chkBest.Checked = True Then
                                If subPart3ToolGradePointCnt <> 0 Then
                                    part3Tool1TermMarks = getBestValue(subPart3ToolTermMarks, subPart3ToolGradePointCnt)
                                    part3TermMarks = getBestValue(part3TermGradePoint, subPart3ToolGradePointCnt)
                                Else
                                    part3Tool1TermMarks = ""
                                    part3TermMarks = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If subPart3ToolGradePointCnt <> 0 Then
                                    part3Tool1TermMarks = getAvgValue(subPart3ToolTermMarks, subPart3ToolGradePointCnt)
                                    part3TermMarks = getAvgValue(part3TermGradePoint, subPart3ToolGradePointCnt)
                                Else
                                    part3Tool1TermMarks = ""
                                    part3TermMarks = ""
                                End If
                            End If
                            xRow = xRow + 1
                            ' Tool names longer than 22 characters get a taller row; shorter names
                            ' keep the row's existing height.
                            If Len(CStr(drPart3Tools(i1)("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' Tool rows are indented with three leading spaces under the subject,
                            ' and the value cell shows that tool's combined grade.
                            setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, "   " & drPart3Tools(i1)("ToolName"), False, rgbColor, False)
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, "N" & xRow, "P" & xRow, True, False, 10, True, part3Tool1TermMarks, False, rgbColor, False)
                            ' The count and both grade-point strings are reset for the next tool.
                            ' The next tool's result depends on them starting from empty.
                            subPart3ToolGradePointCnt = 0
                            subPart3ToolTermMarks = ""
                            part3TermGradePoint = ""
                        Next
                        ' After the tools, one Overall Discipline row is written with
                        ' part3TermMarks. While best or average is ticked, it holds the overall
                        ' value computed in the last tool's pass through the loop.
                        xRow = xRow + 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "C" & xRow, "M" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, part3TermMarks, False, rgbColor, False)
                    End If
                Next
            End If
            'part-3 end

        End If

    End Sub
End Class
