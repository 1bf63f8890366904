' Writes the co-scholastic (Part 2) and discipline (Part 3) sections of a student's report card
' into an Excel worksheet. It starts below the row passed in xRow and advances xRow by reference,
' so the caller can carry on after the last row written. It reads class-level tables of subjects,
' tools and per-term marks, filters them with DataTable.Select for the given admission number and
' each of three term ids, and joins the grade points it finds into a comma-separated list. That
' list and its count go to getBestValue or getAvgValue, depending on which checkbox is ticked.
' Form checkboxes decide whether anything is written, whether tool rows appear and which fill
' colours are used; colour strings reach setCellValues through the shared rgbColor field.
Imports RALLEREL.OfficeOpenXml
Imports RALLEREL.OfficeOpenXml.Style
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Data.OleDb

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every row is written after xRow has been incremented, so on entry xRow should point at the
    ''' last row already filled, and on return it points at the last row this method filled. admNo
    ''' is spliced unquoted into each Select filter string.
    ''' </summary>
    Private Sub part2AndPart3DoublePageSingleColum(ByVal shxl As Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        Dim blnToolVisible As Boolean = False
        ' These row arrays are reused across loop iterations. drTools holds the Part 3 tool rows
        ' of the current subject, and the Part 3 tool loop reads it later.
        Dim drPart2TrialMarks As DataRow() = Nothing
        Dim drPart2ToolMarks As DataRow() = Nothing
        Dim drt2Tools As DataRow() = Nothing
        Dim drPart3TrialMarks As DataRow() = Nothing
        Dim drPart3ToolMarks As DataRow() = Nothing
        Dim drTools As DataRow() = Nothing

        Dim blnPart3ToolVisible As Boolean = False

        ' When this checkbox is clear, the method writes nothing and leaves xRow unchanged.
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            ' CO SCHOLASTIC MARKS
            'Part 2 belo Part 1
            xRow += 1
            ' The Part 2 header row puts an orange marker in column C, the section title in D–J
            ' and the term captions in K–M and N–P. rgbColor is a class-level field, so each
            ' setCellValues call depends on it being assigned just before the call.
            shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shxl, "D" & xRow, "J" & xRow, True, True, 10, False, "Part 2-Co-Scholastic", False, rgbColor)
            ' With fill colour off, the captions get white backgrounds instead of the coloured
            ' ones.
            If chkShowFillColor.Checked = True Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, "K" & xRow, "M" & xRow, True, True, 10, True, "Term 1", False, rgbColor)

            If chkShowFillColor.Checked = True Then
                rgbColor = "253,203,61"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, "Term 2", False, rgbColor)


            ' Each Part 2 subject produces one subject row, followed by one indented row per tool
            ' when tools are shown for it.
            If dtPart2Subjects.Rows.Count > 0 Then
                For i = 0 To dtPart2Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Tool rows appear only when the tools checkbox is ticked, the tool table has
                    ' rows for this trial and subject, and the first matching row has
                    ' ShowToolInReportCard equal to "Y". That first row's flag governs every tool
                    ' of the subject.
                    If chkShowTools.Checked = True Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            ' The filter combines the current subject's TrialId and SubjectId. The
                            ' result stays in drt2Tools and drives the tool loop further down.
                            drt2Tools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId"))
                            If drt2Tools.Length > 0 Then
                                If drt2Tools(0)("ShowToolInReportCard") = "Y" Then
                                    blnToolVisible = True
                                Else
                                    blnToolVisible = False
                                End If
                            Else
                                blnToolVisible = False
                            End If
                        Else
                            blnToolVisible = False
                        End If
                    Else
                        blnToolVisible = False
                    End If
                    ' These are per-subject accumulators: the comma-joined grade points found and
                    ' how many terms contributed to them.
                    Dim term2remarks As String = ""
                    Dim strTerm1Term2Marks As String = ""
                    Dim intTermCount As Integer = 0
                    ' There is one Select per term, and only the first matching row of each is
                    ' used. For example, a term 1 grade of 8, no term 2 row and a term 3 grade of
                    ' 6 give the list "8,6" with a count of 2.
                    drPart2TrialMarks = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    Dim drTerm2 As DataRow() = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    Dim drTerm3 As DataRow() = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                    If drPart2TrialMarks.Length > 0 Then
                        strTerm1Term2Marks = drPart2TrialMarks(0)("GradePoint")
                        intTermCount += 1
                    End If
                    If drTerm2.Length > 0 Then
                        ' Checking for an empty list keeps a leading comma out of it when term 1
                        ' had no row.
                        If strTerm1Term2Marks = "" Then
                            strTerm1Term2Marks = drTerm2(0)("GradePoint")
                        Else
                            strTerm1Term2Marks += "," & drTerm2(0)("GradePoint")
                        End If
                        intTermCount += 1
                    End If
                    If drTerm3.Length > 0 Then
                        If strTerm1Term2Marks = "" Then
                            strTerm1Term2Marks = drTerm3(0)("GradePoint")
                        Else
                            strTerm1Term2Marks += "," & drTerm3(0)("GradePoint")
                        End If
                        intTermCount += 1
                    End If
                    ' Best takes precedence over Avg when both are ticked, and if neither is
                    ' ticked the grade cell stays empty. A zero count also leaves the cell empty
                    ' instead of calling the helpers with no data.
                    If chkBest.Checked = True Then
                        If intTermCount <> 0 Then
                            term2remarks = getBestValue(strTerm1Term2Marks, intTermCount)
                        Else
                            term2remarks = ""
                        End If
                    ElseIf chkAvg.Checked = True Then
                        If intTermCount <> 0 Then

                            term2remarks = getAvgValue(strTerm1Term2Marks, intTermCount)
                        Else
                            term2remarks = ""
                        End If
                    End If
                    Dim subject As String = dtPart2Subjects.Rows(i)("SubjectName")
                    Dim subLen As Integer = subject.Length()
                    xRow += 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"
                    End If
                    ' The subject name spans C–M with wrapping on, so a long name makes the row
                    ' taller rather than being cut off. The combined grade goes into N–P, under
                    ' the Term 2 caption of the header.
                    setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, dtPart2Subjects.Rows(i)("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, "M" & xRow).Cells.WrapText = True
                    If chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, term2remarks, False, rgbColor)
                    Dim termTool2remarks As String = ""
                    Dim strTerm1Term2ToolMarks As String = ""
                    Dim intTermToolCount As Integer = 0
                    ' drt2Tools still holds the Select result from the visibility check, so this
                    ' loop walks every tool matched for this trial and subject.
                    If blnToolVisible = True Then
                        For d = 0 To (drt2Tools.Length - 1)
                            ' Tool marks are looked up by tool, student and subject for each of
                            ' the three terms, then combined the same way as the subject grades
                            ' above.
                            drPart2ToolMarks = dtPart2ToolMarks.Select("ToolId=" & drt2Tools(d)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            Dim drToolTerm2 As DataRow() = dtPart2ToolMarks.Select("ToolId=" & drt2Tools(d)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId") & " And TermId=" & gcnstTerm2Id)
                            Dim drToolTerm3 As DataRow() = dtPart2ToolMarks.Select("ToolId=" & drt2Tools(d)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i)("SubjectId") & " And TermId=" & gcnstTerm3Id)
                            If drPart2ToolMarks.Length > 0 Then
                                strTerm1Term2ToolMarks = drPart2ToolMarks(0)("GradePoint")
                                intTermToolCount += 1
                            End If
                            If drToolTerm2.Length > 0 Then
                                If strTerm1Term2ToolMarks = "" Then
                                    strTerm1Term2ToolMarks = drToolTerm2(0)("GradePoint")
                                Else
                                    strTerm1Term2ToolMarks += "," & drToolTerm2(0)("GradePoint")
                                End If
                                intTermToolCount += 1
                            End If
                            If drToolTerm3.Length > 0 Then
                                If strTerm1Term2ToolMarks = "" Then
                                    strTerm1Term2ToolMarks = drToolTerm3(0)("GradePoint")
                                Else
                                    strTerm1Term2ToolMarks += "," & drToolTerm3(0)("GradePoint")
                                End If
                                intTermToolCount += 1
                            End If
                            ' The same Best/Avg choice applies as for the subject.
                            ' termTool2remarks is assigned only in these branches, so with neither
                            ' ticked it stays empty.
                            If chkBest.Checked = True Then
                                If intTermToolCount <> 0 Then
                                    termTool2remarks = getBestValue(strTerm1Term2ToolMarks, intTermToolCount)
                                Else
                                    termTool2remarks = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If intTermToolCount <> 0 Then
                                    termTool2remarks = getAvgValue(strTerm1Term2ToolMarks, intTermToolCount)
                                Else
                                    termTool2remarks = ""
                                End If
                            End If
                            ' Each tool takes its own row, directly beneath the subject row or the
                            ' previous tool.
                            xRow += 1
                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If
                            Dim tool As String = drt2Tools(d)("ToolName")
                            Dim toolLen As Integer = tool.Length()
                            ' Three leading spaces indent the tool name under its subject.
                            setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, "   " & drt2Tools(d)("ToolName"), False, rgbColor, False)

                            shxl.Range("C" & xRow, "M" & xRow).Cells.WrapText = True
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, "N" & xRow, "P" & xRow, True, False, 10, True, termTool2remarks, False, rgbColor)
                            ' Reset so the next tool's term count and marks start from zero.
                            intTermToolCount = 0
                            strTerm1Term2ToolMarks = ""
                        Next
                    End If

                    ' The count is cleared before the next subject, alongside the locals that are
                    ' redeclared at the top of each pass.
                    intTermCount = 0
                Next
            End If

            ' The Part 3 header follows directly after the last Part 2 row or tool row.
            blnPart3ToolVisible = False
            'Part 3 below part 2
            xRow += 1
            shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177,160,199"
            setCellValues(shxl, "D" & xRow, "M" & xRow, True, True, 10, False, "Part 3-Discipline", False, rgbColor)
            If chkShowFillColor.Checked = True Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, "Grade", False, rgbColor)

            ' Each Part 3 subject is written in one of two ways: a single graded row when its
            ' tools are hidden, or a list of tool rows closed by an Overall Discipline row.
            If dtPart3Subjects.Rows.Count > 0 Then
                For i = 0 To (dtPart3Subjects.Rows.Count - 1)
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If chkShowTools.Checked = True Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            ' Unlike Part 2, tools here are matched by trial only. The first
                            ' matching row's ShowToolInReportCard flag decides which layout this
                            ' subject gets.
                            drTools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId"))
                            If drTools.Length > 0 Then
                                If drTools(0)("ShowToolInReportCard") = "Y" Then
                                    blnPart3ToolVisible = True
                                Else
                                    blnPart3ToolVisible = False
                                End If
                            Else
                                blnPart3ToolVisible = False
                            End If
                        Else
                            blnPart3ToolVisible = False
                        End If
                    Else
                        blnPart3ToolVisible = False
                    End If
                    Dim term3remarks As String = ""
                    Dim strTerm1Term3Marks As String = ""
                    Dim intTerm3Count As Integer = 0
                    ' Without visible tools, the subject's own term grades are combined as in Part
                    ' 2 and written on a single row.
                    If blnPart3ToolVisible = False Then
                        term3remarks = ""
                        strTerm1Term3Marks = ""

                        intTerm3Count = 0
                        ' The lists are rebuilt for every subject, taking the first row per term
                        ' for this student.
                        drPart3TrialMarks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        Dim drp3T2Marks As DataRow() = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        Dim drp3T3marks As DataRow() = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        strTerm1Term3Marks = ""
                        intTerm3Count = 0
                        If drPart3TrialMarks.Length > 0 Then
                            strTerm1Term3Marks = drPart3TrialMarks(0)("GradePoint")
                            intTerm3Count += 1
                        End If
                        If drp3T2Marks.Length > 0 Then
                            If strTerm1Term3Marks = "" Then
                                strTerm1Term3Marks = drp3T2Marks(0)("GradePoint")
                            Else
                                strTerm1Term3Marks += "," & drp3T2Marks(0)("GradePoint")
                            End If
                            intTerm3Count += 1
                        End If
                        If drp3T3marks.Length > 0 Then
                            If strTerm1Term3Marks = "" Then
                                strTerm1Term3Marks = drp3T3marks(0)("GradePoint")
                            Else
                                strTerm1Term3Marks += "," & drp3T3marks(0)("GradePoint")
                            End If
                            intTerm3Count += 1
                        End If
                        If chkBest.Checked = True Then
                            If intTerm3Count <> 0 Then
                                term3remarks = getBestValue(strTerm1Term3Marks, intTerm3Count)
                            Else
                                term3remarks = ""
                            End If
                        ElseIf chkAvg.Checked = True Then
                            If intTerm3Count <> 0 Then
                                term3remarks = getAvgValue(strTerm1Term3Marks, intTerm3Count)
                            Else
                                term3remarks = ""
                            End If
                        End If
                        xRow += 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        ' Here the subject name starts at column J, not C, and its grade goes into
                        ' N–P under the Grade caption.
                        setCellValues(shxl, "J" & xRow, "M" & xRow, True, False, 10, False, dtPart3Subjects.Rows(i)("SubjectName"), False, rgbColor)

                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, False, term3remarks, False, rgbColor)
                    Else
                        ' With visible tools, each tool gets its own row. An overall value built
                        ' from the OverAllGradePoint column is carried to the Overall Discipline
                        ' row at the end.
                        Dim term4remarks As String = ""
                        Dim term3to4remarks As String = ""
                        Dim intTerm4Count As Integer = 0

                        Dim totaltoolmarks As String = ""
                        Dim strtotaltoolMarks As String = ""
                        Dim totaltoolCount As Integer = 0
                        intTerm3Count = 0
                        ' These three Selects filter by term alone across the whole tool-marks
                        ' table. They only test whether any tool mark exists for that term,
                        ' whatever the student or tool.
                        Dim drP3ToolT1Marks As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        Dim drP3ToolT2Marks As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim drP3ToolT3Marks As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                        ' For a term with no tool marks at all, this student's trial grade for the
                        ' subject is used as a fallback entry in the overall list.
                        If drP3ToolT1Marks.Length = 0 Then
                            drPart3TrialMarks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If drPart3TrialMarks.Length > 0 Then
                                strtotaltoolMarks = drPart3TrialMarks(0)("GradePoint")
                                totaltoolCount += 1
                            End If
                        End If
                        If drP3ToolT2Marks.Length = 0 Then
                            Dim drp3Term2Marks As DataRow() = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)

                            If drp3Term2Marks.Length > 0 Then
                                If strtotaltoolMarks = "" Then
                                    strtotaltoolMarks = drp3Term2Marks(0)("GradePoint")
                                Else
                                    strtotaltoolMarks += "," & drp3Term2Marks(0)("GradePoint")
                                End If
                                totaltoolCount += 1
                            End If
                        End If
                        If drP3ToolT3Marks.Length = 0 Then
                            Dim drp3Term3Marks As DataRow() = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If drp3Term3Marks.Length > 0 Then
                                If strtotaltoolMarks = "" Then
                                    strtotaltoolMarks = drp3Term3Marks(0)("GradePoint")
                                Else
                                    strtotaltoolMarks += "," & drp3Term3Marks(0)("GradePoint")
                                End If
                                totaltoolCount += 1
                            End If
                        End If

                        ' The fallback overall value is computed only when none of the three terms
                        ' has any tool marks.
                        If drP3ToolT1Marks.Length = 0 And drP3ToolT2Marks.Length = 0 And drP3ToolT3Marks.Length = 0 Then
                            If chkBest.Checked = True Then
                                If totaltoolCount <> 0 Then
                                    totaltoolmarks = getBestValue(strtotaltoolMarks, totaltoolCount)
                                Else
                                    totaltoolmarks = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If totaltoolCount <> 0 Then
                                    totaltoolmarks = getAvgValue(strtotaltoolMarks, totaltoolCount)
                                Else
                                    totaltoolmarks = ""
                                End If
                            End If
                        End If

                        ' For each tool, ToolGradePoint values build the list shown on the tool's
                        ' row and OverAllGradePoint values build a parallel list, both sharing one
                        ' count. A term 1 row resets the overall list to its own value. Otherwise
                        ' later terms append to whatever the list already holds, which for the
                        ' first tool may include the fallback grades.
                        For d = 0 To (drTools.Length - 1)
                            drPart3ToolMarks = dtPart3ToolMarks.Select("ToolId=" & drTools(d)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            Dim drT3Marks As DataRow() = dtPart3ToolMarks.Select("ToolId=" & drTools(d)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            Dim drT3Term3Marks As DataRow() = dtPart3ToolMarks.Select("ToolId=" & drTools(d)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If drPart3ToolMarks.Length > 0 Then

                                term3to4remarks = drPart3ToolMarks(0)("ToolGradePoint")
                                strtotaltoolMarks = drPart3ToolMarks(0)("OverAllGradePoint")
                                intTerm4Count += 1
                            End If
                            If drT3Marks.Length > 0 Then

                                If term3to4remarks = "" Then
                                    term3to4remarks = drT3Marks(0)("ToolGradePoint")
                                Else
                                    term3to4remarks += "," & drT3Marks(0)("ToolGradePoint")
                                End If
                                If strtotaltoolMarks = "" Then
                                    strtotaltoolMarks = drT3Marks(0)("OverAllGradePoint")
                                Else
                                    strtotaltoolMarks += "," & drT3Marks(0)("OverAllGradePoint")
                                End If

                                intTerm4Count += 1
                            End If
                            If drT3Term3Marks.Length > 0 Then

                                If term3to4remarks = "" Then
                                    term3to4remarks = drT3Term3Marks(0)("ToolGradePoint")
                                Else
                                    term3to4remarks += "," & drT3Term3Marks(0)("ToolGradePoint")
                                End If
                                If strtotaltoolMarks = "" Then
                                    strtotaltoolMarks = drT3Term3Marks(0)("OverAllGradePoint")
                                Else
                                    strtotaltoolMarks += "," & drT3Term3Marks(0)("OverAllGradePoint")
                                End If

                                intTerm4Count += 1
                            End If
                            ' When Best or Avg is ticked, totaltoolmarks is reassigned for every
                            ' tool, so the Overall Discipline row ends up with the last tool's
                            ' value. The fallback value from above survives only when neither
                            ' checkbox is ticked.
                            If chkBest.Checked = True Then
                                If intTerm4Count <> 0 Then
                                    term4remarks = getBestValue(term3to4remarks, intTerm4Count)
                                    totaltoolmarks = getBestValue(strtotaltoolMarks, intTerm4Count)
                                Else
                                    term4remarks = ""
                                    totaltoolmarks = ""
                                End If
                            ElseIf chkAvg.Checked = True Then
                                If intTerm4Count <> 0 Then
                                    term4remarks = getAvgValue(term3to4remarks, intTerm4Count)
                                    totaltoolmarks = getAvgValue(strtotaltoolMarks, intTerm4Count)
                                Else
                                    term4remarks = ""
                                    totaltoolmarks = ""
                                End If
                            End If
                            xRow += 1
                            ' Tool names longer than 22 characters get a fixed row height of 21.75
                            ' points; shorter names keep the sheet's default height.
                            If Len(CStr(drTools(d)("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If
                            If chkShowFillColor.Checked = True Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' The tool name is indented by three spaces and spans C–M, while its
                            ' combined ToolGradePoint result goes into N–P.
                            setCellValues(shxl, "C" & xRow, "M" & xRow, True, False, 10, False, "   " & drTools(d)("ToolName"), False, rgbColor)

                            If chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, "N" & xRow, "P" & xRow, True, False, 10, True, term4remarks, False, rgbColor)
                            ' Clearing both lists and the shared count here keeps one tool's
                            ' grades out of the next tool's result.
                            intTerm4Count = 0
                            term3to4remarks = ""
                            strtotaltoolMarks = ""
                        Next

                        ' One closing row is written per tool-shown subject, after all of its tool
                        ' rows.
                        xRow += 1
                        If chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "C" & xRow, "M" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor)

                        If chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        ' The overall value written here comes from the last tool iteration or,
                        ' when neither Best nor Avg is ticked, from the trial-grade fallback
                        ' computed before the loop.
                        setCellValues(shxl, "N" & xRow, "P" & xRow, True, True, 10, True, totaltoolmarks, False, rgbColor)
                    End If
                Next
            End If
        End If

    End Sub

End Class
