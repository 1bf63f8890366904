Imports Microsoft.Office.Interop

Partial Public Class frmMarkEntryImport
    Inherits Form

    ''' <summary>
    ''' Reads the workbook at markImportExcelDir and, inside transObj, writes a trial row plus tool
    ''' and criterion rows for each pupil row it accepts, then deletes the file. TempCouSubTrTool
    ''' names the tools whose values come from the sheet. Every other tool of the trial either keeps
    ''' its stored values or is written blank. TempTool goes only to UpdtUploadMark, after the last
    ''' pupil. When the file is missing or a sheet check fails, a message row is added to
    ''' dtSubjectStatus instead of any marks. Results are left in class fields, tables and the
    ''' database, and nothing is returned.
    ''' </summary>
    Private Sub CriteriaTempImport(ByVal transObj As OleDb.OleDbTransaction, ByVal TempCouSubTrTool As String, ByVal TempTool As String)
        ' maxMark, mark, markPer, attendance, admnno and grade are class fields, not locals. They
        ' are reset here so values left by an earlier call do not reach the first pupil of this
        ' subject.
        maxMark = 0
        ' entryType is the code passed with each tool row, each criterion row and
        ' saveTrialMarkEntryDet. It is set again right before every Rows.Add or save call, so a
        ' value never leaks from one row into the next. For the pupil row, part 1 always uses 2,
        ' other parts use 3 in mark mode and 4 in grade mode.
        Dim entryType = 0
        ' criteriaEntry is the worksheet column being read for the current pupil. The
        ' blank-counting loops move it from 3 to the last used column. Each reading walk then sets
        ' it back to 3 and moves it one column per criterion, or one column per tool without
        ' criteria. Missing either reset would make a pupil's values come from the wrong columns
        ' or from beyond the used range.
        Dim criteriaEntry = 0
        Dim dtCrtToolLock = New DataTable
        Dim dtLckToolDet = New DataTable
        Dim sql As String
        ' dr holds the criteria of one tool: from dtCrtToolLock while stored values are carried
        ' over, and from dtCriteriaDet while the sheet is read. Its Count is the divisor of every
        ' tool average, so a blank, unknown or negative criterion lowers the average even though
        ' it adds nothing to the sum. For example, 5 and 3 with one blank criterion give 8 / 3 =
        ' 2.67, not 8 / 2.
        Dim dr() As DataRow
        ' drGrade holds the grade rows matched by one filter on dt, by GradeName, GradeId,
        ' GradePoint or a percentage band. Only drGrade(0) is ever read. If the grade table held
        ' two rows with the same point or with overlapping bands, the row that comes first in dt
        ' would be used.
        Dim drGrade() As DataRow
        Dim sheetNo As Integer
        Dim wsSheet As Excel.Worksheet
        mark = 0
        markPer = 0
        attendance = "P"
        Dim i As Integer
        ' ToolChk counts, within one tool in grade mode, the criterion cells whose text matched a
        ' GradeName. It is set to 0 for each pupil and again before each tool with criteria. Only
        ' the grade-mode tool decision after the criteria loop reads it.
        Dim ToolChk As Integer = 0
        Dim ctrCnt As Integer
        admnno = 0
        grade = 0
        Dim presCnt As Integer
        Dim t As Integer
        ' chk has two uses. It is first the inner index of the two ToolLck matching loops. Later,
        ' for each imported tool with criteria, it counts the blank criterion cells in a mark
        ' mode. The sheet walk sets it to 0 before each tool, so the index value left by the
        ' matching loops does not affect that count.
        Dim chk As Integer

        ' getIds is called first, with the same transaction, ahead of every tool, criterion, grade
        ' and mark query in this method.
        getIds(transObj)

        ' The column walk further down follows the row order of dtToolDet and of
        ' dtCriteriaDet.Select. The sheet's mark columns must appear in that same order.
        dtToolDet = getTempToolDetails(transObj, TempCouSubTrTool)
        ' dtToolDet and dtCriteriaDet are class fields rather than locals, so they keep this
        ' subject's imported tools and criteria after the call. Both are read with the same
        ' TempCouSubTrTool string. The sheet walk picks each tool's criteria out of dtCriteriaDet
        ' by CourseSubjectTrialToolId.
        dtCriteriaDet = getCriteriaDetails(transObj, TempCouSubTrTool)
        ' columnsNeeded receives the tool table together with its criteria, and the table it
        ' returns replaces dtToolDet. The NoOfColumns and CourseSubjectTrialToolId values read in
        ' the loops below come from that returned table. Any row it adds or drops changes both the
        ' expected column count and the sheet walk.
        dtToolDet = columnsNeeded(dtToolDet, dtCriteriaDet, transObj)

        ' Passing Nothing instead of the tool list gives the wider tool and criterion lists that
        ' the imported ones are compared with. The non-part-1 averages also divide by the row
        ' count of dtLckToolDet.
        dtLckToolDet = getTempToolDetails(transObj, Nothing)
        dtCrtToolLock = getCriteriaDetails(transObj, Nothing)
        ' Every row of dtLckToolDet counts in the divisor of the non-part-1 pupil result, whether
        ' that tool is carried over, imported or left blank for a pupil. For example, four tools
        ' holding 4, 3, a blank and 5 give a pupil result of 12 / 4 = 3. They do not give 12 / 3.
        dtLckToolDet = columnsNeeded(dtLckToolDet, dtCrtToolLock, transObj)

        For i = 0 To dtLckToolDet.Rows.Count - 1
            t = 0
            t = dtLckToolDet.Rows(i).Item("NoOfColumns")
            If t = 0 Then
                t = 1
            End If
            presCnt = presCnt + t
        Next
        ' Each imported tool occupies NoOfColumns sheet columns, and a tool with 0 still takes one
        ' column. ctrCnt is therefore the number of mark columns expected per pupil row. For
        ' example, tools with 3, 0 and 2 columns give 6.
        For i = 0 To dtToolDet.Rows.Count - 1
            t = 0
            t = dtToolDet.Rows(i).Item("NoOfColumns")
            If t = 0 Then
                t = 1
            End If
            ctrCnt = ctrCnt + t
        Next

        ' ToolLck is set to 1 for each tool of the wider list that is also one of the tools being
        ' imported (dtToolDet), and to 0 otherwise. Tools with 0 have their stored values read
        ' back and saved again with the pupil. Tools with 1 take their values from the sheet.
        dtLckToolDet.Columns.Add("ToolLck")
        ' The ToolLck column was added with only a name, so it has the String type and holds "0"
        ' and "1" as text. Later tests such as ToolLck = 0 compare that text with a number through
        ' late binding. Every row starts at 0, and the inner loop can only raise it to 1, never
        ' lower it.
        For i = 0 To dtLckToolDet.Rows.Count - 1
            dtLckToolDet.Rows(i).Item("ToolLck") = 0
            For chk = 0 To dtToolDet.Rows.Count - 1
                ' The ids are compared as late-bound objects, so a numeric id and the same number
                ' held as text compare equal. A tool id listed twice in dtToolDet just sets 1
                ' again. A wider-list tool missing from dtToolDet stays at 0 and is treated as
                ' carried over.
                If dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId") = dtToolDet.Rows(chk).Item("CourseSubjectTrialToolId") Then
                    dtLckToolDet.Rows(i).Item("ToolLck") = 1
                End If
            Next
        Next

        ' Each criterion of the wider list is marked the same way: 1 when it belongs to the
        ' imported criteria, 0 otherwise.
        dtCrtToolLock.Columns.Add("ToolLck")
        For i = 0 To dtCrtToolLock.Rows.Count - 1
            dtCrtToolLock.Rows(i).Item("ToolLck") = 0
            For chk = 0 To dtCriteriaDet.Rows.Count - 1
                If dtCrtToolLock.Rows(i).Item("CourseSubjectToolCriteriaId") = dtCriteriaDet.Rows(chk).Item("CourseSubjectToolCriteriaId") Then
                    dtCrtToolLock.Rows(i).Item("ToolLck") = 1
                End If
            Next
        Next

        ' ShowDialog is never called. The path opened is always markImportExcelDir, set through
        ' FileName, and the filter has no effect.
        Dim objDialog As New OpenFileDialog
        objDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        objDialog.Filter = "Excel files (*.xlsx)|*.xlsx"
        objDialog.FileName = markImportExcelDir

        ' Dir returns an empty string when no file matches the path. A missing file goes to the
        ' last Else and is only logged.
        If Dir(objDialog.FileName) <> "" Then
            ' A new Excel instance is started on every call that finds the file. appXL, wbXl, wsXl
            ' and wsXl2 are class fields. Every path that goes on to DeleteFile first passes a
            ' clearExcelObjects call with appXL, wbXl and wsXl.
            appXL = New Excel.Application

            lblUser.Text = " "
            ' The label shows the user and subject names followed by Importing while the pupil
            ' rows are processed. The first assignment blanks it before the new text is set.
            lblUser.Text = userName & " - " & subName & " Importing"

            wbXl = appXL.Workbooks.Open(objDialog.FileName)
            ' The walk runs over the sheets of the workbook just opened, reached through the
            ' application, and the name found is then looked up in wbXl. This first pass stops on
            ' the second sheet, which becomes wsXl, the mark sheet.
            For Each wsSheet In appXL.Sheets
                sheetNo = sheetNo + 1
                If sheetNo = 2 Then
                    wsXl = wbXl.Worksheets(wsSheet.Name)
                    Exit For
                End If
            Next
            ' sheetNo is not reset after the first walk. It already stands at 2, so it reaches 3
            ' on the first sheet of this walk, and wsXl2 becomes the first worksheet: the one
            ' holding admission numbers, which the status text below calls Sheet1. A workbook with
            ' fewer than two sheets assigns neither wsXl nor wsXl2 here.
            For Each wsSheet In appXL.Sheets
                sheetNo = sheetNo + 1
                If sheetNo = 3 Then
                    wsXl2 = wbXl.Worksheets(wsSheet.Name)
                    Exit For
                End If
            Next

            ' If checkValidExcel or checkValidExcelAdmn fails, a row is added to dtSubjectStatus.
            ' If validCriteriaImport fails, no status row is added and control goes to the SaveAs
            ' branch.
            If checkValidExcel(wsXl) Then
                ' wsXl2 is checked only after wsXl has passed, and validCriteriaImport runs only
                ' after both have passed. A file that fails an earlier check never reaches the
                ' later ones, and each failure leads to its own exit further down.
                If checkValidExcelAdmn(wsXl2) Then
                    If validCriteriaImport(wsXl, transObj) Then
                        Dim lastRow As Integer
                        ' lastColumn is read again for every pupil row, just before that row's
                        ' blank count. Like lastRow, it is a count of used columns taken as the
                        ' last column number. The blank count therefore covers columns 3 up to
                        ' that number.
                        Dim lastColumn As Integer
                        ' UsedRange.Rows.Count is taken as the last row number, which holds only
                        ' when the used range starts at row 1.
                        lastRow = wsXl.UsedRange.Rows.Count
                        ' sameTool is reset before each imported tool. It becomes 1 once every
                        ' criterion cell of the tool is blank in a mark mode. The tool is then
                        ' written as a single blank row instead of a row built from criteriaSum.
                        Dim sameTool As Integer = 0
                        Dim dtCriteriaSum As DataTable

                        ' The conversion data is removed inside the same transaction, before the
                        ' first pupil is written.
                        If delConversionChecking(transObj) Then
                            ' deleteConversion runs only when delConversionChecking returns True.
                            ' Otherwise the import goes on and no conversion data is removed.
                            deleteConversion(transObj)
                        End If
                        ' getGrade leaves the grade table in dt. saveTrialMarkEntry and
                        ' saveTrialMarkentryBy run once per file, before the row loop, so every
                        ' pupil row below is written after them in the same transaction.
                        getGrade(transObj)
                        ' saveTrialMarkEntry and saveTrialMarkentryBy take only the transaction.
                        ' They run before any pupil row is examined, so they run even if no pupil
                        ' row below is written at all.
                        saveTrialMarkEntry(transObj)
                        saveTrialMarkentryBy(transObj)

                        ' Rows 1 to 6 hold headings, and each row from 7 is one pupil. Column 1
                        ' holds the class number and column 2 the name; mark or grade columns
                        ' start at column 3.
                        For ctr = 7 To lastRow
                            ' dtCriteriaSum holds, for this pupil only, the sum of the stored
                            ' criterion values of each carried-over tool, so it is rebuilt for
                            ' every row.
                            dtCriteriaSum = New DataTable
                            dtCriteriaSum.Columns.Add("CourseSubjectTrialToolId")
                            dtCriteriaSum.Columns.Add("CriteriaSum")
                            criteriaEntry = 3
                            Sum = Nothing
                            ' toolSum gathers the pupil's tool results. It holds raw marks in part
                            ' 1, tool averages or single marks in other parts in mark mode, and
                            ' grade points in grade mode. Setting it to Nothing makes the first
                            ' addition start from zero, so one pupil's total never carries into
                            ' the next.
                            toolSum = Nothing
                            grade = 0
                            ' ToolChk is cleared per pupil as well as per tool. A pupil whose
                            ' imported tools have no criteria therefore never sees a count left
                            ' over from the previous pupil.
                            ToolChk = 0
                            ' ctrNewCnt is declared with an initializer inside the loop, so it is
                            ' set to 0 for each pupil row. A Visual Basic local declared in a loop
                            ' without an initializer keeps its last value between passes, which is
                            ' why the = 0 matters here.
                            Dim ctrNewCnt = 0
                            ' dtCrtMark and dttolMark collect this pupil's criterion and tool rows
                            ' for saveCriteriaDetails and saveToolDetails, so they must be emptied
                            ' before each pupil. Their rows are (entry type, mark, grade id, tool
                            ' id, criterion id), with the criterion id in dtCrtMark only. Entry
                            ' type 1 means blank, 2 a mark only, 3 a mark with a grade, and 4 a
                            ' grade only.
                            dtCrtMark.Clear()
                            ' Clear removes the rows only. The columns of dtCrtMark and dttolMark
                            ' stay, so the five-value and four-value Rows.Add calls below keep
                            ' their order.
                            dttolMark.Clear()
                            ' The admission number is read from the same row number on wsXl2, the
                            ' first sheet, so both sheets must list pupils in the same rows. CLng
                            ' accepts a number or numeric text; other text raises an error. A
                            ' blank cell leaves admnCell as Nothing.
                            classno = wsXl.Cells(ctr, 1).value
                            ' classno and studName are class fields, set before any save call for
                            ' this row. Neither takes part in the mark or grade calculation in
                            ' this method.
                            studName = wsXl.Cells(ctr, 2).value
                            Dim admnCell As Object = wsXl2.Cells(ctr, 1).value
                            If admnCell IsNot Nothing Then
                                ' CLng rounds numeric text that has a fraction to a whole number.
                                ' For example, "1203.6" becomes 1204.
                                admnCell = CLng(admnCell)
                            End If
                            ' admnno is set before every query and save for this row, and each
                            ' query below concatenates its value into the WHERE clause.
                            admnno = admnCell
                            ' A match means the pupil already has stored marks for this
                            ' course-subject trial. Those marks are read next, to be carried over
                            ' in replace mode or checked for emptiness in keep mode. No match goes
                            ' to the new-pupil branch at the end.
                            sql = "Select USATrialMarkEntryDet.TrialEntryDetId" _
                                & " From USATrialMarkEntry INNER Join USATrialMarkEntryDet On" _
                                & " USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " _
                                & " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ")" _
                                & " And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )) "
                            ' dt is shared with getGrade, which leaves the grade table (GradeId,
                            ' GradeName, GradePoint, MinPercentage, MaxPercentage) in dt. This
                            ' query replaces that table with the pupil's detail ids. That is why
                            ' each grade lookup further down calls getGrade again before
                            ' dt.Select.
                            dt = getDataTable(sql, conSchool, transObj)
                            ' Only the row count is used here. The stored-marks queries that
                            ' follow filter by trialEntryId and divisionId instead of
                            ' courseSubjectTrialId. This branch can therefore be taken even when
                            ' those queries return nothing. In that case the carry-over loops find
                            ' no stored rows and add no rows for the tools they look up.
                            If dt.Rows.Count > 0 Then
                                ' With an option subject, the rows are limited to pupils whose
                                ' USAStudentOptions entry has SubjectId = optSubId and the same
                                ' CourseSubjectId. Without one, only division, trial entry and
                                ' admission number filter the rows.
                                If optSubId > 0 Then
                                    ' Grades are attached with LEFT JOINs, so a tool entry without
                                    ' a GradeId still comes back, with a null ToolGrade. The tool
                                    ' detail join is INNER, so a pupil whose trial row has no tool
                                    ' entries gives an empty dtToolMarkDet. The option conditions
                                    ' require a USAStudentOptions row with this SubjectId and the
                                    ' same CourseSubjectId as the trial entry.
                                    sql = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                                        USATrialMarkEntryDet.Mark AS TrialMark, USATrialMarkEntryDet.MarkInPer AS TrialMarkInPer, 
                                        USATrialMarkEntryDet.GradeId AS TrialGradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark AS ToolMark,USAToolMarkEntryDet.MarkInPer AS ToolPercentage, 
                                        USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                                        FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                                        Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON (USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                                        WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND ((USATrialMarkEntryDet.AdmissionNo)=" & admnno & "))"
                                    ' dtToolMarkDet holds one row per stored tool entry of this
                                    ' pupil. The carry-over code looks tools up in it by
                                    ' CourseSubjectTrialToolId and reads ToolMark or ToolGradeId
                                    ' from the first row found. Its ToolEntryDetId values also
                                    ' decide which criterion rows are kept.
                                    dtToolMarkDet = getDataTable(sql, conSchool, transObj)
                                    ' Criterion marks are read for the whole trial entry, ordered
                                    ' by CriteriaOrder. The loop below keeps only those belonging
                                    ' to a tool row just read, so any option filter above also
                                    ' limits the criteria.
                                    sql = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId,
                                        USAToolMarkEntryDet.CourseSubjectTrialToolId, USACriteriaMarkEntryDet.Mark AS CriteriaMark, 
                                        USACriteriaMarkEntryDet.MarkInPer AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade, USACourseSubjectToolCriteria.CriteriaOrder
                                        FROM USACourseSubjectToolCriteria INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo)
                                        INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId)
                                        ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId
                                        WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND ((USATrialMarkEntryDet.AdmissionNo)=" & admnno & "))
                                        ORDER BY USACourseSubjectToolCriteria.CriteriaOrder"
                                    ' The criterion definition is joined with an INNER JOIN. A
                                    ' stored criterion mark whose CourseSubjectToolCriteriaId has
                                    ' no USACourseSubjectToolCriteria row is therefore not
                                    ' returned. CriteriaMark and CriteriaGradeId are the columns
                                    ' the carry-over loops read from the filtered copy.
                                    Dim dtCriMark As DataTable = getDataTable(sql, conSchool, transObj)
                                    ' Clone copies the columns only; ImportRow then copies in the
                                    ' matching rows. ToolEntryDetId is compared as text, so
                                    ' differing numeric column types still match. The result is
                                    ' grouped by tool in dtToolMarkDet order, with CriteriaOrder
                                    ' kept within each tool.
                                    dtCriteriaMarkDet = dtCriMark.Clone
                                    For Each toolRow As DataRow In dtToolMarkDet.Rows
                                        For Each criteriaRow As DataRow In dtCriMark.Rows
                                            ' If dtToolMarkDet holds the same ToolEntryDetId
                                            ' twice, the matching criterion rows are imported
                                            ' twice. The carry-over lookups read only the first
                                            ' match, so the second copy changes no result.
                                            If toolRow("ToolEntryDetId").ToString = criteriaRow("ToolEntryDetId").ToString Then
                                                dtCriteriaMarkDet.ImportRow(criteriaRow)
                                            End If
                                        Next
                                    Next
                                Else
                                    ' This is the same pair of queries without the
                                    ' USAStudentOptions join; the criterion filtering that follows
                                    ' is identical.
                                    sql = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, 
                                               USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark AS TrialMark, 
                                               USATrialMarkEntryDet.MarkInPer AS TrialMarkInPer, USATrialMarkEntryDet.GradeId AS TrialGradeId, 
                                               USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark AS ToolMark, 
                                               USAToolMarkEntryDet.MarkInPer AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                                               FROM (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN (USAToolMarkEntryDet LEFT JOIN 
                                               USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) 
                                               INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo
                                               WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND ((USATrialMarkEntryDet.AdmissionNo)=" & admnno & "))"
                                    ' This tool query returns the same columns as the option form,
                                    ' so the carry-over code reads both results the same way.
                                    dtToolMarkDet = getDataTable(sql, conSchool, transObj)
                                    sql = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId,
                                                USAToolMarkEntryDet.CourseSubjectTrialToolId, USACriteriaMarkEntryDet.Mark AS CriteriaMark, 
                                                USACriteriaMarkEntryDet.MarkInPer AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade, USACourseSubjectToolCriteria.CriteriaOrder
                                                FROM USACourseSubjectToolCriteria INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo)
                                                INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId)
                                                ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId
                                                WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND ((USATrialMarkEntryDet.AdmissionNo)=" & admnno & "))
                                                ORDER BY USACourseSubjectToolCriteria.CriteriaOrder"
                                    Dim dtCriMark As DataTable = getDataTable(sql, conSchool, transObj)
                                    dtCriteriaMarkDet = dtCriMark.Clone
                                    For Each toolRow As DataRow In dtToolMarkDet.Rows
                                        For Each criteriaRow As DataRow In dtCriMark.Rows
                                            If toolRow("ToolEntryDetId").ToString = criteriaRow("ToolEntryDetId").ToString Then
                                                dtCriteriaMarkDet.ImportRow(criteriaRow)
                                            End If
                                        Next
                                    Next
                                End If
                                ' In replace mode the pupil is rewritten from the sheet whether or
                                ' not marks are stored. deleteTempCriteria runs once per existing
                                ' pupil, after dtToolMarkDet and dtCriteriaMarkDet were read, so
                                ' carried-over values still come from those tables.
                                If chkRplceMrkEntry.Checked Then
                                    ' deleteTempCriteria receives the same TempCouSubTrTool list
                                    ' that chose the sheet tools, and it runs inside this
                                    ' transaction before anything is saved for the pupil. It runs
                                    ' even when the row then turns out to have no usable column.
                                    deleteTempCriteria(transObj, TempCouSubTrTool)
                                    ' UsedRange.Columns.Count is taken as the last column number,
                                    ' which holds only when the used range starts at column 1. The
                                    ' value is the same for every row of the sheet, but it is read
                                    ' again for each pupil.
                                    lastColumn = wsXl.UsedRange.Columns.Count
                                    criteriaEntry = 3
                                    ' This loop counts the columns from 3 to the last used column
                                    ' that give nothing usable: blank cells, and in grade mode any
                                    ' text that matches no GradeName. Mark mode does not check the
                                    ' content, so any non-blank cell counts as usable there.
                                    While criteriaEntry <= lastColumn
                                        ' Through interop an empty cell comes back as Nothing, so
                                        ' only truly empty cells count as blank here. In mark
                                        ' mode, a cell holding any text counts as usable, even
                                        ' text that Val later reads as 0.
                                        If (wsXl.Cells(ctr, criteriaEntry).value) Is Nothing Then
                                            ctrNewCnt = ctrNewCnt + 1
                                        ElseIf (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                            If entryMethod <> "M" Then
                                                getGrade(transObj)
                                                drGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                                If drGrade.Count = 0 Then
                                                    ' Example: in grade mode, used columns 3 to 6 hold
                                                    ' A, a blank, X and B, and X is not a GradeName.
                                                    ' ctrNewCnt ends at 2, so with ctrCnt 4 the row is
                                                    ' written. X later gives a blank criterion row.
                                                    ctrNewCnt = ctrNewCnt + 1
                                                End If
                                            End If
                                        End If
                                        criteriaEntry = criteriaEntry + 1
                                    End While
                                    ' The pupil is written from the sheet only if at least one
                                    ' expected column was usable. For example, with ctrCnt 6 and
                                    ' all six cells blank, ctrNewCnt is 6 and the Else branch runs
                                    ' instead. Every blank used column counts, including blank
                                    ' used columns beyond the ctrCnt expected ones.
                                    If ctrCnt > ctrNewCnt Then
                                        ' The counting loop left criteriaEntry past the last
                                        ' column, so it is set back to the first mark column.
                                        criteriaEntry = 3
                                        ' criteriaSum is cleared before the carry-over loops. Each
                                        ' of those loops clears it again for every tool with
                                        ' criteria, so sums never cross from one tool to another.
                                        criteriaSum = Nothing
                                        ' Three modes follow. With "M" and part 1, raw marks are
                                        ' used, a tool mark is the sum of its criterion marks, and
                                        ' the pupil total is graded by its percentage of maxMark.
                                        ' With "M" and another part, marks are on the grade-point
                                        ' scale, a tool mark is the average, and grades are
                                        ' matched by GradePoint. With any other entryMethod, grade
                                        ' names are read and summed and averaged as grade points.
                                        If entryMethod = "M" Then
                                            ' The part 1 test compares cboPart.Tag with
                                            ' gcnstPart1Id. The same test decides later whether
                                            ' tool marks are summed and the pupil graded by
                                            ' percentage of maxMark, or averaged and graded by
                                            ' GradePoint.
                                            If cboPart.Tag = gcnstPart1Id Then
                                                ' First, every tool not in this import (ToolLck 0)
                                                ' has its stored values copied into this pupil's
                                                ' rows and totals, so the rewrite keeps them.
                                                For i = 0 To dtLckToolDet.Rows.Count - 1
                                                    ' ToolLck 1 tools are skipped here because their
                                                    ' rows are built from the sheet in the walk further
                                                    ' down.
                                                    If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                        ' A tool with criteria is rebuilt from its stored
                                                        ' criterion marks; a tool without criteria (the
                                                        ' Else) is rebuilt from its stored tool mark.
                                                        dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                        ' dr holds every criterion listed for this carried
                                                        ' tool. Each criterion found in dtCriteriaMarkDet
                                                        ' produces one criterion row, with a mark or blank.
                                                        ' A criterion with no stored row at all produces
                                                        ' none, so the rewritten pupil can end up with fewer
                                                        ' criterion rows than the tool has criteria.
                                                        If dr.Count > 0 Then
                                                            Dim ctrCnt1 As Integer = 0
                                                            criteriaSum = Nothing
                                                            For k = 0 To dr.Count - 1
                                                                Dim dRow() As DataRow
                                                                ' Only the first stored row per criterion is used.
                                                                dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                If dRow.Count > 0 Then
                                                                    If Not IsDBNull(dRow(0).Item("CriteriaMark")) Then
                                                                        ' criteriaSum starts from Nothing for this tool, so
                                                                        ' the first stored mark becomes the sum. For
                                                                        ' example, stored marks 4, null and 6 give
                                                                        ' criteriaSum 10, ctrCnt1 2, two mark rows and one
                                                                        ' blank row.
                                                                        criteriaSum = criteriaSum + dRow(0).Item("CriteriaMark")
                                                                        entryType = 2
                                                                        ctrCnt1 = ctrCnt1 + 1
                                                                        ' The stored criterion mark is written again as
                                                                        ' entry type 2 with no grade, in the same five-value
                                                                        ' order as criterion rows taken from the sheet.
                                                                        dtCrtMark.Rows.Add(entryType, dRow(0).Item("CriteriaMark"), System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    Else
                                                                        entryType = 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    End If
                                                                End If
                                                            Next
                                                            ' The part 1 tool mark is the sum of the stored
                                                            ' criterion marks; for example, 4 and 6 give 10. If
                                                            ' no criterion had a stored mark, the tool is saved
                                                            ' blank rather than as 0.
                                                            If ctrCnt1 > 0 Then
                                                                ' toolSum takes the carried sum on the same raw
                                                                ' scale as the sheet marks, so the part 1 percentage
                                                                ' mixes both. For example, a carried 10 plus sheet
                                                                ' tools of 15 and 20 gives toolSum 45.
                                                                toolSum = toolSum + criteriaSum
                                                                entryType = 2
                                                                ' The carried tool row stores the sum as its mark,
                                                                ' with entry type 2 and no grade. dtCriteriaSum
                                                                ' records the same sum under the tool id.
                                                                dttolMark.Rows.Add(entryType, criteriaSum, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            End If
                                                        Else
                                                            Dim drow() As DataRow
                                                            ' A carried tool without criteria is looked up among
                                                            ' the pupil's stored tool rows. When none is found,
                                                            ' no tool row at all is added for it, not even a
                                                            ' blank one.
                                                            drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            If drow.Count > 0 Then
                                                                If Not IsDBNull(drow(0).Item("ToolMark")) Then
                                                                    ' The stored tool mark enters toolSum unchanged. A
                                                                    ' null stored mark, handled in the Else, gives a
                                                                    ' blank row and adds nothing.
                                                                    toolSum = toolSum + drow(0).Item("ToolMark")
                                                                    entryType = 2
                                                                    dttolMark.Rows.Add(entryType, drow(0).Item("ToolMark"), System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            Else
                                                ' For other parts each carried criterion is graded
                                                ' by its rounded-up mark, and the tool takes the
                                                ' average.
                                                For i = 0 To dtLckToolDet.Rows.Count - 1
                                                    If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                        dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                        If dr.Count > 0 Then
                                                            Dim ctrCnt1 As Integer = 0
                                                            criteriaSum = Nothing
                                                            For k = 0 To dr.Count - 1
                                                                Dim dRow() As DataRow
                                                                dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                If dRow.Count > 0 Then
                                                                    If Not IsDBNull(dRow(0).Item("CriteriaMark")) Then
                                                                        markPer = dRow(0).Item("CriteriaMark")
                                                                        ' This rounds up to a whole grade point and lifts 0
                                                                        ' to 1: 2.3 becomes 3, 3 stays 3, and 0 becomes 1.
                                                                        ' The stored criterion mark keeps its own value;
                                                                        ' only the GradePoint lookup uses markPer.
                                                                        If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                            markPer = Int(markPer) + 1
                                                                        End If
                                                                        ' criteriaSum adds the stored mark, not the rounded
                                                                        ' markPer, so the tool average keeps its decimals.
                                                                        ' For example, stored 2.3 and 4 add up to 6.3, while
                                                                        ' their grades are looked up as points 3 and 4.
                                                                        criteriaSum = criteriaSum + dRow(0).Item("CriteriaMark")
                                                                        getGrade(transObj)
                                                                        ' For any mark of 0 or more, the round-up leaves
                                                                        ' markPer as a whole number of at least 1, so this
                                                                        ' filter compares whole grade points.
                                                                        drGrade = dt.Select("GradePoint =" & markPer)
                                                                        If drGrade.Count > 0 Then
                                                                            grade = drGrade(0).Item("GradeId")
                                                                        End If
                                                                        entryType = 3
                                                                        dtCrtMark.Rows.Add(entryType, dRow(0).Item("CriteriaMark"), grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                        ctrCnt1 = ctrCnt1 + 1
                                                                    Else
                                                                        entryType = 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    End If
                                                                End If
                                                            Next
                                                            If ctrCnt1 > 0 Then
                                                                ' dtCriteriaSum keeps the raw criteria sum, while
                                                                ' the tool row below gets the average over all
                                                                ' criteria of the tool.
                                                                dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                                ' The tool mark is the average over all criteria of
                                                                ' the tool, blanks included. For example, 4, 3 and a
                                                                ' blank give 7 / 3 = 2.33, looked up as grade point
                                                                ' 3. toolSum collects 2.33, not the rounded point.
                                                                mark = getTwoDecimals(criteriaSum / dr.Count)
                                                                ' In this mode toolSum is a sum of tool averages.
                                                                ' The pupil result later divides it by the number of
                                                                ' tools in dtLckToolDet.
                                                                toolSum = toolSum + mark
                                                                markPer = mark
                                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                    markPer = Int(markPer) + 1
                                                                End If
                                                                entryType = 3
                                                                getGrade(transObj)
                                                                drGrade = dt.Select("GradePoint =" & markPer)
                                                                If drGrade.Count > 0 Then
                                                                    grade = drGrade(0).Item("GradeId")
                                                                End If
                                                                ' The tool row holds the two-decimal average as its
                                                                ' mark and the id of the grade found for the
                                                                ' rounded-up point, as entry type 3.
                                                                dttolMark.Rows.Add(entryType, mark, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            End If
                                                        Else
                                                            Dim drow() As DataRow
                                                            ' As in part 1, a tool without criteria that has no
                                                            ' stored row adds no tool row at all.
                                                            drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            If drow.Count > 0 Then
                                                                If Not IsDBNull(drow(0).Item("ToolMark")) Then
                                                                    toolSum = toolSum + drow(0).Item("ToolMark")
                                                                    ' A tool without criteria keeps its stored mark and
                                                                    ' is graded by the same rounded-up point.
                                                                    markPer = drow(0).Item("ToolMark")
                                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                        markPer = Int(markPer) + 1
                                                                    End If
                                                                    entryType = 3
                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradePoint =" & markPer)
                                                                    If drGrade.Count > 0 Then
                                                                        grade = drGrade(0).Item("GradeId")
                                                                    End If
                                                                    dttolMark.Rows.Add(entryType, drow(0).Item("ToolMark"), grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Else
                                            ' Grade mode carries stored grades by id and sums
                                            ' their grade points.
                                            For i = 0 To dtLckToolDet.Rows.Count - 1
                                                ' In grade mode a carried criterion is recognised by
                                                ' its stored GradeId rather than its mark. Its grade
                                                ' point is read from the current grade table, not
                                                ' from the stored row.
                                                If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                    dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                    If dr.Count > 0 Then
                                                        Dim ctrCnt1 As Integer = 0
                                                        criteriaSum = Nothing
                                                        For k = 0 To dr.Count - 1
                                                            Dim dRow() As DataRow
                                                            dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                            If dRow.Count > 0 Then
                                                                ' A stored GradeId absent from the grade table adds
                                                                ' no criterion row at all, not even a blank one.
                                                                If Not IsDBNull(dRow(0).Item("CriteriaGradeId")) Then
                                                                    getGrade(transObj)
                                                                    ' Val turns the stored id into a number for the
                                                                    ' filter text, so the GradeId comparison is numeric.
                                                                    drGrade = dt.Select("GradeId=" & Val(dRow(0).Item("CriteriaGradeId")))
                                                                    If drGrade.Count > 0 Then
                                                                        grade = dRow(0).Item("CriteriaGradeId")
                                                                        criteriaSum = Convert.ToDouble(criteriaSum) + Val(drGrade(0).Item("GradePoint"))
                                                                        entryType = 4
                                                                        ctrCnt1 = ctrCnt1 + 1
                                                                        ' The copied criterion row keeps the stored GradeId,
                                                                        ' with entry type 4 and no mark.
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    End If

                                                                Else
                                                                    entryType = 1
                                                                    dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))

                                                                End If
                                                            End If

                                                        Next
                                                        If ctrCnt1 > 0 Then
                                                            dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                            ' The average divides by every criterion of the
                                                            ' tool, so a criterion without a stored grade lowers
                                                            ' it. For example, points 5 and 4 over three
                                                            ' criteria give 9 / 3 = 3, which matches grade point
                                                            ' 3 exactly and adds a tool row.
                                                            mark = getTwoDecimals(criteriaSum / dr.Count)
                                                            toolSum = toolSum + mark
                                                            ' getGrade is not called again here. ctrCnt1 > 0
                                                            ' means the loop above ran getGrade, so dt still
                                                            ' holds the grades. The two-decimal average is
                                                            ' compared unrounded, so it matches only a whole
                                                            ' grade point. For example, points 4 and 3 over two
                                                            ' criteria give 3.5; no GradePoint row matches, and
                                                            ' no tool row at all is added for this tool.
                                                            drGrade = dt.Select("GradePoint=" & mark)
                                                            If drGrade.Count > 0 Then
                                                                grade = drGrade(0).Item("GradeId")
                                                                entryType = 4
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            End If
                                                        Else
                                                            entryType = 1
                                                            dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                        End If
                                                    Else
                                                        Dim drow() As DataRow
                                                        drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                        If drow.Count > 0 Then
                                                            If Not IsDBNull(drow(0).Item("ToolGradeId")) Then
                                                                getGrade(transObj)
                                                                ' A carried tool without criteria copies its stored
                                                                ' GradeId only while that id is still in the grade
                                                                ' table. Otherwise nothing is added for the tool,
                                                                ' neither a grade row nor a blank one.
                                                                drGrade = dt.Select("GradeId=" & Val(drow(0).Item("ToolGradeId")))
                                                                If drGrade.Count > 0 Then
                                                                    grade = drow(0).Item("ToolGradeId")
                                                                    ' In grade mode toolSum adds grade points, so the
                                                                    ' pupil result below is an average grade point.
                                                                    toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))
                                                                    entryType = 4
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If

                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If

                                        ' Next, the imported tools are read from the sheet,
                                        ' starting at column 3. Each criterion takes one column,
                                        ' and a tool without criteria takes one column, in
                                        ' dtToolDet / dtCriteriaDet order.
                                        criteriaSum = Nothing
                                        ' The walk follows dtToolDet row order, and within each
                                        ' tool the dtCriteriaDet order, so together they form the
                                        ' sheet's column layout. Moving one tool in either table
                                        ' shifts every later tool by that tool's column count.
                                        For j = 0 To dtToolDet.Rows.Count - 1
                                            chk = 0
                                            sameTool = 0
                                            ' Rows with id -1 take no sheet column: criteriaEntry
                                            ' is not advanced for a tool or criterion with id -1.
                                            If dtToolDet.Rows(j).Item("CourseSubjectTrialToolId") <> -1 Then
                                                ' From here dr holds the imported tool's criteria
                                                ' from dtCriteriaDet. dr.Count, which includes any
                                                ' criterion with id -1, is the divisor of this
                                                ' tool's average.
                                                dr = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(j).Item("CourseSubjectTrialToolId"))
                                                ' This method sets attendance only to "P".
                                                attendance = "P"
                                                ' A tool with criteria reads one column per
                                                ' criterion. A tool without criteria, in the Else,
                                                ' reads exactly one column.
                                                If dr.Count > 0 Then
                                                    ' criteriaSum and ToolChk start fresh for each tool
                                                    ' with criteria. criteriaSum collects raw sheet
                                                    ' values in the mark branches and grade points in
                                                    ' grade mode.
                                                    criteriaSum = Nothing
                                                    ToolChk = 0
                                                    For row As Integer = 0 To dr.Count - 1
                                                        ' A criterion with id -1 counts in dr.Count but
                                                        ' never in chk. A tool that has one can therefore
                                                        ' never reach sameTool 1. With all of its real cells
                                                        ' blank, it goes to the computed tool row with
                                                        ' criteriaSum still Nothing.
                                                        If dr(row).Item("CourseSubjectToolCriteriaId") <> -1 Then
                                                            If entryMethod = "M" Then
                                                                If cboPart.Tag = gcnstPart1Id Then
                                                                    If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                        ' Val reads the leading number of the cell: "7.5"
                                                                        ' gives 7.5, "7 marks" gives 7, and text with no
                                                                        ' number gives 0, which is stored as a 0 mark. Only
                                                                        ' a negative number is stored blank.
                                                                        mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                        ' The ids go into fields before the row is added.
                                                                        ' The same two fields are overwritten for every
                                                                        ' criterion and tool row of the pupil.
                                                                        courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                        ' criteriaSum takes the value before the sign check.
                                                                        ' A negative entry is therefore saved as a blank
                                                                        ' criterion row yet still counts in the tool sum.
                                                                        criteriaSum = criteriaSum + mark
                                                                        entryType = 2
                                                                        If mark >= 0 Then
                                                                            ' A mark of 0 or more is stored as Val read it, as
                                                                            ' entry type 2 with no grade. For example, a cell of
                                                                            ' 7 is stored as 7 and adds 7 to criteriaSum.
                                                                            dtCrtMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                        Else
                                                                            entryType = 1
                                                                            dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                        End If
                                                                    Else
                                                                        entryType = 1
                                                                        courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                        ' chk counts the blank criterion cells of this tool.
                                                                        ' When all of them are blank, the tool is saved
                                                                        ' blank through sameTool, not as 0.
                                                                        chk = chk + 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                    End If
                                                                Else
                                                                    ' For other parts in mark mode, each criterion cell
                                                                    ' gives both a mark and a grade. The mark is stored
                                                                    ' as read, and the grade comes from the rounded-up
                                                                    ' point.
                                                                    If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                        mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                        ' markPer reads the same cell again, so it starts
                                                                        ' equal to mark, and only markPer is rounded up. For
                                                                        ' example, a cell of 3.4 stores mark 3.4 and looks
                                                                        ' up grade point 4.
                                                                        markPer = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                        courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                        ' criteriaSum adds the mark before the sign check
                                                                        ' below, as in part 1. A negative cell therefore
                                                                        ' lowers the tool average even though its criterion
                                                                        ' row is blank.
                                                                        criteriaSum = criteriaSum + mark
                                                                        ' This uses the same round-up as for stored marks: 0
                                                                        ' becomes 1, and a fraction goes up to the next
                                                                        ' whole point.
                                                                        If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                            markPer = Int(markPer) + 1
                                                                        End If
                                                                        getGrade(transObj)
                                                                        drGrade = dt.Select("GradePoint =" & markPer)
                                                                        If drGrade.Count > 0 Then
                                                                            grade = drGrade(0).Item("GradeId")
                                                                        End If
                                                                        entryType = 3
                                                                        If mark >= 0 Then
                                                                            dtCrtMark.Rows.Add(entryType, mark, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                                        Else
                                                                            entryType = 1
                                                                            dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                        End If
                                                                    Else
                                                                        entryType = 1
                                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                        courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                        chk = chk + 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    End If
                                                                End If
                                                            Else
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                ' grade is cleared before each grade-mode criterion.
                                                                ' A cell whose text matches no GradeName then gives
                                                                ' grade 0 and a blank row, not the grade of the
                                                                ' previous criterion.
                                                                grade = 0
                                                                getGrade(transObj)
                                                                Dim drow() As DataRow
                                                                ' In grade mode the cell text is matched against
                                                                ' GradeName, and unknown text or a blank cell gives
                                                                ' a blank criterion row. chk is not counted here, so
                                                                ' sameTool stays 0 in grade mode and ToolChk decides
                                                                ' instead.
                                                                drow = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                                                If drow.Count > 0 Then
                                                                    grade = drow(0).Item("GradeId")
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                    ' Only a matched name adds its GradePoint. Blank and
                                                                    ' unknown cells add nothing but still count in the
                                                                    ' dr.Count divisor of the tool average.
                                                                    criteriaSum = Convert.ToDouble(criteriaSum) + Val(drow(0).Item("GradePoint"))
                                                                End If
                                                                entryType = 4
                                                                If grade > 0 Then
                                                                    ' ToolChk counts the matched criteria of this tool
                                                                    ' and is read only by the grade-mode tool decision
                                                                    ' after this loop.
                                                                    ToolChk = ToolChk + 1
                                                                    dtCrtMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                                Else
                                                                    entryType = 1
                                                                    dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                End If
                                                            End If
                                                            ' Every real criterion consumes its column, whether
                                                            ' or not the cell was blank.
                                                            criteriaEntry = criteriaEntry + 1
                                                        End If
                                                        ' sameTool is set once chk reaches the criterion
                                                        ' count, which happens only when every criterion
                                                        ' cell of the tool was blank in a mark mode.
                                                        If chk = dr.Count Then
                                                            sameTool = 1
                                                        End If
                                                    Next row
                                                    ' A tool with at least one filled criterion gets a
                                                    ' tool row built from the criteria just read.
                                                    If sameTool = 0 Then
                                                        ' This part 1 branch runs for any entryMethod. In
                                                        ' grade mode criteriaSum holds grade points, so in
                                                        ' part 1 that sum of points is what is stored as the
                                                        ' tool mark and added to toolSum.
                                                        If cboPart.Tag = gcnstPart1Id Then
                                                            entryType = 2
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            ' The part 1 tool mark is the plain sum of its
                                                            ' criterion marks.
                                                            mark = criteriaSum
                                                            ' For example, criterion marks 4, 6 and 5 give a
                                                            ' tool mark of 15, and toolSum grows by 15 before
                                                            ' the sign test.
                                                            toolSum = toolSum + mark
                                                            ' mark is negative only when negative cells outweigh
                                                            ' the rest. The tool is then stored blank, though
                                                            ' toolSum already holds the negative amount.
                                                            If mark >= 0 Then
                                                                dttolMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId)
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                            End If
                                                        Else
                                                            If entryMethod = "M" Then
                                                                entryType = 3
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                ' The divisor is all criteria of the tool, blanks
                                                                ' included. For example, 8 and 6 with one blank give
                                                                ' 14 / 3 = 4.67, graded as point 5.
                                                                mark = getTwoDecimals(criteriaSum / dr.Count)
                                                                ' toolSum takes the two-decimal average, not the
                                                                ' rounded point. The pupil result later divides the
                                                                ' sum of these averages by the number of tools.
                                                                toolSum = toolSum + mark
                                                                markPer = mark
                                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                    markPer = Int(markPer) + 1
                                                                End If
                                                                grade = 0
                                                                getGrade(transObj)
                                                                drGrade = dt.Select("GradePoint =" & markPer)
                                                                If drGrade.Count > 0 Then
                                                                    grade = drGrade(0).Item("GradeId")
                                                                End If
                                                                ' A negative average gives a blank tool row, though
                                                                ' it has already been added to toolSum.
                                                                If mark >= 0 Then
                                                                    dttolMark.Rows.Add(entryType, mark, grade, courseSubjectToolId)
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                End If
                                                            Else
                                                                entryType = 4
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                ' The grade-mode tool grade is the average grade
                                                                ' point over all criteria, rounded up, and it must
                                                                ' equal some GradePoint. toolSum then takes that
                                                                ' grade's point, not the raw average. For example,
                                                                ' points 4 and 3 with an unknown name give 7 / 3 =
                                                                ' 2.33, so grade point 3 is used and toolSum rises
                                                                ' by 3.
                                                                markPer = getTwoDecimals(criteriaSum / dr.Count)
                                                                grade = 0
                                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                    markPer = Int(markPer) + 1
                                                                End If
                                                                getGrade(transObj)
                                                                drGrade = dt.Select("GradePoint=" & strSQL(markPer))
                                                                If drGrade.Count > 0 Then
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    grade = drGrade(0).Item("GradeId")
                                                                    toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))

                                                                End If
                                                                ' A tool grade is saved only when a grade matched
                                                                ' and at least one criterion cell held a known grade
                                                                ' name.
                                                                If grade > 0 And ToolChk > 0 Then
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId)
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                End If
                                                            End If
                                                        End If
                                                    Else
                                                        ' With every criterion cell blank, the tool gets one
                                                        ' blank row and adds nothing to toolSum. Its
                                                        ' criterion rows were already added blank in the
                                                        ' loop above.
                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                        entryType = 1
                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                    End If
                                                Else
                                                    ' A tool without criteria reads a single column.
                                                    attendance = "P"
                                                    If entryMethod = "M" Then
                                                        If cboPart.Tag = gcnstPart1Id Then
                                                            If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                ' In part 1, the Val reading of the single cell is
                                                                ' the tool mark itself. For example, a cell of 12 is
                                                                ' stored as 12 and adds 12 to toolSum.
                                                                mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                ' toolSum is raised before the sign test, so a
                                                                ' negative cell lowers the total even though the
                                                                ' tool is stored blank.
                                                                toolSum = toolSum + mark
                                                                entryType = 2
                                                                If mark >= 0 Then
                                                                    dttolMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId)
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                End If
                                                            Else
                                                                ' A blank cell gives a blank tool row and adds
                                                                ' nothing to toolSum.
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                            End If

                                                        Else
                                                            If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                markPer = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                ' For other parts the single cell is stored as the
                                                                ' tool mark, with a grade. For example, 3.6 is
                                                                ' stored as 3.6, added to toolSum as 3.6 and graded
                                                                ' by point 4.
                                                                toolSum = toolSum + mark
                                                                ' Unlike the criterion round-up, 0 is not lifted to
                                                                ' 1 here, so a mark of 0 looks up grade point 0.
                                                                If (markPer - Int(markPer)) > 0 Then
                                                                    ' For example, 2.1 is looked up as point 3, while 0
                                                                    ' stays 0 and 3 stays 3.
                                                                    markPer = Int(markPer) + 1
                                                                End If
                                                                grade = 0
                                                                getGrade(transObj)
                                                                drGrade = dt.Select("GradePoint =" & markPer)
                                                                If drGrade.Count > 0 Then
                                                                    grade = drGrade(0).Item("GradeId")
                                                                End If
                                                                entryType = 3
                                                                If mark >= 0 Then
                                                                    dttolMark.Rows.Add(entryType, mark, grade, courseSubjectToolId)
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                End If
                                                            Else
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                            End If
                                                        End If
                                                    Else
                                                        getGrade(transObj)
                                                        grade = 0
                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                        ' In grade mode for a tool without criteria, the
                                                        ' cell must match a GradeName, and toolSum takes
                                                        ' that grade's GradePoint.
                                                        drGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                                        If drGrade.Count > 0 Then
                                                            grade = drGrade(0).Item("GradeId")
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            ' For example, a cell matching a grade whose
                                                            ' GradePoint is 5 stores that grade's id and adds 5
                                                            ' to toolSum. An unknown name or a blank cell stores
                                                            ' a blank row and adds nothing.
                                                            toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))
                                                        End If
                                                        entryType = 4
                                                        If grade > 0 Then
                                                            dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId)
                                                        Else
                                                            entryType = 1
                                                            dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                        End If
                                                    End If
                                                    ' The column moves on once for a tool without
                                                    ' criteria, whether its cell was blank, unknown or
                                                    ' read.
                                                    criteriaEntry = criteriaEntry + 1
                                                End If
                                            End If
                                        Next
                                        ' The part 1 pupil result is the sum of the tool marks as
                                        ' a percentage of maxMark. For example, toolSum 37.5 and
                                        ' maxMark 50 give 75, graded by the band with
                                        ' MinPercentage ≤ 75 ≤ MaxPercentage.
                                        If cboPart.Tag = gcnstPart1Id Then
                                            ' Part 1 pupil results are always entry type 2, with
                                            ' mark holding the raw total of the tool marks.
                                            entryType = 2
                                            ' getMaxMark runs for every pupil, after all tool rows
                                            ' are built and before the percentage needs maxMark.
                                            getMaxMark(transObj)
                                            grade = 0
                                            ' getTwoDecimals is applied to the total before the
                                            ' percentage is taken. For example, toolSum 42.5 with
                                            ' maxMark 50 passes 85 to ourRound.
                                            mark = getTwoDecimals(toolSum)
                                            markPer = ourRound((mark / maxMark) * 100)
                                            getGrade(transObj)
                                            ' If several bands contain the percentage, the first
                                            ' row wins; no match leaves grade at 0.
                                            drGrade = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                            If drGrade.Count > 0 Then
                                                grade = drGrade(0).Item("GradeId")
                                            End If
                                            ' saveTrialMarkEntryDet receives only entryType. The
                                            ' mark, markPer and grade set above stay in class
                                            ' fields, so they must be computed before this call.
                                            ' The pupil's tool and criterion rows are written
                                            ' after it.
                                            saveTrialMarkEntryDet(entryType, transObj)
                                            ' The tool rows are saved after the trial row and
                                            ' before the criterion rows. Clear at the start of the
                                            ' next pupil then empties both tables.
                                            saveToolDetails(dttolMark, transObj)
                                            saveCriteriaDetails(dtCrtMark, transObj)
                                        Else
                                            If entryMethod = "M" Then
                                                ' For other parts in mark mode the pupil row is
                                                ' entry type 3 and holds both the average mark and a
                                                ' grade.
                                                entryType = 3
                                                ' For other parts the pupil result is toolSum
                                                ' averaged over every tool in the wider list,
                                                ' including blank and carried tools. For example, 4,
                                                ' 3 and a blank tool give 7 / 3 = 2.33, graded as
                                                ' point 3.
                                                mark = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                                ' markPer is computed the same way and then rounded
                                                ' up for the GradePoint lookup, while mark keeps the
                                                ' two decimals.
                                                markPer = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                                grade = 0
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(transObj)
                                                drGrade = dt.Select("GradePoint=" & markPer)
                                                If drGrade.Count > 0 Then
                                                    grade = drGrade(0).Item("GradeId")
                                                End If
                                                saveTrialMarkEntryDet(entryType, transObj)
                                                saveToolDetails(dttolMark, transObj)
                                                saveCriteriaDetails(dtCrtMark, transObj)
                                            Else
                                                ' In grade mode this is the same average of grade
                                                ' points, rounded up and matched to GradePoint.
                                                mark = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                                entryType = 4
                                                markPer = mark
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(transObj)
                                                drGrade = dt.Select("GradePoint=" & markPer)
                                                If drGrade.Count > 0 Then
                                                    grade = drGrade(0).Item("GradeId")
                                                End If
                                                saveTrialMarkEntryDet(entryType, transObj)
                                                saveToolDetails(dttolMark, transObj)
                                                saveCriteriaDetails(dtCrtMark, transObj)
                                            End If
                                        End If
                                    Else
                                        ' The sheet gave no usable column here. The stored values
                                        ' of the tools not being imported are still carried over,
                                        ' and the imported tools are written blank further down.
                                        criteriaSum = Nothing
                                        ' ctrCriteria counts carried criterion marks and ctrTool
                                        ' counts carried tool-level marks or grades.
                                        Dim ctrCriteria As Integer = 0
                                        Dim ctrTool As Integer = 0

                                        If entryMethod = "M" Then
                                            If cboPart.Tag = gcnstPart1Id Then
                                                ' Stored values are carried over here exactly as in
                                                ' the branch above.
                                                For i = 0 To dtLckToolDet.Rows.Count - 1
                                                    ' As above, imported tools are skipped in the
                                                    ' carry-over and receive their blank rows after
                                                    ' these loops.
                                                    If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                        dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                        If dr.Count > 0 Then
                                                            Dim ctrCnt1 As Integer = 0
                                                            criteriaSum = Nothing
                                                            For k = 0 To dr.Count - 1
                                                                Dim dRow() As DataRow
                                                                dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                If dRow.Count > 0 Then
                                                                    If Not IsDBNull(dRow(0).Item("CriteriaMark")) Then
                                                                        criteriaSum = criteriaSum + dRow(0).Item("CriteriaMark")
                                                                        entryType = 2
                                                                        ctrCnt1 = ctrCnt1 + 1
                                                                        ctrCriteria = ctrCriteria + 1
                                                                        dtCrtMark.Rows.Add(entryType, dRow(0).Item("CriteriaMark"), System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    Else
                                                                        entryType = 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    End If
                                                                End If
                                                            Next
                                                            ' Unlike the branch with usable columns, no tool row
                                                            ' is added here for a carried tool with criteria,
                                                            ' and the same holds in the other two modes of this
                                                            ' branch. Only its criterion rows and its
                                                            ' dtCriteriaSum entry are written, and its sum is
                                                            ' added to toolSum.
                                                            If ctrCnt1 > 0 Then
                                                                dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                            End If
                                                            ' The tool total is added even when no criterion had
                                                            ' a stored mark; criteriaSum is then Nothing and
                                                            ' adds 0.
                                                            toolSum = toolSum + criteriaSum
                                                        Else
                                                            Dim drow() As DataRow
                                                            drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            If drow.Count > 0 Then
                                                                If Not IsDBNull(drow(0).Item("ToolMark")) Then
                                                                    ' The stored tool mark enters toolSum unchanged and
                                                                    ' counts in ctrTool. For example, carried tool marks
                                                                    ' 12 and 9 give toolSum 21 and ctrTool 2.
                                                                    toolSum = toolSum + drow(0).Item("ToolMark")
                                                                    entryType = 2
                                                                    ctrTool = ctrTool + 1
                                                                    dttolMark.Rows.Add(entryType, drow(0).Item("ToolMark"), System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            Else
                                                ' For other parts, carried criteria are graded by
                                                ' their rounded-up mark.
                                                For i = 0 To dtLckToolDet.Rows.Count - 1
                                                    If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                        dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                        If dr.Count > 0 Then
                                                            Dim ctrCnt1 As Integer = 0
                                                            criteriaSum = Nothing
                                                            For k = 0 To dr.Count - 1
                                                                Dim dRow() As DataRow
                                                                dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                If dRow.Count > 0 Then
                                                                    If Not IsDBNull(dRow(0).Item("CriteriaMark")) Then
                                                                        ' markPer takes the stored criterion mark only to
                                                                        ' find its grade. The stored mark itself is written
                                                                        ' back unchanged.
                                                                        markPer = dRow(0).Item("CriteriaMark")

                                                                        ' This round-up does not lift 0 to 1, so a stored 0
                                                                        ' looks up grade point 0.
                                                                        If (markPer - Int(markPer)) > 0 Then
                                                                            markPer = Int(markPer) + 1
                                                                        End If

                                                                        ' For example, stored 2.5 and 4 add 6.5 to
                                                                        ' criteriaSum, while their grades are looked up as
                                                                        ' points 3 and 4.
                                                                        criteriaSum = criteriaSum + dRow(0).Item("CriteriaMark")
                                                                        getGrade(transObj)
                                                                        drGrade = dt.Select("GradePoint =" & markPer)
                                                                        If drGrade.Count > 0 Then
                                                                            grade = drGrade(0).Item("GradeId")
                                                                        End If
                                                                        entryType = 3
                                                                        dtCrtMark.Rows.Add(entryType, dRow(0).Item("CriteriaMark"), grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                        ctrCnt1 = ctrCnt1 + 1
                                                                        ctrCriteria = ctrCriteria + 1
                                                                    Else
                                                                        entryType = 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    End If
                                                                End If
                                                            Next
                                                            If ctrCnt1 > 0 Then
                                                                dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                            End If
                                                            ' Here toolSum takes the raw criteria sum rather
                                                            ' than an average. For example, stored 3 and 4 add
                                                            ' 7.
                                                            toolSum = toolSum + criteriaSum
                                                        Else
                                                            Dim drow() As DataRow
                                                            drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            If drow.Count > 0 Then
                                                                If Not IsDBNull(drow(0).Item("ToolMark")) Then
                                                                    toolSum = toolSum + drow(0).Item("ToolMark")
                                                                    markPer = drow(0).Item("ToolMark")
                                                                    ' A carried tool without criteria is graded by its
                                                                    ' rounded-up stored mark, with 0 lifted to 1.
                                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                        markPer = Int(markPer) + 1
                                                                    End If
                                                                    entryType = 3
                                                                    ctrTool = ctrTool + 1

                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradePoint =" & markPer)
                                                                    If drGrade.Count > 0 Then
                                                                        grade = drGrade(0).Item("GradeId")
                                                                    End If
                                                                    dttolMark.Rows.Add(entryType, drow(0).Item("ToolMark"), grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Else
                                            ' Grade mode carries stored grade ids and sums their
                                            ' grade points.
                                            For i = 0 To dtLckToolDet.Rows.Count - 1
                                                If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                    dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                    If dr.Count > 0 Then
                                                        Dim ctrCnt1 As Integer = 0
                                                        criteriaSum = Nothing
                                                        For k = 0 To dr.Count - 1
                                                            Dim dRow() As DataRow
                                                            dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                            If dRow.Count > 0 Then
                                                                If Not IsDBNull(dRow(0).Item("CriteriaGradeId")) Then
                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradeId=" & Val(dRow(0).Item("CriteriaGradeId")))
                                                                    If drGrade.Count > 0 Then
                                                                        grade = dRow(0).Item("CriteriaGradeId")
                                                                        ' Each copied criterion grade adds its GradePoint
                                                                        ' and counts in ctrCriteria. A stored id missing
                                                                        ' from the grade table adds no row and no point.
                                                                        criteriaSum = Convert.ToDouble(criteriaSum) + Val(drGrade(0).Item("GradePoint"))
                                                                        entryType = 4
                                                                        ctrCnt1 = ctrCnt1 + 1
                                                                        ctrCriteria = ctrCriteria + 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    End If

                                                                Else
                                                                    entryType = 1
                                                                    dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))

                                                                End If
                                                            End If

                                                        Next
                                                        If ctrCnt1 > 0 Then
                                                            dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                        End If
                                                        ' As in mark mode, the summed grade points are added
                                                        ' whole. For example, points 4 and 3 add 7 to
                                                        ' toolSum.
                                                        toolSum = toolSum + criteriaSum
                                                    Else
                                                        Dim drow() As DataRow
                                                        drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                        If drow.Count > 0 Then
                                                            If Not IsDBNull(drow(0).Item("ToolGradeId")) Then
                                                                getGrade(transObj)
                                                                drGrade = dt.Select("GradeId=" & Val(drow(0).Item("ToolGradeId")))
                                                                If drGrade.Count > 0 Then
                                                                    grade = drow(0).Item("ToolGradeId")
                                                                    ' A carried tool grade adds its GradePoint to
                                                                    ' toolSum and counts in ctrTool, which is what
                                                                    ' allows this pupil to be saved.
                                                                    toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))
                                                                    entryType = 4
                                                                    ctrTool = ctrTool + 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If

                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If

                                        ' Every imported tool (ToolLck 1) gets a blank tool row
                                        ' and a blank row per criterion, since the sheet gave
                                        ' nothing for it.
                                        For i = 0 To dtLckToolDet.Rows.Count - 1
                                            If dtLckToolDet.Rows(i).Item("ToolLck") = 1 Then
                                                dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                If dr.Count > 0 Then
                                                    For k = 0 To dr.Count - 1
                                                        entryType = 1
                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                    Next
                                                    entryType = 1
                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                Else
                                                    entryType = 1
                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                End If
                                            End If
                                        Next

                                        criteriaSum = Nothing
                                        ' Only ctrTool, the count of carried tool-level marks or
                                        ' grades, decides whether the pupil is saved. Carried
                                        ' criterion marks alone (ctrCriteria) leave the pupil
                                        ' unsaved.
                                        If ctrTool > 0 And toolSum >= 0 Then

                                            ' When the pupil is saved, the result uses the carried
                                            ' values alone, since the imported tools are blank.
                                            ' For example, in part 1, carried tool marks 12 and 9
                                            ' with maxMark 60 give mark 21, and ourRound receives
                                            ' 35.
                                            If cboPart.Tag = gcnstPart1Id Then
                                                entryType = 2
                                                getMaxMark(transObj)
                                                grade = 0
                                                mark = getTwoDecimals(toolSum)
                                                markPer = ourRound((mark / maxMark) * 100)
                                                getGrade(transObj)
                                                drGrade = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                If drGrade.Count > 0 Then
                                                    grade = drGrade(0).Item("GradeId")
                                                End If
                                                ' The trial row goes first, then the tool rows, then
                                                ' the criterion rows, in the same order as every
                                                ' other save in this method.
                                                saveTrialMarkEntryDet(entryType, transObj)
                                                saveToolDetails(dttolMark, transObj)
                                                saveCriteriaDetails(dtCrtMark, transObj)
                                            Else

                                                If entryMethod = "M" Then
                                                    entryType = 3
                                                    ' The divisor is every tool in dtLckToolDet,
                                                    ' including the blank imported ones. For example,
                                                    ' carried tool marks 4 and 3 with two blank imported
                                                    ' tools give 7 / 4 = 1.75, looked up as point 2.
                                                    mark = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                                    grade = 0
                                                    markPer = mark
                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                        markPer = Int(markPer) + 1
                                                    End If
                                                    getGrade(transObj)
                                                    drGrade = dt.Select("GradePoint=" & markPer)
                                                    If drGrade.Count > 0 Then
                                                        grade = drGrade(0).Item("GradeId")
                                                    End If
                                                    saveTrialMarkEntryDet(entryType, transObj)
                                                    saveToolDetails(dttolMark, transObj)
                                                    saveCriteriaDetails(dtCrtMark, transObj)
                                                Else
                                                    ' Grade mode divides the carried grade points the
                                                    ' same way. For example, a single carried point of 5
                                                    ' over two tools gives 2.5, looked up as point 3.
                                                    mark = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                                    entryType = 4
                                                    markPer = mark
                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                        markPer = Int(markPer) + 1
                                                    End If
                                                    getGrade(transObj)
                                                    drGrade = dt.Select("GradePoint=" & markPer)
                                                    If drGrade.Count > 0 Then
                                                        grade = drGrade(0).Item("GradeId")
                                                    End If
                                                    saveTrialMarkEntryDet(entryType, transObj)
                                                    saveToolDetails(dttolMark, transObj)
                                                    saveCriteriaDetails(dtCrtMark, transObj)
                                                End If
                                            End If

                                        End If


                                    End If
                                Else
                                    ' In keep mode the sheet is counted the same way, but the
                                    ' pupil is written only if the imported tools are still empty.
                                    lastColumn = wsXl.UsedRange.Columns.Count
                                    criteriaEntry = 3
                                    While criteriaEntry <= lastColumn
                                        If (wsXl.Cells(ctr, criteriaEntry).value) Is Nothing Then
                                            ctrNewCnt = ctrNewCnt + 1
                                        ElseIf (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                            If entryMethod <> "M" Then
                                                getGrade(transObj)
                                                drGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                                If drGrade.Count = 0 Then
                                                    ctrNewCnt = ctrNewCnt + 1
                                                End If
                                            End If
                                        End If
                                        criteriaEntry = criteriaEntry + 1
                                    End While
                                    ' dtLckMark lists this pupil's tool entries among
                                    ' TempCouSubTrTool whose Mark, MarkInPer and GradeId are all
                                    ' null.
                                    Dim dtLckMark As DataTable = New DataTable
                                    ' optSubId chooses between the two query forms just as it did
                                    ' for the stored-marks read above.
                                    If optSubId > 0 Then
                                        ' This is the stored tool query with two extra conditions.
                                        ' The tool id must be in the TempCouSubTrTool list,
                                        ' inserted into IN (...) as given. The tool's Mark,
                                        ' MarkInPer and GradeId must all be null.
                                        sql = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                                        USATrialMarkEntryDet.Mark AS TrialMark, USATrialMarkEntryDet.MarkInPer AS TrialMarkInPer, 
                                        USATrialMarkEntryDet.GradeId AS TrialGradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark AS ToolMark,USAToolMarkEntryDet.MarkInPer AS ToolPercentage, 
                                        USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                                        FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                                        Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON (USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                                       WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND ((USATrialMarkEntryDet.AdmissionNo)=" & admnno & ") And USAToolMarkEntryDet.CourseSubjectTrialToolId in (" & TempCouSubTrTool & ") And USAToolMarkEntryDet.Mark is null And USAToolMarkEntryDet.MarkInPer IS NULL And USAToolMarkEntryDet.GradeId is null)"
                                        dtLckMark = getDataTable(sql, conSchool, transObj)
                                    Else
                                        sql = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, 
                                               USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark AS TrialMark, 
                                               USATrialMarkEntryDet.MarkInPer AS TrialMarkInPer, USATrialMarkEntryDet.GradeId AS TrialGradeId, 
                                               USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark AS ToolMark, 
                                               USAToolMarkEntryDet.MarkInPer AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                                               FROM (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN (USAToolMarkEntryDet LEFT JOIN 
                                               USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) 
                                               INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo
                                               WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND ((USATrialMarkEntryDet.AdmissionNo)=" & admnno & ") And USAToolMarkEntryDet.CourseSubjectTrialToolId in (" & TempCouSubTrTool & ") And USAToolMarkEntryDet.Mark is null And USAToolMarkEntryDet.MarkInPer IS NULL And USAToolMarkEntryDet.GradeId is null)"
                                        dtLckMark = getDataTable(sql, conSchool, transObj)
                                    End If
                                    ' The tool list is split on spaces only to count its ids. The
                                    ' same string is placed inside IN (...) above, so the count
                                    ' matches the number of ids only when they are written with a
                                    ' comma and a space. For example, "12, 15, 18" splits into
                                    ' three parts.
                                    Dim strTools() As String
                                    Dim dtToolSub As DataTable
                                    strTools = TempCouSubTrTool.Split(" "c)
                                    dtToolSub = New DataTable
                                    dtToolSub.Columns.Add("courseSubTrialTool")
                                    For Each strTool As String In strTools
                                        ' Only the row count of dtToolSub is read afterwards. The
                                        ' text of each part is not compared with anything.
                                        dtToolSub.Rows.Add(strTool)
                                    Next
                                    ' dtLckMark has one row per imported tool that is still empty,
                                    ' so equal counts mean every imported tool is unfilled for
                                    ' this pupil. If even one imported tool holds a stored mark,
                                    ' percentage or grade, nothing is written for this pupil and
                                    ' the stored values stay as they are.
                                    If dtLckMark.Rows.Count = dtToolSub.Rows.Count Then
                                        ' Even when every imported tool is empty, a row whose
                                        ' cells are all blank or unknown writes nothing.
                                        If ctrCnt > ctrNewCnt Then
                                            criteriaEntry = 3
                                            criteriaSum = Nothing
                                            ' From here the handling matches replace mode: other
                                            ' tools' stored values are carried over, then the
                                            ' sheet columns are read.
                                            If entryMethod = "M" Then
                                                ' The carry-over loops below follow the replace-mode
                                                ' ones with usable columns, including a tool row for
                                                ' each carried tool with criteria.
                                                If cboPart.Tag = gcnstPart1Id Then
                                                    For i = 0 To dtLckToolDet.Rows.Count - 1
                                                        ' Keep mode does not call deleteTempCriteria before
                                                        ' building these rows, unlike replace mode and the
                                                        ' new-pupil branch.
                                                        If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                            dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            If dr.Count > 0 Then
                                                                Dim ctrCnt1 As Integer = 0
                                                                criteriaSum = Nothing
                                                                For k = 0 To dr.Count - 1
                                                                    Dim dRow() As DataRow
                                                                    dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    If dRow.Count > 0 Then
                                                                        If Not IsDBNull(dRow(0).Item("CriteriaMark")) Then
                                                                            ' For example, stored criterion marks 2 and 5 give
                                                                            ' criteriaSum 7, which becomes the carried tool
                                                                            ' mark.
                                                                            criteriaSum = criteriaSum + dRow(0).Item("CriteriaMark")
                                                                            entryType = 2
                                                                            ctrCnt1 = ctrCnt1 + 1
                                                                            dtCrtMark.Rows.Add(entryType, dRow(0).Item("CriteriaMark"), System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                        Else
                                                                            entryType = 1
                                                                            dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                        End If
                                                                    End If
                                                                Next
                                                                If ctrCnt1 > 0 Then
                                                                    ' toolSum takes the carried tool's sum, so carried
                                                                    ' and sheet marks add up on one raw scale for the
                                                                    ' percentage.
                                                                    toolSum = toolSum + criteriaSum
                                                                    entryType = 2
                                                                    dttolMark.Rows.Add(entryType, criteriaSum, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                    dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If
                                                            Else
                                                                Dim drow() As DataRow
                                                                drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                If drow.Count > 0 Then
                                                                    If Not IsDBNull(drow(0).Item("ToolMark")) Then
                                                                        toolSum = toolSum + drow(0).Item("ToolMark")
                                                                        entryType = 2
                                                                        dttolMark.Rows.Add(entryType, drow(0).Item("ToolMark"), System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                    Else
                                                                        entryType = 1
                                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                Else
                                                    For i = 0 To dtLckToolDet.Rows.Count - 1
                                                        If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                            dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            If dr.Count > 0 Then
                                                                Dim ctrCnt1 As Integer = 0
                                                                criteriaSum = Nothing
                                                                For k = 0 To dr.Count - 1
                                                                    Dim dRow() As DataRow
                                                                    dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    If dRow.Count > 0 Then
                                                                        If Not IsDBNull(dRow(0).Item("CriteriaMark")) Then
                                                                            ' Stored criterion marks are rounded up with 0
                                                                            ' lifted to 1 here, as in replace mode with usable
                                                                            ' columns.
                                                                            markPer = dRow(0).Item("CriteriaMark")
                                                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                                markPer = Int(markPer) + 1
                                                                            End If
                                                                            criteriaSum = criteriaSum + dRow(0).Item("CriteriaMark")
                                                                            getGrade(transObj)
                                                                            drGrade = dt.Select("GradePoint =" & markPer)
                                                                            If drGrade.Count > 0 Then
                                                                                grade = drGrade(0).Item("GradeId")
                                                                            End If
                                                                            entryType = 3
                                                                            dtCrtMark.Rows.Add(entryType, dRow(0).Item("CriteriaMark"), grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                            ctrCnt1 = ctrCnt1 + 1
                                                                        Else
                                                                            entryType = 1
                                                                            dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                        End If
                                                                    End If
                                                                Next
                                                                If ctrCnt1 > 0 Then
                                                                    dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                                    ' For example, stored 5 and 4 over two criteria give
                                                                    ' 4.5, which is added to toolSum before it is looked
                                                                    ' up as point 5.
                                                                    mark = getTwoDecimals(criteriaSum / dr.Count)
                                                                    toolSum = toolSum + mark
                                                                    markPer = mark
                                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                        markPer = Int(markPer) + 1
                                                                    End If
                                                                    entryType = 3
                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradePoint =" & markPer)
                                                                    If drGrade.Count > 0 Then
                                                                        grade = drGrade(0).Item("GradeId")
                                                                    End If
                                                                    dttolMark.Rows.Add(entryType, mark, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If
                                                            Else
                                                                Dim drow() As DataRow
                                                                drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                If drow.Count > 0 Then
                                                                    If Not IsDBNull(drow(0).Item("ToolMark")) Then
                                                                        toolSum = toolSum + drow(0).Item("ToolMark")
                                                                        ' A carried tool without criteria keeps its stored
                                                                        ' mark, which is added to toolSum and graded by its
                                                                        ' rounded-up point.
                                                                        markPer = drow(0).Item("ToolMark")
                                                                        If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                            markPer = Int(markPer) + 1
                                                                        End If
                                                                        entryType = 3

                                                                        getGrade(transObj)
                                                                        drGrade = dt.Select("GradePoint =" & markPer)
                                                                        If drGrade.Count > 0 Then
                                                                            grade = drGrade(0).Item("GradeId")
                                                                        End If
                                                                        dttolMark.Rows.Add(entryType, drow(0).Item("ToolMark"), grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                    Else
                                                                        entryType = 1
                                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Else
                                                For i = 0 To dtLckToolDet.Rows.Count - 1
                                                    If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                                        dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                        If dr.Count > 0 Then
                                                            Dim ctrCnt1 As Integer = 0
                                                            criteriaSum = Nothing
                                                            For k = 0 To dr.Count - 1
                                                                Dim dRow() As DataRow
                                                                dRow = dtCriteriaMarkDet.Select("CourseSubjectToolCriteriaId = " & dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                If dRow.Count > 0 Then
                                                                    If Not IsDBNull(dRow(0).Item("CriteriaGradeId")) Then
                                                                        getGrade(transObj)
                                                                        drGrade = dt.Select("GradeId=" & Val(dRow(0).Item("CriteriaGradeId")))
                                                                        If drGrade.Count > 0 Then
                                                                            grade = dRow(0).Item("CriteriaGradeId")
                                                                            ' For example, stored grades with points 5 and 4
                                                                            ' give criteriaSum 9. Over two criteria that is 4.5,
                                                                            ' which matches no whole GradePoint, so no tool row
                                                                            ' is added.
                                                                            criteriaSum = Convert.ToDouble(criteriaSum) + Val(drGrade(0).Item("GradePoint"))
                                                                            entryType = 4
                                                                            ctrCnt1 = ctrCnt1 + 1
                                                                            dtCrtMark.Rows.Add(entryType, System.DBNull.Value, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                        End If
                                                                    Else
                                                                        entryType = 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                                    End If
                                                                End If
                                                            Next
                                                            If ctrCnt1 > 0 Then
                                                                dtCriteriaSum.Rows.Add(dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), criteriaSum)
                                                                mark = getTwoDecimals(criteriaSum / dr.Count)
                                                                toolSum = toolSum + mark
                                                                ' As above, dt still holds the grades from the loop,
                                                                ' and only an exact GradePoint match adds a tool
                                                                ' row.
                                                                drGrade = dt.Select("GradePoint=" & mark)
                                                                If drGrade.Count > 0 Then
                                                                    grade = drGrade(0).Item("GradeId")
                                                                    entryType = 4
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            End If
                                                        Else
                                                            Dim drow() As DataRow
                                                            drow = dtToolMarkDet.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                            If drow.Count > 0 Then
                                                                If Not IsDBNull(drow(0).Item("ToolGradeId")) Then
                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradeId=" & Val(drow(0).Item("ToolGradeId")))
                                                                    If drGrade.Count > 0 Then
                                                                        grade = drow(0).Item("ToolGradeId")
                                                                        ' A carried tool grade adds its GradePoint to
                                                                        ' toolSum, so the pupil average below mixes carried
                                                                        ' and sheet grade points.
                                                                        toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))
                                                                        entryType = 4
                                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                    End If

                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If

                                            ' The sheet walk starts with criteriaSum empty. It is
                                            ' reset again only for tools with criteria, which are
                                            ' the only ones that read it.
                                            criteriaSum = Nothing
                                            ' The sheet is read here exactly as in replace mode.
                                            For j = 0 To dtToolDet.Rows.Count - 1
                                                chk = 0
                                                sameTool = 0
                                                ' The -1 rule, the column order and the per-tool
                                                ' resets are the same as in the replace-mode walk.
                                                If dtToolDet.Rows(j).Item("CourseSubjectTrialToolId") <> -1 Then
                                                    dr = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(j).Item("CourseSubjectTrialToolId"))
                                                    attendance = "P"
                                                    If dr.Count > 0 Then
                                                        criteriaSum = Nothing
                                                        ToolChk = 0
                                                        For row As Integer = 0 To dr.Count - 1
                                                            If dr(row).Item("CourseSubjectToolCriteriaId") <> -1 Then
                                                                If entryMethod = "M" Then
                                                                    If cboPart.Tag = gcnstPart1Id Then
                                                                        If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                            mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                            courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                            criteriaSum = criteriaSum + mark
                                                                            entryType = 2
                                                                            If mark >= 0 Then
                                                                                dtCrtMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                            Else
                                                                                entryType = 1
                                                                                dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                            End If
                                                                        Else
                                                                            entryType = 1
                                                                            courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                            chk = chk + 1
                                                                            dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                        End If
                                                                    Else
                                                                        If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                            mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                            markPer = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                            courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                            criteriaSum = criteriaSum + mark
                                                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                                markPer = Int(markPer) + 1
                                                                            End If
                                                                            getGrade(transObj)
                                                                            drGrade = dt.Select("GradePoint =" & markPer)
                                                                            If drGrade.Count > 0 Then
                                                                                grade = drGrade(0).Item("GradeId")
                                                                            End If
                                                                            entryType = 3
                                                                            If mark >= 0 Then
                                                                                dtCrtMark.Rows.Add(entryType, mark, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                                            Else
                                                                                entryType = 1
                                                                                dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                            End If
                                                                        Else
                                                                            entryType = 1
                                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                            courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                            chk = chk + 1
                                                                            dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                        End If
                                                                    End If
                                                                Else
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                    grade = 0
                                                                    getGrade(transObj)
                                                                    Dim drow() As DataRow
                                                                    drow = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                                                    If drow.Count > 0 Then
                                                                        grade = drow(0).Item("GradeId")
                                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                        courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                        criteriaSum = Convert.ToDouble(criteriaSum) + Val(drow(0).Item("GradePoint"))
                                                                    End If
                                                                    entryType = 4
                                                                    If grade > 0 Then
                                                                        ToolChk = ToolChk + 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    Else
                                                                        entryType = 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    End If
                                                                End If
                                                                criteriaEntry = criteriaEntry + 1
                                                            End If
                                                            If chk = dr.Count Then
                                                                sameTool = 1
                                                            End If
                                                        Next row
                                                        If sameTool = 0 Then
                                                            If cboPart.Tag = gcnstPart1Id Then
                                                                entryType = 2
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                ' For example, sheet marks 6 and 9 give a tool mark
                                                                ' of 15.
                                                                mark = criteriaSum
                                                                toolSum = toolSum + mark
                                                                If mark >= 0 Then
                                                                    dttolMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId)
                                                                Else
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                End If
                                                            Else
                                                                If entryMethod = "M" Then
                                                                    entryType = 3
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    ' For example, 3 and 5 over two criteria give 4,
                                                                    ' looked up as point 4 with no rounding needed.
                                                                    mark = getTwoDecimals(criteriaSum / dr.Count)
                                                                    toolSum = toolSum + mark
                                                                    markPer = mark
                                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                        markPer = Int(markPer) + 1
                                                                    End If
                                                                    grade = 0
                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradePoint =" & markPer)
                                                                    If drGrade.Count > 0 Then
                                                                        grade = drGrade(0).Item("GradeId")
                                                                    End If
                                                                    If mark >= 0 Then
                                                                        dttolMark.Rows.Add(entryType, mark, grade, courseSubjectToolId)
                                                                    Else
                                                                        entryType = 1
                                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                    End If
                                                                Else
                                                                    entryType = 4
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    ' For example, points 5, 4 and 3 give 12 / 3 = 4, so
                                                                    ' the grade with point 4 is used and toolSum rises
                                                                    ' by 4.
                                                                    markPer = getTwoDecimals(criteriaSum / dr.Count)
                                                                    grade = 0
                                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                        markPer = Int(markPer) + 1
                                                                    End If
                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradePoint=" & strSQL(markPer))
                                                                    If drGrade.Count > 0 Then
                                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                        grade = drGrade(0).Item("GradeId")
                                                                        toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))

                                                                    End If
                                                                    If grade > 0 And ToolChk > 0 Then
                                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId)
                                                                    Else
                                                                        entryType = 1
                                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                    End If
                                                                End If
                                                            End If
                                                        Else
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            entryType = 1
                                                            dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                        End If
                                                    Else
                                                        attendance = "P"
                                                        If entryMethod = "M" Then
                                                            If cboPart.Tag = gcnstPart1Id Then
                                                                If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                    mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    ' In part 1 the single cell is the tool mark, and
                                                                    ' toolSum is raised before the sign test.
                                                                    toolSum = toolSum + mark
                                                                    entryType = 2
                                                                    If mark >= 0 Then
                                                                        dttolMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId)
                                                                    Else
                                                                        entryType = 1
                                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                    End If
                                                                Else
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                End If

                                                            Else
                                                                If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                    mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                    markPer = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    ' A cell of 0 looks up point 0 here, since 0 is not
                                                                    ' lifted for tools without criteria.
                                                                    toolSum = toolSum + mark
                                                                    If (markPer - Int(markPer)) > 0 Then
                                                                        markPer = Int(markPer) + 1
                                                                    End If
                                                                    grade = 0
                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradePoint =" & markPer)
                                                                    If drGrade.Count > 0 Then
                                                                        grade = drGrade(0).Item("GradeId")
                                                                    End If
                                                                    entryType = 3
                                                                    If mark >= 0 Then
                                                                        dttolMark.Rows.Add(entryType, mark, grade, courseSubjectToolId)
                                                                    Else
                                                                        entryType = 1
                                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                    End If
                                                                Else
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    entryType = 1
                                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                                End If
                                                            End If
                                                        Else
                                                            getGrade(transObj)
                                                            grade = 0
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            drGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                                            If drGrade.Count > 0 Then
                                                                grade = drGrade(0).Item("GradeId")
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))
                                                            End If
                                                            entryType = 4
                                                            If grade > 0 Then
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId)
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                            End If
                                                        End If
                                                        ' A tool without criteria takes one column, as in
                                                        ' the other sheet walks.
                                                        criteriaEntry = criteriaEntry + 1
                                                    End If
                                                End If
                                            Next
                                            ' The pupil result here is computed the same way as in
                                            ' replace mode.
                                            If cboPart.Tag = gcnstPart1Id Then
                                                entryType = 2
                                                getMaxMark(transObj)
                                                grade = 0
                                                mark = getTwoDecimals(toolSum)
                                                ' For example, toolSum 36 with maxMark 40 passes 90
                                                ' to ourRound.
                                                markPer = ourRound((mark / maxMark) * 100)
                                                getGrade(transObj)
                                                drGrade = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                If drGrade.Count > 0 Then
                                                    grade = drGrade(0).Item("GradeId")
                                                End If
                                                saveTrialMarkEntryDet(entryType, transObj)
                                                saveToolDetails(dttolMark, transObj)
                                                saveCriteriaDetails(dtCrtMark, transObj)
                                            Else
                                                If entryMethod = "M" Then
                                                    entryType = 3
                                                    ' The tool count is again the wider list, so
                                                    ' carried, imported and blank tools all divide
                                                    ' toolSum. For example, 8 over four tools gives 2,
                                                    ' point 2.
                                                    mark = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                                    markPer = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                                    grade = 0
                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                        markPer = Int(markPer) + 1
                                                    End If
                                                    getGrade(transObj)
                                                    drGrade = dt.Select("GradePoint=" & markPer)
                                                    If drGrade.Count > 0 Then
                                                        grade = drGrade(0).Item("GradeId")
                                                    End If
                                                    saveTrialMarkEntryDet(entryType, transObj)
                                                    saveToolDetails(dttolMark, transObj)
                                                    saveCriteriaDetails(dtCrtMark, transObj)
                                                Else
                                                    mark = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                                    entryType = 4
                                                    markPer = mark
                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                        markPer = Int(markPer) + 1
                                                    End If
                                                    getGrade(transObj)
                                                    drGrade = dt.Select("GradePoint=" & markPer)
                                                    If drGrade.Count > 0 Then
                                                        grade = drGrade(0).Item("GradeId")
                                                    End If
                                                    saveTrialMarkEntryDet(entryType, transObj)
                                                    saveToolDetails(dttolMark, transObj)
                                                    saveCriteriaDetails(dtCrtMark, transObj)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' This is a new pupil with no stored marks, so nothing is carried
                                ' over. deleteTempCriteria runs here as well, once per new pupil
                                ' row.
                                deleteTempCriteria(transObj, TempCouSubTrTool)
                                ' The blank count is the same as in the existing-pupil branches,
                                ' but here no stored values can make up for an empty row.
                                lastColumn = wsXl.UsedRange.Columns.Count
                                criteriaEntry = 3
                                While criteriaEntry <= lastColumn
                                    If (wsXl.Cells(ctr, criteriaEntry).value) Is Nothing Then
                                        ctrNewCnt = ctrNewCnt + 1
                                    ElseIf (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                        If entryMethod <> "M" Then
                                            getGrade(transObj)
                                            drGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                            If drGrade.Count = 0 Then
                                                ctrNewCnt = ctrNewCnt + 1
                                            End If
                                        End If
                                    End If
                                    criteriaEntry = criteriaEntry + 1
                                End While
                                ' A new pupil is written only if at least one expected column was
                                ' usable; otherwise nothing is saved for this row.
                                If ctrCnt > ctrNewCnt Then
                                    ' The tools not being imported get blank rows, since a new
                                    ' pupil has nothing stored for them.
                                    For i = 0 To dtLckToolDet.Rows.Count - 1
                                        ' Each carried tool of a new pupil gets one blank
                                        ' criterion row per criterion listed in dtCrtToolLock and
                                        ' one blank tool row.
                                        If dtLckToolDet.Rows(i).Item("ToolLck") = 0 Then
                                            dr = dtCrtToolLock.Select("CourseSubjectTrialToolId = " & dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                            If dr.Count > 0 Then
                                                For k = 0 To dr.Count - 1
                                                    entryType = 1
                                                    dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"), dr(k).Item("CourseSubjectToolCriteriaId"))
                                                Next
                                                entryType = 1
                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                            Else
                                                entryType = 1
                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, dtLckToolDet.Rows(i).Item("CourseSubjectTrialToolId"))
                                            End If
                                        End If
                                    Next
                                    criteriaEntry = 3
                                    ' Unlike the branches above, criteriaSum is reset for every
                                    ' tool, including tools without criteria.
                                    For j = 0 To dtToolDet.Rows.Count - 1
                                        criteriaSum = Nothing
                                        chk = 0
                                        sameTool = 0
                                        If dtToolDet.Rows(j).Item("CourseSubjectTrialToolId") <> -1 Then
                                            dr = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(j).Item("CourseSubjectTrialToolId"))
                                            attendance = "P"
                                            If dr.Count > 0 Then
                                                ToolChk = 0
                                                For row As Integer = 0 To dr.Count - 1
                                                    If dr(row).Item("CourseSubjectToolCriteriaId") <> -1 Then
                                                        If entryMethod = "M" Then
                                                            If cboPart.Tag = gcnstPart1Id Then
                                                                If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                    mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                    courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    criteriaSum = criteriaSum + mark
                                                                    entryType = 2
                                                                    If mark >= 0 Then
                                                                        dtCrtMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    Else
                                                                        entryType = 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    End If
                                                                Else
                                                                    entryType = 1
                                                                    courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    chk = chk + 1
                                                                    dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)

                                                                End If
                                                            Else
                                                                If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                                    mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                    markPer = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                    criteriaSum = criteriaSum + mark
                                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                        markPer = Int(markPer) + 1
                                                                    End If
                                                                    getGrade(transObj)
                                                                    drGrade = dt.Select("GradePoint =" & markPer)
                                                                    If drGrade.Count > 0 Then
                                                                        grade = drGrade(0).Item("GradeId")
                                                                    End If
                                                                    entryType = 3
                                                                    If mark >= 0 Then
                                                                        dtCrtMark.Rows.Add(entryType, mark, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    Else
                                                                        entryType = 1
                                                                        dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                    End If
                                                                Else
                                                                    entryType = 1
                                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                    courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                    chk = chk + 1
                                                                    dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                                End If
                                                            End If
                                                        Else
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                            grade = 0
                                                            getGrade(transObj)
                                                            Dim drow() As DataRow
                                                            drow = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                                            If drow.Count > 0 Then
                                                                grade = drow(0).Item("GradeId")
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                courseSubjectCriteriaId = dr(row).Item("CourseSubjectToolCriteriaId")
                                                                ' For example, two cells naming grades with points 4
                                                                ' and 2 give criteriaSum 6. Over three criteria the
                                                                ' average is 2, so point 2 is used.
                                                                criteriaSum = Convert.ToDouble(criteriaSum) + Val(drow(0).Item("GradePoint"))
                                                            End If
                                                            entryType = 4
                                                            If grade > 0 Then
                                                                ToolChk = ToolChk + 1
                                                                dtCrtMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId, courseSubjectCriteriaId)
                                                            Else
                                                                entryType = 1
                                                                dtCrtMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId, courseSubjectCriteriaId)
                                                            End If
                                                        End If
                                                        criteriaEntry = criteriaEntry + 1
                                                    End If
                                                    If chk = dr.Count Then
                                                        sameTool = 1
                                                    End If
                                                Next row
                                                If sameTool = 0 Then
                                                    If cboPart.Tag = gcnstPart1Id Then
                                                        entryType = 2
                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                        If dtCriteriaSum.Rows.Count > 0 Then
                                                            For i = 0 To dtCriteriaSum.Rows.Count - 1
                                                                If courseSubjectToolId = dtCriteriaSum.Rows(i).Item("CourseSubjectTrialToolId") Then
                                                                    criteriaSum = criteriaSum + dtCriteriaSum.Rows(i).Item("CriteriaSum")
                                                                End If
                                                            Next
                                                        End If
                                                        ' For example, sheet marks 4 and 5 give a tool mark
                                                        ' of 9 and add 9 to toolSum.
                                                        mark = criteriaSum
                                                        toolSum = toolSum + mark
                                                        If mark >= 0 Then
                                                            dttolMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId)
                                                        Else
                                                            entryType = 1
                                                            dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                        End If
                                                    Else
                                                        If entryMethod = "M" Then
                                                            entryType = 3
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            If dtCriteriaSum.Rows.Count > 0 Then
                                                                For i = 0 To dtCriteriaSum.Rows.Count - 1
                                                                    If courseSubjectToolId = dtCriteriaSum.Rows(i).Item("CourseSubjectTrialToolId") Then
                                                                        criteriaSum = criteriaSum + dtCriteriaSum.Rows(i).Item("CriteriaSum")
                                                                    End If
                                                                Next
                                                            End If
                                                            ' For example, 6 and 7 over two criteria give 6.5,
                                                            ' stored as the mark and looked up as point 7.
                                                            mark = getTwoDecimals(criteriaSum / dr.Count)
                                                            markPer = mark
                                                            toolSum = toolSum + mark
                                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                markPer = Int(markPer) + 1
                                                            End If
                                                            grade = 0
                                                            getGrade(transObj)
                                                            drGrade = dt.Select("GradePoint =" & markPer)
                                                            If drGrade.Count > 0 Then
                                                                grade = drGrade(0).Item("GradeId")
                                                            End If
                                                            If mark >= 0 Then
                                                                dttolMark.Rows.Add(entryType, mark, grade, courseSubjectToolId)
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                            End If
                                                        Else
                                                            entryType = 4
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            If dtCriteriaSum.Rows.Count > 0 Then
                                                                For i = 0 To dtCriteriaSum.Rows.Count - 1
                                                                    If courseSubjectToolId = dtCriteriaSum.Rows(i).Item("CourseSubjectTrialToolId") Then
                                                                        criteriaSum = criteriaSum + dtCriteriaSum.Rows(i).Item("CriteriaSum")
                                                                    End If
                                                                Next
                                                            End If
                                                            ' For example, points 3 and 4 over two criteria give
                                                            ' 3.5, rounded up to point 4.
                                                            markPer = getTwoDecimals(criteriaSum / dr.Count)
                                                            grade = 0
                                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                                markPer = Int(markPer) + 1
                                                            End If
                                                            getGrade(transObj)
                                                            drGrade = dt.Select("GradePoint=" & strSQL(markPer))
                                                            If drGrade.Count > 0 Then
                                                                courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                                grade = drGrade(0).Item("GradeId")
                                                                toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))

                                                            End If
                                                            If grade > 0 And ToolChk > 0 Then
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId)
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                    entryType = 1
                                                    dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                End If
                                            Else
                                                attendance = "P"
                                                If entryMethod = "M" Then
                                                    If cboPart.Tag = gcnstPart1Id Then
                                                        If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                            mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            toolSum = toolSum + mark
                                                            entryType = 2
                                                            If mark >= 0 Then
                                                                dttolMark.Rows.Add(entryType, mark, System.DBNull.Value, courseSubjectToolId)
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                            End If
                                                        Else
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            entryType = 1
                                                            dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                        End If

                                                    Else
                                                        If (wsXl.Cells(ctr, criteriaEntry).value) IsNot Nothing Then
                                                            mark = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                            markPer = Val((wsXl.Cells(ctr, criteriaEntry).value))
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            toolSum = toolSum + mark
                                                            ' For example, 2.1 is looked up as point 3, and 0 as
                                                            ' point 0.
                                                            If (markPer - Int(markPer)) > 0 Then
                                                                markPer = Int(markPer) + 1
                                                            End If
                                                            grade = 0
                                                            getGrade(transObj)
                                                            drGrade = dt.Select("GradePoint =" & markPer)
                                                            If drGrade.Count > 0 Then
                                                                grade = drGrade(0).Item("GradeId")
                                                            End If
                                                            entryType = 3
                                                            If mark >= 0 Then
                                                                dttolMark.Rows.Add(entryType, mark, grade, courseSubjectToolId)
                                                            Else
                                                                entryType = 1
                                                                dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                            End If
                                                        Else
                                                            courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                            entryType = 1
                                                            dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                        End If
                                                    End If
                                                Else
                                                    getGrade(transObj)
                                                    grade = 0
                                                    courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                    drGrade = dt.Select("GradeName=" & strSQL(wsXl.Cells(ctr, criteriaEntry).value))
                                                    If drGrade.Count > 0 Then
                                                        grade = drGrade(0).Item("GradeId")
                                                        courseSubjectToolId = dtToolDet.Rows(j).Item("CourseSubjectTrialToolId")
                                                        toolSum = Convert.ToDouble(toolSum) + Val(drGrade(0).Item("GradePoint"))
                                                    End If
                                                    entryType = 4
                                                    If grade > 0 Then
                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, grade, courseSubjectToolId)
                                                    Else
                                                        entryType = 1
                                                        dttolMark.Rows.Add(entryType, System.DBNull.Value, System.DBNull.Value, courseSubjectToolId)
                                                    End If
                                                End If
                                                ' A tool without criteria takes one column, whatever
                                                ' its cell held.
                                                criteriaEntry = criteriaEntry + 1
                                            End If
                                        End If
                                    Next
                                    ' The average still divides by the whole tool list, so the
                                    ' blank tools count. For example, one imported tool with point
                                    ' 4 out of three tools gives 4 / 3 = 1.33, graded as point 2.
                                    If cboPart.Tag = gcnstPart1Id Then
                                        entryType = 2
                                        ' For a new pupil, toolSum holds sheet marks only, since
                                        ' carried tools were written blank. For example, 18 with
                                        ' maxMark 30 passes 60 to ourRound.
                                        getMaxMark(transObj)
                                        grade = 0
                                        mark = getTwoDecimals(toolSum)
                                        markPer = ourRound((mark / maxMark) * 100)
                                        getGrade(transObj)
                                        drGrade = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                        If drGrade.Count > 0 Then
                                            grade = drGrade(0).Item("GradeId")
                                        End If
                                        saveTrialMarkEntryDet(entryType, transObj)
                                        saveToolDetails(dttolMark, transObj)
                                        saveCriteriaDetails(dtCrtMark, transObj)
                                    Else
                                        If entryMethod = "M" Then
                                            entryType = 3
                                            ' For example, one imported average of 4.5 among two
                                            ' tools gives 2.25, looked up as point 3.
                                            mark = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                            markPer = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                            grade = 0
                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                markPer = Int(markPer) + 1
                                            End If
                                            getGrade(transObj)
                                            drGrade = dt.Select("GradePoint=" & markPer)
                                            If drGrade.Count > 0 Then
                                                grade = drGrade(0).Item("GradeId")
                                            End If
                                            saveTrialMarkEntryDet(entryType, transObj)
                                            saveToolDetails(dttolMark, transObj)
                                            saveCriteriaDetails(dtCrtMark, transObj)
                                        Else
                                            ' Grade mode averages the sheet grade points over the
                                            ' whole tool list. For example, points 5 and 4 among
                                            ' three tools give 3, point 3.
                                            mark = getTwoDecimals(toolSum / dtLckToolDet.Rows.Count)
                                            entryType = 4
                                            markPer = mark
                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                markPer = Int(markPer) + 1
                                            End If
                                            getGrade(transObj)
                                            drGrade = dt.Select("GradePoint=" & markPer)
                                            If drGrade.Count > 0 Then
                                                grade = drGrade(0).Item("GradeId")
                                            End If
                                            saveTrialMarkEntryDet(entryType, transObj)
                                            saveToolDetails(dttolMark, transObj)
                                            saveCriteriaDetails(dtCrtMark, transObj)
                                        End If
                                    End If
                                End If
                            End If
                        Next ctr
                        ' This runs only after every pupil row. criteria is set to 1 only on this
                        ' path.
                        UpdtUploadMark(transObj, TempTool)
                        imported()
                        criteria = 1
                    Else
                        ' validCriteriaImport failed, so the mark sheet is saved over the same
                        ' path with Excel prompts off. From here, a run-time error in this method
                        ' jumps to ErrPro.
                        appXL.DisplayAlerts = False
                        On Error GoTo ErrPro
                        ' SaveAs writes the workbook back to the path it was opened from.
                        ' DeleteFile removes that file afterwards in either case.
                        wsXl.SaveAs(objDialog.FileName)
                        clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value)
ErrPro:
                        ' With no error, Err.Number is 0, so control jumps to DeleteFile and skips
                        ' the second clearExcelObjects call. Any error falls through to the
                        ' clearExcelObjects call below and then reaches DeleteFile.
                        If Err.Number = 0 Then
                            GoTo DeleteFile
                        End If
                    End If
                Else
                    ' optSubId 0 means no option subject, so that column is stored as DBNull. The
                    ' status row holds user, division, course subject, option subject, a null,
                    ' term, trial and message.
                    If optSubId = 0 Then
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Criteria file")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Criteria file")
                    End If
                    ' This jumps past the common clearExcelObjects call below, so the objects are
                    ' cleared once.
                    clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value)
                    GoTo DeleteFile
                End If
            Else
                ' checkValidExcel failed. This message differs from the admission message, and
                ' control then runs the common clearExcelObjects call and deletes the file.
                If optSubId = 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Criteria file excel sheet not valid")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Criteria file excel sheet not valid")
                End If
            End If
            ' This is reached after a completed import, after a failed checkValidExcel, and after
            ' a SaveAs error.
            clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value)
DeleteFile:
            ' The workbook is deleted on every path that found the file, whether the import
            ' completed or a check failed. A missing file is only logged.
            If Dir(markImportExcelDir) <> "" Then
                ' Dir is checked again just before Kill, so Kill runs only when the file is still
                ' at markImportExcelDir.
                Kill(markImportExcelDir)
            End If
        Else
            ' The file is missing: only a status row is added, and nothing is deleted or written
            ' for this subject in this method.
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Criteria file didn't get")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Criteria file didn't get")
            End If
        End If
    End Sub

End Class
