' Downloads or locates a sub-subject tool Excel workbook and imports its per-student tool marks
' into the sub-subject trial mark tables inside the caller's OleDb transaction.
' getSubSubjectToolFile builds the local path in markImportExcelDir and, when online, asks the web
' module to fetch the file there. SubSubjectToolImport then reads that same path, runs a chain of
' sheet and conversion checks, and writes one detail row plus one tool row per tool for each
' student. Outcomes that stop the import are logged as rows in dtSubjectStatus. Most working
' values (admnno, mark, markPer, grade, dt, dttolMark) are form-level fields shared with the save
' and grade helpers, so the order of calls matters.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prepares the local folder and file name for the tool workbook and, unless offline import is
    ''' chosen, requests a fresh copy from the web.
    ''' </summary>
    Private Sub getSubSubjectToolFile()
        ' Each level of the folder chain is checked and created in turn, so the final markImport
        ' folder exists before any download or read.
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN") = False Then FileIO.FileSystem.CreateDirectory("C:\SCPRN")
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB") = False Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB")
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") = False Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markImport") = False Then FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markImport")
        ' Ampersands and slashes are replaced because these names go into both a file name and a
        ' URL query string, where "/" would act as a path separator and "&" would split the query.
        subName = subName.Replace("&", "And") : subName = subName.Replace("/", "-")
        ' VB treats an empty string as equal to Nothing here, so the replacements are skipped for
        ' a missing or blank sub-subject name.
        If Not subSubjectName = Nothing Then subSubjectName = subSubjectName.Replace("&", "And") : subSubjectName = subSubjectName.Replace("/", "-")
        assessmentName = assessmentName.Replace("&", "And") : assessmentName = assessmentName.Replace("/", "-")
        ' The same name pattern is sent as the filename parameter below, so the download lands
        ' exactly where SubSubjectToolImport later looks for it.
        markImportExcelDir = "C:\SCPRN\TOWEB\RALLEREL\markImport\" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_SubSubjectTool.xlsx"
        ' In offline mode nothing is deleted or downloaded, and a workbook already placed at this
        ' path is used as is.
        If Not chkOfflineImport.Checked Then
            ' Any earlier copy is removed first, so a failed download shows up as a missing file
            ' instead of silently importing stale marks.
            If Dir(markImportExcelDir) <> "" Then Kill(markImportExcelDir)
            mdlGeneral.toWeb("Mark Entry Import", "&EntryType=5&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & subName & "(" & subSubjectName & ")_" & termName & "_" & assessmentName & "_SubSubjectTool.xlsx&rand=55", "")
        End If
    End Sub

    ''' <summary>
    ''' Imports one sub-subject tool workbook: sheet 2 holds marks and sheet 1 holds admission
    ''' numbers, with rows matched by position. Every outcome either saves marks or adds a status
    ''' row, and the Excel objects are released and the local file deleted at the end.
    ''' </summary>
    Private Sub SubSubjectToolImport(ByVal tranObj As OleDb.OleDbTransaction)
        Dim iRowCnt, iRowNo, countCol, countRow, intA, intColCtr, intY As Integer
        Dim sqlStrA As String
        ' Shared fields are reset so values left over from a previous subject cannot leak into
        ' this import.
        maxMark = 0 : Dim attCnt As Integer = 0 : Dim cntCol As Integer = 0 : mark = Nothing : attendance = Nothing : markPer = Nothing : admnno = Nothing : grade = Nothing
        Call getSubSubjectToolDetails(tranObj)
        Call getSubSubjectIds(tranObj)
        Dim subSubjectTrialToolId As Integer
        Dim dtRows() As DataRow
        ' The dialog is never shown; it only carries the path built by getSubSubjectToolFile.
        Dim txtFileName As New OpenFileDialog
        txtFileName.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        txtFileName.Filter = "Excel files (*.xlsx)|*.xlsx"
        txtFileName.FileName = markImportExcelDir

        ' Dir returns an empty string when the file is absent, which leads to the "didn't get"
        ' status row at the end.
        If Not Dir(txtFileName.FileName) = "" Then
            appXL = New Microsoft.Office.Interop.Excel.Application
            lblUser.Text = " " : lblUser.Text = userName & " - " & subName & " Importing"
            wbXl = appXL.Workbooks.Open(txtFileName.FileName)
            iRowCnt = 0
            ' The counter stops at 2, so wsXl becomes the second worksheet, the marks sheet.
            For Each ws As Excel.Worksheet In appXL.Sheets
                iRowCnt = iRowCnt + 1
                If iRowCnt = 2 Then
                    wsXl = wbXl.Worksheets(ws.Name)
                    Exit For
                End If
            Next
            ' iRowCnt is not reset, so with two or more sheets the first sheet pushes it to 3, and
            ' wsXl2 becomes the first worksheet, the admission-number sheet.
            For Each ws As Excel.Worksheet In appXL.Sheets
                iRowCnt = iRowCnt + 1
                If iRowCnt = 3 Then
                    wsXl2 = wbXl.Worksheets(ws.Name)
                    Exit For
                End If
            Next
            ' Four gates run in order (mark sheet layout, admission sheet, tool data, conversion
            ' state); only when all pass are any marks written.
            If checkValidExcel(wsXl) Then
                If checkValidExcelAdmn(wsXl2) Then
                    If validToolImport(wsXl, tranObj) Then
                        Call getGrade(tranObj)
                        If SubSubjectConversionChecking(tranObj) Then
                            Call saveSubSubjectTrialMarkEntry(tranObj)
                            Call saveSubSubjectTrialMarkentryBy(tranObj)
                            ' Student data starts at row 6. Column 1 is the class number, column 2
                            ' the name, column 3 attendance, and columns 4 onward one tool mark
                            ' each.
                            For intA = 6 To wsXl.UsedRange.Rows.Count
                                countCol = 0 : cntCol = 0 : toolSum = Nothing : attCnt = 0
                                ' The admission number comes from the first sheet on the same row
                                ' number, so both sheets must list students in the same order.
                                admnno = wsXl2.Cells(intA, 1).value
                                classno = wsXl.Cells(intA, 1).value : studName = wsXl.Cells(intA, 2).value
                                ''' Checking Current student Mark entry has already done or not ''' checking by combinely with CourseSubSubjectTrialId,AdmissionNo,TermId
                                sqlStrA = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId, USASubSubjectTrialMarkEntry.TermId
                                    FROM USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                                    WHERE (((USASubSubjectTrialMarkEntryDet.AdmissionNo)=" & admnno & ") AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
                                dt = getDataTable(sqlStrA, conSchool, tranObj)
                                ' A match means this student already has an entry for this trial
                                ' and term; without the replace option such rows are skipped
                                ' untouched.
                                If dt.Rows.Count > 0 Then
                                    If chkRplceMrkEntry.Checked Then
                                        ' Existing tool and detail rows are removed before
                                        ' re-saving. If the student's mark cells then turn out to
                                        ' be all blank, nothing is re-saved and the student is
                                        ' left with no entry.
                                        Call deleteSubSubjectTool(tranObj)
                                        dttolMark.Clear()
                                        ' "A" or "a" in column 3 marks the student absent; no mark
                                        ' cells are read in that case.
                                        If wsXl.Cells(intA, 3).value = "A" Or wsXl.Cells(intA, 3).value = "a" Then
                                            attendance = "A" : attCnt = 1
                                            ''' Updating Subsubject trial Mark Entry detail table with the absent submitted students
                                            Call saveSubSubjectTrialMarkEntryDet(attCnt, tranObj)
                                            ' An absent student still gets one tool row per
                                            ' configured tool, each with attendance code 1 and a
                                            ' null mark.
                                            For iRowNo = 0 To dtToolDet.Rows.Count - 1
                                                subSubjectTrialToolId = dtToolDet.Rows(iRowNo)("CourseSubSubjectTrialToolId")
                                                dttolMark.Rows.Add(attCnt, DBNull.Value, DBNull.Value, subSubjectTrialToolId)
                                            Next
                                            Call saveSubSubjectToolDetails(dttolMark, tranObj)
                                        Else
                                            dttolMark.Clear()
                                            attendance = "P" : attCnt = 2 : intColCtr = 0
                                            ' Counts the filled mark cells first. A present
                                            ' student with every mark cell blank is skipped
                                            ' entirely.
                                            For intY = 4 To wsXl.UsedRange.Columns.Count Step 1
                                                If Not wsXl.Cells(intA, intY).value Is Nothing Then intColCtr = intColCtr + 1
                                            Next
                                            If (intColCtr > 0) Then
                                                For countRow = 4 To wsXl.UsedRange.Columns.Count Step 1
                                                    attCnt = 2 : subSubjectTrialToolId = 0
                                                    For iRowNo = 0 To dtToolDet.Rows.Count - 1
                                                        ' Tools are matched by position: column 4 maps to
                                                        ' the first row of dtToolDet, column 5 to the
                                                        ' second, and so on. A column beyond the tool list
                                                        ' keeps tool id 0.
                                                        If iRowNo = countRow - 4 Then
                                                            subSubjectTrialToolId = dtToolDet.Rows(iRowNo)("CourseSubSubjectTrialToolId")
                                                            Exit For
                                                        End If
                                                    Next
                                                    If Not wsXl.Cells(intA, countRow).value Is Nothing Then
                                                        ' Val turns non-numeric text into 0. The value is
                                                        ' added to toolSum before the sign test, so a
                                                        ' negative entry still lowers the total.
                                                        mark = Val(wsXl.Cells(intA, countRow).value) : toolSum = toolSum + Val(wsXl.Cells(intA, countRow).value)
                                                        ' A negative mark records that single tool as absent
                                                        ' (code 1, null mark), while the student as a whole
                                                        ' stays present.
                                                        If mark >= 0 Then
                                                            dttolMark.Rows.Add(attCnt, mark, DBNull.Value, subSubjectTrialToolId)
                                                        Else
                                                            attCnt = 1
                                                            dttolMark.Rows.Add(attCnt, DBNull.Value, DBNull.Value, subSubjectTrialToolId)
                                                        End If
                                                    Else
                                                        ' A blank cell records the tool as absent and is
                                                        ' counted in countCol.
                                                        attCnt = 1 : dttolMark.Rows.Add(attCnt, DBNull.Value, DBNull.Value, subSubjectTrialToolId)
                                                        countCol = countCol + 1
                                                    End If
                                                Next
                                                ' The student total is saved only when at least one
                                                ' tool was not blank. For example, with 3 tools and
                                                ' cells 8, blank, 7, countCol is 1, so the total of
                                                ' 15 is saved.
                                                If Not countCol = dtToolDet.Rows.Count Then
                                                    attCnt = 2
                                                    Call getMaxMark(tranObj)
                                                    ' Continuing the example with maxMark 30: mark is 15
                                                    ' and markPer is ourRound(15 / 30 * 100) = 50.
                                                    mark = getTwoDecimals(toolSum) : markPer = ourRound(mark / maxMark * 100)
                                                    Call getGrade(tranObj)
                                                    ''' Getting Grade in corresponding with Subsubject trial entry 
                                                    dtRows = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                    If dtRows.Count > 0 Then grade = dtRows(0)("GradeId")
                                                    ''' Updating Subsubject trial Mark Entry detail table with the present submitted student
                                                    Call saveSubSubjectTrialMarkEntryDet(attCnt, tranObj)
                                                    ''' Updating subsubject trial tool table
                                                    Call saveSubSubjectToolDetails(dttolMark, tranObj)
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' A first-time entry follows the same absent and present logic
                                    ' as the replace path. The delete call is harmless here
                                    ' because deleteSubSubjectTool finds no matching row.
                                    Call deleteSubSubjectTool(tranObj)
                                    dttolMark.Clear()
                                    If wsXl.Cells(intA, 3).value = "A" Or wsXl.Cells(intA, 3).value = "a" Then
                                        attendance = "A" : attCnt = 1
                                        ''' Updating Subsubject trial Mark Entry detail table with the absent submitted students
                                        Call saveSubSubjectTrialMarkEntryDet(attCnt, tranObj)
                                        For iRowNo = 0 To dtToolDet.Rows.Count - 1
                                            subSubjectTrialToolId = dtToolDet.Rows(iRowNo)("CourseSubSubjectTrialToolId")
                                            dttolMark.Rows.Add(attCnt, DBNull.Value, DBNull.Value, subSubjectTrialToolId)
                                        Next
                                        Call saveSubSubjectToolDetails(dttolMark, tranObj)
                                    Else
                                        dttolMark.Clear()
                                        attendance = "P" : attCnt = 2 : intColCtr = 0
                                        For intY = 4 To wsXl.UsedRange.Columns.Count Step 1
                                            If Not wsXl.Cells(intA, intY).value Is Nothing Then intColCtr = intColCtr + 1
                                        Next
                                        If (intColCtr > 0) Then
                                            For countRow = 4 To wsXl.UsedRange.Columns.Count Step 1
                                                attCnt = 2 : subSubjectTrialToolId = 0
                                                For iRowNo = 0 To dtToolDet.Rows.Count - 1
                                                    If iRowNo = countRow - 4 Then
                                                        subSubjectTrialToolId = dtToolDet.Rows(iRowNo)("CourseSubSubjectTrialToolId")
                                                        Exit For
                                                    End If
                                                Next
                                                If Not wsXl.Cells(intA, countRow).value Is Nothing Then
                                                    mark = Val(wsXl.Cells(intA, countRow).value) : toolSum = toolSum + Val(wsXl.Cells(intA, countRow).value)
                                                    If mark >= 0 Then
                                                        dttolMark.Rows.Add(attCnt, mark, DBNull.Value, subSubjectTrialToolId)
                                                    Else
                                                        attCnt = 1
                                                        dttolMark.Rows.Add(attCnt, DBNull.Value, DBNull.Value, subSubjectTrialToolId)
                                                    End If
                                                Else
                                                    attCnt = 1 : dttolMark.Rows.Add(attCnt, DBNull.Value, DBNull.Value, subSubjectTrialToolId)
                                                    countCol = countCol + 1
                                                End If
                                            Next
                                            If Not countCol = dtToolDet.Rows.Count Then
                                                attCnt = 2
                                                Call getMaxMark(tranObj)
                                                mark = getTwoDecimals(toolSum) : markPer = ourRound(mark / maxMark * 100)
                                                Call getGrade(tranObj)
                                                ''' Getting Grade in corresponding with Subsubject trial entry 
                                                dtRows = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                If dtRows.Count > 0 Then grade = dtRows(0)("GradeId")
                                                ''' Updating Subsubject trial Mark Entry detail table with the present submitted student
                                                Call saveSubSubjectTrialMarkEntryDet(attCnt, tranObj)
                                                ''' Updating subsubject trial tool table
                                                Call saveSubSubjectToolDetails(dttolMark, tranObj)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' After all rows are processed, the upload is recorded, the caller's
                            ' import flag is set, and the shared cleanup at endY runs.
                            Dim oMissing As Object = System.Reflection.Missing.Value
                            appXL.DisplayAlerts = False
                            Call UpdtUploadMark(tranObj, Nothing)
                            Call imported() : tool = 1
                            GoTo endY
                        Else
                            ' When the conversion check fails, the status is logged and the
                            ' workbook is saved back to the same path before cleanup.
                            dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Sub Subject Conversion is done")
                            Dim oMissing As Object = System.Reflection.Missing.Value
                            appXL.DisplayAlerts = False
                            ' An error from SaveAs jumps to the shared cleanup. Without an
                            ' error, execution falls through ErrH with Err.Number 0.
                            On Error GoTo ErrH
                            wsXl.SaveAs(txtFileName.FileName)
                            Call clearExcelObjects(appXL, wbXl, wsXl, Nothing, oMissing, Nothing)
ErrH:
                            If Err.Number <> 0 Then
                                GoTo endY
                            End If
                        End If
                    Else
                        ' When the tool data check fails, the workbook is saved and released with
                        ' no status row added here.
                        Dim oMissing As Object = System.Reflection.Missing.Value
                        appXL.DisplayAlerts = False
                        On Error GoTo ErrX
                        wsXl.SaveAs(txtFileName.FileName)
                        Call clearExcelObjects(appXL, wbXl, wsXl, Nothing, oMissing, Nothing)
ErrX:
                        If Err.Number <> 0 Then
                            GoTo endY
                        End If
                    End If
                Else
                    ' A failed admission-sheet check logs its status and releases Excel without
                    ' saving.
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Sub Subject Tool file")
                    Dim oMissing As Object = System.Reflection.Missing.Value
                    Call clearExcelObjects(appXL, wbXl, wsXl, Nothing, oMissing, Nothing)
                End If
            Else
                ' An invalid mark sheet logs its status and then falls straight into the shared
                ' cleanup below.
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Sub Subject Tool file excel sheet not valid")
endY:
                ' endY is the common exit for the success path and the SaveAs error handlers, so
                ' Excel is released once on each route.
                Dim oMissing1 As Object = System.Reflection.Missing.Value
                Call clearExcelObjects(appXL, wbXl, wsXl, Nothing, oMissing1, Nothing)
            End If
            ' The local workbook is deleted after every outcome, so the next import starts without
            ' it.
            If Dir(markImportExcelDir) <> "" Then Kill(markImportExcelDir)
        Else
            dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Sub Subject Tool file didn't get")
        End If
    End Sub

    ''' <summary>
    ''' Removes one student's existing trial detail row and its tool rows, keyed by the current
    ''' admnno, courseSubSubjectTrialId and selected term.
    ''' </summary>
    Private Sub deleteSubSubjectTool(ByVal tranObj As OleDb.OleDbTransaction)
        Dim sqlStr As String
        Dim subSubjecttrialMarkEntryDetId As Integer = -1
        sqlStr = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId
                                    FROM USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                                    WHERE (((USASubSubjectTrialMarkEntryDet.AdmissionNo)=" & admnno & ") AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
        ' This reassigns the form-level dt, replacing whatever the caller had stored in it.
        dt = getDataTable(sqlStr, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            ' Only the first matching detail id is used; if no row matches, nothing is deleted.
            subSubjecttrialMarkEntryDetId = dt.Rows(0)(0)
            ''' trying to delete subject trial tool mark entry detail here 
            sqlStr = "SELECT USASubSubjectToolMarkEntryDet.SubSubjectToolEntryDetId
                    From USASubSubjectToolMarkEntryDet
                    Where (((USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId) = " & subSubjecttrialMarkEntryDetId & "))"
            dt = getDataTable(sqlStr, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                ' Tool rows that reference the detail id are deleted first, and only then the
                ' detail row itself.
                Call deleteRecords("USASubSubjectToolMarkEntryDet", "SubSubjectTrialEntryDetId=" & subSubjecttrialMarkEntryDetId, conSchool, tranObj)
            End If
            Call deleteRecords("USASubSubjectTrialMarkEntryDet", "SubSubjectTrialEntryDetId=" & subSubjecttrialMarkEntryDetId, conSchool, tranObj)
        End If
    End Sub

End Class
