' Builds the grade-entry grid for the selected subject trial and division. For users whose power
' id is not 1, it first finds tools that are finalised and past their lock date, then the user's
' assigned tools that are still open, and that Tool list decides whether every tool column is
' editable or only some. A tool with criteria gets one grade combo per criterion, a Total column
' and a hidden TotalGradeId column; a tool without criteria gets a single grade combo. Summary
' columns and a Description button column follow, three hidden metadata rows sit at the top, and
' student rows start at index 3. Column positions are passed to addRowToCriteria and addRowToTool,
' and saved grades are placed by reading ColIndex back from dtCriterias and dtTools.
Imports System.Data.OleDb

Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds dgvCriteriaMarkEntry from scratch from the student list, each student's saved tool
    ''' marks and saved criterion marks. When transObj is given, every query runs inside that
    ''' transaction. An OleDb command on a connection with a pending transaction must carry it, so a
    ''' caller inside a transaction must pass it here. dtToolMarkList needs AdmissionNo,
    ''' TrialEntryDetId, ToolEntryDetId, CourseSubjectTrialToolId, ToolGradeId, ToolGrade,
    ''' TrialGradeId, TrialGrade and Description. dtCriteriaMarkList needs ToolEntryDetId,
    ''' CourseSubjectToolCriteriaId and CriteriaGradeId.
    ''' </summary>
    Private Sub fillGridGradeEntry(ByVal dtStudentList As DataTable, ByVal dtToolMarkList As DataTable, ByVal dtCriteriaMarkList As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)

        Dim dtToolDetails As New DataTable
        Dim dtCriteriaDetails As New DataTable
        Dim rowCriterias() As DataRow
        Dim rowColIndex As DataRow
        ' cellCombo is reused as a handle to whichever combo cell is being written. The instance
        ' created here is never added to the grid.
        Dim cellCombo As New DataGridViewComboBoxCell
        ' Collects every column added after the four fixed columns, so they can all be made
        ' non-sortable in one call at the end.
        Dim selColIndexList As New List(Of Integer)
        Dim admissionNo As Long
        Dim Sql As String = String.Empty
        ' Comma-separated ToolIds of tools that are finalised and past their lock date. An empty
        ' value means no NOT IN filter is added to the user-power queries below.
        Dim statusId As String = ""
        ' Starts empty, so a power id 1 user, or a case where no locked final record is found,
        ' ends with no excluded tools.
        Dim dtUserFinaliseTool As New DataTable

        ' Only users whose power id is not 1 go through the finalisation lookups. For power id 1
        ' this whole block is skipped and statusId stays empty.
        If gLoginUserPowerId <> 1 Then
            ' -1 means "not found" for both ids, and the checks below test against it.
            Dim finalId As Integer = -1
            Dim finalOptionId As Integer = -1

            '' to get finalId
            Sql = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
            ' FinalId is read only from a final record that has a LockDate for this subject trial
            ' and division. Without such a record finalId stays -1 and no tool is excluded.
            Dim commandResult As OleDbCommand
            ' Each command is bound to transObj when one exists. The same pattern repeats for
            ' every query in this method.
            If transObj Is Nothing Then
                commandResult = New OleDbCommand(Sql, conSchool)
            Else
                commandResult = New OleDbCommand(Sql, conSchool, transObj)
            End If
            ' ExecuteScalar returns Nothing when the query yields no rows, which is the not-found
            ' case.
            If commandResult.ExecuteScalar IsNot Nothing Then
                finalId = CInt(commandResult.ExecuteScalar)
            End If

            ' Goes further only when a locked final record was found.
            If finalId <> -1 Then
                '' to check whether suboption locked
                Sql = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalId & "))"
                If transObj Is Nothing Then
                    commandResult = New OleDbCommand(Sql, conSchool)
                Else
                    commandResult = New OleDbCommand(Sql, conSchool, transObj)
                End If
                ' Finalised tools are collected only when no USAUserPowerFinalSubSubject row
                ' exists for this final. If any row exists, dtUserFinaliseTool stays empty and no
                ' tool is excluded.
                If commandResult.ExecuteScalar Is Nothing Then
                    ' With the option combo enabled, the lookup is narrowed to the final option of
                    ' the selected option subject. Otherwise all finalised tools of the final are
                    ' taken.
                    If cboOption.Enabled = True Then
                        '' to getFinalOptionId
                        Sql = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " &
                                courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                        If transObj Is Nothing Then
                            commandResult = New OleDbCommand(Sql, conSchool)
                        Else
                            commandResult = New OleDbCommand(Sql, conSchool, transObj)
                        End If
                        ' Finalised tools are looked up only when an option row is found for this
                        ' final, division and selected option.
                        If commandResult.ExecuteScalar IsNot Nothing Then
                            finalOptionId = CInt(commandResult.ExecuteScalar)
                            If finalOptionId <> -1 Then
                                ' Selects tools marked Finalised = 'Y' whose LockDate is on or
                                ' before the server date. The date is written as month/day/year
                                ' between # delimiters using the invariant culture, so the literal
                                ' does not depend on the machine's regional settings.
                                Sql = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                If transObj Is Nothing Then
                                    dtUserFinaliseTool = getDataTable(Sql, conSchool, Nothing)
                                Else
                                    dtUserFinaliseTool = getDataTable(Sql, conSchool, transObj)
                                End If

                            End If
                        End If
                    Else
                        ' Same query without the option filter, so finalised tools from every
                        ' option of this final are gathered.
                        Sql = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <=" & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        If transObj Is Nothing Then
                            dtUserFinaliseTool = getDataTable(Sql, conSchool, Nothing)
                        Else
                            dtUserFinaliseTool = getDataTable(Sql, conSchool, transObj)
                        End If
                    End If
                End If
            End If
        End If

        ' Joins the non-null ToolIds into a comma list. For example, rows 12, NULL and 15 give
        ' "12,15", which goes straight into the NOT IN clause below.
        If dtUserFinaliseTool.Rows.Count > 0 Then
            For UserTool As Integer = 0 To dtUserFinaliseTool.Rows.Count - 1
                If IsDBNull(dtUserFinaliseTool.Rows(UserTool)("ToolId")) = False Then
                    statusId &= If(statusId = "", String.Empty, ",") & dtUserFinaliseTool.Rows(UserTool)("ToolId").ToString()
                End If
            Next
        End If


        ' dtUserLck, dtToolLck and Tool are reset here so nothing from the previous build carries
        ' over. For power id 1, dtUserLck is only cleared and never refilled.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""

        ' Resets dtcolCount to one ColIndex column with no rows. Only the partial-access branch
        ' fills it, with the columns whose cells stay editable.
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()

        ' Picks the user's assigned tools from USAUserPower for this subject and division. When
        ' the option combo is enabled, the selected option is also required. When statusId lists
        ' finalised tools, NOT IN removes them, so Tool ends up holding the assigned tools still
        ' open for entry.
        If cboOption.Enabled = True Then
            If gLoginUserPowerId <> 1 Then
                If statusId = "" Then
                    Sql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " &
                        cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                    Sql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " &
                         cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & statusId & ") )"
                End If
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(Sql, conSchool, Nothing)
                Else
                    dtUserLck = getDataTable(Sql, conSchool, transObj)
                End If
            End If
        Else
            ' Same lookup as above, but without the SubjectId filter because no option is being
            ' chosen.
            If gLoginUserPowerId <> 1 Then
                If statusId = "" Then
                    Sql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " &
                        cboDivision.SelectedValue & "))"
                Else
                    Sql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " &
                         cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & statusId & ") )"
                End If
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(Sql, conSchool, Nothing)
                Else
                    dtUserLck = getDataTable(Sql, conSchool, transObj)
                End If
            End If
        End If

        ' Builds Tool the same way as statusId, for example "3,7". For power id 1, dtUserLck has
        ' no rows, so Tool stays empty.
        If dtUserLck.Rows.Count > 0 Then
            For LckId As Integer = 0 To dtUserLck.Rows.Count - 1
                If IsDBNull(dtUserLck.Rows(LckId)("ToolId")) = False Then
                    Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(LckId)("ToolId").ToString()
                End If
            Next
        End If

        ' statusTool keeps a copy of this list on the form.
        statusTool = Tool

        ' An empty Tool is passed as "", the same argument used for dtToolDetails below. With no
        ' restriction list, dtToolLck therefore comes from the same call as the full tool list.
        If Tool = "" Then
            dtToolLck = getToolDetails(transObj, "")
        Else
            dtToolLck = getToolDetails(transObj, Tool)
        End If

        ' flagDelete is 0 while the grid is being rebuilt and is set back to 1 only once the grid
        ' is complete.
        flagDelete = 0

        ' dtToolDetails is the full tool list, and it drives the column layout. dtCriteriaDetails
        ' holds the criteria of all tools and is filtered per tool below.
        dtToolDetails = getToolDetails(transObj, "")
        dtCriteriaDetails = getCriteriaDetails(transObj)

        ' For power ids other than 1, Delete is enabled only when the user's tool list has as many
        ' rows as the full list and the form permission allows deletion. For power id 1 the
        ' button's state is left as it was.
        If gLoginUserPowerId <> 1 Then
            If dtToolLck.Rows.Count = dtToolDetails.Rows.Count Then
                btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Else
                btnDelete.Enabled = False
            End If
        End If

        ' These lists are rebuilt for the new column layout. editColIndexList holds the grade
        ' combo columns and the Description column. grandColIndexList holds each tool's Total
        ' column, or its single combo column when it has no criteria.
        htdesList.Clear()
        selColIndexList.Clear()
        editColIndexList.Clear()
        grandColIndexList.Clear()

        ' Equal row counts build every grade column editable. Otherwise the else branch makes only
        ' tools found in dtToolLck editable. With no tools at all neither branch runs, and the
        ' grid keeps its previous rows and columns.
        If dtToolLck.Rows.Count = dtToolDetails.Rows.Count Then
            If dtToolDetails.Rows.Count > 0 Then
                With dgvCriteriaMarkEntry
                    .Rows.Clear()
                    .Columns.Clear()
                    ' Fixed columns 0 to 3 are TrialEntryDetId, AdmissionNo, Class No. and Name,
                    ' and the cx constants address them.
                    uDgdfillHeader(dgvCriteriaMarkEntry, {"TrialEntryDetId", "AdmissionNo", "Class No.", "Name"})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleLeft, {1, 3})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, {2})
                    .Columns(cxTrialEntryDetId).ReadOnly = True
                    .Columns(cxClassNo).ReadOnly = True
                    .Columns(cxAdmissionNo).ReadOnly = True
                    .Columns(cxName).ReadOnly = True
                    ' TrialEntryDetId and AdmissionNo are hidden but still read. The colouring
                    ' pass reads AdmissionNo back to look up descriptions.
                    .Columns(cxTrialEntryDetId).Visible = False
                    .Columns(cxAdmissionNo).Visible = False
                    .Columns(cxClassNo).Width = 70
                    .Columns(cxName).Width = 250
                    ' Class No. and Name stay in view while the grade columns scroll horizontally.
                    .Columns(cxClassNo).Frozen = True
                    .Columns(cxName).Frozen = True
                    .ShowCellToolTips = False
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    .ColumnHeadersHeight = 75
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    ' colIndex holds the index of the last column added. Starting at 3 puts the
                    ' first tool column at index 4.
                    colIndex = 3

                    ' Rows 0, 1 and 2 are metadata rows, hidden later. For each column they hold
                    ' the tool id, the criterion id (-1 for Total and tool-only columns) and the
                    ' maximum mark. Student rows therefore start at index 3.
                    .Rows.Add(3)

                    initPaintTable()

                    Dim gradeTable As New DataTable
                    Dim gridComboCriteria As DataGridViewButtonColumn
                    Dim criteriaColIndex As Integer
                    Dim totalColIndex As Integer

                    ' dt is a form field. gradeTable keeps only the distinct GradeId and GradeName
                    ' pairs from it.
                    dt = getGrade(transObj)
                    gradeTable = dt.DefaultView.ToTable(True, "GradeId", "GradeName")

                    ' Adds the -99999 "--SELECT--" entry. Every empty combo cell is set to this
                    ' value, so a cell with no saved grade still holds a valid list item.
                    gradeTable.Rows.Add()
                    gradeTable.Rows(gradeTable.Rows.Count - 1)("GradeId") = -99999L
                    gradeTable.Rows(gradeTable.Rows.Count - 1)("GradeName") = "--SELECT--"

                    ' Sorting by GradeId puts the -99999 row ahead of any larger GradeId, so
                    ' "--SELECT--" normally heads the drop-down.
                    gradeTable = New DataView(gradeTable) With {.Sort = "GradeId,GradeName"}.ToTable

                    ' Worked example: tool A has two criteria and tool B has none. A's criteria
                    ' land at 4 and 5, its Total at 6 and its TotalGradeId at 7. B lands at 8,
                    ' leaving colIndex at 8.
                    For i As Integer = 0 To dtToolDetails.Rows.Count - 1
                        rowCriterias = dtCriteriaDetails.Select("CourseSubjectTrialToolId=" & dtToolDetails.Rows(i)("CourseSubjectTrialToolId"))

                        ' totalColIndex is the tool's first column, and criteriaColIndex ends as
                        ' the tool's column count. In the example A passes 4 and 4 (two criteria
                        ' plus 2) to addRowToTool, and B passes 8 and 1.
                        criteriaColIndex = 0
                        totalColIndex = colIndex + 1
                        If rowCriterias.Count > 0 Then
                            For k As Integer = 0 To rowCriterias.Count - 1
                                colIndex += 1

                                Dim gridGradeCrieteriaCol As New DataGridViewComboBoxColumn
                                ' DataSource is cleared first and assigned last, after
                                ' DisplayMember and ValueMember are set. Each column gets its own
                                ' copy of gradeTable, so no two columns share one bound table.
                                gridGradeCrieteriaCol.DataSource = Nothing
                                gridGradeCrieteriaCol.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                                gridGradeCrieteriaCol.HeaderText = rowCriterias(k).Item("CriteriaName").ToString()
                                gridGradeCrieteriaCol.Name = rowCriterias(k).Item("CriteriaName").ToString()
                                gridGradeCrieteriaCol.MaxDropDownItems = 10
                                gridGradeCrieteriaCol.DataPropertyName = "GradeId"
                                gridGradeCrieteriaCol.DisplayMember = "GradeName"
                                gridGradeCrieteriaCol.ValueMember = "GradeId"
                                gridGradeCrieteriaCol.DataSource = gradeTable.Copy
                                ' DisplayIndex equals colIndex, so display order matches the index
                                ' order that all the later offset arithmetic relies on.
                                gridGradeCrieteriaCol.DisplayIndex = colIndex

                                .Columns.Add(gridGradeCrieteriaCol)

                                ' Passes this criterion's column index. The student loop later
                                ' reads ColIndex back from dtCriterias by
                                ' CourseSubjectToolCriteriaId to find where a saved criterion
                                ' grade goes.
                                addRowToCriteria(dtToolDetails.Rows(i)("CourseSubjectTrialToolId"), rowCriterias(k).Item("CourseSubjectToolCriteriaId"), rowCriterias(k).Item("CriteriaName"), colIndex, 0)
                                editColIndexList.Add(colIndex)

                                selColIndexList.Add(colIndex)

                                .Columns(colIndex).Width = 100

                                .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = rowCriterias(k).Item("CourseSubjectToolCriteriaId")
                                .Rows(2).Cells(colIndex).Value = rowCriterias(k).Item("MaxMark")

                                criteriaColIndex += 1

                            Next
                            ' Total is a plain text column and is not in editColIndexList, so the
                            ' colouring pass makes its cells read-only.
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, "Total")
                            .Columns(colIndex).Width = 100
                            selColIndexList.Add(colIndex)
                            grandColIndexList.Add(colIndex)

                            ' Total is registered with criterion id -1. The student loop looks up
                            ' that id to place the tool's overall grade.
                            addRowToCriteria(dtToolDetails.Rows(i)("CourseSubjectTrialToolId"), -1, "Total", colIndex, 0)
                            .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                            .Rows(1).Cells(colIndex).Value = -1L
                            .Rows(2).Cells(colIndex).Value = dtToolDetails.Rows(i)("MaxMark")

                            ' TotalGradeId sits right after Total and is hidden. The student loop
                            ' writes the tool grade id at Total's index plus 1.
                            colIndex += 1
                            .Columns.Add("Col" & colIndex, "TotalGradeId")
                            .Columns(colIndex).Visible = False

                            selColIndexList.Add(colIndex)

                            criteriaColIndex = criteriaColIndex + 2
                        Else
                            ' A tool without criteria is graded directly in one combo. That column
                            ' is both an entry column and the tool's entry in grandColIndexList.
                            colIndex += 1
                            Dim gridGradeToolCol As New DataGridViewComboBoxColumn
                            gridGradeToolCol.DataSource = Nothing
                            gridGradeToolCol.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                            gridGradeToolCol.HeaderText = dtToolDetails.Rows(i)("ToolName").ToString()
                            gridGradeToolCol.Name = dtToolDetails.Rows(i)("ToolName").ToString()
                            gridGradeToolCol.MaxDropDownItems = 10
                            gridGradeToolCol.DataPropertyName = "GradeId"
                            gridGradeToolCol.DisplayMember = "GradeName"
                            gridGradeToolCol.ValueMember = "GradeId"
                            gridGradeToolCol.DataSource = gradeTable.Copy
                            gridGradeToolCol.DisplayIndex = colIndex

                            .Columns.Add(gridGradeToolCol)

                            .Columns(colIndex).Width = 100

                            editColIndexList.Add(colIndex)

                            selColIndexList.Add(colIndex)

                            grandColIndexList.Add(colIndex)

                            .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                            .Rows(1).Cells(colIndex).Value = -1L
                            .Rows(2).Cells(colIndex).Value = dtToolDetails.Rows(i)("MaxMark")
                            criteriaColIndex = criteriaColIndex + 1
                        End If

                        ' Called for both layouts. Grades of tools without criteria are later
                        ' placed by reading ColIndex from dtTools by CourseSubjectTrialToolId.
                        addRowToTool(dtToolDetails.Rows(i)("CourseSubjectTrialToolId"), dtToolDetails.Rows(i)("ToolName"), totalColIndex, criteriaColIndex, 0)

                    Next

                    ' After the loop, colIndex is the last tool column, so the summary columns sit
                    ' at fixed offsets. These are +1 Grand Total, +2 Percentage, +3 GradeId and +4
                    ' Over All Grade, with the Description button at +5. In the worked example
                    ' they are 9 to 13.
                    .Columns.Add("Col" & colIndex + 1, "Grand Total")
                    .Columns.Add("Col" & colIndex + 2, "Percentage")
                    .Columns.Add("Col" & colIndex + 3, "GradeId")
                    .Columns.Add("Col" & colIndex + 4, "Over All Grade")

                    ' Grand Total's metadata uses -1 for both tool and criterion and carries
                    ' txtMaxMark.Text as its maximum mark.
                    .Rows(0).Cells(colIndex + 1).Value = -1L
                    .Rows(1).Cells(colIndex + 1).Value = -1L
                    .Rows(2).Cells(colIndex + 1).Value = txtMaxMark.Text
                    .Columns(colIndex + 1).Visible = False
                    .Columns(colIndex + 2).Visible = False
                    .Columns(colIndex + 3).Visible = False
                    .Columns(colIndex + 4).Width = 100
                    .Columns(colIndex + 1).ReadOnly = True
                    .Columns(colIndex + 2).ReadOnly = True
                    .Columns(colIndex + 3).ReadOnly = True
                    .Columns(colIndex + 4).ReadOnly = True

                    ' The metadata rows are hidden but stay at indices 0 to 2, so every student
                    ' row index is its list position plus 3.
                    .Rows(0).Visible = False
                    .Rows(1).Visible = False
                    .Rows(2).Visible = False

                    selColIndexList.Add(colIndex + 1)
                    selColIndexList.Add(colIndex + 2)
                    selColIndexList.Add(colIndex + 3)
                    selColIndexList.Add(colIndex + 4)

                    ' Description is a button column that shows "..." in every cell. Being in
                    ' editColIndexList, it gets the entry styling in the colouring pass.
                    gridComboCriteria = New DataGridViewButtonColumn
                    gridComboCriteria.HeaderText = "Description"
                    gridComboCriteria.Text = "..."
                    gridComboCriteria.UseColumnTextForButtonValue = True
                    gridComboCriteria.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    gridComboCriteria.FlatStyle = FlatStyle.Standard
                    With gridComboCriteria


                        .CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .DisplayIndex = colIndex + 5
                    End With
                    .Columns.Add(gridComboCriteria)

                    selColIndexList.Add(colIndex + 5)
                    editColIndexList.Add(colIndex + 5)

                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, {colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4, colIndex + 5})

                    ' Fixed columns and every added column are made non-sortable, so a header
                    ' click cannot reorder rows.
                    udgdColumnNotSortable(dgvCriteriaMarkEntry, {0, 1, 3, 2})

                    udgdColumnNotSortable(dgvCriteriaMarkEntry, selColIndexList.ToArray)


                    ' Each student gets one grid row at index i + 3. Saved marks are matched by
                    ' AdmissionNo through a Select filter built by concatenation, so AdmissionNo
                    ' must be numeric.
                    For i As Integer = 0 To dtStudentList.Rows.Count - 1

                        .Rows.Add()
                        .Rows(i + 3).Cells(cxAdmissionNo).Value = dtStudentList.Rows(i)("AdmissionNo")
                        .Rows(i + 3).Cells(cxClassNo).Value = dtStudentList.Rows(i)("ClassNo")
                        .Rows(i + 3).Cells(cxName).Value = dtStudentList.Rows(i)("Name")
                        Dim toolMarkRows() As DataRow = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(i)("AdmissionNo"))
                        If toolMarkRows.Count > 0 Then
                            ' TrialEntryDetId, TrialGradeId, TrialGrade and Description are all
                            ' taken from the student's first tool mark row.
                            .Rows(i + 3).Cells(cxTrialEntryDetId).Value = toolMarkRows(0).Item("TrialEntryDetId")
                            For j As Integer = 0 To toolMarkRows.Count - 1

                                ' Criterion marks link to a tool mark through ToolEntryDetId. When
                                ' a tool mark has none, the tool is graded as a whole.
                                Dim criteriaMarkRows() As DataRow = dtCriteriaMarkList.Select("ToolEntryDetId=" & toolMarkRows(j)("ToolEntryDetId"))

                                If criteriaMarkRows.Count > 0 Then

                                    For k As Integer = 0 To criteriaMarkRows.Count - 1
                                        ' Finds the criterion's grid column through dtCriterias.
                                        ' rowCriterias(0) raises an index error if the criterion
                                        ' id has no entry there. A DBNull CriteriaGradeId becomes
                                        ' -99999, so the combo shows "--SELECT--".
                                        rowCriterias = dtCriterias.Select("CourseSubjectToolCriteriaId=" & criteriaMarkRows(k)("CourseSubjectToolCriteriaId"))
                                        rowColIndex = rowCriterias(0)
                                        criteriaColIndex = rowColIndex("ColIndex")
                                        cellCombo = .Rows(i + 3).Cells(criteriaColIndex)
                                        Dim selGradeId As Integer

                                        If criteriaMarkRows(k)("CriteriaGradeId") Is DBNull.Value Then
                                            selGradeId = -99999
                                        Else
                                            selGradeId = criteriaMarkRows(k)("CriteriaGradeId")
                                        End If

                                        cellCombo.Value = selGradeId

                                    Next

                                    ' The tool's Total column is found by its criterion id -1.
                                    ' ToolGrade goes into Total, and ToolGradeId (or -99999 when
                                    ' null) goes into the hidden TotalGradeId column next to it.
                                    rowCriterias = dtCriterias.Select("CourseSubjectTrialToolId=" & toolMarkRows(j)("CourseSubjectTrialToolId") & " And CourseSubjectToolCriteriaId=" & -1)
                                    rowColIndex = rowCriterias(0)
                                    criteriaColIndex = rowColIndex("ColIndex")

                                    If toolMarkRows(j)("ToolGradeId") Is DBNull.Value Then
                                        .Rows(i + 3).Cells(criteriaColIndex + 1).Value = -99999
                                    Else
                                        .Rows(i + 3).Cells(criteriaColIndex + 1).Value = toolMarkRows(j)("ToolGradeId")
                                    End If

                                    .Rows(i + 3).Cells(criteriaColIndex).Value = toolMarkRows(j)("ToolGrade")
                                Else

                                    ' For a tool without criteria, its single combo column is
                                    ' found in dtTools and set to ToolGradeId, or to -99999 when
                                    ' that is null.
                                    rowCriterias = dtTools.Select("CourseSubjectTrialToolId=" & toolMarkRows(j)("CourseSubjectTrialToolId"))
                                    rowColIndex = rowCriterias(0)
                                    criteriaColIndex = rowColIndex("ColIndex")
                                    cellCombo = .Rows(i + 3).Cells(criteriaColIndex)
                                    Dim selGradeId As Integer

                                    If toolMarkRows(j)("ToolGradeId") Is DBNull.Value Then
                                        selGradeId = -99999
                                    Else
                                        selGradeId = toolMarkRows(j)("ToolGradeId")
                                    End If

                                    cellCombo.Value = selGradeId

                                End If
                            Next

                            ' Grand Total and Percentage are left empty here. Only the overall
                            ' grade id and grade text are loaded from the saved record.
                            .Rows(i + 3).Cells(colIndex + 1).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 2).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 3).Value = toolMarkRows(0).Item("TrialGradeId")
                            .Rows(i + 3).Cells(colIndex + 4).Value = toolMarkRows(0).Item("TrialGrade")

                            ' Descriptions are keyed by the numeric admission number. The
                            ' colouring pass checks htdesList with the value read back from the
                            ' AdmissionNo cell.
                            admissionNo = dtStudentList.Rows(i)("AdmissionNo")
                            If toolMarkRows(0).Item("Description").ToString <> "" Then
                                htdesList.Add(admissionNo, toolMarkRows(0).Item("Description"))
                            End If
                        Else
                            ' -1 in TrialEntryDetId marks a student with no saved entry.
                            .Rows(i + 3).Cells(cxTrialEntryDetId).Value = -1L
                            .Rows(i + 3).Cells(colIndex + 1).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 2).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 3).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 4).Value = Nothing

                            ' For a student with no saved marks, every entry column from 4 to the
                            ' last tool column is set to -99999 ("--SELECT--"). Total and
                            ' TotalGradeId columns are skipped because they are not in
                            ' editColIndexList.
                            For j As Integer = 4 To colIndex
                                If editColIndexList.Contains(j) Then
                                    If j <> colIndex + 5 Then
                                        .Rows(i + 3).Cells(j).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                                        cellCombo = .Rows(i + 3).Cells(j)
                                        cellCombo.Value = -99999
                                    End If
                                End If
                            Next
                        End If

                    Next

                    .ClearSelection()

                    ' Selects the first student's first grade column. This needs at least one
                    ' student, because Rows(3) exists only then.
                    .Rows(3).Cells(4).Selected = True
                    .Focus()

                    ' Walks student rows only. Fixed and summary columns get the row's background
                    ' colour. Grade columns and Description are centred; those in editColIndexList
                    ' become editable with the entry background, and the rest become read-only.
                    ' Students at even row indices get white and the others the alternate colour.
                    For i As Integer = 3 To .Rows.Count - 1
                        If i Mod 2 = 0 Then
                            For j As Integer = 0 To .Columns.Count - 1
                                If (j < 4 Or j > colIndex) And Not (j = colIndex + 5) Then
                                    .Rows(i).Cells(j).Style.BackColor = Color.White
                                Else
                                    .Rows(i).Cells(j).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If editColIndexList.Contains(j) = False Then

                                        .Rows(i).Cells(j).Style.BackColor = Color.White
                                        .Rows(i).Cells(j).ReadOnly = True
                                    Else
                                        .Rows(i).Cells(j).ReadOnly = False
                                        .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
                                        If j = colIndex + 5 Then
                                            admissionNo = .Rows(i).Cells(cxAdmissionNo).Value
                                            ' Description cells of students with a saved
                                            ' description get their own background so they stand
                                            ' apart.
                                            If htdesList.Contains(admissionNo) Then
                                                .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(185, 173, 220)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            For j As Integer = 0 To .Columns.Count - 1
                                If (j < 4 Or j > colIndex) And Not (j = colIndex + 5) Then
                                    .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    .Rows(i).Cells(j).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If editColIndexList.Contains(j) = False Then
                                        .Rows(i).Cells(j).ReadOnly = True
                                        .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(234, 239, 238)
                                    Else
                                        .Rows(i).Cells(j).ReadOnly = False
                                        .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
                                        If j = colIndex + 5 Then
                                            admissionNo = .Rows(i).Cells(cxAdmissionNo).Value
                                            If htdesList.Contains(admissionNo) Then
                                                .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(185, 173, 220)
                                            End If
                                        End If

                                    End If
                                End If

                            Next
                        End If

                    Next

                    ' Marks the grid as fully rebuilt.
                    flagDelete = 1

                    SetSelectionColor(3)
                    getStaffDetails(transObj)

                End With
            End If
        Else
            ' Partial access builds the same layout and indices as the full-access branch, so
            ' saved grades are placed in the same way. The difference is that only tools found in
            ' dtToolLck get editable columns, and those are recorded in dtcolCount.
            If dtToolDetails.Rows.Count > 0 Then
                With dgvCriteriaMarkEntry
                    .Rows.Clear()
                    .Columns.Clear()
                    uDgdfillHeader(dgvCriteriaMarkEntry, {"TrialEntryDetId", "AdmissionNo", "Class No.", "Name"})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleLeft, {1, 3})
                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, {2})
                    .Columns(cxTrialEntryDetId).ReadOnly = True
                    .Columns(cxClassNo).ReadOnly = True
                    .Columns(cxAdmissionNo).ReadOnly = True
                    .Columns(cxName).ReadOnly = True
                    .Columns(cxTrialEntryDetId).Visible = False
                    .Columns(cxAdmissionNo).Visible = False
                    .Columns(cxClassNo).Width = 70
                    .Columns(cxName).Width = 250
                    .Columns(cxClassNo).Frozen = True
                    .Columns(cxName).Frozen = True
                    .ShowCellToolTips = False
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    .ColumnHeadersHeight = 75
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                    colIndex = 3

                    .Rows.Add(3)

                    initPaintTable()

                    Dim gradeTable As New DataTable
                    Dim gridComboCriteria As DataGridViewButtonColumn
                    Dim criteriaColIndex As Integer
                    Dim totalColIndex As Integer

                    dt = getGrade(transObj)
                    gradeTable = dt.DefaultView.ToTable(True, "GradeId", "GradeName")

                    gradeTable.Rows.Add()
                    gradeTable.Rows(gradeTable.Rows.Count - 1)("GradeId") = -99999L
                    gradeTable.Rows(gradeTable.Rows.Count - 1)("GradeName") = "--SELECT--"

                    gradeTable = New DataView(gradeTable) With {.Sort = "GradeId,GradeName"}.ToTable

                    ' Tool columns are built in dtToolDetails order whether a tool is editable or
                    ' not, so column offsets do not depend on the user's access.
                    For i As Integer = 0 To dtToolDetails.Rows.Count - 1
                        ' A tool is editable when its CourseSubjectTrialToolId appears in
                        ' dtToolLck, the user's still-open tools.
                        If dtToolLck.Select("CourseSubjectTrialToolId=" & dtToolDetails.Rows(i)("CourseSubjectTrialToolId")).Count > 0 Then
                            rowCriterias = dtCriteriaDetails.Select("CourseSubjectTrialToolId=" & dtToolDetails.Rows(i)("CourseSubjectTrialToolId"))

                            criteriaColIndex = 0
                            totalColIndex = colIndex + 1
                            If rowCriterias.Count > 0 Then
                                For k As Integer = 0 To rowCriterias.Count - 1
                                    colIndex += 1

                                    Dim gridGradeCrieteriaCol As New DataGridViewComboBoxColumn
                                    gridGradeCrieteriaCol.DataSource = Nothing
                                    gridGradeCrieteriaCol.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                                    gridGradeCrieteriaCol.HeaderText = rowCriterias(k).Item("CriteriaName").ToString()
                                    gridGradeCrieteriaCol.Name = rowCriterias(k).Item("CriteriaName").ToString()
                                    gridGradeCrieteriaCol.MaxDropDownItems = 10
                                    gridGradeCrieteriaCol.DataPropertyName = "GradeId"
                                    gridGradeCrieteriaCol.DisplayMember = "GradeName"
                                    gridGradeCrieteriaCol.ValueMember = "GradeId"
                                    gridGradeCrieteriaCol.DataSource = gradeTable.Copy
                                    gridGradeCrieteriaCol.DisplayIndex = colIndex
                                    gridGradeCrieteriaCol.ReadOnly = False

                                    .Columns.Add(gridGradeCrieteriaCol)

                                    addRowToCriteria(dtToolDetails.Rows(i)("CourseSubjectTrialToolId"), rowCriterias(k).Item("CourseSubjectToolCriteriaId"), rowCriterias(k).Item("CriteriaName"), colIndex, 0)
                                    editColIndexList.Add(colIndex)

                                    selColIndexList.Add(colIndex)
                                    ' Recording the column in dtcolCount is what leaves its cells
                                    ' editable in the colouring pass below.
                                    dtcolCount.Rows.Add(colIndex)
                                    .Columns(colIndex).Width = 100

                                    .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                                    .Rows(1).Cells(colIndex).Value = rowCriterias(k).Item("CourseSubjectToolCriteriaId")
                                    .Rows(2).Cells(colIndex).Value = rowCriterias(k).Item("MaxMark")

                                    criteriaColIndex += 1

                                Next
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Total")
                                .Columns(colIndex).Width = 100
                                selColIndexList.Add(colIndex)
                                grandColIndexList.Add(colIndex)

                                addRowToCriteria(dtToolDetails.Rows(i)("CourseSubjectTrialToolId"), -1, "Total", colIndex, 0)
                                .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = -1L
                                .Rows(2).Cells(colIndex).Value = dtToolDetails.Rows(i)("MaxMark")

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "TotalGradeId")
                                .Columns(colIndex).Visible = False

                                selColIndexList.Add(colIndex)

                                criteriaColIndex = criteriaColIndex + 2
                            Else
                                colIndex += 1
                                Dim gridGradeToolCol As New DataGridViewComboBoxColumn
                                gridGradeToolCol.DataSource = Nothing
                                gridGradeToolCol.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                                gridGradeToolCol.HeaderText = dtToolDetails.Rows(i)("ToolName").ToString()
                                gridGradeToolCol.Name = dtToolDetails.Rows(i)("ToolName").ToString()
                                gridGradeToolCol.MaxDropDownItems = 10
                                gridGradeToolCol.DataPropertyName = "GradeId"
                                gridGradeToolCol.DisplayMember = "GradeName"
                                gridGradeToolCol.ValueMember = "GradeId"
                                gridGradeToolCol.DataSource = gradeTable.Copy
                                gridGradeToolCol.DisplayIndex = colIndex
                                gridGradeToolCol.ReadOnly = False

                                .Columns.Add(gridGradeToolCol)

                                .Columns(colIndex).Width = 100

                                editColIndexList.Add(colIndex)

                                selColIndexList.Add(colIndex)

                                grandColIndexList.Add(colIndex)
                                ' Tool-only columns of editable tools are recorded in dtcolCount
                                ' in the same way as criterion columns.
                                dtcolCount.Rows.Add(colIndex)
                                .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = -1L
                                .Rows(2).Cells(colIndex).Value = dtToolDetails.Rows(i)("MaxMark")
                                criteriaColIndex = criteriaColIndex + 1
                            End If
                        Else
                            ' A locked tool gets the same columns, but its combo columns are
                            ' read-only and are not recorded in dtcolCount. They are still in
                            ' editColIndexList, so they get the entry background while staying
                            ' read-only.
                            rowCriterias = dtCriteriaDetails.Select("CourseSubjectTrialToolId=" & dtToolDetails.Rows(i)("CourseSubjectTrialToolId"))

                            criteriaColIndex = 0
                            totalColIndex = colIndex + 1
                            If rowCriterias.Count > 0 Then
                                For k As Integer = 0 To rowCriterias.Count - 1
                                    colIndex += 1

                                    Dim gridGradeCrieteriaCol As New DataGridViewComboBoxColumn
                                    gridGradeCrieteriaCol.DataSource = Nothing
                                    gridGradeCrieteriaCol.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                                    gridGradeCrieteriaCol.HeaderText = rowCriterias(k).Item("CriteriaName").ToString()
                                    gridGradeCrieteriaCol.Name = rowCriterias(k).Item("CriteriaName").ToString()
                                    gridGradeCrieteriaCol.MaxDropDownItems = 10
                                    gridGradeCrieteriaCol.DataPropertyName = "GradeId"
                                    gridGradeCrieteriaCol.DisplayMember = "GradeName"
                                    gridGradeCrieteriaCol.ValueMember = "GradeId"
                                    gridGradeCrieteriaCol.DataSource = gradeTable.Copy
                                    gridGradeCrieteriaCol.DisplayIndex = colIndex
                                    gridGradeCrieteriaCol.ReadOnly = True

                                    .Columns.Add(gridGradeCrieteriaCol)

                                    addRowToCriteria(dtToolDetails.Rows(i)("CourseSubjectTrialToolId"), rowCriterias(k).Item("CourseSubjectToolCriteriaId"), rowCriterias(k).Item("CriteriaName"), colIndex, 0)
                                    editColIndexList.Add(colIndex)

                                    selColIndexList.Add(colIndex)
                                    .Columns(colIndex).Width = 100

                                    .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                                    .Rows(1).Cells(colIndex).Value = rowCriterias(k).Item("CourseSubjectToolCriteriaId")
                                    .Rows(2).Cells(colIndex).Value = rowCriterias(k).Item("MaxMark")

                                    criteriaColIndex += 1

                                Next
                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "Total")
                                .Columns(colIndex).Width = 100
                                selColIndexList.Add(colIndex)
                                grandColIndexList.Add(colIndex)

                                addRowToCriteria(dtToolDetails.Rows(i)("CourseSubjectTrialToolId"), -1, "Total", colIndex, 0)
                                .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = -1L
                                .Rows(2).Cells(colIndex).Value = dtToolDetails.Rows(i)("MaxMark")

                                colIndex += 1
                                .Columns.Add("Col" & colIndex, "TotalGradeId")
                                .Columns(colIndex).Visible = False

                                selColIndexList.Add(colIndex)

                                criteriaColIndex = criteriaColIndex + 2
                            Else
                                colIndex += 1
                                Dim gridGradeToolCol As New DataGridViewComboBoxColumn
                                gridGradeToolCol.DataSource = Nothing
                                gridGradeToolCol.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                                gridGradeToolCol.HeaderText = dtToolDetails.Rows(i)("ToolName").ToString()
                                gridGradeToolCol.Name = dtToolDetails.Rows(i)("ToolName").ToString()
                                gridGradeToolCol.MaxDropDownItems = 10
                                gridGradeToolCol.DataPropertyName = "GradeId"
                                gridGradeToolCol.DisplayMember = "GradeName"
                                gridGradeToolCol.ValueMember = "GradeId"
                                gridGradeToolCol.DataSource = gradeTable.Copy
                                gridGradeToolCol.DisplayIndex = colIndex
                                gridGradeToolCol.ReadOnly = True

                                .Columns.Add(gridGradeToolCol)

                                .Columns(colIndex).Width = 100

                                editColIndexList.Add(colIndex)

                                selColIndexList.Add(colIndex)

                                grandColIndexList.Add(colIndex)
                                .Rows(0).Cells(colIndex).Value = dtToolDetails.Rows(i)("CourseSubjectTrialToolId")
                                .Rows(1).Cells(colIndex).Value = -1L
                                .Rows(2).Cells(colIndex).Value = dtToolDetails.Rows(i)("MaxMark")
                                criteriaColIndex = criteriaColIndex + 1
                            End If
                        End If

                        addRowToTool(dtToolDetails.Rows(i)("CourseSubjectTrialToolId"), dtToolDetails.Rows(i)("ToolName"), totalColIndex, criteriaColIndex, 0)

                    Next

                    ' Summary columns use the same offsets from the last tool column as in the
                    ' full-access branch.
                    .Columns.Add("Col" & colIndex + 1, "Grand Total")
                    .Columns.Add("Col" & colIndex + 2, "Percentage")
                    .Columns.Add("Col" & colIndex + 3, "GradeId")
                    .Columns.Add("Col" & colIndex + 4, "Over All Grade")

                    .Rows(0).Cells(colIndex + 1).Value = -1L
                    .Rows(1).Cells(colIndex + 1).Value = -1L
                    .Rows(2).Cells(colIndex + 1).Value = txtMaxMark.Text
                    .Columns(colIndex + 1).Visible = False
                    .Columns(colIndex + 2).Visible = False
                    .Columns(colIndex + 3).Visible = False
                    .Columns(colIndex + 4).Width = 100
                    .Columns(colIndex + 1).ReadOnly = True
                    .Columns(colIndex + 2).ReadOnly = True
                    .Columns(colIndex + 3).ReadOnly = True
                    .Columns(colIndex + 4).ReadOnly = True

                    .Rows(0).Visible = False
                    .Rows(1).Visible = False
                    .Rows(2).Visible = False

                    selColIndexList.Add(colIndex + 1)
                    selColIndexList.Add(colIndex + 2)
                    selColIndexList.Add(colIndex + 3)
                    selColIndexList.Add(colIndex + 4)

                    gridComboCriteria = New DataGridViewButtonColumn
                    gridComboCriteria.HeaderText = "Description"
                    gridComboCriteria.Text = "..."
                    gridComboCriteria.UseColumnTextForButtonValue = True
                    gridComboCriteria.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    gridComboCriteria.FlatStyle = FlatStyle.Standard
                    With gridComboCriteria


                        .CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .DisplayIndex = colIndex + 5
                    End With
                    .Columns.Add(gridComboCriteria)

                    selColIndexList.Add(colIndex + 5)
                    ' In this branch the Description column is not in dtcolCount, so the colouring
                    ' pass sets its cells read-only like a locked tool column.
                    editColIndexList.Add(colIndex + 5)

                    udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, {colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4, colIndex + 5})

                    udgdColumnNotSortable(dgvCriteriaMarkEntry, {0, 1, 3, 2})

                    udgdColumnNotSortable(dgvCriteriaMarkEntry, selColIndexList.ToArray)


                    For i As Integer = 0 To dtStudentList.Rows.Count - 1

                        .Rows.Add()
                        .Rows(i + 3).Cells(cxAdmissionNo).Value = dtStudentList.Rows(i)("AdmissionNo")
                        .Rows(i + 3).Cells(cxClassNo).Value = dtStudentList.Rows(i)("ClassNo")
                        .Rows(i + 3).Cells(cxName).Value = dtStudentList.Rows(i)("Name")
                        ' Saved grades are loaded for locked and open tools alike, so locked
                        ' columns still show their stored values.
                        Dim toolMarkRows() As DataRow = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(i)("AdmissionNo"))
                        If toolMarkRows.Count > 0 Then
                            .Rows(i + 3).Cells(cxTrialEntryDetId).Value = toolMarkRows(0).Item("TrialEntryDetId")
                            For j As Integer = 0 To toolMarkRows.Count - 1

                                Dim criteriaMarkRows() As DataRow = dtCriteriaMarkList.Select("ToolEntryDetId=" & toolMarkRows(j)("ToolEntryDetId"))

                                If criteriaMarkRows.Count > 0 Then

                                    For k As Integer = 0 To criteriaMarkRows.Count - 1
                                        rowCriterias = dtCriterias.Select("CourseSubjectToolCriteriaId=" & criteriaMarkRows(k)("CourseSubjectToolCriteriaId"))
                                        rowColIndex = rowCriterias(0)
                                        criteriaColIndex = rowColIndex("ColIndex")
                                        cellCombo = .Rows(i + 3).Cells(criteriaColIndex)
                                        Dim selGradeId As Integer

                                        If criteriaMarkRows(k)("CriteriaGradeId") Is DBNull.Value Then
                                            selGradeId = -99999
                                        Else
                                            selGradeId = criteriaMarkRows(k)("CriteriaGradeId")
                                        End If

                                        cellCombo.Value = selGradeId

                                    Next

                                    rowCriterias = dtCriterias.Select("CourseSubjectTrialToolId=" & toolMarkRows(j)("CourseSubjectTrialToolId") & " And CourseSubjectToolCriteriaId=" & -1)
                                    rowColIndex = rowCriterias(0)
                                    criteriaColIndex = rowColIndex("ColIndex")

                                    If toolMarkRows(j)("ToolGradeId") Is DBNull.Value Then
                                        .Rows(i + 3).Cells(criteriaColIndex + 1).Value = -99999
                                    Else
                                        .Rows(i + 3).Cells(criteriaColIndex + 1).Value = toolMarkRows(j)("ToolGradeId")
                                    End If

                                    .Rows(i + 3).Cells(criteriaColIndex).Value = toolMarkRows(j)("ToolGrade")
                                Else

                                    rowCriterias = dtTools.Select("CourseSubjectTrialToolId=" & toolMarkRows(j)("CourseSubjectTrialToolId"))
                                    rowColIndex = rowCriterias(0)
                                    criteriaColIndex = rowColIndex("ColIndex")
                                    cellCombo = .Rows(i + 3).Cells(criteriaColIndex)
                                    Dim selGradeId As Integer

                                    If toolMarkRows(j)("ToolGradeId") Is DBNull.Value Then
                                        selGradeId = -99999
                                    Else
                                        selGradeId = toolMarkRows(j)("ToolGradeId")
                                    End If

                                    cellCombo.Value = selGradeId

                                End If
                            Next

                            ' As in the full-access branch, only the overall grade id and grade
                            ' text are loaded; Grand Total and Percentage start empty.
                            .Rows(i + 3).Cells(colIndex + 1).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 2).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 3).Value = toolMarkRows(0).Item("TrialGradeId")
                            .Rows(i + 3).Cells(colIndex + 4).Value = toolMarkRows(0).Item("TrialGrade")

                            admissionNo = dtStudentList.Rows(i)("AdmissionNo")
                            If toolMarkRows(0).Item("Description").ToString <> "" Then
                                htdesList.Add(admissionNo, toolMarkRows(0).Item("Description"))
                            End If
                        Else
                            .Rows(i + 3).Cells(cxTrialEntryDetId).Value = -1L
                            .Rows(i + 3).Cells(colIndex + 1).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 2).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 3).Value = Nothing
                            .Rows(i + 3).Cells(colIndex + 4).Value = Nothing

                            ' Even for locked tools, empty combos start at -99999 so that they
                            ' display "--SELECT--".
                            For j As Integer = 4 To colIndex
                                If editColIndexList.Contains(j) Then
                                    If j <> colIndex + 5 Then
                                        .Rows(i + 3).Cells(j).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                                        cellCombo = .Rows(i + 3).Cells(j)
                                        cellCombo.Value = -99999
                                    End If
                                End If
                            Next
                        End If

                    Next

                    .ClearSelection()

                    .Rows(3).Cells(4).Selected = True
                    .Focus()

                    ' Same alternating colouring as the full-access branch. For columns in
                    ' editColIndexList, though, editability now depends on dtcolCount.
                    For i As Integer = 3 To .Rows.Count - 1
                        If i Mod 2 = 0 Then
                            For j As Integer = 0 To .Columns.Count - 1
                                If (j < 4 Or j > colIndex) And Not (j = colIndex + 5) Then
                                    .Rows(i).Cells(j).Style.BackColor = Color.White
                                Else
                                    .Rows(i).Cells(j).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                                    If editColIndexList.Contains(j) = False Then

                                        .Rows(i).Cells(j).Style.BackColor = Color.White
                                        .Rows(i).Cells(j).ReadOnly = True
                                    Else
                                        ' DtAdmin becomes 1 when column j is listed in dtcolCount,
                                        ' and only then is the cell left editable. The lookup uses
                                        ' "colIndex" while the column was added as "ColIndex";
                                        ' this still works because DataRow name lookup falls back
                                        ' to a case-insensitive match when the name is unique.
                                        Dim DtAdmin As Integer = 0

                                        For Rows As Integer = 0 To dtcolCount.Rows.Count - 1
                                            If dtcolCount.Rows(Rows)("colIndex") = j Then
                                                DtAdmin = 1
                                                Exit For
                                            End If
                                        Next

                                        If DtAdmin > 0 Then
                                            .Rows(i).Cells(j).ReadOnly = False
                                            cellCombo.ReadOnly = False
                                        Else
                                            .Rows(i).Cells(j).ReadOnly = True
                                            cellCombo.ReadOnly = True
                                        End If

                                        ' Entry columns get the entry background whether or not
                                        ' they are editable, so a locked tool's column looks like
                                        ' an entry column.
                                        .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
                                        If j = colIndex + 5 Then
                                            admissionNo = .Rows(i).Cells(cxAdmissionNo).Value
                                            If htdesList.Contains(admissionNo) Then
                                                .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(185, 173, 220)
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            For j As Integer = 0 To .Columns.Count - 1
                                If (j < 4 Or j > colIndex) And Not (j = colIndex + 5) Then
                                    .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    .Rows(i).Cells(j).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If editColIndexList.Contains(j) = False Then
                                        .Rows(i).Cells(j).ReadOnly = True
                                        .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(234, 239, 238)
                                    Else
                                        ' The same dtcolCount membership test is applied to rows
                                        ' with odd indices.
                                        Dim DtAdmin As Integer = 0

                                        For Rows As Integer = 0 To dtcolCount.Rows.Count - 1
                                            If dtcolCount.Rows(Rows)("colIndex") = j Then
                                                DtAdmin = 1
                                                Exit For
                                            End If
                                        Next

                                        If DtAdmin > 0 Then
                                            .Rows(i).Cells(j).ReadOnly = False
                                            cellCombo.ReadOnly = False
                                        Else
                                            .Rows(i).Cells(j).ReadOnly = True
                                            cellCombo.ReadOnly = True
                                        End If

                                        .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
                                        If j = colIndex + 5 Then
                                            admissionNo = .Rows(i).Cells(cxAdmissionNo).Value
                                            If htdesList.Contains(admissionNo) Then
                                                .Rows(i).Cells(j).Style.BackColor = Color.FromArgb(185, 173, 220)
                                            End If
                                        End If
                                    End If
                                End If

                            Next
                        End If

                    Next

                    ' The grid is complete, so flagDelete returns to 1.
                    flagDelete = 1


                    SetSelectionColor(3)
                    getStaffDetails(transObj)


                End With
            End If
        End If

    End Sub

End Class
