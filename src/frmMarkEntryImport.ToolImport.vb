Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Data.OleDb

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

#Region "Subject wise mark Import"
    ''' <summary>
    ''' Imports the tool marks of one subject trial from the workbook at markImportExcelDir, writing
    ''' everything through tranObj. The second sheet holds class numbers, names and tool cells, and
    ''' the first sheet holds admission numbers in the same rows. After three validation steps, each
    ''' student row is saved as a trial entry detail plus tool rows, by the Part 1 percentage path,
    ''' the grade-point path for entryMethod "M", or the grade-name path. Each failure adds a reason
    ''' row to dtSubjectStatus, and once the file is found it is deleted on every path.
    ''' </summary>
    Private Sub ToolImport(ByVal tranObj As OleDb.OleDbTransaction)
        ' The save calls below receive only a status and the transaction. The per-student values
        ' therefore sit in these shared fields and are reset here, so nothing from the previous
        ' subject or user carries into the first row.
        maxMark = 0
        Dim Querystring As String
        Dim sheetCreate As Integer = 0
        Dim filledCnt As Integer = 0
        mark = 0
        attendance = Nothing
        markPer = 0
        admnno = 0
        grade = 0
        ' Runs before any sheet is opened. The column loops below map tool columns to dtToolDet
        ' rows by position, so the row order of dtToolDet must match the column order of the
        ' sheet.
        getToolDetails(tranObj)
        Dim mCnt As Integer
        ' The dialog is never shown. It only carries markImportExcelDir as the path, and Dir then
        ' checks that the file exists.
        Dim dlgOpen As New OpenFileDialog
        dlgOpen.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        dlgOpen.Filter = "Excel files (*.xlsx)|*.xlsx"
        dlgOpen.FileName = markImportExcelDir
        ' Dir returns an empty string when no file exists at the path, which sends control to the
        ' "Tool file didn't get" status at the end.
        If Dir(dlgOpen.FileName) <> "" Then
            ' A new Excel instance starts for each call, and clearExcelObjects releases it on
            ' every path that follows.
            appXL = New Excel.Application
            lblUser.Text = " "
            lblUser.Text = userName + " - " + subName + " Importing"
            wbXl = appXL.Workbooks.Open(dlgOpen.FileName)
            Dim count As Integer = 0
            ' The loop stops at the second sheet in workbook order, and that sheet is fetched
            ' again by name into wsXl, the mark sheet.
            For Each sheet As Excel.Worksheet In appXL.Sheets
                count += 1
                If count = 2 Then
                    wsXl = wbXl.Worksheets(sheet.Name)
                    Exit For
                End If
            Next
            ' count is not reset and is already 2 from the loop above, so the first sheet makes it
            ' 3. wsXl2 therefore ends up as the first sheet, which the "Sheet1" status message
            ' refers to, and wsXl stays the second sheet.
            For Each sheet As Excel.Worksheet In appXL.Sheets
                count += 1
                If count = 3 Then
                    wsXl2 = wbXl.Worksheets(sheet.Name)
                    Exit For
                End If
            Next
            ' Validation runs in a fixed order: first the mark sheet, then the admission numbers
            ' on the first sheet, then validToolImport. Each failure takes its own branch below.
            If checkValidExcel(wsXl) Then
                If checkValidExcelAdmn(wsXl2) Then
                    If validToolImport(wsXl, tranObj) Then
                        ' dr receives the result of each DataTable.Select on the grade table and
                        ' is reused for every lookup.
                        Dim dr() As DataRow
                        ' The grade table, any conversion cleanup and the trial header saves run
                        ' once before the student rows, all inside tranObj.
                        getGrade(tranObj)
                        If delConversionChecking(tranObj) Then
                            deleteConversion(tranObj)
                        End If
                        saveTrialMarkEntry(tranObj)
                        saveTrialMarkentryBy(tranObj)
                        ' Student rows start at row 6 of the second sheet. The admission number
                        ' comes from the same row of the first sheet, so both sheets must list the
                        ' students in the same order.
                        For rCnt = 6 To wsXl.UsedRange.Rows.Count
                            ' Per-row counters: mCnt counts blank tool cells, filledCnt counts
                            ' filled ones, and toolSum holds the running total. All three must
                            ' start at zero for each student.
                            mCnt = 0
                            filledCnt = 0
                            toolSum = 0
                            count = 0
                            ' Converted with CInt, so the admission number and class number go
                            ' into the query as whole numbers.
                            admnno = CInt(wsXl2.Cells(rCnt, 1).value)
                            classno = CInt(wsXl.Cells(rCnt, 1).value)
                            studName = CStr(wsXl.Cells(rCnt, 2).value)
                            Querystring = "Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " & _
                                 " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )) "
                            ' Any row returned means the student already has an entry for this
                            ' subject trial.
                            dt = getDataTable(Querystring, conSchool, tranObj)
                            If dt.Rows.Count > 0 Then
                                ' An existing entry is replaced only when the replace box is
                                ' ticked. Otherwise this student's row is skipped and the stored
                                ' marks stay as they are.
                                If chkRplceMrkEntry.Checked Then
                                    ' The student's tool rows are removed before the new ones are
                                    ' added.
                                    deleteTool(tranObj)
                                    ' Part 1 rows carry an attendance flag in column 3 and are
                                    ' graded by the percentage of their tool total. Other parts
                                    ' choose between grade points and grade names by entryMethod.
                                    If cboPart.Tag = gcnstPart1Id Then
                                        ' Cleared for each student, so the save sends only this
                                        ' student's tool rows.
                                        dttolMark.Clear()
                                        ' "A" or "a" in column 3 marks the student absent. The
                                        ' detail is saved with status 1, and every tool gets a row
                                        ' with no mark and no grade.
                                        If wsXl.Cells(rCnt, 3).value = "A" Or wsXl.Cells(rCnt, 3).value = "a" Then
                                            attendance = "A"
                                            sheetCreate = 1
                                            ' The absent detail is saved before the tool rows, the
                                            ' same order every path here follows.
                                            saveTrialMarkEntryDet(sheetCreate, tranObj)
                                            ' Every configured tool gets a blank row, whether or
                                            ' not the sheet has a column for it.
                                            For tCnt = 0 To dtToolDet.Rows.Count - 1
                                                courseSubjectToolId = dtToolDet.Rows(tCnt).Item("CourseSubjectTrialToolId")
                                                dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                            Next
                                            ' saveToolDetails receives the whole table, so all
                                            ' tool rows of the student are written in one call
                                            ' after the detail.
                                            saveToolDetails(dttolMark, tranObj)
                                        Else
                                            dttolMark.Clear()
                                            attendance = "P"
                                            sheetCreate = 2
                                            ' Counts filled cells from column 4 onward. A row with
                                            ' none of them filled writes no detail and no tool
                                            ' rows.
                                            For col = 4 To wsXl.UsedRange.Columns.Count
                                                If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                                    filledCnt = filledCnt + 1
                                                End If
                                            Next
                                            If filledCnt > 0 Then
                                                For col = 4 To wsXl.UsedRange.Columns.Count
                                                    ' Reset for each column because a blank or negative
                                                    ' cell sets the status to 1.
                                                    sheetCreate = 2
                                                    ' Reset on each column, so a column beyond the last
                                                    ' tool gets tool id 0 and not the id of the previous
                                                    ' column.
                                                    courseSubjectToolId = 0
                                                    For tnCnt = 0 To dtToolDet.Rows.Count - 1
                                                        ' Tool columns start at column 4 here because column
                                                        ' 3 holds the attendance flag, so column 4 maps to
                                                        ' dtToolDet row 0. A column beyond the last tool
                                                        ' keeps courseSubjectToolId 0.
                                                        If tnCnt = col - 4 Then
                                                            courseSubjectToolId = dtToolDet.Rows(tnCnt).Item("CourseSubjectTrialToolId")
                                                            Exit For
                                                        End If
                                                    Next
                                                    If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                                        ' Val reads the leading number of the cell's text.
                                                        ' Text such as "AB" therefore becomes 0 and is
                                                        ' stored as a mark of 0, not as a blank.
                                                        mark = Val(wsXl.Cells(rCnt, col).value)
                                                        If mark >= 0 Then
                                                            toolSum = toolSum + Val(wsXl.Cells(rCnt, col).value)
                                                            ' Tool rows are laid out as status, mark, grade,
                                                            ' tool id. On the Part 1 path the grade column of a
                                                            ' tool row stays DBNull, and only the detail gets a
                                                            ' grade.
                                                            dttolMark.Rows.Add(sheetCreate, mark, DBNull.Value, courseSubjectToolId)
                                                        Else
                                                            ' A negative mark is stored like a blank cell: a
                                                            ' tool row with no mark and status 1.
                                                            sheetCreate = 1
                                                            dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                        End If
                                                    Else
                                                        sheetCreate = 1
                                                        dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                        ' mCnt counts blank tool cells for the check after
                                                        ' the loop.
                                                        mCnt = mCnt + 1
                                                    End If
                                                Next
                                                ' Saves only when the count of blank cells differs
                                                ' from the number of tools, so a row whose tool
                                                ' cells are all blank writes no detail.
                                                If (mCnt) <> dtToolDet.Rows.Count Then
                                                    ' The column loop may have left the status at 1, so
                                                    ' the detail goes back to 2 before it is saved.
                                                    sheetCreate = 2
                                                    ' Runs for each student, right before maxMark serves
                                                    ' as the divisor in the percentage below.
                                                    getMaxMark(tranObj)
                                                    mark = getTwoDecimals(toolSum)
                                                    ' Percentage of the tool total against maxMark.
                                                    ' Example: tool marks 12 and 15.5 with maxMark 50
                                                    ' give 27.5 / 50 * 100 = 55. That is matched against
                                                    ' the band whose MinPercentage and MaxPercentage
                                                    ' enclose 55.
                                                    markPer = ourRound(mark / maxMark * 100)
                                                    ' dt was refilled by the entry lookup at the start
                                                    ' of this row, and the filter below reads grade
                                                    ' columns from it. For that reason getGrade is
                                                    ' called again right before each grade Select.
                                                    getGrade(tranObj)
                                                    ' Reset so a student whose percentage falls in no
                                                    ' band does not inherit the previous student's
                                                    ' grade.
                                                    grade = 0
                                                    ' When bands overlap, the first row that Select
                                                    ' returns decides the grade.
                                                    dr = dt.Select(("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer))
                                                    If dr.Count > 0 Then
                                                        grade = dr(0).Item("GradeId")
                                                    End If
                                                    ' If no band encloses the percentage, the detail is
                                                    ' still saved, with grade 0.
                                                    saveTrialMarkEntryDet(sheetCreate, tranObj)
                                                    saveToolDetails(dttolMark, tranObj)
                                                End If
                                            End If
                                        End If
                                    ElseIf entryMethod = "M" Then
                                        dttolMark.Clear()
                                        filledCnt = 0
                                        toolSum = 0
                                        sheetCreate = 3
                                        ' Attendance is always "P" under method M, because the
                                        ' sheet has no absent flag.
                                        attendance = "P"
                                        For col = 3 To wsXl.UsedRange.Columns.Count
                                            If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                                filledCnt = filledCnt + 1
                                            End If
                                        Next
                                        If filledCnt > 0 Then
                                            For col = 3 To wsXl.UsedRange.Columns.Count
                                                sheetCreate = 3
                                                courseSubjectToolId = 0
                                                For tnCnt = 0 To dtToolDet.Rows.Count - 1
                                                    ' Without an attendance column, tools start at
                                                    ' column 3, so column 3 maps to dtToolDet row 0.
                                                    If tnCnt = col - 3 Then
                                                        courseSubjectToolId = dtToolDet.Rows(tnCnt).Item("CourseSubjectTrialToolId")
                                                        Exit For
                                                    End If
                                                Next
                                                If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                                    mark = Val(wsXl.Cells(rCnt, col).value)
                                                    ' markPer takes the same value only for the rounding
                                                    ' and the grade lookup. mark keeps the raw value
                                                    ' that is stored.
                                                    markPer = Val(wsXl.Cells(rCnt, col).value)
                                                    ' Rounds the value up to a whole grade point and
                                                    ' turns 0 into 1. For example, 2.3 becomes 3, 0
                                                    ' becomes 1 and 4 stays 4. Only an exact GradePoint
                                                    ' match gives a grade.
                                                    If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                        markPer = Int(markPer) + 1
                                                    End If
                                                    getGrade(tranObj)
                                                    ' Reset for each column, so a point with no matching
                                                    ' GradePoint stores grade 0 and not the previous
                                                    ' column's grade.
                                                    grade = 0
                                                    dr = dt.Select(("GradePoint =" & markPer))
                                                    If dr.Count > 0 Then
                                                        grade = dr(0).Item("GradeId")
                                                    End If
                                                    ' The sign check comes after the grade lookup. A
                                                    ' negative value therefore discards the grade it
                                                    ' found and stores a blank status-1 row.
                                                    If mark >= 0 Then
                                                        toolSum = toolSum + Val(wsXl.Cells(rCnt, col).value)
                                                        ' Under method M each tool row keeps both the raw
                                                        ' value and the grade found for its rounded point.
                                                        dttolMark.Rows.Add(sheetCreate, mark, grade, courseSubjectToolId)
                                                    Else
                                                        sheetCreate = 1
                                                        dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    End If
                                                Else
                                                    sheetCreate = 1
                                                    dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    ' Blank cells are counted as on the Part 1 path. If
                                                    ' every tool cell is blank, no detail is saved.
                                                    mCnt = mCnt + 1
                                                End If
                                            Next
                                            If (mCnt) <> dtToolDet.Rows.Count Then
                                                ' The divisor counts every column from 3 onward,
                                                ' blank ones included. Example: 6 used columns
                                                ' holding points 3, 4 and 2 plus one blank give 9 /
                                                ' 4 = 2.25, which rounds up to grade point 3.
                                                mark = getTwoDecimals(toolSum / (wsXl.UsedRange.Columns.Count - 2))
                                                sheetCreate = 3
                                                ' The rounded-up average is matched to a grade
                                                ' point. For example, 2.25 becomes 3, while an exact
                                                ' 2 stays 2.
                                                markPer = mark
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(tranObj)
                                                grade = 0
                                                dr = dt.Select(("GradePoint=" & markPer))
                                                If dr.Count > 0 Then
                                                    grade = dr(0).Item("GradeId")
                                                End If
                                                ' The detail carries the grade of the rounded
                                                ' average, while each tool row keeps the grade found
                                                ' for its own cell.
                                                saveTrialMarkEntryDet(sheetCreate, tranObj)
                                                saveToolDetails(dttolMark, tranObj)
                                            End If
                                        End If
                                    Else
                                        dttolMark.Clear()
                                        ' Grade-name entry uses status 4, and its tool rows carry
                                        ' a grade but no mark.
                                        sheetCreate = 4
                                        filledCnt = 0
                                        ' A cell counts only when its text matches a GradeName.
                                        ' Text with no match is ignored here and gets no tool row
                                        ' in the loop below.
                                        For col = 3 To wsXl.UsedRange.Columns.Count
                                            If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                                getGrade(tranObj)
                                                ' DataTable.Select compares strings without regard
                                                ' to case unless CaseSensitive is set on the table,
                                                ' so "b" matches a grade named "B".
                                                dr = dt.Select(("GradeName=" & strSQL(wsXl.Cells(rCnt, col).value)))
                                                If dr.Count > 0 Then
                                                    filledCnt = filledCnt + 1
                                                End If
                                            End If
                                        Next
                                        If filledCnt > 0 Then
                                            For col = 3 To wsXl.UsedRange.Columns.Count
                                                sheetCreate = 4
                                                courseSubjectToolId = 0
                                                ' Tool columns map to dtToolDet rows from column 3,
                                                ' as under method M.
                                                For tnCnt = 0 To dtToolDet.Rows.Count - 1
                                                    If tnCnt = col - 3 Then
                                                        courseSubjectToolId = dtToolDet.Rows(tnCnt).Item("CourseSubjectTrialToolId")
                                                        Exit For
                                                    End If
                                                Next
                                                ' Blank and unmatched cells reach this lookup too.
                                                ' Only a match adds a tool row, so dttolMark can
                                                ' hold fewer rows than there are tools.
                                                getGrade(tranObj)
                                                dr = dt.Select(("GradeName=" & strSQL(wsXl.Cells(rCnt, col).value)))
                                                If dr.Count > 0 Then
                                                    ' grade is not reset before this loop, so it holds
                                                    ' the last matched GradeId until a later match
                                                    ' replaces it.
                                                    grade = dr(0).Item("GradeId")
                                                    ' The overall result is the average GradePoint of
                                                    ' the matched names, using the same divisor and
                                                    ' rounding as method M. It is saved only if the
                                                    ' point sum is above zero.
                                                    toolSum = toolSum + Val(dr(0).Item("GradePoint"))
                                                    If grade > 0 Then
                                                        dttolMark.Rows.Add(sheetCreate, DBNull.Value, grade, courseSubjectToolId)
                                                    Else
                                                        ' A matched grade whose GradeId is 0 or less is
                                                        ' stored as a blank status-1 row.
                                                        sheetCreate = 1
                                                        dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    End If
                                                End If
                                            Next
                                            If toolSum > 0 Then
                                                ' Example: matched names with points 4 and 3, in a
                                                ' sheet whose used range ends at column 5, give 7 /
                                                ' 3 = 2.33, which rounds up to grade point 3.
                                                mark = getTwoDecimals(toolSum / (wsXl.UsedRange.Columns.Count - 2))
                                                markPer = mark
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(tranObj)
                                                ' Reset so an average with no matching GradePoint
                                                ' saves grade 0 on the detail.
                                                grade = 0
                                                dr = dt.Select(("GradePoint=" & markPer))
                                                If dr.Count > 0 Then
                                                    grade = dr(0).Item("GradeId")
                                                End If
                                                saveTrialMarkEntryDet(sheetCreate, tranObj)
                                                saveToolDetails(dttolMark, tranObj)
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' No entry exists yet for this student. The same three paths run
                                ' as in the replace branch above, without the check box, and
                                ' deleteTool is still called first.
                                deleteTool(tranObj)
                                If cboPart.Tag = gcnstPart1Id Then
                                    dttolMark.Clear()
                                    If wsXl.Cells(rCnt, 3).value = "A" Or wsXl.Cells(rCnt, 3).value = "a" Then
                                        attendance = "A"
                                        sheetCreate = 1
                                        saveTrialMarkEntryDet(sheetCreate, tranObj)
                                        For tCnt = 0 To dtToolDet.Rows.Count - 1
                                            courseSubjectToolId = dtToolDet.Rows(tCnt).Item("CourseSubjectTrialToolId")
                                            dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                        Next
                                        saveToolDetails(dttolMark, tranObj)
                                    Else
                                        dttolMark.Clear()
                                        attendance = "P"
                                        sheetCreate = 2
                                        ' filledCnt was zeroed at the start of this row, so only
                                        ' this row's filled cells are counted.
                                        For col = 4 To wsXl.UsedRange.Columns.Count
                                            If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                                filledCnt = filledCnt + 1
                                            End If
                                        Next
                                        If filledCnt > 0 Then
                                            For col = 4 To wsXl.UsedRange.Columns.Count
                                                sheetCreate = 2
                                                courseSubjectToolId = 0
                                                For tnCnt = 0 To dtToolDet.Rows.Count - 1
                                                    If tnCnt = col - 4 Then
                                                        courseSubjectToolId = dtToolDet.Rows(tnCnt).Item("CourseSubjectTrialToolId")
                                                        Exit For
                                                    End If
                                                Next
                                                If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                                    ' A cell holding 7.5 adds 7.5 to toolSum. Text with
                                                    ' no leading digits adds 0 and is stored as a mark
                                                    ' of 0.
                                                    mark = Val(wsXl.Cells(rCnt, col).value)
                                                    If mark >= 0 Then
                                                        toolSum = toolSum + Val(wsXl.Cells(rCnt, col).value)
                                                        dttolMark.Rows.Add(sheetCreate, mark, DBNull.Value, courseSubjectToolId)
                                                    Else
                                                        sheetCreate = 1
                                                        dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    End If
                                                Else
                                                    sheetCreate = 1
                                                    dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                    mCnt = mCnt + 1
                                                End If
                                            Next
                                            If (mCnt) <> dtToolDet.Rows.Count Then
                                                ' The detail goes back to status 2 whatever the
                                                ' column loop left, as in the replace branch.
                                                sheetCreate = 2
                                                getMaxMark(tranObj)
                                                mark = getTwoDecimals(toolSum)
                                                ' Example: tool marks 8, 9 and 1 against a maxMark
                                                ' of 25 give 18 / 25 * 100 = 72, which is matched to
                                                ' the band enclosing 72.
                                                markPer = ourRound(mark / maxMark * 100)
                                                getGrade(tranObj)
                                                grade = 0
                                                dr = dt.Select(("MinPercentage<=" & markPer & " AND MaxPercentage>=" & markPer))
                                                If dr.Count > 0 Then
                                                    grade = dr(0).Item("GradeId")
                                                End If
                                                saveTrialMarkEntryDet(sheetCreate, tranObj)
                                                saveToolDetails(dttolMark, tranObj)
                                            End If
                                        End If
                                    End If
                                ElseIf entryMethod = "M" Then
                                    ' Method M for a student with no existing entry. It works the
                                    ' same way as the replace branch.
                                    dttolMark.Clear()
                                    filledCnt = 0
                                    toolSum = 0
                                    sheetCreate = 3
                                    attendance = "P"
                                    For col = 3 To wsXl.UsedRange.Columns.Count
                                        If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                            filledCnt = filledCnt + 1
                                        End If
                                    Next
                                    If filledCnt > 0 Then
                                        For col = 3 To wsXl.UsedRange.Columns.Count
                                            sheetCreate = 3
                                            courseSubjectToolId = 0
                                            For tnCnt = 0 To dtToolDet.Rows.Count - 1
                                                If tnCnt = col - 3 Then
                                                    courseSubjectToolId = dtToolDet.Rows(tnCnt).Item("CourseSubjectTrialToolId")
                                                    Exit For
                                                End If
                                            Next
                                            If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                                mark = Val(wsXl.Cells(rCnt, col).value)
                                                markPer = Val(wsXl.Cells(rCnt, col).value)
                                                If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                    markPer = Int(markPer) + 1
                                                End If
                                                getGrade(tranObj)
                                                grade = 0
                                                dr = dt.Select(("GradePoint =" & markPer))
                                                If dr.Count > 0 Then
                                                    grade = dr(0).Item("GradeId")
                                                End If
                                                ' A negative value still went through the grade
                                                ' lookup above, but its row is saved blank with
                                                ' status 1.
                                                If mark >= 0 Then
                                                    toolSum = toolSum + Val(wsXl.Cells(rCnt, col).value)
                                                    dttolMark.Rows.Add(sheetCreate, mark, grade, courseSubjectToolId)
                                                Else
                                                    sheetCreate = 1
                                                    dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                End If
                                            Else
                                                sheetCreate = 1
                                                dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                mCnt = mCnt + 1
                                            End If
                                        Next
                                        If (mCnt) <> dtToolDet.Rows.Count Then
                                            ' The divisor counts every used column from 3 on.
                                            ' Example: 5 used columns holding 2, 3 and 3 give 8 /
                                            ' 3 = 2.67, which rounds up to grade point 3.
                                            mark = getTwoDecimals(toolSum / (wsXl.UsedRange.Columns.Count - 2))
                                            sheetCreate = 3
                                            markPer = mark
                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                markPer = Int(markPer) + 1
                                            End If
                                            getGrade(tranObj)
                                            grade = 0
                                            dr = dt.Select(("GradePoint=" & markPer))
                                            If dr.Count > 0 Then
                                                grade = dr(0).Item("GradeId")
                                            End If
                                            saveTrialMarkEntryDet(sheetCreate, tranObj)
                                            saveToolDetails(dttolMark, tranObj)
                                        End If
                                    End If
                                Else
                                    dttolMark.Clear()
                                    sheetCreate = 4
                                    filledCnt = 0
                                    ' Only cells whose text matches a GradeName count, so a row of
                                    ' unmatched text writes nothing for this student.
                                    For col = 3 To wsXl.UsedRange.Columns.Count
                                        If wsXl.Cells(rCnt, col).value IsNot Nothing Then
                                            getGrade(tranObj)
                                            dr = dt.Select(("GradeName=" & strSQL(wsXl.Cells(rCnt, col).value)))
                                            If dr.Count > 0 Then
                                                filledCnt = filledCnt + 1
                                            End If
                                        End If
                                    Next
                                    If filledCnt > 0 Then
                                        For col = 3 To wsXl.UsedRange.Columns.Count
                                            sheetCreate = 4
                                            courseSubjectToolId = 0
                                            For tnCnt = 0 To dtToolDet.Rows.Count - 1
                                                If tnCnt = col - 3 Then
                                                    courseSubjectToolId = dtToolDet.Rows(tnCnt).Item("CourseSubjectTrialToolId")
                                                    Exit For
                                                End If
                                            Next
                                            getGrade(tranObj)
                                            dr = dt.Select(("GradeName=" & strSQL(wsXl.Cells(rCnt, col).value)))
                                            If dr.Count > 0 Then
                                                grade = dr(0).Item("GradeId")
                                                ' Each matched name adds its GradePoint to toolSum,
                                                ' the total that is averaged below.
                                                toolSum = toolSum + Val(dr(0).Item("GradePoint"))
                                                If grade > 0 Then
                                                    dttolMark.Rows.Add(sheetCreate, DBNull.Value, grade, courseSubjectToolId)
                                                Else
                                                    sheetCreate = 1
                                                    dttolMark.Rows.Add(sheetCreate, DBNull.Value, DBNull.Value, courseSubjectToolId)
                                                End If
                                            End If
                                        Next
                                        ' A point sum of 0 skips the save even though tool rows
                                        ' were built in dttolMark.
                                        If toolSum > 0 Then
                                            mark = getTwoDecimals(toolSum / (wsXl.UsedRange.Columns.Count - 2))
                                            markPer = mark
                                            If markPer = 0 Or (markPer - Int(markPer)) > 0 Then
                                                markPer = Int(markPer) + 1
                                            End If
                                            getGrade(tranObj)
                                            grade = 0
                                            dr = dt.Select(("GradePoint=" & markPer))
                                            If dr.Count > 0 Then
                                                grade = dr(0).Item("GradeId")
                                            End If
                                            saveTrialMarkEntryDet(sheetCreate, tranObj)
                                            ' The detail is saved after the average is found, so
                                            ' it carries the grade of the rounded average and not
                                            ' the grade of a single tool.
                                            saveToolDetails(dttolMark, tranObj)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Runs after every sheet row is processed. L1 then releases the Excel
                        ' objects and L2 deletes the import file.
                        UpdtUploadMark(tranObj, Nothing)
                        imported()
                        tool = 1
                        ' The success path skips the failure branch and goes to L1, which releases
                        ' Excel before L2 deletes the file.
                        GoTo L1
                    Else
                        ' Reached when validToolImport returns False. No student row is saved on
                        ' this path.
                        Dim misValue As Object = System.Reflection.Missing.Value
                        ' With alerts off, Excel does not ask before SaveAs overwrites the import
                        ' file.
                        appXL.DisplayAlerts = False
                        ' From here on, any error jumps to errHandler instead of being raised.
                        On Error GoTo errHandler
                        ' The workbook is written back to the import path, which L2 then deletes.
                        wsXl.SaveAs(dlgOpen.FileName)
                        mdlExcel.clearExcelObjects(appXL, wbXl, wsXl, Nothing, misValue, Nothing)
errHandler:
                        ' Also reached by falling through after a successful save. Err.Number is
                        ' then 0, so the objects released above are not released again and control
                        ' goes straight to deleting the file. Any error goes to L1, which
                        ' releases the Excel objects first.
                        If Err.Number = 0 Then GoTo L2
                        GoTo L1
                    End If
                Else
                    ' With no optional subject, the fourth column is stored as DBNull. The last
                    ' column holds the reason shown for this subject.
                    If optSubId = 0 Then
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Tool file")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Admission No. not present in Sheet1 of Tool file")
                    End If
                    ' Excel is released here and control jumps past L1 to L2, so the objects are
                    ' not released a second time.
                    Dim misVal As Object = System.Reflection.Missing.Value
                    mdlExcel.clearExcelObjects(appXL, wbXl, wsXl, Nothing, misVal, Nothing)
                    GoTo L2
                End If
            Else
                ' Logged when checkValidExcel rejects the mark sheet. The optional subject id goes
                ' in the fourth column, as on the other status rows.
                If optSubId = 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool file excel sheet not valid")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool file excel sheet not valid")
                End If
' The invalid-sheet branch falls through to here as well, so the Excel objects are released on
' that path too.
L1:             Dim misNothing As Object = System.Reflection.Missing.Value
                ' Releases the Excel instance started for this call, on the success path, the
                ' error path and the invalid-sheet path.
                mdlExcel.clearExcelObjects(appXL, wbXl, wsXl, Nothing, misNothing, Nothing)
' Reached on every path that found the file, so the import file is deleted whether or not the
' marks were saved.
L2:             If Dir(markImportExcelDir) <> "" Then Kill(markImportExcelDir)
            End If
        Else
            ' No Excel instance was started and no file exists, so there is nothing to release or
            ' delete.
            If optSubId = 0 Then
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool file didn't get")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Tool file didn't get")
            End If
        End If
    End Sub
#End Region
End Class
