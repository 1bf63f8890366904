Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

#Region "ToolTempImport(TempCouSubTrTool as string,TempTool as string)"
    ''' <summary>
    ''' Imports one tool workbook for the selected class and subject using tranObj, which may be
    ''' Nothing. The second sheet holds the marks: class number in column 1, name in column 2,
    ''' then attendance in column 3 and tool marks from column 4 for Part 1, or tool values from
    ''' column 3 for the other parts. The first sheet holds the admission number in column 1 of
    ''' the same row, and data starts at row 6 on both sheets. Each student takes one of three
    ''' paths: an existing entry is replaced, an existing entry is completed only where this
    ''' import's tools are still empty, or a new entry is written. Status values written are 1
    ''' for a blank or absent value, 2 for a Part 1 mark, 3 for a Part 2 grade point and 4 for a
    ''' Part 3 grade name. File-level problems are recorded as rows in dtSubjectStatus.
    ''' </summary>
    Private Sub ToolTempImport(tranObj As OleDb.OleDbTransaction, TempCouSubTrTool As String, TempTool As String)
        ' count numbers the sheets as the two sheet loops walk them. The marks sheet is taken at 2
        ' and the admission sheet at 3. Inside the student loop it is set to 0 for each row.
        Dim count As Integer
        ' ws is the loop variable of both sheet loops. Only its Name is used, and it fetches the
        ' same sheet again through wbXl.Worksheets.
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet
        ' dtSelect holds the rows returned by each DataTable.Select on dt. Only the first row is
        ' ever read, so when several bands or points match, the first one in dt's row order
        ' decides the grade.
        Dim dtSelect() As DataRow
        ' toolexist counts the blank tool cells in the current sheet row. If it equals the row
        ' count of dtToolDet, no detail or tool rows are saved for that student.
        Dim toolexist As Integer
        ' These are form fields, not locals, so they keep values from the previous call until
        ' they are reset here.
        maxMark = 0
        ' dtTemp starts empty. For each student with an existing entry, it is replaced by that
        ' entry's detail columns joined to each stored tool row, so it has one row per stored
        ' tool.
        Dim dtTemp As DataTable = New DataTable
        ' strSQL holds each query as it is built. The text is made by concatenating the form's id
        ' fields and the admission number read from the sheet.
        Dim strSQL As String
        ' studProcStatus is the status passed to saveTrialMarkEntryDet and also the first value of
        ' each dttolMark row. It is reassigned before most rows are added, so its value at a save
        ' depends on the last assignment made in that branch.
        Dim studProcStatus As Integer = 0
        ' toolPartExists counts the filled tool cells in a row. In Part 3 it counts only cells
        ' whose text matches a grade name. A count of 0 sends the student to the branch that keeps
        ' only stored marks, or to no save at all.
        Dim toolPartExists As Integer = 0
        ' mark, attendance, markPer, admnno and grade are never passed to the save calls as
        ' arguments. Whatever these fields hold when a save runs is what that save has available.
        mark = 0
        attendance = Nothing
        markPer = 0
        admnno = 0
        ' grade starts at 0 here but is not reset for each student. When no band or grade point
        ' matches, the field still holds the grade id set for an earlier student or tool.
        grade = 0

        ' Tools covered by this import. Their row order fixes which sheet column belongs to
        ' which tool.
        dtToolDet = getTempToolDetails(tranObj, TempCouSubTrTool)

        ''Added on 21.10.2016
        ''get Tool from temp table
        dtTempTool = getTempToolDetails(tranObj, Nothing)
        ' ToolLck is 1 for a tool that this import covers and 0 for a tool it does not. When
        ' an entry is rebuilt, tools with 0 keep their stored marks and tools with 1 take the
        ' sheet value. The column is added without a type, so it holds text, and the
        ' comparisons with 0 and 1 rely on conversion.
        dtTempTool.Columns.Add("ToolLck")

        ' Compares every temp-table tool with every tool of this import. For example, 5 temp tools
        ' and 2 import tools make 10 comparisons and leave exactly 2 rows locked when the ids are
        ' distinct.
        For tor = 0 To dtTempTool.Rows.Count - 1
            ' Each row starts at 0, so a tool that no row of dtToolDet names keeps 0 and later
            ' keeps its stored marks.
            dtTempTool.Rows(tor)("ToolLck") = 0
            For to1 = 0 To dtToolDet.Rows.Count - 1
                ' A tool is locked when any row of dtToolDet has the same id.
                If dtTempTool.Rows(tor)("CourseSubjectTrialToolId") = dtToolDet.Rows(to1)("CourseSubjectTrialToolId") Then
                    ' No Exit For follows a match, so the inner loop runs to the end. A duplicate
                    ' id in dtToolDet only sets the same 1 again.
                    dtTempTool.Rows(tor)("ToolLck") = 1
                End If
            Next
        Next
        ''Added on 21.10.2016

        Dim openFileDialog As OpenFileDialog = New OpenFileDialog
        ' The dialog is not shown. It only carries the path in markImportExcelDir, which is
        ' also the file removed at the end.
        openFileDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        ' The filter is only set on the object. Since the dialog is never shown, the filter has no
        ' effect on which path is used.
        openFileDialog.Filter = "Excel files (*.xlsx)|*.xlsx"
        ' markImportExcelDir supplies the full workbook path. The same value is checked with Dir
        ' here and passed to Kill after processing.
        openFileDialog.FileName = markImportExcelDir

        ' Dir returns an empty string when the file does not exist, and that case is recorded
        ' as "Tool file didn't get".
        If Dir(openFileDialog.FileName) <> "" Then
            ' A new Excel application object is created for each call. clearExcelObjects later
            ' receives it together with wbXl and wsXl, but not wsXl2.
            appXL = New Microsoft.Office.Interop.Excel.Application

            ' The label is cleared and then set to the user and the subject being imported, so the
            ' form shows which subject the import has reached.
            lblUser.Text = " "
            lblUser.Text = userName & " - " & subName & " Importing"

            ' The workbook is opened at the path already checked with Dir. The sheets are then
            ' chosen by their position, not by their names.
            wbXl = appXL.Workbooks.Open(openFileDialog.FileName)
            ' appXL.Sheets lists the sheets of the active workbook, which is the one just
            ' opened. The sheet counted as 2 is the marks sheet.
            For Each ws In appXL.Sheets
                ' Sheets are counted from 1 in the order Excel lists them, so the second sheet in
                ' the workbook becomes the marks sheet.
                count = count + 1
                If count = 2 Then
                    ' The sheet is looked up again by name through wbXl.Worksheets, which gives
                    ' the same worksheet that ws already refers to.
                    wsXl = wbXl.Worksheets(ws.Name)
                    Exit For
                End If
            Next
            ' count is not reset between the two loops. The first loop stops at 2, so this
            ' loop reaches 3 on its first sheet and wsXl2 is the first sheet. With a single
            ' sheet in the workbook, neither wsXl nor wsXl2 is assigned by these loops.
            For Each ws In appXL.Sheets
                ' This loop continues from the count left by the first loop, so its first step
                ' gives 3.
                count = count + 1
                If count = 3 Then
                    ' wsXl2 is read only for admission numbers, from column 1 at the same row
                    ' numbers as the marks sheet.
                    wsXl2 = wbXl.Worksheets(ws.Name)
                    Exit For
                End If
            Next
            ' The checks run in order: layout of the marks sheet, then admission numbers on
            ' the first sheet, then the tool values. Each failure leads to a different message
            ' or path.
            If checkValidExcel(wsXl) Then
                ' The admission sheet is checked only after the marks sheet passed
                ' checkValidExcel. A marks-sheet failure never reaches this check.
                If checkValidExcelAdmn(wsXl2) Then

                    ' When the tool values fail, the sheet is saved back to the same path
                    ' instead of importing anything.
                    If validToolImport(wsXl, tranObj) Then
                        ' getGrade is called once here, before the per-import saves. Inside the
                        ' student loop it is called again before each grade Select.
                        Call getGrade(tranObj)

                        'Added Grade On 25.06.2018
                        If delConversionChecking(tranObj) Then
                            ' deleteConversion runs only when delConversionChecking returns True.
                            ' Both receive tranObj, the same transaction that every save in this
                            ' method receives.
                            deleteConversion(tranObj)
                        End If

                        ' Saved once per import, before the student loop. The per-student
                        ' detail saves come after.
                        saveTrialMarkEntry(tranObj)

                        ' Both saveTrialMarkEntry and saveTrialMarkentryBy run once per import
                        ' with tranObj, before any student row is read or looked up.
                        saveTrialMarkentryBy(tranObj)


                        ' Row 6 is the first data row. The last row is taken as
                        ' UsedRange.Rows.Count, which equals the last row number only when the
                        ' used range starts at row 1. Row n of the marks sheet is paired with
                        ' row n of the admission sheet, so both sheets must list students in
                        ' the same order.
                        For xrows = 6 To wsXl.UsedRange.Rows.Count
                            ' Per-student counters: toolexist counts blank tool cells,
                            ' toolPartExists counts filled ones, and toolSum is this student's
                            ' total.
                            toolexist = 0
                            ' toolPartExists, toolSum and count are reset for each row, so
                            ' filled-cell counts and totals never carry over from the previous
                            ' student.
                            toolPartExists = 0
                            toolSum = 0
                            count = 0
                            ' The admission number comes from the first sheet at the same row
                            ' number, not from a match on the class number. It is concatenated
                            ' unquoted into every query below, so it has to be numeric.
                            admnno = wsXl2.Cells(xrows, 1).value
                            ' classno and studName are read from columns 1 and 2 of the marks
                            ' sheet into form fields. The queries in this method match the student
                            ' by admnno only.
                            classno = wsXl.Cells(xrows, 1).value
                            studName = wsXl.Cells(xrows, 2).value
                            ' Finds whether this student already has a detail row for the
                            ' trial.
                            strSQL = "Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " & _
                               " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )) "
                            ' This reuses dt, which held the grade table after getGrade. From
                            ' here on, every grade Select below is preceded by another
                            ' getGrade call so that it filters the grade rows and not this
                            ' lookup.
                            dt = getDataTable(strSQL, conSchool, tranObj)
                            ' A student with an existing detail row goes to replace or
                            ' complete, depending on chkRplceMrkEntry. A student with no row
                            ' goes to the new-entry path.
                            If dt.Rows.Count > 0 Then
                                ' Replace path: the student's tool rows are rebuilt. Tools
                                ' outside this import keep the marks read into dtTemp, and
                                ' tools of this import take the sheet values.
                                If chkRplceMrkEntry.Checked = True Then

                                    'delete tool
                                    deleteTempTool(tranObj, TempCouSubTrTool)
                                    ' Both versions of the query return the same column names:
                                    ' TrialEntryDetId, ToolEntryDetId, Mark, Percentage, ToolMark,
                                    ' ToolGradeId and so on. The code below reads either result by
                                    ' those names without checking which one ran.
                                    If optSubId > 0 Then
                                        ' With an optional subject, the join goes through
                                        ' USAStudentOptions filtered on optSubId. In this
                                        ' query the mark and percentage columns come back as
                                        ' text, with an empty string where the stored value is
                                        ' null.
                                        strSQL = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " &
                                                  "CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, " &
                                                  "USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) As ToolMark, " &
                                                  "CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) As ToolPercentage, USAToolMarkEntryDet.GradeId As ToolGradeId, USAGradeMaster_1.GradeName As ToolGradeName, USAToolMarkEntryDet.Description As ToolDescription" &
                                                  " FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN " &
                                                  "Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON " &
                                                  "(USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)" &
                                                  " WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " ) AND ((USAStudentOptions.SubjectId)=" & optSubId & ")) "
                                    Else
                                        ' Without an optional subject there is no
                                        ' USAStudentOptions join, and mark and percentage
                                        ' columns come back as stored, nulls included.
                                        strSQL = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " &
                                                  "USATrialMarkEntryDet.Mark AS Mark, USATrialMarkEntryDet.MarkInPer AS Percentage, " &
                                                  "USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark AS ToolMark, " &
                                                  "USAToolMarkEntryDet.MarkInPer AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription" &
                                                  " FROM USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN " &
                                                  "(USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" &
                                                  " WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " ))"
                                    End If

                                    ' Both branches pass the value tranObj holds, so the query
                                    ' runs inside the transaction whenever there is one.
                                    If tranObj Is Nothing Then
                                        dtTemp = getDataTable(strSQL, conSchool, Nothing)
                                    Else
                                        dtTemp = getDataTable(strSQL, conSchool, tranObj)
                                    End If

                                    ' cboPart.Tag equal to gcnstPart1Id selects the Part 1 mark
                                    ' path. Otherwise, entryMethod "M" selects Part 2, and any
                                    ' other value falls to the Part 3 grade-name path.
                                    If cboPart.Tag = gcnstPart1Id Then 'Part 1
                                        ' dttolMark is shared across students, so it is
                                        ' cleared before each student's tool rows are built.
                                        ' Each row is (status, mark, grade, tool id).
                                        dttolMark.Clear()

                                        ' Only "A" or "a" marks absence. Any other value,
                                        ' blank included, is treated as present.
                                        If wsXl.Cells(xrows, 3).value = "A" Or wsXl.Cells(xrows, 3).value = "a" Then
                                            ' Any other spelling, such as "ab" or "Absent", is not
                                            ' treated as absent and goes to the present branch.
                                            attendance = "A"
                                            ' Absent: the detail row is saved with status 1, and
                                            ' every tool in the temp table, locked or not, gets
                                            ' a blank row.
                                            studProcStatus = 1
                                            saveTrialMarkEntryDet(studProcStatus, tranObj)

                                            'save Tool
                                            For temptoolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                ' Tool ids here come from dtTempTool, not dtToolDet,
                                                ' so the absent student gets rows for both locked
                                                ' and unlocked tools. For example, 5 temp tools give
                                                ' 5 blank rows.
                                                courseSubjectToolId = dtTempTool.Rows(temptoolrec)("CourseSubjectTrialToolId")
                                                ' Only the status and the tool id are set; mark and
                                                ' grade stay null.
                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                            Next
                                            ' All of the student's tool rows are passed in one
                                            ' call. dttolMark is cleared again at the start of the
                                            ' next student's branch.
                                            saveToolDetails(dttolMark, tranObj)
                                        Else

                                            ' This is the second clear for this student; dttolMark
                                            ' is already empty when this branch starts.
                                            dttolMark.Clear()
                                            attendance = "P"

                                            ' Status 2 is set before counting. The tool loops
                                            ' below change it row by row, and it is set again
                                            ' before the detail save.
                                            studProcStatus = 2
                                            ' Counts filled tool cells in this row. A cell
                                            ' holding text counts as filled even though Val may
                                            ' later read it as 0.
                                            For allrows = 4 To wsXl.UsedRange.Columns.Count
                                                ' Only a cell whose value is Nothing is empty. A
                                                ' cell holding an empty string or spaces is not
                                                ' Nothing, so it counts as filled.
                                                If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                                Else
                                                    toolPartExists = toolPartExists + 1
                                                End If
                                            Next

                                            ' At least one tool cell is filled. Stored marks of
                                            ' tools outside this import are carried into
                                            ' dttolMark and toolSum first, then the sheet values
                                            ' are added.
                                            If toolPartExists > 0 Then
                                                ' All temp tools are walked, but only unlocked ones
                                                ' are handled here. Locked tools get their rows from
                                                ' the column loop that follows.
                                                For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                    If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                        ' Only the first stored row found for a tool is
                                                        ' used.
                                                        Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                        ' An unlocked tool with no stored row in dtTemp gets
                                                        ' no row at all in dttolMark.
                                                        If dtTselRows.Count > 0 Then
                                                            ' With the optional-subject query, ToolMark is text,
                                                            ' so a stored null arrives as an empty string rather
                                                            ' than DBNull.
                                                            If IsDBNull(dtTselRows(0)("ToolMark")) = False Then

                                                                ' Stored marks are added before any sheet value. For
                                                                ' example, stored 8 and 12 put toolSum at 20 before
                                                                ' the columns are read.
                                                                toolSum = toolSum + dtTselRows(0)("ToolMark")

                                                                studProcStatus = 2
                                                                ' The stored mark is copied unchanged. The grade
                                                                ' column stays null because Part 1 grades only the
                                                                ' whole entry, not each tool.
                                                                dttolMark.Rows.Add(studProcStatus, dtTselRows(0)("ToolMark"), DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                            Else
                                                                ' An unlocked tool whose stored mark is null is
                                                                ' rewritten blank with status 1.
                                                                studProcStatus = 1

                                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                            End If
                                                        End If
                                                    End If

                                                Next
                                                ' Columns map to tools by position: column 4 is row
                                                ' 0 of dtToolDet, column 5 is row 1, and so on. The
                                                ' sheet columns must follow dtToolDet's row order. A
                                                ' column beyond the last tool keeps tool id 0.
                                                For allrows = 4 To wsXl.UsedRange.Columns.Count

                                                    ' Status starts at 2 for each column and drops to 1
                                                    ' only for a blank cell or a negative value.
                                                    studProcStatus = 2
                                                    ' Reset to 0 for each column so that a column past
                                                    ' the last import tool does not reuse the previous
                                                    ' column's tool id.
                                                    courseSubjectToolId = 0
                                                    ' Finds the dtToolDet row whose index is the column
                                                    ' number minus 4. For example, column 6 gives row 2,
                                                    ' and the loop stops there.
                                                    For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                        If Toolrow = allrows - 4 Then
                                                            courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                            Exit For

                                                        End If
                                                    Next
                                                    ' A blank cell writes a blank row for its tool and
                                                    ' adds to toolexist, which decides below whether
                                                    ' anything is saved.
                                                    If wsXl.Cells(xrows, allrows).value Is Nothing Then
                                                        studProcStatus = 1
                                                        dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                        toolexist = toolexist + 1
                                                    Else
                                                        ' Val reads the leading number of the cell: "12.5"
                                                        ' gives 12.5 and "ab" gives 0.
                                                        mark = Val(wsXl.Cells(xrows, allrows).value)

                                                        ' toolSum reads the cell with Val again instead of
                                                        ' using mark, so a negative value is still added to
                                                        ' the total while its tool row is written blank. For
                                                        ' example, cells 10 and -2 give a toolSum of 8.
                                                        toolSum = toolSum + Val(wsXl.Cells(xrows, allrows).value)

                                                        ' A negative value is written as a blank tool row
                                                        ' with status 1.
                                                        If mark >= 0 Then
                                                            ' A value of 0 passes this test and is stored as a
                                                            ' mark with status 2.
                                                            dttolMark.Rows.Add(studProcStatus, mark, DBNull.Value, courseSubjectToolId)
                                                        Else
                                                            studProcStatus = 1
                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                        End If
                                                    End If
                                                Next

                                                ' toolexist equals the tool count only when every
                                                ' tool column is blank, and then nothing is saved
                                                ' for this student. For example, 3 tools with 3
                                                ' blank cells means no save.
                                                If toolexist <> dtToolDet.Rows.Count Then
                                                    ' The tool loops leave studProcStatus at whatever
                                                    ' the last tool row needed, so it is set back to the
                                                    ' entry status before the detail row is saved.
                                                    studProcStatus = 2
                                                    ' maxMark was set to 0 at the start of the call.
                                                    ' getMaxMark runs for each student just before the
                                                    ' percentage that divides by it.
                                                    getMaxMark(tranObj)
                                                    ' The entry mark is the combined total of stored
                                                    ' unlocked marks and sheet values, passed through
                                                    ' getTwoDecimals before the percentage is taken from
                                                    ' it.
                                                    mark = getTwoDecimals(toolSum)
                                                    ' Gives the percentage of the tool total against
                                                    ' maxMark, rounded by ourRound: a total of 37.5 out
                                                    ' of 50 gives 75. maxMark must be non-zero here.
                                                    markPer = ourRound(mark / maxMark * 100)

                                                    getGrade(tranObj)

                                                    ' dt was overwritten by the entry lookup for this
                                                    ' student, so the getGrade call just above has to
                                                    ' stay. This Select filters on MinPercentage and
                                                    ' MaxPercentage, which only the grade table has.
                                                    ' Both band ends are inclusive, so 75 falls in a 70
                                                    ' to 79 band. If no band matches, grade is left as
                                                    ' it was.
                                                    dtSelect = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                    ' With overlapping bands, the first matching row in
                                                    ' dt order gives the grade.
                                                    If dtSelect.Count > 0 Then

                                                        ' The band's GradeId becomes the entry grade. The
                                                        ' tool rows in dttolMark keep a null grade.
                                                        grade = dtSelect(0)("GradeId")
                                                    End If

                                                    ' Every branch saves the detail row first and its
                                                    ' tool rows second.
                                                    saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                    ' dttolMark now holds the rows for unlocked tools
                                                    ' first, then one row for each sheet column from
                                                    ' column 4 on.
                                                    saveToolDetails(dttolMark, tranObj)
                                                End If
                                            Else
                                                ' No tool cell is filled. Only the stored marks of
                                                ' tools outside this import are kept, and the tools
                                                ' of this import are written blank.
                                                Dim toolCount As Integer = 0

                                                ' toolCount counts only unlocked tools that have a
                                                ' stored mark. Rows for stored nulls are added but
                                                ' not counted.
                                                For temptoolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                    If dtTempTool.Rows(temptoolrec)("ToolLck") = 0 Then
                                                        Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(temptoolrec)("CourseSubjectTrialToolId"))
                                                        If dtTselRows.Count > 0 Then
                                                            If IsDBNull(dtTselRows(0)("ToolMark")) = False Then

                                                                ' For example, stored marks 6 and 9 give a toolSum
                                                                ' of 15 and a toolCount of 2, so the entry mark
                                                                ' becomes 15.
                                                                toolSum = toolSum + dtTselRows(0)("ToolMark")

                                                                studProcStatus = 2
                                                                dttolMark.Rows.Add(studProcStatus, dtTselRows(0)("ToolMark"), DBNull.Value, dtTempTool.Rows(temptoolrec)("CourseSubjectTrialToolId"))
                                                                toolCount = toolCount + 1
                                                            Else
                                                                studProcStatus = 1

                                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(temptoolrec)("CourseSubjectTrialToolId"))

                                                            End If
                                                        End If
                                                    End If
                                                Next
                                                ' Tools of this import have no sheet value in this
                                                ' branch, so each is written blank with status 1.
                                                For temptoolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                    ' Locked tools are added after the unlocked ones, so
                                                    ' every temp tool ends up with exactly one row when
                                                    ' each has a stored row.
                                                    If dtTempTool.Rows(temptoolrec)("ToolLck") = 1 Then
                                                        studProcStatus = 1
                                                        dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(temptoolrec)("CourseSubjectTrialToolId"))
                                                    End If
                                                Next
                                                ' toolCount above 0 means at least one stored mark
                                                ' was found. Without one, nothing is saved for the
                                                ' student.
                                                If toolSum >= 0 And toolCount > 0 Then
                                                    studProcStatus = 2
                                                    getMaxMark(tranObj)
                                                    mark = getTwoDecimals(toolSum)
                                                    ' Same percentage formula as the filled-sheet
                                                    ' branch, but only stored marks count. For example,
                                                    ' 15 out of a maxMark of 50 gives 30.
                                                    markPer = ourRound(mark / maxMark * 100)
                                                    getGrade(tranObj)
                                                    dtSelect = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                    If dtSelect.Count > 0 Then

                                                        grade = dtSelect(0)("GradeId")
                                                    End If

                                                    ' The detail row is saved before its tool rows,
                                                    ' using the mark, percentage and grade just computed
                                                    ' from the stored marks.
                                                    saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                    saveToolDetails(dttolMark, tranObj)
                                                End If

                                            End If
                                        End If
                                    ElseIf entryMethod = "M" Then ' Part 2
                                        ' Part 2 replace: values are grade points entered as
                                        ' numbers, and each tool row carries both the point
                                        ' and its grade id.
                                        dttolMark.Clear()

                                        ' The counters are set again here, although they were
                                        ' already zeroed for this row, so the Part 2 counts start
                                        ' from 0 here as well.
                                        toolPartExists = 0
                                        toolSum = 0
                                        ' Status 3 marks a Part 2 grade-point entry on the detail
                                        ' row and on each tool row that carries a value.
                                        studProcStatus = 3
                                        attendance = "P"
                                        ' Part 2 has no attendance column, so tool values
                                        ' start at column 3 and the student is always recorded
                                        ' as present.
                                        For allrows = 3 To wsXl.UsedRange.Columns.Count
                                            ' Counting starts at column 3 because column 3 already
                                            ' holds the first tool value in Part 2.
                                            If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                            Else
                                                toolPartExists = toolPartExists + 1
                                            End If
                                        Next

                                        ' At least one Part 2 cell is filled, so stored points of
                                        ' unlocked tools are gathered first and the sheet points
                                        ' follow.
                                        If toolPartExists > 0 Then
                                            For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                    Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                    If dtTselRows.Count > 0 Then
                                                        If IsDBNull(dtTselRows(0)("ToolMark")) = False Then

                                                            ' A stored Part 2 ToolMark is a grade point, so
                                                            ' toolSum stays a sum of points across stored and
                                                            ' sheet tools.
                                                            toolSum = toolSum + dtTselRows(0)("ToolMark")
                                                            ' In Part 2 a stored tool keeps its own grade id
                                                            ' alongside its mark.
                                                            grade = dtTselRows(0)("ToolGradeId")
                                                            studProcStatus = 3
                                                            ' The stored mark and grade id are both copied into
                                                            ' the row, so the tool keeps its earlier grade
                                                            ' unchanged.
                                                            dttolMark.Rows.Add(studProcStatus, dtTselRows(0)("ToolMark"), grade, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                        Else
                                                            studProcStatus = 1

                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                        End If
                                                    End If
                                                End If

                                            Next

                                            For allrows = 3 To wsXl.UsedRange.Columns.Count

                                                studProcStatus = 3
                                                ' Reset for each column, so columns past the last
                                                ' import tool keep tool id 0.
                                                courseSubjectToolId = 0
                                                ' Column 3 maps to row 0 of dtToolDet, column 4 to
                                                ' row 1, and so on.
                                                For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                    If Toolrow = allrows - 3 Then
                                                        courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                        Exit For
                                                    End If
                                                Next
                                                ' A blank Part 2 cell writes a blank row and adds to
                                                ' toolexist, exactly as in Part 1.
                                                If wsXl.Cells(xrows, allrows).value Is Nothing Then
                                                    studProcStatus = 1
                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    toolexist = toolexist + 1
                                                Else

                                                    ' mark keeps the raw value for the tool row, and
                                                    ' markPer gets the rounded-up form used only for the
                                                    ' grade lookup. For example, 6.2 is stored as 6.2
                                                    ' with the grade whose point is 7.
                                                    mark = Val(wsXl.Cells(xrows, allrows).value)
                                                    markPer = Val(wsXl.Cells(xrows, allrows).value)

                                                    ' Rounds up to a whole grade point and raises 0 to
                                                    ' 1: 6.2 gives 7, 7 stays 7, and 0 gives 1. The
                                                    ' grade is then taken from the row whose GradePoint
                                                    ' equals this number exactly.
                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                        markPer = Int(markPer) + 1
                                                    End If
                                                    ' getGrade reloads dt before each lookup because dt
                                                    ' may hold another query's rows at this point.
                                                    getGrade(tranObj)
                                                    ' Needs an exact match, which is why markPer was
                                                    ' first made a whole number.
                                                    dtSelect = dt.Select("GradePoint =" & markPer)
                                                    ' If no row has this grade point, grade keeps the
                                                    ' value from an earlier lookup, and that id is
                                                    ' written on this tool row.
                                                    If dtSelect.Count > 0 Then
                                                        grade = dtSelect(0)("GradeId")
                                                    End If


                                                    ' The raw value is added, not the rounded one, so
                                                    ' 6.2 adds 6.2 to toolSum.
                                                    toolSum = toolSum + Val(wsXl.Cells(xrows, allrows).value)
                                                    If mark >= 0 Then
                                                        ' The row stores the raw point as the mark and the
                                                        ' looked-up grade id.
                                                        dttolMark.Rows.Add(studProcStatus, mark, grade, courseSubjectToolId)
                                                    Else
                                                        studProcStatus = 1
                                                        dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    End If
                                                End If
                                            Next

                                            ' Skipped only when every import column in the row is
                                            ' blank.
                                            If toolexist <> dtToolDet.Rows.Count Then
                                                ' Averages over every tool in the temp table, blank
                                                ' ones included, so blanks lower the result. A total
                                                ' of 26 over 4 tools gives 6.5, which rounds up to
                                                ' grade point 7.
                                                mark = getTwoDecimals(toolSum / dtTempTool.Rows.Count)

                                                ' markPer starts from the same average as mark, and
                                                ' only markPer is rounded up. For example, an
                                                ' average of 6.5 stays 6.5 as the mark and becomes 7
                                                ' for the lookup.
                                                markPer = getTwoDecimals(toolSum / dtTempTool.Rows.Count)
                                                studProcStatus = 3

                                                ' Whole-number averages other than 0 pass unchanged.
                                                ' For example, 7.00 stays 7 and matches grade point
                                                ' 7.
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(tranObj)
                                                dtSelect = dt.Select("GradePoint=" & markPer)
                                                If dtSelect.Count > 0 Then
                                                    grade = dtSelect(0)("GradeId")
                                                End If

                                                ' The entry saves with status 3, the average as its
                                                ' mark and the grade whose point equals the rounded
                                                ' average.
                                                saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                saveToolDetails(dttolMark, tranObj)
                                            End If
                                        Else
                                            ' No Part 2 value in the sheet: stored points of
                                            ' tools outside this import are kept, and the entry
                                            ' is recomputed from them when at least one exists.
                                            Dim toolCount As Integer = 0
                                            ' Only unlocked tools with a stored point count toward
                                            ' toolCount, which alone decides whether this student
                                            ' is saved.
                                            For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                    Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                    If dtTselRows.Count > 0 Then
                                                        If IsDBNull(dtTselRows(0)("ToolMark")) = False Then

                                                            toolSum = toolSum + dtTselRows(0)("ToolMark")
                                                            markPer = Val(dtTselRows(0)("ToolMark"))
                                                            ' The stored tool's own grade id is kept on its row.
                                                            ' The entry grade is computed again further down.
                                                            grade = dtTselRows(0)("ToolGradeId")
                                                            toolCount = toolCount + 1
                                                            studProcStatus = 3
                                                            ' Stored points are carried unchanged with status 3,
                                                            ' and the stored grade id goes in the third column.
                                                            dttolMark.Rows.Add(studProcStatus, dtTselRows(0)("ToolMark"), grade, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                        Else
                                                            studProcStatus = 1

                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                        End If
                                                    End If
                                                End If
                                            Next

                                            ' Locked tools have no sheet value in this branch, so
                                            ' each gets a blank status 1 row.
                                            For temptoolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                If dtTempTool.Rows(temptoolrec)("ToolLck") = 1 Then
                                                    studProcStatus = 1
                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(temptoolrec)("CourseSubjectTrialToolId"))
                                                End If
                                            Next
                                            ' The divisor is still every tool in the temp table,
                                            ' not only the stored ones counted in toolCount.
                                            If toolSum >= 0 And toolCount > 0 Then
                                                ' For example, stored points 8 and 6 with 4 temp
                                                ' tools give 14 divided by 4, which is 3.5 and is
                                                ' rounded up to grade point 4.
                                                mark = getTwoDecimals(toolSum / dtTempTool.Rows.Count)
                                                markPer = getTwoDecimals(toolSum / dtTempTool.Rows.Count)
                                                studProcStatus = 3
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If

                                                ' dt is reloaded so that the GradePoint Select runs
                                                ' on the grade table.
                                                getGrade(tranObj)
                                                dtSelect = dt.Select("GradePoint=" & markPer)
                                                If dtSelect.Count > 0 Then
                                                    grade = dtSelect(0)("GradeId")
                                                End If


                                                ' The detail and tool saves run only when at least
                                                ' one stored point was found.
                                                saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                saveToolDetails(dttolMark, tranObj)
                                            End If

                                        End If
                                    Else 'Part 3
                                        ' Part 3: values are grade names. Each tool row stores
                                        ' the grade id with no mark, and the entry grade comes
                                        ' from the averaged grade points.
                                        dttolMark.Clear()
                                        ' Status 4 is set once for the counting pass. The later
                                        ' loops set it again for each row.
                                        studProcStatus = 4
                                        toolPartExists = 0
                                        For allrows = 3 To wsXl.UsedRange.Columns.Count
                                            If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                            Else
                                                ' getGrade runs for each filled cell because dt may
                                                ' hold another query's rows when the loop starts.
                                                getGrade(tranObj)
                                                ' The call is qualified with mdlGeneral because the
                                                ' local strSQL string hides the module member of the
                                                ' same name. A cell counts as filled only when its
                                                ' text matches a GradeName. DataTable.Select
                                                ' compares text without regard to case by default,
                                                ' so "a" matches "A".
                                                dtSelect = dt.Select("GradeName=" & mdlGeneral.strSQL(wsXl.Cells(xrows, allrows).value))
                                                ' Only a cell whose text matches a grade name
                                                ' counts. Text that matches nothing leaves
                                                ' toolPartExists unchanged.
                                                If dtSelect.Count > 0 Then
                                                    toolPartExists = toolPartExists + 1

                                                End If

                                            End If
                                        Next

                                        If toolPartExists > 0 Then
                                            ' dt is loaded with the grade table before the stored
                                            ' grades are read.
                                            getGrade(tranObj)

                                            For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                    Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                    If dtTselRows.Count > 0 Then
                                                        ' Part 3 tests ToolGradeId rather than ToolMark,
                                                        ' because Part 3 tool rows carry a grade id and no
                                                        ' mark.
                                                        If IsDBNull(dtTselRows(0)("ToolGradeId")) = False Then
                                                            getGrade(tranObj)
                                                            ' The stored grade id is looked up in the grade
                                                            ' table to find its grade point.
                                                            dtSelect = dt.Select("GradeId=" & Val(dtTselRows(0)("ToolGradeId")))

                                                            ' A stored grade id that is missing from the grade
                                                            ' table produces no row for that tool and adds
                                                            ' nothing to toolSum.
                                                            If dtSelect.Count > 0 Then
                                                                grade = dtTselRows(0)("ToolGradeId")
                                                                ' Part 3 totals grade points, not marks.
                                                                toolSum = toolSum + Val(dtSelect(0)("GradePoint"))
                                                                studProcStatus = 4
                                                                ' The mark column stays null, and the stored grade
                                                                ' id is copied with status 4.
                                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, grade, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                            End If

                                                        Else
                                                            ' An unlocked tool with no stored grade is rewritten
                                                            ' blank with status 1.
                                                            studProcStatus = 1

                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                        End If
                                                    End If
                                                End If

                                            Next

                                            ' Columns from 3 map to dtToolDet rows by position, in
                                            ' the same way as in Part 2.
                                            For allrows = 3 To wsXl.UsedRange.Columns.Count

                                                studProcStatus = 4
                                                courseSubjectToolId = 0
                                                For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                    If Toolrow = allrows - 3 Then
                                                        ' The tool id comes from dtToolDet at the column's
                                                        ' position. Columns past the last import tool keep
                                                        ' tool id 0.
                                                        courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                        Exit For
                                                    End If
                                                Next

                                                ' Every column is looked up here, blank cells
                                                ' included. A cell whose text matches no GradeName
                                                ' adds nothing.
                                                getGrade(tranObj)
                                                ' A cell whose text matches no GradeName adds no
                                                ' tool row at all. In Parts 1 and 2, by contrast, a
                                                ' blank cell gets a status 1 row.
                                                dtSelect = dt.Select("GradeName=" & mdlGeneral.strSQL(wsXl.Cells(xrows, allrows).value))
                                                If dtSelect.Count > 0 Then

                                                    ' The matched grade's id goes on the tool row, and
                                                    ' its GradePoint is added to the total.
                                                    grade = dtSelect(0)("GradeId")

                                                    toolSum = toolSum + Val(dtSelect(0)("GradePoint"))


                                                    ' A matched GradeId of 0 or less is written as a
                                                    ' blank status 1 row. Its grade point has already
                                                    ' been added to toolSum at that point.
                                                    If grade > 0 Then
                                                        dttolMark.Rows.Add(studProcStatus, DBNull.Value, grade, courseSubjectToolId)

                                                    Else
                                                        studProcStatus = 1
                                                        dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    End If
                                                End If

                                            Next

                                            ' The test is strictly greater than 0 here. If every
                                            ' matched grade has grade point 0, nothing is saved
                                            ' for the student.
                                            If toolSum > 0 Then

                                                ' Averages grade points over all tools in the temp
                                                ' table and then rounds up. Points 8, 8 and 7 over 3
                                                ' tools give 7.67, which becomes grade point 8.
                                                mark = getTwoDecimals(toolSum / dtTempTool.Rows.Count)

                                                ' markPer starts from the averaged points in mark.
                                                ' Only markPer is rounded up for the lookup.
                                                markPer = mark
                                                ' For example, 7.67 becomes 8, while 7 stays 7 and
                                                ' matches grade point 7 exactly.
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(tranObj)
                                                ' The entry grade is the row whose GradePoint equals
                                                ' the rounded average. If no row matches, grade
                                                ' keeps the last tool's id.
                                                dtSelect = dt.Select("GradePoint=" & markPer)
                                                If dtSelect.Count > 0 Then
                                                    grade = dtSelect(0)("GradeId")
                                                End If


                                                ' The detail save runs before the tool rows are
                                                ' saved, as in the other parts.
                                                saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                saveToolDetails(dttolMark, tranObj)
                                            End If

                                        Else
                                            Dim toolCount As Integer = 0
                                            ' getGrade runs before the loop, and again for each
                                            ' stored grade inside it.
                                            getGrade(tranObj)
                                            For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                    Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                    If dtTselRows.Count > 0 Then
                                                        If IsDBNull(dtTselRows(0)("ToolGradeId")) = False Then

                                                            getGrade(tranObj)
                                                            ' The stored tool's grade id is looked up to find
                                                            ' its grade point, so that the average uses points.
                                                            dtSelect = dt.Select("GradeId=" & Val(dtTselRows(0)("ToolGradeId")))

                                                            If dtSelect.Count > 0 Then
                                                                ' Only stored grades found in the grade table raise
                                                                ' toolCount. A count of 0 means no save.
                                                                toolSum = toolSum + Val(dtSelect(0)("GradePoint"))
                                                                toolCount = toolCount + 1
                                                                grade = dtTselRows(0)("ToolGradeId")
                                                                studProcStatus = 4
                                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, grade, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                            End If

                                                        Else
                                                            studProcStatus = 1

                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                        End If
                                                    End If
                                                End If
                                            Next

                                            ' Locked tools have no usable sheet value in this
                                            ' branch, so each gets a blank status 1 row.
                                            For temptoolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                If dtTempTool.Rows(temptoolrec)("ToolLck") = 1 Then
                                                    studProcStatus = 1
                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(temptoolrec)("CourseSubjectTrialToolId"))
                                                End If
                                            Next

                                            If toolSum >= 0 And toolCount > 0 Then

                                                ' For example, stored points 9 and 8 with 3 temp
                                                ' tools give 17 divided by 3, which is 5.67 and is
                                                ' rounded up to 6.
                                                mark = getTwoDecimals(toolSum / dtTempTool.Rows.Count)
                                                markPer = mark
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(tranObj)
                                                dtSelect = dt.Select("GradePoint=" & markPer)
                                                If dtSelect.Count > 0 Then
                                                    grade = dtSelect(0)("GradeId")
                                                End If


                                                ' Only stored grades drive this save. The import's
                                                ' own tools are saved blank.
                                                saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                saveToolDetails(dttolMark, tranObj)

                                            End If
                                        End If
                                    End If

                                Else

                                    ' The complete path loads the student's stored entry and tool
                                    ' rows with the same two queries as the replace path. It does
                                    ' not call deleteTempTool first.
                                    If optSubId > 0 Then
                                        strSQL = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " &
                                                  "CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, " &
                                                  "USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) As ToolMark, " &
                                                  "CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) As ToolPercentage, USAToolMarkEntryDet.GradeId As ToolGradeId, USAGradeMaster_1.GradeName As ToolGradeName, USAToolMarkEntryDet.Description As ToolDescription" &
                                                  " FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN " &
                                                  "Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON " &
                                                  "(USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)" &
                                                  " WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " ) AND ((USAStudentOptions.SubjectId)=" & optSubId & ")) "
                                    Else
                                        strSQL = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " &
                                                  "USATrialMarkEntryDet.Mark AS Mark, USATrialMarkEntryDet.MarkInPer AS Percentage, " &
                                                  "USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark AS ToolMark, " &
                                                  "USAToolMarkEntryDet.MarkInPer AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription" &
                                                  " FROM USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN " &
                                                  "(USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" &
                                                  " WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " ))"
                                    End If

                                    ' dtTemp is read below for the stored marks of unlocked tools,
                                    ' the same way as in the replace path.
                                    If tranObj Is Nothing Then
                                        dtTemp = getDataTable(strSQL, conSchool, Nothing)
                                    Else
                                        dtTemp = getDataTable(strSQL, conSchool, tranObj)
                                    End If

                                    ' tools of this import that have no mark, percentage or grade yet
                                    If optSubId > 0 Then
                                        ' Same columns as the query above, restricted to this
                                        ' import's tool ids. Only tool rows whose Mark, MarkInPer
                                        ' and GradeId are all null are kept.
                                        strSQL = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " &
                                                  "CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, " &
                                                  "USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) As ToolMark, " &
                                                  "CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) As ToolPercentage, USAToolMarkEntryDet.GradeId As ToolGradeId, USAGradeMaster_1.GradeName As ToolGradeName, USAToolMarkEntryDet.Description As ToolDescription" &
                                                  " FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN " &
                                                  "Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON " &
                                                  "(USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)" &
                                                  " WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " ) AND ((USAStudentOptions.SubjectId)=" & optSubId & ")" &
                                                  " And USAToolMarkEntryDet.CourseSubjectTrialToolId In (" & TempCouSubTrTool & ") And USAToolMarkEntryDet.Mark Is null And USAToolMarkEntryDet.MarkInPer Is NULL And USAToolMarkEntryDet.GradeId Is null)"
                                    Else
                                        strSQL = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " &
                                                  "USATrialMarkEntryDet.Mark AS Mark, USATrialMarkEntryDet.MarkInPer AS Percentage, " &
                                                  "USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark AS ToolMark, " &
                                                  "USAToolMarkEntryDet.MarkInPer AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription" &
                                                  " FROM USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN " &
                                                  "(USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" &
                                                  " WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )" &
                                                  " And USAToolMarkEntryDet.CourseSubjectTrialToolId In (" & TempCouSubTrTool & ") And USAToolMarkEntryDet.Mark Is null And USAToolMarkEntryDet.MarkInPer Is NULL And USAToolMarkEntryDet.GradeId Is null)"
                                    End If
                                    ' dtEmptyTool receives one row for each of this import's tools
                                    ' that is still completely empty for this student.
                                    Dim dtEmptyTool As DataTable = New DataTable
                                    If tranObj Is Nothing Then
                                        dtEmptyTool = getDataTable(strSQL, conSchool, Nothing)
                                    Else
                                        dtEmptyTool = getDataTable(strSQL, conSchool, tranObj)
                                    End If

                                    ' TempCouSubTrTool also serves as the SQL In list, so it
                                    ' is comma-separated. Splitting on a space gives one item
                                    ' per tool only when each id after the first follows
                                    ' exactly one space: "12, 15, 18" gives 3 items. Only the
                                    ' number of items is used.
                                    Dim toolIds() As String = TempCouSubTrTool.Split(" "c)
                                    ' dtTempCouSubTrTool gets one text row for each split item,
                                    ' and only its row count is compared below.
                                    Dim dtTempCouSubTrTool As DataTable = New DataTable
                                    dtTempCouSubTrTool.Columns.Add("courseSubTrialTool")
                                    ' Each item is added as it stands, including any comma it
                                    ' still carries.
                                    For Each strTool As String In toolIds
                                        dtTempCouSubTrTool.Rows.Add(strTool)
                                    Next

                                    ' Complete path: the sheet values are applied only when
                                    ' every tool of this import is still empty for this
                                    ' student. If any of them already holds a mark, percentage
                                    ' or grade, the student is left unchanged.
                                    If dtEmptyTool.Rows.Count = dtTempCouSubTrTool.Rows.Count Then
                                        ' A student whose entry has no stored row for one of this
                                        ' import's tools returns fewer empty rows than there are
                                        ' tools, so that student is also left unchanged.
                                        If cboPart.Tag = gcnstPart1Id Then 'Part 1
                                            dttolMark.Clear()

                                            ' This path handles only "P" or "p". An absent or
                                            ' blank attendance writes nothing for this student.
                                            If wsXl.Cells(xrows, 3).value = "P" Or wsXl.Cells(xrows, 3).value = "p" Then

                                                ' This clear repeats the one just made before the
                                                ' attendance check.
                                                dttolMark.Clear()
                                                attendance = "P"

                                                ' Status 2 is set before counting, as in the replace
                                                ' path.
                                                studProcStatus = 2
                                                ' Filled cells are counted from column 4, after
                                                ' class number, name and attendance.
                                                For allrows = 4 To wsXl.UsedRange.Columns.Count
                                                    If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                                    Else
                                                        toolPartExists = toolPartExists + 1
                                                    End If
                                                Next

                                                ' There is no branch for a row with no filled tool
                                                ' cell, so such a student is left unchanged here.
                                                If toolPartExists > 0 Then
                                                    ' Stored marks of unlocked tools are carried into
                                                    ' dttolMark and toolSum before the sheet values are
                                                    ' added.
                                                    For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                        If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                            Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                            If dtTselRows.Count > 0 Then
                                                                If IsDBNull(dtTselRows(0)("ToolMark")) = False Then

                                                                    ' For example, a stored 10 plus sheet values 7 and 8
                                                                    ' give a toolSum of 25.
                                                                    toolSum = toolSum + dtTselRows(0)("ToolMark")

                                                                    studProcStatus = 2
                                                                    dttolMark.Rows.Add(studProcStatus, dtTselRows(0)("ToolMark"), DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                                Else
                                                                    studProcStatus = 1

                                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                                End If
                                                            End If
                                                        End If

                                                    Next
                                                    ' Columns map to dtToolDet rows by position from
                                                    ' column 4, as in the replace path.
                                                    For allrows = 4 To wsXl.UsedRange.Columns.Count

                                                        studProcStatus = 2
                                                        courseSubjectToolId = 0
                                                        For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                            If Toolrow = allrows - 4 Then
                                                                courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                                Exit For
                                                            End If
                                                        Next
                                                        ' A blank column writes a blank row and adds to
                                                        ' toolexist.
                                                        If wsXl.Cells(xrows, allrows).value Is Nothing Then
                                                            studProcStatus = 1
                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                            toolexist = toolexist + 1
                                                        Else
                                                            mark = Val(wsXl.Cells(xrows, allrows).value)

                                                            ' The raw value is added to toolSum, negative values
                                                            ' included.
                                                            toolSum = toolSum + Val(wsXl.Cells(xrows, allrows).value)

                                                            If mark >= 0 Then
                                                                dttolMark.Rows.Add(studProcStatus, mark, DBNull.Value, courseSubjectToolId)
                                                            Else
                                                                studProcStatus = 1
                                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                            End If
                                                        End If
                                                    Next

                                                    ' Skipped when every import column is blank, so
                                                    ' nothing is written for that student.
                                                    If toolexist <> dtToolDet.Rows.Count Then
                                                        studProcStatus = 2
                                                        ' maxMark is fetched for each student before the
                                                        ' percentage divides by it.
                                                        getMaxMark(tranObj)
                                                        mark = getTwoDecimals(toolSum)
                                                        ' For example, a total of 25 with a maxMark of 40
                                                        ' gives 62.5, which ourRound then rounds.
                                                        markPer = ourRound(mark / maxMark * 100)

                                                        getGrade(tranObj)

                                                        ' Both band ends are inclusive, as in the replace
                                                        ' path.
                                                        dtSelect = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                        If dtSelect.Count > 0 Then

                                                            grade = dtSelect(0)("GradeId")
                                                        End If

                                                        ' Detail row first, then tool rows, using the values
                                                        ' just computed.
                                                        saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                        saveToolDetails(dttolMark, tranObj)
                                                    End If
                                                End If
                                            End If
                                        ElseIf entryMethod = "M" Then ' Part 2
                                            ' Part 2 complete path: the same grade-point rules
                                            ' as the replace path, applied only because every
                                            ' tool of this import is still empty.
                                            dttolMark.Clear()

                                            ' Part 2 counters are reset before counting from
                                            ' column 3.
                                            toolPartExists = 0
                                            toolSum = 0
                                            studProcStatus = 3
                                            attendance = "P"
                                            ' Filled cells are counted from column 3, since Part 2
                                            ' has no attendance column.
                                            For allrows = 3 To wsXl.UsedRange.Columns.Count
                                                If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                                Else
                                                    toolPartExists = toolPartExists + 1
                                                End If
                                            Next

                                            ' At least one Part 2 value is present, so stored
                                            ' unlocked points are gathered first.
                                            If toolPartExists > 0 Then
                                                For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                    If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                        Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                        If dtTselRows.Count > 0 Then
                                                            If IsDBNull(dtTselRows(0)("ToolMark")) = False Then

                                                                ' The stored point is added, and its grade id is
                                                                ' kept for the copied row.
                                                                toolSum = toolSum + dtTselRows(0)("ToolMark")
                                                                grade = dtTselRows(0)("ToolGradeId")
                                                                studProcStatus = 3
                                                                dttolMark.Rows.Add(studProcStatus, dtTselRows(0)("ToolMark"), grade, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                            Else
                                                                studProcStatus = 1

                                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                            End If
                                                        End If
                                                    End If

                                                Next

                                                ' Sheet points are mapped to tools by position from
                                                ' column 3.
                                                For allrows = 3 To wsXl.UsedRange.Columns.Count

                                                    studProcStatus = 3
                                                    courseSubjectToolId = 0
                                                    For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                        If Toolrow = allrows - 3 Then
                                                            courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                            Exit For
                                                        End If
                                                    Next
                                                    If wsXl.Cells(xrows, allrows).value Is Nothing Then
                                                        studProcStatus = 1
                                                        dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                        toolexist = toolexist + 1
                                                    Else

                                                        ' mark keeps the raw point, and markPer is rounded
                                                        ' up for the exact GradePoint match.
                                                        mark = Val(wsXl.Cells(xrows, allrows).value)
                                                        markPer = Val(wsXl.Cells(xrows, allrows).value)

                                                        If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                            markPer = Int(markPer) + 1
                                                        End If
                                                        getGrade(tranObj)
                                                        ' The grade is taken from the row whose GradePoint
                                                        ' equals the rounded value. If nothing matches,
                                                        ' grade keeps its earlier value.
                                                        dtSelect = dt.Select("GradePoint =" & markPer)
                                                        If dtSelect.Count > 0 Then
                                                            grade = dtSelect(0)("GradeId")
                                                        End If


                                                        ' The raw point is added to toolSum, not the rounded
                                                        ' one.
                                                        toolSum = toolSum + Val(wsXl.Cells(xrows, allrows).value)
                                                        If mark >= 0 Then
                                                            dttolMark.Rows.Add(studProcStatus, mark, grade, courseSubjectToolId)
                                                        Else
                                                            studProcStatus = 1
                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                        End If
                                                    End If
                                                Next

                                                If toolexist <> dtToolDet.Rows.Count Then
                                                    ' For example, points 7, 8 and 6 with 4 temp tools
                                                    ' give 21 divided by 4, which is 5.25 and rounds up
                                                    ' to 6.
                                                    mark = getTwoDecimals(toolSum / dtTempTool.Rows.Count)

                                                    markPer = getTwoDecimals(toolSum / dtTempTool.Rows.Count)
                                                    studProcStatus = 3

                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                        markPer = Int(markPer) + 1
                                                    End If
                                                    getGrade(tranObj)
                                                    dtSelect = dt.Select("GradePoint=" & markPer)
                                                    If dtSelect.Count > 0 Then
                                                        grade = dtSelect(0)("GradeId")
                                                    End If

                                                    ' The entry is saved with status 3 and the grade of
                                                    ' the rounded average.
                                                    saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                    saveToolDetails(dttolMark, tranObj)
                                                End If
                                            End If
                                        Else 'Part 3
                                            ' Part 3 complete path: the same grade-name rules as
                                            ' the replace path, applied only because every tool
                                            ' of this import is still empty.
                                            dttolMark.Clear()
                                            ' Status 4 is set once for the counting pass over
                                            ' grade names.
                                            studProcStatus = 4
                                            toolPartExists = 0
                                            ' Only cells whose text matches a GradeName raise
                                            ' toolPartExists.
                                            For allrows = 3 To wsXl.UsedRange.Columns.Count
                                                If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                                Else
                                                    getGrade(tranObj)
                                                    dtSelect = dt.Select("GradeName=" & mdlGeneral.strSQL(wsXl.Cells(xrows, allrows).value))
                                                    If dtSelect.Count > 0 Then
                                                        toolPartExists = toolPartExists + 1
                                                    End If

                                                End If
                                            Next

                                            ' At least one grade name matched, so stored unlocked
                                            ' grades are gathered first.
                                            If toolPartExists > 0 Then
                                                getGrade(tranObj)

                                                For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                    If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                        Dim dtTselRows() As DataRow = dtTemp.Select("CourseSubjectTrialToolId = " & dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                        If dtTselRows.Count > 0 Then
                                                            ' Stored Part 3 tools are recognised by a grade id,
                                                            ' not by a mark.
                                                            If IsDBNull(dtTselRows(0)("ToolGradeId")) = False Then
                                                                getGrade(tranObj)
                                                                dtSelect = dt.Select("GradeId=" & Val(dtTselRows(0)("ToolGradeId")))

                                                                If dtSelect.Count > 0 Then
                                                                    grade = dtTselRows(0)("ToolGradeId")
                                                                    ' The stored grade's point is added, so the average
                                                                    ' mixes stored and sheet points.
                                                                    toolSum = toolSum + Val(dtSelect(0)("GradePoint"))
                                                                    studProcStatus = 4
                                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, grade, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                                End If

                                                            Else
                                                                studProcStatus = 1

                                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))

                                                            End If
                                                        End If
                                                    End If

                                                Next

                                                ' Sheet grade names are mapped to tools by position
                                                ' from column 3.
                                                For allrows = 3 To wsXl.UsedRange.Columns.Count

                                                    studProcStatus = 4
                                                    courseSubjectToolId = 0
                                                    For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                        If Toolrow = allrows - 3 Then
                                                            courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                            Exit For
                                                        End If
                                                    Next

                                                    getGrade(tranObj)
                                                    ' Unmatched or blank cells add no tool row here
                                                    ' either.
                                                    dtSelect = dt.Select("GradeName=" & mdlGeneral.strSQL(wsXl.Cells(xrows, allrows).value))
                                                    If dtSelect.Count > 0 Then

                                                        grade = dtSelect(0)("GradeId")

                                                        ' Only grade points are summed, so toolSum is a sum
                                                        ' of points.
                                                        toolSum = toolSum + Val(dtSelect(0)("GradePoint"))

                                                        If grade > 0 Then
                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, grade, courseSubjectToolId)

                                                        Else
                                                            studProcStatus = 1
                                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                        End If
                                                    End If

                                                Next

                                                ' Nothing is saved unless the summed points exceed
                                                ' 0.
                                                If toolSum > 0 Then

                                                    ' The average is taken over every temp tool. For
                                                    ' example, points 9 and 7 with 4 tools give 4, which
                                                    ' stays 4.
                                                    mark = getTwoDecimals(toolSum / dtTempTool.Rows.Count)

                                                    markPer = mark
                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                        markPer = Int(markPer) + 1
                                                    End If
                                                    getGrade(tranObj)
                                                    ' The entry grade comes from the rounded average
                                                    ' point.
                                                    dtSelect = dt.Select("GradePoint=" & markPer)
                                                    If dtSelect.Count > 0 Then
                                                        grade = dtSelect(0)("GradeId")
                                                    End If


                                                    ' Detail and tool rows are saved together for the
                                                    ' completed entry.
                                                    saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                    saveToolDetails(dttolMark, tranObj)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            Else

                                'delete tool
                                deleteTempTool(tranObj, TempCouSubTrTool)

                                ' New entry: no detail row exists, so there are no stored
                                ' marks to carry.
                                If cboPart.Tag = gcnstPart1Id Then 'Part 1
                                    ' New entry, Part 1: dttolMark is cleared before building this
                                    ' student's rows.
                                    dttolMark.Clear()

                                    ' Absent students get a status 1 detail row and a blank
                                    ' row for every tool in the temp table.
                                    If wsXl.Cells(xrows, 3).value = "A" Or wsXl.Cells(xrows, 3).value = "a" Then
                                        ' Only "A" or "a" counts as absent here as well.
                                        attendance = "A"
                                        studProcStatus = 1
                                        ' The absent detail row is saved with status 1 before the
                                        ' blank tool rows.
                                        saveTrialMarkEntryDet(studProcStatus, tranObj)

                                        'save Tool
                                        For temptoolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                            ' Every temp tool, locked or not, gets a blank row for
                                            ' an absent new student.
                                            courseSubjectToolId = dtTempTool.Rows(temptoolrec)("CourseSubjectTrialToolId")
                                            dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                        Next
                                        ' The blank rows for all temp tools are saved in one call.
                                        saveToolDetails(dttolMark, tranObj)
                                    Else

                                        ' Present branch: the list is cleared again before the
                                        ' tool rows are built.
                                        dttolMark.Clear()
                                        attendance = "P"

                                        studProcStatus = 2
                                        ' Filled cells are counted from column 4. A row with none
                                        ' is not saved for a new student.
                                        For allrows = 4 To wsXl.UsedRange.Columns.Count
                                            If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                            Else
                                                toolPartExists = toolPartExists + 1
                                            End If
                                        Next

                                        ' At least one tool cell is filled, so the student's first
                                        ' entry is written.
                                        If toolPartExists > 0 Then

                                            ' Tools outside this import get blank rows, because
                                            ' nothing is stored for this student yet.
                                            For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                                If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                    ' Status 1 and null values mark these unlocked tools
                                                    ' as blank.
                                                    studProcStatus = 1
                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                                End If
                                            Next

                                            ' Sheet values map to tools by position from column 4,
                                            ' as in the other Part 1 paths.
                                            For allrows = 4 To wsXl.UsedRange.Columns.Count

                                                studProcStatus = 2
                                                courseSubjectToolId = 0
                                                For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                    If Toolrow = allrows - 4 Then
                                                        courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                        Exit For
                                                    End If
                                                Next
                                                ' A blank cell writes a blank row and adds to
                                                ' toolexist.
                                                If wsXl.Cells(xrows, allrows).value Is Nothing Then
                                                    studProcStatus = 1
                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    toolexist = toolexist + 1
                                                Else
                                                    mark = Val(wsXl.Cells(xrows, allrows).value)

                                                    ' Only sheet values make up toolSum here, because
                                                    ' there are no stored marks to add.
                                                    toolSum = toolSum + Val(wsXl.Cells(xrows, allrows).value)

                                                    If mark >= 0 Then
                                                        dttolMark.Rows.Add(studProcStatus, mark, DBNull.Value, courseSubjectToolId)
                                                    Else
                                                        studProcStatus = 1
                                                        dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    End If
                                                End If
                                            Next

                                            ' Skipped when every import column is blank.
                                            If toolexist <> dtToolDet.Rows.Count Then
                                                studProcStatus = 2
                                                getMaxMark(tranObj)
                                                mark = getTwoDecimals(toolSum)
                                                ' For example, 42 out of a maxMark of 60 gives 70.
                                                markPer = ourRound(mark / maxMark * 100)

                                                getGrade(tranObj)

                                                ' The band whose ends include markPer gives the
                                                ' grade. Both ends are inclusive.
                                                dtSelect = dt.Select("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer)
                                                If dtSelect.Count > 0 Then

                                                    grade = dtSelect(0)("GradeId")
                                                End If

                                                ' The new detail row is saved before its tool rows.
                                                saveTrialMarkEntryDet(studProcStatus, tranObj)

                                                saveToolDetails(dttolMark, tranObj)
                                            End If
                                        End If

                                    End If
                                ElseIf entryMethod = "M" Then ' Part 2
                                    ' New entry, Part 2: dttolMark is cleared and the counters are
                                    ' reset.
                                    dttolMark.Clear()

                                    toolPartExists = 0
                                    toolSum = 0
                                    studProcStatus = 3
                                    attendance = "P"
                                    ' Part 2 values are counted from column 3.
                                    For allrows = 3 To wsXl.UsedRange.Columns.Count
                                        If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                        Else
                                            toolPartExists = toolPartExists + 1
                                        End If
                                    Next

                                    ' At least one point was entered, so the new entry is built.
                                    If toolPartExists > 0 Then

                                        ' As in Part 1, tools outside this import are written
                                        ' blank for a new entry.
                                        For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                            If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                studProcStatus = 1
                                                ' Unlocked tools get blank status 1 rows, since no
                                                ' stored point exists.
                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                            End If
                                        Next

                                        ' Sheet points map to tools by position from column 3.
                                        For allrows = 3 To wsXl.UsedRange.Columns.Count

                                            studProcStatus = 3
                                            courseSubjectToolId = 0
                                            For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                If Toolrow = allrows - 3 Then
                                                    courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                    Exit For
                                                End If
                                            Next
                                            If wsXl.Cells(xrows, allrows).value Is Nothing Then
                                                studProcStatus = 1
                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                toolexist = toolexist + 1
                                            Else

                                                ' The raw value is kept as the mark, and markPer is
                                                ' rounded up for the grade lookup.
                                                mark = Val(wsXl.Cells(xrows, allrows).value)
                                                markPer = Val(wsXl.Cells(xrows, allrows).value)

                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(tranObj)
                                                ' The exact GradePoint match gives the tool's grade.
                                                ' If nothing matches, grade keeps its earlier value.
                                                dtSelect = dt.Select("GradePoint =" & markPer)
                                                If dtSelect.Count > 0 Then
                                                    grade = dtSelect(0)("GradeId")
                                                End If


                                                ' The raw point is added to toolSum.
                                                toolSum = toolSum + Val(wsXl.Cells(xrows, allrows).value)
                                                If mark >= 0 Then
                                                    dttolMark.Rows.Add(studProcStatus, mark, grade, courseSubjectToolId)
                                                Else
                                                    studProcStatus = 1
                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                End If
                                            End If
                                        Next

                                        ' Skipped when every import column is blank.
                                        If toolexist <> dtToolDet.Rows.Count Then
                                            ' For example, points 8 and 9 with 2 temp tools give
                                            ' 8.5, which rounds up to grade point 9.
                                            mark = getTwoDecimals(toolSum / dtTempTool.Rows.Count)

                                            markPer = getTwoDecimals(toolSum / dtTempTool.Rows.Count)
                                            studProcStatus = 3

                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                markPer = Int(markPer) + 1
                                            End If
                                            ' dt is reloaded before the entry grade lookup.
                                            getGrade(tranObj)
                                            dtSelect = dt.Select("GradePoint=" & markPer)
                                            If dtSelect.Count > 0 Then
                                                grade = dtSelect(0)("GradeId")
                                            End If

                                            ' Detail row first, then tool rows, as in the other
                                            ' paths.
                                            saveTrialMarkEntryDet(studProcStatus, tranObj)

                                            saveToolDetails(dttolMark, tranObj)
                                        End If
                                    End If
                                Else 'Part 3
                                    ' New entry, Part 3: dttolMark is cleared, and status 4 is set
                                    ' for the counting pass.
                                    dttolMark.Clear()
                                    studProcStatus = 4
                                    toolPartExists = 0
                                    ' Only cells whose text matches a GradeName count as filled.
                                    For allrows = 3 To wsXl.UsedRange.Columns.Count
                                        If wsXl.Cells(xrows, allrows).value Is Nothing Then

                                        Else
                                            getGrade(tranObj)
                                            dtSelect = dt.Select("GradeName=" & mdlGeneral.strSQL(wsXl.Cells(xrows, allrows).value))
                                            If dtSelect.Count > 0 Then
                                                toolPartExists = toolPartExists + 1
                                            End If

                                        End If
                                    Next

                                    ' At least one grade name matched, so the new entry is built.
                                    If toolPartExists > 0 Then

                                        ' Tools outside this import are written blank for a
                                        ' new entry, and only matched grade names follow.
                                        For toolrec As Integer = 0 To dtTempTool.Rows.Count - 1
                                            If dtTempTool.Rows(toolrec)("ToolLck") = 0 Then
                                                ' Unlocked tools get blank status 1 rows, since
                                                ' nothing is stored for a new student.
                                                studProcStatus = 1
                                                dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, dtTempTool.Rows(toolrec)("CourseSubjectTrialToolId"))
                                            End If
                                        Next

                                        ' Grade names map to tools by position from column 3.
                                        For allrows = 3 To wsXl.UsedRange.Columns.Count

                                            studProcStatus = 4
                                            courseSubjectToolId = 0
                                            For Toolrow As Integer = 0 To dtToolDet.Rows.Count - 1
                                                If Toolrow = allrows - 3 Then
                                                    courseSubjectToolId = dtToolDet.Rows(Toolrow)("CourseSubjectTrialToolId")
                                                    Exit For
                                                End If
                                            Next

                                            ' dt is reloaded so that the GradeName Select runs on
                                            ' the grade table.
                                            getGrade(tranObj)
                                            dtSelect = dt.Select("GradeName=" & mdlGeneral.strSQL(wsXl.Cells(xrows, allrows).value))
                                            If dtSelect.Count > 0 Then

                                                grade = dtSelect(0)("GradeId")

                                                toolSum = toolSum + Val(dtSelect(0)("GradePoint"))

                                                ' A matched GradeId of 0 or less becomes a blank
                                                ' status 1 row.
                                                If grade > 0 Then
                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, grade, courseSubjectToolId)

                                                Else
                                                    studProcStatus = 1
                                                    dttolMark.Rows.Add(studProcStatus, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                End If
                                            End If

                                        Next

                                        ' Nothing is saved unless at least one matched grade
                                        ' carries a grade point above 0.
                                        If toolSum > 0 Then

                                            ' The average uses every temp tool. For example,
                                            ' points 6, 8 and 7 with 3 tools give 7.
                                            mark = getTwoDecimals(toolSum / dtTempTool.Rows.Count)

                                            ' markPer is computed again from toolSum rather than
                                            ' copied from mark, which gives the same value.
                                            markPer = getTwoDecimals(toolSum / dtTempTool.Rows.Count)
                                            ' A fractional average rounds up. For example, 6.33
                                            ' becomes 7.
                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                markPer = Int(markPer) + 1
                                            End If
                                            getGrade(tranObj)
                                            ' The entry grade is the row whose GradePoint equals
                                            ' the rounded average.
                                            dtSelect = dt.Select("GradePoint =" & markPer)
                                            If dtSelect.Count > 0 Then
                                                grade = dtSelect(0)("GradeId")
                                            End If


                                            ' The new Part 3 entry is saved before its tool rows.
                                            saveTrialMarkEntryDet(studProcStatus, tranObj)

                                            saveToolDetails(dttolMark, tranObj)
                                        End If
                                    End If

                                End If
                            End If
                        Next
                        ' Runs once after all rows. The import is then flagged, and cleanup
                        ' follows through AdmNoVali.
                        UpdtUploadMark(tranObj, TempTool)


                        ' imported runs once, after UpdtUploadMark has received the TempTool
                        ' value.
                        imported()

                        ' tool is set to 1 only on this successful-import path, just before the
                        ' jump to cleanup.
                        tool = 1
                        ' Skips the SaveAs branch and jumps to the shared cleanup, which
                        ' releases the Excel objects before the file check below.
                        GoTo AdmNoVali
                    Else
                        ' Stops Excel from asking before it overwrites the file at the same
                        ' path.
                        appXL.DisplayAlerts = False
                        ' Once executed, this handler stays active for the rest of the method.
                        ' Any later run-time error in this method also jumps to ExitSub.
                        On Error GoTo ExitSub
                        ' Saves over the input file at the same path. That file is later deleted
                        ' by the Kill at the end, since this path also reaches it.
                        wsXl.SaveAs(openFileDialog.FileName)
                        ' On a successful save the objects are released here, and the code then
                        ' continues past the checks to the file deletion.
                        clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value)
ExitSub:
                        ' Any error leads to the cleanup at AdmNoVali. After a
                        ' successful save Err.Number is 0 and execution continues after this
                        ' If.
                        If Err.Number <> 0 Then
                            ' On a save error, the jump reaches the shared cleanup instead of the
                            ' release just above.
                            GoTo AdmNoVali
                        End If
                    End If
                Else
                    ' optSubId 0 means no optional subject, stored as null in the status row.
                    If optSubId = 0 Then
                        ' Each status row holds the user, division and course subject, the
                        ' optional subject or null, a null column, the selected term and trial,
                        ' and the message.
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Tool file")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Tool file")
                    End If
                    ' A failed admission check releases the Excel objects here directly instead of
                    ' jumping to AdmNoVali.
                    clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value)
                End If
            Else
                If optSubId = 0 Then
                    ' This records a marks sheet that failed checkValidExcel. The file is still
                    ' deleted afterwards.
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool file excel sheet not valid")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool file excel sheet not valid")
                End If
' Reached by falling through from the invalid-sheet message, from the successful import and from a
' failed SaveAs. Each of these needs the Excel objects released.
AdmNoVali:
                ' wsXl2 is not passed to clearExcelObjects here, so only the application, the
                ' workbook and the marks sheet are released.
                clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value)

            End If
            ' The workbook is deleted once processed, whatever the outcome of the checks
            ' above.
            If Dir(markImportExcelDir) <> "" Then
                ' Deletes the workbook at markImportExcelDir, including a file just rewritten by
                ' SaveAs.
                Kill(markImportExcelDir)
            End If
        Else
            If optSubId = 0 Then
                ' No workbook was opened on this path, so there is nothing to release or delete,
                ' and only the status row is added.
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool file didn't get")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool file didn't get")
            End If
        End If

    End Sub
#End Region
End Class
