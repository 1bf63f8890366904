' Writes the lower half of one student's report card onto an Excel worksheet. It picks a set of
' column letters from the display options, then fills Part 2 (co-scholastic grades) in the left
' columns and Part 3 (discipline) in the right columns, side by side from one shared header row.
' Below those it writes the grade descriptions, remarks, signatures, date, footer, side frame and
' a page break. Part 2 moves down with xRow and Part 3 with p2Str, and the two are joined at the
' lower of the two rows. All the cell writing goes through setCellValues, which takes its fill
' from the form-level rgbColor string, so each write depends on the colour assigned just before
' it.
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports RALLEREL.CurrentSession
Imports RALLEREL.FetchStudent
Imports RALLEREL.GlobalPrePrimary

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits Form

    ''' <summary>
    ''' xRow comes in as the last row the caller used, and the returned value is the row just past
    ''' the page break added at the end, where the next card can start. The teacher, parent and
    ''' principal positions are 1-based column numbers that getExcelColumnChar turns into letters.
    ''' admNo is placed unquoted in DataTable.Select filters, so it must read as a literal that the
    ''' AdmissionNo column accepts.
    ''' </summary>
    Private Function exportPart2And3EndSection(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal xlEndColum As String, ByVal xlEndBorderCol As String, ByVal admNo As String, ByVal studName As String, ByVal xlTearcherStartCol As Integer, ByVal xlTearcherEndCol As Integer, ByVal xlParentStartCol As Integer, ByVal xlParentEndCol As Integer, ByVal xlPrincipalStartCol As Integer, ByVal xlPrincipalEndCol As Integer)

        ' stNum is passed later as both column arguments to xlDrawLines, and it keeps 10 if no
        ' branch below assigns it.
        Dim stNum As Integer = 10
        ' stGradeNameCol ends the Part 2 name range, which starts at C. stGradeValueCol holds the
        ' Part 2 grade. stGradeDetailCol starts the Part 3 name range and
        ' stGradeValue_CoScholasticCol ends it. stGradeDetail_CoScholasticCol holds the Part 3
        ' grade and is also the right edge of every full-width band.
        Dim stGradeNameCol As String
        Dim stGradeValueCol As String
        Dim stGradeDetailCol As String
        Dim stGradeValue_CoScholasticCol As String
        Dim stGradeDetail_CoScholasticCol As String
        If newTabulation = True Then
            If chkShowOnlyGrade.Checked = True Then
                If rdbPPTandMAorPForSE.Checked = True Then
                    stGradeNameCol = "G"
                    stGradeValueCol = "H"
                    stGradeDetailCol = "I"
                    stGradeValue_CoScholasticCol = "K"
                    stGradeDetail_CoScholasticCol = "L"
                    stNum = 9
                Else
                    stGradeNameCol = "G"
                    stGradeValueCol = "H"
                    stGradeDetailCol = "I"
                    stGradeValue_CoScholasticCol = "J"
                    stGradeDetail_CoScholasticCol = "K"
                    stNum = 9
                End If
            ElseIf chkShowMarkOnly.Checked = True Then
                stGradeNameCol = "G"
                stGradeValueCol = "H"
                stGradeDetailCol = "I"
                stGradeValue_CoScholasticCol = "K"
                stGradeDetail_CoScholasticCol = "L"
                stNum = 9
            Else
                If rdbPPTandMAorPForSE.Checked = True Then
                    stGradeNameCol = "I"
                    stGradeValueCol = "J"
                    stGradeDetailCol = "K"
                    stGradeValue_CoScholasticCol = "O"
                    stGradeDetail_CoScholasticCol = "P"
                    stNum = 10
                Else
                    stGradeNameCol = "H"
                    stGradeValueCol = "I"
                    stGradeDetailCol = "J"
                    stGradeValue_CoScholasticCol = "L"
                    stGradeDetail_CoScholasticCol = "M"
                    stNum = 9
                End If
            End If
        Else
            ' Or evaluates both sides, and this branch wins whenever rdbPtOrNbOrSe is ticked or
            ' chkSeperatePass is clear, even if one of the two radio buttons tested below is also
            ' ticked.
            If rdbPtOrNbOrSe.Checked = True Or chkSeperatePass.Checked = False Then
                If chkShowOnlyGrade.Checked = True Then
                    stGradeNameCol = "G"
                    stGradeValueCol = "H"
                    stGradeDetailCol = "I"
                    ' Here the Part 3 name range starts and ends at I, so each Part 3 name sits in
                    ' a single cell.
                    stGradeValue_CoScholasticCol = "I"
                    stGradeDetail_CoScholasticCol = "J"
                Else
                    If chkShowMarkOnly.Checked = True Then
                        stGradeNameCol = "G"
                        stGradeValueCol = "H"
                        stGradeDetailCol = "I"
                        stGradeValue_CoScholasticCol = "J"
                        stGradeDetail_CoScholasticCol = "K"
                    Else
                        stGradeNameCol = "G"
                        stGradeValueCol = "H"
                        stGradeDetailCol = "I"
                        stGradeValue_CoScholasticCol = "K"
                        stGradeDetail_CoScholasticCol = "L"
                    End If
                End If
                ' stNum is set once here for all three display sub-cases of this branch.
                stNum = 9
            ElseIf rdbPtAndNbAndSe.Checked = True Then
                If chkShowOnlyGrade.Checked = False Then
                    stGradeNameCol = "H"
                    stGradeValueCol = "I"
                    stGradeDetailCol = "J"
                    stGradeValue_CoScholasticCol = "O"
                    stGradeDetail_CoScholasticCol = "P"
                    stNum = 10
                Else
                    stGradeNameCol = "G"
                    stGradeValueCol = "H"
                    stGradeDetailCol = "I"
                    stGradeValue_CoScholasticCol = "I"
                    stGradeDetail_CoScholasticCol = "J"
                    stNum = 9
                End If

            ElseIf rdbPtAndNbOrSe.Checked = True Then
                If chkShowOnlyGrade.Checked = False Then
                    stGradeNameCol = "H"
                    stGradeValueCol = "I"
                    stGradeDetailCol = "J"
                    stGradeValue_CoScholasticCol = "O"
                    stGradeDetail_CoScholasticCol = "P"
                    stNum = 10
                Else
                    stGradeNameCol = "G"
                    stGradeValueCol = "H"
                    stGradeDetailCol = "I"
                    stGradeValue_CoScholasticCol = "J"
                    stGradeDetail_CoScholasticCol = "K"
                    stNum = 9
                End If
            End If
        End If

        ' A 6-point spacer row separates this section from what the caller wrote above.
        xRow = xRow + 1
        shXl.Rows(xRow).RowHeight = "6"

        xRow = xRow + 1

        ' Each section header gets an orange marker cell in column C, with its title in D onward.
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        ' setCellValues reads this "r,g,b" string, so it must be reassigned before any write that
        ' needs a different fill.
        rgbColor = "177,160,199"

        setCellValues(shXl, "D" & xRow, stGradeValueCol & xRow, True, True, 11, False, "Part 2- Co-Scholastic Area", False, rgbColor)


        ' Records the first body row so the striping loop further down covers both parts.
        Dim xRowStartForHeight As Integer = xRow + 1
        Dim xRowEndForHeight As Integer
        ' p2Str starts on the shared header row, so Part 3 rows line up beside the Part 2 rows
        ' instead of below them.
        Dim p2Str As Integer = xRow
        If dtPart2Subjects.Rows.Count > 0 Then
            For i2 As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                rgbColor = "255,255,255"
                Dim dr2Tools() As DataRow
                If dtPart2Tools.Rows.Count > 0 Then
                    ' Only the first matching tool row's ShowToolInReportCard decides whether this
                    ' subject's tools are listed, and only an exact "Y" turns the listing on.
                    dr2Tools = dtPart2Tools.Select("TrialId=" & dtPart2Subjects.Rows(i2)("TrialId") & "AND SubjectId=" & dtPart2Subjects.Rows(i2)("SubjectId"))
                    If dr2Tools.Length > 0 Then
                        If dr2Tools(0)("ShowToolInReportCard") = "Y" Then
                            csPart2InTool = True
                        Else
                            csPart2InTool = False
                        End If
                    Else
                        csPart2InTool = False
                    End If
                Else
                    csPart2InTool = False
                End If

                ' This is the student's overall grade for the subject, and only the first matching
                ' row is used.
                Dim dr2() As DataRow = dtPart2TrialMarks.Select("TrialId=" & dtPart2Subjects.Rows(i2)("TrialId") & " And AdmissionNo=" & admNo)
                xRow = xRow + 1
                Dim strLength As Integer = dtPart2Subjects.Rows(i2)("SubjectName").ToString.Length
                rgbColor = "255, 255, 255"
                ' Names longer than 30 characters get 28.5 points of row height instead of 14.25,
                ' so the wrapped text fits. A 31-character name gets the taller row.
                If strLength > 30 Then
                    shXl.Rows(xRow).RowHeight = "28.5"
                Else
                    shXl.Rows(xRow).RowHeight = "14.25"
                End If

                setCellValues(shXl, "C" & xRow, stGradeNameCol & xRow, True, False, 11, False, dtPart2Subjects.Rows(i2)("SubjectName"), False, rgbColor)
                shXl.Range("C" & xRow, stGradeNameCol & xRow).Cells.WrapText = True

                ' With no mark row, the grade cell is still written with an empty value, so the
                ' row keeps its grade cell.
                If dr2.Length > 0 Then
                    setCellValues(shXl, stGradeValueCol & xRow, stGradeValueCol & xRow, True, True, 11, True, dr2(0)("OverAllGrade"), False, rgbColor)
                Else
                    setCellValues(shXl, stGradeValueCol & xRow, stGradeValueCol & xRow, True, False, 10, False, "", False, rgbColor)
                End If
                ' When csPart2InTool is True, dr2Tools was filled in this same pass. Each tool
                ' then gets its own tinted row under the subject.
                If csPart2InTool Then

                    For i2S As Integer = 0 To dr2Tools.Length - 1
                        ' A tool mark must match the tool, the student and the subject, so the
                        ' same tool used under two subjects does not share a mark.
                        Dim dr2ToolMarks() As DataRow = dtPart2ToolMarks.Select("ToolId=" & dr2Tools(i2S)("ToolId") & " AND AdmissionNo=" & admNo & "AND SubjectId=" & dtPart2Subjects.Rows(i2)("SubjectId"))
                        xRow = xRow + 1
                        rgbColor = "231, 227, 241"
                        Dim strLength1 As Integer = dr2Tools(i2S)("ToolName").ToString.Length
                        If strLength1 > 30 Then
                            shXl.Rows(xRow).RowHeight = "28.5"
                        Else
                            shXl.Rows(xRow).RowHeight = "14.25"
                        End If
                        setCellValues(shXl, "C" & xRow, stGradeNameCol & xRow, True, False, 10, False, dr2Tools(i2S)("ToolName"), False, rgbColor)
                        shXl.Range("C" & xRow, "F" & xRow).Cells.WrapText = True
                        If dr2ToolMarks.Length > 0 Then
                            ' A DBNull tool grade is written as an empty string.
                            If IsDBNull(dr2ToolMarks(0)("ToolGrade")) Then
                                setCellValues(shXl, stGradeValueCol & xRow, stGradeValueCol & xRow, True, False, 10, True, "", False, rgbColor)
                            Else
                                setCellValues(shXl, stGradeValueCol & xRow, stGradeValueCol & xRow, True, False, 10, True, dr2ToolMarks(0)("ToolGrade"), False, rgbColor)
                            End If
                        Else
                            setCellValues(shXl, stGradeValueCol & xRow, stGradeValueCol & xRow, True, False, 10, True, "", False, rgbColor)
                        End If
                    Next
                End If

            Next
            ' Progress moves to 70% only when Part 2 had subjects.
            pgbTermRC.Value = 70
            lblProgressPercentage.Text = "70 % of " & studName
        End If
        Dim dr3() As DataRow
        rgbColor = "177,160,199"
        ' The Part 3 title goes on the Part 2 header row, in the right-hand columns. This works
        ' because p2Str has not moved yet.
        setCellValues(shXl, stGradeDetailCol & p2Str, stGradeDetail_CoScholasticCol & p2Str, True, True, 11, False, "Part 3- Discipline", False, rgbColor)
        If dtPart3Subjects.Rows.Count > 0 Then
            For i3 As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                rgbColor = "255,255,255"
                Dim dr3Tools() As DataRow
                If dtPart3Tools.Rows.Count > 0 Then
                    ' Part 3 tools are matched by TrialId alone, with no subject filter, unlike
                    ' Part 2.
                    dr3Tools = dtPart3Tools.Select("TrialId=" & dtPart3Subjects.Rows(i3)("TrialId"))
                    If dr3Tools.Length > 0 Then
                        If dr3Tools(0)("ShowToolInReportCard") = "Y" Then
                            csPart3InTool = True
                        Else
                            csPart3InTool = False
                        End If
                    Else
                        csPart3InTool = False
                    End If
                Else
                    csPart3InTool = False
                End If
                ' Without tools, each Part 3 subject takes one row: the name from stGradeDetailCol
                ' to stGradeValue_CoScholasticCol, and the grade in the last column.
                If csPart3InTool = False Then

                    dr3 = dtPart3TrialMarks.Select("TrialId=" & dtPart3Subjects.Rows(i3)("TrialId") & " And AdmissionNo=" & admNo)
                    p2Str = p2Str + 1

                    setCellValues(shXl, stGradeDetailCol & p2Str, stGradeValue_CoScholasticCol & p2Str, True, False, 11, False, dtPart3Subjects.Rows(i3)("SubjectName"), False, rgbColor)
                    If dr3.Length > 0 Then
                        If IsDBNull(dr3(0)("OverAllGrade")) Then
                            setCellValues(shXl, stGradeDetail_CoScholasticCol & p2Str, stGradeDetail_CoScholasticCol & p2Str, True, True, 11, False, "", False, rgbColor)
                        Else
                            setCellValues(shXl, stGradeDetail_CoScholasticCol & p2Str, stGradeDetail_CoScholasticCol & p2Str, True, True, 11, False, dr3(0)("OverAllGrade"), False, rgbColor)
                        End If

                    Else
                        setCellValues(shXl, stGradeDetail_CoScholasticCol & p2Str, stGradeDetail_CoScholasticCol & p2Str, True, False, 10, False, "", False, rgbColor)
                    End If
                Else
                    ' With tools, each tool gets a row, followed by a closing "Over All
                    ' Discipline" row. That overall value comes from the last tool alone. If tool
                    ' A's mark row carries "B" but the last tool has no mark row, the overall cell
                    ' is empty.
                    Dim OverallDiscipline As String = ""

                    For i3S As Integer = 0 To dr3Tools.Length - 1
                        Dim dr3ToolMarks() As DataRow
                        dr3ToolMarks = dtPart3ToolMarks.Select("ToolId=" & dr3Tools(i3S)("ToolId") & " AND AdmissionNo=" & admNo)
                        p2Str = p2Str + 1
                        setCellValues(shXl, stGradeDetailCol & p2Str, stGradeValue_CoScholasticCol & p2Str, True, False, 10, False, dr3Tools(i3S)("ToolName"), False, rgbColor)

                        If dr3ToolMarks.Length > 0 Then
                            If IsDBNull(dr3ToolMarks(0)("ToolGrade")) Then
                                setCellValues(shXl, stGradeDetail_CoScholasticCol & p2Str, stGradeDetail_CoScholasticCol & p2Str, True, False, 10, True, "", False, rgbColor)
                            Else
                                setCellValues(shXl, stGradeDetail_CoScholasticCol & p2Str, stGradeDetail_CoScholasticCol & p2Str, True, False, 10, True, dr3ToolMarks(0)("ToolGrade"), False, rgbColor)
                            End If
                            OverallDiscipline = dr3ToolMarks(0)("OverAllGrade")
                        Else
                            OverallDiscipline = ""
                        End If
                    Next
                    ' The overall row takes one more p2Str row after the tools.
                    p2Str = p2Str + 1
                    setCellValues(shXl, stGradeDetailCol & p2Str, stGradeValue_CoScholasticCol & p2Str, True, True, 10, False, "Over All Discipline", False, rgbColor)
                    setCellValues(shXl, stGradeDetail_CoScholasticCol & p2Str, stGradeDetail_CoScholasticCol & p2Str, True, True, 10, True, OverallDiscipline, False, rgbColor)
                End If

            Next
        End If
        ' Progress reaches 80% after both parts, whatever their sizes.
        pgbTermRC.Value = 80
        lblProgressPercentage.Text = "80 % of " & studName
        Dim xRowStUptoHeight As Integer
        ' The two columns can end at different rows, so writing continues below the longer one. If
        ' Part 2 ends at row 30 and Part 3 at row 34, xRow becomes 34.
        If xRow < p2Str Then
            xRow = p2Str
        Else
            xRow = xRow
        End If
        xRowEndForHeight = xRow

        ' Rows are striped by parity from C to the right edge: even rows lilac, odd rows white.
        ' This overwrites the fills written per cell above, including the tool-row tint.
        For iiF As Integer = xRowStartForHeight To xRowEndForHeight
            If iiF Mod 2 = 0 Then
                shXl.Range("C" & iiF, stGradeDetail_CoScholasticCol & iiF).Interior.Color = RGB(231, 227, 241)
            Else
                shXl.Range("C" & iiF, stGradeDetail_CoScholasticCol & iiF).Interior.Color = RGB(255, 255, 255)
            End If
        Next

        xRow = xRow + 1
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        rgbColor = "177,160,199"

        ' In mark-only mode the co-scholastic description spans the full width. Otherwise the
        ' scholastic grade scale sits on the left and the co-scholastic text on the right.
        If chkShowMarkOnly.Checked = True Then
            setCellValues(shXl, "D" & xRow, stGradeDetail_CoScholasticCol & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor)
            xRow = xRow + 1
            rgbColor = "231,227,249"

            xRowStUptoHeight = xRow

            ' The description is a three-row block from xRow to xRow+2, which is why xRow then
            ' moves on by 3.
            setCellValues(shXl, "C" & xRow, stGradeDetail_CoScholasticCol & xRow + 2, True, False, 10, False, gradeValue_Co_Scholastic, True, rgbColor)
            shXl.Range("C" & xRow, stGradeDetail_CoScholasticCol & xRow + 2).WrapText = True
            xRow = xRow + 3
            rgbColor = "166,166,166"
        Else

            setCellValues(shXl, "D" & xRow, stGradeValueCol & xRow, True, True, 11, False, "Scholastic Grade Description", False, rgbColor)
            setCellValues(shXl, stGradeDetailCol & xRow, stGradeDetail_CoScholasticCol & xRow, True, True, 11, False, "Co-Scholastic Grade Description", False, rgbColor)
            xRow = xRow + 1
            rgbColor = "231,227,249"
            Dim gradeText As String = ""
            If dtGradeDetails.Rows.Count > 0 Then
                For i4 As Integer = 0 To dtGradeDetails.Rows.Count - 1
                    ' Two grade rows A (91–100) and B (81–90) give "A : 91-100, B : 81-90". No
                    ' separator follows the last entry, and an empty table leaves the text empty.
                    gradeText += dtGradeDetails.Rows(i4)("GradeName") & " : " & dtGradeDetails.Rows(i4)("MinPercentage") & "-" & dtGradeDetails.Rows(i4)("MaxPercentage")
                    If i4 <> dtGradeDetails.Rows.Count - 1 Then
                        gradeText += ", "
                    End If

                Next
            End If
            xRowStUptoHeight = xRow
            setCellValues(shXl, "C" & xRow, stGradeValueCol & xRow + 2, True, False, 10, True, gradeText, True, rgbColor)
            shXl.Range("C" & xRow, stGradeValueCol & xRow + 2).WrapText = True
            setCellValues(shXl, stGradeDetailCol & xRow, stGradeDetail_CoScholasticCol & xRow + 2, True, False, 10, True, gradeValue_Co_Scholastic, True, rgbColor)
            shXl.Range(stGradeDetailCol & xRow, stGradeDetail_CoScholasticCol & xRow + 2).WrapText = True
            xRow = xRow + 3
            rgbColor = "166,166,166"

            ' Lines are drawn only in the two-box layout, over the three description rows, with
            ' stNum as both column arguments.
            xlDrawLines(shXl, xRowStUptoHeight, xRowStUptoHeight + 2, stNum, stNum,
        1, False, False, False, True, False, False, False, 2, rgbColor)
        End If


        pgbTermRC.Value = 83
        lblProgressPercentage.Text = "83 % of " & studName

        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        rgbColor = "177,160,199"
        setCellValues(shXl, "D" & xRow, stGradeDetail_CoScholasticCol & xRow, True, True, 11, False, "Remarks", False, rgbColor)
        xRow = xRow + 1
        ' An empty or non-numeric box means 2 cm.
        Dim remarksHeight As Double
        ' OrElse skips TryParse for an empty box. A parsed value is converted by Excel from
        ' centimetres to points, so 3 gives about 85 points.
        If txtRemarksHeight.Text = "" OrElse Not Double.TryParse(txtRemarksHeight.Text, remarksHeight) Then
            shXl.Range("C" & xRow, stGradeDetail_CoScholasticCol & xRow).RowHeight = appXL.CentimetersToPoints(2)
        Else
            shXl.Range("C" & xRow, stGradeDetail_CoScholasticCol & xRow).RowHeight = appXL.CentimetersToPoints(remarksHeight)
        End If
        rgbColor = "231,227,249"
        If chkRemarks.Checked Then
            Dim drRemarks() As DataRow
            ' Only the first remarks row for the student is used. Without one, or with chkRemarks
            ' clear, an empty box is still written at the same height.
            drRemarks = dtRemarks.Select("AdmissionNo=" & admNo)
            If drRemarks.Length > 0 Then
                setCellValues(shXl, "C" & xRow, stGradeDetail_CoScholasticCol & xRow, True, False, 10, False, drRemarks(0)("TrialRemarks"), True, rgbColor)
            Else
                setCellValues(shXl, "C" & xRow, stGradeDetail_CoScholasticCol & xRow, True, False, 10, False, "", True, rgbColor)
            End If
        Else
            setCellValues(shXl, "C" & xRow, stGradeDetail_CoScholasticCol & xRow, True, False, 10, False, "", True, rgbColor)
        End If

        xRow = xRow + 1
        ' A 3.75-point spacer row comes before the signature header.
        shXl.Rows(xRow).RowHeight = "3.75"
        xRow = xRow + 1
        shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
        rgbColor = "177,160,199"
        setCellValues(shXl, "D" & xRow, stGradeDetail_CoScholasticCol & xRow, True, True, 11, False, "Signature of", False, rgbColor)
        ' Both branches put the caption row four rows below "Signature of", so the layout is the
        ' same with or without images. Pictures are anchored two rows down, 100 by 30 points, and
        ' imgNo counts each one added.
        If chkPrinciSignature.Checked = True Or chkClassTeacherSignature.Checked = True Then
            xRow = xRow + 2
            If chkPrinciSignature.Checked = True Then
                ' With LinkToFile false and SaveWithDocument true, the image is embedded in the
                ' workbook, so the file must exist at signaturePath when this runs.
                shXl.Shapes.AddPicture(signaturePath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue,
                                                     shXl.Cells(xRow, xlPrincipalStartCol).Left, shXl.Cells(xRow, xlPrincipalStartCol).Top, 100, 30)
                imgNo += 1
            End If
            If chkClassTeacherSignature.Checked = True Then
                shXl.Shapes.AddPicture(classTeacherSignaturePath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue,
                                                shXl.Cells(xRow, 4).Left, shXl.Cells(xRow, 4).Top, 100, 30)
                imgNo += 1
            End If
            xRow = xRow + 2
        Else
            xRow = xRow + 4
        End If
        rgbColor = "255,255,255"
        ' The three captions sit on one row, each spread across the column range passed in by the
        ' caller.
        setCellValues(shXl, getExcelColumnChar(xlTearcherStartCol) & xRow, getExcelColumnChar(xlTearcherEndCol) & xRow, True, True, 10, True, "Class Teacher", False, rgbColor)

        setCellValues(shXl, getExcelColumnChar(xlParentStartCol) & xRow, getExcelColumnChar(xlParentEndCol) & xRow, True, True, 10, True, "Parent", False, rgbColor)
        ' Alignment is set on the start cell of the parent range only.
        shXl.Range(getExcelColumnChar(xlParentStartCol) & xRow, getExcelColumnChar(xlParentStartCol) & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        setCellValues(shXl, getExcelColumnChar(xlPrincipalStartCol) & xRow, getExcelColumnChar(xlPrincipalEndCol) & xRow, True, True, 10, True, headoftheInstitution, False, rgbColor)
        ' The principal caption is left-aligned except in mark-only mode.
        If chkShowMarkOnly.Checked = False Then
            shXl.Range(getExcelColumnChar(xlPrincipalStartCol) & xRow, getExcelColumnChar(xlPrincipalStartCol) & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        End If
        pgbTermRC.Value = 85
        lblProgressPercentage.Text = "85 % of " & studName
        xRow = xRow + 2
        shXl.Range("C" & xRow, stGradeDetail_CoScholasticCol & xRow).Interior.Color = RGB(231, 227, 249)
        ' showdate is compared with the string "True", so any other text, including "true", hides
        ' the date.
        If showdate = "True" Then
            shXl.Cells(xRow, 4).Value = "Date :"
            With shXl.Range("E" & xRow, "G" & xRow)
                .Merge()
                ' The date is the export machine's current date, in its short date format.
                .Value = Date.Now.ToShortDateString
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With
        End If
        xRow = xRow + 2
        ' A merged dark band closes the card body.
        shXl.Range("C" & xRow, stGradeDetail_CoScholasticCol & xRow).Merge()

        shXl.Range("C" & xRow, stGradeDetail_CoScholasticCol & xRow).Interior.Color = RGB(100, 76, 128)
        xRow = xRow + 1
        rgbColor = "255, 255, 255"
        ' The footer text is size 8 and right-aligned across C to xlEndBorderCol.
        setCellValues(shXl, "C" & xRow, stGradeDetail_CoScholasticCol & xRow, True, False, 8, False, "Brightpath Academic Software", False, rgbColor)
        shXl.Range("C" & xRow, xlEndBorderCol & xRow).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        xRow = xRow + 1
        ' Columns A and xlEndBorderCol are filled from the form-level row xRowBorderValue down to
        ' this row, plus this whole row, which makes a coloured frame around the card.
        shXl.Range("A" & xRowBorderValue, "A" & xRow).Interior.Color = RGB(204, 192, 218)
        shXl.Range(xlEndBorderCol & xRowBorderValue, xlEndBorderCol & xRow).Interior.Color = RGB(204, 192, 218)
        shXl.Range("A" & xRow, xlEndBorderCol & xRow).Interior.Color = RGB(204, 192, 218)

        ' The page break goes above the row after the frame, so the next card starts on a new
        ' printed page. That row is the one returned.
        shXl.HPageBreaks.Add(shXl.Range("A" & xRow + 1))
        xRow = xRow + 1
        ' Progress ends at 90% here.
        pgbTermRC.Value = 90
        lblProgressPercentage.Text = "90 % of " & studName
        Return xRow
    End Function

End Class
