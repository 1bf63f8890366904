' Builds the criteria mark-entry grid for the selected course subject trial and division. It
' decides which assessment tools the logged-in user may still edit, lays out one column per
' criterion or tool, loads each student's saved marks and sets each cell's colour and editability.
' For users whose power id is not 1, tools finalised under a locked final record are collected
' first and excluded from the user's power rows; the remaining ToolIds form Tool and statusTool
' and drive getToolDetails. Hidden grid rows 0 to 2 hold each column's tool id, criterion id (-1
' for totals) and maximum mark, and dtCriterias and dtTools are searched for a column's ColIndex
' when marks are placed. Every query runs on conSchool and joins transObj when one is given.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Math
Imports eSSOnline.Core
Imports eSSOnline.Reports
Imports Microsoft.Reporting.WinForms
Imports System.Linq
Imports System.Xml.Linq

Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Rebuilds the whole grid from scratch on every call. dtStudentList supplies the roster
    ''' (AdmissionNo, ClassNo, Name). dtToolMarkList has one row per saved tool mark, with the
    ''' student's trial totals repeated on each row. dtCriteriaMarkList holds the per-criterion
    ''' marks keyed by ToolEntryDetId. Besides the grid, it resets and refills the form fields Tool,
    ''' statusTool, dtUserLck, dtToolLck, dtcolCount, colIndex, editColIndexList and flagDelete, so
    ''' other handlers see the values left here. When getToolDetails returns no tools, the grid's
    ''' columns are left as they were and flagDelete stays 0.
    ''' </summary>
    Private Sub fillGridDetails(ByVal dtStudentList As DataTable, ByVal dtToolMarkList As DataTable, ByVal dtCriteriaMarkList As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtStudentList1 As New DataTable
        Dim dtToolMarkList1 As New DataTable
        Dim drCriteriaList() As DataRow
        Dim intColIndexList As New List(Of Integer)
        Dim strSql As String = String.Empty
        Dim cmdDB As OleDbCommand
        ' -1 means no locked final record was found; every later lock query is skipped while it
        ' stays -1.
        Dim finalId As Integer = -1
        ' Stays -1 when no final option row matches the selected option, which skips the
        ' option-specific tool query.
        Dim finalOptID As Integer = -1
        ' Comma-separated ToolIds that are finalised and past their lock date; while empty, no
        ' tool is excluded from the user's power rows below.
        Dim strFinalTool As String = ""
        Dim dtFinalTool As New DataTable
        ' Users with power id 1 skip the whole lock lookup, so dtFinalTool stays an empty table
        ' and strFinalTool stays empty.
        If gLoginUserPowerId <> 1 Then
            ' Looks up the final record for this trial and division that has a LockDate set; only
            ' under such a record can any tool count as finalised.
            strSql = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & Me.cboDivision.SelectedValue & ")"
            ' When a transaction is passed, the command is enlisted in it, because OleDb will not
            ' run a command on a connection with a pending local transaction unless the command
            ' carries that transaction. The same pattern repeats for every query below.
            If transObj Is Nothing Then
                cmdDB = New OleDbCommand(strSql, conSchool)
            Else
                cmdDB = New OleDbCommand(strSql, conSchool, transObj)
            End If
            ' ExecuteScalar returns Nothing when the query yields no row, leaving finalId at -1;
            ' when a row exists, the query is run a second time to take the value.
            If cmdDB.ExecuteScalar IsNot Nothing Then
                finalId = cmdDB.ExecuteScalar
            End If
            If finalId <> -1 Then
                ' Checks for any sub-subject rows under this final record. Finalised tools are
                ' collected only when there are none; otherwise strFinalTool stays empty.
                strSql = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalId & "))"
                If transObj Is Nothing Then
                    cmdDB = New OleDbCommand(strSql, conSchool)
                Else
                    cmdDB = New OleDbCommand(strSql, conSchool, transObj)
                End If
                If cmdDB.ExecuteScalar Is Nothing Then
                    ' With the option combo enabled, tools are locked per option: the final option
                    ' row for the selected option subject is found first, and its FinalOptionId
                    ' narrows the tool query.
                    If Me.cboOption.Enabled = True Then
                        strSql = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & Me.cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & Me.cboOption.SelectedValue & ")"
                        If transObj Is Nothing Then
                            cmdDB = New OleDbCommand(strSql, conSchool)
                        Else
                            cmdDB = New OleDbCommand(strSql, conSchool, transObj)
                        End If
                        If cmdDB.ExecuteScalar IsNot Nothing Then
                            finalOptID = cmdDB.ExecuteScalar
                            If finalOptID <> -1 Then
                                ' Collects tools with Finalised = 'Y' whose LockDate is on or
                                ' before the server date. The date is written as a #MM/dd/yyyy#
                                ' literal using the invariant culture, so the month and day order
                                ' in the SQL does not depend on the machine's regional settings.
                                strSql = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptID & ") AND (USAUserPowerFinal.DivisionId = " & Me.cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & " AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                If transObj Is Nothing Then
                                    dtFinalTool = getDataTable(strSql, conSchool, Nothing)
                                Else
                                    dtFinalTool = getDataTable(strSql, conSchool, transObj)
                                End If
                            End If
                        End If
                    Else
                        ' Without an option, every finalised tool of the locked final record whose
                        ' lock date has passed is collected, whatever its option.
                        strSql = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & Me.cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & " AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <=" & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        If transObj Is Nothing Then
                            dtFinalTool = getDataTable(strSql, conSchool, Nothing)
                        Else
                            dtFinalTool = getDataTable(strSql, conSchool, transObj)
                        End If
                    End If
                End If
            End If
        End If
        ' Joins the finalised ToolIds into a comma list, skipping nulls. For example, ToolIds 5
        ' and 9 give "5,9", which the power queries below turn into ToolId Not in (5,9).
        If dtFinalTool.Rows.Count > 0 Then
            For toolCount = 0 To dtFinalTool.Rows.Count - 1 Step 1
                If Not IsDBNull(dtFinalTool.Rows(toolCount).Item("ToolId")) Then
                    strFinalTool &= If(strFinalTool = "", String.Empty, ",") & dtFinalTool.Rows(toolCount).Item("ToolId").ToString
                End If
            Next
        End If
        ' Clears the previous load's lock tables and tool list before they are refilled. For power
        ' id 1, dtUserLck is not refilled and stays empty, so Tool also stays empty.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""
        ' dtcolCount is rebuilt with a single ColIndex column. The partial-access branch below
        ' records in it the columns the user may actually type into.
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()
        ' The user's power rows are filtered by user, subject and division and, when the option
        ' combo is enabled, by the selected option subject.
        If Me.cboOption.Enabled = True Then
            If gLoginUserPowerId <> 1 Then
                ' The Not in clause is added only when strFinalTool has entries, since an empty
                ' list would produce the invalid SQL Not in ().
                If strFinalTool = "" Then
                    strSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & Me.cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & Me.cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & Me.cboDivision.SelectedValue & "))"
                Else
                    strSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & Me.cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & Me.cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & Me.cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & strFinalTool & ") )"
                End If
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(strSql, conSchool, Nothing)
                Else
                    dtUserLck = getDataTable(strSql, conSchool, transObj)
                End If
            End If
        Else
            ' Same power query without the option filter; finalised tools are again excluded only
            ' when there are any.
            If gLoginUserPowerId <> 1 Then
                If strFinalTool = "" Then
                    strSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & Me.cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & Me.cboDivision.SelectedValue & "))"
                Else
                    strSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & Me.cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & Me.cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & strFinalTool & ") )"
                End If

                If transObj Is Nothing Then
                    dtUserLck = getDataTable(strSql, conSchool, Nothing)
                Else
                    dtUserLck = getDataTable(strSql, conSchool, transObj)
                End If
            End If
        End If
        ' Builds Tool as a comma list of the ToolIds the user holds power over after the
        ' exclusions, skipping null ToolIds.
        If dtUserLck.Rows.Count > 0 Then
            For count As Integer = 0 To dtUserLck.Rows.Count - 1 Step 1
                If Not IsDBNull(dtUserLck.Rows(count).Item("ToolId")) Then
                    Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(count).Item("ToolId").ToString
                End If
            Next
        End If
        ' statusTool keeps this list for other code on the form after the method returns.
        statusTool = Tool
        ' An empty Tool passes an empty filter to getToolDetails, the same arguments used for
        ' dtStudentList1 just below. Otherwise dtToolLck is fetched with the list of permitted
        ' tools.
        If Tool = "" Then
            dtToolLck = getToolDetails(transObj, "")
        Else
            dtToolLck = getToolDetails(transObj, Tool)
        End If
        ' flagDelete stays 0 unless a grid is actually built below.
        flagDelete = 0
        ' Despite its name, dtStudentList1 holds the trial's tools (CourseSubjectTrialToolId,
        ' ToolName, MaxMark) fetched without a tool filter. dtToolMarkList1 holds their criteria
        ' (CourseSubjectToolCriteriaId, CriteriaName, MaxMark); both drive the column layout.
        dtStudentList1 = getToolDetails(transObj, "")
        dtToolMarkList1 = getCriteriaDetails(transObj)
        If gLoginUserPowerId <> 1 Then
            ' The delete button follows the action permission only when the user's tool set is as
            ' large as the full tool set; otherwise it is disabled. For power id 1 its state is
            ' not touched here.
            If dtToolLck.Rows.Count = dtStudentList1.Rows.Count Then
                btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Else
                btnDelete.Enabled = False
            End If
        End If
        ' Both column lists are rebuilt. intColIndexList gathers every dynamic column for the
        ' sortability call. editColIndexList holds only criterion columns and criterion-less tool
        ' columns, which are the mark-entry cells.
        intColIndexList.Clear()
        editColIndexList.Clear()
        ' Equal counts mean every tool is within the user's set, so all entry columns are writable
        ' and dtcolCount is not consulted. The else branch handles partial access.
        If dtToolLck.Rows.Count = dtStudentList1.Rows.Count Then
            If dtStudentList1.Rows.Count > 0 Then
                With Me.dgvCriteriaMarkEntry
                    .Columns.Clear()
                    ' Creates the four fixed columns; dynamic columns start after them at index 4.
                    uDgdfillHeader(Me.dgvCriteriaMarkEntry, New String() {"TrialEntryDetId", "AdmissionNo", "Class No.", "Name"})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleLeft, 1, 3)
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, 2)
                    .Columns(cxTrialEntryDetId).ReadOnly = True
                    .Columns(cxClassNo).ReadOnly = True
                    .Columns(cxAdmissionNo).ReadOnly = True
                    .Columns(cxName).ReadOnly = True
                    '
                    .Columns(cxTrialEntryDetId).Visible = False
                    ' Class No. and Name are frozen so they stay in view while the mark columns
                    ' scroll sideways.
                    .Columns(cxAdmissionNo).Visible = False
                    .Columns(cxClassNo).Width = 70
                    .Columns(cxName).Width = 250
                    .Columns(cxClassNo).Frozen = True
                    .Columns(cxName).Frozen = True
                    '
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    .ColumnHeadersHeight = 75
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    '
                    colIndex = 3
                    ' colIndex was just reset to 3, so the first dynamic column gets index 4. The
                    ' three rows added here are metadata rows: row 0 holds each column's
                    ' CourseSubjectTrialToolId, row 1 its CourseSubjectToolCriteriaId or -1, and
                    ' row 2 its maximum mark. Student rows therefore start at index 3.
                    .Rows.Add(3)
                    '
                    initPaintTable()
                    '
                    Dim i As Integer
                    ' toolColIndex receives the column that a saved mark belongs to when marks are
                    ' placed.
                    Dim toolColIndex As Integer
                    For toolCount As Integer = 0 To dtStudentList1.Rows.Count - 1 Step 1
                        '
                        drCriteriaList = dtToolMarkList1.Select("CourseSubjectTrialToolId=" & dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"))
                        ' drCriteriaList now holds this tool's criteria. i counts the columns the
                        ' tool occupies and index is its first column; both are passed to
                        ' addRowToTool. Example: starting from colIndex 3, a tool with two
                        ' criteria takes columns 4 and 5 plus a Total at 6 (index 4, i 3). A
                        ' following tool without criteria takes column 7 (index 7, i 1).
                        i = 0
                        Dim index As Integer = colIndex + 1
                        If drCriteriaList.Count > 0 Then
                            For criteriaCount = 0 To drCriteriaList.Count - 1 Step 1
                                colIndex += 1
                                ' Each criterion column is headed by its maximum mark and listed
                                ' as an entry column. Its index is passed to addRowToCriteria, and
                                ' marks are later placed by reading ColIndex back from
                                ' dtCriterias.
                                .Columns.Add("Col" & colIndex, drCriteriaList(criteriaCount).Item("MaxMark").ToString)
                                .Columns(colIndex).Width = 100
                                intColIndexList.Add(colIndex)
                                editColIndexList.Add(colIndex)
                                .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = drCriteriaList(criteriaCount).Item("CourseSubjectToolCriteriaId")
                                .Rows(2).Cells(colIndex).Value = drCriteriaList(criteriaCount).Item("MaxMark")
                                addRowToCriteria(dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"), drCriteriaList(criteriaCount).Item("CourseSubjectToolCriteriaId"), drCriteriaList(criteriaCount).Item("CriteriaName"), colIndex, drCriteriaList(criteriaCount).Item("MaxMark"))
                                i += 1
                            Next
                            ' The tool's Total column follows its criteria. It is not added to
                            ' editColIndexList, so its cells end up read-only. It is passed to
                            ' addRowToCriteria with criterion id -1, which is how the tool total
                            ' is found again when marks are placed.
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                            .Columns(colIndex).Width = 100
                            intColIndexList.Add(colIndex)
                            .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                            ' -1 in the criterion row marks a column that holds a whole-tool mark
                            ' rather than one criterion.
                            .Rows(1).Cells(colIndex).Value = -1
                            .Rows(2).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("MaxMark")
                            addRowToCriteria(dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"), -1, "Total", colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                            i += 1
                        Else
                            ' A tool without criteria gets one entry column that holds the tool
                            ' mark directly. It is not passed to addRowToCriteria, so its marks
                            ' are placed through dtTools instead of dtCriterias.
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                            .Columns(colIndex).Width = 100
                            intColIndexList.Add(colIndex)
                            editColIndexList.Add(colIndex)
                            .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                            .Rows(1).Cells(colIndex).Value = -1
                            .Rows(2).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("MaxMark")
                            i += 1
                        End If
                        ' Passes the tool's first column and its column count, so each tool is
                        ' tied to the span of columns built for it.
                        addRowToTool(dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"), dtStudentList1.Rows(toolCount).Item("ToolName"), index, i, dtStudentList1.Rows(toolCount).Item("MaxMark"))
                    Next
                    '
                    .Columns.Add("Col" & (colIndex + 1), txtMaxMark.Text)
                    ' Four trailing columns follow the last tool: grand total (headed by
                    ' txtMaxMark.Text), percentage, grade id and grade. In the example, colIndex
                    ' ends at 7, so these take columns 8 to 11. colIndex itself is not advanced,
                    ' so all later code reaches them as colIndex + 1 to colIndex + 4.
                    .Columns.Add("Col" & (colIndex + 2), "Percentage")
                    .Columns.Add("Col" & (colIndex + 3), "Trial GradeId")
                    .Columns.Add("Col" & (colIndex + 4), "Grade")
                    ' The grand total is passed to addRowToTool as a one-column entry with tool id
                    ' -1.
                    addRowToTool(-1, "Grand Total", colIndex + 1, 1, txtMaxMark.Text)
                    intColIndexList.Add(colIndex + 1)
                    intColIndexList.Add(colIndex + 2)
                    intColIndexList.Add(colIndex + 3)
                    intColIndexList.Add(colIndex + 4)
                    .Rows(0).Cells(colIndex + 1).Value = -1
                    .Rows(1).Cells(colIndex + 1).Value = -1
                    .Rows(2).Cells(colIndex + 1).Value = txtMaxMark.Text
                    .Columns(colIndex + 1).Width = 100
                    .Columns(colIndex + 2).Width = 100
                    ' The grade id column is hidden and all four trailing columns are read-only;
                    ' here they are filled only from the saved rows in dtToolMarkList.
                    .Columns(colIndex + 3).Visible = False
                    .Columns(colIndex + 4).Width = 100
                    .Columns(colIndex + 1).ReadOnly = True
                    .Columns(colIndex + 2).ReadOnly = True
                    .Columns(colIndex + 3).ReadOnly = True
                    .Columns(colIndex + 4).ReadOnly = True
                    ' Hides the metadata rows; they keep their values and stay reachable by row
                    ' index.
                    .Rows(0).Visible = False
                    .Rows(1).Visible = False
                    .Rows(2).Visible = False
                    '
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, colIndex + 2, colIndex + 3, colIndex + 4)
                    ' Sorting is turned off on every column so row positions stay fixed. This
                    ' matters because metadata sits in rows 0 to 2 and each student is addressed
                    ' as studCount + 3.
                    udgdColumnNotSortable(Me.dgvCriteriaMarkEntry, 0, 1, 3, 2)
                    udgdColumnNotSortable(Me.dgvCriteriaMarkEntry, intColIndexList.ToArray)
                    ' Adds one row per student in roster order; studCount + 3 skips the metadata
                    ' rows.
                    For studCount = 0 To dtStudentList.Rows.Count - 1 Step 1
                        .Rows.Add()
                        .Rows(studCount + 3).Cells(cxAdmissionNo).Value = dtStudentList.Rows(studCount).Item("AdmissionNo")
                        .Rows(studCount + 3).Cells(cxClassNo).Value = dtStudentList.Rows(studCount).Item("ClassNo")
                        .Rows(studCount + 3).Cells(cxName).Value = dtStudentList.Rows(studCount).Item("Name")
                        '
                        Dim drToolMarkList() As DataRow = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(studCount).Item("AdmissionNo"))
                        ' drToolMarkList holds this student's saved tool marks, matched on
                        ' AdmissionNo. A student with none gets -1 as TrialEntryDetId, which marks
                        ' the row as having no saved entry.
                        If drToolMarkList.Count > 0 Then
                            ' The first matching row supplies TrialEntryDetId and, after the loop,
                            ' the trial totals, so these values are read from that row alone.
                            .Rows(studCount + 3).Cells(cxTrialEntryDetId).Value = drToolMarkList(0).Item("TrialEntryDetId")
                            For T = 0 To drToolMarkList.Count - 1 Step 1
                                ' Criterion marks for this tool entry are looked up by
                                ' ToolEntryDetId. Whether any exist decides whether the tool was
                                ' marked by criteria or as a single mark.
                                Dim drCriteriaMark() As DataRow = dtCriteriaMarkList.Select("ToolEntryDetId=" & drToolMarkList(T).Item("ToolEntryDetId"))
                                If drCriteriaMark.Count > 0 Then
                                    For cri = 0 To drCriteriaMark.Count - 1 Step 1
                                        ' Each criterion mark goes to the column whose ColIndex
                                        ' dtCriterias holds for its CourseSubjectToolCriteriaId.
                                        ' drCriteriaList(0) needs a match, so every saved
                                        ' criterion must have a column in the grid.
                                        drCriteriaList = dtCriterias.Select("CourseSubjectToolCriteriaId=" & drCriteriaMark(cri).Item("CourseSubjectToolCriteriaId"))
                                        toolColIndex = drCriteriaList(0).Item("ColIndex")
                                        .Rows(studCount + 3).Cells(toolColIndex).Value = drCriteriaMark(cri).Item("CriteriaMark")
                                    Next
                                    '
                                    drCriteriaList = dtCriterias.Select("CourseSubjectTrialToolId=" & drToolMarkList(T).Item("CourseSubjectTrialToolId") & " And CourseSubjectToolCriteriaId=" & -1)
                                    ' The tool's own mark goes to its Total column, found as the
                                    ' dtCriterias row with this tool id and criterion id -1.
                                    toolColIndex = drCriteriaList(0).Item("ColIndex")
                                    .Rows(studCount + 3).Cells(toolColIndex).Value = drToolMarkList(T).Item("ToolMark")
                                Else
                                    ' A tool entry with no criterion marks puts ToolMark into the
                                    ' column that dtTools holds as ColIndex for the tool.
                                    drCriteriaList = dtTools.Select("CourseSubjectTrialToolId=" & drToolMarkList(T).Item("CourseSubjectTrialToolId"))
                                    toolColIndex = drCriteriaList(0).Item("ColIndex")
                                    .Rows(studCount + 3).Cells(toolColIndex).Value = drToolMarkList(T).Item("ToolMark")
                                End If
                            Next
                            ' Grand total, percentage, grade id and grade fill the trailing
                            ' columns from the first tool-mark row.
                            .Rows(studCount + 3).Cells(colIndex + 1).Value = drToolMarkList(0).Item("TrialMark")
                            .Rows(studCount + 3).Cells(colIndex + 2).Value = drToolMarkList(0).Item("TrialMarkInPer")
                            .Rows(studCount + 3).Cells(colIndex + 3).Value = drToolMarkList(0).Item("TrialGradeId")
                            .Rows(studCount + 3).Cells(colIndex + 4).Value = drToolMarkList(0).Item("TrialGrade")
                        Else
                            ' Without a saved entry, the trailing cells are cleared so no totals
                            ' are carried over.
                            .Rows(studCount + 3).Cells(cxTrialEntryDetId).Value = -1
                            .Rows(studCount + 3).Cells(colIndex + 1).Value = Nothing
                            .Rows(studCount + 3).Cells(colIndex + 2).Value = Nothing
                            .Rows(studCount + 3).Cells(colIndex + 3).Value = Nothing
                            .Rows(studCount + 3).Cells(colIndex + 4).Value = Nothing
                        End If
                    Next
                    ' Selects the first student's first dynamic column (row 3, column 4) and
                    ' focuses the grid so typing starts there.
                    .ClearSelection()
                    .Rows(3).Cells(4).Selected = True
                    .Focus()
                    ' Colours and locks student rows cell by cell. Even row indexes get white and
                    ' odd ones a grey tint; the first student sits at row 3 and so starts grey.
                    ' Fixed columns (below 4) and trailing columns (above colIndex) only take the
                    ' band colour, since those columns are already read-only.
                    For a As Integer = 3 To .Rows.Count - 1 Step 1
                        ' The grand-total cell is centred row by row, since the column-level
                        ' alignment call covered only the other three trailing columns.
                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(colIndex + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        If a Mod 2 = 0 Then
                            'even
                            For b As Integer = 0 To .Columns.Count - 1 Step 1
                                If (b < 4) Or (b > colIndex) Then
                                    Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.White
                                Else
                                    Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    ' Mark columns not in editColIndexList are the tool Total
                                    ' columns, which are made read-only in the band colour. Entry
                                    ' columns get the entry tint and are made writable.
                                    If Not editColIndexList.Contains(b) Then
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.White
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = True
                                    Else
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = False
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.FromArgb(251, 240, 230)
                                    End If
                                End If
                            Next
                        Else
                            'odd
                            For b As Integer = 0 To .Columns.Count - 1 Step 1
                                If (b < 4) Or (b > colIndex) Then
                                    Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    ' Same rule as for even rows, with the grey band colour on
                                    ' locked cells.
                                    If Not editColIndexList.Contains(b) Then
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = True
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.FromArgb(234, 239, 238)
                                    Else
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = False
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.FromArgb(251, 240, 230)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End With
                ' flagDelete becomes 1 only when a grid was built. Only then are the selection
                ' colour and staff details refreshed, and getStaffDetails runs within the same
                ' transaction.
                flagDelete = 1
                SetSelectionColor(3)
                getStaffDetails(transObj)
            End If
        Else
            ' Partial access: tools outside the user's set still get columns and show their marks.
            ' Only columns of tools found in dtToolLck are recorded in dtcolCount, and only those
            ' cells end up writable.
            If dtStudentList1.Rows.Count > 0 Then
                With Me.dgvCriteriaMarkEntry
                    .Columns.Clear()
                    ' Grid setup from here to the student loop matches the full-access branch; the
                    ' differences are the dtcolCount entries and the writability check.
                    uDgdfillHeader(Me.dgvCriteriaMarkEntry, New String() {"TrialEntryDetId", "AdmissionNo", "Class No.", "Name"})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleLeft, 1, 3)
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, 2)
                    .Columns(cxTrialEntryDetId).ReadOnly = True
                    .Columns(cxClassNo).ReadOnly = True
                    .Columns(cxAdmissionNo).ReadOnly = True
                    .Columns(cxName).ReadOnly = True
                    '
                    .Columns(cxTrialEntryDetId).Visible = False
                    .Columns(cxAdmissionNo).Visible = False
                    .Columns(cxClassNo).Width = 70
                    .Columns(cxName).Width = 250
                    .Columns(cxClassNo).Frozen = True
                    .Columns(cxName).Frozen = True
                    '
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    .ColumnHeadersHeight = 75
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    '
                    colIndex = 3
                    ' Three metadata rows and colIndex 3 again, so column numbering matches the
                    ' full-access layout.
                    .Rows.Add(3)
                    '
                    initPaintTable()
                    '
                    Dim i As Integer
                    Dim index As Integer
                    Dim toolColIndex As Integer
                    For toolCount As Integer = 0 To dtStudentList1.Rows.Count - 1 Step 1
                        '
                        If dtToolLck.Select("CourseSubjectTrialToolId=" & dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")).Count > 0 Then
                            ' This tool is in dtToolLck, so the user may enter its marks; its
                            ' criteria are fetched as in the full-access branch.
                            drCriteriaList = dtToolMarkList1.Select("CourseSubjectTrialToolId=" & dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"))

                            i = 0
                            index = colIndex + 1
                            If drCriteriaList.Count > 0 Then
                                For criteriaCount = 0 To drCriteriaList.Count - 1 Step 1
                                    colIndex += 1
                                    .Columns.Add("Col" & colIndex, drCriteriaList(criteriaCount).Item("MaxMark").ToString)
                                    .Columns(colIndex).Width = 100
                                    intColIndexList.Add(colIndex)
                                    editColIndexList.Add(colIndex)
                                    ' dtcolCount records this criterion column as writable for
                                    ' this user; editColIndexList only marks it as an entry
                                    ' column.
                                    dtcolCount.Rows.Add(colIndex)
                                    .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                                    .Rows(1).Cells(colIndex).Value = drCriteriaList(criteriaCount).Item("CourseSubjectToolCriteriaId")
                                    .Rows(2).Cells(colIndex).Value = drCriteriaList(criteriaCount).Item("MaxMark")
                                    addRowToCriteria(dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"), drCriteriaList(criteriaCount).Item("CourseSubjectToolCriteriaId"), drCriteriaList(criteriaCount).Item("CriteriaName"), colIndex, drCriteriaList(criteriaCount).Item("MaxMark"))
                                    i += 1
                                Next
                                ' The Total column goes into neither editColIndexList nor
                                ' dtcolCount, so it is read-only for every user.
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                                .Columns(colIndex).Width = 100
                                intColIndexList.Add(colIndex)
                                .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = -1
                                .Rows(2).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("MaxMark")
                                addRowToCriteria(dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"), -1, "Total", colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                                i += 1
                            Else
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                                .Columns(colIndex).Width = 100
                                intColIndexList.Add(colIndex)
                                editColIndexList.Add(colIndex)
                                ' A criterion-less tool in the user's set is recorded in
                                ' dtcolCount so its single column stays writable.
                                dtcolCount.Rows.Add(colIndex)
                                .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = -1
                                .Rows(2).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("MaxMark")
                                i += 1
                            End If

                        Else
                            ' Tool outside the user's set: it gets the same columns and
                            ' editColIndexList entries, but nothing goes into dtcolCount. Its
                            ' entry cells are therefore tinted like entry cells but stay
                            ' read-only.
                            drCriteriaList = dtToolMarkList1.Select("CourseSubjectTrialToolId=" & dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"))

                            i = 0
                            index = colIndex + 1
                            If drCriteriaList.Count > 0 Then
                                For criteriaCount = 0 To drCriteriaList.Count - 1 Step 1
                                    colIndex += 1
                                    .Columns.Add("Col" & colIndex, drCriteriaList(criteriaCount).Item("MaxMark").ToString)
                                    .Columns(colIndex).Width = 100
                                    intColIndexList.Add(colIndex)
                                    editColIndexList.Add(colIndex)
                                    .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                                    .Rows(1).Cells(colIndex).Value = drCriteriaList(criteriaCount).Item("CourseSubjectToolCriteriaId")
                                    .Rows(2).Cells(colIndex).Value = drCriteriaList(criteriaCount).Item("MaxMark")
                                    addRowToCriteria(dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"), drCriteriaList(criteriaCount).Item("CourseSubjectToolCriteriaId"), drCriteriaList(criteriaCount).Item("CriteriaName"), colIndex, drCriteriaList(criteriaCount).Item("MaxMark"))
                                    i += 1
                                Next
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                                .Columns(colIndex).Width = 100
                                intColIndexList.Add(colIndex)
                                .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = -1
                                .Rows(2).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("MaxMark")
                                addRowToCriteria(dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"), -1, "Total", colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                                i += 1
                            Else
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, dtStudentList1.Rows(toolCount).Item("MaxMark").ToString)
                                .Columns(colIndex).Width = 100
                                intColIndexList.Add(colIndex)
                                editColIndexList.Add(colIndex)
                                .Rows(0).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = -1
                                .Rows(2).Cells(colIndex).Value = dtStudentList1.Rows(toolCount).Item("MaxMark")
                                i += 1
                            End If
                        End If
                        ' index and i were set in whichever branch ran, so addRowToTool receives
                        ' this tool's span either way.
                        addRowToTool(dtStudentList1.Rows(toolCount).Item("CourseSubjectTrialToolId"), dtStudentList1.Rows(toolCount).Item("ToolName"), index, i, dtStudentList1.Rows(toolCount).Item("MaxMark"))
                    Next
                    '
                    .Columns.Add("Col" & (colIndex + 1), txtMaxMark.Text)
                    ' The grand total, percentage, grade id and grade columns follow at colIndex +
                    ' 1 to colIndex + 4, exactly as in the full-access layout.
                    .Columns.Add("Col" & (colIndex + 2), "Percentage")
                    .Columns.Add("Col" & (colIndex + 3), "Trial GradeId")
                    .Columns.Add("Col" & (colIndex + 4), "Grade")
                    addRowToTool(-1, "Grand Total", colIndex + 1, 1, txtMaxMark.Text)
                    intColIndexList.Add(colIndex + 1)
                    intColIndexList.Add(colIndex + 2)
                    intColIndexList.Add(colIndex + 3)
                    intColIndexList.Add(colIndex + 4)
                    .Rows(0).Cells(colIndex + 1).Value = -1
                    .Rows(1).Cells(colIndex + 1).Value = -1
                    .Rows(2).Cells(colIndex + 1).Value = txtMaxMark.Text
                    .Columns(colIndex + 1).Width = 100
                    .Columns(colIndex + 2).Width = 100
                    ' Grade id stays hidden and all trailing columns read-only, as in the
                    ' full-access branch.
                    .Columns(colIndex + 3).Visible = False
                    .Columns(colIndex + 4).Width = 100
                    .Columns(colIndex + 1).ReadOnly = True
                    .Columns(colIndex + 2).ReadOnly = True
                    .Columns(colIndex + 3).ReadOnly = True
                    .Columns(colIndex + 4).ReadOnly = True
                    ' Metadata rows are hidden but keep their values, as above.
                    .Rows(0).Visible = False
                    .Rows(1).Visible = False
                    .Rows(2).Visible = False
                    '
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, colIndex + 2, colIndex + 3, colIndex + 4)
                    udgdColumnNotSortable(Me.dgvCriteriaMarkEntry, 0, 1, 3, 2)
                    ' Sorting is disabled on every column so the metadata rows and the studCount +
                    ' 3 addressing stay valid.
                    udgdColumnNotSortable(Me.dgvCriteriaMarkEntry, intColIndexList.ToArray)
                    ' Student rows and saved marks are filled as in the full-access branch,
                    ' including marks for tools the user cannot edit, so those marks remain
                    ' visible.
                    For studCount = 0 To dtStudentList.Rows.Count - 1 Step 1
                        .Rows.Add()
                        .Rows(studCount + 3).Cells(cxAdmissionNo).Value = dtStudentList.Rows(studCount).Item("AdmissionNo")
                        .Rows(studCount + 3).Cells(cxClassNo).Value = dtStudentList.Rows(studCount).Item("ClassNo")
                        .Rows(studCount + 3).Cells(cxName).Value = dtStudentList.Rows(studCount).Item("Name")
                        '
                        Dim drToolMarkList() As DataRow = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(studCount).Item("AdmissionNo"))
                        ' Students without saved marks get TrialEntryDetId -1 and empty trailing
                        ' cells.
                        If drToolMarkList.Count > 0 Then
                            .Rows(studCount + 3).Cells(cxTrialEntryDetId).Value = drToolMarkList(0).Item("TrialEntryDetId")
                            For T = 0 To drToolMarkList.Count - 1 Step 1
                                ' Whether criterion marks exist for the tool entry decides between
                                ' the criterion columns plus Total and the tool's single column.
                                Dim drCriteriaMark() As DataRow = dtCriteriaMarkList.Select("ToolEntryDetId=" & drToolMarkList(T).Item("ToolEntryDetId"))
                                If drCriteriaMark.Count > 0 Then
                                    For cri = 0 To drCriteriaMark.Count - 1 Step 1
                                        ' ColIndex from dtCriterias locates each criterion mark; a
                                        ' match must exist for drCriteriaList(0).
                                        drCriteriaList = dtCriterias.Select("CourseSubjectToolCriteriaId=" & drCriteriaMark(cri).Item("CourseSubjectToolCriteriaId"))
                                        toolColIndex = drCriteriaList(0).Item("ColIndex")
                                        .Rows(studCount + 3).Cells(toolColIndex).Value = drCriteriaMark(cri).Item("CriteriaMark")
                                    Next
                                    '
                                    drCriteriaList = dtCriterias.Select("CourseSubjectTrialToolId=" & drToolMarkList(T).Item("CourseSubjectTrialToolId") & " And CourseSubjectToolCriteriaId=" & -1)
                                    ' The tool mark goes into the tool's Total column, which is
                                    ' the dtCriterias row with criterion id -1.
                                    toolColIndex = drCriteriaList(0).Item("ColIndex")
                                    .Rows(studCount + 3).Cells(toolColIndex).Value = drToolMarkList(T).Item("ToolMark")
                                Else
                                    ' With no criterion marks, ToolMark goes to the column that
                                    ' dtTools holds for the tool.
                                    drCriteriaList = dtTools.Select("CourseSubjectTrialToolId=" & drToolMarkList(T).Item("CourseSubjectTrialToolId"))
                                    toolColIndex = drCriteriaList(0).Item("ColIndex")
                                    .Rows(studCount + 3).Cells(toolColIndex).Value = drToolMarkList(T).Item("ToolMark")
                                End If
                            Next
                            ' Trial totals from the first tool-mark row fill the trailing columns.
                            .Rows(studCount + 3).Cells(colIndex + 1).Value = drToolMarkList(0).Item("TrialMark")
                            .Rows(studCount + 3).Cells(colIndex + 2).Value = drToolMarkList(0).Item("TrialMarkInPer")
                            .Rows(studCount + 3).Cells(colIndex + 3).Value = drToolMarkList(0).Item("TrialGradeId")
                            .Rows(studCount + 3).Cells(colIndex + 4).Value = drToolMarkList(0).Item("TrialGrade")
                        Else
                            .Rows(studCount + 3).Cells(cxTrialEntryDetId).Value = -1
                            .Rows(studCount + 3).Cells(colIndex + 1).Value = Nothing
                            .Rows(studCount + 3).Cells(colIndex + 2).Value = Nothing
                            .Rows(studCount + 3).Cells(colIndex + 3).Value = Nothing
                            .Rows(studCount + 3).Cells(colIndex + 4).Value = Nothing
                        End If
                    Next
                    ' Same initial selection and focus as before: first student, first dynamic
                    ' column.
                    .ClearSelection()
                    .Rows(3).Cells(4).Selected = True
                    .Focus()
                    ' Row banding as above. Entry cells get the entry tint in either case, but
                    ' they are writable only when their column is listed in dtcolCount.
                    For a As Integer = 3 To .Rows.Count - 1 Step 1
                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(colIndex + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        If a Mod 2 = 0 Then
                            'even
                            For b As Integer = 0 To .Columns.Count - 1 Step 1
                                If b < 4 Or b > colIndex Then
                                    Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.White
                                Else
                                    Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If Not editColIndexList.Contains(b) Then
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.White
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = True
                                    Else
                                        ' x becomes 1 when column b appears anywhere in
                                        ' dtcolCount. The ColIndex column was created without a
                                        ' type, so it stores strings, which are compared to b
                                        ' through Visual Basic's late-bound conversion. The
                                        ' "colIndex" lookup resolves to that column because
                                        ' DataRow column names match case-insensitively. Example:
                                        ' if dtcolCount holds 4 and 5 and column 7 belongs to a
                                        ' tool outside the set, cell 7 gets the entry tint but
                                        ' stays read-only.
                                        Dim x As Integer = 0
                                        For k As Integer = 0 To dtcolCount.Rows.Count - 1 Step 1
                                            If dtcolCount.Rows(k).Item("colIndex") = b Then
                                                x = 1
                                            End If
                                        Next
                                        If x > 0 Then
                                            Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = False
                                        Else
                                            Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = True
                                        End If
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.FromArgb(251, 240, 230)
                                    End If
                                End If
                            Next
                        Else
                            'odd
                            For b As Integer = 0 To .Columns.Count - 1 Step 1
                                If b < 4 Or b > colIndex Then
                                    Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If Not editColIndexList.Contains(b) Then
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = True
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.FromArgb(234, 239, 238)
                                    Else
                                        ' Same dtcolCount check for odd rows; only the band colour
                                        ' of locked non-entry cells differs.
                                        Dim x As Integer = 0
                                        For k As Integer = 0 To dtcolCount.Rows.Count - 1 Step 1
                                            If dtcolCount.Rows(k).Item("colIndex") = b Then
                                                x = 1
                                            End If
                                        Next
                                        If x > 0 Then
                                            Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = False
                                        Else
                                            Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).ReadOnly = True
                                        End If
                                        Me.dgvCriteriaMarkEntry.Rows(a).Cells(b).Style.BackColor = Color.FromArgb(251, 240, 230)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End With
                ' As in the full-access branch, flagDelete, the selection colour and the staff
                ' details are updated only once a grid exists.
                flagDelete = 1
                SetSelectionColor(3)
                getStaffDetails(transObj)
            End If
        End If
    End Sub

End Class
