' Writes one student's Term 2 internal-assessment block onto an Excel worksheet: a title row, a
' two-row header, then one row per Term 2 subject. The header pass walks the distinct assessments
' in dtFinalSettingDetTerm2 and records each sheet column it lays out in the local table dtExcel.
' The body pass replays dtExcel column by column, so data cells line up with the header only if
' both passes advance their column counters the same way. Marks come from dtTerm2, and the
' caller's row counter is advanced by reference so later sections continue below this block.
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlExcel
Imports LicenseSecure.NET
Imports eSSOnline.clsIEncryptionDecryption
Imports RALLEREL.mdlStart
Imports System.Windows.Forms


Partial Public Class frmFinalReportCard

    ''' <summary>
    ''' On return xRow sits on the last subject row written. If dtTerm2 has no rows, it still
    ''' returns xRow one higher than it was given.
    ''' </summary>
    Private Sub term2InternalDetails(ByVal shXL As Microsoft.Office.Interop.Excel.Worksheet, ByRef xRow As Integer, ByVal admNo As String)

        ' dtExcel holds no marks. Each column stands for one sheet column, in layout order. Row 0
        ' holds "T" for a trial column, or the assessment name for that assessment's converted
        ' column. Row 1 holds 1 or 2 for trial columns, depending on whether a single maximum mark
        ' could be shown in the header.
        Dim dtAssessmentData, dtTrialData, dtConvertData As DataTable, dtExcel As New DataTable, dtTempData As DataTable, filterData() As DataRow
        Dim xRow1 As Integer
        Dim ccount As Integer = 0
        Dim LastCellColChar As String
        Dim colFillArea As Integer
        ' The last column letter sets the width of the block: P (16) for the old layout, and Q
        ' (17) or R (18) for the new one. It must agree with the column numbers passed to
        ' xlDrawLines at the end.
        If newTabulation Then
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                LastCellColChar = "Q"
            Else
                LastCellColChar = "R"
            End If
        Else
            LastCellColChar = "P"
        End If

        xRow += 1
        If Not dtTerm2.Rows.Count > 0 Then
            Exit Sub
        End If
        xRow1 = xRow

        If chkShowFillColor.Checked Then
            rgbColor = "253,203,61"
        Else
            rgbColor = "255,255,255"
        End If
        setCellValues(shXL, "C" & xRow, LastCellColChar & xRow, True, False, 11, False, "Term 2 - Internal Assessment Details", False, rgbColor, False)
        xRow += 1
        ' colFillArea marks the assessment-name row, where the final background fill of columns E
        ' onward starts.
        colFillArea = xRow

        ' Distinct assessment names, in first-seen order, decide the left-to-right order of the
        ' header groups.
        dtTempData = dtFinalSettingDetTerm2.DefaultView.ToTable(True, "AssessmentName")

        Dim filterData1() As DataRow
        Dim xcol As Integer = 5
        Dim xColTrial As Integer = 5
        Dim xTrial As Integer = 0
        If chkShowFillColor.Checked Then
            shXL.Range("C" & xRow & ":" & LastCellColChar & xRow).Interior.Color = RGB(231, 227, 249)
            shXL.Range("C" & (xRow + 1) & ":D" & (xRow + 1)).Interior.Color = RGB(231, 227, 249)

        Else
            shXL.Range("C" & xRow & ":" & LastCellColChar & xRow).Interior.Color = RGB(255, 255, 255)
            shXL.Range("C" & (xRow + 1) & ":D" & (xRow + 1)).Interior.Color = RGB(255, 255, 255)
        End If
        ' These two rows receive the descriptor values written as columns are added during the
        ' header pass.
        dtExcel.Rows.Add()
        dtExcel.Rows.Add()
        Dim convertCount As Integer = 0

        If chkShowFillColor.Checked Then
            rgbColor = "231,227,249"
        Else
            rgbColor = "255,255,255"
        End If
        setCellValues(shXL, "C" & xRow, "D" & xRow, True, True, 11, False, "", False, rgbColor, False)
        shXL.Rows(xRow).RowHeight = 38

        setCellValues(shXL, "C" & (xRow + 1), "D" & (xRow + 1), True, True, 11, False, "Subject", False, rgbColor, False)
        ' The final value of xRow1 is the trial-caption row, so the borders drawn at the end start
        ' there, not at the title row.
        xRow1 = xRow + 1
        For i As Integer = 0 To dtTempData.Rows.Count - 1

            ' Every settings row for this assessment is selected, across all subjects. Its
            ' distinct trial names become the sub-columns under the assessment header.
            filterData1 = dtFinalSettingDetTerm2.Select("AssessmentName=" & strSQL(dtTempData.Rows(i)("AssessmentName")))

            If chkShowFillColor.Checked Then
                rgbColor = "231,227,249"
            Else
                rgbColor = "255,255,255"
            End If

            ccount = 0

            If filterData1.Length > 0 Then

                dtAssessmentData = filterData1.CopyToDataTable
                dtTrialData = dtAssessmentData.DefaultView.ToTable(True, "TrialName")

                If dtTrialData.Rows.Count > 0 Then
                    ccount = dtTrialData.Rows.Count
                End If

                ' Each assessment header spans its trials plus one converted column. In the old
                ' layout a lone trial gets a two-cell converted column, e.g. starting from E the
                ' header spans E:G. The extra cell is skipped when the converted column falls at
                ' column 16 (P).
                If ccount = 1 Then
                    If xcol + ccount <> 16 Then
                        If newTabulation Then
                            setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol + ccount) & xRow, True, False, 11, True, dtTempData.Rows(i)("AssessmentName"), False, rgbColor, False)
                            xcol = xcol + (ccount + 1)
                        Else
                            setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol + ccount + 1) & xRow, True, False, 11, True, dtTempData.Rows(i)("AssessmentName"), False, rgbColor, False)
                            xcol = xcol + (ccount + 2)
                        End If
                    Else
                        setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol + ccount) & xRow, True, False, 11, True, dtTempData.Rows(i)("AssessmentName"), False, rgbColor, False)
                        xcol = xcol + (ccount + 1)
                    End If

                Else
                    setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol + ccount) & xRow, True, False, 11, True, dtTempData.Rows(i)("AssessmentName"), False, rgbColor, False)
                    xcol = xcol + (ccount + 1)
                End If
                dtConvertData = dtAssessmentData.DefaultView.ToTable(True, "Convertto_caption")

                Dim filterData2() As DataRow
                Dim dtConvert As New DataTable

                ' xcol only positions the merged assessment header. xColTrial positions the
                ' individual trial and converted captions one row lower, and xTrial tracks the
                ' index of the next dtExcel column.
                For j As Integer = 0 To dtTrialData.Rows.Count - 1
                    convertCount = convertCount + 1
                    dtExcel.Columns.Add(dtTrialData.Rows(j)("TrialName"))

                    ' Only promotion-counted rows are used to decide the caption, and they are
                    ' matched by trial name alone, across all subjects.
                    filterData2 = dtFinalSettingDetTerm2.Select("TrialName=" & strSQL(dtTrialData.Rows(j)("TrialName")) & " And ConsiderPromotion='Y'")

                    If filterData2.Length > 0 Then
                        dtConvert = filterData2.CopyToDataTable
                        dtConvert = dtConvert.DefaultView.ToTable(True, "MaxMark")
                    End If

                    ' If the subjects disagree on the maximum mark, the caption is the bare trial
                    ' name and the flag is 2. The body then shows "mark/ max" per subject. A
                    ' single distinct maximum of 20 gives a caption such as "Name (20)" and flag
                    ' 1, and the body then shows the bare mark.
                    If dtConvert.Rows.Count > 1 Then
                        setCellValues(shXL, getExcelColumnChar(xcolTrial) & xRow + 1, getExcelColumnChar(xcolTrial) & xRow + 1, False, False, 10, True, dtTrialData.Rows(j)("TrialName"), True, rgbColor, False)
                        dtExcel.Rows(1)(dtTrialData.Rows(j)("TrialName")) = 2

                    ElseIf dtConvert.Rows.Count > 0 Then
                        setCellValues(shXL, getExcelColumnChar(xcolTrial) & xRow + 1, getExcelColumnChar(xcolTrial) & xRow + 1, False, False, 10, True, dtTrialData.Rows(j)("TrialName") & " (" & dtConvert.Rows(0)("MaxMark") & ")", True, rgbColor, False)
                        dtExcel.Rows(1)(dtTrialData.Rows(j)("TrialName")) = 1
                    End If

                    dtExcel.Rows(0)(dtTrialData.Rows(j)("TrialName")) = "T"

                    xTrial = xTrial + 1
                    xColTrial = xColTrial + 1
                    ' dtConvert is reset after each trial. Otherwise a trial with no promotion
                    ' rows would reuse the previous trial's maximum mark.
                    dtConvert = New DataTable
                Next

                ' A single distinct caption for the assessment is used as the converted column's
                ' heading. Several captions fall back to the generic "Convert To" heading. Either
                ' way, the weightage shown comes from the first settings row of the assessment.
                If dtConvertData.Rows.Count = 1 Then

                    ' The assessment index i is appended so converted columns from different
                    ' assessments get different column names in dtExcel.
                    dtExcel.Columns.Add(dtConvertData.Rows(0)("Convertto_caption") & i)
                    ' xTrial equals the index of the column just added, because it is incremented
                    ' once per added column.
                    dtExcel.Rows(0)(xTrial) = filterData1(0)("AssessmentName")
                    xTrial = xTrial + 1
                    If ccount = 1 Then
                        If xColTrial <> 16 Then
                            If newTabulation Then
                                setCellValues(shXL, getExcelColumnChar(xColTrial) & xRow + 1, getExcelColumnChar(xColTrial) & xRow + 1, True, False, 9, True, dtConvertData.Rows(0)("Convertto_caption") & " (" & filterData1(0)("Weightage") & ")", True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(xColTrial) & xRow + 1, getExcelColumnChar(xColTrial + 1) & xRow + 1, True, False, 9, True, dtConvertData.Rows(0)("Convertto_caption") & " (" & filterData1(0)("Weightage") & ")", True, rgbColor, False)
                            End If

                        Else
                            setCellValues(shXL, getExcelColumnChar(xColTrial) & xRow + 1, getExcelColumnChar(xColTrial) & xRow + 1, True, False, 9, True, dtConvertData.Rows(0)("Convertto_caption") & " (" & filterData1(0)("Weightage") & ")", True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, getExcelColumnChar(xColTrial) & xRow + 1, getExcelColumnChar(xColTrial) & xRow + 1, True, False, 9, True, dtConvertData.Rows(0)("Convertto_caption") & " (" & filterData1(0)("Weightage") & ")", True, rgbColor, False)

                    End If

                Else

                    dtExcel.Columns.Add("Convert To" & i)
                    dtExcel.Rows(0)(xTrial) = filterData1(0)("AssessmentName")
                    xTrial = xTrial + 1
                    If ccount = 1 Then
                        If xColTrial <> 16 Then
                            If newTabulation Then
                                setCellValues(shXL, getExcelColumnChar(xColTrial) & xRow + 1, getExcelColumnChar(xColTrial) & xRow + 1, True, False, 9, True, "Convert To (" & filterData1(0)("Weightage") & ")", True, rgbColor, False)
                            Else
                                setCellValues(shXL, getExcelColumnChar(xColTrial) & xRow + 1, getExcelColumnChar(xColTrial + 1) & xRow + 1, True, False, 9, True, "Convert To (" & filterData1(0)("Weightage") & ")", True, rgbColor, False)
                            End If

                        Else
                            setCellValues(shXL, getExcelColumnChar(xColTrial) & xRow + 1, getExcelColumnChar(xColTrial) & xRow + 1, True, False, 9, True, "Convert To (" & filterData1(0)("Weightage") & ")", True, rgbColor, False)
                        End If
                    Else
                        setCellValues(shXL, getExcelColumnChar(xColTrial) & xRow + 1, getExcelColumnChar(xColTrial) & xRow + 1, True, False, 9, True, "Convert To (" & filterData1(0)("Weightage") & ")", True, rgbColor, False)

                    End If
                End If

                ' This advances past the converted caption by the same width the merged header
                ' gave it. Example in the old layout with one trial starting at E (5): trial at E,
                ' converted caption at F:G, next assessment at H (8). In the new layout the same
                ' case uses trial E, converted F, next G.
                If ccount = 1 Then
                    If xColTrial <> 16 Then
                        If newTabulation Then
                            xColTrial = xColTrial + 1
                        Else
                            xColTrial = xColTrial + 2
                        End If
                    Else
                        xColTrial = xColTrial + 1
                    End If
                Else
                    xColTrial = xColTrial + 1
                End If
            End If
        Next
        ' xRow moves to the trial-caption row, so the first subject row lands just below it.
        xRow += 1

        Dim xFill, xFillAr As Boolean
        xFillAr = False

        Dim dtCourseSubject As New DataTable
        ' Every Term 2 subject gets a row, whether or not the student has marks in it.
        Dim drSelectData() As DataRow = dtAllSubjects.Select("TermId=" & gcnstTerm2Id)
        If drSelectData.Length > 0 Then
            dtCourseSubject = drSelectData.CopyToDataTable
        End If
        Dim presentSubjectRows() As DataRow
        For i As Integer = 0 To dtCourseSubject.Rows.Count - 1
            ' The student's own option row, when present, supplies the subject name shown instead
            ' of the course subject's name.
            presentSubjectRows = dtStudentOptionDetails.Select("CourseSubjectId=" & dtCourseSubject.Rows(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo)

            xRow += 1

            ' Column state is reset per subject because the body replays the header layout from E
            ' for every row.
            xcol = 5
            ccount = 0
            xFill = False
            For j As Integer = 0 To dtExcel.Columns.Count - 1
                If chkShowFillColor.Checked Then
                    rgbColor = "231,227,249"
                Else
                    rgbColor = "255,255,255"
                End If
                ' The first subject with ConsiderPromotion = "N" inserts an "Add.Subject" divider
                ' row before its own row. xFillAr stays True afterwards, so this happens once, and
                ' every later subject is formatted as an additional subject.
                If dtCourseSubject.Rows(i)("ConsiderPromotion") = "N" And xFillAr = False Then
                    xFillAr = True
                    shXL.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)
                    rgbColor = "231,227,249"
                    setCellValues(shXL, "D" & xRow, LastCellColChar & xRow, True, True, 10, False, "Add.Subject", False, rgbColor, False)
                    xRow += 1
                End If
                ' The subject name is rewritten on each column pass. Because the divider can shift
                ' xRow, the name always ends up on the row that holds the marks.
                If presentSubjectRows.Length > 0 Then
                    setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, presentSubjectRows(0)("SubjectName"), False, rgbColor, False)
                Else
                    setCellValues(shXL, "C" & xRow, "D" & xRow, True, False, 10, False, dtCourseSubject.Rows(i)("SubjectName"), False, rgbColor, False)
                End If
                ' A "T" in row 0 means this is a trial column. Any other value is the assessment
                ' name of a converted column.
                If dtExcel.Rows(0)(dtExcel.Columns(j).ColumnName) = "T" Then

                    filterData = dtTerm2.Select("AdmissionNo=" & admNo & " And TrialName=" & strSQL(dtExcel.Columns(j).ColumnName) & " And CourseSubjectId=" & dtCourseSubject.Rows(i)("CourseSubjectId"))
                    ' The text format keeps combined values such as "15/ 20", and the value in
                    ' abValue, from being converted by Excel.
                    shXL.Range("E" & xRow & ":" & LastCellColChar & xRow).Cells.NumberFormat = "@"

                    ' The cell is filled only when the subject actually has this trial configured.
                    ' Otherwise it is written blank, so the column position is still consumed.
                    filterData1 = dtFinalSettingDetTerm2.Select("CourseSubjectId=" & dtCourseSubject.Rows(i)("CourseSubjectId") & " And TrialName=" & strSQL(dtExcel.Columns(j).ColumnName))

                    If filterData1.Length > 0 Then
                        'Mark-Improvemnt of tabulation
                        If filterData.Length > 0 Then

                            Dim xTabulation As String
                            ' Null or empty marks show blank, and an absence value is shown
                            ' unchanged. Main subjects show the bare mark only when the header
                            ' carried a single maximum (flag 1). Additional subjects always show
                            ' "mark/ max".
                            If IsDBNull(filterData(0)("Mark")) = True Then

                                xTabulation = ""
                            ElseIf filterData(0)("Mark") = "" Then
                                xTabulation = ""
                            ElseIf filterData(0)("Mark") = abValue Then
                                xTabulation = filterData(0)("Mark")
                            Else

                                If xFillAr = False Then
                                    If dtExcel.Rows(1)(dtExcel.Columns(j).ColumnName) = 1 Then
                                        xTabulation = filterData(0)("Mark")
                                    Else
                                        xTabulation = filterData(0)("Mark") & "/ " & filterData(0)("MaxMark")
                                    End If
                                Else
                                    xTabulation = filterData(0)("Mark") & "/ " & filterData(0)("MaxMark")

                                End If
                            End If
                            setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, False, False, 10, True, xTabulation, False, rgbColor, False)

                        Else

                            setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, False, False, 10, True, "", False, rgbColor, False)

                        End If

                    Else
                        setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, False, False, 10, True, "", False, rgbColor, False)
                    End If


                    ' ccount counts the trial columns seen since the last converted column. For
                    ' the next converted column it plays the same role as the header's trial
                    ' count.
                    ccount = ccount + 1
                    xFill = False

                Else
                    ' Converted columns are matched by the assessment name stored in dtExcel row
                    ' 0, not by column name.
                    filterData = dtTerm2.Select("AdmissionNo=" & admNo & " And CourseSubjectId=" & dtCourseSubject.Rows(i)("CourseSubjectId") & " And AssessmentName=" & strSQL(dtExcel.Rows(0)(dtExcel.Columns(j).ColumnName)))

                    shXL.Range("E" & xRow & ":" & LastCellColChar & xRow).Cells.NumberFormat = "@"

                    If filterData.Length > 0 Then
                        Dim ValueToPutInCell As String

                        ' An attendance of "A" shows the value in abValue instead of the converted
                        ' mark. Without an attendance value, only the Convertto rules apply. Main
                        ' subjects show the bare converted value, and additional subjects show
                        ' "converted/ weightage".
                        If Not IsDBNull(filterData(0)("Attendance")) Then

                            If filterData(0)("Attendance") = "A" Then
                                ValueToPutInCell = abValue
                            ElseIf IsDBNull(filterData(0)("Convertto")) Then
                                ValueToPutInCell = ""
                            ElseIf filterData(0)("Convertto") = "" Then
                                ValueToPutInCell = ""
                            Else
                                If xFillAr = False Then
                                    ValueToPutInCell = filterData(0)("Convertto")
                                Else
                                    ValueToPutInCell = filterData(0)("Convertto") & "/ " & filterData(0)("Weightage")
                                End If

                            End If
                        Else
                            If IsDBNull(filterData(0)("Convertto")) Then
                                ValueToPutInCell = ""
                            ElseIf filterData(0)("Convertto") = "" Then
                                ValueToPutInCell = ""
                            Else
                                If xFillAr = False Then
                                    ValueToPutInCell = filterData(0)("Convertto")
                                Else
                                    ValueToPutInCell = filterData(0)("Convertto") & "/ " & filterData(0)("Weightage")
                                End If

                            End If

                        End If
                        ' The merge width must repeat the header rule. An assessment with one
                        ' trial gets a two-cell converted cell in the old layout, except at column
                        ' 16, where a single cell keeps the block within P.
                        If ccount = 1 Then
                            If xcol <> 16 Then
                                If newTabulation Then
                                    setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, True, False, 10, True, ValueToPutInCell, False, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol + 1) & xRow, True, False, 10, True, ValueToPutInCell, False, rgbColor, False)
                                End If

                            Else
                                setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, True, False, 10, True, ValueToPutInCell, False, rgbColor, False)
                            End If

                        Else
                            setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, True, False, 10, True, ValueToPutInCell, False, rgbColor, False)

                        End If

                    Else
                        ' When the student has no row for this assessment, a blank cell of the
                        ' same width is still written so the following columns stay aligned.
                        If ccount = 1 Then
                            If xcol <> 16 Then
                                If newTabulation Then
                                    setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, True, False, 10, True, "", False, rgbColor, False)
                                Else
                                    setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol + 1) & xRow, True, False, 10, True, "", False, rgbColor, False)
                                End If

                            Else
                                setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, True, False, 10, True, "", False, rgbColor, False)
                            End If

                        Else
                            setCellValues(shXL, getExcelColumnChar(xcol) & xRow, getExcelColumnChar(xcol) & xRow, True, False, 10, True, "", False, rgbColor, False)
                        End If


                    End If
                    xFill = True

                End If
                ' After a converted column, xcol skips the same one or two cells the header used,
                ' and ccount is cleared for the next assessment. A trial column always advances by
                ' one.
                If xFill = True Then
                    If ccount = 1 Then
                        If xcol <> 16 Then
                            If newTabulation Then
                                xcol = xcol + 1
                            Else
                                xcol = xcol + 2
                            End If
                        Else
                            xcol = xcol + 1
                        End If
                    Else
                        xcol = xcol + 1
                    End If
                    ccount = 0

                Else
                    xcol = xcol + 1
                End If

            Next
        Next
        Dim lastrow = xRow

        If chkShowFillColor.Checked Then
            ' This final fill covers the header and all data cells from column E, replacing the
            ' colours set cell by cell above.
            shXL.Range("E" & colFillArea & ":" & LastCellColChar & lastrow).Interior.Color = RGB(254, 229, 160)
        Else
            shXL.Range("E" & colFillArea & ":" & LastCellColChar & lastrow).Interior.Color = RGB(255, 255, 255)
        End If

        ' Borders run from the trial-caption row to the last subject row, including any
        ' Add.Subject divider.
        Dim xFirstRow = xRow1
        Dim xLastRow As Integer = xRow
        rgbColor = "166,166,166"
        ' The last border column (17, 18 or 16) corresponds to the Q, R or P chosen for
        ' LastCellColChar at the start.
        If newTabulation Then
            If confirmCourse9Or10 And showSingleTermFor9And10 Then
                xlDrawLines(shXL, xFirstRow, xLastRow, 3, 17, 1, True, True, True, True, True, True, True, 2, rgbColor)
            Else
                xlDrawLines(shXL, xFirstRow, xLastRow, 3, 18, 1, True, True, True, True, True, True, True, 2, rgbColor)
            End If
        Else
            xlDrawLines(shXL, xFirstRow, xLastRow, 3, 16, 1, True, True, True, True, True, True, True, 2, rgbColor)
        End If


    End Sub

End Class
