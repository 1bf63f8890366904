Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

#Region "Criteria model Temp marks upload"
    ''' <summary>
    ''' Builds an Excel workbook of students and their existing tool or criteria marks for the
    ''' selected trial, then saves it under a name built from division, subject, term and
    ''' assessment. The saved file is passed to toWeb, and the local copy is deleted afterwards.
    ''' dtStud supplies one row per student. dtToolMarkDet and dtCriteriaMarkDet hold any marks
    ''' already entered. TempCouSubTrTool selects which tools and criteria become columns. transObj
    ''' lets the lookups run inside the caller's transaction.
    ''' </summary>
    Private Sub criteriaTempUpload(dtStud As DataTable, dtToolMarkDet As DataTable, dtCriteriaMarkDet As DataTable, TempCouSubTrTool As String, Optional transObj As OleDbTransaction = Nothing)
        ' These shared fields are reset so that a value left from an earlier upload cannot leak
        ' into this sheet's titles or file name. The getters below fill them again.
        divName = Nothing
        subName = Nothing
        optsubname = Nothing
        termName = Nothing
        assessmentName = Nothing
        Dim dtTool As New DataTable
        Dim dtcriteriaList As New DataTable
        Dim dtCri() As DataRow
        ' Runs first, before the tool and criteria lookups that follow.
        getCourseSubjectTrialId(transObj)

        'Get Tool List
        dtTool = getToolDetails(TempCouSubTrTool, transObj)
        'Get Criteria List
        dtcriteriaList = getCriteriaDetails(TempCouSubTrTool, transObj)
        'Convert Columns to Rows
        dtTool = columnsNeeded(dtTool, dtcriteriaList, transObj)
        ' Must run before any Alphabet(...) lookup below, because every column reference in this
        ' method goes through Alphabet.
        Alphabets()
        Dim toolColcnt As Integer = 0
        Dim colcnt As Integer = 0
        Dim sno As Integer = 0
        Dim colorIndex As Integer
        Dim movedXFile As String = String.Empty


        ' These getters take no arguments and fill the form-level names and maximums. Those values
        ' are used in the title rows, in the file name and in the toWeb query string.
        getPartId()
        getSubName()
        getTermName()
        getAssessmentName()
        getDivName()
        getMaxMark()
        ' The optional-subject name is fetched only for a positive optSubId. Otherwise it stays
        ' Nothing, and the file-name branch below uses subName instead.
        If optSubId > 0 Then
            getOptSubName()
        Else
            optsubname = Nothing
        End If

        ' Counts the printed columns so that the title rows can be merged across the full width. A
        ' tool with NoOfColumns 0 still takes one column.
        For toolRwcnt As Integer = 0 To dtTool.Rows.Count - 1
            colcnt = 0
            colcnt = dtTool.Rows(toolRwcnt).Item("NoOfColumns")
            If colcnt = 0 Then colcnt = 1
            toolColcnt = toolColcnt + colcnt
        Next
        ' Adds the Class No. and Name columns. For example, tools with NoOfColumns 3, 0 and 2 give
        ' 3+1+2=6, and 6+2=8, so the titles merge from A to Alphabet(7).
        toolColcnt = toolColcnt + 2
        Dim misValue, workbooks As Object, worksheets As Excel.Sheets
        ' misValue is not used to build the sheet. It is only handed to clearExcelObjects when the
        ' Excel objects are released.
        misValue = System.Reflection.Missing.Value

        ' Starts a separate Excel instance through late binding, so every exit path below must
        ' release it through clearExcelObjects.
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add

        worksheets = wbXl.Worksheets
        ' Excel will not delete the last remaining sheet of a workbook, so the loop stops one
        ' short of Count.
        For delws As Integer = 1 To worksheets.Count - 1
            worksheets(delws).Delete
        Next

        ' Each Add inserts before the current first sheet. The key sheet added second therefore
        ' ends up in front of the student sheet.
        Dim inStudShtName As Excel.Worksheet = worksheets.Add(worksheets(1))
        Dim inKeyShtName As Excel.Worksheet = worksheets.Add(worksheets(1))

        inStudShtName.Cells.Font.Name = "Cambria"
        inKeyShtName.Cells.Font.Name = "Cambria"
        Dim appPath As String = My.Application.Info.DirectoryPath
        Dim dblTmp As Double
        Dim arrWidth As New List(Of Double)

        ' xRow 1 is the first title row. xCol 2 is the Alphabet index of the first tool column,
        ' after Class No. and Name.
        xRow = 1
        xCol = 2
        ' arrWidth collects one width per column from column 1 onward. It starts with the Class
        ' No. and Name widths, and each tool or criteria column adds 18 before the list is applied
        ' with xlSetColumnWidth.
        arrWidth.Clear()
        arrWidth.Add(10)
        arrWidth.Add(48.29)
        ' Three layouts follow. Part 1 shows each criterion's own max mark. Entry method "M" shows
        ' the highest grade point. Every other case is grade entry, with no max-mark row.
        If cboPart.Tag = gcnstPart1Id Then
            setCellValues(inStudShtName, "A" & xRow, Alphabet(toolColcnt - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True)
            ' A non-empty optional-subject name is shown in brackets after the subject in the
            ' second title row.
            If optsubname <> Nothing Then
                setCellValues(inStudShtName, "A" & xRow + 1, Alphabet(toolColcnt - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & subName & "(" & optsubname & ") (" & divName & ") " & gAcademicYearDesc, True)
            Else
                setCellValues(inStudShtName, "A" & xRow + 1, Alphabet(toolColcnt - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & subName & " (" & divName & ") " & gAcademicYearDesc, True)

            End If
            setCellValues(inStudShtName, "A" & xRow + 2, Alphabet(toolColcnt - 1) & xRow + 2, True, True, 13, True, "", True)
        ElseIf entryMethod = "M" Then
            setCellValues(inStudShtName, "A" & xRow, Alphabet(toolColcnt - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True)
            setCellValues(inStudShtName, "A" & xRow + 1, Alphabet(toolColcnt - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True)
            setCellValues(inStudShtName, "A" & xRow + 2, Alphabet(toolColcnt - 1) & xRow + 2, True, True, 13, True, "", True)
            xlSetColumnWidth(inStudShtName, 1, 15.86, 10, 48.29, 14.43, 11.86, 12)
        Else
            setCellValues(inStudShtName, "A" & xRow, Alphabet(toolColcnt - 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True)
            setCellValues(inStudShtName, "A" & xRow + 1, Alphabet(toolColcnt - 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True)
            setCellValues(inStudShtName, "A" & xRow + 2, Alphabet(toolColcnt - 1) & xRow + 2, True, True, 13, True, "", True)
            xlSetColumnWidth(inStudShtName, 1, 15.86, 10, 48.29, 14.43, 12)
            ' The grade lookup is needed only in the grade-entry layout.
            getGrade()
        End If

        ' All three layouts use header rows 4 to 6 (xRow+3 to xRow+5). Tool names go in row 4,
        ' criteria names in row 5 and maximums in row 6, so student data can start at row 7.
        If cboPart.Tag = gcnstPart1Id Then
            ' The tall row fits the tool names, which are rotated 90 degrees below.
            inStudShtName.Rows(xRow + 3).RowHeight = 76.5
            ' The key sheet gets only the admission-number heading, merged over the same three
            ' header rows. This keeps its rows aligned with the student sheet.
            setCellValues(inKeyShtName, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Admn No.", True)
            setCellValues(inStudShtName, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True)
            setCellValues(inStudShtName, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True)
            For rowcnt As Integer = 0 To dtTool.Rows.Count - 1
                ' Picks this tool's criteria by its id through a DataTable filter expression. An
                ' empty result means the tool is marked as a whole.
                dtCri = dtcriteriaList.Select("CourseSubjectTrialToolId=" & dtTool.Rows(rowcnt).Item("CourseSubjectTrialToolId"))
                If dtCri.Count > 0 Then  ''If the tool have write critearia
                    ' In Part 1 the tool name spans NoOfColumns columns. For example, with xCol 2
                    ' and NoOfColumns 3 it merges Alphabet(2) to Alphabet(4) in row 4.
                    setCellValues(inStudShtName, Alphabet(xCol) & xRow + 3, Alphabet(xCol + dtTool.Rows(rowcnt).Item("NoOfColumns") - 1) & xRow + 3, True, True, 11, True, dtTool.Rows(rowcnt).Item("ToolName"), True)
                    For colm As Integer = 0 To dtCri.Count - 1
                        ' A criterion with id -1 gets no header cell and no width entry. xCol
                        ' still moves on by the tool's full NoOfColumns afterwards.
                        If dtCri(colm).Item("CourseSubjectToolCriteriaId") <> -1 Then
                            setCellValues(inStudShtName, Alphabet(xCol + colm) & xRow + 4, Alphabet(xCol + colm) & xRow + 4, True, True, 11, True, dtCri(colm).Item("CriteriaName"), True)
                            setCellValues(inStudShtName, Alphabet(xCol + colm) & xRow + 5, Alphabet(xCol + colm) & xRow + 5, True, True, 11, True, dtCri(colm).Item("MaxMark"), True)
                            arrWidth.Add(18)
                            inStudShtName.Range(Alphabet(xCol + colm) & xRow + 3).Orientation = 90
                        End If
                    Next
                    xCol = xCol + dtTool.Rows(rowcnt).Item("NoOfColumns")
                Else '' else If the tool have not write critearia
                    ' A tool without criteria merges its name over rows 4 and 5, with its own
                    ' MaxMark in row 6.
                    setCellValues(inStudShtName, Alphabet(xCol) & xRow + 3, Alphabet(xCol) & xRow + 4, True, True, 11, True, dtTool.Rows(rowcnt).Item("ToolName"), True)
                    setCellValues(inStudShtName, Alphabet(xCol) & xRow + 5, Alphabet(xCol) & xRow + 5, True, True, 11, True, dtTool.Rows(rowcnt).Item("MaxMark"), True)
                    inStudShtName.Range(Alphabet(xCol) & xRow + 3).Orientation = 90
                    arrWidth.Add(18)
                    xCol = xCol + 1
                End If
            Next
            xlSetColumnWidth(inStudShtName, 1, arrWidth.ToArray)
        ElseIf entryMethod = "M" Then
            inStudShtName.Rows(xRow + 3).RowHeight = 76.5
            setCellValues(inKeyShtName, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Admn No.", True)
            setCellValues(inStudShtName, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True)
            setCellValues(inStudShtName, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True)
            For toolCnt As Integer = 0 To dtTool.Rows.Count - 1
                Dim selQry As String
                ' In the "M" layout every column's maximum is the highest GradePoint for the
                ' current gradeTypeId. It is read into the shared dt and written into row 6.
                selQry = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
                dt = getDataTable(selQry, conSchool)
                dtCri = dtcriteriaList.Select("CourseSubjectTrialToolId=" & dtTool.Rows(toolCnt).Item("CourseSubjectTrialToolId"))
                If dtCri.Count > 0 Then  ''If the tool have write critearia
                    ' Here the span comes from the number of matching criteria rather than
                    ' NoOfColumns. xCol also advances by dtCri.Count.
                    setCellValues(inStudShtName, Alphabet(xCol) & xRow + 3, Alphabet(xCol + dtCri.Count - 1) & xRow + 3, True, True, 11, True, dtTool.Rows(toolCnt).Item("ToolName"), True)
                    For colm As Integer = 0 To dtCri.Count - 1
                        setCellValues(inStudShtName, Alphabet(xCol + colm) & xRow + 4, Alphabet(xCol + colm) & xRow + 4, True, True, 11, True, dtCri(colm).Item("CriteriaName"), True)
                        setCellValues(inStudShtName, Alphabet(xCol + colm) & xRow + 5, Alphabet(xCol + colm) & xRow + 5, True, True, 11, True, dt.Rows(0).Item(0).ToString, True)
                        arrWidth.Add(18)
                        inStudShtName.Range(Alphabet(xCol + colm) & xRow + 3).Orientation = 90
                    Next
                    xCol = xCol + dtCri.Count
                Else '' else If the tool have not write critearia
                    setCellValues(inStudShtName, Alphabet(xCol) & xRow + 3, Alphabet(xCol) & xRow + 4, True, True, 11, True, dtTool.Rows(toolCnt).Item("ToolName"), True)
                    setCellValues(inStudShtName, Alphabet(xCol) & xRow + 5, Alphabet(xCol) & xRow + 5, True, True, 11, True, dt.Rows(0).Item(0).ToString, True)
                    inStudShtName.Range(Alphabet(xCol) & xRow + 3).Orientation = 90
                    arrWidth.Add(18)
                    xCol = xCol + 1
                End If
            Next
            xlSetColumnWidth(inStudShtName, 1, arrWidth.ToArray)
        Else
            inStudShtName.Rows(xRow + 3).RowHeight = 76.5
            setCellValues(inKeyShtName, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Admn No.", True)
            setCellValues(inStudShtName, "A" & xRow + 3, "A" & xRow + 5, True, True, 11, True, "Class No.", True)
            setCellValues(inStudShtName, "B" & xRow + 3, "B" & xRow + 5, True, True, 11, False, "Name", True)
            For rowcnt As Integer = 0 To dtTool.Rows.Count - 1
                dtCri = dtcriteriaList.Select("CourseSubjectTrialToolId=" & dtTool.Rows(rowcnt).Item("CourseSubjectTrialToolId"))
                If dtCri.Count > 0 Then  ''If the tool have write critearia
                    setCellValues(inStudShtName, Alphabet(xCol) & xRow + 3, Alphabet(xCol + dtCri.Count - 1) & xRow + 3, True, True, 11, True, dtTool.Rows(rowcnt).Item("ToolName"), True)
                    For colm As Integer = 0 To dtCri.Count - 1
                        ' Grade entry has no maximum row, so each criterion name is merged down
                        ' over rows 5 and 6.
                        setCellValues(inStudShtName, Alphabet(xCol + colm) & xRow + 4, Alphabet(xCol + colm) & xRow + 5, True, True, 11, True, dtCri(colm).Item("CriteriaName"), True)
                        arrWidth.Add(18)
                        inStudShtName.Range(Alphabet(xCol + colm) & xRow + 3).Orientation = 90
                    Next
                    xCol = xCol + dtCri.Count
                Else '' else If the tool have not write critearia
                    ' A tool without criteria in grade entry takes all three header rows.
                    setCellValues(inStudShtName, Alphabet(xCol) & xRow + 3, Alphabet(xCol) & xRow + 5, True, True, 11, True, dtTool.Rows(rowcnt).Item("ToolName"), True)
                    inStudShtName.Range(Alphabet(xCol) & xRow + 3).Orientation = 90
                    arrWidth.Add(18)
                    xCol = xCol + 1
                End If

            Next
            xlSetColumnWidth(inStudShtName, 1, arrWidth.ToArray)
        End If

        ' Student rows begin directly under the header rows 4 to 6.
        xRow = 7
        For rowcnt As Integer = 0 To dtStud.Rows.Count - 1

            'To display Admissionno in markupload
            setCellValues(inKeyShtName, "A" & xRow, "A" & xRow, False, False, 11, True, dtStud.Rows(rowcnt).Item("AdmissionNo").ToString, True)

            setCellValues(inStudShtName, "A" & xRow, "A" & xRow, False, False, 11, True, dtStud.Rows(rowcnt).Item("ClassNo").ToString, True)

            setCellValues(inStudShtName, "B" & xRow, "B" & xRow, False, False, 11, False, dtStud.Rows(rowcnt).Item("Name").ToString, True)

            ' With no earlier marks the sheet stays a blank entry template.
            If dtToolMarkDet.Rows.Count > 0 Then
                If cboPart.Tag = gcnstPart1Id Then
                    ' colorIndex restarts at 2, the same start as xCol. It advances once per value
                    ' written, so values land under the headers only when mark rows and criteria
                    ' rows arrive in the same order as the tool and criteria columns.
                    colorIndex = 2
                    For rowMark As Integer = 0 To dtToolMarkDet.Rows.Count - 1
                        ' Marks are matched to the student by AdmissionNo and to a tool by
                        ' CourseSubjectTrialToolId.
                        If dtToolMarkDet.Rows(rowMark).Item("AdmissionNo") = dtStud.Rows(rowcnt).Item("AdmissionNo") Then
                            For rowtool As Integer = 0 To dtTool.Rows.Count - 1
                                If dtToolMarkDet.Rows(rowMark).Item("CourseSubjectTrialToolId") = dtTool.Rows(rowtool).Item("CourseSubjectTrialToolId") Then
                                    ' A tool with NoOfColumns above 0 is filled from its criteria
                                    ' marks, linked through ToolEntryDetId. Otherwise the single
                                    ' ToolMark is written.
                                    If dtTool.Rows(rowtool).Item("NoOfColumns") > 0 Then
                                        For rowCriteria As Integer = 0 To dtCriteriaMarkDet.Rows.Count - 1
                                            If dtCriteriaMarkDet.Rows(rowCriteria).Item("ToolEntryDetId") = dtToolMarkDet.Rows(rowMark).Item("ToolEntryDetId") Then
                                                setCellValues(inStudShtName, Alphabet(colorIndex) & xRow, Alphabet(colorIndex) & xRow, False, False, 11, True, dtCriteriaMarkDet.Rows(rowCriteria).Item("CriteriaMark").ToString, True)
                                                colorIndex = colorIndex + 1
                                            End If
                                        Next
                                    Else
                                        setCellValues(inStudShtName, Alphabet(colorIndex) & xRow, Alphabet(colorIndex) & xRow, False, False, 11, True, dtToolMarkDet.Rows(rowMark).Item("ToolMark").ToString, True)
                                        colorIndex = colorIndex + 1
                                    End If
                                End If
                            Next
                        End If
                    Next
                ElseIf entryMethod = "M" Then
                    ' Same placement rules as the Part 1 block above, and it also writes
                    ' CriteriaMark and ToolMark.
                    colorIndex = 2
                    For rowMark As Integer = 0 To dtToolMarkDet.Rows.Count - 1
                        If dtToolMarkDet.Rows(rowMark).Item("AdmissionNo") = dtStud.Rows(rowcnt).Item("AdmissionNo") Then
                            For rowtool As Integer = 0 To dtTool.Rows.Count - 1
                                If dtToolMarkDet.Rows(rowMark).Item("CourseSubjectTrialToolId") = dtTool.Rows(rowtool).Item("CourseSubjectTrialToolId") Then
                                    If dtTool.Rows(rowtool).Item("NoOfColumns") > 0 Then

                                        For rowCriteria As Integer = 0 To dtCriteriaMarkDet.Rows.Count - 1
                                            If dtCriteriaMarkDet.Rows(rowCriteria).Item("ToolEntryDetId") = dtToolMarkDet.Rows(rowMark).Item("ToolEntryDetId") Then
                                                setCellValues(inStudShtName, Alphabet(colorIndex) & xRow, Alphabet(colorIndex) & xRow, False, False, 11, True, dtCriteriaMarkDet.Rows(rowCriteria).Item("CriteriaMark").ToString, True)
                                                colorIndex = colorIndex + 1
                                            End If
                                        Next
                                    Else
                                        setCellValues(inStudShtName, Alphabet(colorIndex) & xRow, Alphabet(colorIndex) & xRow, False, False, 11, True, dtToolMarkDet.Rows(rowMark).Item("ToolMark").ToString, True)
                                        colorIndex = colorIndex + 1
                                    End If
                                End If
                            Next
                        End If
                    Next
                Else
                    ' Grade entry fills the same cells from the CriteriaGrade and ToolGrade
                    ' columns instead of marks.
                    colorIndex = 2
                    For rowMark As Integer = 0 To dtToolMarkDet.Rows.Count - 1
                        If dtToolMarkDet.Rows(rowMark).Item("AdmissionNo") = dtStud.Rows(rowcnt).Item("AdmissionNo") Then
                            For rowtool As Integer = 0 To dtTool.Rows.Count - 1
                                If dtToolMarkDet.Rows(rowMark).Item("CourseSubjectTrialToolId") = dtTool.Rows(rowtool).Item("CourseSubjectTrialToolId") Then
                                    If dtTool.Rows(rowtool).Item("NoOfColumns") > 0 Then
                                        For rowCriteria As Integer = 0 To dtCriteriaMarkDet.Rows.Count - 1
                                            If dtCriteriaMarkDet.Rows(rowCriteria).Item("ToolEntryDetId") = dtToolMarkDet.Rows(rowMark).Item("ToolEntryDetId") Then
                                                setCellValues(inStudShtName, Alphabet(colorIndex) & xRow, Alphabet(colorIndex) & xRow, False, False, 11, True, dtCriteriaMarkDet.Rows(rowCriteria).Item("CriteriaGrade").ToString, True)
                                                colorIndex = colorIndex + 1
                                            End If
                                        Next
                                    Else
                                        setCellValues(inStudShtName, Alphabet(colorIndex) & xRow, Alphabet(colorIndex) & xRow, False, False, 11, True, dtToolMarkDet.Rows(rowMark).Item("ToolGrade").ToString, True)
                                        colorIndex = colorIndex + 1
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End If
            ' After the last student, xRow is one past the last written row.
            xRow = xRow + 1
        Next
        ' Lines are drawn from header row 4 down to xRow-1, which is the last student row. With no
        ' students that is row 6, the last header row, and the drawing runs across to the final
        ' xCol.
        xlDrawLines(inStudShtName, 4, xRow - 1, 1, xCol, 1, True, True, True, True, True, True, , 2)

        ' Both sheets get identical A4 print settings, centred on the page.
        With inStudShtName.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        With inKeyShtName.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        Try
            Dim worksheetsList As New List(Of String)
            For Each wind As Object In appXL.Sheets
                Exit For
            Next

            ' Each level of the output folder chain is created if it is absent, so SaveAs below
            ' always has an existing folder.
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN") Then FileIO.FileSystem.CreateDirectory("C:\SCPRN")
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB") Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB")
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markUpload") Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markUpload")

            movedXFile = "C:\SCPRN\TOWEB\RALLEREL\markUpload"

            ' '/' in a name would be read as a folder separator in the file path. '&' would split
            ' the query string passed to toWeb. Both are replaced before the names are used.
            subName = subName.Replace("&", "And")
            subName = subName.Replace("/", "-")
            If optsubname <> Nothing Then
                optsubname = optsubname.Replace("&", "And")
                optsubname = optsubname.Replace("/", "-")
            End If
            assessmentName = assessmentName.Replace("&", "And")
            assessmentName = assessmentName.Replace("/", "-")

            ' The file name is division_subject_term_assessment_criteria.xlsx. The subject part is
            ' the optional-subject name when one exists. criteria is a shared field that is not
            ' set in this method.
            If optsubname <> Nothing Then

                ' Dir returns an empty string when the file is absent. An earlier file is deleted
                ' so that SaveAs writes to a path that is free.
                If Dir(movedXFile & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", FileAttribute.Normal) <> "" Then
                    Kill(movedXFile & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                End If
                inStudShtName.SaveAs(movedXFile & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                ' The saved file is reopened before clearExcelObjects releases the application,
                ' workbook and both sheets. This happens before toWeb receives the path.
                wbXl = appXL.Workbooks.Open(movedXFile & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", False, False)
                clearExcelObjects(appXL, wbXl, inStudShtName, inKeyShtName, misValue, Nothing)
                toWeb("Mark Entry Upload", movedXFile & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", "&EntryType=3&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & optsubname & "&Term=" & termName & "&Assessment=" & assessmentName)

                ' The local copy is removed once toWeb has returned.
                If Dir(movedXFile & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", FileAttribute.Normal) <> "" Then
                    Kill(movedXFile & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                End If
            Else
                ' Same save, release, send and delete sequence as above, named with subName.
                If Dir(movedXFile & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", FileAttribute.Normal) <> "" Then
                    Kill(movedXFile & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                End If
                inStudShtName.SaveAs(movedXFile & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                wbXl = appXL.Workbooks.Open(movedXFile & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", False, False)
                clearExcelObjects(appXL, wbXl, inStudShtName, inKeyShtName, misValue, Nothing)
                toWeb("Mark Entry Upload", movedXFile & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", "&EntryType=3&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & subName & "&Term=" & termName & "&Assessment=" & assessmentName)
                If Dir(movedXFile & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx", FileAttribute.Normal) <> "" Then
                    Kill(movedXFile & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & criteria & ".xlsx")
                End If
            End If
            ' Counted only when saving and sending complete without an exception.
            uploadCount = uploadCount + 1
        Catch ex As Exception
            ' On failure the Excel objects are still released, so the started Excel instance does
            ' not stay open. The message goes to errorTrap, and uploadCount is left unchanged.
            clearExcelObjects(appXL, wbXl, inStudShtName, inKeyShtName, misValue, Nothing)
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

#End Region
End Class
