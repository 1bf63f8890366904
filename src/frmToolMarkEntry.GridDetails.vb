Imports System.ComponentModel
Imports System.Data.OleDb

Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Methods"

    ''' <summary>
    ''' Rebuilds dgvToolMarkEntry for the selected subject, division and option. The columns are a
    ''' hidden id, class no., a hidden admission no., name and attendance, then one column per tool,
    ''' then total, percentage, a hidden GradeId and grade. A user whose power id is not 1 may edit
    ''' only the tools in their USAUserPower rows, minus tools finalised past their lock date. When
    ''' transObj is given, every query in this method runs on it.
    ''' </summary>
    Private Sub fillGridDetails(ByVal dtStudentList As DataTable, ByVal dtToolMarkList As DataTable, _
    Optional ByVal transObj As OleDbTransaction = Nothing)

        Dim dtMaxMark As New DataTable 'Holds Max Marks
        Dim strSQL As String = String.Empty 'Holds SQL
        Dim gTotalMaxMark As Double = 0 'Holds the Total of MaxMark Entered for Course Subject Trial Tool
        Dim lookupID As String = "" 'Holds Tool array

        Dim dtFinalTool As New DataTable
        Dim myfinalId As Integer
        Dim myfinalOptionId As Integer

        '-----------------------------------------------------------------------------------------
        'To get the ToolID which are locked for current user
        '-----------------------------------------------------------------------------------------
        If gLoginUserPowerId <> 1 Then

            ' Both ids keep -1 when their lookup returns no row, and -1 skips the steps that
            ' depend on them.
            myfinalId = -1
            myfinalOptionId = -1
            ' ExecuteScalar returns the first column of the first row, so if several locked finals
            ' match, only the first is used.
            strSQL = "SELECT  FinalId" & vbCrLf _
                    & "                         FROM   USAUserPowerFinal" & vbCrLf _
                    & "                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
            Dim cmd As OleDbCommand
            If transObj Is Nothing Then
                cmd = New OleDbCommand(strSQL, conSchool)
            Else
                cmd = New OleDbCommand(strSQL, conSchool, transObj)
            End If
            If Not cmd.ExecuteScalar Is Nothing Then
                myfinalId = CType(cmd.ExecuteScalar, Integer)
            End If


            ' Finalised tools are gathered only when a locked final was found.
            If Not myfinalId = -1 Then
                strSQL = "SELECT distinct 1" & vbCrLf _
                & "                    FROM USAUserPowerFinalSubSubject" & vbCrLf _
                & "                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & myfinalId & "))"
                If transObj Is Nothing Then
                    cmd = New OleDbCommand(strSQL, conSchool)
                Else
                    cmd = New OleDbCommand(strSQL, conSchool, transObj)
                End If

                ' Finalised tools are read only when this final has no USAUserPowerFinalSubSubject
                ' rows. Otherwise dtFinalTool stays empty and no tool is excluded from the user's
                ' powers.
                If cmd.ExecuteScalar Is Nothing Then

                    ' With an option selectable, the final must also have an option row for the
                    ' chosen subject, and only tools under that option are read.
                    If cboOption.Enabled = True Then

                        strSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId" & vbCrLf _
                                        & "                                    FROM  USAUserPowerFinalOption INNER JOIN" & vbCrLf _
                                        & "                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId" & vbCrLf _
                                        & "                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ")" _
                                        & " AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")" _
                                        & " And (USAUserPowerFinalOption.FinalId = " & myfinalId & ")" _
                                        & " And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"

                        If transObj Is Nothing Then
                            cmd = New OleDbCommand(strSQL, conSchool)
                        Else
                            cmd = New OleDbCommand(strSQL, conSchool, transObj)
                        End If
                        If Not cmd.ExecuteScalar Is Nothing Then
                            myfinalOptionId = cmd.ExecuteScalar
                            If Not myfinalOptionId = -1 Then
                                ' A tool counts as finalised only when it is marked 'Y' and its
                                ' lock date is on or before the server date. The # signs delimit a
                                ' date literal in the Access SQL dialect.
                                strSQL = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId" & vbCrLf _
                            & "                                            FROM    USAUserPowerFinalTool INNER JOIN" & vbCrLf _
                            & "                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId" & vbCrLf _
                            & "                                            WHERE (USAUserPowerFinalTool.FinalId = " & myfinalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & myfinalOptionId & ")" _
                            & " AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND " & vbCrLf _
                            & "                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")" _
                            & "  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                If transObj Is Nothing Then
                                    dtFinalTool = getDataTable(strSQL, conSchool, Nothing)
                                Else
                                    dtFinalTool = getDataTable(strSQL, conSchool, transObj)
                                End If
                            End If
                        End If
                    Else
                        ' Without an option, every finalised tool of the final is read, whatever
                        ' its FinalOptionId.
                        strSQL = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId" & vbCrLf _
                                        & "                                        FROM      USAUserPowerFinalTool INNER JOIN" & vbCrLf _
                                        & "                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId" & vbCrLf _
                                        & "                                        WHERE    (USAUserPowerFinalTool.FinalId = " & myfinalId & ") " _
                                        & " AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")" _
                                        & "  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <=" & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        If transObj Is Nothing Then
                            dtFinalTool = getDataTable(strSQL, conSchool, Nothing)
                        Else
                            dtFinalTool = getDataTable(strSQL, conSchool, transObj)
                        End If
                    End If
                End If
            End If

        End If
        If dtFinalTool.Rows.Count > 0 Then
            For iEventIndex As Integer = 0 To dtFinalTool.Rows.Count - 1
                If IsDBNull(dtFinalTool.Rows(iEventIndex)("ToolId")) = False Then
                    ' lookupID becomes a comma list such as 3,7,12 for the NOT IN filter below.
                    ' When it stays empty, the queries below leave that filter out.
                    lookupID &= If(lookupID = "", String.Empty, ",") & dtFinalTool.Rows(iEventIndex)("ToolId").ToString()
                End If
            Next
        End If

        ' Both tables are emptied before any query. When gLoginUserPowerId is 1, dtUserLck is
        ' never refilled, so Tool stays empty and every tool column is built editable.
        dtUserLck.Clear()
        dtToolLck.Clear()

        Tool = ""
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()
        flagDelete = 0


        ' The option subject narrows the user's power rows only when cboOption is enabled.
        If cboOption.Enabled = True Then
            If gLoginUserPowerId <> 1 Then
                ' The user's assigned tools, minus those finalised above, are the ones this user
                ' may edit.
                If lookupID = "" Then
                    'To get the ToolID which are locked for current user
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf _
                   & "                        From USAUserPower" & vbCrLf _
                   & "                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf _
                    & "                        From USAUserPower" & vbCrLf _
                    & "                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & lookupID & ") )"
                End If
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(strSQL, conSchool, Nothing)
                Else
                    dtUserLck = getDataTable(strSQL, conSchool, transObj)
                End If
            End If
        Else
            If gLoginUserPowerId <> 1 Then
                'To get the ToolID which are locked for current user
                If lookupID = "" Then
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf _
                    & "                        From USAUserPower" & vbCrLf _
                    & "                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf _
                    & "                        From USAUserPower" & vbCrLf _
                    & "                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & lookupID & ") )"
                End If
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(strSQL, conSchool, Nothing)
                Else
                    dtUserLck = getDataTable(strSQL, conSchool, transObj)
                End If
            End If

        End If

        If dtUserLck.Rows.Count > 0 Then
            For iRowIndex As Integer = 0 To dtUserLck.Rows.Count - 1
                If IsDBNull(dtUserLck.Rows(iRowIndex)("ToolId")) = False Then
                    ' Tool collects the remaining ToolIds as a comma list. It filters dtToolLck
                    ' and is copied to statusTool.
                    Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(iRowIndex)("ToolId").ToString()
                End If
            Next
        End If
        statusTool = Tool

        ' With an empty Tool list this call is made exactly like the dtMaxMark call below, so the
        ' row counts compared below match.
        If Tool = "" Then
            dtToolLck = getCourseSubjectTrialTools(transObj, "")
        Else
            dtToolLck = getCourseSubjectTrialTools(transObj, Tool)
        End If
        ' dtMaxMark is the list every tool column is built from. dtToolLck, read with the Tool
        ' filter, only decides which of those columns are editable.
        dtMaxMark = getCourseSubjectTrialTools(transObj, "")


        If gLoginUserPowerId <> 1 Then
            ' For these users, Delete follows the action permission only when they hold every tool
            ' of the trial. Power id 1 leaves the button as it was.
            If dtToolLck.Rows.Count = dtMaxMark.Rows.Count Then

                btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Else
                btnDelete.Enabled = False
            End If
        End If

        ' Equal counts mean dtToolLck holds as many tools as the full list, and every tool column
        ' is made editable. Otherwise the branch below opens a column only when its tool appears
        ' in dtToolLck.
        If dtToolLck.Rows.Count = dtMaxMark.Rows.Count Then


            For idxTool As Integer = 0 To dtMaxMark.Rows.Count - 1
                gTotalMaxMark += dtMaxMark.Rows(idxTool)("MaxMark")
            Next



            'Holds Grade List
            Dim gradeList As String = String.Empty

            'Clear Grade Setting List
            colGradeIndexList.Clear()

            'Consists of all Grid Columns Index (which needs to be locked for that Admission No.)
            Dim arColIndex As New List(Of Integer)
            Dim clmnIndx As New Hashtable
            arColIndex.Clear()

            'If MaxMark Entered for Course Subject Trial Tool exist
            If dtMaxMark.Rows.Count > 0 Then
                'Holds DataGridView
                With dgvToolMarkEntry

                    'Clear Columns of DataGridView
                    .Columns.Clear()

                    'Fill Headers 
                    uDgdfillHeader(dgvToolMarkEntry, New String() {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance"})

                    'Align 2nd and 3rd column to Left side
                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, New Integer() {2, 3})
                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, New Integer() {4, 1})

                    'All columns other than mark are not editable
                    .Columns(0).ReadOnly = True
                    .Columns(1).ReadOnly = True
                    .Columns(2).ReadOnly = True
                    .Columns(3).ReadOnly = True
                    .Columns(4).ReadOnly = False
                    'TrialEntryDetId and AdmissionNo columns are not visible
                    .Columns(0).Visible = False
                    .Columns(2).Visible = False
                    .Columns(1).Width = 70
                    .Columns(3).Width = 250
                    .Columns(4).Width = 80
                    ' Freezing a column also freezes every column to its left. Freezing column 4
                    ' therefore keeps class no., name and attendance in view while the marks
                    ' scroll.
                    .Columns(1).Frozen = True
                    .Columns(3).Frozen = True
                    .Columns(4).Frozen = True
                    'Take column index 4 since there will be no mark seleted
                    colIndex = 4

                    'Add 2 extra Rows for Max Mark pointing
                    .Rows.Add(2)

                    'Clear maximum
                    maxList.Clear()

                    'For every MaxMark and Grade exist add a Column
                    For aultIndex As Integer = 0 To dtMaxMark.Rows.Count - 1
                        ' Tool columns start at 5, right after attendance. With 3 tools, colIndex
                        ' ends at 7, the total is column 8, percentage 9, GradeId 10 and grade 11.
                        colIndex += 1

                        'Add Col with separate Index and set its Header Text as Max Mark
                        .Columns.Add("Col" & colIndex, dtMaxMark.Rows(aultIndex)("MaxMark").ToString())

                        'Take Column Index(from 4) and locate row 0 and put value to hide on display as column index
                        .Rows(0).Cells(colIndex).Value = dtMaxMark.Rows(aultIndex)("CourseSubjectTrialToolId")

                        'Take Column Index(from 4) and locate row 1 and put the MaxMark value to show which is editable
                        .Rows(1).Cells(colIndex).Value = dtMaxMark.Rows(aultIndex)("MaxMark")

                        'Add the Column Max Marks to Maximum List
                        maxList.Add(dtMaxMark.Rows(aultIndex)("ToolName"))


                        'Set Width
                        .Columns(colIndex).Width = 100

                        'Add column to column index list
                        arColIndex.Add(colIndex)

                        ' Hashtable.Add throws on a duplicate key, so each
                        ' CourseSubjectTrialToolId may appear only once in dtMaxMark.
                        clmnIndx.Add(dtMaxMark.Rows(aultIndex)("CourseSubjectTrialToolId"), colIndex)

                    Next
                    ' Rows 0 and 1 are hidden lookup rows. Row 0 holds each column's
                    ' CourseSubjectTrialToolId (-1 for the total) and row 1 holds its MaxMark, so
                    ' student rows always begin at index 2.
                    .Rows(1).Visible = False
                    .Rows(0).Visible = False
                    'Add 1 extra Columnfor Mark Entered
                    clmnIndx.Add(-1L, colIndex + 1)
                    ' The total column's header is txtMaxMark.Text, and its row 1 cell holds the
                    ' same text rather than a summed number.
                    .Columns.Add("Col" & colIndex + 1, txtMaxMark.Text)
                    .Columns.Add("Col" & colIndex + 2, "Percentage")
                    .Columns.Add("Col" & colIndex + 3, "GradeId")
                    .Columns.Add("Col" & colIndex + 4, "Grade")

                    'Set Grand total for 0 index
                    .Rows(0).Cells(colIndex + 1).Value = -1L
                    'Set Grand total for 1 index
                    .Rows(1).Cells(colIndex + 1).Value = txtMaxMark.Text

                    ' maxList runs parallel to the columns from 5 onward. Item k names column 5 +
                    ' k, and Grand Total comes last for the total column.
                    maxList.Add("Grand Total")

                    .Columns(colIndex + 1).Width = 100
                    .Columns(colIndex + 2).Width = 100
                    ' GradeId stays hidden next to the visible grade name, one column to its
                    ' right.
                    .Columns(colIndex + 3).Visible = False
                    .Columns(colIndex + 4).Width = 100
                    'Add column to column index list
                    arColIndex.Add(colIndex + 1)
                    arColIndex.Add(colIndex + 2)
                    arColIndex.Add(colIndex + 3)
                    arColIndex.Add(colIndex + 4)
                    .Columns(colIndex + 1).ReadOnly = True
                    .Columns(colIndex + 2).ReadOnly = True
                    .Columns(colIndex + 3).ReadOnly = True
                    .Columns(colIndex + 4).ReadOnly = True
                    'Mark Total Columns is aligned to Center
                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.BottomCenter, New Integer() {colIndex + 1})
                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, New Integer() {colIndex + 2, colIndex + 3, colIndex + 4})

                    'Student columns are not sortable
                    udgdColumnNotSortable(dgvToolMarkEntry, New Integer() {0, 2, 3, 1, 4})

                    'Mark and total columns are not sortable
                    udgdColumnNotSortable(dgvToolMarkEntry, arColIndex.ToArray)


                    udgdSetColumnBold(dgvToolMarkEntry, "Microsoft Sans Serif", 9.75, New Integer() {4})


                    Dim colIndx As Integer = 0

                    ' Opens every tool column for editing. With colIndex 7 the loop runs for
                    ' columns 5, 6 and 7, while the total and grade columns stay read-only.
                    For aultIndex As Integer = 5 To colIndex
                        colIndx += 1
                        .Columns(4 + colIndx).ReadOnly = False


                    Next

                    'Create Temp Data table to hold the entries of students mark details
                    Dim dtTemp As New DataTable
                    Dim markColIndex As Integer

                    'For Every Student Record
                    For studIndex As Integer = 0 To dtStudentList.Rows.Count - 1
                        'Add Row
                        .Rows.Add()
                        'Set Admission No and Class No.
                        .Rows(studIndex + 2).Cells(2).Value = dtStudentList.Rows(studIndex)("AdmissionNo")
                        .Rows(studIndex + 2).Cells(1).Value = dtStudentList.Rows(studIndex)("ClassNo")
                        ' The student's rows are found next with AdmissionNo placed unquoted in
                        ' the filter, so it is compared as a number. Attendance, ids, total and
                        ' grade are then taken from the first matching row only.
                        .Rows(studIndex + 2).Cells(3).Value = dtStudentList.Rows(studIndex)("Name")
                        'Get Details of the Student
                        Dim dtrDet() As DataRow = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(studIndex)("AdmissionNo"))

                        'If Details exits
                        If dtrDet.Count > 0 Then
                            'Set Value for Mark
                            .Rows(studIndex + 2).Cells(0).Value = dtrDet(0)("TrialEntryDetId")
                            .Rows(studIndex + 2).Cells(4).Value = dtrDet(0)("Attendance")

                            ' Reset so the loop below walks columns 5 to colIndex again.
                            colIndx = 0
                            ' An absent student has every tool cell locked, whatever the column
                            ' allows.
                            If dtrDet(0)("Attendance") = "A" Then
                                .Rows(studIndex + 2).Cells(4).Style.ForeColor = Color.Red
                                For aultIndex As Integer = 5 To colIndex
                                    colIndx += 1
                                    .Rows(studIndex + 2).Cells(4 + colIndx).ReadOnly = True

                                Next
                            Else
                                ' A present student has every tool cell reopened, since this
                                ' branch allows all tool columns.
                                .Rows(studIndex + 2).Cells(4).Style.ForeColor = Color.Green
                                For aultIndex As Integer = 5 To colIndex
                                    colIndx += 1
                                    .Rows(studIndex + 2).Cells(4 + colIndx).ReadOnly = False

                                Next
                            End If


                            'Clone the table with structure alone(not the contents) and copy it to temporary table
                            dtTemp = dtToolMarkList.Clone()
                            'For all the rows that has mark details of selected student copy it to the temporary table
                            For Each dr As DataRow In dtrDet : dtTemp.ImportRow(dr) : Next


                            'For all the Defined Columns display its mark details
                            For colIndex2 As Integer = 0 To dtMaxMark.Rows.Count - 1
                                'Find if the mark is existing for the specific column
                                Dim dtrSubMark() As DataRow = dtTemp.Select("CourseSubjectTrialToolId=" & dtMaxMark.Rows(colIndex2)("CourseSubjectTrialToolId"))

                                'Take the column index from hash table
                                markColIndex = clmnIndx.Item(dtMaxMark.Rows(colIndex2)("CourseSubjectTrialToolId"))

                                'If mark exits
                                If dtrSubMark.Count > 0 Then
                                    'Assign mark to that cell
                                    .Rows(studIndex + 2).Cells(markColIndex).Value = dtrSubMark(0)("ToolMark")

                                Else
                                    'Assign Empty value in the cell if no mark exist
                                    .Rows(studIndex + 2).Cells(markColIndex).Value = Nothing
                                End If

                                ' The cell is centred whether or not a mark exists.
                                .Rows(studIndex + 2).Cells(markColIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Next

                            'Assign Total Mark 
                            markColIndex = clmnIndx.Item(-1L)
                            ' The total column was found with the Long key -1L. A Hashtable treats
                            ' a boxed Integer -1 as a different key, so any lookup of the total
                            ' must also pass -1L.
                            If dtrDet(0)("Mark") IsNot DBNull.Value Then
                                .Rows(studIndex + 2).Cells(markColIndex).Value = dtrDet(0)("Mark")
                            Else
                                .Rows(studIndex + 2).Cells(markColIndex).Value = Nothing
                            End If


                            'Assign percentage value in the cell
                            If dtrDet(0)("Percentage") IsNot DBNull.Value Then
                                .Rows(studIndex + 2).Cells(markColIndex + 1).Value = dtrDet(0)("Percentage")
                            Else
                                .Rows(studIndex + 2).Cells(markColIndex + 1).Value = Nothing
                            End If

                            'Assign value in the cell
                            .Rows(studIndex + 2).Cells(markColIndex + 2).Value = dtrDet(0)("GradeId")
                            'Assign value in the cell
                            .Rows(studIndex + 2).Cells(markColIndex + 3).Value = dtrDet(0)("GradeName")
                        Else
                            ' A student with no row in dtToolMarkList is shown as present, and
                            ' cell 0 gets -1 instead of a TrialEntryDetId.
                            .Rows(studIndex + 2).Cells(4).Value = "P"

                            .Rows(studIndex + 2).Cells(4).Style.ForeColor = Color.Green

                            .Rows(studIndex + 2).Cells(0).Value = -1L

                            ' Only alignment is set here, so these cells keep their column's
                            ' ReadOnly setting.
                            For colIndex2 As Integer = 5 To colIndex
                                .Rows(studIndex + 2).Cells(colIndex2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                            Next
                        End If
                    Next

                    'Get Staff Details and fill in the respective row
                    getStaffDetails(transObj)
                    .ClearSelection()

                    ' Row 2 is the first student row, so this line needs dtStudentList to hold at
                    ' least one student.
                    .Rows(2).Cells(4).Selected = True
                    .Focus()

                    ' Starts at 2 to skip the hidden rows. In the info and total columns, even
                    ' rows are white and odd rows grey, while attendance and the tool columns (4
                    ' to colIndex) keep one colour.
                    For studIndex As Integer = 2 To (.Rows.Count - 1)

                        If studIndex Mod 2 = 0 Then
                            For celIndex = 0 To (.Columns.Count - 1)
                                ' Columns below 4 or past colIndex are the info and total columns
                                ' that alternate.
                                If celIndex < 4 Or celIndex > colIndex Then
                                    'Set Color
                                    .Rows(studIndex).Cells(celIndex).Style.BackColor = Color.White
                                Else
                                    'Set Color
                                    .Rows(studIndex).Cells(celIndex).Style.BackColor = Color.FromArgb(251, 240, 230)
                                End If

                            Next
                        Else
                            For celIndex = 0 To (.Columns.Count - 1)
                                If celIndex < 4 Or celIndex > colIndex Then
                                    'Set Color
                                    .Rows(studIndex).Cells(celIndex).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    'Set Color
                                    .Rows(studIndex).Cells(celIndex).Style.BackColor = Color.FromArgb(251, 240, 230)
                                End If


                            Next
                        End If
                    Next
                    ' Set only after a grid is built. When no tool exists, the grid is left as it
                    ' was and flagDelete stays 0 from the reset above.
                    flagDelete = 1

                    'Selecte the color of selected mark for updation
                    SetSelectionColor(2)

                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    .ColumnHeadersHeight = 79
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                End With
            End If

        Else
            For idxTool As Integer = 0 To dtMaxMark.Rows.Count - 1
                gTotalMaxMark += dtMaxMark.Rows(idxTool)("MaxMark")
            Next

            'Holds Grade List
            Dim gradeList As String = String.Empty

            'Clear Grade Setting List
            colGradeIndexList.Clear()

            'Consists of all Grid Columns Index (which needs to be locked for that Admission No.)
            Dim arColIndex As New List(Of Integer)
            Dim clmnIndx As New Hashtable
            arColIndex.Clear()

            'If MaxMark Entered for Course Subject Trial Tool exist
            If dtMaxMark.Rows.Count > 0 Then
                'Holds DataGridView
                With dgvToolMarkEntry

                    'Clear Columns of DataGridView
                    .Columns.Clear()

                    'Fill Headers 
                    uDgdfillHeader(dgvToolMarkEntry, New String() {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance"})

                    'Align 2nd and 3rd column to Left side
                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, New Integer() {2, 3})
                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, New Integer() {4, 1})
                    'All columns other than mark are not editable
                    .Columns(0).ReadOnly = True
                    .Columns(1).ReadOnly = True
                    .Columns(2).ReadOnly = True
                    .Columns(3).ReadOnly = True
                    .Columns(4).ReadOnly = False
                    'TrialEntryDetId and AdmissionNo columns are not visible
                    .Columns(0).Visible = False
                    .Columns(2).Visible = False
                    .Columns(1).Width = 70
                    .Columns(3).Width = 250
                    .Columns(4).Width = 80
                    .Columns(1).Frozen = True
                    .Columns(3).Frozen = True
                    .Columns(4).Frozen = True
                    'Take column index 4 since there will be no mark seleted
                    colIndex = 4

                    'Add 2 extra Rows for Max Mark pointing
                    .Rows.Add(2)

                    'Clear maximum
                    maxList.Clear()

                    'For every MaxMark and Grade exist add a Column
                    For aultIndex As Integer = 0 To dtMaxMark.Rows.Count - 1
                        colIndex += 1

                        'Add Col with separate Index and set its Header Text as Max Mark
                        .Columns.Add("Col" & colIndex, dtMaxMark.Rows(aultIndex)("MaxMark").ToString())

                        'Set visibility in colcount table based on the permission of the particular column
                        If dtToolLck.Select("CourseSubjectTrialToolId=" & dtMaxMark.Rows(aultIndex)("CourseSubjectTrialToolId")).Count > 0 Then
                            ' dtcolCount collects the indices of the tool columns whose tool is in
                            ' dtToolLck. Only these columns are opened below, both on the column
                            ' and in present students' rows.
                            dtcolCount.Rows.Add(colIndex)
                        End If

                        'Take Column Index(from 4) and locate row 0 and put value to hide on display as column index
                        .Rows(0).Cells(colIndex).Value = dtMaxMark.Rows(aultIndex)("CourseSubjectTrialToolId")

                        'Take Column Index(from 4) and locate row 1 and put the MaxMark value to show which is editable
                        .Rows(1).Cells(colIndex).Value = dtMaxMark.Rows(aultIndex)("MaxMark")

                        'Add the Column Max Marks to Maximum List
                        maxList.Add(dtMaxMark.Rows(aultIndex)("ToolName"))


                        'Set Width
                        .Columns(colIndex).Width = 100

                        'Add column to column index list
                        arColIndex.Add(colIndex)

                        clmnIndx.Add(dtMaxMark.Rows(aultIndex)("CourseSubjectTrialToolId"), colIndex)

                    Next
                    ' As in the branch above, rows 0 and 1 are hidden lookup rows, and student
                    ' rows start at 2.
                    .Rows(1).Visible = False
                    .Rows(0).Visible = False
                    'Add 1 extra Columnfor Mark Entered
                    clmnIndx.Add(-1L, colIndex + 1)
                    .Columns.Add("Col" & colIndex + 1, txtMaxMark.Text)
                    .Columns.Add("Col" & colIndex + 2, "Percentage")
                    .Columns.Add("Col" & colIndex + 3, "GradeId")
                    .Columns.Add("Col" & colIndex + 4, "Grade")

                    'Set Grand total for 0 index
                    .Rows(0).Cells(colIndex + 1).Value = -1L
                    'Set Grand total for 1 index
                    .Rows(1).Cells(colIndex + 1).Value = txtMaxMark.Text

                    maxList.Add("Grand Total")

                    .Columns(colIndex + 1).Width = 100
                    .Columns(colIndex + 2).Width = 100
                    .Columns(colIndex + 3).Visible = False
                    .Columns(colIndex + 4).Width = 100
                    'Add column to column index list
                    arColIndex.Add(colIndex + 1)
                    arColIndex.Add(colIndex + 2)
                    arColIndex.Add(colIndex + 3)
                    arColIndex.Add(colIndex + 4)
                    .Columns(colIndex + 1).ReadOnly = True
                    .Columns(colIndex + 2).ReadOnly = True
                    .Columns(colIndex + 3).ReadOnly = True
                    .Columns(colIndex + 4).ReadOnly = True
                    'Mark Total Columns is aligned to Center
                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.BottomCenter, New Integer() {colIndex + 1})
                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, New Integer() {colIndex + 2, colIndex + 3, colIndex + 4})

                    'Student columns are not sortable
                    udgdColumnNotSortable(dgvToolMarkEntry, New Integer() {0, 2, 3, 1, 4})

                    'Mark and total columns are not sortable
                    udgdColumnNotSortable(dgvToolMarkEntry, arColIndex.ToArray)
                    udgdSetColumnBold(dgvToolMarkEntry, "Microsoft Sans Serif", 9.75, New Integer() {4})


                    Dim colIndx As Integer = 0

                    For aultIndex As Integer = 5 To colIndex
                        colIndx += 1
                        ' A tool column missing from dtcolCount stays read-only for every student.
                        If dtcolCount.Select("colIndex=" & 4 + colIndx).Count > 0 Then
                            .Columns(4 + colIndx).ReadOnly = False
                        Else
                            .Columns(4 + colIndx).ReadOnly = True
                        End If
                    Next

                    'Create Temp Data table to hold the entries of students mark details
                    Dim dtTemp As New DataTable
                    Dim markColIndex As Integer

                    'For Every Student Record
                    For studIndex As Integer = 0 To dtStudentList.Rows.Count - 1
                        'Add Row
                        .Rows.Add()
                        'Set Admission No and Class No.
                        .Rows(studIndex + 2).Cells(2).Value = dtStudentList.Rows(studIndex)("AdmissionNo")
                        .Rows(studIndex + 2).Cells(1).Value = dtStudentList.Rows(studIndex)("ClassNo")
                        .Rows(studIndex + 2).Cells(3).Value = dtStudentList.Rows(studIndex)("Name")

                        'Get Details of the Student
                        Dim dtrDet() As DataRow = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(studIndex)("AdmissionNo"))

                        'If Details exits
                        If dtrDet.Count > 0 Then
                            'Set Value for Mark
                            .Rows(studIndex + 2).Cells(0).Value = dtrDet(0)("TrialEntryDetId")
                            .Rows(studIndex + 2).Cells(4).Value = dtrDet(0)("Attendance")

                            colIndx = 0
                            ' As above, an absent student has every tool cell locked, even in
                            ' columns listed in dtcolCount.
                            If dtrDet(0)("Attendance") = "A" Then
                                .Rows(studIndex + 2).Cells(4).Style.ForeColor = Color.Red
                                For aultIndex As Integer = 5 To colIndex
                                    colIndx += 1
                                    .Rows(studIndex + 2).Cells(4 + colIndx).ReadOnly = True

                                Next
                            Else
                                .Rows(studIndex + 2).Cells(4).Style.ForeColor = Color.Green
                                For aultIndex As Integer = 5 To colIndex
                                    colIndx += 1
                                    ' A present student's tool cell follows the same per-column
                                    ' rule as its column.
                                    If dtcolCount.Select("colIndex=" & 4 + colIndx).Count > 0 Then
                                        .Rows(studIndex + 2).Cells(4 + colIndx).ReadOnly = False
                                    Else
                                        .Rows(studIndex + 2).Cells(4 + colIndx).ReadOnly = True
                                    End If
                                Next
                            End If


                            'Clone the table with structure alone(not the contents) and copy it to temporary table
                            dtTemp = dtToolMarkList.Clone()
                            'For all the rows that has mark details of selected student copy it to the temporary table
                            For Each dr As DataRow In dtrDet : dtTemp.ImportRow(dr) : Next


                            'For all the Defined Columns display its mark details
                            For colIndex2 As Integer = 0 To dtMaxMark.Rows.Count - 1
                                'Find if the mark is existing for the specific column
                                Dim dtrSubMark() As DataRow = dtTemp.Select("CourseSubjectTrialToolId=" & dtMaxMark.Rows(colIndex2)("CourseSubjectTrialToolId"))

                                'Take the column index from hash table
                                markColIndex = clmnIndx.Item(dtMaxMark.Rows(colIndex2)("CourseSubjectTrialToolId"))

                                'If mark exits
                                If dtrSubMark.Count > 0 Then
                                    'Assign mark to that cell
                                    .Rows(studIndex + 2).Cells(markColIndex).Value = dtrSubMark(0)("ToolMark")

                                Else
                                    'Assign Empty value in the cell if no mark exist
                                    .Rows(studIndex + 2).Cells(markColIndex).Value = Nothing
                                End If

                                .Rows(studIndex + 2).Cells(markColIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Next

                            'Assign Total Mark 
                            markColIndex = clmnIndx.Item(-1L)
                            If dtrDet(0)("Mark") IsNot DBNull.Value Then
                                .Rows(studIndex + 2).Cells(markColIndex).Value = dtrDet(0)("Mark")
                            Else
                                .Rows(studIndex + 2).Cells(markColIndex).Value = Nothing
                            End If


                            'Assign percentage value in the cell
                            If dtrDet(0)("Percentage") IsNot DBNull.Value Then
                                .Rows(studIndex + 2).Cells(markColIndex + 1).Value = dtrDet(0)("Percentage")
                            Else
                                .Rows(studIndex + 2).Cells(markColIndex + 1).Value = Nothing
                            End If

                            'Assign value in the cell
                            .Rows(studIndex + 2).Cells(markColIndex + 2).Value = dtrDet(0)("GradeId")
                            'Assign value in the cell
                            .Rows(studIndex + 2).Cells(markColIndex + 3).Value = dtrDet(0)("GradeName")
                        Else
                            ' As above, a student without saved details is shown present and given
                            ' -1 in cell 0.
                            .Rows(studIndex + 2).Cells(4).Value = "P"
                            .Rows(studIndex + 2).Cells(4).Style.ForeColor = Color.Green

                            .Rows(studIndex + 2).Cells(0).Value = -1L

                            ' These cells keep the column's ReadOnly setting from the dtcolCount
                            ' check.
                            For colIndex2 As Integer = 5 To colIndex
                                .Rows(studIndex + 2).Cells(colIndex2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Next
                        End If
                    Next

                    'Get Staff Details and fill in the respective row
                    getStaffDetails(transObj)
                    .ClearSelection()

                    ' Needs at least one student row, as row 2 is the first one after the hidden
                    ' rows.
                    .Rows(2).Cells(4).Selected = True
                    .Focus()

                    For studIndex As Integer = 2 To (.Rows.Count - 1)

                        If studIndex Mod 2 = 0 Then
                            For celIndex = 0 To (.Columns.Count - 1)
                                If celIndex < 4 Or celIndex > colIndex Then
                                    'Set Color
                                    .Rows(studIndex).Cells(celIndex).Style.BackColor = Color.White
                                Else
                                    'Set Color
                                    .Rows(studIndex).Cells(celIndex).Style.BackColor = Color.FromArgb(251, 240, 230)
                                End If

                            Next
                        Else
                            For celIndex = 0 To (.Columns.Count - 1)
                                If celIndex < 4 Or celIndex > colIndex Then
                                    'Set Color
                                    .Rows(studIndex).Cells(celIndex).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    'Set Color
                                    .Rows(studIndex).Cells(celIndex).Style.BackColor = Color.FromArgb(251, 240, 230)
                                End If


                            Next
                        End If
                    Next
                    ' As above, flagDelete becomes 1 only once the grid has been rebuilt.
                    flagDelete = 1

                    'Selecte the color of selected mark for updation
                    SetSelectionColor(2)

                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    .ColumnHeadersHeight = 79
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                End With
            End If

        End If



    End Sub

#End Region

End Class
