' Writes the Term 1 internal assessment block of one student's report card into an Excel
' worksheet. It starts one row below the caller's xRow and leaves xRow on the last row written. A
' first pass builds a two-row header: assessment names go on the top row, and below them sit one
' column per trial plus one convert column per assessment, with each column's kind recorded in
' dtDeclare. A second pass walks the Term 1 subjects and, for each subject, walks dtDeclare's
' columns in the same order, so values land under the matching headings. Header counters (mcnt,
' mct) and the body counter (c) must advance by identical rules, including the wider convert
' column after a single trial in old tabulation, or values drift away from their headings.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.Drawing
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' xRow is ByRef and on return points at the last subject row. admNo is concatenated unquoted
    ''' into DataTable.Select filters, so it must form a valid literal on its own.
    ''' </summary>
    Private Sub term1InternalDetails(ByVal shXL As Microsoft.Office.Interop.Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)
        ' c is the body's current column number; 5 is column E, the first column after the subject
        ' cells C:D.
        Dim c As Integer = 5
        Dim rowIns As Integer
        Dim rowStart As Integer, rowEnd As Integer
        Dim dtTrial As New DataTable, dtSort As DataTable, dtMaxMarkSort As DataTable, dtTermChange As DataTable
        Dim dtTrialSort As DataTable
        Dim rowMerge As Integer
        Dim maxMarkCount As Integer


        ''Term I

        Dim dtDeclare As New DataTable
        ' otmCount counts the columns added to dtDeclare so far, so it is also the index a newly
        ' added convert column receives when its assessment name is stored in row 0.
        Dim otmCount As Integer = 0
        Dim lastCol As String

        ' New tabulation ends at R, or at Q when a course 9/10 report shows a single term; old
        ' tabulation ends at P. These letters must match the column numbers 18, 17 and 16 passed
        ' to xlDrawLines at the end.
        If newTabulation Then
            If confirmCourse9Or10 And showSingleTermFor9And10 = True Then
                lastCol = "Q"

            Else
                lastCol = "R"
            End If
        Else
            lastCol = "P"

        End If
        ' When there are no Term 1 marks, xRow still moves on by one and nothing else is written.
        xRow = xRow + 1
        If dtTerm1.Rows.Count > 0 Then

            ' rowStart keeps the title row so the border drawn at the end covers the whole block.
            rowStart = xRow
            If chkShowFillColor.Checked = True Then rgbColor = "201,208,110" Else rgbColor = "255,255,255"

            setCellValues(shXL, "C" & xRow, lastCol & xRow, True, False, 11, False, "Term 1 - Internal Assessment Details", False, rgbColor, False)
            xRow = xRow + 1
            rowMerge = xRow
            ' Distinct assessment names, in first-seen order; each one becomes a header group.
            dtTrial = dtFinalSettingDetTerm1.DefaultView.ToTable(True, "AssessmentName")

            Dim drTermChange() As DataRow

            ' mcnt is the next free column on the assessment-name row and mct the next free column
            ' on the trial-caption row; both start at E (5).
            Dim mcnt As Integer = 5, mct As Integer = 5
            Dim cntAbs As Integer = 0

            If chkShowFillColor.Checked = True Then
                ' The header uses two rows: xRow for assessment names and xRow + 1 for trial
                ' captions. C:D of the lower row is filled too.
                shXL.Range("C" & xRow, "" & lastCol & "" & xRow).Interior.Color = RGB(231, 227, 249)
                shXL.Range("C" & xRow + 1, "D" & xRow + 1).Interior.Color = RGB(231, 227, 249)
            Else
                shXL.Range("C" & xRow, "" & lastCol & "" & xRow).Interior.Color = RGB(255, 255, 255)
                shXL.Range("C" & xRow + 1, "D" & xRow + 1).Interior.Color = RGB(255, 255, 255)
            End If
            ' dtDeclare has two rows. Row 0 holds "T" for a trial column, or the assessment name
            ' for a convert column. Row 1 holds 1 for a trial with one promotion max mark and 2
            ' for a trial with several.
            dtDeclare.Rows.Add()
            dtDeclare.Rows.Add()
            Dim cntDeclare As Integer = 0
            If chkShowFillColor.Checked = True Then rgbColor = "231,227,249" Else rgbColor = "255,255,255"

            setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "", False, rgbColor, False)
            shXL.Rows(xRow).RowHeight = 38

            setCellValues(shXL, "C" & xRow + 1, "D" & xRow + 1, True, True, 11, False, "Subject", False, rgbColor, False)

            ' rowMerge marks the top of the area recoloured after the body is written, starting at
            ' the trial-caption row.
            rowMerge = xRow + 1

            For tCnt = 0 To dtTrial.Rows.Count - 1
                ' strSQL is used to embed the assessment name as a literal in the filter
                ' expression.
                drTermChange = dtFinalSettingDetTerm1.Select("AssessmentName=" & strSQL(dtTrial.Rows(tCnt)("AssessmentName")))

                If chkShowFillColor.Checked = True Then rgbColor = "231,227,249" Else rgbColor = "255,255,255"
                maxMarkCount = 0
                If drTermChange.Length > 0 Then

                    dtTermChange = drTermChange.CopyToDataTable
                    dtTrialSort = dtTermChange.DefaultView.ToTable(True, "TrialName")

                    ' maxMarkCount here holds the number of distinct trials in this assessment,
                    ' not a mark.
                    If dtTrialSort.Rows.Count > 0 Then maxMarkCount = dtTrialSort.Rows.Count

                    ' With a single trial whose convert column is not at P (16), old tabulation
                    ' merges the convert column over two cells, so the group is one column wider. For
                    ' example, at E with one trial: trial E, convert F:G, next group at H. With
                    ' three trials: E..H, next at I.
                    If maxMarkCount = 1 Then


                        ' When mcnt + 1 is 16, the convert column falls on P and is never widened.
                        If mcnt + maxMarkCount <> 16 Then
                            If newTabulation Then
                                ' In new tabulation the group covers one cell per trial plus one
                                ' convert cell. For example, one trial at E spans E:F and the next
                                ' group starts at G.
                                setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mcnt) & xRow, "" & mdlExcel.getExcelColumnChar(mcnt + maxMarkCount) & xRow, True, False, 11, True, dtTrial.Rows(tCnt)("AssessmentName"), False, rgbColor, False)

                                mcnt = mcnt + maxMarkCount + 1

                            Else
                                setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mcnt) & xRow, "" & mdlExcel.getExcelColumnChar(mcnt + maxMarkCount + 1) & xRow, True, False, 11, True, dtTrial.Rows(tCnt)("AssessmentName"), False, rgbColor, False)

                                mcnt = mcnt + maxMarkCount + 2

                            End If
                        Else
                            setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mcnt) & xRow, "" & mdlExcel.getExcelColumnChar(mcnt + maxMarkCount) & xRow, True, False, 11, True, dtTrial.Rows(tCnt)("AssessmentName"), False, rgbColor, False)

                            mcnt = mcnt + maxMarkCount + 1
                        End If
                    Else
                        setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mcnt) & xRow, "" & mdlExcel.getExcelColumnChar(mcnt + maxMarkCount) & xRow, True, False, 11, True, dtTrial.Rows(tCnt)("AssessmentName"), False, rgbColor, False)

                        mcnt = mcnt + maxMarkCount + 1
                    End If

                    ' Distinct convert captions for the assessment; exactly one means it can title
                    ' the convert column.
                    dtSort = dtTermChange.DefaultView.ToTable(True, "Convertto_caption")
                    dtMaxMarkSort = New DataTable
                    ' Each trial adds a dtDeclare column named after the trial, in header order,
                    ' and the body later reads the columns in that same order. Because DataTable
                    ' column names must be unique, a trial name repeated in a later assessment
                    ' would make Columns.Add raise an exception.
                    For tr = 0 To dtTrialSort.Rows.Count - 1
                        cntAbs = cntAbs + 1
                        dtDeclare.Columns.Add(dtTrialSort.Rows(tr)("TrialName"))
                        ' Max marks are gathered from every subject's settings for this trial
                        ' name, counting only rows with ConsiderPromotion 'Y'.
                        Dim dr() As DataRow = dtFinalSettingDetTerm1.Select("TrialName=" & strSQL(dtTrialSort.Rows(tr)("TrialName")) & " And ConsiderPromotion='Y'")

                        If dr.Length > 0 Then
                            dtMaxMarkSort = dr.CopyToDataTable
                            dtMaxMarkSort = dtMaxMarkSort.DefaultView.ToTable(True, "MaxMark")

                        End If
                        ' With several distinct max marks, the caption is the bare trial name and
                        ' flag 2 makes the body show "mark/ max". With one max mark, the caption
                        ' carries it, for example "Test (20)", and the body shows the bare mark.
                        If dtMaxMarkSort.Rows.Count > 1 Then

                            setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, False, False, 10, True, dtTrialSort.Rows(tr)("TrialName"), True, rgbColor, False)


                            dtDeclare.Rows(1)("" & dtTrialSort.Rows(tr)("TrialName") & "") = 2

                        ElseIf dtMaxMarkSort.Rows.Count > 0 Then

                            setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, False, False, 10, True, dtTrialSort.Rows(tr)("TrialName") & " (" & dtMaxMarkSort.Rows(0)("MaxMark") & ")", True, rgbColor, False)

                            dtDeclare.Rows(1)("" & dtTrialSort.Rows(tr)("TrialName") & "") = 1

                        End If

                        dtDeclare.Rows(0)("" & dtTrialSort.Rows(tr)("TrialName") & "") = "T"

                        otmCount = otmCount + 1
                        mct = mct + 1
                        ' Resetting means a trial with no promotion rows sets neither a caption
                        ' nor row 1, instead of reusing the previous trial's max marks.
                        dtMaxMarkSort = New DataTable
                    Next

                    If dtSort.Rows.Count = 1 Then

                        ' The group index tCnt is appended so convert columns stay distinct across
                        ' assessments; a caption "Total" in group 0 becomes the column "Total0".
                        dtDeclare.Columns.Add(dtSort.Rows(0)("Convertto_caption") & "" & tCnt)
                        ' The body uses this assessment name to select convert values by
                        ' AssessmentName.
                        dtDeclare.Rows(0).Item(otmCount) = drTermChange(0)("AssessmentName")

                        otmCount = otmCount + 1
                        ' This applies the same width rule as the top row: after a single trial in
                        ' old tabulation, and away from P, the convert caption spans mct and mct +
                        ' 1.
                        If maxMarkCount = 1 Then


                            If mct <> 16 Then
                                If newTabulation Then

                                    setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, True, False, 9, True, dtSort.Rows(0)("Convertto_caption") & " (" & drTermChange(0)("Weightage") & ")", True, rgbColor, False)

                                Else
                                    setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct + 1) & xRow + 1, True, False, 9, True, dtSort.Rows(0)("Convertto_caption") & " (" & drTermChange(0)("Weightage") & ")", True, rgbColor, False)

                                End If
                            Else
                                setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, True, False, 9, True, dtSort.Rows(0)("Convertto_caption") & " (" & drTermChange(0)("Weightage") & ")", True, rgbColor, False)

                            End If
                        Else
                            setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, True, False, 9, True, dtSort.Rows(0)("Convertto_caption") & " (" & drTermChange(0)("Weightage") & ")", True, rgbColor, False)

                        End If
                    Else
                        ' Without a single shared caption, the column gets the generic "Convert
                        ' To" heading, still suffixed by the group index.
                        dtDeclare.Columns.Add("Convert To" & tCnt)
                        dtDeclare.Rows(0).Item(otmCount) = drTermChange(0)("AssessmentName")

                        otmCount = otmCount + 1
                        If maxMarkCount = 1 Then


                            If mct <> 16 Then
                                If newTabulation Then

                                    setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, True, False, 9, True, "Convert To (" & drTermChange(0)("Weightage") & ")", True, rgbColor, False)

                                Else
                                    setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct + 1) & xRow + 1, True, False, 9, True, "Convert To (" & drTermChange(0)("Weightage") & ")", True, rgbColor, False)

                                End If
                            Else
                                setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, True, False, 9, True, "Convert To (" & drTermChange(0)("Weightage") & ")", True, rgbColor, False)

                            End If
                        Else
                            setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, "" & mdlExcel.getExcelColumnChar(mct) & xRow + 1, True, False, 9, True, "Convert To (" & drTermChange(0)("Weightage") & ")", True, rgbColor, False)

                        End If

                    End If

                    ' mct moves past the convert column, by two where it was merged, so it stays
                    ' level with mcnt for the next group.
                    If maxMarkCount = 1 Then

                        If mct <> 16 Then
                            If newTabulation Then
                                mct = mct + 1
                            Else
                                mct = mct + 2
                            End If
                        Else
                            mct = mct + 1
                        End If
                    Else

                        mct = mct + 1
                    End If

                    maxMarkCount = 0

                End If
            Next
            mct.ToString()
            ' xRow now sits on the trial-caption row; each subject adds one row before it writes.
            xRow = xRow + 1


            Dim chkActAvail As Boolean = False, chkFlag As Boolean = False

            Dim dtTerm1Sub1 As New DataTable
            ' Term 1 subjects are taken by term id, and their order here sets the row order of the
            ' body.
            Dim drTerm1Sub1() As DataRow = dtAllSubjects.Select("TermId=" & gcnstTerm1Id & "")
            If drTerm1Sub1.Length > 0 Then
                dtTerm1Sub1 = drTerm1Sub1.CopyToDataTable
            End If

            For subIdCnt = 0 To dtTerm1Sub1.Rows.Count() - 1

                ' The student's option details can supply a different subject name for the same
                ' CourseSubjectId.
                Dim dr1() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtTerm1Sub1.Rows(subIdCnt)("CourseSubjectId") & " AND AdmissionNo=" & admNo & "")
                xRow = xRow + 1
                c = 5
                ' cntAbs counts trial columns since the last convert column. At a convert column
                ' it equals 1 only when that group had a single trial, which selects the widened
                ' cell.
                cntAbs = 0
                chkActAvail = False
                ' Columns are walked in dtDeclare order, which is the header's order, so c tracks
                ' the same positions mct took.
                For cd = 0 To dtDeclare.Columns.Count - 1

                    If chkShowFillColor.Checked = True Then rgbColor = "231,227,249" Else rgbColor = "255,255,255"
                    ' The first subject with ConsiderPromotion 'N' inserts a single "Add.Subject"
                    ' divider row. chkFlag then stays set for every later subject, so their values
                    ' are shown with "/ max" or "/ weightage" appended.
                    If dtTerm1Sub1.Rows(subIdCnt)("ConsiderPromotion") = "N" And chkFlag = False Then
                        chkFlag = True
                        shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                        rgbColor = "231,227,249"
                        setCellValues(shXL, "D" & xRow, "" & lastCol & "" & xRow, True, True, 10, False, "Add.Subject", False, rgbColor, False)
                        xRow = xRow + 1

                    End If
                    ' The subject name is rewritten for each column of the row with the same text.
                    If dr1.Length > 0 Then
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dr1(0)("SubjectName"), False, rgbColor, False)

                    Else
                        setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtTerm1Sub1.Rows(subIdCnt)("SubjectName"), False, rgbColor, False)

                    End If


                    ' "T" in row 0 separates trial columns from convert columns, whose row 0 holds
                    ' an assessment name.
                    If dtDeclare.Rows(0)(dtDeclare.Columns(cd).ColumnName) = "T" Then

                        Dim dr() As DataRow = dtTerm1.Select("AdmissionNo=" & admNo & " And TrialName=" & strSQL(dtDeclare.Columns(cd).ColumnName) & " And CourseSubjectId=" & dtTerm1Sub1.Rows(subIdCnt)("CourseSubjectId"))
                        ' Text format keeps marks and strings such as "15/ 20" exactly as written
                        ' instead of letting Excel convert them.
                        shXL.Range("E" & xRow, lastCol & xRow).Cells.NumberFormat = "@"

                        ' The cell stays blank unless this subject has settings for the trial.
                        If dtFinalSettingDetTerm1.Select("CourseSubjectId=" & dtTerm1Sub1.Rows(subIdCnt)("CourseSubjectId") & " And TrialName=" & strSQL(dtDeclare.Columns(cd).ColumnName)).Length > 0 Then

                            If dr.Length > 0 Then

                                Dim Mark As String

                                ' A null or empty mark gives a blank cell, and the absent value is
                                ' shown as is. A trial with one max mark shows the bare mark for a
                                ' regular subject; otherwise the cell shows mark and max, for
                                ' example 15 of 20 as "15/ 20".
                                If IsDBNull(dr(0)("Mark")) Then
                                    Mark = ""


                                ElseIf dr(0)("Mark") = "" Then
                                    Mark = ""
                                ElseIf dr(0)("Mark") = abValue Then
                                    Mark = dr(0)("Mark")

                                ElseIf chkFlag = False Then
                                    If dtDeclare.Rows(1)(dtDeclare.Columns(cd).ColumnName) = 1 Then
                                        Mark = dr(0)("Mark")
                                    Else
                                        Mark = dr(0)("Mark") & "/ " & dr(0)("MaxMark")
                                    End If
                                Else
                                    Mark = dr(0)("Mark") & "/ " & dr(0)("MaxMark")
                                End If
                                setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, False, False, 10, True, Mark, False, rgbColor, False)
                            Else
                                setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, False, False, 10, True, "", False, rgbColor, False)
                            End If
                        Else
                            setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, False, False, 10, True, "", False, rgbColor, False)

                        End If


                        ' A trial column always moves c by one; cntAbs records that one more trial
                        ' preceded the next convert column.
                        cntAbs = cntAbs + 1
                        chkActAvail = False

                    Else
                        Dim m As String = dtDeclare.Columns(cd).ColumnName
                        m.Remove(m.Length - 1)
                        ' Convert values are looked up by the assessment name stored in row 0 of
                        ' the convert column.
                        Dim dr() As DataRow = dtTerm1.Select("AdmissionNo" & "=" & admNo & " And CourseSubjectId" & "=" & dtTerm1Sub1.Rows(subIdCnt)("CourseSubjectId") & " And AssessmentName" & "=" & strSQL(dtDeclare.Rows(0)(dtDeclare.Columns(cd).ColumnName)))
                        shXL.Range("E" & xRow, lastCol & xRow).Cells.NumberFormat = "@"

                        If dr.Length > 0 Then
                            Dim cellval As String

                            ' Attendance "A" shows the absent value. Otherwise the cell shows
                            ' Convertto, with "/ weightage" appended for additional subjects, for
                            ' example "8/ 10".
                            If IsDBNull(dr(0)("Attendance")) = False Then

                                If dr(0)("Attendance") = "A" Then
                                    cellval = abValue
                                ElseIf IsDBNull(dr(0)("Convertto")) Then
                                    cellval = ""
                                ElseIf dr(0)("Convertto") = "" Then
                                    cellval = ""
                                ElseIf chkFlag = False Then
                                    cellval = dr(0)("Convertto")
                                Else
                                    cellval = dr(0)("Convertto") & "/ " & dr(0)("Weightage")
                                End If
                            Else
                                If IsDBNull(dr(0)("Convertto")) Then
                                    cellval = ""
                                ElseIf dr(0)("Convertto") = "" Then
                                    cellval = ""
                                ElseIf chkFlag = False Then
                                    cellval = dr(0)("Convertto")
                                Else
                                    cellval = dr(0)("Convertto") & "/ " & dr(0)("Weightage")
                                End If
                            End If

                            ' This mirrors the header: after a single trial in old tabulation, a
                            ' convert cell not at P spans c and c + 1.
                            If cntAbs = 1 Then
                                If c <> 16 Then


                                    If newTabulation Then
                                        setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, True, False, 10, True, cellval, False, rgbColor, False)
                                    Else
                                        setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c + 1) & xRow, True, False, 10, True, cellval, False, rgbColor, False)
                                    End If

                                Else
                                    setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, True, False, 10, True, cellval, False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, True, False, 10, True, cellval, False, rgbColor, False)
                            End If

                        Else
                            If cntAbs = 1 Then
                                If c <> 16 Then


                                    If newTabulation Then
                                        setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, True, False, 10, True, "", False, rgbColor, False)
                                    Else
                                        setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c + 1) & xRow, True, False, 10, True, "", False, rgbColor, False)
                                    End If

                                Else
                                    setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, True, False, 10, True, "", False, rgbColor, False)
                                End If
                            Else
                                setCellValues(shXL, "" & mdlExcel.getExcelColumnChar(c) & xRow, "" & mdlExcel.getExcelColumnChar(c) & xRow, True, False, 10, True, "", False, rgbColor, False)

                            End If
                        End If
                        ' chkActAvail tells the step below that a convert column was just written.
                        chkActAvail = True
                    End If
                    ' After a convert column, c advances two where the cell was merged and one
                    ' otherwise, and cntAbs resets for the next group. For example, in old
                    ' tabulation with one trial at E, the convert value fills F:G and the next
                    ' group starts at H.
                    If chkActAvail = True Then
                        If cntAbs = 1 Then
                            If c <> 16 Then

                                If newTabulation Then
                                    c = c + 1

                                Else
                                    c = c + 2
                                End If
                            Else
                                c = c + 1
                            End If

                        Else
                            c = c + 1
                        End If
                        cntAbs = 0
                    Else
                        c = c + 1
                    End If
                Next
            Next


            ' rowIns is the last subject row, the lower edge of the recoloured area.
            rowIns = xRow

            If chkShowFillColor.Checked = True Then
                ' This refills E through lastCol from the trial-caption row down to the last
                ' subject, overwriting the fills set cell by cell above.
                shXL.Range("E" & rowMerge, "" & lastCol & "" & rowIns).Interior.Color = RGB(224, 228, 170)
            Else
                shXL.Range("E" & rowMerge, "" & lastCol & "" & rowIns).Interior.Color = RGB(255, 255, 255)
            End If


            rowEnd = xRow

            ' Border colour for the whole block.
            rgbColor = "166,166,166"
            ' Borders run from column C (3) to 17, 18 or 16, matching the Q, R or P chosen for
            ' lastCol, over the rows rowStart to rowEnd.
            If newTabulation Then
                If confirmCourse9Or10 And showSingleTermFor9And10 = True Then
                    mdlExcel.xlDrawLines(shXL, rowStart, rowEnd, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)

                Else
                    mdlExcel.xlDrawLines(shXL, rowStart, rowEnd, 3, 18, 1, True, True, True, True, True, True, True, 2, rgbColor)

                End If
            Else
                mdlExcel.xlDrawLines(shXL, rowStart, rowEnd, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)

            End If

        End If
    End Sub
End Class
