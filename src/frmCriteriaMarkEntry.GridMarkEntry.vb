' Builds the criteria mark-entry grid for the selected subject, division and option, then loads
' each student's saved tool, criteria and overall marks into it. For a user whose power id is not
' 1, it first collects the tools that are finalised and locked as of the server date. It removes
' them from that user's own tool rights, and the remaining list decides which mark columns stay
' editable and whether Delete is enabled. As each column is created, its index is passed to
' addRowToCriteria and addRowToTool, and the filling loop later finds positions by ColIndex in
' dtCriterias and dtTools. Every query runs on conSchool and joins the caller's transaction when
' one is given.
Imports System.Data.OleDb

Partial Public Class frmCriteriaMarkEntry
    Inherits Form


    ''' <summary>
    ''' dtToolMarkList must hold one row per tool entry, matched by AdmissionNo and carrying
    ''' ToolEntryDetId, the tool marks and the trial-level totals; dtCriteriaMarkList rows are
    ''' matched by ToolEntryDetId. transObj is handed to every command here and to getDataTable,
    ''' getToolDetails, getCriteriaDetails and getStaffDetails; Nothing runs them without a
    ''' transaction.
    ''' </summary>
    Private Sub fillGridMarkEntry(ByVal dtStudentList As DataTable, ByVal dtToolMarkList As DataTable, ByVal dtCriteriaMarkList As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtTool As New DataTable
        Dim dtCriteria As New DataTable
        ' Reused for two jobs: the criteria of one tool while the header columns are built, then
        ' the single-row lookups in dtCriterias and dtTools while marks are filled in.
        Dim drCriteria() As DataRow
        ' Collects the index of every generated column, including the grand-total and description
        ' columns, for the udgdColumnNotSortable call after the layout is done.
        Dim colIndexList As New List(Of Integer)
        Dim studentAdmnNo As Long
        Dim queryStr As String = String.Empty
        ' Comma-separated ToolIds of finalised, locked tools, e.g. "7,9"; it stays empty for power
        ' id 1 and whenever no locked final is found.
        Dim finalisedTool As String = ""
        ' Starts as an empty table, not Nothing, so the row count check after the lookup works
        ' even when none of the queries below run.
        Dim dtToolMaster As New DataTable

        'To get Tool which has been locked off with final setting
        'get final id
        If gLoginUserPowerId <> 1 Then
            ' -1 means "not found"; each id keeps that value when its query returns no row.
            Dim finalId As Integer = -1
            Dim optionId As Integer = -1

            ' Looks for a final record of this trial and division that has a lock date;
            ' ExecuteScalar reads only the first column of the first row.
            queryStr = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
            Dim cmd As OleDbCommand
            ' A command on a connection with a pending OleDb transaction must be given that
            ' transaction or it fails, hence the same two-way construction before every query in
            ' this method.
            If transObj Is Nothing Then
                cmd = New OleDbCommand(queryStr, conSchool)
            Else
                cmd = New OleDbCommand(queryStr, conSchool, transObj)
            End If
            ' ExecuteScalar returns Nothing when no row matches, leaving finalId at -1; the query
            ' is executed a second time to read the value.
            If cmd.ExecuteScalar IsNot Nothing Then
                finalId = CInt(cmd.ExecuteScalar)
            End If

            If Not finalId = -1 Then
                ' Existence test only: the scalar is Nothing when the final has no sub-subject
                ' rows. Finalised tools are gathered only in that case; when sub-subject rows
                ' exist, dtToolMaster stays empty and nothing is excluded.
                queryStr = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalId & "))"
                If transObj Is Nothing Then
                    cmd = New OleDbCommand(queryStr, conSchool)
                Else
                    cmd = New OleDbCommand(queryStr, conSchool, transObj)
                End If
                If cmd.ExecuteScalar Is Nothing Then
                    ' With the option combo active, finalised tools are stored per option, so the
                    ' option's FinalOptionId has to be found before the tools can be read.
                    If cboOption.Enabled = True Then
                        ' Matches the option row on division, trial, final and the selected option
                        ' subject; no match leaves optionId at -1 and dtToolMaster empty.
                        queryStr = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                        If transObj Is Nothing Then
                            cmd = New OleDbCommand(queryStr, conSchool)
                        Else
                            cmd = New OleDbCommand(queryStr, conSchool, transObj)
                        End If
                        If cmd.ExecuteScalar IsNot Nothing Then
                            optionId = CInt(cmd.ExecuteScalar)
                            ' optionId here comes from the table, so this test only screens out a
                            ' stored value of -1.
                            If optionId <> -1 Then
                                ' A tool counts as finalised when flagged 'Y' and its lock date is
                                ' on or before the server's date. The date is written month-first
                                ' inside # delimiters, the Jet/Access date literal form, and the
                                ' invariant culture keeps that order whatever the machine's
                                ' regional settings.
                                queryStr = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & optionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                If transObj Is Nothing Then
                                    dtToolMaster = getDataTable(queryStr, conSchool, Nothing)
                                Else
                                    dtToolMaster = getDataTable(queryStr, conSchool, transObj)
                                End If
                            End If
                        End If
                    Else
                        ' Same finalised-tool query without the option filter, used when the
                        ' option combo is disabled.
                        queryStr = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <=" & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        If transObj Is Nothing Then
                            dtToolMaster = getDataTable(queryStr, conSchool, Nothing)
                        Else
                            dtToolMaster = getDataTable(queryStr, conSchool, transObj)
                        End If
                    End If
                End If
            End If
        End If

        ' Joins the finalised ToolIds into finalisedTool, skipping nulls so no empty entries
        ' appear; ToolIds 7, null and 9 give "7,9".
        If dtToolMaster.Rows.Count > 0 Then
            For d = 0 To dtToolMaster.Rows.Count - 1
                If Not IsDBNull(dtToolMaster.Rows(d)("ToolId")) Then
                    finalisedTool &= If(finalisedTool = "", String.Empty, ",") & dtToolMaster.Rows(d)("ToolId").ToString 'Already finalised
                End If
            Next
        End If

        ' Resets form-level state left by a previous build. Clearing dtUserLck and emptying Tool
        ' means a power id 1 user, who runs no rights query, ends this step with an empty tool
        ' list.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""
        ' dtcolCount is rebuilt with a single ColIndex column and no rows; only the partial build
        ' further down adds rows to it, one per mark column the user may edit.
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()

        ' Rights come from USAUserPower rows for this user, subject and division; with the option
        ' combo active they must also match the selected option as SubjectId.
        If cboOption.Enabled = True Then
            If gLoginUserPowerId <> 1 Then  'allowed when not admin
                ' A separate query is needed for an empty finalisedTool because "Not in ()" is not
                ' valid SQL; otherwise the list is spliced in, e.g. "Not in (7,9)", to drop
                ' finalised tools from the user's rights.
                If finalisedTool = "" Then
                    queryStr = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                    queryStr = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & finalisedTool & ") )"
                End If
                ' dtUserLck is replaced by a new table here rather than refilled, so the Clear
                ' above matters only when this query does not run.
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(queryStr, conSchool, Nothing)
                Else
                    dtUserLck = getDataTable(queryStr, conSchool, transObj)
                End If
            End If

        Else
            ' Without an active option, rights are matched on user, subject and division only, so
            ' rows for every option subject are included.
            If gLoginUserPowerId <> 1 Then  'allowed when not admin
                If finalisedTool = "" Then
                    queryStr = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                    queryStr = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & finalisedTool & ") )"
                End If
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(queryStr, conSchool, Nothing)
                Else
                    dtUserLck = getDataTable(queryStr, conSchool, transObj)
                End If
            End If

        End If

        ' Builds Tool the same way as finalisedTool: the user's remaining ToolIds,
        ' comma-separated, with null ToolIds skipped.
        If dtUserLck.Rows.Count > 0 Then
            For d = 0 To dtUserLck.Rows.Count - 1
                If Not IsDBNull(dtUserLck.Rows(d)("ToolId")) Then
                    Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(d)("ToolId").ToString
                End If
            Next
        End If

        statusTool = Tool
        'To get the list of Tools which is locked off
        If Tool = "" Then
            ' With Tool empty, dtToolLck is fetched with the same arguments as the full list in
            ' dtTool below. That covers power id 1, and also any user whose rights query returned
            ' no ToolId.
            dtToolLck = getToolDetails(transObj, "")
        Else
            dtToolLck = getToolDetails(transObj, Tool)
        End If

        ' flagDelete is 0 while the grid is rebuilt and set to 1 only at the end of either build;
        ' with no tools, neither build runs and it stays 0.
        flagDelete = 0

        'Get the Toollist and Criterialist of View (Temp). 
        dtTool = getToolDetails(transObj, "")
        ' dtTool is the full tool list and dtCriteria holds the criteria of all tools; each tool's
        ' criteria are picked out by CourseSubjectTrialToolId.
        dtCriteria = getCriteriaDetails(transObj)
        ' For a user other than power id 1, Delete is possible only when dtToolLck has as many
        ' rows as dtTool and isActionAvailable allows the delete action; otherwise it is disabled.
        ' For power id 1 the button is left as it is.
        If gLoginUserPowerId <> 1 Then
            If dtToolLck.Rows.Count = dtTool.Rows.Count Then
                btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Else
                btnDelete.Enabled = False
            End If
        End If

        ' Empties the description map and the form-level column lists so no index from an earlier
        ' layout survives into this one.
        htdesList.Clear()
        colIndexList.Clear()
        editColIndexList.Clear()
        grandColIndexList.Clear()

        'If all Tool are not locked, then do not draw
        'to avoid exposure when last minute entry of marks
        If dtToolLck.Rows.Count = dtTool.Rows.Count Then  'If all Tool are locked

            ' Full build, used when dtToolLck and dtTool have the same row count. Every criterion
            ' mark column, every mark column of a tool without criteria and the description button
            ' become editable. Both builds need at least one tool; with none, the grid keeps its
            ' previous rows and columns.
            If dtTool.Rows.Count > 0 Then
                With Me.dgvCriteriaMarkEntry
                    ' Rows are cleared before columns. The four fixed columns are then 0
                    ' TrialEntryDetId, 1 AdmissionNo, 2 Class No. and 3 Name, so generated columns
                    ' start at index 4.
                    .Rows.Clear()
                    .Columns.Clear()

                    'Fixed columns
                    uDgdfillHeader(Me.dgvCriteriaMarkEntry, New String() {"TrialEntryDetId", "AdmissionNo", "Class No.", "Name"})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleLeft, New Integer() {1, 3})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, New Integer() {2})

                    ' The four fixed columns are read-only for the whole column, so the per-cell
                    ' pass further down only has to touch them for background colour.
                    .Columns.Item(0).ReadOnly = True
                    .Columns.Item(2).ReadOnly = True
                    .Columns.Item(1).ReadOnly = True
                    .Columns.Item(3).ReadOnly = True

                    ' Columns 0 and 1 stay hidden but keep values: the filling loop writes the
                    ' entry id and admission number there, and the description tint reads the
                    ' admission number back.
                    .Columns.Item(0).Visible = False
                    .Columns.Item(1).Visible = False
                    .Columns.Item(2).Width = 70
                    .Columns.Item(3).Width = 250
                    ' In a DataGridView, freezing a column also freezes every column to its left,
                    ' so columns 0 to 3 stay in place while the mark columns scroll horizontally.
                    .Columns.Item(2).Frozen = True
                    .Columns.Item(3).Frozen = True
                    .ShowCellToolTips = False

                    'To set the word wrapping in the column header
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    ' Header height is fixed at 75 with resizing disabled, leaving room for long
                    ' tool and criteria headings; cell text is aligned to the bottom centre.
                    .ColumnHeadersHeight = 75
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    'end

                    colIndex = 3

                    'add 3 rows for subject master
                    '2nd row for criteria master
                    '3rd row for option mark
                    .Rows.Add(3)

                    ' Runs after the three hidden header rows are added and before the first
                    ' addRowToCriteria or addRowToTool call of this build.
                    initPaintTable()

                    'Header. Combination of Tool and Criteria
                    Dim criteriaColCount As Integer
                    ' firstCriteriaColIndex and criteriaColCount give the first column and the
                    ' width of the current tool's block, which addRowToTool receives after the
                    ' block is complete.
                    Dim firstCriteriaColIndex As Integer

                    ' Layout per tool: each criterion takes three columns (Mark, hidden CGradeId,
                    ' Grade), then the tool's Average takes three more. A tool without criteria
                    ' has only its own three. Example: tool A with 2 criteria from column 4 uses
                    ' 4-6, 7-9 and Average 10-12, width 9; tool B without criteria uses 13-15,
                    ' width 3; colIndex ends at 15.
                    For f = 0 To dtTool.Rows.Count - 1
                        ' The filter is built as "CourseSubjectTrialToolId=" followed by the tool
                        ' id, so it compares numerically.
                        drCriteria = dtCriteria.Select("CourseSubjectTrialToolId=" & dtTool.Rows(f)("CourseSubjectTrialToolId"))
                        criteriaColCount = 0
                        firstCriteriaColIndex = colIndex + 1

                        If drCriteria.Count > 0 Then

                            'Loop to create number of Criteria for that Tool
                            For i = 0 To drCriteria.Count - 1
                                ' colIndex is advanced before each Add, so it always names the
                                ' column just added. That matches grid positions only because
                                ' columns are appended in order after Columns.Clear.
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Mark")
                                .Columns.Item(colIndex).Width = 100
                                ' Criterion mark columns go into editColIndexList, which the
                                ' per-cell pass uses to decide which cells can be made editable.
                                editColIndexList.Add(colIndex)  'to be used during scrolling with no effect on readonly columns
                                colIndexList.Add(colIndex)      'to be used during freezing of columns

                                'add in the criteria row
                                addRowToCriteria(dtTool.Rows(f)("CourseSubjectTrialToolId"), drCriteria(i)("CourseSubjectToolCriteriaId"), drCriteria(i)("CriteriaName"), colIndex, txtMaxMark.Text)

                                'Set Header for Criteria for first row
                                .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                                'Set Criteria Row
                                .Rows.Item(1).Cells(colIndex).Value = drCriteria(i)("CourseSubjectToolCriteriaId")

                                'Set maxmark for row 2( mark , criteria row)
                                .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                                ' The grade id and grade text sit at mark column +1 and +2; the
                                ' filling loop writes CriteriaGradeId and CriteriaGrade at exactly
                                ' those offsets, so this order must be kept.
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "CGradeId")
                                .Columns.Item(colIndex).Visible = False
                                colIndexList.Add(colIndex)
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Grade")
                                .Columns.Item(colIndex).Width = 100
                                colIndexList.Add(colIndex)
                                ' Each criterion adds 3 to the tool's block width; two criteria
                                ' give 6 before the Average adds its own 3.
                                criteriaColCount += 3

                            Next 'end loop to create number of Criteria for that Tool

                            ' The tool's Average column is registered with criteria id -1 and the
                            ' name "Average". The filling loop finds it by
                            ' CourseSubjectToolCriteriaId=-1 and writes the tool mark there. It is
                            ' not added to editColIndexList, so its cells become read-only.
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, "Mark")
                            .Columns.Item(colIndex).Width = 100
                            'add in the criteria row
                            addRowToCriteria(dtTool.Rows(f)("CourseSubjectTrialToolId"), -1, "Average", colIndex, txtMaxMark.Text)
                            colIndexList.Add(colIndex)
                            ' grandColIndexList collects one tool-level mark column per tool: the
                            ' Average column here, or the single Mark column of a tool without
                            ' criteria.
                            grandColIndexList.Add(colIndex)

                            'Set Header for Criteria for first row
                            .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                            'Set Criteria Row
                            .Rows.Item(1).Cells(colIndex).Value = -1L
                            'Set maxmark for row 2( mark , criteria row)
                            .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                            ' The Average's hidden grade id and visible grade follow at +1 and +2,
                            ' the same offsets the filling loop uses for ToolGradeId and
                            ' ToolGrade.
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, "TGradeId")
                            .Columns.Item(colIndex).Visible = False
                            colIndexList.Add(colIndex)
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, "Grade")
                            .Columns.Item(colIndex).Width = 100
                            colIndexList.Add(colIndex)

                            criteriaColCount += 3
                        Else 'No criteria for this tool

                            ' A tool without criteria gets one Mark column that is both editable
                            ' and the tool's total. It is not passed to addRowToCriteria, so the
                            ' filling loop finds it through dtTools instead of dtCriterias.
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, "Mark")
                            .Columns.Item(colIndex).Width = 100
                            colIndexList.Add(colIndex)

                            ' Unlike an Average column, this tool-level column is in
                            ' editColIndexList, so the mark is typed straight into it.
                            editColIndexList.Add(colIndex)  'to be used during scrolling with no effect on readonly columns
                            grandColIndexList.Add(colIndex)

                            'Set Header for Criteria for first row
                            .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                            'Set Criteria Row
                            .Rows.Item(1).Cells(colIndex).Value = -1L
                            'Set maxmark for row 2( mark , criteria row)
                            .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                            colIndex += 1
                            .Columns.Add("Col" & colIndex, "TGradeId")
                            .Columns.Item(colIndex).Visible = False
                            colIndexList.Add(colIndex)
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, "Grade")
                            .Columns.Item(colIndex).Width = 100
                            colIndexList.Add(colIndex)
                            criteriaColCount += 3

                        End If
                        ' For a tool without criteria, the filling loop reads the tool's Mark
                        ' column as ColIndex from dtTools, so that value has to match the
                        ' firstCriteriaColIndex passed here.
                        addRowToTool(dtTool.Rows(f)("CourseSubjectTrialToolId"), dtTool.Rows(f)("ToolName"), firstCriteriaColIndex, criteriaColCount, txtMaxMark.Text)
                    Next 'end for Tool loop

                    'Additional column for Grand Total
                    .Columns.Add("Col" & colIndex + 1, "Overall Average")
                    ' The grand-total columns follow the last tool column: colIndex+1 Overall
                    ' Average, +2 Percentage (hidden), +3 Grand GradeId (hidden) and +4 Grade, all
                    ' read-only. With colIndex 15 they are columns 16-19.
                    .Columns.Add("Col" & colIndex + 2, "Percentage")
                    .Columns.Add("Col" & colIndex + 3, "Grand GradeId")
                    .Columns.Add("Col" & colIndex + 4, "Grade")

                    ' Only the Overall Average column gets header-row values; the other three
                    ' grand columns leave rows 0 to 2 empty.
                    .Rows.Item(0).Cells(colIndex + 1).Value = -1L  'right to avoid display in reportview
                    .Rows.Item(1).Cells(colIndex + 1).Value = -1L  'right to avoid display in reportview
                    .Rows.Item(2).Cells(colIndex + 1).Value = txtMaxMark.Text

                    .Columns.Item(colIndex + 1).Width = 100
                    ' Percentage and Grand GradeId are hidden but still receive values per student
                    ' from the filling loop below.
                    .Columns.Item(colIndex + 2).Visible = False
                    .Columns.Item(colIndex + 3).Visible = False
                    .Columns.Item(colIndex + 4).Width = 100

                    .Columns.Item((colIndex + 1)).ReadOnly = True
                    .Columns.Item((colIndex + 2)).ReadOnly = True
                    .Columns.Item((colIndex + 3)).ReadOnly = True
                    .Columns.Item((colIndex + 4)).ReadOnly = True

                    ' Rows 0 to 2 hold the tool id, criteria id and max mark for each column
                    ' rather than student data, so they are hidden; student rows start at index 3.
                    .Rows.Item(0).Visible = False
                    .Rows.Item(1).Visible = False
                    .Rows.Item(2).Visible = False

                    ' The grand columns are added to colIndexList so that every column, fixed ones
                    ' aside, reaches udgdColumnNotSortable.
                    colIndexList.Add(colIndex + 1)
                    colIndexList.Add(colIndex + 2)
                    colIndexList.Add(colIndex + 3)
                    colIndexList.Add(colIndex + 4)

                    ' The description button column is added last, at colIndex+5 (20 in the
                    ' example). UseColumnTextForButtonValue makes every cell show "..." whatever
                    ' value it holds.
                    Dim ButtonComlumn As New DataGridViewButtonColumn
                    ButtonComlumn.HeaderText = "Description"
                    ButtonComlumn.Text = "..."
                    ButtonComlumn.UseColumnTextForButtonValue = True
                    ButtonComlumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    ButtonComlumn.FlatStyle = FlatStyle.Standard

                    With ButtonComlumn
                        .CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        ' DisplayIndex equals the column's own index because it is appended after
                        ' all others, so it also appears last on screen.
                        .DisplayIndex = (colIndex + 5)
                    End With

                    .Columns.Add(ButtonComlumn)
                    ' Listing the button column as editable lets the per-cell pass leave its cells
                    ' not read-only in this build and gives it the editable tint.
                    editColIndexList.Add(colIndex + 5)
                    colIndexList.Add(colIndex + 5)

                    ' Centres the grand columns and the button column; the generated mark and
                    ' grade cells are centred cell by cell in the shading pass instead.
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, New Integer() {colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4, colIndex + 5})
                    ' Together with the next call, every column index from 0 to colIndex+5 reaches
                    ' udgdColumnNotSortable.
                    udgdColumnNotSortable(dgvCriteriaMarkEntry, New Integer() {0, 1, 3, 2})
                    udgdColumnNotSortable(dgvCriteriaMarkEntry, colIndexList.ToArray)
                    'Fill cell value
                    For t = 0 To dtStudentList.Rows.Count - 1
                        ' Student t goes into grid row t+3 because rows 0 to 2 are the hidden
                        ' header rows; Rows.Add appends, so the index always lines up.
                        .Rows.Add()
                        'get 1st column values
                        .Rows.Item(t + 3).Cells(cxAdmissionNo).Value = dtStudentList.Rows(t)("AdmissionNo")
                        .Rows.Item(t + 3).Cells(cxClassNo).Value = dtStudentList.Rows(t)("ClassNo")
                        .Rows.Item(t + 3).Cells(cxName).Value = dtStudentList.Rows(t)("Name")

                        Dim drToolRowMark() As DataRow
                        Dim drCriteriaRowMark() As DataRow
                        Dim colIndexCriteria As Integer

                        ' All tool entries saved for this student, one row per tool; the filter
                        ' compares AdmissionNo numerically, and no match sends the student to the
                        ' empty-entry branch.
                        drToolRowMark = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(t)("AdmissionNo"))
                        If drToolRowMark.Count > 0 Then
                            'Set Header for Criteria for first row
                            .Rows.Item(t + 3).Cells(cxTrialEntryDetId).Value = drToolRowMark(0)("TrialEntryDetId")
                            ' For each tool entry, criteria marks go to each criterion's own
                            ' column and the tool mark goes to that tool's Average column. When an
                            ' entry has no criteria mark rows, the tool mark goes to the column
                            ' dtTools holds for the tool.
                            For j = 0 To drToolRowMark.Count - 1  'after this loop, we have criteria and tool entered marks for a tool
                                drCriteriaRowMark = dtCriteriaMarkList.Select("ToolEntryDetId=" & drToolRowMark(j)("ToolEntryDetId"))
                                If drCriteriaRowMark.Count > 0 Then
                                    For k = 0 To drCriteriaRowMark.Count - 1
                                        ' drCriteria(0) requires a row for this criterion in
                                        ' dtCriterias. A saved criteria mark whose criterion has
                                        ' no column in the current layout leaves the result empty,
                                        ' and the index throws.
                                        drCriteria = dtCriterias.Select("CourseSubjectToolCriteriaId=" & drCriteriaRowMark(k)("CourseSubjectToolCriteriaId"))
                                        colIndexCriteria = drCriteria(0)("ColIndex")
                                        ' Mark, grade id and grade are written at column, column+1
                                        ' and column+2, the order set while the header was built.
                                        .Rows.Item(t + 3).Cells(colIndexCriteria).Value = drCriteriaRowMark(k)("CriteriaMark")
                                        .Rows.Item(t + 3).Cells(colIndexCriteria + 1).Value = drCriteriaRowMark(k)("CriteriaGradeId")
                                        .Rows.Item(t + 3).Cells(colIndexCriteria + 2).Value = drCriteriaRowMark(k)("CriteriaGrade")
                                    Next
                                    'for average
                                    drCriteria = dtCriterias.Select("CourseSubjectTrialToolId=" & drToolRowMark(j)("CourseSubjectTrialToolId") & "And CourseSubjectToolCriteriaId=" & -1)
                                    ' The row with criteria id -1 for this tool is its Average
                                    ' column, registered above with addRowToCriteria.
                                    colIndexCriteria = drCriteria(0)("ColIndex")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria).Value = drToolRowMark(j)("ToolMark")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria + 1).Value = drToolRowMark(j)("ToolGradeId")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria + 2).Value = drToolRowMark(j)("ToolGrade")
                                Else    'add for tools which has no criteria
                                    ' This branch runs whenever the tool entry has no criteria
                                    ' mark rows, whether or not the tool has criteria in the
                                    ' layout; the column comes from dtTools' ColIndex for the
                                    ' tool.
                                    drCriteria = dtTools.Select("CourseSubjectTrialToolId=" & drToolRowMark(j)("CourseSubjectTrialToolId"))
                                    colIndexCriteria = drCriteria(0)("ColIndex")

                                    .Rows.Item(t + 3).Cells(colIndexCriteria).Value = drToolRowMark(j)("ToolMark")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria + 1).Value = drToolRowMark(j)("ToolGradeId")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria + 2).Value = drToolRowMark(j)("ToolGrade")
                                End If
                            Next
                            ' Trial-level totals are read from the first tool row only, so the
                            ' code treats TrialMark, TrialGradeId, TrialGrade and Description as
                            ' the same on every tool row of a student.
                            .Rows.Item(t + 3).Cells(colIndex + 1).Value = drToolRowMark(0)("TrialMark")
                            ' Percentage is always left blank here, even for students with saved
                            ' marks.
                            .Rows.Item(t + 3).Cells(colIndex + 2).Value = Nothing 'percetntage
                            .Rows.Item(t + 3).Cells(colIndex + 3).Value = drToolRowMark(0)("TrialGradeId")
                            .Rows.Item(t + 3).Cells(colIndex + 4).Value = drToolRowMark(0)("TrialGrade")
                            studentAdmnNo = dtStudentList.Rows(t)("AdmissionNo")
                            ' Only a non-empty description is stored, keyed by admission number.
                            ' The shading pass checks this key to tint the student's description
                            ' button.
                            If drToolRowMark(0)("Description").ToString <> "" Then
                                htdesList.Add(studentAdmnNo, drToolRowMark(0)("Description"))
                            End If

                        Else 'No entry for a student
                            'Apr16
                            .Rows.Item(t + 3).Cells(cxTrialEntryDetId).Value = -1L
                            'end

                            .Rows.Item(t + 3).Cells(colIndex + 1).Value = Nothing
                            ' A student with no saved entry gets -1 as TrialEntryDetId and blank
                            ' grand-total cells; the tool and criteria cells are simply never
                            ' written.
                            .Rows.Item(t + 3).Cells(colIndex + 2).Value = Nothing
                            .Rows.Item(t + 3).Cells(colIndex + 3).Value = Nothing
                            .Rows.Item(t + 3).Cells(colIndex + 4).Value = Nothing
                        End If

                    Next

                    ' Selecting row 3, column 4 puts the cursor on the first student's first
                    ' generated column. This needs at least one student, since with an empty list
                    ' row 3 does not exist.
                    .ClearSelection()
                    .Rows(3).Cells(4).Selected = True
                    .Focus()

                    ' Shading and per-cell editability pass over the student rows. Even row
                    ' indexes get a white background and odd ones a second fixed colour, so the
                    ' first student (row 3) takes the non-white one.
                    For r = 3 To .Rows.Count - 1
                        If r Mod 2 = 0 Then
                            For c = 0 To .Columns.Count - 1
                                ' Example with colIndex 15: columns 0-3 and 16-19 only get the row
                                ' background, since they are already read-only by column. Columns
                                ' 4-15 and the button at 20 are centred and have editability set
                                ' per cell.
                                If (c < 4 Or c > colIndex) And c <> colIndex + 5 Then  '2 for grand total & next for description 
                                    .Rows(r).Cells(c).Style.BackColor = Color.White
                                Else
                                    .Rows(r).Cells(c).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                                    ' Cells outside editColIndexList, i.e. grade, hidden grade id
                                    ' and Average columns, become read-only and take the row
                                    ' background.
                                    If Not editColIndexList.Contains(c) Then
                                        .Rows(r).Cells(c).Style.BackColor = Color.White
                                        .Rows(r).Cells(c).ReadOnly = True
                                    Else
                                        .Rows(r).Cells(c).ReadOnly = False
                                        .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(251, 240, 230)

                                        'color to indicate description
                                        If c = colIndex + 5 Then

                                            ' The admission number is read back from the hidden
                                            ' column into a Long, the same key type used when the
                                            ' description was stored.
                                            studentAdmnNo = .Rows(r).Cells(cxAdmissionNo).Value
                                            If htdesList.Contains(studentAdmnNo) Then
                                                .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(185, 173, 220)

                                            End If
                                        End If

                                    End If
                                End If

                            Next
                        Else
                            For c = 0 To .Columns.Count - 1
                                If (c < 4 Or c > colIndex) And c <> colIndex + 5 Then  '2 for grand total & next for description 
                                    ' Odd rows repeat the same rules as even rows, using the
                                    ' second background colour in place of white.
                                    .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    .Rows(r).Cells(c).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                                    ' Read-only is set before the background here, the reverse of
                                    ' the even-row order; the result for each cell is the same.
                                    If Not editColIndexList.Contains(c) Then
                                        .Rows(r).Cells(c).ReadOnly = True
                                        .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(234, 239, 238)
                                    Else
                                        .Rows(r).Cells(c).ReadOnly = False
                                        .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(251, 240, 230)

                                        'color to indicate description
                                        If c = colIndex + 5 Then

                                            studentAdmnNo = .Rows(r).Cells(cxAdmissionNo).Value
                                            If htdesList.Contains(studentAdmnNo) Then
                                                .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(185, 173, 220)

                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' Marks the end of a completed build; together with the 0 set before building,
                    ' this shows whether the grid holds a finished layout.
                    flagDelete = 1

                    'select the column
                    SetSelectionColor(3)

                    ' Runs after the grid is complete, inside the same transaction when one was
                    ' passed.
                    getStaffDetails(transObj)

                End With 'end With dgvTool

            End If
        Else   'If all Tool are not locked, then do not draw 
            ' Partial build, used when dtToolLck has fewer or more rows than dtTool. The layout is
            ' the same as the full build, but only mark columns of tools found in dtToolLck are
            ' recorded in dtcolCount, and only those cells end up editable.
            If dtTool.Rows.Count > 0 Then
                With Me.dgvCriteriaMarkEntry
                    .Rows.Clear()
                    .Columns.Clear()

                    'Fixed columns
                    uDgdfillHeader(Me.dgvCriteriaMarkEntry, New String() {"TrialEntryDetId", "AdmissionNo", "Class No.", "Name"})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleLeft, New Integer() {1, 3})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, New Integer() {2})

                    .Columns.Item(0).ReadOnly = True
                    ' Fixed columns 0 to 3 are set up exactly as in the full build, so all column
                    ' offsets used below are unchanged.
                    .Columns.Item(2).ReadOnly = True
                    .Columns.Item(1).ReadOnly = True
                    .Columns.Item(3).ReadOnly = True

                    .Columns.Item(0).Visible = False
                    .Columns.Item(1).Visible = False
                    .Columns.Item(2).Width = 70
                    .Columns.Item(3).Width = 250
                    .Columns.Item(2).Frozen = True
                    .Columns.Item(3).Frozen = True
                    .ShowCellToolTips = False

                    'To set the word wrapping in the column header
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    .ColumnHeadersHeight = 75
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    'end

                    colIndex = 3

                    'add 3 rows for subject master
                    '2nd row for criteria master
                    '3rd row for option mark
                    .Rows.Add(3)

                    ' Called at the same point as in the full build, after the hidden rows exist
                    ' and before any column is registered.
                    initPaintTable()

                    'Header. Combination of Tool and Criteria
                    Dim criteriaColCount As Integer
                    Dim firstCriteriaColIndex As Integer

                    For f = 0 To dtTool.Rows.Count - 1
                        'One tool part and one criteria part
                        If dtToolLck.Select("CourseSubjectTrialToolId=" & dtTool.Rows(f)("CourseSubjectTrialToolId")).Count > 0 Then
                            ' Tool is in dtToolLck, meaning it is still in the user's remaining
                            ' rights. Its mark columns are built as usual and also recorded in
                            ' dtcolCount.
                            drCriteria = dtCriteria.Select("CourseSubjectTrialToolId=" & dtTool.Rows(f)("CourseSubjectTrialToolId"))
                            criteriaColCount = 0
                            firstCriteriaColIndex = colIndex + 1

                            If drCriteria.Count > 0 Then

                                'Loop to create number of Criteria for that Tool
                                For i = 0 To drCriteria.Count - 1
                                    colIndex += 1
                                    .Columns.Add("Col" & colIndex, "Mark")
                                    .Columns.Item(colIndex).Width = 100
                                    editColIndexList.Add(colIndex)  'to be used during scrolling with no effect on readonly columns
                                    colIndexList.Add(colIndex)      'to be used during freezing of columns
                                    ' Each criterion mark column of an open tool is recorded in
                                    ' dtcolCount; the Average column is not, and stays read-only
                                    ' like in the full build.
                                    dtcolCount.Rows.Add(colIndex)
                                    'add in the criteria row
                                    addRowToCriteria(dtTool.Rows(f)("CourseSubjectTrialToolId"), drCriteria(i)("CourseSubjectToolCriteriaId"), drCriteria(i)("CriteriaName"), colIndex, txtMaxMark.Text)

                                    'Set Header for Criteria for first row
                                    .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                                    'Set Criteria Row
                                    .Rows.Item(1).Cells(colIndex).Value = drCriteria(i)("CourseSubjectToolCriteriaId")

                                    'Set maxmark for row 2( mark , criteria row)
                                    .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                                    colIndex += 1
                                    .Columns.Add("Col" & colIndex, "CGradeId")
                                    .Columns.Item(colIndex).Visible = False
                                    colIndexList.Add(colIndex)
                                    colIndex += 1
                                    .Columns.Add("Col" & colIndex, "Grade")
                                    .Columns.Item(colIndex).Width = 100
                                    colIndexList.Add(colIndex)
                                    criteriaColCount += 3

                                Next 'end loop to create number of Criteria for that Tool

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Mark")
                                .Columns.Item(colIndex).Width = 100
                                'add in the criteria row
                                addRowToCriteria(dtTool.Rows(f)("CourseSubjectTrialToolId"), -1, "Average", colIndex, txtMaxMark.Text)
                                colIndexList.Add(colIndex)
                                grandColIndexList.Add(colIndex)

                                'Set Header for Criteria for first row
                                .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                                'Set Criteria Row
                                .Rows.Item(1).Cells(colIndex).Value = -1L
                                'Set maxmark for row 2( mark , criteria row)
                                .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "TGradeId")
                                .Columns.Item(colIndex).Visible = False
                                colIndexList.Add(colIndex)
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Grade")
                                .Columns.Item(colIndex).Width = 100
                                colIndexList.Add(colIndex)

                                criteriaColCount += 3
                            Else 'No criteria for this tool

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Mark")
                                .Columns.Item(colIndex).Width = 100
                                colIndexList.Add(colIndex)

                                editColIndexList.Add(colIndex)  'to be used during scrolling with no effect on readonly columns
                                grandColIndexList.Add(colIndex)
                                ' The single Mark column of an open tool without criteria is
                                ' recorded in dtcolCount so its cells become editable.
                                dtcolCount.Rows.Add(colIndex)
                                'Set Header for Criteria for first row
                                .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                                'Set Criteria Row
                                .Rows.Item(1).Cells(colIndex).Value = -1L
                                'Set maxmark for row 2( mark , criteria row)
                                .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "TGradeId")
                                .Columns.Item(colIndex).Visible = False
                                colIndexList.Add(colIndex)
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Grade")
                                .Columns.Item(colIndex).Width = 100
                                colIndexList.Add(colIndex)
                                criteriaColCount += 3

                            End If
                        Else  'Tool part and criteria part not shown
                            ' Tool absent from dtToolLck: the same columns are added and listed in
                            ' editColIndexList, so marks still load and get the editable tint, but
                            ' nothing goes into dtcolCount, so these cells become read-only.
                            drCriteria = dtCriteria.Select("CourseSubjectTrialToolId=" & dtTool.Rows(f)("CourseSubjectTrialToolId"))
                            criteriaColCount = 0
                            firstCriteriaColIndex = colIndex + 1

                            If drCriteria.Count > 0 Then

                                'Loop to create number of Criteria for that Tool
                                For i = 0 To drCriteria.Count - 1
                                    colIndex += 1
                                    .Columns.Add("Col" & colIndex, "Mark")
                                    .Columns.Item(colIndex).Width = 100
                                    editColIndexList.Add(colIndex)  'to be used during scrolling with no effect on readonly columns
                                    colIndexList.Add(colIndex)      'to be used during freezing of columns
                                    'add in the criteria row
                                    addRowToCriteria(dtTool.Rows(f)("CourseSubjectTrialToolId"), drCriteria(i)("CourseSubjectToolCriteriaId"), drCriteria(i)("CriteriaName"), colIndex, txtMaxMark.Text)

                                    'Set Header for Criteria for first row
                                    .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                                    'Set Criteria Row
                                    .Rows.Item(1).Cells(colIndex).Value = drCriteria(i)("CourseSubjectToolCriteriaId")

                                    'Set maxmark for row 2( mark , criteria row)
                                    .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                                    colIndex += 1
                                    .Columns.Add("Col" & colIndex, "CGradeId")
                                    .Columns.Item(colIndex).Visible = False
                                    colIndexList.Add(colIndex)
                                    colIndex += 1
                                    .Columns.Add("Col" & colIndex, "Grade")
                                    .Columns.Item(colIndex).Width = 100
                                    colIndexList.Add(colIndex)
                                    criteriaColCount += 3

                                Next 'end loop to create number of Criteria for that Tool

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Mark")
                                .Columns.Item(colIndex).Width = 100
                                'add in the criteria row
                                addRowToCriteria(dtTool.Rows(f)("CourseSubjectTrialToolId"), -1, "Average", colIndex, txtMaxMark.Text)
                                colIndexList.Add(colIndex)
                                grandColIndexList.Add(colIndex)

                                'Set Header for Criteria for first row
                                .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                                'Set Criteria Row
                                .Rows.Item(1).Cells(colIndex).Value = -1L
                                'Set maxmark for row 2( mark , criteria row)
                                .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "TGradeId")
                                .Columns.Item(colIndex).Visible = False
                                colIndexList.Add(colIndex)
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Grade")
                                .Columns.Item(colIndex).Width = 100
                                colIndexList.Add(colIndex)

                                criteriaColCount += 3
                            Else 'No criteria for this tool

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Mark")
                                .Columns.Item(colIndex).Width = 100
                                colIndexList.Add(colIndex)

                                editColIndexList.Add(colIndex)  'to be used during scrolling with no effect on readonly columns
                                ' Even a tool without criteria outside dtToolLck lands in
                                ' editColIndexList and grandColIndexList; only its missing
                                ' dtcolCount row decides that its cells stay read-only.
                                grandColIndexList.Add(colIndex)
                                'Set Header for Criteria for first row
                                .Rows.Item(0).Cells(colIndex).Value = dtTool.Rows(f)("CourseSubjectTrialToolId")

                                'Set Criteria Row
                                .Rows.Item(1).Cells(colIndex).Value = -1L
                                'Set maxmark for row 2( mark , criteria row)
                                .Rows.Item(2).Cells(colIndex).Value = txtMaxMark.Text

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "TGradeId")
                                .Columns.Item(colIndex).Visible = False
                                colIndexList.Add(colIndex)
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Grade")
                                .Columns.Item(colIndex).Width = 100
                                colIndexList.Add(colIndex)
                                criteriaColCount += 3

                            End If
                        End If
                        ' Every tool, open or not, is passed to addRowToTool, so dtTools lookups
                        ' in the filling loop work for all tools.
                        addRowToTool(dtTool.Rows(f)("CourseSubjectTrialToolId"), dtTool.Rows(f)("ToolName"), firstCriteriaColIndex, criteriaColCount, txtMaxMark.Text)
                    Next 'end for Tool loop

                    'Additional column for Grand Total
                    .Columns.Add("Col" & colIndex + 1, "Overall Average")
                    ' Grand-total columns are placed and configured exactly as in the full build,
                    ' at colIndex+1 to colIndex+4.
                    .Columns.Add("Col" & colIndex + 2, "Percentage")
                    .Columns.Add("Col" & colIndex + 3, "Grand GradeId")
                    .Columns.Add("Col" & colIndex + 4, "Grade")

                    .Rows.Item(0).Cells(colIndex + 1).Value = -1L  'right to avoid display in reportview
                    .Rows.Item(1).Cells(colIndex + 1).Value = -1L  'right to avoid display in reportview
                    .Rows.Item(2).Cells(colIndex + 1).Value = txtMaxMark.Text

                    .Columns.Item(colIndex + 1).Width = 100
                    .Columns.Item(colIndex + 2).Visible = False
                    .Columns.Item(colIndex + 3).Visible = False
                    .Columns.Item(colIndex + 4).Width = 100

                    .Columns.Item((colIndex + 1)).ReadOnly = True
                    .Columns.Item((colIndex + 2)).ReadOnly = True
                    .Columns.Item((colIndex + 3)).ReadOnly = True
                    .Columns.Item((colIndex + 4)).ReadOnly = True

                    ' The three header rows are hidden here as well; student rows again start at
                    ' index 3.
                    .Rows.Item(0).Visible = False
                    .Rows.Item(1).Visible = False
                    .Rows.Item(2).Visible = False

                    colIndexList.Add(colIndex + 1)
                    colIndexList.Add(colIndex + 2)
                    colIndexList.Add(colIndex + 3)
                    colIndexList.Add(colIndex + 4)

                    Dim ButtonComlumn As New DataGridViewButtonColumn
                    ButtonComlumn.HeaderText = "Description"
                    ButtonComlumn.Text = "..."
                    ButtonComlumn.UseColumnTextForButtonValue = True
                    ButtonComlumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    ButtonComlumn.FlatStyle = FlatStyle.Standard

                    With ButtonComlumn
                        .CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .DisplayIndex = (colIndex + 5)
                    End With

                    .Columns.Add(ButtonComlumn)
                    ' The button column is in editColIndexList but never in dtcolCount, so in this
                    ' build its cells are set read-only even though they get the editable tint.
                    editColIndexList.Add(colIndex + 5)
                    colIndexList.Add(colIndex + 5)

                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, New Integer() {colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4, colIndex + 5})
                    udgdColumnNotSortable(dgvCriteriaMarkEntry, New Integer() {0, 1, 3, 2})
                    udgdColumnNotSortable(dgvCriteriaMarkEntry, colIndexList.ToArray)
                    'Fill cell value
                    For t = 0 To dtStudentList.Rows.Count - 1
                        .Rows.Add()
                        'get 1st column values
                        .Rows.Item(t + 3).Cells(cxAdmissionNo).Value = dtStudentList.Rows(t)("AdmissionNo")
                        .Rows.Item(t + 3).Cells(cxClassNo).Value = dtStudentList.Rows(t)("ClassNo")
                        .Rows.Item(t + 3).Cells(cxName).Value = dtStudentList.Rows(t)("Name")

                        Dim drToolRowMark() As DataRow
                        Dim drCriteriaRowMark() As DataRow
                        Dim colIndexCriteria As Integer

                        ' Marks are filled for every tool, including tools whose columns end up
                        ' read-only, so the user can still see them.
                        drToolRowMark = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(t)("AdmissionNo"))
                        If drToolRowMark.Count > 0 Then
                            'Set Header for Criteria for first row
                            .Rows.Item(t + 3).Cells(cxTrialEntryDetId).Value = drToolRowMark(0)("TrialEntryDetId")
                            For j = 0 To drToolRowMark.Count - 1  'after this loop, we have criteria and tool entered marks for a tool
                                drCriteriaRowMark = dtCriteriaMarkList.Select("ToolEntryDetId=" & drToolRowMark(j)("ToolEntryDetId"))
                                If drCriteriaRowMark.Count > 0 Then
                                    For k = 0 To drCriteriaRowMark.Count - 1
                                        drCriteria = dtCriterias.Select("CourseSubjectToolCriteriaId=" & drCriteriaRowMark(k)("CourseSubjectToolCriteriaId"))
                                        colIndexCriteria = drCriteria(0)("ColIndex")
                                        .Rows.Item(t + 3).Cells(colIndexCriteria).Value = drCriteriaRowMark(k)("CriteriaMark")
                                        .Rows.Item(t + 3).Cells(colIndexCriteria + 1).Value = drCriteriaRowMark(k)("CriteriaGradeId")
                                        .Rows.Item(t + 3).Cells(colIndexCriteria + 2).Value = drCriteriaRowMark(k)("CriteriaGrade")
                                    Next
                                    'for average
                                    drCriteria = dtCriterias.Select("CourseSubjectTrialToolId=" & drToolRowMark(j)("CourseSubjectTrialToolId") & "And CourseSubjectToolCriteriaId=" & -1)
                                    colIndexCriteria = drCriteria(0)("ColIndex")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria).Value = drToolRowMark(j)("ToolMark")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria + 1).Value = drToolRowMark(j)("ToolGradeId")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria + 2).Value = drToolRowMark(j)("ToolGrade")
                                Else    'add for tools which has no criteria
                                    ' As in the full build, this path is taken whenever the tool
                                    ' entry has no criteria mark rows.
                                    drCriteria = dtTools.Select("CourseSubjectTrialToolId=" & drToolRowMark(j)("CourseSubjectTrialToolId"))
                                    colIndexCriteria = drCriteria(0)("ColIndex")

                                    .Rows.Item(t + 3).Cells(colIndexCriteria).Value = drToolRowMark(j)("ToolMark")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria + 1).Value = drToolRowMark(j)("ToolGradeId")
                                    .Rows.Item(t + 3).Cells(colIndexCriteria + 2).Value = drToolRowMark(j)("ToolGrade")
                                End If
                            Next
                            .Rows.Item(t + 3).Cells(colIndex + 1).Value = drToolRowMark(0)("TrialMark")
                            .Rows.Item(t + 3).Cells(colIndex + 2).Value = Nothing 'percetntage
                            .Rows.Item(t + 3).Cells(colIndex + 3).Value = drToolRowMark(0)("TrialGradeId")
                            .Rows.Item(t + 3).Cells(colIndex + 4).Value = drToolRowMark(0)("TrialGrade")
                            studentAdmnNo = dtStudentList.Rows(t)("AdmissionNo")
                            If drToolRowMark(0)("Description").ToString <> "" Then
                                htdesList.Add(studentAdmnNo, drToolRowMark(0)("Description"))
                            End If

                        Else 'No entry for a student
                            ' A student with no saved entry gets -1 as TrialEntryDetId, the same
                            ' as in the full build.
                            .Rows.Item(t + 3).Cells(cxTrialEntryDetId).Value = -1L
                            'end

                            .Rows.Item(t + 3).Cells(colIndex + 1).Value = Nothing
                            .Rows.Item(t + 3).Cells(colIndex + 2).Value = Nothing
                            .Rows.Item(t + 3).Cells(colIndex + 3).Value = Nothing
                            .Rows.Item(t + 3).Cells(colIndex + 4).Value = Nothing
                        End If

                    Next

                    .ClearSelection()
                    ' Needs at least one student row; column 4 is the first generated column,
                    ' whether or not it is editable for this user.
                    .Rows(3).Cells(4).Selected = True
                    .Focus()

                    For r = 3 To .Rows.Count - 1
                        If r Mod 2 = 0 Then
                            For c = 0 To .Columns.Count - 1
                                ' Same split as the full build: fixed and grand columns only get
                                ' the background, while columns 4 to colIndex and the button
                                ' column have editability set per cell.
                                If (c < 4 Or c > colIndex) And c <> colIndex + 5 Then  '2 for grand total & next for description 
                                    .Rows(r).Cells(c).Style.BackColor = Color.White
                                Else
                                    .Rows(r).Cells(c).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                                    If Not editColIndexList.Contains(c) Then
                                        .Rows(r).Cells(c).Style.BackColor = Color.White
                                        .Rows(r).Cells(c).ReadOnly = True
                                    Else
                                        ' Scans every dtcolCount row for this column index on each
                                        ' cell, so the cost grows with rows × columns × editable
                                        ' columns. A match of 1 or more means the column belongs
                                        ' to a tool the user may still edit.
                                        Dim flagcolCount As Integer = 0

                                        For i = 0 To dtcolCount.Rows.Count - 1
                                            If (dtcolCount.Rows(i).Item("colIndex") = c) Then
                                                flagcolCount = 1

                                            End If

                                        Next

                                        ' Only columns recorded in dtcolCount become editable;
                                        ' every other column in editColIndexList, including the
                                        ' description button, is made read-only.
                                        If flagcolCount > 0 Then
                                            .Rows(r).Cells(c).ReadOnly = False
                                        Else
                                            .Rows(r).Cells(c).ReadOnly = True

                                        End If

                                        ' The editable tint is applied to every editColIndexList
                                        ' cell regardless of the read-only decision above, so tint
                                        ' alone does not show whether a cell is editable.
                                        .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(251, 240, 230)

                                        'color to indicate description
                                        If c = colIndex + 5 Then

                                            studentAdmnNo = .Rows(r).Cells(cxAdmissionNo).Value
                                            ' The description tint is applied to the button cell
                                            ' when the student has a stored description, even
                                            ' though that cell is read-only in this build.
                                            If htdesList.Contains(studentAdmnNo) Then
                                                .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(185, 173, 220)

                                            End If
                                        End If

                                    End If
                                End If

                            Next
                        Else
                            For c = 0 To .Columns.Count - 1
                                If (c < 4 Or c > colIndex) And c <> colIndex + 5 Then  '2 for grand total & next for description 
                                    .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    .Rows(r).Cells(c).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                                    If Not editColIndexList.Contains(c) Then
                                        .Rows(r).Cells(c).ReadOnly = True
                                        .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(234, 239, 238)
                                    Else
                                        ' Odd rows repeat the dtcolCount scan and the read-only
                                        ' decision made for even rows.
                                        Dim flagcolCount As Integer = 0

                                        For i = 0 To dtcolCount.Rows.Count - 1
                                            If (dtcolCount.Rows(i).Item("colIndex") = c) Then
                                                flagcolCount = 1

                                            End If

                                        Next

                                        ' As for even rows, a column found in dtcolCount is
                                        ' editable and any other column in editColIndexList is
                                        ' read-only.
                                        If flagcolCount > 0 Then
                                            .Rows(r).Cells(c).ReadOnly = False
                                        Else
                                            .Rows(r).Cells(c).ReadOnly = True

                                        End If
                                        .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(251, 240, 230)

                                        'color to indicate description
                                        If c = colIndex + 5 Then

                                            studentAdmnNo = .Rows(r).Cells(cxAdmissionNo).Value
                                            If htdesList.Contains(studentAdmnNo) Then
                                                .Rows(r).Cells(c).Style.BackColor = Color.FromArgb(185, 173, 220)

                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' Set only after the partial build and its shading pass finish, matching the
                    ' full build.
                    flagDelete = 1

                    'select the column
                    SetSelectionColor(3)

                    ' Called last, as in the full build, with the same transaction.
                    getStaffDetails(transObj)

                End With 'end With dgvTool

            End If
        End If

    End Sub

End Class
