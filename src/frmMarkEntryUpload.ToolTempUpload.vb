Imports Microsoft.Office.Interop
Imports System.Drawing.Color
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds an Excel workbook of tool-wise marks or grades for the chosen trial and passes the
    ''' saved file to toWeb, then deletes the local copy. dtStud supplies one row per student
    ''' (AdmissionNo, ClassNo, Name). dtToolMarkDetails supplies one row per student and tool
    ''' (AdmissionNo, CourseSubjectTrialToolId, ToolMark or ToolGradeName, Attendance).
    ''' TempCouSubTrTool and transObj are only forwarded to getCourseSubjectTrialTools.
    ''' </summary>
    Private Sub toolTempUpload(dtStud As DataTable, dtToolMarkDetails As DataTable, TempCouSubTrTool As String, _
                               Optional transObj As System.Data.OleDb.OleDbTransaction = Nothing)
        Dim xlWs As Excel.Worksheet
        Dim xlWSGr As Excel.Worksheet
        Dim strSQL As String
        Dim ColNo As Integer
        Dim xlSheets As Excel.Sheets
        Dim missing As Object = System.Reflection.Missing.Value
        Dim Col As List(Of Double)
        Dim SubFolderPath As String
        Dim xCol As Integer

        ' Cleared before the lookups below, so a name that a lookup does not set stays Nothing
        ' instead of keeping a value from an earlier upload.
        divName = Nothing
        subName = Nothing
        optsubname = Nothing
        termName = Nothing
        assessmentName = Nothing

        ' A new Excel instance and workbook are created on each call; clearExcelObjects releases
        ' them on both the success path and the error path.
        appXL = CreateObject("Excel.Application", "")
        wbXl = appXL.Workbooks.Add(Type.Missing)
        xlSheets = wbXl.Worksheets
        Dim i As Integer
        ' Count is read once when the loop starts, so sheet 1 is deleted Count - 1 times and
        ' exactly one sheet is left. Excel will not delete the last sheet of a workbook.
        For i = 1 To xlSheets.Count - 1
            xlSheets(1).Delete()
        Next
        ' Each Add inserts before the current first sheet, so the final order is xlWSGr, then
        ' xlWs, then the leftover sheet.
        xlWs = xlSheets.Add(xlSheets(1), Type.Missing, Type.Missing, Type.Missing)
        xlWSGr = xlSheets.Add(xlSheets(1), Type.Missing, Type.Missing, Type.Missing)

        xlWs.Cells.Font.Name = "Cambria"
        xlWSGr.Cells.Font.Name = "Cambria"
        SubFolderPath = My.Application.Info.DirectoryPath
        ' Column widths are collected in order from column A: 10 for Class No. and 48.29 for Name.
        ' The layout branches below append the rest.
        Col = New List(Of Double)
        xRow = 1
        Col.Clear()
        Col.Add(10)
        Col.Add(48.29)

        ' These lookups run before any header text is built, because the title rows below read
        ' subName, divName, optsubname and the trial text.
        getPartId(Nothing)
        getSubName()
        getTermName()
        getAssessmentName()
        getDivName()
        getMaxMark()

        ' The optional-subject name is fetched only when optSubId is positive. It later replaces
        ' subName in the title, the file name and the upload query.
        If optSubId > 0 Then
            getOptSubName()
        Else
            optsubname = Nothing
        End If

        ' dttool is read only after this call. Its row count sets how many tool columns the sheet
        ' gets and how wide the merged title rows are.
        getCourseSubjectTrialTools(TempCouSubTrTool, transObj)

        ' There are three layouts. Part 1 has an Attendance column and a max-mark row per tool.
        ' The other parts use entryMethod "M" for marks, and any other value for grades.
        If cboPart.Tag = gcnstPart1Id Then
            ' Rows 1 to 3 hold the school name, the trial/subject title and a blank row, merged
            ' across the table width. For Part 1, with 4 tools, the span ends at Alphabet(6).
            setCellValues(xlWs, "A" & xRow, Alphabet(dttool.Rows.Count + 2) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string, so an empty optional-subject name counts as none.
            If optsubname = Nothing Then
                setCellValues(xlWs, "A" & xRow + 1, Alphabet(dttool.Rows.Count + 2) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & subName & " (" & divName & ") " & gAcademicYearDesc, True, False)
            Else
                setCellValues(xlWs, "A" & xRow + 1, Alphabet(dttool.Rows.Count + 2) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & subName & "(" & optsubname & ") (" & divName & ") " & gAcademicYearDesc, True, False)
            End If
            setCellValues(xlWs, "A" & xRow + 2, Alphabet(dttool.Rows.Count + 2) & xRow + 2, True, True, 13, True, "", True, False)
        Else
            If entryMethod = "M" Then
                setCellValues(xlWs, "A" & xRow, Alphabet(dttool.Rows.Count + 2) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
                setCellValues(xlWs, "A" & xRow + 1, Alphabet(dttool.Rows.Count + 2) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
                setCellValues(xlWs, "A" & xRow + 2, Alphabet(dttool.Rows.Count + 2) & xRow + 2, True, True, 13, True, "", True, False)
                ' These fixed widths are set first. The list-based width call further down is
                ' applied to the same sheet afterwards.
                xlSetColumnWidth(xlWs, 1, 15.86, 10, 48.29, 14.43, 11.86, 12)
            Else
                ' In grade mode the title span is one column narrower (tool count + 1) than in
                ' mark mode (tool count + 2).
                setCellValues(xlWs, "A" & xRow, Alphabet(dttool.Rows.Count + 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
                setCellValues(xlWs, "A" & xRow + 1, Alphabet(dttool.Rows.Count + 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
                setCellValues(xlWs, "A" & xRow + 2, Alphabet(dttool.Rows.Count + 1) & xRow + 2, True, True, 13, True, "", True, False)
                xlSetColumnWidth(xlWs, 1, 15.86, 10, 48.29, 14.43, 12)
                ' getGrade is called only in grade mode, the one layout whose cells are filled
                ' from ToolGradeName.
                getGrade(Nothing)
            End If
        End If


        ' Column headers use rows 4 and 5 (xRow + 3 and xRow + 4). Row 4 is heightened to 76.5 so
        ' that tool names rotated to 90 degrees fit.
        If cboPart.Tag = gcnstPart1Id Then
            xlWs.Rows(xRow + 3).RowHeight = 76.5
            ' Admission numbers go on the separate sheet xlWSGr, in the same rows as the visible
            ' data. Row r on both sheets therefore refers to the same student.
            setCellValues(xlWSGr, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Admn No.", True, False)
            setCellValues(xlWs, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Class No.", True, False)
            setCellValues(xlWs, "B" & xRow + 3, "B" & xRow + 4, True, True, 11, False, "Name", True, False)
            setCellValues(xlWs, "C" & xRow + 3, "C" & xRow + 4, True, True, 11, True, "Attendance", True, False)
            ' The Attendance column width comes before the tool widths, so with 3 tools the list
            ' becomes 10, 48.29, 13.71, 18, 18, 18.
            Col.Add(13.71)
            ' Tool i goes to column index i + 3, after Class No., Name and Attendance. Row 4 holds
            ' its name and row 5 its MaxMark in blue.
            For i = 0 To dttool.Rows.Count - 1
                setCellValues(xlWs, Alphabet(i + 3) & xRow + 3, Alphabet(i + 3) & xRow + 3, True, True, 11, True, dttool.Rows(i).Item("ToolName").ToString, True, False)
                setCellValues(xlWs, Alphabet(i + 3) & xRow + 4, Alphabet(i + 3) & xRow + 4, True, True, 11, True, dttool.Rows(i).Item("MaxMark").ToString, True, False)
                xlWs.Range(Alphabet(i + 3) & xRow + 3).Orientation = 90
                xlWs.Range(Alphabet(i + 3) & xRow + 4).Font.Color = ColorTranslator.ToOle(System.Drawing.Color.Blue)
                Col.Add(18)
            Next
            ' Widths are applied from column 1 in list order, so the list must match the column
            ' layout built above.
            xlSetColumnWidth(xlWs, 1, Col.ToArray)
        Else
            If entryMethod = "M" Then
                xlWs.Rows(xRow + 3).RowHeight = 76.5
                setCellValues(xlWSGr, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Admn No.", True, False)
                setCellValues(xlWs, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Class No.", True, False)
                setCellValues(xlWs, "B" & xRow + 3, "B" & xRow + 4, True, True, 11, False, "Name", True, False)
                ' In mark mode every tool shows the same maximum: the highest GradePoint for
                ' gradeTypeId, read from the first cell of the result.
                strSQL = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
                dt = getDataTable(strSQL, conSchool, Nothing)
                For i = 0 To dttool.Rows.Count - 1
                    setCellValues(xlWs, Alphabet(i + 2) & xRow + 3, Alphabet(i + 2) & xRow + 3, True, True, 11, True, dttool.Rows(i).Item("ToolName").ToString, True, False)
                    ' Tool columns start at index i + 2 here because there is no Attendance
                    ' column.
                    setCellValues(xlWs, Alphabet(i + 2) & xRow + 4, Alphabet(i + 2) & xRow + 4, True, True, 11, True, dt.Rows(0).Item(0).ToString, True, False)
                    xlWs.Range(Alphabet(i + 2) & xRow + 3).Orientation = 90
                    xlWs.Range(Alphabet(i + 2) & xRow + 4).Font.Color = ColorTranslator.ToOle(System.Drawing.Color.Blue)
                    Col.Add(18)
                Next
                xlSetColumnWidth(xlWs, 1, Col.ToArray)
            Else
                ' In grade mode no maximum row is written; each tool name is merged down across
                ' rows 4 and 5.
                xlWs.Rows(xRow + 3).RowHeight = 76.5
                setCellValues(xlWSGr, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Admn No.", True, False)
                setCellValues(xlWs, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Class No.", True, False)
                setCellValues(xlWs, "B" & xRow + 3, "B" & xRow + 4, True, True, 11, False, "Name", True, False)
                For i = 0 To dttool.Rows.Count - 1
                    setCellValues(xlWs, Alphabet(i + 2) & xRow + 3, Alphabet(i + 2) & xRow + 4, True, True, 11, True, dttool.Rows(i).Item("ToolName").ToString, True, False)
                    xlWs.Range(Alphabet(i + 2) & xRow + 3).Orientation = 90
                    Col.Add(18)
                Next
                xlSetColumnWidth(xlWs, 1, Col.ToArray)
            End If
        End If

        ' Student data starts at row 6, just below the two header rows, with student i on row 6 +
        ' i.
        xRow = 6
        For i = 0 To dtStud.Rows.Count - 1
            setCellValues(xlWSGr, "A" & xRow + i, "A" & xRow + i, False, False, 11, True, dtStud.Rows(i).Item("AdmissionNo").ToString, True, False)
            setCellValues(xlWs, "A" & xRow + i, "A" & xRow + i, False, False, 11, True, dtStud.Rows(i).Item("ClassNo").ToString, True, False)
            setCellValues(xlWs, "B" & xRow + i, "B" & xRow + i, False, False, 11, False, dtStud.Rows(i).Item("Name").ToString, True, False)
            ' Part 1 students default to "P" for attendance; a matching detail row then overwrites
            ' it.
            If cboPart.Tag = gcnstPart1Id Then
                setCellValues(xlWs, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, "P", True, False)
            End If
            ' Every detail row is scanned for every student, so the cost is students × detail rows
            ' × tools. If a student has several matching rows, each one rewrites Attendance and
            ' the last one wins.
            For xCol = 0 To dtToolMarkDetails.Rows.Count - 1
                ' Rows are matched on AdmissionNo, not ClassNo, so dtStud and dtToolMarkDetails
                ' must use the same admission numbers.
                If dtToolMarkDetails.Rows(xCol).Item("AdmissionNo") = dtStud.Rows(i).Item("AdmissionNo") Then
                    If cboPart.Tag = gcnstPart1Id Then
                        setCellValues(xlWs, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, dtToolMarkDetails.Rows(xCol).Item("Attendance").ToString, True, False)
                    End If
                    If cboPart.Tag = gcnstPart1Id Then
                        ColNo = 3
                        ' ColNo advances on every tool, whether it matched or not, so a mark lands
                        ' in the column of its tool's position in dttool. A detail row whose tool
                        ' is not in dttool writes nothing.
                        For xToolCol = 0 To dttool.Rows.Count - 1
                            If dtToolMarkDetails.Rows(xCol).Item("CourseSubjectTrialToolId") = dttool.Rows(xToolCol).Item("CourseSubjectTrialToolId") Then
                                setCellValues(xlWs, Alphabet(ColNo) & xRow + i, Alphabet(ColNo) & xRow + i, False, False, 11, True, dtToolMarkDetails.Rows(xCol).Item("ToolMark").ToString, True, False)
                            End If
                            ColNo += 1
                        Next
                    Else
                        ' Mark mode writes ToolMark and grade mode writes ToolGradeName. Both
                        ' start at column index 2.
                        If entryMethod = "M" Then
                            ColNo = 2
                            For xToolCol = 0 To dttool.Rows.Count - 1
                                If dtToolMarkDetails.Rows(xCol).Item("CourseSubjectTrialToolId") = dttool.Rows(xToolCol).Item("CourseSubjectTrialToolId") Then
                                    setCellValues(xlWs, Alphabet(ColNo) & xRow + i, Alphabet(ColNo) & xRow + i, False, False, 11, True, dtToolMarkDetails.Rows(xCol).Item("ToolMark").ToString, True, False)
                                End If
                                ColNo += 1
                            Next
                        Else
                            ColNo = 2
                            For xToolCol = 0 To dttool.Rows.Count - 1
                                If dtToolMarkDetails.Rows(xCol).Item("CourseSubjectTrialToolId") = dttool.Rows(xToolCol).Item("CourseSubjectTrialToolId") Then
                                    setCellValues(xlWs, Alphabet(ColNo) & xRow + i, Alphabet(ColNo) & xRow + i, False, False, 11, True, dtToolMarkDetails.Rows(xCol).Item("ToolGradeName").ToString, True, False)
                                End If
                                ColNo += 1
                            Next
                        End If
                    End If
                End If
            Next
        Next

        ' Borders run from header row 4 to the last student row, 4 + count + 1. With 30 students,
        ' rows 6 to 35 hold data and the grid covers rows 4 to 35.
        xRow = 4
        If cboPart.Tag = gcnstPart1Id Then
            ' The grid is as wide as the data: tool count + 3 columns for Part 1, and tool count +
            ' 2 for the other layouts.
            xlDrawLines(xlWs, xRow, xRow + dtStud.Rows.Count + 1, 1, dttool.Rows.Count + 3, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        Else
            If entryMethod = "M" Then
                xlDrawLines(xlWs, xRow, xRow + dtStud.Rows.Count + 1, 1, dttool.Rows.Count + 2, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
            Else
                xlDrawLines(xlWs, xRow, xRow + dtStud.Rows.Count + 1, 1, dttool.Rows.Count + 2, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
            End If
        End If


        ' Both sheets get the same A4, centred, no-gridline print setup.
        With xlWs.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        With xlWSGr.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        ' Errors from here on are handed to errorTrap, after the Excel objects are released, so
        ' uploadCount is not incremented for a failed file.
        Try
            Dim workSheets As New List(Of String)
            For Each item As Object In appXL.Sheets
                Exit For
            Next
            ' Makes sure the export folder chain exists before SaveAs writes into it.
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN")
            End If
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB")
            End If
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
            End If
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markUpload") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markUpload")
            End If
            SubFolderPath = "C:\SCPRN\TOWEB\RALLEREL\markUpload"
            ' "&" and "/" are replaced in subName, optsubname and assessmentName. These names go
            ' into both the file name and the query string, where those characters would break the
            ' path or the parameters.
            subName = subName.Replace("&", "And")
            subName = subName.Replace("/", "-")
            If Not optsubname = Nothing Then
                optsubname = optsubname.Replace("&", "And")
                optsubname = optsubname.Replace("/", "-")
            End If
            assessmentName = assessmentName.Replace("&", "And")
            assessmentName = assessmentName.Replace("/", "-")
            Dim missing1 As Object = System.Type.Missing
            Dim missing2 As Object = System.Type.Missing
            ' When an optional subject is set, its name takes the subject's place in the file name
            ' and in SubjectName. The two branches otherwise do the same steps.
            If Not optsubname = Nothing Then
                ' An existing file of the same name is deleted first, so SaveAs writes a new file
                ' instead of meeting one already there.
                If Dir(SubFolderPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx") <> "" Then
                    Kill(SubFolderPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")
                End If
                ' The file name is division_subject_term_assessment_tool.xlsx. The same expression
                ' is rebuilt for every later step, so all of them must stay identical.
                xlWs.SaveAs(SubFolderPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", missing, missing, missing, missing, missing, missing, missing, missing, missing)
                wbXl = appXL.Workbooks.Open(SubFolderPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", False, False, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing)
                ' Excel is released before toWeb is called, so the saved file is no longer held
                ' open by this instance.
                clearExcelObjects(appXL, wbXl, xlWs, xlWSGr, missing, Nothing)
                ' The upload passes entry type 2, the user's credentials and the division,
                ' subject, term and assessment as query parameters after the file path.
                toWeb("Mark Entry Upload", SubFolderPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", "&EntryType=2&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & optsubname & "&Term=" & termName & "&Assessment=" & assessmentName)
                ' The local copy is removed after the upload call, so only a transient file is
                ' left in the folder.
                If Dir(SubFolderPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx") <> "" Then
                    Kill(SubFolderPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")
                End If
            Else
                If Dir(SubFolderPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx") <> "" Then
                    Kill(SubFolderPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")
                End If
                xlWs.SaveAs(SubFolderPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", missing, missing, missing, missing, missing, missing, missing, missing, missing)
                wbXl = appXL.Workbooks.Open(SubFolderPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", False, False, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing, missing)
                clearExcelObjects(appXL, wbXl, xlWs, xlWSGr, missing, Nothing)
                toWeb("Mark Entry Upload", SubFolderPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", "&EntryType=2&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & subName & "&Term=" & termName & "&Assessment=" & assessmentName)
                If Dir(SubFolderPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx") <> "" Then
                    Kill(SubFolderPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")
                End If
            End If
            ' Counts only the files that reached the end of the save-and-upload steps without an
            ' exception.
            uploadCount = uploadCount + 1
        Catch ex As Exception
            ' Excel objects are released before the error is reported, so a failed upload does not
            ' leave the instance held by this method.
            clearExcelObjects(appXL, wbXl, xlWs, xlWSGr, missing, Nothing)
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
End Class
