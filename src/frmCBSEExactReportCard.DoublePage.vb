' Writes the co-scholastic area and Part 3 grade tables of a report card into an Excel worksheet,
' with Term 1 and Term 2 grade columns. Each subject gets one row, and when tools are shown and
' flagged for it, one indented row per tool follows. The routine reads form-level DataTables
' (subjects, tools, trial marks and tool marks for each part) and filters them by trial, subject,
' tool, the student's admission number and the term ids. Text cells go through setCellValues with
' the colour string held in the form field rgbColor. A row cursor passed by reference carries the
' position between the caller and this routine.
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop

Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

#Region "Part-2 and part-3 double page"
    ''' <summary>
    ''' xRow must hold the last row already written. On return it holds the last row this section
    ''' wrote, so the caller can continue below it. admNo is put unquoted into every Select filter,
    ''' so it must be a value the DataTable filter syntax accepts as a bare literal.
    ''' </summary>
    Private Sub part2AndPart3DoublePage(shxl As Excel.Worksheet, ByRef xRow As Integer, admNo As String)
        Dim drToolMarks() As DataRow
        Dim CoOrScholasticToolMarks() As DataRow
        Dim drTrialMarks() As DataRow
        Dim drTrialMarks2() As DataRow
        Dim checkToolExistsForTheSubject As Boolean = False
        Dim showToolInCoOrScholasticSubjects As Boolean = False

        Dim drSubjectiveTrialMarks() As DataRow
        Dim drCoOrScholasticTrialMarks() As DataRow

        Dim letter2ndTerm As String
        Dim letter3rdTerm As String
        Dim letter4thTerm As String
        Dim drToolMarks22Col() As DataRow
        Dim drToolMarks21Col() As DataRow
        Dim drToolMarks12Col() As DataRow
        Dim Part3CoOrScholasticToolMarks() As DataRow
        ' Picks the columns each term occupies. Term 1 always starts at K and Term 2 at
        ' letter3rdTerm. With newTabulation the blocks are K:N and O:R, four columns each.
        ' Otherwise they are K:M and N:P, three columns each. Every grade cell below uses these
        ' two ranges.
        If Me.newTabulation = True Then
            letter2ndTerm = "N"
            letter3rdTerm = "O"
            letter4thTerm = "R"
        Else
            letter2ndTerm = "M"
            letter3rdTerm = "N"
            letter4thTerm = "P"

        End If
        ' The whole section depends on this checkbox. When it is cleared nothing is written and
        ' xRow comes back unchanged.
        If Me.chkShowCo_Scholastic_Subjects.Checked = True Then
            xRow = xRow + 1
            ' Column C of the header row gets a solid orange fill, and the heading text spans D:J.
            shxl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            ' rgbColor is this same form field, since no local of that name exists. So Me.rgbColor
            ' and rgbColor are interchangeable here, and each assignment replaces the colour used
            ' by the next setCellValues call.
            Me.rgbColor = "177,160,199"
            setCellValues(shxl, "D" & xRow, "J" & xRow, True, True, 10, False, "Co-Scholastic Areas [on a 3-point(A-C) grading scale]", False, rgbColor, False)
            ' This overwrites the header colour before the "Term 1" cell is written. Term 1 is
            ' green with fill enabled and white otherwise.
            If Me.chkShowFillColor.Checked = True Then
                rgbColor = "201,208,110"

            Else
                rgbColor = "255,255,255"
            End If

            setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, True, 10, True, "Term 1", False, Me.rgbColor, False)
            ' The Term 2 heading uses amber with fill enabled and white otherwise. Grade cells
            ' below repeat this green and amber pairing per term.
            If Me.chkShowFillColor.Checked = True Then
                rgbColor = "253,203,61"
            Else
                rgbColor = "255,255,255"

            End If
            setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, True, 10, True, "Term 2", False, Me.rgbColor, False)


            ' Loops over each co-scholastic subject. A subject with no marks still gets a row with
            ' blank grade cells.
            If dtPart2Subjects.Rows.Count > 0 Then
                For sCount = 0 To dtPart2Subjects.Rows.Count - 1
                    If Me.chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Tool rows appear only when the checkbox is set, tools exist and at least one
                    ' tool matches this trial and subject. The first matching tool's
                    ' ShowToolInReportCard must also be "Y". Only that first row's flag is
                    ' checked, and it decides for every tool of the subject.
                    If Me.chkShowTools.Checked = True Then
                        'Find whether subjects contain tools
                        If Me.dtPart2Tools.Rows.Count > 0 Then
                            drToolMarks = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(sCount).Item("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(sCount).Item("SubjectId"))
                            If drToolMarks.Length > 0 Then
                                If drToolMarks(0).Item("ShowToolInReportCard") = "Y" Then
                                    checkToolExistsForTheSubject = True
                                Else
                                    checkToolExistsForTheSubject = False
                                End If
                            Else
                                checkToolExistsForTheSubject = False
                            End If
                        Else
                            checkToolExistsForTheSubject = False
                        End If
                    Else
                        checkToolExistsForTheSubject = False
                    End If

                    ' Looks up this student's mark rows for the subject in each term. Only the
                    ' first match of each is used.
                    drTrialMarks = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drTrialMarks2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    xRow = xRow + 1
                    Dim strlen As Integer = CStr(dtPart2Subjects.Rows(sCount).Item("SubjectName")).Length
                    If Me.chkShowFillColor.Checked = False Then
                        rgbColor = "255,255,255"
                    Else

                        rgbColor = "231,227,249"
                    End If
                    ' The subject name is merged across C:J with wrapping, so long names grow the
                    ' row height instead of spilling into the grade columns.
                    setCellValues(shxl, "C" & xRow, "J" & xRow, True, False, 10, False, dtPart2Subjects.Rows(sCount).Item("SubjectName"), False, rgbColor, False)
                    shxl.Range("C" & xRow, "J" & xRow).Cells.WrapText = True
                    If Me.chkShowFillColor.Checked = True Then
                        rgbColor = "224,228,170"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' When the student has no Term 1 row, an empty string is written so the cell
                    ' still gets its border and fill.
                    If drTrialMarks.Length > 0 Then
                        setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, True, 10, True, drTrialMarks(0).Item("OverAllGrade"), False, rgbColor, False)

                    Else
                        setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If
                    If Me.chkShowFillColor.Checked = True Then
                        rgbColor = "254,229,160"
                    Else
                        rgbColor = "255,255,255"
                    End If
                    If drTrialMarks2.Length > 0 Then
                        setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, True, 10, True, drTrialMarks2(0).Item("OverAllGrade"), False, rgbColor, False)

                    Else
                        setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, True, 10, True, "", False, rgbColor, False)
                    End If



                    'Check Tools Exist


                    If checkToolExistsForTheSubject = True Then
                        ' Adds one row per tool under the subject, in the order Select returned
                        ' them. For example, a subject with two shown tools advances xRow by 3:
                        ' the subject row and two tool rows.
                        For toolCount = 0 To drToolMarks.Length - 1
                            ' drToolMarks22Col holds the student's Term 1 mark for this tool, and
                            ' drToolMarks12Col holds the Term 2 mark.
                            drToolMarks22Col = dtPart2ToolMarks.Select("ToolId=" & drToolMarks(toolCount).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(sCount).Item("SubjectId") & " And TermId=" & gcnstTerm1Id)
                            drToolMarks12Col = dtPart2ToolMarks.Select("ToolId=" & drToolMarks(toolCount).Item("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(sCount).Item("SubjectId") & " And TermId=" & gcnstTerm2Id)

                            xRow = xRow + 1
                            If Me.chkShowFillColor.Checked = False Then
                                rgbColor = "255,255,255"
                            Else
                                rgbColor = "231, 227, 241"
                            End If
                            Dim toolNameLen As Integer = CStr(drToolMarks(toolCount).Item("ToolName")).Length
                            ' Three leading spaces indent the tool name so it reads as a child of
                            ' the subject row above.
                            setCellValues(shxl, "C" & xRow, "J" & xRow, True, False, 10, False, "   " & drToolMarks(toolCount).Item("ToolName"), False, rgbColor, False)
                            shxl.Range("C" & xRow, "J" & xRow).Cells.WrapText = True
                            If Me.chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' A missing mark row and a DBNull ToolGrade both produce a blank cell,
                            ' so the row layout stays the same.
                            If drToolMarks22Col.Length > 0 Then


                                If IsDBNull(drToolMarks22Col(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, False, 10, True, drToolMarks22Col(0).Item("ToolGrade"), False, rgbColor, False)

                                End If
                            Else
                                setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If
                            If Me.chkShowFillColor.Checked = True Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' Same handling for Term 2 in the letter3rdTerm:letter4thTerm block.
                            If drToolMarks12Col.Length > 0 Then
                                If IsDBNull(drToolMarks12Col(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, False, 10, True, drToolMarks12Col(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                        Next
                    End If

                Next
            End If

            ' Colours column C of the next row before xRow is advanced. That row is the one that
            ' receives the Part 3 heading.
            shxl.Cells(xRow + 1, 3).Interior.Color = RGB(226, 107, 10)
            Me.rgbColor = "177,160,199"
            xRow = xRow + 1
            setCellValues(shxl, "D" & xRow, "J" & xRow, True, True, 10, False, "Part 3 [on a 3-point (A-C) grading scale]", False, rgbColor, False)
            ' As with the co-scholastic header, the colour is replaced before the Term 1 heading,
            ' which comes out green or white.
            If Me.chkShowFillColor.Checked = True Then
                rgbColor = "201,208,110"
            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, True, 10, True, "Term 1", False, Me.rgbColor, False)
            If Me.chkShowFillColor.Checked = True Then
                rgbColor = "253,203,61"

            Else
                rgbColor = "255,255,255"
            End If
            setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, True, 10, True, "Term 2", False, Me.rgbColor, False)


            ' Loops over each Part 3 subject. Each one is written either as a single grade row or
            ' as its tool rows followed by an "Overall Discipline" row.
            If dtPart3Subjects.Rows.Count > 0 Then
                For sCount = 0 To dtPart3Subjects.Rows.Count - 1
                    If Me.chkShowFillColor.Checked = False Then
                        rgbColor = ""
                    Else
                        rgbColor = "255,255,255"
                    End If
                    ' Unlike Part 2, tools here are matched by TrialId alone. The first matched
                    ' tool's ShowToolInReportCard flag again decides for all of them.
                    If Me.chkShowTools.Checked = True Then
                        'Find whether subjects contain tools
                        If Me.dtPart3Tools.Rows.Count > 0 Then
                            CoOrScholasticToolMarks = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId"))
                            If CoOrScholasticToolMarks.Length > 0 Then
                                If CoOrScholasticToolMarks(0).Item("ShowToolInReportCard") = "Y" Then
                                    showToolInCoOrScholasticSubjects = True
                                Else
                                    showToolInCoOrScholasticSubjects = False
                                End If
                            Else
                                showToolInCoOrScholasticSubjects = False
                            End If
                        Else
                            showToolInCoOrScholasticSubjects = False
                        End If
                    Else
                        showToolInCoOrScholasticSubjects = False
                    End If
                    ' Without tools, one row shows the subject's overall grade for each term.
                    ' DBNull and missing rows are both written as blanks.
                    If showToolInCoOrScholasticSubjects = False Then
                        ' drCoOrScholasticTrialMarks holds Term 1 and drSubjectiveTrialMarks holds
                        ' Term 2, both for this student and trial.
                        drCoOrScholasticTrialMarks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drSubjectiveTrialMarks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        xRow = xRow + 1
                        If Me.chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "C" & xRow, "J" & xRow, True, False, 10, False, dtPart3Subjects.Rows(sCount).Item("SubjectName"), False, rgbColor, False)
                        If Me.chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        If drCoOrScholasticTrialMarks.Length > 0 Then
                            If IsDBNull(drCoOrScholasticTrialMarks(0).Item("OverAllGrade")) Then
                                setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else

                                setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, True, 10, True, drCoOrScholasticTrialMarks(0).Item("OverAllGrade"), False, rgbColor, False)

                            End If
                        Else
                            setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                        If Me.chkShowFillColor.Checked = True Then
                            rgbColor = "254,229,160"
                        Else
                            rgbColor = "255,255,255"
                        End If

                        If drSubjectiveTrialMarks.Length > 0 Then
                            If IsDBNull(drSubjectiveTrialMarks(0).Item("OverAllGrade")) Then
                                setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, True, 10, False, "", False, rgbColor, False)
                            Else
                                setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, True, 10, True, drSubjectiveTrialMarks(0).Item("OverAllGrade"), False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, True, 10, False, "", False, rgbColor, False)
                        End If
                    Else
                        'Fill Values for Tools
                        Dim disciplineDgradeTerm1 As String = ""
                        Dim disciplineDgradeTerm2 As String = ""

                        ' These selects are not filtered by student or tool. They only test
                        ' whether any Part 3 tool mark exists for the term. When none exists, the
                        ' term's discipline grade falls back to the student's trial-mark overall
                        ' grade.
                        Dim drToolMarks1Term As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                        Dim drToolMarks2Term As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                        Dim drToolMarks3Term As DataRow() = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)
                        If drToolMarks1Term.Length = 0 Then
                            drCoOrScholasticTrialMarks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            If drCoOrScholasticTrialMarks.Length > 0 Then
                                disciplineDgradeTerm1 = drCoOrScholasticTrialMarks(0).Item("OverAllGrade")
                            End If

                        End If
                        ' Same fallback for Term 2. If the student has no trial-mark row either,
                        ' the grade stays an empty string.
                        If drToolMarks2Term.Length = 0 Then
                            drSubjectiveTrialMarks = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(sCount).Item("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            If drSubjectiveTrialMarks.Length > 0 Then
                                disciplineDgradeTerm2 = drSubjectiveTrialMarks(0).Item("OverAllGrade")

                            End If
                        End If
                        ' Writes one row per tool found for the trial. xRow advances once per tool
                        ' plus once for the discipline row. For example, three tools use four
                        ' rows.
                        For toolCount = 0 To CoOrScholasticToolMarks.Length - 1
                            Part3CoOrScholasticToolMarks = dtPart3ToolMarks.Select("ToolId=" & CoOrScholasticToolMarks(toolCount).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                            drToolMarks21Col = dtPart3ToolMarks.Select("ToolId=" & CoOrScholasticToolMarks(toolCount).Item("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                            xRow = xRow + 1
                            ' Tool names longer than 22 characters get a taller fixed row height
                            ' so the text fits the merged C:J cell.
                            If Len(CStr(CoOrScholasticToolMarks(toolCount).Item("ToolName"))) > 22 Then
                                shxl.Rows(xRow).RowHeight = 21.75
                            End If
                            If Me.chkShowFillColor.Checked = True Then
                                rgbColor = "231,227,249"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            setCellValues(shxl, "C" & xRow, "J" & xRow, True, False, 10, False, "   " & CoOrScholasticToolMarks(toolCount).Item("ToolName"), False, rgbColor, False)
                            If Me.chkShowFillColor.Checked = True Then
                                rgbColor = "224,228,170"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' A Term 1 mark row for this tool supplies both the grade cell and the
                            ' term's discipline grade.
                            If Part3CoOrScholasticToolMarks.Length > 0 Then
                                If IsDBNull(Part3CoOrScholasticToolMarks(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else

                                    setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, False, 10, True, Part3CoOrScholasticToolMarks(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                ' Each tool with a Term 1 row overwrites the discipline grade. The
                                ' last such tool in loop order decides the value shown, replacing
                                ' any trial-mark fallback.
                                disciplineDgradeTerm1 = Part3CoOrScholasticToolMarks(0).Item("OverAllGrade")

                            Else
                                setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, False, 10, True, "", False, rgbColor, False)

                            End If
                            If Me.chkShowFillColor.Checked = True Then
                                rgbColor = "254,229,160"
                            Else
                                rgbColor = "255,255,255"
                            End If
                            ' Term 2 works the same way: the grade goes in the second block, and
                            ' the OverAllGrade on the tool's row replaces disciplineDgradeTerm2.
                            If drToolMarks21Col.Length > 0 Then
                                If IsDBNull(drToolMarks21Col(0).Item("ToolGrade")) Then
                                    setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, False, 10, True, drToolMarks21Col(0).Item("ToolGrade"), False, rgbColor, False)
                                End If
                                disciplineDgradeTerm2 = drToolMarks21Col(0).Item("OverAllGrade")
                            Else
                                setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                        Next
                        ' After the tools, one "Overall Discipline" row shows the grade collected
                        ' for each term. It is blank when neither tool marks nor trial marks
                        ' supplied one.
                        xRow += 1
                        If Me.chkShowFillColor.Checked = True Then
                            rgbColor = "231,227,249"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, "C" & xRow, "J" & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor, False)
                        If Me.chkShowFillColor.Checked = True Then
                            rgbColor = "224,228,170"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        ' Both cells keep the term colours used in the grade rows above, so the
                        ' discipline row lines up with its tools.
                        setCellValues(shxl, "K" & xRow, letter2ndTerm & xRow, True, True, 10, True, disciplineDgradeTerm1, False, rgbColor, False)
                        If Me.chkShowFillColor.Checked = True Then
                            rgbColor = "254,229,160"
                        Else
                            rgbColor = "255,255,255"
                        End If
                        setCellValues(shxl, letter3rdTerm & xRow, letter4thTerm & xRow, True, True, 10, True, disciplineDgradeTerm2, False, rgbColor, False)

                    End If

                Next
            End If



        End If


    End Sub
#End Region
End Class
