Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a per-tool mark sheet for one class and subject, saves it as .xlsx under
    ''' C:\SCPRN\TOWEB\RALLEREL\markUpload, passes it to toWeb with EntryType=2 and then deletes the
    ''' local file. dtStud supplies one row per student (AdmissionNo, ClassNo, Name), and
    ''' dtToolMarkDetails supplies existing values keyed by AdmissionNo and
    ''' CourseSubjectTrialToolId. The layout depends first on whether cboPart.Tag is the Part 1 id
    ''' and then on entryMethod. That three-way choice is repeated for titles, headers, cell values
    ''' and borders, so a change to one branch usually needs matching changes in the others.
    ''' </summary>
    Private Sub toolUpload(dtStud As DataTable, dtToolMarkDetails As DataTable, Optional transObj As OleDb.OleDbTransaction = Nothing)
        Dim strSQL As String,
       hdr As Boolean,
       bgCol As Int32

        ' These names are shared with trialUpload and are cleared here, so only the getters below
        ' fill them for this run.
        divName = Nothing
        subName = Nothing
        optsubname = Nothing
        termName = Nothing
        assessmentName = Nothing
        Dim misvalue As Object = System.Reflection.Missing.Value
        Dim wsXl, wsXlAbs As Excel.Worksheet

        ' The first Try releases Excel through clearExcelObjects and rethrows, so a failure while
        ' building the sheet reaches the caller. Failures while saving and uploading are reported
        ' through errorTrap instead.
        appXL = CreateObject("Excel.Application")
        Try
        wbXl = appXL.Workbooks.Add
        Dim wsXlSheets As Excel.Sheets
        wsXlSheets = wbXl.Worksheets
        ' This loop always deletes the first sheet and leaves one default sheet. Each Add then
        ' inserts before the current first sheet, so wsXlAbs ends up first, wsXl second and the
        ' leftover default sheet last.
        For ws = 1 To wsXlSheets.Count - 1
            wsXlSheets(1).Delete()
        Next
        wsXl = wsXlSheets.Add(wsXlSheets(1))
        wsXlAbs = wsXlSheets.Add(wsXlSheets(1))
        wsXl.Cells.Font.Name = "Cambria"
        wsXlAbs.Cells.Font.Name = "Cambria"

        Dim appPath As String = My.Application.Info.DirectoryPath
        Dim dwidth As New List(Of Double)

        ' Row 1 anchors the three title rows (1 to 3) and the two header rows (4 and 5); student
        ' rows start at 6 further down.
        xRow = 1
        dwidth.Clear()
        ' These are the widths of the fixed Class No. (10) and Name (48.29) columns. Part 1 adds
        ' 13.71 for Attendance, every branch adds 18 per tool, and the list is applied from column
        ' 1.
        dwidth.Add(10)
        dwidth.Add(48.29)
        ' The titles and file name use these getters' results, and every later step iterates
        ' dttool after getCourseSubjectTrialTools, so these calls must come before any cell is
        ' written.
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
        getCourseSubjectTrialTools(Nothing, transObj)

        'Adding Excel Header
        If cboPart.Tag = gcnstPart1Id Then
            ' Part 1 is tested before entryMethod, so entryMethod shapes the sheet only outside
            ' Part 1. Here the titles run from A to Alphabet(tool count + 2). With 4 tools that is
            ' Alphabet(6), the same index as the last tool column, Alphabet(m + 3) for m = 3.
            setCellValues(wsXl, "A" & xRow, Alphabet(dttool.Rows.Count + 2) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            ' When an optional subject name is present, the second title line shows it in brackets
            ' after subName.
            If optsubname = Nothing Then
                setCellValues(wsXl, "A" & xRow + 1, Alphabet(dttool.Rows.Count + 2) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & subName & " (" & divName & ") " & gAcademicYearDesc, True, False)
            Else
                setCellValues(wsXl, "A" & xRow + 1, Alphabet(dttool.Rows.Count + 2) & xRow + 1, True, True, 13, True, cboTrial.Text & " - " & subName & "(" & optsubname & ") (" & divName & ") " & gAcademicYearDesc, True, False)
            End If
            setCellValues(wsXl, "A" & xRow + 2, Alphabet(dttool.Rows.Count + 2) & xRow + 2, True, True, 13, True, "", True, False)
        ElseIf entryMethod = "M" Then
            setCellValues(wsXl, "A" & xRow, Alphabet(dttool.Rows.Count + 2) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(wsXl, "A" & xRow + 1, Alphabet(dttool.Rows.Count + 2) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
            setCellValues(wsXl, "A" & xRow + 2, Alphabet(dttool.Rows.Count + 2) & xRow + 2, True, True, 13, True, "", True, False)
            xlSetColumnWidth(wsXl, 1, {15.86, 10, 48.29, 14.43, 11.86, 12})
        Else
            setCellValues(wsXl, "A" & xRow, Alphabet(dttool.Rows.Count + 1) & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True, False)
            setCellValues(wsXl, "A" & xRow + 1, Alphabet(dttool.Rows.Count + 1) & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & divName & ") " & gAcademicYearDesc, True, False)
            setCellValues(wsXl, "A" & xRow + 2, Alphabet(dttool.Rows.Count + 1) & xRow + 2, True, True, 13, True, "", True, False)
            xlSetColumnWidth(wsXl, 1, {15.86, 10, 48.29, 14.43, 12})
            ' getGrade is called only on this path, outside Part 1 with an entryMethod other than
            ' M.
            getGrade(Nothing)
        End If
        Dim i As Integer

        If cboPart.Tag = gcnstPart1Id Then
            ' Row 4 holds the tool names turned to 90 degrees, so it is made tall, and row 5 shows
            ' each tool's MaxMark in blue.
            wsXl.Rows(xRow + 3).RowHeight = 76.5

            ' The other sheet only gets the Admn No. heading. Its column A is filled on the same
            ' rows as the entry sheet, so the row number is the only link between a student's
            ' admission number and their marks.
            setCellValues(wsXlAbs, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Admn No.", True, False)
            setCellValues(wsXl, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Class No.", True, False)
            setCellValues(wsXl, "B" & xRow + 3, "B" & xRow + 4, True, True, 11, False, "Name", True, False)
            setCellValues(wsXl, "C" & xRow + 3, "C" & xRow + 4, True, True, 11, True, "Attendance", True, False)

            dwidth.Add(13.71)
            ' Tool m goes to Alphabet(m + 3), after Class No., Name and Attendance; the value loop
            ' below uses the same offset through j = 3.
            For m = 0 To dttool.Rows.Count - 1
                setCellValues(wsXl, Alphabet(m + 3) & xRow + 3, Alphabet(m + 3) & xRow + 3, True, True, 11, True, dttool.Rows(m).Item("ToolName").ToString, True, False)
                setCellValues(wsXl, Alphabet(m + 3) & xRow + 4, Alphabet(m + 3) & xRow + 4, True, True, 11, True, dttool.Rows(m).Item("MaxMark").ToString, True, False)
                wsXl.Range(Alphabet(m + 3) & xRow + 3).Orientation = 90
                wsXl.Range(Alphabet(m + 3) & xRow + 4).Font.Color = ColorTranslator.ToOle(Drawing.Color.Blue)
                dwidth.Add(18)
            Next
            xlSetColumnWidth(wsXl, 1, dwidth.ToArray)
        ElseIf entryMethod = "M" Then
            wsXl.Rows(xRow + 3).RowHeight = 76.5
            setCellValues(wsXlAbs, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Admn No.", True, False)
            setCellValues(wsXl, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Class No.", True, False)
            setCellValues(wsXl, "B" & xRow + 3, "B" & xRow + 4, True, True, 11, False, "Name", True, False)
            ' In the mark method, every tool's second header row shows the same value: the highest
            ' GradePoint for gradeTypeId in USAGradeMaster, not the tool's own MaxMark.
            strSQL = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
            dt = getDataTable(strSQL, conSchool, Nothing)
            ' Tools start one index earlier here, at Alphabet(m + 2), because there is no
            ' Attendance column.
            For m = 0 To dttool.Rows.Count - 1
                setCellValues(wsXl, Alphabet(m + 2) & xRow + 3, Alphabet(m + 2) & xRow + 3, True, True, 11, True, dttool.Rows(m).Item("ToolName").ToString, True, False)
                setCellValues(wsXl, Alphabet(m + 2) & xRow + 4, Alphabet(m + 2) & xRow + 4, True, True, 11, True, dt.Rows(0).Item(0).ToString, True, False)
                wsXl.Range(Alphabet(m + 2) & xRow + 3).Orientation = 90
                wsXl.Range(Alphabet(m + 2) & xRow + 4).Font.Color = ColorTranslator.ToOle(Drawing.Color.Blue)
                dwidth.Add(18)
            Next
            xlSetColumnWidth(wsXl, 1, dwidth.ToArray)
        Else
            wsXl.Rows(xRow + 3).RowHeight = 76.5
            setCellValues(wsXlAbs, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Admn No.", True, False)
            setCellValues(wsXl, "A" & xRow + 3, "A" & xRow + 4, True, True, 11, True, "Class No.", True, False)
            setCellValues(wsXl, "B" & xRow + 3, "B" & xRow + 4, True, True, 11, False, "Name", True, False)
            For m = 0 To dttool.Rows.Count - 1
                ' In the grade method, each tool name covers rows 4 and 5, since no maximum is
                ' shown.
                setCellValues(wsXl, Alphabet(m + 2) & xRow + 3, Alphabet(m + 2) & xRow + 4, True, True, 11, True, dttool.Rows(m).Item("ToolName").ToString, True, False)
                wsXl.Range(Alphabet(m + 2) & xRow + 3).Orientation = 90
                dwidth.Add(18)
            Next
            xlSetColumnWidth(wsXl, 1, dwidth.ToArray)
        End If

        ' Student i goes to row 6 + i on both sheets; for example, the third student (i = 2) goes
        ' to row 8.
        xRow = 6
        Dim j, k As Integer
        For i = 0 To dtStud.Rows.Count - 1
            setCellValues(wsXlAbs, "A" & xRow + i, "A" & xRow + i, False, False, 11, True, dtStud.Rows(i).Item("AdmissionNo").ToString, True, False)
            setCellValues(wsXl, "A" & xRow + i, "A" & xRow + i, False, False, 11, True, dtStud.Rows(i).Item("ClassNo").ToString, True, False)
            setCellValues(wsXl, "B" & xRow + i, "B" & xRow + i, False, False, 11, False, dtStud.Rows(i).Item("Name").ToString, True, False)

            If cboPart.Tag = gcnstPart1Id Then
                ' Every Part 1 student starts as P. A matching detail row overwrites it, and when
                ' several rows match, the last one's Attendance remains.
                setCellValues(wsXl, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, "P", True, False)
            End If
            ' For each student, all detail rows are scanned, and for each row with the same
            ' AdmissionNo all tools are scanned. The work therefore grows with students × detail
            ' rows × tools.
            For k = 0 To dtToolMarkDetails.Rows.Count - 1
                If dtToolMarkDetails.Rows(k).Item("AdmissionNo") = dtStud.Rows(i).Item("AdmissionNo") Then
                    If cboPart.Tag = gcnstPart1Id Then
                        setCellValues(wsXl, "C" & xRow + i, "C" & xRow + i, False, False, 11, True, dtToolMarkDetails.Rows(k).Item("Attendance").ToString, True, False)
                    End If
                    If cboPart.Tag = gcnstPart1Id Then
                        ' j is the column index and rises with m whether or not the tool matches,
                        ' so a value lands in its own tool's column. For example, a Part 1 detail
                        ' row for the tool at m = 1 is written to Alphabet(4).
                        j = 3
                        For m = 0 To dttool.Rows.Count - 1
                            If dtToolMarkDetails.Rows(k).Item("CourseSubjectTrialToolId") = dttool.Rows(m).Item("CourseSubjectTrialToolId") Then
                                setCellValues(wsXl, Alphabet(j) & xRow + i, Alphabet(j) & xRow + i, False, False, 11, True, dtToolMarkDetails.Rows(k).Item("ToolMark").ToString, True, False)
                            End If
                            j = j + 1
                        Next
                    ElseIf entryMethod = "M" Then
                        j = 2
                        For m = 0 To dttool.Rows.Count - 1
                            If dtToolMarkDetails.Rows(k).Item("CourseSubjectTrialToolId") = dttool.Rows(m).Item("CourseSubjectTrialToolId") Then
                                setCellValues(wsXl, Alphabet(j) & xRow + i, Alphabet(j) & xRow + i, False, False, 11, True, dtToolMarkDetails.Rows(k).Item("ToolMark").ToString, True, False)
                            End If
                            j = j + 1
                        Next
                    Else
                        j = 2
                        For m = 0 To dttool.Rows.Count - 1
                            If dtToolMarkDetails.Rows(k).Item("CourseSubjectTrialToolId") = dttool.Rows(m).Item("CourseSubjectTrialToolId") Then
                                ' The grade method writes ToolGradeName where the other branches
                                ' write ToolMark.
                                setCellValues(wsXl, Alphabet(j) & xRow + i, Alphabet(j) & xRow + i, False, False, 11, True, dtToolMarkDetails.Rows(k).Item("ToolGradeName").ToString, True, False)
                            End If
                            j = j + 1
                        Next
                    End If
                End If
            Next
        Next
        ' The borders cover rows 4 through 4 + students + 1. With 30 students that is row 35,
        ' which is the last student row (6 + 29); Part 1 passes a column count one larger for
        ' Attendance.
        xRow = 4
        If cboPart.Tag = gcnstPart1Id Then
            xlDrawLines(wsXl, xRow, xRow + dtStud.Rows.Count + 1, 1, dttool.Rows.Count + 3, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        ElseIf entryMethod = "M" Then
            xlDrawLines(wsXl, xRow, xRow + dtStud.Rows.Count + 1, 1, dttool.Rows.Count + 2, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        Else
            xlDrawLines(wsXl, xRow, xRow + dtStud.Rows.Count + 1, 1, dttool.Rows.Count + 2, 1, True, True, True, True, True, True, True, 2, "0, 0, 0")
        End If

        ' Both sheets get identical A4 print settings, centred on the page and without gridlines.
        With wsXl.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With

        With wsXlAbs.PageSetup
            .RightMargin = 0
            .LeftMargin = 0.5
            .TopMargin = 0.75
            .BottomMargin = 0.75
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
        End With
        Catch ex As Exception
            clearExcelObjects(appXL, wbXl, wsXl, wsXlAbs, misvalue, Nothing)
            Throw
        End Try

        Try
            Dim xlSheetsNames As List(Of String) = New List(Of String)
            For Each sheet As Object In appXL.Sheets
                Exit For
            Next
            ' Each level of the fixed output folder is created in turn when it is absent.
            If Not DirectoryExists("C:\SCPRN") Then CreateDirectory("C:\SCPRN")
            If Not DirectoryExists("C:\SCPRN\TOWEB") Then CreateDirectory("C:\SCPRN\TOWEB")
            If Not DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") Then CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
            If Not DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markUpload") Then CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markUpload")
            Dim fPath As String = "C:\SCPRN\TOWEB\RALLEREL\markUpload"
            ' These names go into the file name, where "/" is a path separator, and into the toWeb
            ' query string, where "&" separates parameters. For example, "Art & Craft" becomes
            ' "Art And Craft"; divName and termName are used as they are.
            subName = subName.Replace("&", "And")
            subName = subName.Replace("/", "-")
            ' VB names ignore case, so optSubName is the same field as optsubname. When it is set,
            ' it replaces subName in both the file name and the SubjectName parameter.
            If optSubName <> Nothing Then
                optsubname = optsubname.Replace("&", "And")
                optsubname = optsubname.Replace("/", "-")
            End If
            assessmentName = assessmentName.Replace("&", "And")
            assessmentName = assessmentName.Replace("/", "-")
            Dim xlFile As Object
            xlFile = System.Type.Missing
            xlFile = System.Type.Missing
            If optSubName <> Nothing Then
                ' The file is named division_subject_term_assessment_tool.xlsx. Any older copy is
                ' deleted first, so SaveAs never meets an existing file.
                If Dir(fPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", FileAttribute.Normal) <> "" Then
                    Kill(fPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")
                End If
                wsXl.SaveAs(fPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")

                ' The steps run in order: save, reopen, clearExcelObjects, toWeb, then delete the
                ' local file, so the .xlsx stays on disk only while toWeb runs. The query string
                ' carries EntryType=2 and the user's id, name and password alongside the names
                ' used in the file name.
                wbXl = appXL.Workbooks.Open(fPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", False, False)
                clearExcelObjects(appXL, wbXl, wsXl, wsXlAbs, misvalue, Nothing)
                toWeb("Mark Entry Upload", fPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", "&EntryType=2&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & optSubName & "&Term=" & termName & "&Assessment=" & assessmentName)
                If Dir(fPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", FileAttribute.Normal) <> "" Then
                    Kill(fPath & "\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")
                End If
            Else

                If Dir(fPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", FileAttribute.Normal) <> "" Then
                    Kill(fPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")
                End If

                wsXl.SaveAs(fPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")

                wbXl = appXL.Workbooks.Open(fPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", False, False)
                clearExcelObjects(appXL, wbXl, wsXl, wsXlAbs, misvalue, Nothing)
                toWeb("Mark Entry Upload", fPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", "&EntryType=2&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&DivisionName=" & divName & "&SubjectName=" & subName & "&Term=" & termName & "&Assessment=" & assessmentName)
                If Dir(fPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx", FileAttribute.Normal) <> "" Then
                    Kill(fPath & "\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_" & tool & ".xlsx")
                End If
            End If
            ' uploadCount rises only when every step above finished without an exception. On
            ' failure, the Excel objects are cleared and the message goes to errorTrap without
            ' rethrowing.
            uploadCount += 1
        Catch ex As Exception
            clearExcelObjects(appXL, wbXl, wsXl, wsXlAbs, misvalue, Nothing)
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
