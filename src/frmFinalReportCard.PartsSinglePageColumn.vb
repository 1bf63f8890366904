' Writes the co-scholastic (part 2) and discipline (part 3) sections of one student's report card
' onto an Excel worksheet, side by side. Both sections start on one shared header row. Part 2 uses
' columns C to I, and part 3 runs from J to a grade column picked by the tabulation layout. For
' each subject, grade points from up to three terms are joined into a comma-separated string with
' a count, which is passed to getBestValue or getAvgValue depending on chkBest and chkAvg. Part 3
' is written by rewinding xRow to the header row after part 2. The ByRef xRow is then left at the
' last row of whichever section ran longer, and a background fill covers the whole data block.
Imports Microsoft.Office.Interop

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This function is used to print the part2 and part3  of the report card in single page single column format
    ''' </summary>
    ''' <param name="shxl">The object of Microsoft.Office.Interop.Excel.Worksheet.</param>
    ''' <param name="xRow">The excel row index to start printing</param>
    ''' <param name="admNo">Admission number of the student.</param>
    ''' <remarks>
    ''' The data of part2 Co-Scholastic subjects is printed first and the data of part3 discipline subjects is printed next to part2 data in a same page.
    ''' </remarks>
    Private Sub part2AndPart3SinglePageSingleColumn(ByVal shxl As Microsoft.Office.Interop.Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        ' Every pass of both subject loops assigns showTools before reading it, so a value never
        ' carries over from one subject to the next.
        Dim showTools As Boolean = False
        ' Filled only when chkShowTools is checked and dtPart2Tools has rows. The tool loop reads
        ' it only when showTools is True, and that requires it to have been filled for the same
        ' subject.
        Dim tools2Insubject2() As DataRow
        ' Each per-term array holds the rows matched for one term. Only the first row of each is
        ' ever read, so extra matches for the same term are ignored.
        Dim trialMarksP2Term1() As DataRow
        Dim trialMarksP2Term2() As DataRow
        Dim trialMarksP2Term3() As DataRow
        Dim toolMarksP2Term1() As DataRow
        Dim toolMarksP2Term2() As DataRow
        Dim toolMarksP2Term3() As DataRow

        Dim trialMarksP3Term1() As DataRow
        Dim trialMarksP3Term2() As DataRow
        Dim trialMarksP3Term3() As DataRow

        Dim toolMarksP3Term1() As DataRow
        Dim toolMarksP3Term2() As DataRow
        Dim toolMarksP3Term3() As DataRow


        ' tempCount and tempAvgValue hold one tool's result. tempOverallCount and tempGradePoint
        ' hold a subject's trial result. tempGradePoint is also reused for tool grades, which is
        ' only sound because the subject value is computed before the tool loop overwrites it.
        Dim tempCount As Integer
        Dim tempAvgValue As String

        Dim tempGradePoint As String
        Dim tempOverallCount As Integer
        Dim tempOverallAvgValue As String
        Dim tools3Insubject3() As DataRow


        ' Column letters for the right-hand part 3 block. The subject or tool name spans J to
        ' trialColumnName, and the grade spans toolColumnName to toolGradeColumn.
        Dim trialColumnName As String
        Dim toolColumnName As String
        Dim toolGradeColumn As String


        ' Example: with newTabulation set, confirmCourse9Or10 true and showSingleTermFor9And10
        ' true, part 3 names go in J:O and grades in P:Q. With newTabulation set but either of the
        ' other two flags false, names go in J:P and grades in Q:R. Without newTabulation, names
        ' go in J:N and grades in O:P.
        If (newTabulation) Then
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                trialColumnName = "O"
                toolColumnName = "P"
                toolGradeColumn = "Q"
            Else
                trialColumnName = "P"
                toolColumnName = "Q"
                toolGradeColumn = "R"
            End If
        Else
            trialColumnName = "N"
            toolColumnName = "O"
            toolGradeColumn = "P"
        End If

        ' When this box is cleared, nothing is written and xRow comes back unchanged.
        If chkShowCo_Scholastic_Subjects.Checked Then
            ' The header row is added only if either part has subjects. The data loops and the
            ' final fill use the same checks, so with both tables empty the worksheet and xRow are
            ' left as they were.
            If (dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0) Then
                'Print Part2 Co-Scholastic Subjects
                xRow = xRow + 1

                ' Only column C of the header row gets this solid colour, set directly through the
                ' Interior colour rather than through setCellValues.
                shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

                ' rgbColor is a class-level "r,g,b" string passed to setCellValues. This lilac is
                ' used for both section headings.
                rgbColor = "177,160,199"
            End If

            If dtPart2Subjects.Rows.Count > 0 Then
                ' Writes the part 2 heading across D:G and a "Grade" heading across H:I, on the
                ' header row.
                setCellValues(shxl, "D" & xRow, "G" & (xRow), True, True, 10, False, "Part 2-Co-Scholastic", False, rgbColor, False)

                If (chkShowFillColor.Checked) Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, "H" & xRow, "I" & (xRow), True, True, 10, True, "Grade", False, rgbColor, False)
                rgbColor = "177,160,199"
                ' Styles the part 3 heading cells as blank, so the header row looks complete even
                ' when part 3 has no subjects. When part 3 does have subjects, the block at the
                ' next condition writes its heading over the same cells.
                setCellValues(shxl, "J" & xRow, trialColumnName & (xRow), True, True, 10, False, "", False, rgbColor, False)
                If (chkShowFillColor.Checked) Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, toolColumnName & xRow, toolGradeColumn & (xRow), True, True, 10, True, "", False, rgbColor, False)

                If (chkShowFillColor.Checked) Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
            End If

            ' The part 3 heading goes on the same row as the part 2 heading, so the two sections
            ' line up side by side.
            If dtPart3Subjects.Rows.Count > 0 Then

                rgbColor = "177,160,199"
                setCellValues(shxl, "J" & xRow, trialColumnName & (xRow), True, True, 10, False, "Part 3-Discipline", False, rgbColor, False)

                If (chkShowFillColor.Checked) Then
                    rgbColor = "201,208,110"
                Else
                    rgbColor = "255,255,255"
                End If
                setCellValues(shxl, toolColumnName & xRow, toolGradeColumn & (xRow), True, True, 10, True, "Grade", False, rgbColor, False)

                If (chkShowFillColor.Checked) Then
                    rgbColor = "253,203,61"
                Else
                    rgbColor = "255,255,255"
                End If
            End If
            ' Holds the header row. Both sections write their first data row one below it, and the
            ' closing fill starts at startRowPart2DataFill + 1.
            Dim startRowPart2DataFill As Integer = xRow

            If dtPart2Subjects.Rows.Count > 0 Then

                ' For each part 2 subject: decide whether to show its tools, combine its trial
                ' grade points across terms, write the subject row, then write one indented row
                ' per tool underneath.
                For rowIndex As Integer = 0 To dtPart2Subjects.Rows.Count - 1

                    If Not chkShowFillColor.Checked Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"

                    End If

                    'Check part2 subjects has tools or not based on that write the grades for the subjects
                    If (chkShowTools.Checked) Then
                        If (dtPart2Tools.Rows.Count > 0) Then
                            tools2Insubject2 = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(rowIndex)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(rowIndex)("SubjectId"))
                            If (tools2Insubject2.Length > 0) Then
                                If (tools2Insubject2(0)("ShowToolInReportCard") = "Y") Then
                                    showTools = True
                                Else
                                    showTools = False
                                End If
                            Else
                                showTools = False
                            End If
                        Else
                            showTools = False
                        End If
                    Else
                        showTools = False
                    End If

                    'Collect the Trial marks of part2 subject from all terms.
                    trialMarksP2Term1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    trialMarksP2Term2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    trialMarksP2Term3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                    ' Example: if term 1 has GradePoint 8, term 2 has no row and term 3 has 6,
                    ' tempGradePoint becomes "8,6" and tempOverallCount becomes 2. A term with no
                    ' row adds neither a value nor a count.
                    tempGradePoint = ""
                    tempOverallCount = 0

                    'Get the gradepoint values in a variable.
                    If (trialMarksP2Term1.Length > 0) Then
                        tempGradePoint = trialMarksP2Term1(0)("GradePoint")
                        tempOverallCount = tempOverallCount + 1
                    End If
                    If (trialMarksP2Term2.Length > 0) Then
                        If tempGradePoint = "" Then
                            tempGradePoint = trialMarksP2Term2(0)("GradePoint")
                        Else
                            tempGradePoint = tempGradePoint + ("," & trialMarksP2Term2(0)("GradePoint"))
                        End If
                        tempOverallCount = tempOverallCount + 1
                    End If
                    If (trialMarksP2Term3.Length > 0) Then
                        If tempGradePoint = "" Then
                            tempGradePoint = trialMarksP2Term3(0)("GradePoint")
                        Else
                            tempGradePoint = tempGradePoint + ("," & trialMarksP2Term3(0)("GradePoint"))
                        End If
                        tempOverallCount = tempOverallCount + 1
                    End If

                    'Calculate the best or average values
                    tempOverallAvgValue = ""
                    ' chkBest takes precedence over chkAvg. If neither box is checked, or no term
                    ' had a mark, the grade cell is written empty. The zero-count guard keeps
                    ' getBestValue and getAvgValue from ever being called with nothing to combine.
                    If (chkBest.Checked = True) Then
                        If (tempOverallCount <> 0) Then
                            tempOverallAvgValue = getBestValue(tempGradePoint, tempOverallCount)
                        Else
                            tempOverallAvgValue = ""
                        End If
                    ElseIf (chkAvg.Checked = True) Then
                        If (tempOverallCount <> 0) Then
                            tempOverallAvgValue = getAvgValue(tempGradePoint, tempOverallCount)
                        Else
                            tempOverallAvgValue = ""
                        End If
                    End If


                    ' Moves down one row before writing, so each subject sits directly below the
                    ' previous subject or the previous subject's last tool row.
                    xRow = xRow + 1

                    Dim tempLen = CStr(dtPart2Subjects.Rows(rowIndex)("SubjectName")).Length
                    Dim trialNameFontSize As Integer = 10

                    If Not (chkShowFillColor.Checked) Then
                        rgbColor = "255,255,255"
                    Else
                        rgbColor = "231,227,249"

                    End If


                    ' The subject name is merged across C:G with wrapping turned on, so long names
                    ' grow the row instead of spilling into the grade cells.
                    setCellValues(shxl, "C" & xRow, "G" & (xRow), True, False, trialNameFontSize, False, CStr(dtPart2Subjects.Rows(rowIndex)("SubjectName")), False, rgbColor, False)
                    shxl.Range("C" & xRow, "G" & (xRow)).Cells.WrapText = True

                    If (chkShowFillColor.Checked) Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If

                    ' The subject's combined trial grade goes in H:I, next to its name.
                    setCellValues(shxl, "H" & xRow, "I" & (xRow), True, True, 10, True, tempOverallAvgValue, False, rgbColor, False)

                    ' tools2Insubject2 is only read here when showTools is True, which guarantees
                    ' it was selected for this same subject.
                    If (showTools = True) Then
                        For toolIndex As Integer = 0 To tools2Insubject2.Length - 1

                            ' The ToolGrade-not-null condition drops terms where the tool has no
                            ' grade. Such a term therefore adds neither a grade point nor a count.
                            toolMarksP2Term1 = dtPart2ToolMarks.Select("ToolId=" & tools2Insubject2(toolIndex)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(rowIndex)("SubjectId") & " And TermId=" & gcnstTerm1Id & " And ToolGrade is not null")
                            toolMarksP2Term2 = dtPart2ToolMarks.Select("ToolId=" & tools2Insubject2(toolIndex)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(rowIndex)("SubjectId") & " And TermId=" & gcnstTerm2Id & " And ToolGrade is not null")
                            toolMarksP2Term3 = dtPart2ToolMarks.Select("ToolId=" & tools2Insubject2(toolIndex)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(rowIndex)("SubjectId") & " And TermId=" & gcnstTerm3Id & " And ToolGrade is not null")

                            ' These are reset for each tool, so one tool's terms never mix with
                            ' another's.
                            tempAvgValue = ""
                            tempGradePoint = ""
                            tempCount = 0

                            'Get the tool gradepoint values in variable for calculating the best or average
                            If (toolMarksP2Term1.Length > 0) Then
                                tempGradePoint = toolMarksP2Term1(0)("ToolGradePoint")
                                tempCount = tempCount + 1
                            End If
                            If (toolMarksP2Term2.Length > 0) Then
                                If tempGradePoint = "" Then
                                    tempGradePoint = toolMarksP2Term2(0)("ToolGradePoint")
                                Else
                                    tempGradePoint = tempGradePoint + ("," & toolMarksP2Term2(0)("ToolGradePoint"))
                                End If
                                tempCount = tempCount + 1
                            End If
                            If (toolMarksP2Term3.Length > 0) Then
                                If tempGradePoint = "" Then
                                    tempGradePoint = toolMarksP2Term3(0)("ToolGradePoint")
                                Else
                                    tempGradePoint = tempGradePoint + ("," & toolMarksP2Term3(0)("ToolGradePoint"))
                                End If
                                tempCount = tempCount + 1
                            End If

                            'Calculate the best or average values
                            If (chkBest.Checked = True) Then
                                If (tempCount <> 0) Then
                                    tempAvgValue = getBestValue(tempGradePoint, tempCount)
                                Else
                                    tempAvgValue = ""
                                End If
                            ElseIf (chkAvg.Checked = True) Then
                                If (tempCount <> 0) Then
                                    tempAvgValue = getAvgValue(tempGradePoint, tempCount)
                                Else
                                    tempAvgValue = ""
                                End If
                            End If
                            xRow = xRow + 1

                            If Not (chkShowFillColor.Checked) Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"

                            End If



                            Dim tempLen2 = CStr(tools2Insubject2(toolIndex)("ToolName")).Length

                            Dim fontSize As Integer = 10
                            ' Three leading spaces indent the tool name, setting it visually under
                            ' its subject in the same C:G span.
                            setCellValues(shxl, "C" & xRow, "G" & (xRow), True, False, fontSize, False, "   " & tools2Insubject2(toolIndex)("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, "G" & (xRow)).Cells.WrapText = True


                            If (chkShowFillColor.Checked) Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' The tool grade goes in H:I, matching the subject grade column above
                            ' it.
                            setCellValues(shxl, "H" & xRow, "I" & (xRow), True, False, 10, True, tempAvgValue, False, rgbColor, False)

                            tempAvgValue = ""
                            tempCount = 0
                        Next
                    End If
                Next
            End If

            'Print part 3 discipline subjects.

            Dim tempTrialAvgValueP3 As String
            Dim tempToolGradePoint As String

            Dim startRowPart3 As Integer
            Dim part3Rows As Integer
            Dim actualIndexAfterPart2 As Integer
            Dim actualIndexAfterPart3 As Integer

            ' Records the last row part 2 used. This is the header row itself when part 2 has no
            ' subjects.
            actualIndexAfterPart2 = xRow
            tempTrialAvgValueP3 = ""
            tempToolGradePoint = ""

            'Part3 is printed beside part2, starting from the same row.
            startRowPart3 = startRowPart2DataFill
            ' Rewinds to the header row so part 3 fills the same rows, but in columns J onward.
            xRow = startRowPart2DataFill

            'Get the count of part3 subjects and for each subject write the tools of the subject if the subject has tools otherwise write the 
            'trial values alone for the subject.
            If dtPart3Subjects.Rows.Count > 0 Then
                ' Each part 3 subject produces either one row with its combined trial grade, or
                ' one row per tool followed by an "Overall Discipline" row. In the tools case no
                ' separate subject-name row is written.
                For rowIndex As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                    If Not chkShowFillColor.Checked Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"

                    End If

                    If (chkShowTools.Checked) Then
                        If (dtPart3Tools.Rows.Count > 0) Then
                            ' Part 3 tools are matched by TrialId alone, unlike part 2, which also
                            ' matches SubjectId. As in part 2, the first match's
                            ' ShowToolInReportCard flag decides.
                            tools3Insubject3 = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(rowIndex)("TrialId"))
                            If (tools3Insubject3.Length > 0) Then
                                If (tools3Insubject3(0)("ShowToolInReportCard") = "Y") Then
                                    showTools = True
                                Else
                                    showTools = False
                                End If
                            Else
                                showTools = False
                            End If
                        Else
                            showTools = False
                        End If
                    Else
                        showTools = False
                    End If
                    ' With no tools to show, the subject is graded from its trial marks, using the
                    ' same per-term accumulation as part 2.
                    If Not (showTools) Then
                        trialMarksP3Term1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        trialMarksP3Term2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        trialMarksP3Term3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                        tempGradePoint = ""
                        tempOverallCount = 0
                        If (trialMarksP3Term1.Length > 0) Then
                            tempGradePoint = trialMarksP3Term1(0)("GradePoint")
                            tempOverallCount = tempOverallCount + 1
                        End If
                        If (trialMarksP3Term2.Length > 0) Then
                            If tempGradePoint = "" Then
                                tempGradePoint = trialMarksP3Term2(0)("GradePoint")
                            Else
                                tempGradePoint = tempGradePoint + ("," & trialMarksP3Term2(0)("GradePoint"))
                            End If
                            tempOverallCount = tempOverallCount + 1
                        End If
                        If (trialMarksP3Term3.Length > 0) Then
                            If tempGradePoint = "" Then
                                tempGradePoint = trialMarksP3Term3(0)("GradePoint")
                            Else
                                tempGradePoint = tempGradePoint + ("," & trialMarksP3Term3(0)("GradePoint"))
                            End If
                            tempOverallCount = tempOverallCount + 1
                        End If

                        tempTrialAvgValueP3 = ""
                        If (chkBest.Checked = True) Then
                            If (tempOverallCount <> 0) Then
                                tempTrialAvgValueP3 = getBestValue(tempGradePoint, tempOverallCount)
                            Else
                                tempTrialAvgValueP3 = ""
                            End If
                        ElseIf (chkAvg.Checked = True) Then
                            If (tempOverallCount <> 0) Then
                                tempTrialAvgValueP3 = getAvgValue(tempGradePoint, tempOverallCount)
                            Else
                                tempTrialAvgValueP3 = ""
                            End If
                        End If

                        ' Part 3 advances its own run of rows from the header row, independent of
                        ' where part 2 stopped.
                        xRow = xRow + 1
                        If (chkShowFillColor.Checked) Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        ' The subject name is written over J to trialColumnName, without the wrap
                        ' setting that part 2 applies.
                        setCellValues(shxl, "J" & xRow, trialColumnName & (xRow), True, False, 10, False, dtPart3Subjects.Rows(rowIndex)("SubjectName"), False, rgbColor, False)


                        If (chkShowFillColor.Checked) Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        ' The combined trial grade goes from toolColumnName to toolGradeColumn,
                        ' the right-hand grade column of the part 3 block.
                        setCellValues(shxl, toolColumnName & xRow, toolGradeColumn & (xRow), True, True, 10, True, tempTrialAvgValueP3, False, rgbColor, False)

                        tempTrialAvgValueP3 = ""

                    Else

                        ' These are declared inside the branch, so each subject that shows tools
                        ' starts with fresh accumulators.
                        Dim tempBestValue As String = ""
                        Dim toolCount As Integer = 0

                        Dim tempToolBestValue As String = ""
                        Dim tempToolAvgValue As String = ""
                        Dim overAllToolsCount As Integer = 0

                        tempToolGradePoint = ""


                        ' These selects filter only on TermId. They check whether the whole
                        ' tool-marks table has any row for a term, regardless of student or
                        ' subject.
                        Dim totalRecordsInTerm1 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        Dim totalRecordsInTerm2 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim totalRecordsInTerm3 = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                        ' For a term with no tool records at all, the subject's trial GradePoint
                        ' is collected instead. Example: if terms 1 and 2 have tool records but
                        ' term 3 has none, only the term 3 trial grade is gathered and
                        ' overAllToolsCount becomes 1.
                        If (totalRecordsInTerm1.Length = 0) Then
                            trialMarksP3Term1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If (trialMarksP3Term1.Length > 0) Then
                                tempToolAvgValue = trialMarksP3Term1(0)("GradePoint")
                                overAllToolsCount = overAllToolsCount + 1
                            End If
                        End If

                        If (totalRecordsInTerm2.Length = 0) Then
                            trialMarksP3Term2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If (trialMarksP3Term2.Length > 0) Then
                                If tempToolAvgValue = "" Then
                                    tempToolAvgValue = trialMarksP3Term2(0)("GradePoint")
                                Else
                                    tempToolAvgValue = tempToolAvgValue + ("," & trialMarksP3Term2(0)("GradePoint"))
                                End If
                                overAllToolsCount = overAllToolsCount + 1
                            End If
                        End If

                        If (totalRecordsInTerm3.Length = 0) Then
                            trialMarksP3Term3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(rowIndex)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                            If (trialMarksP3Term3.Length > 0) Then
                                If tempToolAvgValue = "" Then
                                    tempToolAvgValue = trialMarksP3Term3(0)("GradePoint")
                                Else
                                    tempToolAvgValue = tempToolAvgValue + ("," & trialMarksP3Term3(0)("GradePoint"))
                                End If
                                overAllToolsCount = overAllToolsCount + 1
                            End If
                        End If

                        ' A trial-based overall value is only computed here when none of the three
                        ' terms has any tool records.
                        If (totalRecordsInTerm1.Length = 0 And totalRecordsInTerm2.Length = 0 And totalRecordsInTerm3.Length = 0) Then
                            If (chkBest.Checked = True) Then
                                If (overAllToolsCount <> 0) Then
                                    tempToolBestValue = getBestValue(tempToolAvgValue, overAllToolsCount)
                                Else
                                    tempToolBestValue = ""
                                End If
                            ElseIf (chkAvg.Checked = True) Then
                                If (overAllToolsCount <> 0) Then
                                    tempToolBestValue = getAvgValue(tempToolAvgValue, overAllToolsCount)
                                Else
                                    tempToolBestValue = ""
                                End If
                            End If
                        End If


                        ' The loop always runs at least once, because showTools needed
                        ' tools3Insubject3 to contain a row.
                        For toolIndex As Integer = 0 To tools3Insubject3.Length - 1
                            ' Tool marks here are filtered by tool, student and term only. Unlike
                            ' part 2, there is no SubjectId or ToolGrade condition.
                            toolMarksP3Term1 = dtPart3ToolMarks.Select("ToolId=" & tools3Insubject3(toolIndex)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            toolMarksP3Term2 = dtPart3ToolMarks.Select("ToolId=" & tools3Insubject3(toolIndex)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            toolMarksP3Term3 = dtPart3ToolMarks.Select("ToolId=" & tools3Insubject3(toolIndex)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                            'For average value for the tool marks of all terms
                            tempToolGradePoint = ""
                            ' tempToolAvgValue is reused to collect each term's OverAllGradePoint
                            ' for this tool. This replaces any trial-mark string gathered before
                            ' the loop.
                            tempToolAvgValue = ""
                            If (toolMarksP3Term1.Length > 0) Then
                                tempToolGradePoint = toolMarksP3Term1(0)("ToolGradePoint")
                                tempToolAvgValue = toolMarksP3Term1(0)("OverAllGradePoint")
                                toolCount = toolCount + 1
                            End If
                            If (toolMarksP3Term2.Length > 0) Then
                                If tempToolGradePoint = "" Then
                                    tempToolGradePoint = toolMarksP3Term2(0)("ToolGradePoint")
                                Else
                                    tempToolGradePoint = tempToolGradePoint + ("," & toolMarksP3Term2(0)("ToolGradePoint"))
                                End If
                                If tempToolAvgValue = "" Then
                                    tempToolAvgValue = toolMarksP3Term2(0)("OverAllGradePoint")
                                Else
                                    tempToolAvgValue = tempToolAvgValue + ("," & toolMarksP3Term2(0)("OverAllGradePoint"))
                                End If
                                toolCount = toolCount + 1
                            End If
                            If (toolMarksP3Term3.Length > 0) Then
                                If tempToolGradePoint = "" Then
                                    tempToolGradePoint = toolMarksP3Term3(0)("ToolGradePoint")
                                Else
                                    tempToolGradePoint = tempToolGradePoint + ("," & toolMarksP3Term3(0)("ToolGradePoint"))
                                End If
                                If tempToolAvgValue = "" Then
                                    tempToolAvgValue = toolMarksP3Term3(0)("OverAllGradePoint")
                                Else
                                    tempToolAvgValue = tempToolAvgValue + ("," & toolMarksP3Term3(0)("OverAllGradePoint"))
                                End If
                                toolCount = toolCount + 1
                            End If

                            tempBestValue = ""

                            'Find the best or average values of tools marks.
                            If (chkBest.Checked = True) Then
                                If (toolCount <> 0) Then
                                    tempBestValue = getBestValue(tempToolGradePoint, toolCount)
                                    tempToolBestValue = getBestValue(tempToolAvgValue, toolCount)
                                Else
                                    tempBestValue = ""
                                    tempToolBestValue = ""
                                End If
                            ElseIf (chkAvg.Checked = True) Then
                                If (toolCount <> 0) Then
                                    tempBestValue = getAvgValue(tempToolGradePoint, toolCount)
                                    tempToolBestValue = getAvgValue(tempToolAvgValue, toolCount)
                                Else
                                    tempBestValue = ""
                                    tempToolBestValue = ""
                                End If
                            End If

                            xRow = xRow + 1
                            ' Tool names longer than 22 characters get a fixed taller row height.
                            If Len(CStr(tools3Insubject3(toolIndex)("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If

                            If (chkShowFillColor.Checked) Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' As in part 2, three leading spaces indent the tool name inside the J
                            ' to trialColumnName span.
                            setCellValues(shxl, "J" & xRow, trialColumnName & (xRow), True, False, 10, False, "   " & tools3Insubject3(toolIndex)("ToolName"), False, rgbColor, False)

                            If (chkShowFillColor.Checked) Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, toolColumnName & xRow, toolGradeColumn & (xRow), True, False, 10, True, tempBestValue, False, rgbColor, False)
                            ' toolCount is declared outside the loop, so it is reset here to make
                            ' the next tool count only its own terms.
                            toolCount = 0

                        Next

                        ' The "Overall Discipline" row always follows the last tool row of the
                        ' subject.
                        xRow = xRow + 1
                        If (chkShowFillColor.Checked) Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        setCellValues(shxl, "J" & xRow, trialColumnName & (xRow), True, True, 10, False, "Overall Discipline", False, rgbColor, False)

                        If (chkShowFillColor.Checked) Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, toolColumnName & xRow, toolGradeColumn & (xRow), True, True, 10, True, tempToolBestValue, False, rgbColor, False)
                    End If
                Next
            End If

            ' Records the last row part 3 used. This is the header row when part 3 has no
            ' subjects.
            actualIndexAfterPart3 = xRow

            'Continue after whichever part needed more rows.
            If (actualIndexAfterPart2 > actualIndexAfterPart3) Then
                xRow = actualIndexAfterPart2
                part3Rows = actualIndexAfterPart2 - startRowPart2DataFill
            Else
                xRow = actualIndexAfterPart3
                part3Rows = actualIndexAfterPart3 - startRowPart3
            End If


            ' A block fill is applied over every data row, including the blank rows below the
            ' shorter section. This overrides the per-cell colours that setCellValues wrote
            ' earlier.
            If (dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0) Then
                If chkShowFillColor.Checked Then
                    shxl.Range("C" & startRowPart2DataFill + 1, "G" & (startRowPart2DataFill + part3Rows)).Interior.Color = RGB(231, 227, 249)
                    shxl.Range("J" & startRowPart2DataFill + 1, trialColumnName & (startRowPart2DataFill + part3Rows)).Interior.Color = RGB(231, 227, 249)
                    shxl.Range("H" & startRowPart2DataFill + 1, "I" & (startRowPart2DataFill + part3Rows)).Interior.Color = RGB(224, 228, 170)
                    shxl.Range(toolColumnName & startRowPart2DataFill + 1, toolGradeColumn & (startRowPart2DataFill + part3Rows)).Interior.Color = RGB(224, 228, 170)
                Else
                    ' Without fill colour, the same row span is painted white so the blank area
                    ' under the shorter section matches the written cells.
                    shxl.Range("C" & startRowPart2DataFill + 1, "G" & (startRowPart2DataFill + part3Rows)).Interior.Color = RGB(255, 255, 255)
                    shxl.Range("J" & startRowPart2DataFill + 1, trialColumnName & (startRowPart2DataFill + part3Rows)).Interior.Color = RGB(255, 255, 255)
                    shxl.Range("F" & startRowPart2DataFill + 1, "I" & (startRowPart2DataFill + part3Rows)).Interior.Color = RGB(255, 255, 255)
                    shxl.Range(toolColumnName & startRowPart2DataFill + 1, toolGradeColumn & (startRowPart2DataFill + part3Rows)).Interior.Color = RGB(255, 255, 255)
                End If


            End If


        End If

    End Sub

End Class
