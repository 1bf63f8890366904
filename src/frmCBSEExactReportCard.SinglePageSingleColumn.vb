' Writes one student's co-scholastic block of a single-column report card into an Excel worksheet.
' It lays out two tables side by side: Part 2 subjects in columns C to I, and Part 3 subjects in J
' through the last grade column. Both tables start on the row after one shared header row, each
' moving its own row position forward. The caller's row index is then set to whichever table ended
' lower. Each grade is built from up to three term grade points, read from form-level DataTables
' into a comma list and reduced by getBestValue or getAvgValue as the Best and Avg check boxes
' choose. A subject gets tool rows beneath it when tools are shown and its first matched tool row
' is flagged for the report card.
Imports Microsoft.Office.Interop

Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On entry xRow is the last row already written. On return it is the last row used by the
    ''' lower of the two tables, so the caller carries on below the block. admNo is concatenated
    ''' into every DataTable.Select filter without quotes, so the filter reads it as a number or
    ''' expression, not as a string literal. When the co-scholastic check box is off, nothing is
    ''' written and xRow is returned unchanged.
    ''' </summary>
    Private Sub part2AndPart3SinglePageSingleColumn(ByVal shxl As Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        ' Every branch of the tool test inside the Part 2 loop reassigns this flag, so no subject
        ' inherits the previous subject's setting.
        Dim blnShowTool As Boolean = False
        Dim drPart2Tools() As DataRow
        Dim drPart2SubTrial1() As DataRow
        Dim drPart2SubTrial2() As DataRow
        Dim drPart2SubTrial3() As DataRow
        Dim I As Integer
        Dim intPart22ndRow As Integer
        Dim intPart2LastRow As Integer
        Dim drPart3SubTrial1() As DataRow
        Dim drPart3SubTrial2() As DataRow
        Dim drPart3SubTrial3() As DataRow
        Dim strPart3SubTrialTotalGP As String
        Dim intPart3SubTrialGPTotalCount As Integer
        Dim strPart3SubTrialOverallGrade As String

        Dim intPart3RowCount As Integer
        Dim intPart3LastRow As Integer

        ' Column letters for the right-hand Part 3 table: the subject name spans J to colL and the
        ' grade spans colM to colN. With newTabulation each letter moves one column right, so for
        ' example the grade cells O:P become P:Q.
        Dim colL As String
        Dim colM As String
        Dim colN As String

        If newTabulation Then
            colL = "O"
            colM = "P"
            colN = "Q"
        Else
            colL = "N"
            colM = "O"
            colN = "P"
        End If

        Dim drPart3Tools() As DataRow
        Dim blnShowPart3Tool As Boolean


        ' The whole block, header included, depends on this check box.
        If Me.chkShowCo_Scholastic_Subjects.Checked Then
            ' The header row sits directly below the caller's last written row.
            xRow = xRow + 1

            ' Only column C of the header row is coloured directly, because the title text starts
            ' at column D.
            shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            ' rgbColor is not declared in this method, so it is form-level state. It is handed to
            ' setCellValues as an "r,g,b" string, and each value set here only matters for the
            ' next setCellValues call that receives it.
            rgbColor = "177,160,199"

            shxl.Rows(xRow).RowHeight = "27.50"
            setCellValues(shxl, "D" & xRow, "G" & xRow, True, True, 10, False, "Co-Scholastic Areas [on a 5-point (A-E) grading scale]", False, rgbColor, False)
            If chkShowFillColor.Checked Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255,255,255"
            End If

            ' The Grade header cells take the highlight colour only when fill is switched on;
            ' otherwise they are written white.
            setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, "Grade", False, rgbColor, False)

            rgbColor = "177,160,199"
            ' The Part 3 header spans J to colL, so with newTabulation it covers one more column
            ' than without.
            setCellValues(shxl, "J" & xRow, colL & xRow, True, True, 10, False, "Part 3 [on a 5-point (A-E) grading scale]", False, rgbColor, False)

            If chkShowFillColor.Checked Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, colM & xRow, colN & xRow, True, True, 10, True, "Grade", False, rgbColor, False)

            If chkShowFillColor.Checked Then
                rgbColor = "253,203,61"
            Else
                rgbColor = "255,255,255"
            End If


            ' The header row is stored because both tables begin on the row after it, and the
            ' final repaint counts its rows from here.
            intPart22ndRow = xRow
            ' When there are no Part 2 subjects this section is skipped and intPart2LastRow keeps
            ' its default of 0.
            If dtPart2Subjects.Rows.Count > 0 Then
                For I = 0 To dtPart2Subjects.Rows.Count - 1

                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If


                    ' A subject shows tool rows only when tools are enabled, the tool table has
                    ' rows, and the first tool row matched on this TrialId and SubjectId has
                    ' ShowToolInReportCard = "Y". That single flag decides for all of the
                    ' subject's tools.
                    If chkShowTools.Checked Then
                        If dtPart2Tools.Rows.Count > 0 Then
                            drPart2Tools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(I).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(I).Item("SubjectId"))

                            If drPart2Tools.Length > 0 Then
                                If drPart2Tools(0).Item("ShowToolInReportCard") = "Y" Then
                                    blnShowTool = True
                                Else
                                    blnShowTool = False
                                End If
                            Else
                                blnShowTool = False
                            End If
                        Else
                            blnShowTool = False
                        End If
                    Else
                        blnShowTool = False
                    End If


                    ' One query per term for this subject's trial and this student. Only the first
                    ' row of each result is read below, so any extra rows for the same term are
                    ' ignored.
                    drPart2SubTrial1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drPart2SubTrial2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    drPart2SubTrial3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                    ' These are declared inside the loop, so each subject starts with an empty
                    ' grade, an empty list and a zero count.
                    Dim strPart2SubTrialOverAllGrade As String = ""
                    Dim strPart2SubTrialTotalGP As String = ""
                    Dim intPart2SubTrialGPTotalCount As Integer = 0

                    ' Builds a comma list of grade points in term order, skipping terms with no
                    ' row, and counts them. For example, term 1 = 8, no term 2 and term 3 = 6
                    ' gives "8,6" with count 2. The count goes to the reducer together with the
                    ' list.
                    If drPart2SubTrial1.Length > 0 Then
                        strPart2SubTrialTotalGP = drPart2SubTrial1(0).Item("GradePoint")
                        intPart2SubTrialGPTotalCount = intPart2SubTrialGPTotalCount + 1
                    End If

                    If drPart2SubTrial2.Length > 0 Then
                        If strPart2SubTrialTotalGP = "" Then
                            strPart2SubTrialTotalGP = drPart2SubTrial2(0).Item("GradePoint")
                        Else
                            strPart2SubTrialTotalGP = strPart2SubTrialTotalGP + "," & drPart2SubTrial2(0).Item("GradePoint")
                        End If
                        intPart2SubTrialGPTotalCount = intPart2SubTrialGPTotalCount + 1
                    End If

                    If drPart2SubTrial3.Length > 0 Then

                        If strPart2SubTrialTotalGP = "" Then
                            strPart2SubTrialTotalGP = drPart2SubTrial3(0).Item("GradePoint")
                        Else
                            strPart2SubTrialTotalGP = strPart2SubTrialTotalGP + "," & drPart2SubTrial3(0).Item("GradePoint")
                        End If
                        intPart2SubTrialGPTotalCount = intPart2SubTrialGPTotalCount + 1
                    End If

                    ' Best is tested first, so it wins when both boxes are checked. With neither
                    ' box checked, or with no term found, the grade cell stays empty. Testing the
                    ' count first means getBestValue and getAvgValue are never called with zero
                    ' points.
                    If chkBest.Checked Then
                        If intPart2SubTrialGPTotalCount <> 0 Then
                            strPart2SubTrialOverAllGrade = getBestValue(strPart2SubTrialTotalGP, intPart2SubTrialGPTotalCount)
                        Else
                            strPart2SubTrialOverAllGrade = ""
                        End If
                    ElseIf chkAvg.Checked Then
                        If intPart2SubTrialGPTotalCount <> 0 Then
                            strPart2SubTrialOverAllGrade = getAvgValue(strPart2SubTrialTotalGP, intPart2SubTrialGPTotalCount)
                        Else
                            strPart2SubTrialOverAllGrade = ""
                        End If
                    End If


                    ' Each subject takes the next row of the left table. xRow is the running row
                    ' shared with the Part 3 pass, which rewinds it afterwards.
                    xRow = xRow + 1

                    If chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"
                    End If

                    ' The subject name goes across C to G, and wrap text is switched on for that
                    ' range so long names break onto more lines.
                    setCellValues(shxl, "C" & xRow, "G" & xRow, True, False, 10, False, dtPart2Subjects.Rows(I).Item("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, "G" & xRow).Cells.WrapText = True

                    If chkShowFillColor.Checked Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    setCellValues(shxl, "H" & xRow, "I" & xRow, True, True, 10, True, strPart2SubTrialOverAllGrade, False, rgbColor, False)

                    ' Whenever blnShowTool is True, drPart2Tools was re-queried for this same
                    ' subject at the top of this iteration, so the loop walks this subject's own
                    ' tool rows.
                    If blnShowTool Then

                        ' Each tool gets its own row directly beneath the subject, which pushes
                        ' the next subject further down.
                        For subTool As Integer = 0 To drPart2Tools.Length - 1

                            Dim drPart2SubToolTrial1() As DataRow = dtPart2ToolMarks.Select("ToolId=" & drPart2Tools(subTool).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(I).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            Dim drPart2SubToolTrial2() As DataRow = dtPart2ToolMarks.Select("ToolId=" & drPart2Tools(subTool).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(I).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)
                            Dim drPart2SubToolTrial3() As DataRow = dtPart2ToolMarks.Select("ToolId=" & drPart2Tools(subTool).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(I).Item("SubjectId") & " And TermId=" & gcnstTerm3Id)

                            Dim strPart2SubToolOverallGrade As String = ""
                            Dim strPart2SubToolOverallGradePoint As String = ""
                            Dim intPart2SubToolGradePointCount As Integer = 0

                            If drPart2SubTrial1.Length > 0 Then
                                strPart2SubToolOverallGradePoint = drPart2SubTrial1(0).Item("GradePoint")
                                intPart2SubToolGradePointCount = intPart2SubToolGradePointCount + 1
                            End If

                            If drPart2SubTrial2.Length > 0 Then
                                If strPart2SubToolOverallGradePoint = "" Then
                                    strPart2SubToolOverallGradePoint = drPart2SubTrial2(0).Item("GradePoint")
                                Else
                                    strPart2SubToolOverallGradePoint = strPart2SubToolOverallGradePoint + "," & drPart2SubTrial2(0).Item("GradePoint")
                                End If
                                intPart2SubToolGradePointCount = intPart2SubToolGradePointCount + 1
                            End If

                            If drPart2SubTrial3.Length > 0 Then
                                If strPart2SubToolOverallGradePoint = "" Then
                                    strPart2SubToolOverallGradePoint = drPart2SubTrial3(0).Item("GradePoint")
                                Else
                                    strPart2SubToolOverallGradePoint = strPart2SubToolOverallGradePoint + "," & drPart2SubTrial3(0).Item("GradePoint")
                                End If
                                intPart2SubToolGradePointCount = intPart2SubToolGradePointCount + 1
                            End If


                            If chkBest.Checked Then
                                If intPart2SubToolGradePointCount <> 0 Then
                                    strPart2SubToolOverallGrade = getBestValue(strPart2SubToolOverallGradePoint, intPart2SubToolGradePointCount)
                                Else
                                    strPart2SubToolOverallGrade = ""
                                End If
                            ElseIf chkAvg.Checked Then
                                If intPart2SubToolGradePointCount <> 0 Then
                                    strPart2SubToolOverallGrade = getAvgValue(strPart2SubToolOverallGradePoint, intPart2SubToolGradePointCount)
                                Else
                                    strPart2SubToolOverallGrade = ""
                                End If
                            End If
                            ' Tool rows move the left table's row position forward just as subject
                            ' rows do.
                            xRow = xRow + 1

                            If chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If


                            ' Three leading spaces indent the tool name under its subject.
                            setCellValues(shxl, "C" & xRow, "G" & xRow, True, False, 10, False, "   " & drPart2Tools(subTool).Item("ToolName"), False, rgbColor, False)

                            shxl.Range("C" & xRow, "G" & xRow).Cells.WrapText = True

                            If chkShowFillColor.Checked Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If

                            setCellValues(shxl, "H" & xRow, "I" & xRow, True, False, 10, True, strPart2SubToolOverallGrade, False, rgbColor, False)
                            intPart2SubToolGradePointCount = 0
                        Next subTool

                    End If
                Next I
                ' Last row used by the left table. It is compared with Part 3's last row to decide
                ' where the block ends.
                intPart2LastRow = xRow
            End If
            ' Part 3 working values are cleared once here; the subject loop below reassigns them
            ' as needed.
            strPart3SubTrialTotalGP = ""
            intPart3SubTrialGPTotalCount = 0
            strPart3SubTrialOverallGrade = ""
            blnShowPart3Tool = False
            ' Rewinds to the shared header row so Part 3 fills the right-hand columns on the same
            ' rows Part 2 just used. intPart3RowCount holds this start row until it is turned into
            ' a row count at the end.
            intPart3RowCount = intPart22ndRow
            xRow = intPart22ndRow

            ' When there are no Part 3 subjects this section is skipped and intPart3LastRow stays
            ' 0.
            If dtPart3Subjects.Rows.Count > 0 Then
                For I = 0 To dtPart3Subjects.Rows.Count - 1
                    If chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If

                    ' Unlike Part 2, Part 3 tools are matched on TrialId alone. The first match's
                    ' ShowToolInReportCard flag again decides for the whole subject, and every
                    ' branch sets blnShowPart3Tool.
                    If chkShowTools.Checked Then
                        If dtPart3Tools.Rows.Count > 0 Then
                            drPart3Tools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(I).Item("TrialId"))
                            If drPart3Tools.Length > 0 Then
                                If drPart3Tools(0).Item("ShowToolInReportCard") = "Y" Then
                                    blnShowPart3Tool = True
                                Else
                                    blnShowPart3Tool = False
                                End If
                            Else
                                blnShowPart3Tool = False
                            End If
                        Else
                            blnShowPart3Tool = False
                        End If
                    Else
                        blnShowPart3Tool = False
                    End If


                    ' Without tools, a subject takes one row graded from trial marks exactly as in
                    ' Part 2. With tools, it takes one row per tool plus a closing Overall
                    ' Discipline row.
                    If Not blnShowPart3Tool Then

                        drPart3SubTrial1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drPart3SubTrial2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        drPart3SubTrial3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                        ' These are reset for each subject because they are declared outside the
                        ' loop and would otherwise carry the previous subject's list and count.
                        strPart3SubTrialTotalGP = ""
                        intPart3SubTrialGPTotalCount = 0


                        If drPart3SubTrial1.Length > 0 Then
                            strPart3SubTrialTotalGP = drPart3SubTrial1(0).Item("GradePoint")
                            intPart3SubTrialGPTotalCount = intPart3SubTrialGPTotalCount + 1
                        End If

                        If drPart3SubTrial2.Length > 0 Then
                            If strPart3SubTrialTotalGP = "" Then
                                strPart3SubTrialTotalGP = drPart3SubTrial2(0).Item("GradePoint")
                            Else
                                strPart3SubTrialTotalGP = strPart3SubTrialTotalGP + "," & drPart3SubTrial2(0).Item("GradePoint")
                            End If
                            intPart3SubTrialGPTotalCount = intPart3SubTrialGPTotalCount + 1
                        End If

                        If drPart3SubTrial3.Length > 0 Then
                            If strPart3SubTrialTotalGP = "" Then
                                strPart3SubTrialTotalGP = drPart3SubTrial3(0).Item("GradePoint")
                            Else
                                strPart3SubTrialTotalGP = strPart3SubTrialTotalGP + "," & drPart3SubTrial3(0).Item("GradePoint")
                            End If
                            intPart3SubTrialGPTotalCount = intPart3SubTrialGPTotalCount + 1
                        End If

                        ' Same choice as in Part 2: Best first, then Avg. With neither box
                        ' checked, the grade is never assigned and stays empty.
                        If chkBest.Checked Then
                            If intPart3SubTrialGPTotalCount <> 0 Then
                                strPart3SubTrialOverallGrade = getBestValue(strPart3SubTrialTotalGP, intPart3SubTrialGPTotalCount)
                            Else
                                strPart3SubTrialOverallGrade = ""
                            End If
                        ElseIf chkAvg.Checked Then
                            If intPart3SubTrialGPTotalCount <> 0 Then
                                strPart3SubTrialOverallGrade = getAvgValue(strPart3SubTrialTotalGP, intPart3SubTrialGPTotalCount)
                            Else
                                strPart3SubTrialOverallGrade = ""
                            End If
                        End If


                        ' The row advances inside the right table only; the left table's rows are
                        ' already written.
                        xRow = xRow + 1

                        If chkShowFillColor.Checked Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        ' After setCellValues writes a Part 3 subject name, it is forced to left
                        ' alignment across J to colL.
                        setCellValues(shxl, "J" & xRow, colL & xRow, True, False, 10, False, dtPart3Subjects.Rows(I).Item("SubjectName"), False, rgbColor, False)
                        shxl.Range("J" & xRow, colL & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        If chkShowFillColor.Checked Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, colM & xRow, colN & xRow, True, True, 10, True, strPart3SubTrialOverallGrade, False, rgbColor, False)
                    Else

                        ' Per-subject accumulators for the tool branch: one list for the subject's
                        ' overall grade points, one for the tools' own grade points, and a count
                        ' for the trial-mark fallback.
                        Dim strPart3SubOverallGradePoints As String = ""
                        Dim strPart3SubOverallGrade As String = ""
                        Dim strPart3SubToolTotalGradePoints As String = ""
                        Dim strPart3SubToolOverAllGradePoint As String = ""
                        Dim intPart3SubGPCount As Integer = 0

                        intPart3SubGPCount = 0

                        ' These queries only test whether the tool-marks table holds any row for
                        ' each term, whatever the student or tool. A term's grade point is taken
                        ' from the trial marks only when that term has no tool-mark rows at all.
                        Dim drSubTrial1() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        Dim drSubTrial2() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim drSubTrial3() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                        If drSubTrial1.Length = 0 Then
                            drPart3SubTrial1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If drPart3SubTrial1.Length > 0 Then
                                strPart3SubOverallGradePoints = drPart3SubTrial1(0).Item("GradePoint")
                                intPart3SubGPCount = intPart3SubGPCount + 1
                            End If
                        End If

                        If drSubTrial2.Length = 0 Then
                            drPart3SubTrial2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If drPart3SubTrial2.Length > 0 Then
                                If strPart3SubOverallGradePoints = "" Then
                                    strPart3SubOverallGradePoints = drPart3SubTrial2(0).Item("GradePoint")
                                Else
                                    strPart3SubOverallGradePoints = strPart3SubOverallGradePoints + "," & drPart3SubTrial2(0).Item("GradePoint")
                                End If
                                intPart3SubGPCount = intPart3SubGPCount + 1
                            End If
                        End If

                        If drSubTrial3.Length = 0 Then
                            drPart3SubTrial3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(I).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If drPart3SubTrial3.Length > 0 Then
                                If strPart3SubOverallGradePoints = "" Then
                                    strPart3SubOverallGradePoints = drPart3SubTrial3(0).Item("GradePoint")
                                Else
                                    strPart3SubOverallGradePoints = strPart3SubOverallGradePoints + "," & drPart3SubTrial3(0).Item("GradePoint")
                                End If
                                intPart3SubGPCount = intPart3SubGPCount + 1
                            End If
                        End If

                        ' The trial-mark grade is reduced only when no term has tool marks. If any
                        ' term has them, strPart3SubOverallGrade stays empty here and is set
                        ' inside the tool loop instead.
                        If drSubTrial1.Length = 0 And drSubTrial2.Length = 0 And drSubTrial3.Length = 0 Then
                            If chkBest.Checked Then
                                If intPart3SubGPCount <> 0 Then
                                    strPart3SubOverallGrade = getBestValue(strPart3SubOverallGradePoints, intPart3SubGPCount)
                                Else
                                    strPart3SubOverallGrade = ""
                                End If
                            ElseIf chkAvg.Checked Then
                                If intPart3SubGPCount <> 0 Then
                                    strPart3SubOverallGrade = getAvgValue(strPart3SubOverallGradePoints, intPart3SubGPCount)
                                Else
                                    strPart3SubOverallGrade = ""
                                End If
                            End If
                        End If


                        ' drPart3Tools has rows here, because blnShowPart3Tool is True only when
                        ' the TrialId query for this subject returned rows.
                        For Tool As Integer = 0 To drPart3Tools.Length - 1

                            ' Tool marks per term for this tool and this student. Each row found
                            ' supplies both the tool's ToolGradePoint and the subject's
                            ' OverAllGradePoint.
                            Dim drSubToolTrial1() As DataRow = dtPart3ToolMarks.Select("ToolId=" & drPart3Tools(Tool).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            Dim drSubToolTrial2() As DataRow = dtPart3ToolMarks.Select("ToolId=" & drPart3Tools(Tool).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            Dim drSubToolTrial3() As DataRow = dtPart3ToolMarks.Select("ToolId=" & drPart3Tools(Tool).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                            ' The count is reset for each tool. Both lists below are reduced with
                            ' this count.
                            Dim intPart3SubToolGradePointCount As Integer = 0

                            ' A term-1 row replaces both lists outright instead of appending;
                            ' terms 2 and 3 append with a comma when a list already has text.
                            If drSubToolTrial1.Length > 0 Then
                                strPart3SubToolTotalGradePoints = drSubToolTrial1(0).Item("ToolGradePoint")
                                strPart3SubOverallGradePoints = drSubToolTrial1(0).Item("OverAllGradePoint")
                                intPart3SubToolGradePointCount = intPart3SubToolGradePointCount + 1
                            End If

                            If drSubToolTrial2.Length > 0 Then
                                If strPart3SubToolTotalGradePoints = "" Then
                                    strPart3SubToolTotalGradePoints = drSubToolTrial2(0).Item("ToolGradePoint")
                                Else
                                    strPart3SubToolTotalGradePoints = strPart3SubToolTotalGradePoints + "," & drSubToolTrial2(0).Item("ToolGradePoint")
                                End If

                                If strPart3SubOverallGradePoints = "" Then
                                    strPart3SubOverallGradePoints = drSubToolTrial2(0).Item("OverAllGradePoint")
                                Else
                                    strPart3SubOverallGradePoints = strPart3SubOverallGradePoints + "," & drSubToolTrial2(0).Item("OverAllGradePoint")
                                End If
                                intPart3SubToolGradePointCount = intPart3SubToolGradePointCount + 1
                            End If

                            If drSubToolTrial3.Length > 0 Then
                                If strPart3SubToolTotalGradePoints = "" Then
                                    strPart3SubToolTotalGradePoints = drSubToolTrial3(0).Item("ToolGradePoint")
                                Else
                                    strPart3SubToolTotalGradePoints = strPart3SubToolTotalGradePoints + "," & drSubToolTrial3(0).Item("ToolGradePoint")
                                End If

                                If strPart3SubOverallGradePoints = "" Then
                                    strPart3SubOverallGradePoints = drSubToolTrial3(0).Item("OverAllGradePoint")
                                Else
                                    strPart3SubOverallGradePoints = strPart3SubOverallGradePoints + "," & drSubToolTrial3(0).Item("OverAllGradePoint")
                                End If
                                intPart3SubToolGradePointCount = intPart3SubToolGradePointCount + 1
                            End If

                            ' Both values use this tool's term count. When Best or Avg is chosen,
                            ' every tool reassigns strPart3SubOverallGrade, so the Overall
                            ' Discipline row shows the value left by the last tool.
                            If chkBest.Checked Then
                                If intPart3SubToolGradePointCount <> 0 Then
                                    strPart3SubToolOverAllGradePoint = getBestValue(strPart3SubToolTotalGradePoints, intPart3SubToolGradePointCount)
                                    strPart3SubOverallGrade = getBestValue(strPart3SubOverallGradePoints, intPart3SubToolGradePointCount)
                                Else
                                    strPart3SubToolOverAllGradePoint = ""
                                    strPart3SubOverallGrade = ""
                                End If
                            ElseIf chkAvg.Checked Then
                                If intPart3SubToolGradePointCount <> 0 Then
                                    strPart3SubToolOverAllGradePoint = getAvgValue(strPart3SubToolTotalGradePoints, intPart3SubToolGradePointCount)
                                    strPart3SubOverallGrade = getAvgValue(strPart3SubOverallGradePoints, intPart3SubToolGradePointCount)
                                Else
                                    strPart3SubToolOverAllGradePoint = ""
                                    strPart3SubOverallGrade = ""
                                End If
                            End If

                            ' Each tool row moves the right table's row position forward.
                            xRow = xRow + 1
                            Dim nLen As Integer

                            ' Tool names longer than 22 characters get a 21.75-point row height.
                            ' Shorter names keep the row's current height.
                            nLen = Len(drPart3Tools(Tool).Item("ToolName"))
                            If nLen > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If

                            If chkShowFillColor.Checked Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If

                            ' Three leading spaces indent the tool name under its subject heading.
                            setCellValues(shxl, "J" & xRow, colL & xRow, True, False, 10, False, "   " & drPart3Tools(Tool).Item("ToolName"), False, rgbColor, False)

                            If chkShowFillColor.Checked Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' The tool's reduced grade point goes into the colM:colN grade cells.
                            setCellValues(shxl, colM & xRow, colN & xRow, True, False, 10, True, strPart3SubToolOverAllGradePoint, False, rgbColor, False)
                            intPart3SubToolGradePointCount = 0
                        Next
                        ' One Overall Discipline row closes each subject that shows tools.
                        xRow = xRow + 1
                        If chkShowFillColor.Checked Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        ' Its grade is the subject-level value from the trial-mark fallback or
                        ' from the last tool processed.
                        setCellValues(shxl, "J" & xRow, colL & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                        If chkShowFillColor.Checked Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, colM & xRow, colN & xRow, True, True, 10, True, strPart3SubOverallGrade, False, rgbColor, False)
                    End If
                Next I
                ' Last row used by the right table, compared below with the left table's last row.
                intPart3LastRow = xRow
            End If

            ' The block ends at the lower of the two tables, and intPart3RowCount becomes the
            ' block's height below the header. For example: header at 20, Part 2 ends at 23 and
            ' Part 3 at 24, so xRow = 24 and the count = 24 - 20 = 4 rows.
            If intPart2LastRow > intPart3LastRow Then
                xRow = intPart2LastRow
                intPart3RowCount = intPart2LastRow - intPart3RowCount
            Else
                xRow = intPart3LastRow
                intPart3RowCount = intPart3LastRow - intPart3RowCount
            End If
            ' Repaints both tables over the full block height, so the shorter table's empty rows
            ' match the longer one. Name columns get one colour and grade columns another, or
            ' everything is white when fill is off. This overrides the per-cell colours set above.
            If chkShowFillColor.Checked Then
                shxl.Range("C" & intPart22ndRow + 1, "G" & intPart22ndRow + intPart3RowCount).Interior.Color = RGB(231, 227, 249)
                shxl.Range("J" & intPart22ndRow + 1, colL & intPart22ndRow + intPart3RowCount).Interior.Color = RGB(231, 227, 249)
                shxl.Range("H" & intPart22ndRow + 1, "I" & intPart22ndRow + intPart3RowCount).Interior.Color = RGB(224, 228, 170)
                shxl.Range(colM & intPart22ndRow + 1, colN & intPart22ndRow + intPart3RowCount).Interior.Color = RGB(224, 228, 170)
            Else
                shxl.Range("C" & intPart22ndRow + 1, "G" & intPart22ndRow + intPart3RowCount).Interior.Color = RGB(255, 255, 255)
                shxl.Range("J" & intPart22ndRow + 1, colL & intPart22ndRow + intPart3RowCount).Interior.Color = RGB(255, 255, 255)
                shxl.Range("H" & intPart22ndRow + 1, "I" & intPart22ndRow + intPart3RowCount).Interior.Color = RGB(255, 255, 255)
                shxl.Range(colM & intPart22ndRow + 1, colN & intPart22ndRow + intPart3RowCount).Interior.Color = RGB(255, 255, 255)
            End If
        End If
    End Sub

End Class
