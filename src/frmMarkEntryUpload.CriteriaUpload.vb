Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

#Region "Criteria Entry Course Subject Desc Marks"

    ''' <summary>
    ''' Builds a two-sheet Excel workbook for one course-subject trial and uploads it. One sheet
    ''' holds admission numbers. The other holds class numbers, names and per-tool or per-criteria
    ''' marks or grades. The workbook is saved as an .xlsx under a fixed local folder, passed to
    ''' toWeb, then deleted. Layout branches three ways: Part 1 (cboPart.Tag equals gcnstPart1Id),
    ''' entry method "M", and the remaining grade path. transObj is handed to the lookup helpers so
    ''' their reads share the caller's transaction.
    ''' </summary>
    Private Sub criteriaUpload(ByVal dtStud As DataTable, ByVal dtToolMarkDet As DataTable, ByVal dtCriteriaMarkDet As DataTable, Optional ByVal transObj As OleDb.OleDbTransaction = Nothing)
        Dim ColCount As Integer
        Dim dtToolDet As DataTable = New DataTable
        Dim dtCriteriaDet As DataTable = New DataTable
        Dim drCriteria() As DataRow
        Dim query As String
        Dim pathName As String

        ' These shared name fields are cleared first so that values left from an earlier call
        ' cannot leak into titles or the saved file name.
        divName = Nothing
        subName = Nothing
        optsubname = Nothing
        termName = Nothing
        assessmentName = Nothing

        ' Runs before getToolDetails and getCriteriaDetails, which are given no explicit id here.
        getCourseSubjectTrialId(transObj)

        dtToolDet = getToolDetails(Nothing, transObj)
        dtCriteriaDet = getCriteriaDetails(Nothing, transObj)

        ' The result of columnsNeeded replaces dtToolDet. Every loop below reads NoOfColumns,
        ' ToolName, MaxMark and CourseSubjectTrialToolId from these returned rows.
        dtToolDet = columnsNeeded(dtToolDet, dtCriteriaDet, transObj)

        ColCount = 0

        ' These calls fill the shared fields subName, termName, assessmentName and divName used in
        ' the title rows and the file name. optsubname is filled only when optSubId is positive.
        getPartId(Nothing)
        getSubName()
        getTermName()
        getAssessmentName()
        getDivName()
        getMaxMark()

        If optSubId > 0 Then
            getOptSubName()
        Else
            optsubname = Nothing
        End If

        ' Sums the width of the title area. Each tool counts as its NoOfColumns, with 0 counted as
        ' 1, because a tool without criteria still takes one column. Example: tools with 3, 0 and
        ' 2 columns give 3+1+2 = 6, plus 2 gives ColCount 8, so titles span from A to Alphabet(7).
        For intCount As Integer = 0 To dtToolDet.Rows.Count - 1
            Dim toolDetCol As Integer = 0
            toolDetCol = dtToolDet.Rows(intCount).Item("NoOfColumns")

            If toolDetCol = 0 Then
                toolDetCol = 1
            End If

            ColCount = ColCount + toolDetCol
        Next

        ' The two extra columns are the fixed Class No. and Name columns, which are written
        ' literally as A and B.
        ColCount = ColCount + 2

        ' Missing.Value is passed for every optional SaveAs argument so that Excel applies its
        ' defaults.
        Dim M As Object = Reflection.Missing.Value

        ' If building the workbook fails, the outer Try quits this Excel instance and rethrows.
        ' The inner Try handles save and upload errors by itself.
        appXL = CreateObject("Excel.Application")
        Try
        wbXl = appXL.Workbooks.Add
        Dim wsSheets As Microsoft.Office.Interop.Excel.Sheets
        wsSheets = wbXl.Worksheets
        ' Deletes sheet 1 Count - 1 times, leaving exactly one sheet, because a workbook cannot
        ' have zero worksheets. With three default sheets, two deletions leave one.
        For intCount As Integer = 1 To wsSheets.Count - 1
            wsSheets(1).Delete()
        Next
        ' Each Add before wsSheets(1) puts the new sheet in front, so wsAdmnNo ends up first and
        ' wsTools second.
        Dim wsTools As Microsoft.Office.Interop.Excel.Worksheet = wsSheets.Add(wsSheets(1))
        Dim wsAdmnNo As Microsoft.Office.Interop.Excel.Worksheet = wsSheets.Add(wsSheets(1))

        wsTools.Cells.Font.Name = "Cambria"
        wsAdmnNo.Cells.Font.Name = "Cambria"

        Dim strTempPath As String = My.Application.Info.DirectoryPath

        Dim xlColWidth As New List(Of Double)

        ' xRow and xCol are shared cursors. Rows 1 to 3 take titles and rows 4 to 6 take headers.
        ' Column index 2 is the first column after Class No. and Name.
        xRow = 1
        xCol = 2

        ' Holds the widths for the two fixed columns. The header loops append 18 for each mark
        ' column, and the list is applied once the headers are drawn.
        xlColWidth.Clear()
        xlColWidth.Add(10)
        xlColWidth.Add(48.29)

        ' Title rows are merged from A to the last mark column. Row 1 holds the school name. Row 2
        ' holds trial, subject, division and academic year, with the optional subject in
        ' parentheses when present. Row 3 is left blank.
        If cboPart.Tag = gcnstPart1Id Then
            setCellValues(wsTools, "A" & xRow, Alphabet(ColCount - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            If optsubname <> Nothing Then
                setCellValues(wsTools, "A" & xRow + 1, Alphabet(ColCount - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & subName & "(" & optsubname & ") (" & divName & ") " & gAcademicYearDesc, True, False)
            Else
                setCellValues(wsTools, "A" & xRow + 1, Alphabet(ColCount - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & subName & " (" & divName & ") " & gAcademicYearDesc, True, False)
            End If
            setCellValues(wsTools, "A" & xRow + 2, Alphabet(ColCount - 1) & xRow + 2, True, True, 13, True, "", True, False)
        ElseIf entryMethod = "M" Then
            setCellValues(wsTools, "A" & xRow, Alphabet(ColCount - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(wsTools, "A" & xRow + 1, Alphabet(ColCount - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
            setCellValues(wsTools, "A" & xRow + 2, Alphabet(ColCount - 1) & xRow + 2, True, True, 13, True, "", True, False)
            xlSetColumnWidth(wsTools, 1, {15.86, 10.0, 48.29, 14.43, 11.86, 12.0})
        Else
            setCellValues(wsTools, "A" & xRow, Alphabet(ColCount - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(wsTools, "A" & xRow + 1, Alphabet(ColCount - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
            setCellValues(wsTools, "A" & xRow + 2, Alphabet(ColCount - 1) & xRow + 2, True, True, 13, True, "", True, False)
            xlSetColumnWidth(wsTools, 1, {15.86, 10.0, 48.29, 14.43, 12.0})
            ' getGrade is called only on this path, the one whose student rows later show
            ' CriteriaGrade and ToolGrade text instead of marks.
            getGrade(Nothing)
        End If

        ' Row 4 takes tool names rotated 90 degrees, with a row height of 76.5 to fit them. Row 5
        ' takes criteria names and row 6 takes maximum marks. "Admn No." goes on the other sheet
        ' in the same rows so both sheets line up row for row with the students from row 7.
        If cboPart.Tag = gcnstPart1Id Then
            wsTools.Rows(xRow + 3).RowHeight = 76.5

            setCellValues(wsAdmnNo, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Admn No.", True, False)
            setCellValues(wsTools, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True, False)
            setCellValues(wsTools, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True, False)

            For intCount As Integer = 0 To dtToolDet.Rows.Count - 1
                ' Criteria rows for this tool come back in dtCriteriaDet order, and that order
                ' sets the left-to-right order of the criteria columns.
                drCriteria = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(intCount).Item("CourseSubjectTrialToolId"))
                If drCriteria.Count > 0 Then
                    ' On Part 1 the tool name spans NoOfColumns columns, and xCol advances by
                    ' NoOfColumns. Criteria are placed by their index, so a row with
                    ' CourseSubjectToolCriteriaId -1 gets no label but still takes its column.
                    ' Example: NoOfColumns 3 with ids 5, -1 and 7 labels xCol and xCol+2, leaves
                    ' xCol+1 empty, and moves xCol on by 3.
                    setCellValues(wsTools, Alphabet(xCol) & xRow + 3, Alphabet(xCol + dtToolDet.Rows(intCount).Item("NoOfColumns") - 1) & xRow + 3, True, True, 11, True, dtToolDet.Rows(intCount).Item("ToolName"), True, False)
                    For intSubCount As Integer = 0 To drCriteria.Count - 1
                        If drCriteria(intSubCount).Item("CourseSubjectToolCriteriaId") <> -1 Then
                            setCellValues(wsTools, Alphabet(xCol + intSubCount) & xRow + 4, Alphabet(xCol + intSubCount) & xRow + 4, True, True, 11, True, drCriteria(intSubCount).Item("CriteriaName"), True, False)
                            setCellValues(wsTools, Alphabet(xCol + intSubCount) & xRow + 5, Alphabet(xCol + intSubCount) & xRow + 5, True, True, 11, True, drCriteria(intSubCount).Item("MaxMark"), True, False)
                            xlColWidth.Add(18)

                            wsTools.Range(Alphabet(xCol + intSubCount) & xRow + 3).Orientation = 90
                        End If
                    Next
                    xCol = xCol + dtToolDet.Rows(intCount).Item("NoOfColumns")
                Else
                    ' A tool without criteria takes one column. Its name is merged over rows 4 and
                    ' 5, and the tool's own MaxMark goes in row 6.
                    setCellValues(wsTools, Alphabet(xCol) & xRow + 3, Alphabet(xCol) & xRow + 4, True, True, 11, True, dtToolDet.Rows(intCount).Item("ToolName"), True, False)
                    setCellValues(wsTools, Alphabet(xCol) & xRow + 5, Alphabet(xCol) & xRow + 5, True, True, 11, True, dtToolDet.Rows(intCount).Item("MaxMark"), True, False)
                    wsTools.Range(Alphabet(xCol) & xRow + 3).Orientation = 90
                    xlColWidth.Add(18)

                    xCol = xCol + 1
                End If
            Next
            xlSetColumnWidth(wsTools, 1, xlColWidth.ToArray())
        ElseIf entryMethod = "M" Then
            wsTools.Rows(xRow + 3).RowHeight = 76.5

            setCellValues(wsAdmnNo, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Admn No.", True, False)
            setCellValues(wsTools, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True, False)
            setCellValues(wsTools, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True, False)

            For intCount As Integer = 0 To dtToolDet.Rows.Count - 1
                ' The highest GradePoint for gradeTypeId is shown as the maximum under every
                ' column in this branch. The query sits inside the tool loop, so it runs once per
                ' tool with the same filter and refills the shared dt.
                query = "Select MAX(GradePoint) FROM USAGradeMaster " & _
                            "WHERE GradeTypeId =" & gradeTypeId
                dt = getDataTable(query, conSchool, Nothing)
                drCriteria = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(intCount).Item("CourseSubjectTrialToolId"))
                If drCriteria.Count > 0 Then
                    ' Here the tool name spans drCriteria.Count columns and xCol advances by that
                    ' count, not by NoOfColumns as on Part 1.
                    setCellValues(wsTools, Alphabet(xCol) & xRow + 3, Alphabet(xCol + drCriteria.Count - 1) & xRow + 3, True, True, 11, True, dtToolDet.Rows(intCount).Item("ToolName"), True, False)
                    For intSubCount As Integer = 0 To drCriteria.Count - 1
                        setCellValues(wsTools, Alphabet(xCol + intSubCount) & xRow + 4, Alphabet(xCol + intSubCount) & xRow + 4, True, True, 11, True, drCriteria(intSubCount).Item("CriteriaName"), True, False)
                        setCellValues(wsTools, Alphabet(xCol + intSubCount) & xRow + 5, Alphabet(xCol + intSubCount) & xRow + 5, True, True, 11, True, dt.Rows(0).Item(0).ToString(), True, False)
                        xlColWidth.Add(18)

                        wsTools.Range(Alphabet(xCol + intSubCount) & xRow + 3).Orientation = 90
                    Next
                    xCol = xCol + drCriteria.Count
                Else
                    setCellValues(wsTools, Alphabet(xCol) & xRow + 3, Alphabet(xCol) & xRow + 4, True, True, 11, True, dtToolDet.Rows(intCount).Item("ToolName"), True, False)
                    setCellValues(wsTools, Alphabet(xCol) & xRow + 5, Alphabet(xCol) & xRow + 5, True, True, 11, True, dt.Rows(0).Item(0).ToString(), True, False)
                    wsTools.Range(Alphabet(xCol) & xRow + 3).Orientation = 90
                    xlColWidth.Add(18)

                    xCol = xCol + 1
                End If
            Next
            xlSetColumnWidth(wsTools, 1, xlColWidth.ToArray())
        Else
            wsTools.Rows(xRow + 3).RowHeight = 76.5

            setCellValues(wsAdmnNo, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Admn No.", True, False)
            setCellValues(wsTools, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True, False)
            setCellValues(wsTools, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True, False)

            For intCount As Integer = 0 To dtToolDet.Rows.Count - 1
                ' The grade path has no maximum row. Each criteria name is merged over rows 5 and
                ' 6, and a tool without criteria is merged over rows 4 to 6.
                drCriteria = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(intCount).Item("CourseSubjectTrialToolId"))
                If drCriteria.Count > 0 Then
                    setCellValues(wsTools, Alphabet(xCol) & xRow + 3, Alphabet(xCol + drCriteria.Count - 1) & xRow + 3, True, True, 11, True, dtToolDet.Rows(intCount).Item("ToolName"), True, False)
                    For intSubCount As Integer = 0 To drCriteria.Count - 1
                        setCellValues(wsTools, Alphabet(xCol + intSubCount) & xRow + 4, Alphabet(xCol + intSubCount) & xRow + 5, True, True, 11, True, drCriteria(intSubCount).Item("CriteriaName"), True, False)
                        xlColWidth.Add(18)

                        wsTools.Range(Alphabet(xCol + intSubCount) & xRow + 3).Orientation = 90
                    Next
                    xCol = xCol + drCriteria.Count
                Else
                    setCellValues(wsTools, Alphabet(xCol) & xRow + 3, Alphabet(xCol) & xRow + 5, True, True, 11, True, dtToolDet.Rows(intCount).Item("ToolName"), True, False)
                    wsTools.Range(Alphabet(xCol) & xRow + 3).Orientation = 90
                    xlColWidth.Add(18)

                    xCol = xCol + 1
                End If
            Next
            xlSetColumnWidth(wsTools, 1, xlColWidth.ToArray())
        End If

        ' Student rows begin at row 7, under the three title rows and three header rows. Each
        ' dtStud row fills the same row number on both sheets.
        xRow = 7
        For intCount As Integer = 0 To dtStud.Rows.Count - 1
            setCellValues(wsAdmnNo, "A" & xRow, "A" & xRow, False, False, 11, True, dtStud.Rows(intCount).Item("AdmissionNo").ToString(), True, False)

            setCellValues(wsTools, "A" & xRow, "A" & xRow, False, False, 11, True, dtStud.Rows(intCount).Item("ClassNo").ToString(), True, False)
            setCellValues(wsTools, "B" & xRow, "B" & xRow, False, False, 11, False, dtStud.Rows(intCount).Item("Name").ToString(), True, False)

            ' When dtCriteriaMarkDet is empty, no marks are written at all, not even plain tool
            ' marks, so rows carry only identifiers.
            If dtCriteriaMarkDet.Rows.Count > 0 Then
                If cboPart.Tag = gcnstPart1Id Then
                    ' ColCount is reused as the write cursor and restarts at index 2 for each
                    ' student. Cells are filled in dtToolMarkDet order, not header order. A tool
                    ' with NoOfColumns > 0 writes one cell per criteria mark row whose
                    ' ToolEntryDetId matches. Any other tool writes ToolMark in one cell. Example:
                    ' criteria marks 4 and 5 followed by a ToolMark of 8 land at indexes 2, 3 and
                    ' 4.
                    ColCount = 2

                    For intSubCount As Integer = 0 To dtToolMarkDet.Rows.Count - 1
                        ' Both sides are Object values, so = uses late-bound comparison of the
                        ' admission numbers.
                        If dtToolMarkDet.Rows(intSubCount).Item("AdmissionNo") = dtStud.Rows(intCount).Item("AdmissionNo") Then
                            For intToolCount As Integer = 0 To dtToolDet.Rows.Count - 1
                                If dtToolMarkDet.Rows(intSubCount).Item("CourseSubjectTrialToolId") = dtToolDet.Rows(intToolCount).Item("CourseSubjectTrialToolId") Then
                                    If dtToolDet.Rows(intToolCount).Item("NoOfColumns") > 0 Then
                                        For intCriteriaTmpCount As Integer = 0 To dtCriteriaMarkDet.Rows.Count - 1
                                            If dtCriteriaMarkDet.Rows(intCriteriaTmpCount).Item("ToolEntryDetId") = dtToolMarkDet.Rows(intSubCount).Item("ToolEntryDetId") Then
                                                setCellValues(wsTools, Alphabet(ColCount) & xRow, Alphabet(ColCount) & xRow, False, False, 11, True, dtCriteriaMarkDet.Rows(intCriteriaTmpCount).Item("CriteriaMark").ToString(), True, False)
                                                ColCount = ColCount + 1
                                            End If
                                        Next
                                    Else
                                        setCellValues(wsTools, Alphabet(ColCount) & xRow, Alphabet(ColCount) & xRow, False, False, 11, True, dtToolMarkDet.Rows(intSubCount).Item("ToolMark").ToString(), True, False)
                                        ColCount = ColCount + 1
                                    End If
                                End If
                            Next
                        End If
                    Next
                ElseIf entryMethod = "M" Then
                    ' This branch follows the same matching and cursor rules as Part 1 and writes
                    ' CriteriaMark or ToolMark.
                    ColCount = 2
                    For intSubCount As Integer = 0 To dtToolMarkDet.Rows.Count - 1
                        If dtToolMarkDet.Rows(intSubCount).Item("AdmissionNo") = dtStud.Rows(intCount).Item("AdmissionNo") Then
                            For intToolCount As Integer = 0 To dtToolDet.Rows.Count - 1
                                If dtToolMarkDet.Rows(intSubCount).Item("CourseSubjectTrialToolId") = dtToolDet.Rows(intToolCount).Item("CourseSubjectTrialToolId") Then
                                    If dtToolDet.Rows(intToolCount).Item("NoOfColumns") > 0 Then
                                        For intCriteriaTmpCount As Integer = 0 To dtCriteriaMarkDet.Rows.Count - 1
                                            If dtCriteriaMarkDet.Rows(intCriteriaTmpCount).Item("ToolEntryDetId") = dtToolMarkDet.Rows(intSubCount).Item("ToolEntryDetId") Then
                                                setCellValues(wsTools, Alphabet(ColCount) & xRow, Alphabet(ColCount) & xRow, False, False, 11, True, dtCriteriaMarkDet.Rows(intCriteriaTmpCount).Item("CriteriaMark").ToString(), True, False)
                                                ColCount = ColCount + 1
                                            End If
                                        Next
                                    Else
                                        setCellValues(wsTools, Alphabet(ColCount) & xRow, Alphabet(ColCount) & xRow, False, False, 11, True, dtToolMarkDet.Rows(intSubCount).Item("ToolMark").ToString(), True, False)
                                        ColCount = ColCount + 1
                                    End If
                                End If
                            Next
                        End If
                    Next
                Else
                    ' Same matching as above, but the grade path writes CriteriaGrade or ToolGrade
                    ' text in place of marks.
                    ColCount = 2

                    For intSubCount As Integer = 0 To dtToolMarkDet.Rows.Count - 1
                        If dtToolMarkDet.Rows(intSubCount).Item("AdmissionNo") = dtStud.Rows(intCount).Item("AdmissionNo") Then
                            For intToolCount As Integer = 0 To dtToolDet.Rows.Count - 1
                                If dtToolMarkDet.Rows(intSubCount).Item("CourseSubjectTrialToolId") = dtToolDet.Rows(intToolCount).Item("CourseSubjectTrialToolId") Then
                                    If dtToolDet.Rows(intToolCount).Item("NoOfColumns") > 0 Then
                                        For intCriteriaTmpCount As Integer = 0 To dtCriteriaMarkDet.Rows.Count - 1
                                            If dtCriteriaMarkDet.Rows(intCriteriaTmpCount).Item("ToolEntryDetId") = dtToolMarkDet.Rows(intSubCount).Item("ToolEntryDetId") Then
                                                setCellValues(wsTools, Alphabet(ColCount) & xRow, Alphabet(ColCount) & xRow, False, False, 11, True, dtCriteriaMarkDet.Rows(intCriteriaTmpCount).Item("CriteriaGrade").ToString(), True, False)
                                                ColCount = ColCount + 1
                                            End If
                                        Next
                                    Else
                                        setCellValues(wsTools, Alphabet(ColCount) & xRow, Alphabet(ColCount) & xRow, False, False, 11, True, dtToolMarkDet.Rows(intSubCount).Item("ToolGrade").ToString(), True, False)
                                        ColCount = ColCount + 1
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End If

            xRow = xRow + 1
        Next

        ' xlDrawLines is given header row 4, the last student row (xRow - 1) and xCol as left
        ' after the header loops, so the borders follow the drawn header width.
        xlDrawLines(wsTools, 4, xRow - 1, 1, xCol, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")

        ' Both sheets get the same A4 page setup, centred both ways, without gridlines.
        With wsTools.PageSetup
            .RightMargin = 0.0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        With wsAdmnNo.PageSetup
            .RightMargin = 0.0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        Try
            Dim tmp As New List(Of String)
            For Each x In appXL.Sheets
                Exit For
            Next

            ' Creates each level of the fixed output folder in turn, so that a missing parent
            ' never blocks the deeper CreateDirectory.
            If Not My.Computer.FileSystem.DirectoryExists("C:\SCPRN") Then
                My.Computer.FileSystem.CreateDirectory("C:\SCPRN")
            End If

            If Not My.Computer.FileSystem.DirectoryExists("C:\SCPRN\TOWEB") Then
                My.Computer.FileSystem.CreateDirectory("C:\SCPRN\TOWEB")
            End If

            If Not My.Computer.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") Then
                My.Computer.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
            End If

            If Not My.Computer.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markUpload") Then
                My.Computer.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markUpload")
            End If

            pathName = "C:\SCPRN\TOWEB\RALLEREL\markUpload"

            ' Names go into the file name, where / is a path separator. They also go into toWeb's
            ' parameter string, where & separates fields. Either character would split the path or
            ' a field.
            subName = subName.Replace("&", "And")
            subName = subName.Replace("/", "-")
            If optsubname <> Nothing Then
                optsubname = optsubname.Replace("&", "And")
                optsubname = optsubname.Replace("/", "-")
            End If
            assessmentName = assessmentName.Replace("&", "And")
            assessmentName = assessmentName.Replace("/", "-")

            ' The file name is division_subject_term_assessment_criteria.xlsx, using optsubname in
            ' place of subName when it is set. criteria is a shared field. Any file already at
            ' that path is removed first so SaveAs writes a fresh copy.
            If optsubname <> Nothing Then
                If Dir(pathName & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", vbNormal) <> "" Then
                    Kill(pathName & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                End If

                ' Worksheet.SaveAs writes the whole workbook, so both the mark sheet and the
                ' admission-number sheet go into the file.
                wsTools.SaveAs(pathName & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", M, M, M, M, M, M, M, M, M)
                ' The saved file is reopened into wbXl, and then the Excel objects are handed to
                ' clearExcelObjects before toWeb is given the path.
                wbXl = appXL.Workbooks.Open(pathName & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", False, False)

                clearExcelObjects(appXL, wbXl, wsTools, wsAdmnNo, M, Nothing)
                ' EntryType=3 is appended with the user, division, subject (here the optional
                ' subject), term and assessment fields as &-separated pairs. The local file is
                ' deleted once toWeb returns.
                toWeb("Mark Entry Upload", pathName & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", "&EntryType=3" & _
                          "&UserId=" & userId & _
                          "&UserName=" & userName & _
                          "&Password=" & userPswrd & _
                          "&DivisionName=" & divName & _
                          "&SubjectName=" & optsubname & _
                          "&Term=" & termName & _
                          "&Assessment=" & assessmentName)
                If Dir(pathName & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", vbNormal) <> "" Then
                    Kill(pathName & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                End If
            Else
                If Dir(pathName & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", vbNormal) <> "" Then
                    Kill(pathName & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                End If

                wsTools.SaveAs(pathName & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", M, M, M, M, M, M, M, M, M)
                wbXl = appXL.Workbooks.Open(pathName & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", False, False)

                clearExcelObjects(appXL, wbXl, wsTools, wsAdmnNo, M, Nothing)
                ' Same save, reopen, clean-up, upload and delete sequence as the optional-subject
                ' branch, using subName in both the file name and SubjectName.
                toWeb("Mark Entry Upload", pathName & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", "&EntryType=3" & _
                          "&UserId=" & userId & _
                          "&UserName=" & userName & _
                          "&Password=" & userPswrd & _
                          "&DivisionName=" & divName & _
                          "&SubjectName=" & subName & _
                          "&Term=" & termName & _
                          "&Assessment=" & assessmentName)
                If Dir(pathName & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", vbNormal) <> "" Then
                    Kill(pathName & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                End If
            End If

            ' uploadCount goes up only when the save, upload and delete all finish without an
            ' exception.
            uploadCount = uploadCount + 1
        Catch ex As Exception
            clearExcelObjects(appXL, wbXl, wsTools, wsAdmnNo, M, Nothing)
            errorTrap(ex.Message, "Item")
        End Try
        Catch ex As Exception
            appXL.DisplayAlerts = False
            appXL.Quit()
            Throw
        End Try
    End Sub

#End Region

End Class
