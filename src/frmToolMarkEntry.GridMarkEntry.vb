' Builds the tool-wise mark entry grid for one course-subject trial and division, and loads each
' student's saved tool marks, grades, overall mark and description. For users whose power id is
' not 1, it first collects the ids of tools that are finalised and locked. It then reads the
' user's assigned tools from USAUserPower twice: once without the locked tools, kept in
' statusTool, and once with them, kept in dtToolLck. That list is compared with the full trial
' tool list to set the Delete button and to decide whether every Mark column or only the user's
' own is editable. Shared form state is reset and rebuilt on every call, including colIndex,
' htdesList, maxList, colGradeIndexList, dtcolCount and flagDelete.
Imports System.ComponentModel

Partial Public Class frmToolMarkEntry
    Inherits Form
    Implements IObserver

#Region "Method"
    ''' <summary>
    ''' dtToolMarkList may hold several rows per AdmissionNo. Per-tool values
    ''' (CourseSubjectTrialToolId, ToolMark, ToolGradeName, ToolGradeId) are read from each of those
    ''' rows. Per-student values (TrialEntryDetId, Mark, GradeId, GradeName, Description) are read
    ''' from the first one. When transObj is supplied, every command and getDataTable call is bound
    ''' to it, because an OleDb command on a connection with a pending transaction must carry that
    ''' transaction.
    ''' </summary>
    Private Sub fillGridMarkEntry(ByVal dtStudentList As DataTable, ByVal dtToolMarkList As DataTable, Optional ByVal transObj As OleDb.OleDbTransaction = Nothing)
        Dim dtToolLckAll As New DataTable
        Dim sSQL As String = String.Empty
        Dim arrListStr1 As String = ""
        Dim dtFlag As New DataTable
        Dim htLst As List(Of Integer)
        Dim AdminsionNo As Long
        Dim iFinalid As Integer
        Dim iFinalOptionId As Integer
        ' Power id 1 skips the whole lock lookup, so dtFlag stays an empty table and no tool is
        ' excluded from that user's rights below.
        If gLoginUserPowerId <> 1 Then
            ' -1 means no locked final was found; it stays -1 whenever the scalar query returns no
            ' row.
            iFinalid = -1
            iFinalOptionId = -1
            ' Finds the final record for this trial and division that has a LockDate set;
            ' ExecuteScalar returns the first column of the first row.
            sSQL = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
            Dim myCommand As OleDb.OleDbCommand
            If transObj Is Nothing Then
                myCommand = New OleDb.OleDbCommand(sSQL, conSchool)
            Else
                myCommand = New OleDb.OleDbCommand(sSQL, conSchool, transObj)
            End If
            ' ExecuteScalar returns Nothing when no row matches, which leaves iFinalid at -1 and
            ' skips every later lock query.
            If myCommand.ExecuteScalar() IsNot Nothing Then
                iFinalid = myCommand.ExecuteScalar()
            End If


            If iFinalid <> -1 Then
                ' If this final has any USAUserPowerFinalSubSubject row, the locked-tool lists
                ' below are not read and no tool is excluded.
                sSQL = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & iFinalid & "))"

                If transObj Is Nothing Then
                    myCommand = New OleDb.OleDbCommand(sSQL, conSchool)
                Else
                    myCommand = New OleDb.OleDbCommand(sSQL, conSchool, transObj)
                End If
                If myCommand.ExecuteScalar() Is Nothing Then
                    ' With the option combo active, locked tools are scoped to the chosen option
                    ' through its FinalOptionId; otherwise they are read for the whole final.
                    If cboOption.Enabled Then
                        sSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & iFinalid & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                        If transObj Is Nothing Then
                            myCommand = New OleDb.OleDbCommand(sSQL, conSchool)
                        Else
                            myCommand = New OleDb.OleDbCommand(sSQL, conSchool, transObj)
                        End If
                        If myCommand.ExecuteScalar() IsNot Nothing Then
                            iFinalOptionId = myCommand.ExecuteScalar()
                            If iFinalOptionId <> -1 Then
                                ' A tool counts as locked only when Finalised = 'Y' and its
                                ' LockDate is on or before the server date. The date is written as
                                ' a #MM/dd/yyyy# literal with the invariant culture, so the
                                ' month/day order does not follow the machine's regional settings.
                                sSQL = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & iFinalid & ") AND (USAUserPowerFinalTool.FinalOptionId = " & iFinalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                If transObj Is Nothing Then
                                    dtFlag = getDataTable(sSQL, conSchool)
                                Else
                                    dtFlag = getDataTable(sSQL, conSchool, transObj)
                                End If
                            End If
                        End If
                    Else
                        ' Same locked-tool query as the option case, without the FinalOptionId
                        ' filter.
                        sSQL = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & iFinalid & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <=" & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        If transObj Is Nothing Then
                            dtFlag = getDataTable(sSQL, conSchool)
                        Else
                            dtFlag = getDataTable(sSQL, conSchool, transObj)
                        End If
                    End If
                End If
            End If
        End If
        ' Joins the non-null ToolIds into a comma list for the NOT IN clause below; for example,
        ' ToolIds 3 and 7 give "3,7".
        If dtFlag.Rows.Count > 0 Then
            For i As Integer = 0 To dtFlag.Rows.Count - 1
                If Not IsDBNull(dtFlag.Rows(i).Item("ToolId")) Then
                    arrListStr1 &= If(arrListStr1 = "", String.Empty, ",") & dtFlag.Rows(i).Item("ToolId").ToString()

                End If
            Next
        End If

        ' First pass: the shared tables, Tool, the column-index table and flagDelete are reset
        ' before the user's rights are read. flagDelete stays 0 until a grid has been fully built.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""
        ' dtcolCount gets a single ColIndex column and no rows; only the partial-access branch
        ' fills it.
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()
        flagDelete = 0
        ' An enabled option combo adds a SubjectId filter to the rights query.
        If cboOption.Enabled Then
            If gLoginUserPowerId <> 1 Then
                ' An empty lock list drops the NOT IN clause, because an empty IN list is not
                ' valid SQL.
                If arrListStr1 = "" Then
                    sSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                sSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & arrListStr1 & ") )"
                End If
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(sSQL, conSchool)
                Else
                    dtUserLck = getDataTable(sSQL, conSchool, transObj)
                End If
            End If
        Else
            If gLoginUserPowerId <> 1 Then
                If arrListStr1 = "" Then
                    sSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                    sSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & arrListStr1 & ") )"
                End If

                If transObj Is Nothing Then
                    dtUserLck = getDataTable(sSQL, conSchool)
                Else
                    dtUserLck = getDataTable(sSQL, conSchool, transObj)
                End If
            End If
        End If
        ' Tool becomes the comma list of the user's tools that are not locked. For power id 1,
        ' dtUserLck was just cleared and not reloaded, so Tool stays empty.
        If dtUserLck.Rows.Count > 0 Then
            For i As Integer = 0 To dtUserLck.Rows.Count - 1
                If Not IsDBNull(dtUserLck.Rows(i).Item("ToolId")) Then
                    Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(i).Item("ToolId").ToString()

                End If
            Next
        End If
        ' statusTool keeps this first-pass list. The tables and Tool are reset and rebuilt right
        ' after, so statusTool is the only first-pass value this method keeps.
        statusTool = Tool
        If Tool = "" Then
            dtToolLck = getCourseSubjectTrialTools(transObj, "")
        Else
            dtToolLck = getCourseSubjectTrialTools(transObj, Tool)
        End If

        ' Second pass: same reset and rights query but without the locked-tool exclusion, so
        ' dtToolLck ends up with every trial tool the user is assigned, locked or not.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()
        flagDelete = 0
        If cboOption.Enabled Then
            If gLoginUserPowerId <> 1 Then
                sSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(sSQL, conSchool)
                Else
                    dtUserLck = getDataTable(sSQL, conSchool, transObj)
                End If
            End If
        Else
            If gLoginUserPowerId <> 1 Then
                sSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                If transObj Is Nothing Then
                    dtUserLck = getDataTable(sSQL, conSchool)
                Else
                    dtUserLck = getDataTable(sSQL, conSchool, transObj)
                End If
            End If
        End If
        If dtUserLck.Rows.Count > 0 Then
            For i As Integer = 0 To dtUserLck.Rows.Count - 1
                If Not IsDBNull(dtUserLck.Rows(i).Item("ToolId")) Then
                    Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(i).Item("ToolId").ToString()

                End If
            Next
        End If
        ' An empty Tool (power id 1, or a user with no matching USAUserPower rows) makes this the
        ' same call as the one for dtToolLckAll, so the counts compared below match.
        If Tool = "" Then
            dtToolLck = getCourseSubjectTrialTools(transObj, "")
        Else
            dtToolLck = getCourseSubjectTrialTools(transObj, Tool)
        End If
        ' dtToolLckAll is the full trial tool list; its row order fixes the left-to-right order of
        ' the tool columns.
        dtToolLckAll = getCourseSubjectTrialTools(transObj, "")
        ' For users other than power id 1, Delete is offered only when they hold every trial tool,
        ' and then only if the delete action is available for this form. Power id 1 leaves the
        ' button as it was.
        If gLoginUserPowerId <> 1 Then
            If dtToolLck.Rows.Count = dtToolLckAll.Rows.Count Then
                btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Else
                btnDelete.Enabled = False
            End If
        End If

        ' htTool maps each CourseSubjectTrialToolId to its Mark column, and the key -1L to the
        ' Average column. htLst collects every tool and summary column index for the alignment and
        ' sort calls.
        htLst = New List(Of Integer)
        Dim htTool As New Hashtable
        htLst.Clear()
        htdesList.Clear()
        colGradeIndexList.Clear()
        With dgvToolMarkEntry
            ' Equal counts mean the user may edit every tool, so every Mark column is made
            ' editable. The ElseIf branch builds the same layout but opens only the user's own
            ' tools. With no trial tools neither branch runs, and the grid keeps its old columns
            ' and rows.
            If dtToolLck.Rows.Count = dtToolLckAll.Rows.Count Then
                If dtToolLckAll.Rows.Count > 0 Then
                    With .Columns
                        .Clear()

                        ' Columns 0 to 4 are fixed. TrialEntryDetId and AdmissionNo are hidden,
                        ' Class No. and Name are shown, and Attendance is hidden but still set to
                        ' "P" for every student.
                        uDgdfillHeader(dgvToolMarkEntry, "TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance")

                        udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, 2, 3)

                        udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, 4, 1)

                        .Item(0).ReadOnly = True
                        .Item(1).ReadOnly = True
                        .Item(2).ReadOnly = True
                        .Item(3).ReadOnly = True
                        .Item(4).ReadOnly = False

                        .Item(0).Visible = False
                        .Item(2).Visible = False

                        .Item(1).Width = 70
                        .Item(3).Width = 250
                        .Item(4).Visible = False

                        ' Freezing a DataGridView column also freezes every column to its left, so
                        ' columns 0 to 4 stay in view while the tool columns scroll.
                        .Item(1).Frozen = True
                        .Item(3).Frozen = True
                        .Item(4).Frozen = True
                        dgvToolMarkEntry.ShowCellToolTips = False
                        colIndex = 4
                        ' Rows 0 and 1 are added before the tool columns and hidden after them.
                        ' Row 0 carries each Mark column's CourseSubjectTrialToolId, row 1 the
                        ' maximum mark from txtMaxMark. Student rows therefore start at index 2.
                        dgvToolMarkEntry.Rows.Add(2)
                        maxList.Clear()
                        ' Each tool gets three columns: Mark, Grade and a hidden ToolGradeId. With
                        ' two tools, Mark is 5 and 8, Grade is 6 and 9, ToolGradeId is 7 and 10,
                        ' and colIndex ends at 10 (4 + 3 per tool). maxList receives the tool
                        ' names in the same order.
                        For i As Integer = 0 To dtToolLckAll.Rows.Count - 1
                            colIndex += 1
                            .Add("Col" & colIndex, "Mark")
                            .Item(colIndex).Width = 100
                            htTool.Add(dtToolLckAll.Rows(i).Item("CourseSubjectTrialToolId"), colIndex)
                            htLst.Add(colIndex)

                            dgvToolMarkEntry.Rows(0).Cells(colIndex).Value = dtToolLckAll.Rows(i).Item("CourseSubjectTrialToolId")
                            dgvToolMarkEntry.Rows(1).Cells(colIndex).Value = txtMaxMark.Text

                            colIndex += 1
                            .Add("Col" & colIndex, "Grade")
                            .Item(colIndex).Width = 100
                            htLst.Add(colIndex)
                            colGradeIndexList.Add(colIndex)

                            colIndex = colIndex + 1
                            .Add("Col" & colIndex, "ToolGradeId")
                            .Item(colIndex).Visible = False
                            .Item(colIndex).Width = 0
                            htLst.Add(colIndex)

                            maxList.Add(dtToolLckAll.Rows(i).Item("ToolName"))
                        Next
                        dgvToolMarkEntry.Rows(1).Visible = False
                        dgvToolMarkEntry.Rows(0).Visible = False
                        ' The summary block follows the last tool: Average at colIndex + 1, hidden
                        ' Percentage and GradeId at + 2 and + 3, Grade at + 4, and the Description
                        ' button at + 5. With two tools these are columns 11 to 15.
                        htTool.Add(-1L, colIndex + 1)
                        .Add("Col" & colIndex + 1, "Average")
                        .Add("Col" & colIndex + 2, "Percentage")
                        .Add("Col" & colIndex + 3, "GradeId")
                        .Add("Col" & colIndex + 4, "Grade")

                        Dim dgv As New DataGridViewButtonColumn()
                        dgv.HeaderText = "Description"
                        dgv.Text = "..."
                        dgv.UseColumnTextForButtonValue = True
                        dgv.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                        dgv.FlatStyle = FlatStyle.Standard
                        With dgv
                            .CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                            .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            ' DisplayIndex equals the column's own index, so the Description
                            ' button shows as the last column.
                            .DisplayIndex = colIndex + 5
                        End With

                        .Add(dgv)
                        ' The Average column carries -1L in hidden row 0, matching its htTool key,
                        ' and the maximum mark in row 1, like the tool Mark columns.
                        dgvToolMarkEntry.Rows(0).Cells(colIndex + 1).Value = -1L
                        dgvToolMarkEntry.Rows(1).Cells(colIndex + 1).Value = Me.txtMaxMark.Text
                        .Item(colIndex + 1).Width = 100
                        .Item(colIndex + 2).Visible = False
                        .Item(colIndex + 3).Visible = False
                        .Item(colIndex + 4).Width = 100
                        .Item(colIndex + 5).Width = 100
                        htLst.Add(colIndex + 1)
                        htLst.Add(colIndex + 2)
                        htLst.Add(colIndex + 3)
                        htLst.Add(colIndex + 4)
                        htLst.Add(colIndex + 5)

                        .Item(colIndex + 1).ReadOnly = True
                        .Item(colIndex + 2).ReadOnly = True
                        .Item(colIndex + 3).ReadOnly = True
                        .Item(colIndex + 4).ReadOnly = True
                        .Item(colIndex + 5).ReadOnly = False

                        ' BottomCenter is applied to every tool and summary column first; the next
                        ' call then sets the five summary columns to MiddleCenter.
                        udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.BottomCenter, htLst.ToArray)

                        udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4, colIndex + 5)

                        udgdColumnNotSortable(dgvToolMarkEntry, 0, 2, 3, 1, 4)
                        udgdColumnNotSortable(dgvToolMarkEntry, htLst.ToArray)
                    End With
                    ' j runs 1, 4, 7, … so 4 + j lands on each Mark column (5, 8, 11, …) in step
                    ' with i. The Mark column is opened for input, and its Grade and ToolGradeId
                    ' columns are set read-only.
                    Dim j As Integer = 0
                    For i As Integer = 5 To colIndex Step 3
                        j += 1
                        dgvToolMarkEntry.Columns.Item(4 + j).ReadOnly = False
                        dgvToolMarkEntry.Columns.Item(4 + j + 1).ReadOnly = True
                        dgvToolMarkEntry.Columns.Item(4 + j + 2).ReadOnly = True
                        j += 2
                    Next

                    ' Student i goes into grid row i + 2. Its saved rows are found by AdmissionNo,
                    ' copied into dtTemp and looked up per tool. A tool with no saved row leaves
                    ' its three cells empty.
                    Dim dtTemp As New DataTable
                    For i As Integer = 0 To dtStudentList.Rows.Count - 1
                        .Rows.Add()
                        .Rows(i + 2).Cells(2).Value = dtStudentList.Rows(i).Item("AdmissionNo")
                        .Rows(i + 2).Cells(1).Value = dtStudentList.Rows(i).Item("ClassNo")
                        .Rows(i + 2).Cells(3).Value = dtStudentList.Rows(i).Item("Name")
                        ' AdmissionNo is concatenated without quotes, so the filter compares it as
                        ' a number.
                        Dim rows() = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(i).Item("AdmissionNo"))
                        If rows.Count > 0 Then
                            .Rows(i + 2).Cells(0).Value = rows(0).Item("TrialEntryDetId")
                            .Rows(i + 2).Cells(4).Value = "P"
                            dtTemp = dtToolMarkList.Clone
                            For Each ir As DataRow In rows
                                dtTemp.ImportRow(ir)
                            Next
                            Dim ix As Integer
                            For j1 As Integer = 0 To dtToolLckAll.Rows.Count - 1

                                Dim rows1() = dtTemp.Select("CourseSubjectTrialToolId=" & dtToolLckAll.Rows(j1).Item("CourseSubjectTrialToolId"))
                                ' ix is the tool's Mark column from htTool; its Grade and
                                ' ToolGradeId cells are always at ix + 1 and ix + 2.
                                ix = htTool(dtToolLckAll.Rows(j1).Item("CourseSubjectTrialToolId"))
                                If rows1.Count > 0 Then
                                    .Rows(i + 2).Cells(ix).Value = rows1(0).Item("ToolMark")
                                    .Rows(i + 2).Cells(ix + 1).Value = rows1(0).Item("ToolGradeName")
                                    .Rows(i + 2).Cells(ix + 2).Value = rows1(0).Item("ToolGradeId")
                                Else
                                    .Rows(i + 2).Cells(ix).Value = Nothing
                                    .Rows(i + 2).Cells(ix + 1).Value = Nothing
                                    .Rows(i + 2).Cells(ix + 2).Value = Nothing
                                End If
                                .Rows(i + 2).Cells(ix).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Next j1

                            ' Per-student values come from the first saved row. Average takes Mark
                            ' (empty if DBNull), Percentage is cleared, and GradeId and GradeName
                            ' fill the hidden GradeId and the visible Grade columns.
                            ix = htTool(-1L)
                            If rows(0).Item("Mark") IsNot DBNull.Value Then
                                .Rows(i + 2).Cells(ix).Value = rows(0).Item("Mark")
                            Else
                                .Rows(i + 2).Cells(ix).Value = Nothing
                            End If

                            .Rows(i + 2).Cells(ix + 1).Value = Nothing
                            .Rows(i + 2).Cells(ix + 2).Value = rows(0).Item("GradeId")
                            .Rows(i + 2).Cells(ix + 3).Value = rows(0).Item("GradeName")
                            ' The AdmissionNo key goes through the Long variable, as does the
                            ' lookup when the Description cells are coloured, so both keys are
                            ' boxed as the same type.
                            AdminsionNo = dtStudentList.Rows(i).Item("AdmissionNo")
                            If rows(0).Item("Description").ToString <> "" Then
                                htdesList.Add(AdminsionNo, rows(0).Item("Description"))
                            End If

                        Else
                            ' Students with no saved rows get -1L in column 0, which sets them
                            ' apart from rows loaded with a real TrialEntryDetId.
                            .Rows(i + 2).Cells(4).Value = "P"
                            .Rows(i + 2).Cells(0).Value = -1L
                            For j1 As Integer = 5 To colIndex
                                .Rows(i + 2).Cells(j1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Next
                        End If

                    Next

                    ' Selects the first student's first Mark cell (row 2, column 5), so at least
                    ' one student is expected; with an empty list, row 2 does not exist.
                    getStaffDetails(transObj)
                    .ClearSelection()
                    .Rows(2).Cells(5).Selected = True
                    .Focus()

                    ' Row banding: even grid rows (the first student is row 2) use white, odd rows
                    ' a grey-green. In the tool block only Mark columns get the peach input
                    ' colour. The Description column is also peach, or lavender when the student
                    ' has a saved description.
                    Dim il As Integer = 0

                    For io As Integer = 2 To .Rows.Count - 1 Step 1
                        If io Mod 2 = 0 Then
                            For ij As Integer = 0 To .Columns.Count - 1
                                If (ij < 5 Or ij > colIndex) And ij <> colIndex + 5 Then
                                    .Rows(io).Cells(ij).Style.BackColor = Color.White

                                Else
                                    ' il holds the last peach Mark column plus one, so the Grade
                                    ' and ToolGradeId cells after it keep the band colour. For
                                    ' example, column 5 is peach and sets il to 6, so 6 and 7 stay
                                    ' banded and 8 is peach again. il carries over between rows
                                    ' ending at colIndex + 6, so column 5 of the next row is peach
                                    ' again.
                                    If ij <> il And ij <> il + 1 Then
                                        .Rows(io).Cells(ij).Style.BackColor = Color.FromArgb(251, 240, 230)
                                        il = ij + 1
                                        If ij = colIndex + 5 Then
                                            AdminsionNo = .Rows(io).Cells(2).Value()
                                            If htdesList.Contains(AdminsionNo) Then
                                                .Rows(io).Cells(ij).Style.BackColor = Color.FromArgb(185, 173, 220)
                                            End If
                                        End If
                                    Else
                                        .Rows(io).Cells(ij).Style.BackColor = Color.White
                                    End If
                                End If
                            Next
                        Else
                            For ik As Integer = 0 To .Columns.Count - 1
                                If (ik < 5 Or ik > colIndex) And ik <> colIndex + 5 Then
                                    .Rows(io).Cells(ik).Style.BackColor = Color.FromArgb(234, 239, 238)
                                Else
                                    If ik <> il And ik <> il + 1 Then
                                        .Rows(io).Cells(ik).Style.BackColor = Color.FromArgb(251, 240, 230)
                                        il = ik + 1
                                        If ik = colIndex + 5 Then
                                            AdminsionNo = .Rows(io).Cells(2).Value()
                                            If htdesList.Contains(AdminsionNo) Then
                                                .Rows(io).Cells(ik).Style.BackColor = Color.FromArgb(185, 173, 220)
                                            End If
                                        End If
                                    Else
                                        .Rows(io).Cells(ik).Style.BackColor = Color.FromArgb(234, 239, 238)
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' flagDelete goes back to 1 only once the grid is complete.
                    flagDelete = 1
                    SetSelectionColor(2)
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                    ' Header height is fixed at 60 with resizing disabled.
                    .ColumnHeadersHeight = 60
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End If

            ElseIf dtToolLckAll.Rows.Count > 0 Then
                ' Partial access: same layout as the full-access branch, but the Mark column of
                ' each tool found in dtToolLck is recorded in dtcolCount, so only those columns
                ' become editable.
                With .Columns
                    .Clear()

                    uDgdfillHeader(dgvToolMarkEntry, "TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance")

                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, 2, 3)

                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, 4, 1)

                    .Item(0).ReadOnly = True
                    .Item(1).ReadOnly = True
                    .Item(2).ReadOnly = True
                    .Item(3).ReadOnly = True
                    .Item(4).ReadOnly = False

                    .Item(0).Visible = False
                    .Item(2).Visible = False

                    .Item(1).Width = 70
                    .Item(3).Width = 250
                    .Item(4).Visible = False

                    .Item(1).Frozen = True
                    .Item(3).Frozen = True
                    .Item(4).Frozen = True
                    dgvToolMarkEntry.ShowCellToolTips = False
                    colIndex = 4
                    dgvToolMarkEntry.Rows.Add(2)
                    maxList.Clear()
                    For i As Integer = 0 To dtToolLckAll.Rows.Count - 1
                        colIndex += 1
                        .Add("Col" & colIndex, "Mark")
                        .Item(colIndex).Width = 100
                        htTool.Add(dtToolLckAll.Rows(i).Item("CourseSubjectTrialToolId"), colIndex)
                        htLst.Add(colIndex)
                        ' For example, with two tools of which the user holds only the second,
                        ' dtcolCount ends up with the single value 8.
                        If dtToolLck.Select("CourseSubjectTrialToolId=" & dtToolLckAll.Rows(i).Item("CourseSubjectTrialToolId")).Count > 0 Then
                            dtcolCount.Rows.Add(colIndex)
                        End If

                        dgvToolMarkEntry.Rows(0).Cells(colIndex).Value = dtToolLckAll.Rows(i).Item("CourseSubjectTrialToolId")
                        dgvToolMarkEntry.Rows(1).Cells(colIndex).Value = txtMaxMark.Text

                        colIndex += 1
                        .Add("Col" & colIndex, "Grade")
                        .Item(colIndex).Width = 100
                        htLst.Add(colIndex)
                        colGradeIndexList.Add(colIndex)

                        colIndex = colIndex + 1
                        .Add("Col" & colIndex, "ToolGradeId")
                        .Item(colIndex).Visible = False
                        .Item(colIndex).Width = 0
                        htLst.Add(colIndex)

                        maxList.Add(dtToolLckAll.Rows(i).Item("ToolName"))
                    Next
                    dgvToolMarkEntry.Rows(1).Visible = False
                    dgvToolMarkEntry.Rows(0).Visible = False
                    htTool.Add(-1L, colIndex + 1)
                    .Add("Col" & colIndex + 1, "Average")
                    .Add("Col" & colIndex + 2, "Percentage")
                    .Add("Col" & colIndex + 3, "GradeId")
                    .Add("Col" & colIndex + 4, "Grade")

                    Dim dgv As New DataGridViewButtonColumn()
                    dgv.HeaderText = "Description"
                    dgv.Text = "..."
                    dgv.UseColumnTextForButtonValue = True
                    dgv.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                    dgv.FlatStyle = FlatStyle.Standard
                    With dgv
                        .CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                        .CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .DisplayIndex = colIndex + 5
                    End With

                    .Add(dgv)
                    dgvToolMarkEntry.Rows(0).Cells(colIndex + 1).Value = -1L
                    dgvToolMarkEntry.Rows(1).Cells(colIndex + 1).Value = Me.txtMaxMark.Text
                    .Item(colIndex + 1).Width = 100
                    .Item(colIndex + 2).Visible = False
                    .Item(colIndex + 3).Visible = False
                    .Item(colIndex + 4).Width = 100
                    .Item(colIndex + 5).Width = 100
                    htLst.Add(colIndex + 1)
                    htLst.Add(colIndex + 2)
                    htLst.Add(colIndex + 3)
                    htLst.Add(colIndex + 4)
                    htLst.Add(colIndex + 5)

                    .Item(colIndex + 1).ReadOnly = True
                    .Item(colIndex + 2).ReadOnly = True
                    .Item(colIndex + 3).ReadOnly = True
                    .Item(colIndex + 4).ReadOnly = True
                    .Item(colIndex + 5).ReadOnly = False

                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.BottomCenter, htLst.ToArray)

                    udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4, colIndex + 5)

                    udgdColumnNotSortable(dgvToolMarkEntry, 0, 2, 3, 1, 4)
                    udgdColumnNotSortable(dgvToolMarkEntry, htLst.ToArray)
                End With
                ' A Mark column stays editable only if its index is in dtcolCount, so marks cannot
                ' be typed for tools outside the user's rights. With dtcolCount holding 8, column
                ' 5 is read-only and column 8 is editable. Grade and ToolGradeId columns are
                ' always read-only.
                Dim j As Integer = 0
                For i As Integer = 5 To colIndex Step 3
                    j += 1
                    Dim found As Integer = 0
                    For r As Integer = 0 To dtcolCount.Rows.Count - 1
                        If dtcolCount.Rows(r).Item("colIndex") = 4 + j Then
                            found = 1
                        End If
                    Next
                    If found > 0 Then
                        dgvToolMarkEntry.Columns.Item(4 + j).ReadOnly = False
                    Else
                        dgvToolMarkEntry.Columns.Item(4 + j).ReadOnly = True
                    End If
                    dgvToolMarkEntry.Columns.Item(4 + j + 1).ReadOnly = True
                    dgvToolMarkEntry.Columns.Item(4 + j + 2).ReadOnly = True
                    j += 2
                Next

                ' Student rows, summary values, selection, banding and flagDelete are handled here
                ' exactly as in the full-access branch.
                Dim dtTemp As New DataTable
                For i As Integer = 0 To dtStudentList.Rows.Count - 1
                    .Rows.Add()
                    .Rows(i + 2).Cells(2).Value = dtStudentList.Rows(i).Item("AdmissionNo")
                    .Rows(i + 2).Cells(1).Value = dtStudentList.Rows(i).Item("ClassNo")
                    .Rows(i + 2).Cells(3).Value = dtStudentList.Rows(i).Item("Name")
                    Dim rows() = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(i).Item("AdmissionNo"))
                    If rows.Count > 0 Then
                        .Rows(i + 2).Cells(0).Value = rows(0).Item("TrialEntryDetId")
                        .Rows(i + 2).Cells(4).Value = "P"
                        dtTemp = dtToolMarkList.Clone
                        For Each ir As DataRow In rows
                            dtTemp.ImportRow(ir)
                        Next
                        Dim ix As Integer
                        For j1 As Integer = 0 To dtToolLckAll.Rows.Count - 1

                            Dim rows1() = dtTemp.Select("CourseSubjectTrialToolId=" & dtToolLckAll.Rows(j1).Item("CourseSubjectTrialToolId"))
                            ix = htTool(dtToolLckAll.Rows(j1).Item("CourseSubjectTrialToolId"))
                            If rows1.Count > 0 Then
                                .Rows(i + 2).Cells(ix).Value = rows1(0).Item("ToolMark")
                                .Rows(i + 2).Cells(ix + 1).Value = rows1(0).Item("ToolGradeName")
                                .Rows(i + 2).Cells(ix + 2).Value = rows1(0).Item("ToolGradeId")
                            Else
                                .Rows(i + 2).Cells(ix).Value = Nothing
                                .Rows(i + 2).Cells(ix + 1).Value = Nothing
                                .Rows(i + 2).Cells(ix + 2).Value = Nothing
                            End If
                            .Rows(i + 2).Cells(ix).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Next j1

                        ix = htTool(-1L)
                        If rows(0).Item("Mark") IsNot DBNull.Value Then
                            .Rows(i + 2).Cells(ix).Value = rows(0).Item("Mark")
                        Else
                            .Rows(i + 2).Cells(ix).Value = Nothing
                        End If

                        .Rows(i + 2).Cells(ix + 1).Value = Nothing
                        .Rows(i + 2).Cells(ix + 2).Value = rows(0).Item("GradeId")
                        .Rows(i + 2).Cells(ix + 3).Value = rows(0).Item("GradeName")
                        AdminsionNo = dtStudentList.Rows(i).Item("AdmissionNo")
                        If rows(0).Item("Description").ToString <> "" Then
                            htdesList.Add(AdminsionNo, rows(0).Item("Description"))
                        End If

                    Else
                        .Rows(i + 2).Cells(4).Value = "P"
                        .Rows(i + 2).Cells(0).Value = -1L
                        For j1 As Integer = 5 To colIndex
                            .Rows(i + 2).Cells(j1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Next
                    End If

                Next

                getStaffDetails(transObj)
                .ClearSelection()
                .Rows(2).Cells(5).Selected = True
                .Focus()

                Dim il As Integer = 0

                For io As Integer = 2 To .Rows.Count - 1 Step 1
                    If io Mod 2 = 0 Then
                        For ij As Integer = 0 To .Columns.Count - 1
                            If (ij < 5 Or ij > colIndex) And ij <> colIndex + 5 Then
                                .Rows(io).Cells(ij).Style.BackColor = Color.White

                            Else
                                If ij <> il And ij <> il + 1 Then
                                    .Rows(io).Cells(ij).Style.BackColor = Color.FromArgb(251, 240, 230)
                                    il = ij + 1
                                    If ij = colIndex + 5 Then
                                        AdminsionNo = .Rows(io).Cells(2).Value()
                                        If htdesList.Contains(AdminsionNo) Then
                                            .Rows(io).Cells(ij).Style.BackColor = Color.FromArgb(185, 173, 220)
                                        End If
                                    End If
                                Else
                                    .Rows(io).Cells(ij).Style.BackColor = Color.White
                                End If
                            End If
                        Next
                    Else
                        For ik As Integer = 0 To .Columns.Count - 1
                            If (ik < 5 Or ik > colIndex) And ik <> colIndex + 5 Then
                                .Rows(io).Cells(ik).Style.BackColor = Color.FromArgb(234, 239, 238)
                            Else
                                If ik <> il And ik <> il + 1 Then
                                    .Rows(io).Cells(ik).Style.BackColor = Color.FromArgb(251, 240, 230)
                                    il = ik + 1
                                    If ik = colIndex + 5 Then
                                        AdminsionNo = .Rows(io).Cells(2).Value()
                                        If htdesList.Contains(AdminsionNo) Then
                                            .Rows(io).Cells(ik).Style.BackColor = Color.FromArgb(185, 173, 220)
                                        End If
                                    End If
                                Else
                                    .Rows(io).Cells(ik).Style.BackColor = Color.FromArgb(234, 239, 238)
                                End If
                            End If
                        Next
                    End If
                Next
                flagDelete = 1
                SetSelectionColor(2)
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .ColumnHeadersHeight = 60
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If
        End With
    End Sub
#End Region

End Class
