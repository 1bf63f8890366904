' Loads one division's saved per-tool sub-subject marks into the entry grid, or resets the form
' with a message when there is nothing to show. viewDetails drives the flow. getIds, through
' getCourseSubSubjectTrialId, resolves the trial, entry and entered-by ids into form fields.
' Students and saved tool marks are then read, checkSubSubjectToolMarkEntryDone decides whether
' viewing is refused, and fillGridDetails builds the grid and calls getStaffDetails. The grid
' keeps two hidden rows at index 0 and 1 holding each column's tool id and maximum mark, so
' students start at row 2, findGrandMarks reads row 1, and the colouring methods skip both rows.
' Each query method takes an optional transaction so the same sequence can run inside or outside
' one.
Imports System.Data.DataTableExtensions
Imports System.Data.OleDb

Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves CourseSubSubjectTrialId by joining the subject-trial table to the sub-subject-trial
    ''' table, filtered on the selected assessment, term, trial and sub-subject combo values. Rows
    ''' land in the shared dt field, and CourseSubSubjectTrialId is assigned only on a hit, so with
    ''' no match it keeps whatever value it held before.
    ''' </summary>
    Private Sub getCourseSubSubjectTrialId(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim strSql As String
        strSql = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId
                                FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId
                                WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & "))"
        ' The transaction overload is chosen whenever a caller passes one, so the read runs as
        ' part of the caller's transaction.
        If transObj Is Nothing Then
            dt = getDataTable(strSql, conSchool)
        Else
            dt = getDataTable(strSql, conSchool, transObj)
        End If
        ' Only the first matching row is used when several qualify.
        If dt.Rows.Count > 0 Then
            CourseSubSubjectTrialId = dt.Rows(0).Item("CourseSubSubjectTrialId")
        End If
    End Sub

    ''' <summary>
    ''' getPartId and getIds must run first, because the tool-mark query and the done check read
    ''' CourseSubSubjectTrialId and SubSubjectTrialEntryById, which those calls set.
    ''' </summary>
    Private Sub viewDetails(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtStuds As New DataTable
        Dim dtToolMark As New DataTable
        Dim dtMark As New DataTable
        Dim strSQL As String = String.Empty 'to get data
        ' Used as a 0/1 flag despite its type; 1 means at least one listed student has a saved
        ' tool-mark row.
        Dim blnFlagStubyToolMarkDataRead As Integer

        getPartId(transObj)
        getIds(transObj)

        'get student adm. no. using division id before left outer join with marks
        'in case students have already been entered in marks table, but the student has moved to another courseDivision at a later point of time
        'and the old entries are not available again
        strSQL = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students " &
                " WHERE Students.CourseID=" & cboCourse.SelectedValue &
                " AND Students.DivisionID=" & cboDivision.SelectedValue

        ' When the box is checked, terminated students are left out; the Boolean False is
        ' concatenated into the SQL text in its string form.
        If chkAvoidStudents.Checked Then
            strSQL &= " AND TerminationStatus=" & False
        End If

        ' Class number then name fixes the grid order, since fillGridDetails adds one grid row per
        ' student in this table's order.
        strSQL &= " ORDER BY ClassNo,Name "

        If transObj Is Nothing Then
            dtStuds = getDataTable(strSQL, conSchool)
        Else
            dtStuds = getDataTable(strSQL, conSchool, transObj)
        End If

        ' Reads each saved tool-mark row with its parent trial-detail row, both grades and the
        ' student, limited to the selected division, sub-subject trial and subject. Null marks and
        ' percentages become empty strings in SQL, so Mark, Percentage, ToolMark and
        ' ToolPercentage arrive as text. The Students join with the division filter keeps only
        ' students whose current division is the selected one.
        strSQL = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectToolMarkEntryDet.SubSubjectToolEntryDetId, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntryDet.Attendance, 
                      CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.Mark),"""",USASubSubjectTrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.MarkInPer),"""",USASubSubjectTrialMarkEntryDet.MarkInPer)) AS Percentage, 
                      USASubSubjectTrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId, CStr(IIf(IsNull(USASubSubjectToolMarkEntryDet.Mark),"""",USASubSubjectToolMarkEntryDet.Mark)) AS ToolMark, 
                      CStr(IIf(IsNull(USASubSubjectToolMarkEntryDet.MarkInPer),"""",USASubSubjectToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USASubSubjectToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName
                    FROM (((USASubSubjectTrialMarkEntry INNER JOIN (USAGradeMaster RIGHT JOIN USASubSubjectTrialMarkEntryDet ON USAGradeMaster.GradeId = USASubSubjectTrialMarkEntryDet.GradeId) ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId) INNER JOIN Students ON USASubSubjectTrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USASubSubjectToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId
                    WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ")  AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & CourseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If transObj Is Nothing Then
            dtToolMark = getDataTable(strSQL, conSchool)
        Else
            dtToolMark = getDataTable(strSQL, conSchool, transObj)
        End If

        '********ADDED TO ACCOMODATE CHANGES AT FUTURE POINT OF TIME**************************
        blnFlagStubyToolMarkDataRead = 0
        ' Example: students 101 and 102 are listed but tool marks exist only for 205. No Select
        ' matches, the flag stays 0, and dtToolMark is emptied so every listed student is shown as
        ' not yet entered.
        If dtStuds.Rows.Count > 0 And dtToolMark.Rows.Count > 0 Then
            For i As Integer = 0 To dtStuds.Rows.Count - 1
                If dtToolMark.Select("AdmissionNo = " & dtStuds.Rows(i)("AdmissionNo")).Count > 0 Then
                    blnFlagStubyToolMarkDataRead = 1
                    Exit For
                End If
            Next

            If blnFlagStubyToolMarkDataRead = 0 Then 'ie The school has now allotted the student to a new Division and deleted sem data for old division
                dtToolMark.Rows.Clear()
            End If
        End If
        '*****************************End of addition************************************************

        blnFlagStubyToolMarkDataRead = 0
        ' Reset so SetRowDefaultColor skips the tool-block shading until fillGridDetails sets it
        ' back to 1 once the grid is built.
        flagDelete = 0
        If dtStuds.Rows.Count > 0 Then
            ' A True result means an entered-by record exists for this division without matching
            ' tool marks, so the tool view is refused and the form reset.
            If checkSubSubjectToolMarkEntryDone(dtStuds, dtToolMark, transObj) Then
                initSet()
                uMsgE("Cannot View; Sub Subject Mark entry already done")
                btnView.Focus()
                Exit Sub
            End If

            'fill grid with values
            fillGridDetails(dtStuds, dtToolMark, transObj)

            valueChanged = False
        Else
            ' No students in the chosen course and division: the form is reset through initSet and
            ' nothing is loaded.
            Call initSet()
            uMsgE("No data for specified condition")
            btnView.Focus()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Resets SubSubjectTrialEntryId and SubSubjectTrialEntryById to -1, refreshes
    ''' CourseSubSubjectTrialId, then looks up the trial entry. Only if that entry exists does it
    ''' look up the entered-by record for the selected division. Other methods test -1 to mean not
    ''' found.
    ''' </summary>
    Private Sub getIds(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim strSQL As String
        Dim cmdExecuteScalar As New OleDbCommand

        SubSubjectTrialEntryId = -1
        SubSubjectTrialEntryById = -1
        getCourseSubSubjectTrialId(transObj)
        strSQL = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId
                    FROM USASubSubjectTrialMarkEntry
                    WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & CourseSubSubjectTrialId & "))"

        If transObj Is Nothing Then
            cmdExecuteScalar = New OleDbCommand(strSQL, conSchool)
        Else
            cmdExecuteScalar = New OleDbCommand(strSQL, conSchool, transObj)
        End If

        ' ExecuteScalar returns Nothing when the query yields no row; after this check the command
        ' is executed again to fetch the value.
        If cmdExecuteScalar.ExecuteScalar IsNot Nothing Then
            SubSubjectTrialEntryId = cmdExecuteScalar.ExecuteScalar

            ' The entry id is concatenated into the text, while the division id is bound to the
            ' positional ? placeholder. OleDb matches parameters by order, not by name.
            strSQL = "SELECT USASubSubjectTrialEntryBy.SubSubjectTrialEntryById
                        FROM USASubSubjectTrialEntryBy
                        WHERE (((USASubSubjectTrialEntryBy.SubSubjectTrialEntryId)=" & SubSubjectTrialEntryId & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=?))"

            If transObj Is Nothing Then
                cmdExecuteScalar = New OleDbCommand(strSQL, conSchool)
            Else
                cmdExecuteScalar = New OleDbCommand(strSQL, conSchool, transObj)
            End If
            cmdExecuteScalar.Parameters.AddWithValue("?", cboDivision.SelectedValue)
            If cmdExecuteScalar.ExecuteScalar IsNot Nothing Then
                SubSubjectTrialEntryById = cmdExecuteScalar.ExecuteScalar
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when viewing must be refused. With tool marks present, it walks the distinct
    ''' admission numbers. The first student whose first tool-mark row has a detail record makes it
    ''' return False at once. If none does and an entered-by record exists it returns True;
    ''' otherwise it falls through and returns Nothing, which the caller's If treats as False. With
    ''' no tool marks, the result is simply whether SubSubjectTrialEntryById was found.
    ''' </summary>
    Private Function checkSubSubjectToolMarkEntryDone(ByVal dtStuds As DataTable, ByVal dtToolMark As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim intflagDone As Integer = 0
        Dim strSQL As String
        Dim davrStudents As DataTable = New DataTable
        Dim drvrStudents As DataRow()
        Dim cmdCheck As OleDbCommand

        If dtToolMark.Rows.Count > 0 Then
            'to check all adm. no in division has marks entry done for the sub-subject
            davrStudents = dtStuds.DefaultView.ToTable(True, "AdmissionNo")
            For i As Integer = 0 To davrStudents.Rows.Count - 1
                drvrStudents = dtToolMark.Select("AdmissionNo=" & davrStudents.Rows(i)("AdmissionNo"))
                If drvrStudents.Count > 0 Then
                    strSQL = "SELECT 1 FROM USASubSubjectToolMarkEntryDet WHERE USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId=?"
                    cmdCheck = New OleDbCommand(strSQL, conSchool, transObj)
                    cmdCheck.Parameters.AddWithValue("?", drvrStudents(0).Item("SubSubjectTrialEntryDetId"))
                    ' SELECT 1 yields 1 when a row exists and Nothing when none does; Nothing does
                    ' not equal 1, so a missing row lets the loop continue.
                    If cmdCheck.ExecuteScalar = 1 Then
                        intflagDone = 1
                        Return False
                    End If
                End If
            Next

            If (intflagDone = 0 And SubSubjectTrialEntryById <> -1) Then
                Return True
            End If
        Else
            If SubSubjectTrialEntryById <> -1 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills the teacher, checked-by and date controls from the entered-by record found by getIds.
    ''' When SubSubjectTrialEntryById is -1, only the two staff lists are reset and the date picker
    ''' keeps its value.
    ''' </summary>
    Private Sub getStaffDetails(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim strsql As String
        If SubSubjectTrialEntryById <> -1 Then
            strsql = "SELECT USASubSubjectTrialEntryBy.StaffId, USASubSubjectTrialEntryBy.EntryDate,CheckStaffId From USASubSubjectTrialEntryBy Where (((USASubSubjectTrialEntryBy.SubSubjectTrialEntryById) =" & SubSubjectTrialEntryById & "))"
            ' The result overwrites the shared dt field also used by getCourseSubSubjectTrialId.
            dt = getDataTable(strsql, conSchool, transObj)

            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0).Item("StaffId")) Then
                    cboTeacher.SelectedValue = dt.Rows(0).Item("StaffId")
                Else
                    ' -99999 is set wherever no staff id is stored, for both the entered-by and
                    ' the checked-by lists.
                    cboTeacher.SelectedValue = -99999
                End If

                If Not IsDBNull(dt.Rows(0).Item("CheckStaffId")) Then
                    cboCheckedBy.SelectedValue = dt.Rows(0).Item("CheckStaffId")
                Else
                    cboCheckedBy.SelectedValue = -99999
                End If
            Else
                cboTeacher.SelectedValue = -99999
                cboCheckedBy.SelectedValue = -99999
            End If
            dtpDate.Value = dt.Rows(0).Item("EntryDate")
        Else
            cboTeacher.SelectedValue = -99999
            cboCheckedBy.SelectedValue = -99999
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch with five fixed columns, one editable column per tool, then
    ''' total, percentage, hidden grade id and grade columns. It adds two hidden rows and then one
    ''' row per student. Example with three tools: tool columns are 5, 6 and 7, colIndex ends at 7,
    ''' total is 8, percentage 9, grade id 10 and grade 11. hashColumnId maps the tool ids to 5–7
    ''' and -1 to 8. Nothing is drawn when the trial has no tools.
    ''' </summary>
    Private Sub fillGridDetails(ByVal dtStudentList As DataTable, ByVal dtToolMarkList As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtAllToolsOfCourseSubjectTrial As New DataTable 'to hold list of tools for this subject
        Dim cbostrSql As String = String.Empty
        Dim strMax As Double = 0
        Dim dtToolsMaxMark As New DataTable 'to hold max mark of all tools of course trial
        Dim idx As Integer
        Dim toolIndex As Integer
        Dim intNoOfVisibleColumnsInGrid As Integer
        Dim drvrToolMarkDetails() As DataRow
        Dim drvrTemp() As DataRow
        Dim dtTempMaster As DataTable
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim hashColumnId As Hashtable

        dtAllToolsOfCourseSubjectTrial = getCourseSubSubjectTrialTools(transObj)
        For i = 0 To dtAllToolsOfCourseSubjectTrial.Rows.Count - 1
            strMax += dtAllToolsOfCourseSubjectTrial.Rows(i).Item("MaxMark")
        Next

        'for grade purpose
        colGradeIndexList.Clear()
        Dim listOfCols As New List(Of Integer)
        hashColumnId = New Hashtable

        listOfCols.Clear()
        If dtAllToolsOfCourseSubjectTrial.Rows.Count > 0 Then
            With dgvSubSubjectToolMarkEntry
                ' Clearing columns also discards every row and value left from a previous view.
                .Columns.Clear()

                'fill grid with header columns
                Call uDgdfillHeader(dgvSubSubjectToolMarkEntry, "SubSubjectTrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance")

                Call udgdColumnAlign(dgvSubSubjectToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, 2, 3)
                Call udgdColumnAlign(dgvSubSubjectToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, 4, 1)

                .Columns(cxSubSubjectTrialEntryDetId).ReadOnly = True
                .Columns(cxClassNo).ReadOnly = True
                .Columns(cxAdmissionNo).ReadOnly = True
                .Columns(cxName).ReadOnly = True
                .Columns(cxAttendance).ReadOnly = False

                .Columns(cxSubSubjectTrialEntryDetId).Visible = False
                .Columns(cxAdmissionNo).Visible = False

                .Columns(cxClassNo).Width = 70
                .Columns(cxName).Width = 250
                .Columns(cxAttendance).Width = 80

                .Columns(cxClassNo).Frozen = True
                .Columns(cxName).Frozen = True
                .Columns(cxAttendance).Frozen = True

                ' Column 4 is the last fixed column (attendance), so the first tool column gets
                ' index 5.
                colIndex = 4

                ' Row 0 will hold each column's tool id and row 1 its maximum mark. Both are
                ' hidden below, and findGrandMarks reads row 1 to check an entered mark against
                ' the maximum.
                .Rows.Add(2)

                maxList.Clear()
                For i = 0 To dtAllToolsOfCourseSubjectTrial.Rows.Count - 1
                    colIndex += 1
                    ' The header text is the tool's maximum mark, while the tool name goes into
                    ' maxList at the matching position.
                    .Columns.Add("Col" & colIndex, dtAllToolsOfCourseSubjectTrial.Rows(i).Item("MaxMark").ToString)
                    .Rows(0).Cells(colIndex).Value = dtAllToolsOfCourseSubjectTrial.Rows(i).Item("CourseSubSubjectTrialToolId")
                    .Rows(1).Cells(colIndex).Value = dtAllToolsOfCourseSubjectTrial.Rows(i).Item("MaxMark")
                    maxList.Add(dtAllToolsOfCourseSubjectTrial.Rows(i).Item("ToolName"))

                    .Columns(colIndex).Width = 100
                    listOfCols.Add(colIndex)

                    ' Lets student rows place a saved mark by tool id without searching columns;
                    ' Hashtable.Add throws if the same tool id appears twice.
                    hashColumnId.Add(dtAllToolsOfCourseSubjectTrial.Rows(i).Item("CourseSubSubjectTrialToolId"), colIndex)
                Next
                .Rows(1).Visible = False
                .Rows(0).Visible = False

                ' -1L is both the hash key and the row-0 marker of the grand total column,
                ' matching the value written into its row-0 cell below.
                hashColumnId.Add(-1L, colIndex + 1)

                .Columns.Add("Col" & colIndex + 1, txtMaxMark.Text) 'total
                .Columns.Add("Col" & colIndex + 2, "Percentage") 'percentage
                .Columns.Add("Col" & colIndex + 3, "GradeId") 'Grade Id
                .Columns.Add("Col" & colIndex + 4, "Grade") 'Letter grades
                .Rows(0).Cells(colIndex + 1).Value = -1L
                .Rows(1).Cells(colIndex + 1).Value = txtMaxMark.Text
                maxList.Add("Grand Total")
                .Columns(colIndex + 1).Width = 100
                .Columns(colIndex + 2).Width = 100
                .Columns(colIndex + 3).Visible = False
                .Columns(colIndex + 4).Width = 100
                listOfCols.Add(colIndex + 1)
                listOfCols.Add(colIndex + 2)
                listOfCols.Add(colIndex + 3)
                listOfCols.Add(colIndex + 4)

                'make columns readonly
                .Columns(colIndex + 1).ReadOnly = True
                .Columns(colIndex + 2).ReadOnly = True
                .Columns(colIndex + 3).ReadOnly = True
                .Columns(colIndex + 4).ReadOnly = True

                'align total, percentage, gradeId and letter grade columns
                Call udgdColumnAlign(dgvSubSubjectToolMarkEntry, DataGridViewContentAlignment.BottomCenter, colIndex + 1)
                Call udgdColumnAlign(dgvSubSubjectToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, colIndex + 2, colIndex + 3, colIndex + 4)

                Call udgdColumnNotSortable(dgvSubSubjectToolMarkEntry, 0, 2, 3, 1, 4) 'Disable sorting for columns
                Call udgdColumnNotSortable(dgvSubSubjectToolMarkEntry, listOfCols.ToArray)

                Call udgdSetColumnBold(dgvSubSubjectToolMarkEntry, "Microsoft Sans Serif", 9.75, 4)

                j = 0
                ' j runs from 1 upward, so columns 5 through colIndex, exactly the tool columns,
                ' become editable.
                For i = 5 To colIndex
                    j += 1
                    .Columns(4 + j).ReadOnly = False
                Next

                dtTempMaster = New DataTable
                'insert data in rows
                For i = 0 To dtStudentList.Rows.Count - 1 'for each student retrieved
                    ' Student i goes to grid row i + 2 because rows 0 and 1 are the hidden tool-id
                    ' and max-mark rows.
                    .Rows.Add()
                    .Rows(i + 2).Cells(cxAdmissionNo).Value = dtStudentList.Rows(i).Item("AdmissionNo")
                    .Rows(i + 2).Cells(cxClassNo).Value = dtStudentList.Rows(i).Item("ClassNo")
                    .Rows(i + 2).Cells(cxName).Value = dtStudentList.Rows(i).Item("Name")

                    drvrToolMarkDetails = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(i)("AdmissionNo"))
                    If drvrToolMarkDetails.Count > 0 Then 'the student has alredy been evaluated for this subject trail= mark entry done for this subject trial
                        .Rows(i + 2).Cells(cxSubSubjectTrialEntryDetId).Value = drvrToolMarkDetails(0).Item("SubSubjectTrialEntryDetId")
                        .Rows(i + 2).Cells(cxAttendance).Value = drvrToolMarkDetails(0).Item("Attendance")

                        'for attendance coloR purpose
                        j = 0
                        ' An attendance of "A" turns the text red and locks that student's tool
                        ' cells; any other value shows green and unlocks them.
                        If drvrToolMarkDetails(0).Item("Attendance") = "A" Then
                            .Rows(i + 2).Cells(cxAttendance).Style.ForeColor = Color.Red
                            For k = 5 To colIndex
                                j += 1
                                .Rows(i + 2).Cells(4 + j).ReadOnly = True
                            Next
                        Else
                            .Rows(i + 2).Cells(cxAttendance).Style.ForeColor = Color.Green
                            For k = 5 To colIndex
                                j += 1
                                .Rows(i + 2).Cells(4 + j).ReadOnly = False
                            Next
                        End If

                        ' Copies only this student's rows into a table with the same columns so
                        ' they can be filtered by tool id with Select.
                        dtTempMaster = dtToolMarkList.Clone
                        For Each r As DataRow In drvrToolMarkDetails
                            dtTempMaster.ImportRow(r)
                        Next

                        For toolIndex = 0 To dtAllToolsOfCourseSubjectTrial.Rows.Count - 1
                            'rows for the particular columnId
                            drvrTemp = dtTempMaster.Select("CourseSubSubjectTrialToolId=" & dtAllToolsOfCourseSubjectTrial.Rows(toolIndex)("CourseSubSubjectTrialToolId"))
                            If drvrTemp.Count > 0 Then
                                ' Only the first row per tool is shown, placed in the column that
                                ' hashColumnId gives for that tool id.
                                idx = hashColumnId.Item(dtAllToolsOfCourseSubjectTrial.Rows(toolIndex)("CourseSubSubjectTrialToolId"))
                                .Rows(i + 2).Cells(idx).Value = drvrTemp(0)("ToolMark")
                            Else
                                .Rows(i + 2).Cells(idx).Value = Nothing
                            End If
                            .Rows(i + 2).Cells(idx).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Next

                        'to enter mark for grandtotal
                        idx = hashColumnId.Item(-1L)
                        ' Grand total, percentage, grade id and grade go to idx through idx + 3,
                        ' in the order those columns were added.
                        If drvrToolMarkDetails(0).Item("Mark") IsNot DBNull.Value Then
                            .Rows(i + 2).Cells(idx).Value = drvrToolMarkDetails(0).Item("Mark")
                        Else
                            .Rows(i + 2).Cells(idx).Value = Nothing
                        End If
                        If drvrToolMarkDetails(0).Item("Percentage") IsNot DBNull.Value Then
                            .Rows(i + 2).Cells(idx + 1).Value = drvrToolMarkDetails(0).Item("Percentage")
                        Else
                            .Rows(i + 2).Cells(idx + 1).Value = Nothing
                        End If
                        .Rows(i + 2).Cells(idx + 2).Value = drvrToolMarkDetails(0).Item("GradeId")
                        .Rows(i + 2).Cells(idx + 3).Value = drvrToolMarkDetails(0).Item("GradeName")
                    Else
                        ' Students with no saved marks default to present, and -1L as detail id
                        ' marks a row with nothing stored yet.
                        .Rows(i + 2).Cells(cxAttendance).Value = "P"
                        .Rows(i + 2).Cells(cxAttendance).Style.ForeColor = Color.Green
                        .Rows(i + 2).Cells(cxSubSubjectTrialEntryDetId).Value = -1L
                        For intNoOfVisibleColumnsInGrid = 5 To colIndex
                            .Rows(i + 2).Cells(intNoOfVisibleColumnsInGrid).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Next
                    End If
                Next

                getStaffDetails(transObj)
                .ClearSelection()
                ' Row 2 is the first student row; viewDetails calls this only with at least one
                ' student, so it exists.
                .Rows(2).Cells(cxAttendance).Selected = True
                .Focus()

                'set backcolor
                For i = 2 To .Rows.Count - 1
                    ' Outside the tool block, even rows are white and odd rows grey; columns 4
                    ' through colIndex (attendance plus tools) get the peach shade on every row.
                    ' Student rows start at 2, so the first student is white.
                    If i Mod 2 = 0 Then
                        For j = 0 To .Columns.Count - 1
                            If j < 4 Or j > colIndex Then
                                .Rows(i).Cells(j).Style.BackColor = System.Drawing.Color.White
                            Else
                                .Rows(i).Cells(j).Style.BackColor = System.Drawing.Color.FromArgb(251, 240, 230)
                            End If
                        Next
                    Else
                        For j = 0 To .Columns.Count - 1
                            If j < 4 Or j > colIndex Then
                                .Rows(i).Cells(j).Style.BackColor = System.Drawing.Color.FromArgb(234, 239, 238)
                            Else
                                .Rows(i).Cells(j).Style.BackColor = System.Drawing.Color.FromArgb(251, 240, 230)
                            End If
                        Next
                    End If
                Next

                ' Enables tool-block shading in SetRowDefaultColor; row 2 then gets the selection
                ' colour to match the selected attendance cell.
                flagDelete = 1
                SetSelectionColor(2)

                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .ColumnHeadersHeight = 79
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

            End With
        End If
    End Sub

    ''' <summary>
    ''' Restores a row's striped colour with the same parity as fillGridDetails. The peach shade
    ''' goes back on columns 4 through colIndex only when flagDelete is nonzero and cboPart.Tag is
    ''' set. Indexes -1, 0 and 1 are ignored, covering no row and the two hidden rows.
    ''' </summary>
    Private Sub SetRowDefaultColor(ByVal Rowindex As Integer)
        Dim i As Integer
        With dgvSubSubjectToolMarkEntry
            If Rowindex <> -1 And Rowindex <> 0 And Rowindex <> 1 Then
                If Rowindex Mod 2 = 0 Then
                    For cols = 0 To .Columns.Count - 1
                        .Rows(Rowindex).Cells(cols).Style.BackColor = System.Drawing.Color.White
                    Next
                Else
                    For cols = 0 To .Columns.Count - 1
                        .Rows(Rowindex).Cells(cols).Style.BackColor = System.Drawing.Color.FromArgb(234, 239, 238)
                    Next
                End If

                If flagDelete <> 0 And cboPart.Tag <> Nothing Then
                    For i = 4 To colIndex
                        .Rows(Rowindex).Cells(i).Style.BackColor = System.Drawing.Color.FromArgb(251, 240, 230)
                    Next
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stores the row in ColourRow and paints every cell of it with the selection colour,
    ''' overriding the striping and tool shading.
    ''' </summary>
    Private Sub SetSelectionColor(ByVal rowIndex As Integer)
        With dgvSubSubjectToolMarkEntry
            ColourRow = rowIndex
            For ColNum = 0 To .Columns.Count - 1
                .Rows(rowIndex).Cells(ColNum).Style.BackColor = System.Drawing.Color.FromArgb(174, 242, 229)
            Next ColNum
        End With
    End Sub

    ''' <summary>
    ''' Checks a mark against the maximum in hidden row 1 of its column and passes a value on to
    ''' calculateGrandTotal. 9999 in either optional argument means use the current cell's position.
    ''' Example: with 20 in row 1, an entry of 15 returns True and passes 15. An entry of 25 returns
    ''' False and passes 0 instead of the value.
    ''' </summary>
    Private Function findGrandMarks(ByVal currentCellVal As Decimal, Optional ByVal Rowno As Integer = 9999, Optional ByVal Colno As Integer = 9999) As Boolean
        Dim dtToolNos As DataTable = New DataTable
        Dim grandTotal As Decimal
        If Colno = 9999 Then Colno = dgvSubSubjectToolMarkEntry.CurrentCell.ColumnIndex
        If Rowno = 9999 Then Rowno = dgvSubSubjectToolMarkEntry.CurrentCell.RowIndex

        If Val(currentCellVal) <= Val(dgvSubSubjectToolMarkEntry.Rows(1).Cells(Colno).Value) Then

            grandTotal = Val(currentCellVal)
            calculateGrandTotal(grandTotal, False, Rowno, Colno)

            Return True
        Else
            grandTotal = 0
            calculateGrandTotal(grandTotal, IIf(Colno = 9999, False, True), Rowno, Colno)
            Return False
        End If
    End Function

End Class
