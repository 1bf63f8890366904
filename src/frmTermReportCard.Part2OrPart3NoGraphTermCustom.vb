Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Reporting.WinForms
Imports VB = Microsoft.VisualBasic
Imports eSSOnline
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Newtonsoft.Json
Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xRow is the row just above where output starts and is moved forward as rows are written. The
    ''' returned value is the last row of the three-row grade-description block, for example 32 when
    ''' that block starts on row 30.
    ''' </summary>
    Private Function part2OrPart3_NoGraphTermCustom(ByVal shXl As Microsoft.Office.Interop.Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, ByVal shXL2 As Excel.Worksheet, ByVal termCount As Integer) As Integer
        Dim rowCount As Integer
        Dim drTools() As DataRow
        Dim drToolMarks() As DataRow
        Dim drTerm1() As DataRow, drTerm2() As DataRow, drTerm3() As DataRow
        Dim drt1() As DataRow, drt2() As DataRow, drt3() As DataRow
        ' Set again for every subject in each part. Its value decides whether tool rows are drawn
        ' and, in Part 3, whether an "Overall Discipline" row follows them.
        Dim blnShowTool As Boolean = False

        ' Each flag is True when that term's id is one of the comma-separated values in
        ' cbocoScholasticTerm.Tag. Only terms whose flag is set get a heading cell and grade
        ' cells.
        Dim blnTerm1 As Boolean = False
        Dim blnTerm2 As Boolean = False
        Dim blnTerm3 As Boolean = False

        ' These form-level heading flags are cleared before any row is written.
        topHeading = False
        secondHeadingRow = False
        totalMarksHeadingRowStart = False
        totalMarksHeadingRowEnd = False

        ' Both start at 0. xRowPart3 is only assigned when Part 3 has subjects, so the comparison
        ' that follows then falls back to xRowPart2.
        Dim xRowPart2 As Integer, xRowPart3 As Integer

        Dim tagValue() As String
        tagValue = Split(cbocoScholasticTerm.Tag, ",")

        ' Contains on the split array needs a whole element to equal the term id, so a partial
        ' match inside another value does not count.
        If tagValue.Contains(gcnstTerm1Id) Then
            blnTerm1 = True
        End If
        If tagValue.Contains(gcnstTerm2Id) Then
            blnTerm2 = True
        End If
        If tagValue.Contains(gcnstTerm3Id) Then
            blnTerm3 = True
        End If

        Dim range1 As String
        Dim range2 As String
        ' range1 is the right-hand column of full-width rows: Q with the new tabulation, otherwise
        ' P. It is used by the banding, remarks, result and description rows.
        If newTabulation = True Then range1 = "Q" Else range1 = "P"

        'part2
        Dim coScholasticGrade1, coScholasticGrade11, coScholasticGrade12, coScholasticGrade21, coScholasticGrade22, coScholasticGrade3 As String
        'part3
        Dim discGrade1, discGrade11, discGrade2, discGrade21, discGrade3, discGrade31 As String

        ' Each grade position is a start/end pair of column letters that is passed to
        ' setCellValues. With two terms only two co-scholastic columns (G, H) and two discipline
        ' columns are used, and the selected terms fill them in term order.
        If termCount = 2 Then
            If newTabulation = True Then range2 = "O" Else range2 = "N"
            'part2
            If blnTerm1 = True And blnTerm2 = True Then
                coScholasticGrade1 = "G"
                coScholasticGrade11 = "G"
                coScholasticGrade12 = "H"
                coScholasticGrade21 = "H"
                If newTabulation = True Then discGrade1 = "P" Else discGrade1 = "O"
                If newTabulation = True Then discGrade11 = "P" Else discGrade11 = "O"
                If newTabulation = True Then discGrade2 = "Q" Else discGrade2 = "P"
                If newTabulation = True Then discGrade21 = "Q" Else discGrade21 = "P"

            End If
            ' These pair checks are not exclusive. If the Tag holds all three terms while
            ' termCount is 2, this block reassigns Term 2's columns and the next block reassigns
            ' Term 1's and Term 3's. Every column used is still one of G/H or the two discipline
            ' columns.
            If blnTerm2 = True And blnTerm3 = True Then
                coScholasticGrade12 = "G"
                coScholasticGrade21 = "G"
                coScholasticGrade22 = "H"
                coScholasticGrade3 = "H"
                If newTabulation = True Then discGrade2 = "P" Else discGrade2 = "O"
                If newTabulation = True Then discGrade21 = "P" Else discGrade21 = "O"
                If newTabulation = True Then discGrade3 = "Q" Else discGrade3 = "P"
                If newTabulation = True Then discGrade31 = "Q" Else discGrade31 = "P"
            End If
            ' Terms 1 and 3 use the same two columns as the other pairs. Term 1 goes in G and the
            ' first discipline column, and Term 3 goes in H and the second.
            If blnTerm1 = True And blnTerm3 = True Then
                coScholasticGrade1 = "G"
                coScholasticGrade11 = "G"
                coScholasticGrade22 = "H"
                coScholasticGrade3 = "H"
                If newTabulation = True Then discGrade1 = "P" Else discGrade1 = "O"
                If newTabulation = True Then discGrade11 = "P" Else discGrade11 = "O"
                If newTabulation = True Then discGrade3 = "Q" Else discGrade3 = "P"
                If newTabulation = True Then discGrade31 = "Q" Else discGrade31 = "P"
            End If

        Else
            ' Three-term layout. Co-scholastic terms go in G, H and I, and discipline terms in the
            ' last three columns (O to Q, or N to P). The discipline label span ends one column
            ' earlier (range2 N or M) to make room.
            If newTabulation Then range2 = "N" Else range2 = "M"
            coScholasticGrade1 = "G"
            coScholasticGrade11 = "G"
            coScholasticGrade12 = "H"
            coScholasticGrade21 = "H"
            coScholasticGrade22 = "I"
            coScholasticGrade3 = "I"
            If newTabulation Then discGrade1 = "O" Else discGrade1 = "N"
            If newTabulation Then discGrade11 = "O" Else discGrade11 = "N"
            If newTabulation Then discGrade2 = "P" Else discGrade2 = "O"
            If newTabulation Then discGrade21 = "P" Else discGrade21 = "O"
            If newTabulation Then discGrade3 = "Q" Else discGrade3 = "P"
            If newTabulation Then discGrade31 = "Q" Else discGrade31 = "P"
        End If

        ' A thin 2.25-point spacer row separates this section from what the caller wrote above.
        ' The heading row follows it.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = "2.25"
        xRow = xRow + 1
        ' The heading band is painted only when at least one part has subjects. Column C gets the
        ' orange marker and D to P get the lavender band.
        If dtPart2Subjects.Rows.Count > 0 Or dtPart3Subjects.Rows.Count > 0 Then
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            shXl.Range("D" & xRow, "P" & xRow).Interior.Color = RGB(177, 160, 199)
        End If
        ' rgbColor is a form-level string passed to setCellValues. It is reassigned before each
        ' group of cells so each group gets its own fill.
        rgbColor = "177, 160, 199"

        'Part2

        If dtPart2Subjects.Rows.Count > 0 Then
            ' The Part 2 title spans D to F. The term headings then go in each selected term's
            ' grade column on the same row.
            setCellValues(shXl, "D" & xRow, "F" & xRow, True, True, 10, False, "Part 2- Co-Scholastic", False, rgbColor)

            If blnTerm1 Then setCellValues(shXl, coScholasticGrade1 & xRow, coScholasticGrade11 & xRow, True, True, 10, True, "Term 1", False, rgbColor)
            If blnTerm2 Then setCellValues(shXl, coScholasticGrade12 & xRow, coScholasticGrade21 & xRow, True, True, 10, True, "Term 2", False, rgbColor)
            If blnTerm3 Then setCellValues(shXl, coScholasticGrade22 & xRow, coScholasticGrade3 & xRow, True, True, 10, True, "Term 3", False, rgbColor)
        End If

        'Part3
        If dtPart3Subjects.Rows.Count > 0 Then
            ' The Part 3 title shares the heading row with Part 2 and sits in J to M, so the two
            ' tables run side by side.
            setCellValues(shXl, "J" & xRow, "M" & xRow, True, True, 10, False, "Part 3- Discipline", False, rgbColor)
            If blnTerm1 Then setCellValues(shXl, discGrade1 & xRow, discGrade11 & xRow, True, True, 10, True, "Term 1", False, rgbColor)
            If blnTerm2 Then setCellValues(shXl, discGrade2 & xRow, discGrade21 & xRow, True, True, 10, True, "Term 2", False, rgbColor)
            If blnTerm3 Then setCellValues(shXl, discGrade3 & xRow, discGrade31 & xRow, True, True, 10, True, "Term 3", False, rgbColor)

        End If
        ' rowCount is the heading row. Both parts start on the row under it, so Part 3 resets xRow
        ' to this value before it starts.
        rowCount = xRow
        'part2 processing start
        If dtPart2Subjects.Rows.Count > 0 Then
            ' Each Part 2 subject gets one row, followed by one row per tool when its tools are
            ' shown.
            For k As Integer = 0 To dtPart2Subjects.Rows.Count - 1

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Tools are shown only when the Show Tools box is checked, tools exist for this
                ' trial and subject, and the first matching tool row has ShowToolInReportCard =
                ' "Y". Every other case clears the flag.
                If chkShowTools.Checked = True Then
                    If dtPart2Tools.Rows.Count > 0 Then
                        drTools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId"))
                        If drTools.Length > 0 Then
                            If drTools(0)("ShowToolInReportCard") = "Y" Then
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

                ' Each term is looked up on its own by trial, student and term id. Only the first
                ' matching row is used further down.
                drTerm1 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                drTerm2 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                drTerm3 = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(k)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                xRow = xRow + 1
                Dim subjectLengthLang As Integer = CStr(dtPart2Subjects.Rows(k)("SubjectName")).Length
                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                ' Names longer than 27 characters get a double-height row (28.5 points) so the
                ' wrapped text fits in C to F. Shorter names use 14.25.
                If subjectLengthLang > 27 Then
                    shXl.Rows(xRow).RowHeight = "28.5"
                Else
                    shXl.Rows(xRow).RowHeight = "14.25"
                End If

                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, dtPart2Subjects.Rows(k)("SubjectName"), False, rgbColor)
                shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True

                If blnTerm1 Then
                    ' A term with no marks row still gets its cell written with an empty value, so
                    ' every selected term column in the row is filled.
                    If drTerm1.Length > 0 Then
                        setCellValues(shXl, coScholasticGrade1 & xRow, coScholasticGrade11 & xRow, True, True, 10, True, drTerm1(0)("OverAllGrade"), False, rgbColor)
                    Else
                        setCellValues(shXl, coScholasticGrade1 & xRow, coScholasticGrade11 & xRow, True, True, 10, True, "", False, rgbColor)
                    End If
                End If
                If blnTerm2 Then
                    If drTerm2.Length > 0 Then
                        setCellValues(shXl, coScholasticGrade12 & xRow, coScholasticGrade21 & xRow, True, True, 10, True, drTerm2(0)("OverAllGrade"), False, rgbColor)
                    Else
                        setCellValues(shXl, coScholasticGrade12 & xRow, coScholasticGrade21 & xRow, True, True, 10, True, "", False, rgbColor)
                    End If
                End If
                If blnTerm3 Then
                    If drTerm3.Length > 0 Then
                        setCellValues(shXl, coScholasticGrade22 & xRow, coScholasticGrade3 & xRow, True, True, 10, True, drTerm3(0)("OverAllGrade"), False, rgbColor)
                    Else
                        setCellValues(shXl, coScholasticGrade22 & xRow, coScholasticGrade3 & xRow, True, True, 10, True, "", False, rgbColor)
                    End If
                End If
                'tool start
                If blnShowTool = True Then
                    ' The three arrays are per term: drToolMarks holds Term 1, drt1 holds Term 2
                    ' and drt2 holds Term 3. The Term 3 rows are not in drt3.
                    For ll As Integer = 0 To drTools.Length - 1
                        drToolMarks = dtPart2ToolMarks.Select("ToolId=" & drTools(ll)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId") & " And TermId=" & gcnstTerm1Id)
                        drt1 = dtPart2ToolMarks.Select("ToolId=" & drTools(ll)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId") & " And TermId=" & gcnstTerm2Id)
                        drt2 = dtPart2ToolMarks.Select("ToolId=" & drTools(ll)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(k)("SubjectId") & " And TermId=" & gcnstTerm3Id)

                        xRow = xRow + 1

                        ' Tool rows take a lighter lavender than subject rows when fill is on. The
                        ' banding pass further down repaints C to range1 on every data row anyway.
                        If chkShowFillColor.Checked = False Then
                            rgbColor = ""
                        Else
                            rgbColor = "231, 227, 241"
                        End If

                        ' The length limit for tool names is 25 characters rather than 27, because
                        ' the three leading spaces added below also take room in the merged cell.
                        If CStr(drTools(ll)("ToolName")).Length > 25 Then
                            shXl.Rows(xRow).RowHeight = "28.5"
                        Else
                            shXl.Rows(xRow).RowHeight = "14.25"
                        End If
                        setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 10, False, "   " & drTools(ll)("ToolName"), False, rgbColor)
                        shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True
                        If blnTerm1 Then
                            If drToolMarks.Length > 0 Then
                                ' A tool mark row whose ToolGrade is DBNull is written as an empty
                                ' cell, the same as having no row at all.
                                If IsDBNull(drToolMarks(0)("ToolGrade")) = True Then
                                    setCellValues(shXl, coScholasticGrade1 & xRow, coScholasticGrade11 & xRow, True, False, 10, True, "", False, rgbColor)
                                Else
                                    setCellValues(shXl, coScholasticGrade1 & xRow, coScholasticGrade11 & xRow, True, False, 10, True, drToolMarks(0)("ToolGrade"), False, rgbColor)
                                End If
                            Else
                                setCellValues(shXl, coScholasticGrade1 & xRow, coScholasticGrade11 & xRow, True, False, 10, True, "", False, rgbColor)
                            End If
                        End If
                        If blnTerm2 Then
                            If drt1.Length > 0 Then
                                If IsDBNull(drt1(0)("ToolGrade")) = True Then
                                    setCellValues(shXl, coScholasticGrade12 & xRow, coScholasticGrade21 & xRow, True, False, 10, True, "", False, rgbColor)
                                Else
                                    setCellValues(shXl, coScholasticGrade12 & xRow, coScholasticGrade21 & xRow, True, False, 10, True, drt1(0)("ToolGrade"), False, rgbColor)
                                End If
                            Else
                                setCellValues(shXl, coScholasticGrade12 & xRow, coScholasticGrade21 & xRow, True, False, 10, True, "", False, rgbColor)
                            End If
                        End If
                        If blnTerm3 Then
                            If drt2.Length > 0 Then
                                If IsDBNull(drt2(0)("ToolGrade")) = True Then
                                    setCellValues(shXl, coScholasticGrade22 & xRow, coScholasticGrade3 & xRow, True, False, 10, True, "", False, rgbColor)
                                Else
                                    setCellValues(shXl, coScholasticGrade22 & xRow, coScholasticGrade3 & xRow, True, False, 10, True, drt2(0)("ToolGrade"), False, rgbColor)
                                End If
                            Else
                                setCellValues(shXl, coScholasticGrade22 & xRow, coScholasticGrade3 & xRow, True, False, 10, True, "", False, rgbColor)
                            End If
                        End If
                    Next
                End If
                'tool end
            Next
            'part2 processing end
        End If
        ' xRowPart2 is the last Part 2 row. If there are no Part 2 subjects it equals the heading
        ' row.
        xRowPart2 = xRow
        blnSecondTime = False

        'part3 processing start

        xRow = rowCount

        ' Part 3 writes in J onward starting below the heading row, so its rows share sheet rows
        ' with Part 2 rather than following it.
        If dtPart3Subjects.Rows.Count > 0 Then
            For m As Integer = 0 To dtPart3Subjects.Rows.Count - 1

                If chkShowFillColor.Checked = False Then
                    rgbColor = ""
                Else
                    rgbColor = "255,255,255"
                End If
                If chkShowTools.Checked = True Then
                    If dtPart3Tools.Rows.Count > 0 Then
                        ' Unlike Part 2, Part 3 tools are matched on TrialId only, and the first
                        ' match decides whether tools are shown.
                        drTools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(m)("TrialId"))
                        If drTools.Length > 0 Then
                            If drTools(0)("ShowToolInReportCard") = "Y" Then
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

                ' Without tools, each discipline subject is a single row with its trial grade per
                ' term. With tools, each tool gets a row and an "Overall Discipline" row follows.
                If blnShowTool = False Then
                    drt1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(m)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                    drt2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(m)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                    drt3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(m)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                    xRow = xRow + 1
                    ' The subject label spans J to range2, which ends just before the first
                    ' discipline grade column.
                    setCellValues(shXl, "J" & xRow, range2 & xRow, True, False, 10, False, dtPart3Subjects.Rows(m)("SubjectName"), False, rgbColor)

                    If blnTerm1 Then
                        If drt1.Length > 0 Then
                            ' A DBNull grade or a missing marks row both give an empty cell.
                            If IsDBNull(drt1(0)("OverAllGrade")) = True Then
                                setCellValues(shXl, discGrade1 & xRow, discGrade11 & xRow, True, True, 10, False, "", False, rgbColor)
                            Else
                                setCellValues(shXl, discGrade1 & xRow, discGrade11 & xRow, True, True, 10, True, drt1(0)("OverAllGrade"), False, rgbColor)
                            End If
                        Else
                            setCellValues(shXl, discGrade1 & xRow, discGrade11 & xRow, True, True, 10, False, "", False, rgbColor)
                        End If
                    End If
                    If blnTerm2 Then
                        If drt2.Length > 0 Then
                            If IsDBNull(drt2(0)("OverAllGrade")) = True Then
                                setCellValues(shXl, discGrade2 & xRow, discGrade21 & xRow, True, True, 10, False, "", False, rgbColor)
                            Else
                                setCellValues(shXl, discGrade2 & xRow, discGrade21 & xRow, True, True, 10, True, drt2(0)("OverAllGrade"), False, rgbColor)
                            End If
                        Else
                            setCellValues(shXl, discGrade2 & xRow, discGrade21 & xRow, True, True, 10, False, "", False, rgbColor)
                        End If
                    End If
                    If blnTerm3 Then
                        If drt3.Length > 0 Then
                            If IsDBNull(drt3(0)("OverAllGrade")) = True Then
                                setCellValues(shXl, discGrade3 & xRow, discGrade31 & xRow, True, True, 10, False, "", False, rgbColor)
                            Else
                                setCellValues(shXl, discGrade3 & xRow, discGrade31 & xRow, True, True, 10, True, drt3(0)("OverAllGrade"), False, rgbColor)
                            End If
                        Else
                            setCellValues(shXl, discGrade3 & xRow, discGrade31 & xRow, True, True, 10, False, "", False, rgbColor)
                        End If
                    End If
                Else
                    ' The overall grades start empty. They are filled from the trial marks when no
                    ' tool marks exist for a term, and from tool mark rows otherwise.
                    Dim Trm1Grd, Trm2Grd, Trm3Grd As String
                    Trm1Grd = ""
                    Trm2Grd = ""
                    Trm3Grd = ""
                    ' These selects filter on TermId only, across all students and tools. A term
                    ' counts as having tool marks if any row in dtPart3ToolMarks carries it.
                    Dim hasTrm1Grd() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm1Id)
                    Dim hasTrm2Grd() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm2Id)
                    Dim hasTrm3Grd() As DataRow = dtPart3ToolMarks.Select("TermId=" & gcnstTerm3Id)

                    ' Fallback: when a term has no tool marks at all, the overall grade is the
                    ' subject's trial OverAllGrade for this student. A DBNull grade or no row
                    ' leaves it empty.
                    If hasTrm1Grd.Length = 0 Then
                        drt1 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(m)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        If drt1.Length > 0 AndAlso Not IsDBNull(drt1(0)("OverAllGrade")) Then Trm1Grd = drt1(0)("OverAllGrade")
                    End If
                    If hasTrm2Grd.Length = 0 Then
                        drt2 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(m)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        If drt2.Length > 0 AndAlso Not IsDBNull(drt2(0)("OverAllGrade")) Then Trm2Grd = drt2(0)("OverAllGrade")
                    End If
                    If hasTrm3Grd.Length = 0 Then
                        drt3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(m)("TrialId") & " And AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)
                        If drt3.Length > 0 AndAlso Not IsDBNull(drt3(0)("OverAllGrade")) Then Trm3Grd = drt3(0)("OverAllGrade")
                    End If

                    ' As in Part 2, drToolMarks, drt1 and drt2 hold Term 1, Term 2 and Term 3 tool
                    ' marks for this student.
                    For ll As Integer = 0 To drTools.Length - 1
                        drToolMarks = dtPart3ToolMarks.Select("ToolId=" & drTools(ll)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm1Id)
                        drt1 = dtPart3ToolMarks.Select("ToolId=" & drTools(ll)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm2Id)
                        drt2 = dtPart3ToolMarks.Select("ToolId=" & drTools(ll)("ToolId") & " AND AdmissionNo=" & admNo & " And TermId=" & gcnstTerm3Id)

                        xRow = xRow + 1
                        ' Only tool names longer than 36 characters change the row height, to 25.5
                        ' points. Otherwise the row keeps the height it already has on the sheet.
                        If Len(CStr(drTools(ll)("ToolName"))) > 36 Then shXl.Rows(xRow).RowHeight = 25.5
                        setCellValues(shXl, "J" & xRow, range2 & xRow, True, False, 10, False, "   " & drTools(ll)("ToolName"), False, rgbColor)

                        If blnTerm1 Then
                            If drToolMarks.Length > 0 Then
                                If IsDBNull(drToolMarks(0)("ToolGrade")) = True Then
                                    setCellValues(shXl, discGrade1 & xRow, discGrade11 & xRow, True, False, 10, True, "", False, rgbColor)
                                Else
                                    setCellValues(shXl, discGrade1 & xRow, discGrade11 & xRow, True, False, 10, True, drToolMarks(0)("ToolGrade"), False, rgbColor)
                                End If
                                ' When a tool has a mark row, the term's overall grade is taken
                                ' from that row's OverAllGrade. Each later tool with a mark
                                ' overwrites it, so the last such tool sets the value shown in the
                                ' overall row.
                                Trm1Grd = drToolMarks(0)("OverAllGrade")
                            Else
                                setCellValues(shXl, discGrade1 & xRow, discGrade11 & xRow, True, False, 10, True, "", False, rgbColor)
                            End If
                        End If
                        If blnTerm2 Then
                            If drt1.Length > 0 Then
                                If IsDBNull(drt1(0)("ToolGrade")) = True Then
                                    setCellValues(shXl, discGrade2 & xRow, discGrade21 & xRow, True, False, 10, True, "", False, rgbColor)
                                Else
                                    setCellValues(shXl, discGrade2 & xRow, discGrade21 & xRow, True, False, 10, True, drt1(0)("ToolGrade"), False, rgbColor)
                                End If
                                Trm2Grd = drt1(0)("OverAllGrade")
                            Else
                                setCellValues(shXl, discGrade2 & xRow, discGrade21 & xRow, True, False, 10, True, "", False, rgbColor)
                            End If
                        End If
                        If blnTerm3 Then
                            If drt2.Length > 0 Then
                                If IsDBNull(drt2(0)("ToolGrade")) = True Then
                                    setCellValues(shXl, discGrade3 & xRow, discGrade31 & xRow, True, False, 10, True, "", False, rgbColor)
                                Else
                                    setCellValues(shXl, discGrade3 & xRow, discGrade31 & xRow, True, False, 10, True, drt2(0)("ToolGrade"), False, rgbColor)
                                End If
                                Trm3Grd = drt2(0)("OverAllGrade")
                            Else
                                setCellValues(shXl, discGrade3 & xRow, discGrade31 & xRow, True, False, 10, True, "", False, rgbColor)
                            End If
                        End If
                    Next

                    ' The overall row sits under the last tool row and shows the per-term grades
                    ' collected above, or empty strings if none were found.
                    xRow = xRow + 1
                    setCellValues(shXl, "J" & xRow, range2 & xRow, True, True, 10, False, "Overall Discipline", False, rgbColor)
                    If blnTerm1 Then setCellValues(shXl, discGrade1 & xRow, discGrade11 & xRow, True, True, 10, True, Trm1Grd, False, rgbColor)
                    If blnTerm2 Then setCellValues(shXl, discGrade2 & xRow, discGrade21 & xRow, True, True, 10, True, Trm2Grd, False, rgbColor)
                    If blnTerm3 Then setCellValues(shXl, discGrade3 & xRow, discGrade31 & xRow, True, True, 10, True, Trm3Grd, False, rgbColor)
                End If
                'tool End

            Next
            xRowPart3 = xRow

        End If

        'part3 processing end
        If xRowPart3 > xRowPart2 Then
            ' The next blocks start below whichever table is longer. When Part 3 is empty,
            ' xRowPart3 is 0 and Part 2's end row is used.
            xRow = xRowPart3
        Else
            xRow = xRowPart2
        End If
        ' Banding by absolute row number, only when fill is on. Example: heading row 10 and last
        ' row 14 give white on rows 11 and 13 and lavender (231,227,241) on rows 12 and 14.
        For l As Integer = rowCount + 1 To xRow
            If l Mod 2 = 0 Then
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & l, range1 & l).Interior.Color = RGB(231, 227, 241)
                End If
            Else
                If chkShowFillColor.Checked = True Then
                    shXl.Range("C" & l, range1 & l).Interior.Color = RGB(255, 255, 255)
                End If
            End If
        Next
        ' showRemarks is converted with CBool before the test, so it must be convertible to
        ' Boolean. The block adds a 1-point spacer, a "Remarks" heading and one text row.
        If CBool(showRemarks) = True Then
            xRow = xRow + 1
            ' This spacer is 1 point high, thinner than the 2.25-point spacer before the grade
            ' tables.
            shXl.Rows(xRow).RowHeight = "1"
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, range1 & xRow, True, True, 11, False, "Remarks", False, rgbColor)

            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If

            ' txtRemarksHeight is read in centimetres. When it is empty or not a number, the
            ' remarks row is 2 cm, about 56.7 points.
            Dim remarksHeight As Double
            If Double.TryParse(txtRemarksHeight.Text, remarksHeight) Then
                shXl.Range("C" & xRow, range1 & xRow).RowHeight = appXL.CentimetersToPoints(remarksHeight)
            Else
                shXl.Range("C" & xRow, range1 & xRow).RowHeight = appXL.CentimetersToPoints(2)
            End If

            ' Only when Remarks is checked and a remark row exists for this student does text
            ' appear. Every other case writes an empty merged cell, so the bordered box is still
            ' drawn.
            If chkRemarks.Checked = True Then
                If dtRemarks.Rows.Count > 0 Then
                    ' The first remarks row matching the admission number is used.
                    Dim dr2() As DataRow = dtRemarks.Select("AdmissionNo=" & admNo)
                    If dr2.Length > 0 Then
                        setCellValues(shXl, "C" & xRow, range1 & xRow, True, False, 10, False, dr2(0)("TrialRemarks"), True, rgbColor)
                    Else
                        setCellValues(shXl, "C" & xRow, range1 & xRow, True, False, 10, False, "", True, rgbColor)
                    End If
                Else
                    setCellValues(shXl, "C" & xRow, range1 & xRow, True, False, 10, False, "", True, rgbColor)
                End If
            Else
                setCellValues(shXl, "C" & xRow, range1 & xRow, True, False, 10, False, "", True, rgbColor)
            End If

        End If
        ' The Result section has the same layout as Remarks: a thin spacer, an orange-marked
        ' heading and one text row across C to range1.
        If chkPromotionalRemarks.Checked = True Then
            ' Fetched before any rows move, then written as the whole content of the result row.
            Dim promotionalRemarks As String = getPromotionalRemarks(admNo)
            xRow = xRow + 1
            shXl.Rows(xRow).RowHeight = 2.25
            xRow = xRow + 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
            rgbColor = "177, 160, 199"
            setCellValues(shXl, "D" & xRow, range1 & xRow, True, True, 11, False, "Result", False, rgbColor)

            xRow = xRow + 1
            If chkShowFillColor.Checked = False Then
                rgbColor = ""
            Else
                rgbColor = "231,227,249"
            End If
            setCellValues(shXl, "C" & xRow, range1 & xRow, True, False, 10, False, promotionalRemarks, True, rgbColor)
        End If

        ' The grade-description section always follows: a 1-point spacer, a heading row, then a
        ' three-row description block.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = "1"
        xRow = xRow + 1
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        shXl.Cells(xRow, 8).Interior.Color = RGB(177, 160, 199)
        rgbColor = "177, 160, 199"


        If chkShowMarkOnly.Checked = True Then
            setCellValues(shXl, "D" & xRow, range1 & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor)
        Else
            setCellValues(shXl, "D" & xRow, "G" & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor)
            setCellValues(shXl, "I" & xRow, range1 & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor)
        End If

        xRow = xRow + 1
        If chkShowFillColor.Checked = False Then
            rgbColor = ""
        Else
            rgbColor = "231,227,249"
        End If
        ' xBorderRow keeps the first row of the three-row block, because xRow is moved past the
        ' block before the border lines are drawn.
        Dim xBorderRow As String
        xBorderRow = xRow
        'show border in co-scholastic;
        If chkShowMarkOnly.Checked = True Then
            ' "&" binds more loosely than "+", so xRow + 2 is worked out before the column letter
            ' is joined to it. For example, with xRow 30 the end cell is Q32.
            setCellValues(shXl, "C" & xRow, range1 & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
        Else
            setCellValues(shXl, "C" & xRow, "H" & xRow + 2, True, False, 10, False, gradeValue_Scholastic, True, rgbColor)
            shXl.Range("C" & xRow, "H" & xRow + 2).WrapText = True
            setCellValues(shXl, "I" & xRow, range1 & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
        End If

        ' xRow now points at the last row of the description block, which is the row this function
        ' returns.
        xRow = xRow + 2
        rgbColor = "166,166,166"
        ' Lines are drawn only in the split layout, from column 9 (I) to column 17 or 16, which is
        ' the same right edge as range1 (Q or P).
        If Not chkShowMarkOnly.Checked Then
            If newTabulation = True Then
                xlDrawLines(shXl, xBorderRow, xBorderRow + 2, 9, 17, 1, False, False, False, True, False, False, False, 2, rgbColor)
            Else
                xlDrawLines(shXl, xBorderRow, xBorderRow + 2, 9, 16, 1, False, False, False, True, False, False, False, 2, rgbColor)
            End If

        End If
        ' The caller resumes writing after this row.
        Return xRow
    End Function

End Class
