Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Import Excel"

    ''' <summary>
    ''' Import works in two stages. First it works out which tools this user may still write to. It
    ''' collects the finalised tools for the selected trial and division, removes them from the
    ''' user's own tool list, and uses the result to decide whether Delete stays enabled. Then it
    ''' asks for an .xlsx file and reads its second sheet. If checkValidExcel and validImport both
    ''' pass, it writes marks or grades into dgvCriteriaMarkEntry, with per-tool averages and
    ''' per-student totals. If validImport fails, it tries to save the sheet back over the chosen
    ''' file.
    ''' </summary>
    Private Sub Import()
        ' One query string is reused for every lookup in the method. Each query is built by
        ' concatenating the selected combo values and ids into the SQL text.
        Dim sqlStr As String = String.Empty
        ' Comma-separated ToolIds of the finalised tools. Those tools are excluded from the user's
        ' list. An empty string means nothing is excluded.
        Dim tools As String = ""
        ' Created empty so that its Rows.Count is 0 whenever the lookups below are skipped. That
        ' happens for power id 1, or when no locked final, no option row or an existing
        ' FinalSubSubject row is found. The tools list then stays empty.
        Dim dtUserToolsFinal As New DataTable
        ' Filled later from getToolDetails with an empty list argument. Its row count is the
        ' reference that dtToolLck is compared with, both for the Delete button and for choosing
        ' between the two import paths.
        Dim dtToolsFinalUser As DataTable
        Dim ofd As OpenFileDialog
        ' Despite its name, additionalRow is the sheet column being read. It is reset to 3 for
        ' each student row and moves right once per criterion and once per criterion-less tool.
        Dim additionalRow As Integer
        ' The criteria rows of the tool being imported, selected from dtCriterias by
        ' CourseSubjectTrialToolId.
        Dim listRows() As DataRow
        ' Rows matched in the grade table dt, by GradePoint, by GradeName or by percentage range.
        ' Only the first match is ever used.
        Dim listRowsTool() As DataRow
        ' Holds a mark or average rounded up to a whole number so it can be matched exactly
        ' against GradePoint in dt.
        Dim pointEquiv As Decimal

        ' Users whose power id is 1 skip the locking lookups. dtUserToolsFinal then stays empty,
        ' so no tools are excluded below.
        If gLoginUserPowerId <> 1 Then

            ' -1 means no locked final was found for this trial and division. The later lookups
            ' run only when a FinalId replaces it.
            Dim finalId As Integer
            finalId = -1


            ' -1 means no final option row was found for the selected option.
            Dim finalOptionId As Integer
            finalOptionId = -1
            ' One command object is reused for each lookup below. Every lookup runs on conSchool,
            ' which must be open for ExecuteScalar to succeed.
            Dim cmd As OleDb.OleDbCommand

            ' finalId stays -1 when no row with a LockDate exists for this trial and division, and
            ' in that case no finalised tools are excluded.
            sqlStr = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & CLng(cboDivision.SelectedValue) & ")"
            ' This lookup is filtered by the trial id and by the division currently selected in
            ' cboDivision.
            cmd = New OleDb.OleDbCommand(sqlStr, conSchool)

            ' ExecuteScalar returns the first column of the first row, or Nothing when the query
            ' returns no rows. If several locked rows match, only the first row's FinalId is used.
            If cmd.ExecuteScalar IsNot Nothing Then
                ' The Object result is converted to Integer by implicit conversion.
                finalId = cmd.ExecuteScalar

            End If


            If finalId <> -1 Then
                ' This is an existence test. The query yields 1 when any FinalSubSubject row
                ' belongs to this final, and ExecuteScalar gives Nothing when none does.
                sqlStr = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalId & "))"
                ' The same command variable now points at the existence query, so the earlier
                ' command is no longer used.
                cmd = New OleDb.OleDbCommand(sqlStr, conSchool)

                ' Finalised tools are loaded only when no FinalSubSubject row exists for this
                ' final. If one does exist, tools stays empty.
                If cmd.ExecuteScalar Is Nothing Then

                    ' When the option combo is enabled, finalised tools are looked up for the
                    ' selected option only. Otherwise they are looked up for the final as a whole.
                    If cboOption.Enabled Then

                        ' Finds the FinalOptionId of the locked final for the selected option. The
                        ' query is filtered again by division and trial so that it matches the
                        ' final found above.
                        sqlStr = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & CLng(cboDivision.SelectedValue) & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & CLng(cboOption.SelectedValue) & ")"
                        cmd = New OleDb.OleDbCommand(sqlStr, conSchool)

                        If cmd.ExecuteScalar IsNot Nothing Then

                            ' When the query returns a row, finalOptionId takes that row's
                            ' FinalOptionId and the tool query below can run.
                            finalOptionId = cmd.ExecuteScalar

                            If finalOptionId <> -1 Then

                                ' Only tools marked Finalised = 'Y' with a LockDate on or before
                                ' the server date are collected. These are then removed from the
                                ' user's tool list below.
                                sqlStr = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & CLng(cboDivision.SelectedValue) & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                ' The server date is formatted as MM/dd/yyyy with the invariant
                                ' culture and wrapped in # characters, which is the date literal
                                ' form of Access SQL, so the filter does not depend on the local
                                ' date format. Only tools whose FinalOptionId matches the selected
                                ' option are returned.
                                dtUserToolsFinal = getDataTable(sqlStr, conSchool, Nothing)

                            End If
                        End If
                    Else

                        ' This is the same tool query without a FinalOptionId filter, so finalised
                        ' tools under any option of this final are collected.
                        sqlStr = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinal.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & CLng(cboDivision.SelectedValue) & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <=" & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        ' getDataTable returns the FinalToolId and ToolId rows. Only ToolId is
                        ' used when the exclusion list is built below.
                        dtUserToolsFinal = getDataTable(sqlStr, conSchool, Nothing)


                    End If
                End If
            End If

        End If

        ' This builds a comma-separated ToolId list for the NOT IN clause, for example "3,7,9".
        If dtUserToolsFinal.Rows.Count > 0 Then
            ' Walks every finalised row in the order getDataTable returned them.
            For Ctr As Integer = 0 To dtUserToolsFinal.Rows.Count - 1
                ' Null ToolIds are skipped so the list never holds an empty entry such as "3,,9",
                ' which would break the IN clause.
                If Not IsDBNull(dtUserToolsFinal.Rows(Ctr)("ToolId")) Then
                    ' A comma is added only before the second and later ids, so one row gives "3"
                    ' and three rows give "3,7,9". Repeated ToolIds are kept, and NOT IN accepts
                    ' them.
                    tools &= If(tools = "", String.Empty, ",") & dtUserToolsFinal.Rows(Ctr)("ToolId").ToString()
                End If
            Next
        End If


        dtToolsFinalUser = New DataTable
        ' dtUserLck and dtToolLck are class-level tables that may still hold results from an
        ' earlier import. Their columns are cleared before the queries below replace them.
        dtUserLck.Columns.Clear()
        dtToolLck.Columns.Clear()
        ' Tool is class-level, so it is reset here. Otherwise ids from an earlier call would be
        ' appended to the new list.
        Tool = ""

        ' When the option combo is enabled, the user's tools are limited to the selected option
        ' through SubjectId. Otherwise every subject under the course subject and division counts.
        If cboOption.Enabled Then
            ' Users with power id 1 run no tool query, so dtUserLck is not refilled for them by
            ' this method.
            If gLoginUserPowerId <> 1 Then
                ' With an empty list, the NOT IN clause is left out entirely, because an empty IN
                ' list would not be valid SQL.
                If tools = "" Then
                    ' DISTINCT collapses repeated power rows, so each combination of user, course
                    ' subject, division, subject and tool appears once.
                    sqlStr = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & CLng(cboSubject.SelectedValue) & ") And ((USAUserPower.SubjectId) = " & CLng(cboOption.SelectedValue) & ") And ((USAUserPower.DivisionId) = " & CLng(cboDivision.SelectedValue) & "))"
                Else
                    sqlStr = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & CLng(cboSubject.SelectedValue) & ") And ((USAUserPower.SubjectId) = " & CLng(cboOption.SelectedValue) & ") And ((USAUserPower.DivisionId) = " & CLng(cboDivision.SelectedValue) & ") And USAUserPower.ToolId Not in (" & tools & ") )"

                End If


                ' The ToolId column of this result builds the Tool list below.
                dtUserLck = getDataTable(sqlStr, conSchool, Nothing)
            End If
        Else

            If gLoginUserPowerId <> 1 Then
                If tools = "" Then
                    sqlStr = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & CLng(cboSubject.SelectedValue) & ") And ((USAUserPower.DivisionId) = " & CLng(cboDivision.SelectedValue) & "))"
                Else
                    ' Without the option filter, the same ToolId can come back once per SubjectId,
                    ' because DISTINCT covers all five selected columns. Tool may then repeat an
                    ' id.
                    sqlStr = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & CLng(cboSubject.SelectedValue) & ") And ((USAUserPower.DivisionId) = " & CLng(cboDivision.SelectedValue) & ") And USAUserPower.ToolId Not in (" & tools & ") )"
                End If


                ' This result feeds Tool below, just as in the option branch.
                dtUserLck = getDataTable(sqlStr, conSchool, Nothing)
            End If

        End If

        ' Tool ends up listing the tools this user holds powers for, minus the finalised ones.
        ' statusTool keeps a copy of it for later use.
        If dtUserLck.Rows.Count > 0 Then
            ' Walks the user's tool rows in query order.
            For Ctr As Integer = 0 To dtUserLck.Rows.Count - 1
                If Not IsDBNull(dtUserLck.Rows(Ctr)("ToolId")) Then
                    ' The same comma-joining rule as the tools list: one id gives "5" and two give
                    ' "5,8". Null ToolIds are left out.
                    Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(Ctr)("ToolId").ToString()
                End If
            Next
        End If
        statusTool = Tool
        ' When Tool is empty, getToolDetails gets the same empty argument as dtToolsFinalUser on
        ' 160, so the two row counts compared below come from identical calls.
        If Tool = "" Then
            dtToolLck = getToolDetails(Nothing, "")
        Else

            ' With a non-empty list, getToolDetails receives the ids of the user's open tools.
            ' Each returned row's CourseSubjectTrialToolId is later matched against dtTools and
            ' dtCriterias to flag which tools may be written.
            dtToolLck = getToolDetails(Nothing, Tool)

        End If
        ' With an empty list argument, the returned row count stands for every tool. The
        ' comparisons below rely on this.
        dtToolsFinalUser = getToolDetails(Nothing, "")

        If gLoginUserPowerId <> 1 Then
            ' Delete is offered only when the user's open tools cover as many tools as the full
            ' list. Users with power id 1 keep whatever state the button already had.
            If dtToolLck.Rows.Count = dtToolsFinalUser.Rows.Count Then
                ' isActionAvailable checks the delete right for this form caption and action, so
                ' even a full tool match can leave Delete disabled.
                btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Else
                ' When some tools are finalised or not held by the user, Delete is disabled
                ' regardless of the user's rights.
                btnDelete.Enabled = False
            End If
        End If

        ' status stays 0 unless the grid fill below completes. It is set to 1 only at 819.
        status = 0

        ' A new dialog is created on each call.
        ofd = New OpenFileDialog
        ofd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        ' The filter offers only .xlsx workbooks.
        ofd.Filter = "Excel files (*.xlsx)|*.xlsx"
        ' The new cell is only a placeholder. Each use first reassigns comboDatagrid by casting a
        ' grid cell, so writes through it land in the grid.
        Dim comboDatagrid As New DataGridViewComboBoxCell
        ' On cancel nothing is read. The Tool lists, status and Delete state set above stay as
        ' they are.
        If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' When validReplace returns False, Excel is never started and the grid is left as it
            ' was.
            If validReplace() Then
                ' Starts an Excel instance through COM interop and keeps it in a class-level
                ' field. clearExcelObjects releases it, together with the workbook and sheet, on
                ' the paths that reach it.
                appXL = New Microsoft.Office.Interop.Excel.Application
                ' Opens the chosen file. appXL.Sheets below refers to the active workbook, which
                ' is the one just opened.
                wbXl = appXL.Workbooks.Open(ofd.FileName)


                ' Counts the sheets as they are enumerated so that the second one can be picked.
                Dim counter As Integer = 0

                ' Only the second sheet of the workbook is read. If the workbook has fewer than
                ' two sheets, wsXl is not assigned here.
                For Each ws In appXL.Sheets
                    counter += 1
                    If counter = 2 Then
                        ' The sheet is fetched again from wbXl by name, so wsXl refers to a
                        ' worksheet of the opened workbook.
                        wsXl = wbXl.Worksheets(ws.Name)
                        Exit For
                    End If
                Next

                ' When checkValidExcel returns False, no cells are read and control goes straight
                ' to the release at the end of the method.
                If checkValidExcel(wsXl) Then

                    ' When validImport returns False, the Else branch saves the sheet instead of
                    ' filling the grid.
                    If validImport(wsXl) Then

                        ' Grid column for the current criterion or tool, taken from a ColIndex
                        ' field. The sheet column is tracked separately in additionalRow.
                        Dim tmpColIndex As Integer
                        ' GradeId of the dt row matched by grade name.
                        Dim gradeId As Integer
                        ' Sheet row of the student being read.
                        Dim rowCtr As Integer = 0


                        ' Sum of per-tool values for one student. It is reset at the start of each
                        ' sheet row.
                        Dim totalMark As Decimal = 0
                        ' Sum of criterion marks, or of grade points in grade entry, within one
                        ' tool.
                        Dim avgMark As Decimal = 0
                        ' Tool or student average after getTwoDecimals. It is kept apart from
                        ' pointEquiv so that rounding up for the grade lookup does not change the
                        ' value shown.
                        Dim pointEqui As Decimal = 0

                        ' Set to 1 when any criterion of the current tool contributes a value.
                        Dim finalRow As Integer
                        ' Set to 1 when any tool of the current student contributes a value.
                        Dim totalRow As Integer
                        ' Holds ourRound's result as text. The text is concatenated into the dt
                        ' percentage filter.
                        Dim percentage As String

                        ' This runs before any dt.Select lookup below, which use dt as the grade
                        ' table with its GradePoint, GradeName and percentage ranges.
                        getGrade(Nothing)

                        ' When the user's open tools match every tool, all columns are taken from
                        ' the sheet. Otherwise only tools marked ToolLck = 1 are read from the
                        ' sheet, and the other tools keep their existing grid values, which still
                        ' count toward the averages and totals.
                        If dtToolsFinalUser.Rows.Count = dtToolLck.Rows.Count Then
                            With dgvCriteriaMarkEntry
                                ' Student data starts on sheet row 7 and runs to the used-range
                                ' row count.
                                For rowCtr = 7 To wsXl.UsedRange.Rows.Count
                                    ' Sheet column 3, which is column C, is the first mark column.
                                    ' Columns to its left are not read by this loop.
                                    additionalRow = 3
                                    ' Both flags and totalMark are reset for each student, so no
                                    ' value carries over from the row above.
                                    totalRow = 0

                                    totalMark = 0

                                    ' Tools are walked in dtTools order, and criteria in the order
                                    ' dtCriterias.Select returns them. The sheet columns are
                                    ' consumed in that same sequence.
                                    For toolRow = 0 To dtTools.Rows.Count - 1
                                        finalRow = 0
                                        avgMark = 0
                                        ' A tool id of -1 marks a tool with no criteria. Its
                                        ' single column is read straight from the sheet and added
                                        ' to the total without any averaging.
                                        If dtTools.Rows(toolRow)("CourseSubjectTrialToolId") <> -1 Then

                                            ' The filter is built by concatenation, so the
                                            ' CourseSubjectTrialToolId is inserted as a bare
                                            ' number.
                                            listRows = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(toolRow)("CourseSubjectTrialToolId"))
                                            ' Assigning Nothing to a Decimal sets it to 0, so the
                                            ' average accumulator starts from zero for each tool.
                                            avgMark = Nothing
                                            ' A tool with no criteria rows gets nothing written,
                                            ' and the sheet column does not move for it.
                                            If listRows.Count > 0 Then
                                                For ctr = 0 To listRows.Count - 1
                                                    ' Criteria rows with id -1 are skipped without
                                                    ' moving to the next sheet column, so they have no
                                                    ' column in the workbook.
                                                    If listRows(ctr)("CourseSubjectToolCriteriaId") <> -1 Then


                                                        ' ColIndex maps the criterion to its grid column.
                                                        ' The sheet column comes from additionalRow instead.
                                                        tmpColIndex = listRows(ctr)("ColIndex")


                                                        ' The second argument to Cells is the sheet column.
                                                        ' It starts at 3 for each student row and moves one
                                                        ' place per criterion or criterion-less tool, so the
                                                        ' sheet columns must follow the same order as
                                                        ' dtTools and dtCriterias.
                                                        If wsXl.Cells(rowCtr, additionalRow).value IsNot Nothing Then


                                                            ' An entryMethod of "M" means numeric marks are
                                                            ' imported. Any other value treats the grid cell as
                                                            ' a grade combo.
                                                            If entryMethod = "M" Then
                                                                ' Sheet row rowCtr maps to grid row rowCtr - 4, so
                                                                ' sheet row 7 fills grid row 3. Val reads only the
                                                                ' leading number, so "12abc" gives 12 and
                                                                ' non-numeric text gives 0.
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Val(wsXl.Cells(rowCtr, additionalRow).value)


                                                                ' Outside part 1, each criterion also gets its own
                                                                ' GradeId and GradeName in the two cells to its
                                                                ' right.
                                                                If cboPart.Tag <> gcnstPart1Id Then
                                                                    pointEquiv = Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                                    ' The mark is rounded up to a whole grade point, and
                                                                    ' zero is treated as 1. For example, 3.25 becomes 4,
                                                                    ' 3.00 stays 3, and 0 becomes 1. The result must
                                                                    ' equal a GradePoint exactly, or no grade is
                                                                    ' written.
                                                                    If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                                        pointEquiv = Int(pointEquiv) + 1
                                                                    End If
                                                                    ' dt.Select returns every grade row with that
                                                                    ' GradePoint, and the first one is used. With no
                                                                    ' match, the two grade cells keep whatever they held
                                                                    ' before.
                                                                    listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                                    If listRowsTool.Count > 0 Then

                                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = listRowsTool(0)("GradeId")
                                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = listRowsTool(0)("GradeName")

                                                                    End If
                                                                End If

                                                                ' The average adds the raw mark, not the rounded
                                                                ' pointEquiv. For example, 3.25 contributes 3.25
                                                                ' even though its grade came from point 4.
                                                                avgMark = avgMark + Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                                finalRow = 1
                                                            Else
                                                                ' The grid cell is cast to DataGridViewComboBoxCell.
                                                                ' Its Value is set to a GradeId, not to the grade
                                                                ' name.
                                                                comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                                ' The sheet text, passed through strSQL, is matched
                                                                ' against GradeName, and the first matching row is
                                                                ' used.
                                                                listRowsTool = dt.Select("GradeName=" & strSQL(wsXl.Cells(rowCtr, additionalRow).value))
                                                                If listRowsTool.Count > 0 Then
                                                                    gradeId = listRowsTool(0)("GradeId")
                                                                    comboDatagrid.Value = gradeId
                                                                    ' Grade entry averages the GradePoint of each
                                                                    ' matched grade rather than a typed mark.
                                                                    avgMark = avgMark + Val(listRowsTool(0)("GradePoint"))

                                                                    finalRow = 1
                                                                Else
                                                                    ' -99999 marks a grade name that does not match any
                                                                    ' row in dt. It leaves the combo without a grade and
                                                                    ' adds nothing to the average.
                                                                    comboDatagrid.Value = -99999

                                                                End If


                                                            End If
                                                        Else
                                                            ' In part 1, a blank criterion clears only the mark
                                                            ' cell, because no grade cells are kept per
                                                            ' criterion in that part.
                                                            If cboPart.Tag = gcnstPart1Id Then

                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing

                                                            Else
                                                                If entryMethod = "M" Then
                                                                    ' Outside part 1 in mark entry, the mark and both of
                                                                    ' its grade cells are cleared together.
                                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing
                                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = Nothing
                                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = Nothing

                                                                Else
                                                                    ' In grade entry, a blank criterion sets the combo
                                                                    ' to -99999, just like an unmatched name.
                                                                    comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                                    comboDatagrid.Value = -99999

                                                                End If

                                                            End If
                                                        End If

                                                        ' additionalRow advances only inside the id check,
                                                        ' so criteria with id -1 take no sheet column.
                                                        additionalRow = additionalRow + 1


                                                    End If


                                                Next
                                                ' finalRow is 1 only if at least one criterion of
                                                ' this tool gave a mark or a matched grade.
                                                ' Otherwise the tool's average and grade cells are
                                                ' cleared.
                                                If finalRow = 1 Then
                                                    ' The last criteria row for the tool gives the
                                                    ' column where its average is written.
                                                    tmpColIndex = listRows(listRows.Count - 1)("ColIndex")
                                                    ' Records that this student has at least one tool
                                                    ' value, which allows the totals below to be
                                                    ' written.
                                                    totalRow = 1
                                                    ' In part 1, the tool cell holds the rounded sum of
                                                    ' its criteria, not their mean. That sum is what
                                                    ' goes into the student total.
                                                    If cboPart.Tag = gcnstPart1Id Then

                                                        ' For example, criteria marks 4.5 and 3 give 7.50.
                                                        ' That value is written to the tool cell and added
                                                        ' to totalMark.
                                                        avgMark = getTwoDecimals(avgMark)
                                                        totalMark = totalMark + avgMark

                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = avgMark
                                                    Else
                                                        If entryMethod = "M" Then
                                                            ' The divisor is the number of criteria rows for
                                                            ' this tool minus one, because the last row of the
                                                            ' list holds the average column rather than a
                                                            ' criterion. Every criterion is counted, even when
                                                            ' it is blank. For example, criteria marks 4, 5 and
                                                            ' blank with the average row give a count of 4 and a
                                                            ' divisor of 3, so 9 / 3 = 3.00. This assumes each
                                                            ' tool has exactly one such extra row at the end of
                                                            ' its list.
                                                            pointEqui = (avgMark / (listRows.Count - 1))
                                                            pointEqui = getTwoDecimals(pointEqui)
                                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = pointEqui
                                                            totalMark = totalMark + pointEqui
                                                            ' The average is copied so that rounding up does not
                                                            ' change the value already written to the grid. For
                                                            ' example, 2.33 is shown, while pointEquiv becomes 3
                                                            ' for the grade lookup.
                                                            pointEquiv = pointEqui
                                                            If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                                pointEquiv = Int(pointEquiv) + 1
                                                            End If
                                                            ' GradeId and GradeName go into the two cells after
                                                            ' the tool's average column.
                                                            listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                            If listRowsTool.Count > 0 Then
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = listRowsTool(0)("GradeId")
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = listRowsTool(0)("GradeName")
                                                            End If

                                                        Else
                                                            ' In grade entry, avgMark holds summed GradePoints,
                                                            ' so this is the mean grade point. It is used for
                                                            ' the total and the grade lookup but is not shown.
                                                            ' For example, points 3, 4 and 4 over a divisor of 3
                                                            ' give 3.67, which rounds up to grade point 4.
                                                            pointEqui = (avgMark / (listRows.Count - 1))
                                                            pointEqui = getTwoDecimals(pointEqui)
                                                            ' The mean grade point, not a mark, is what adds to
                                                            ' the student total in grade entry.
                                                            totalMark = totalMark + pointEqui
                                                            pointEquiv = pointEqui
                                                            If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                                pointEquiv = Int(pointEquiv) + 1
                                                            End If
                                                            listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                            If listRowsTool.Count > 0 Then
                                                                ' In grade entry, this tool's cell holds the
                                                                ' GradeName and the next cell holds the GradeId.
                                                                ' This is the reverse of mark entry, which uses +1
                                                                ' for GradeId and +2 for GradeName.
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = listRowsTool(0)("GradeName")
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = listRowsTool(0)("GradeId")
                                                            End If
                                                        End If


                                                    End If
                                                Else
                                                    ' Even when no criterion gave data, the tool's
                                                    ' summary cells are located from the last criteria
                                                    ' row and cleared.
                                                    tmpColIndex = listRows(listRows.Count - 1)("ColIndex")
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing
                                                    ' In this branch, mark entry outside part 1 also
                                                    ' clears the GradeId and GradeName cells. The other
                                                    ' branch clears the next cell, which holds the
                                                    ' GradeId in grade entry.
                                                    If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = Nothing
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = Nothing

                                                    Else
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = Nothing

                                                    End If
                                                End If

                                            End If
                                        Else
                                            ' A criterion-less tool has its own ColIndex in
                                            ' dtTools.
                                            tmpColIndex = dtTools.Rows(toolRow)("ColIndex")
                                            If wsXl.Cells(rowCtr, additionalRow).value IsNot Nothing Then


                                                If entryMethod = "M" Then
                                                    ' The sheet value is written directly as the tool
                                                    ' mark.
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                    If cboPart.Tag <> gcnstPart1Id Then
                                                        pointEquiv = Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                        If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                            pointEquiv = Int(pointEquiv) + 1
                                                        End If
                                                        listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                        If listRowsTool.Count > 0 Then
                                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = listRowsTool(0)("GradeId")
                                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = listRowsTool(0)("GradeName")
                                                        End If
                                                    End If

                                                    ' The raw mark is added to the student total with no
                                                    ' per-tool averaging.
                                                    totalMark = totalMark + Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                    totalRow = 1
                                                Else


                                                    comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                    listRowsTool = dt.Select("GradeName=" & strSQL(wsXl.Cells(rowCtr, additionalRow).value))
                                                    If listRowsTool.Count > 0 Then
                                                        gradeId = listRowsTool(0)("GradeId")
                                                        comboDatagrid.Value = gradeId
                                                        ' The matched GradePoint counts toward the student
                                                        ' total.
                                                        totalMark = totalMark + Val(listRowsTool(0)("GradePoint"))
                                                        totalRow = 1
                                                    Else


                                                        comboDatagrid.Value = -99999

                                                    End If
                                                End If

                                            Else
                                                ' A blank cell clears the mark, and outside part 1
                                                ' also the two grade cells. In grade entry the combo
                                                ' is set to -99999.
                                                If entryMethod = "M" Then
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing

                                                    If cboPart.Tag <> gcnstPart1Id Then
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = Nothing
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = Nothing
                                                    End If
                                                Else
                                                    comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                    comboDatagrid.Value = -99999
                                                End If
                                            End If
                                            ' Each criterion-less tool takes exactly one sheet
                                            ' column, whether that column is blank or not.
                                            additionalRow = additionalRow + 1

                                        End If

                                    Next
                                    ' totalRow is set only when at least one tool produced a
                                    ' value. A student row with nothing imported has all four
                                    ' total cells cleared.
                                    If totalRow = 1 Then
                                        If cboPart.Tag = gcnstPart1Id Then
                                            ' Total columns follow colIndex: +1 total or point
                                            ' average, +2 percentage, +3 GradeId, +4 GradeName.
                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 1).Value = getTwoDecimals(totalMark)
                                            ' The percentage is the total over the maximum mark
                                            ' typed in txtMaxMark, passed through ourRound. For
                                            ' example, 72.5 out of 80 gives 90.625 before
                                            ' rounding. The grade is the dt row whose
                                            ' MinPercentage to MaxPercentage range, inclusive at
                                            ' both ends, contains it.
                                            percentage = ourRound((totalMark / txtMaxMark.Text) * 100)
                                            ' The rounded percentage is shown in the cell after
                                            ' the total.
                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 2).Value = percentage
                                            ' Because percentage is text, its value is spliced
                                            ' into the filter exactly as ourRound formatted it.
                                            listRowsTool = dt.Select("MinPercentage<=" & percentage & " AND MaxPercentage>=" & percentage)
                                            If listRowsTool.Count > 0 Then
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = listRowsTool(0)("GradeId")
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = listRowsTool(0)("GradeName")
                                            End If

                                        Else
                                            If entryMethod = "M" Then
                                                ' The overall point average divides by every row in
                                                ' dtTools, so a tool with no data counts as zero.
                                                ' For example, 3 tools scoring 4, 3 and nothing give
                                                ' 7 / 3 = 2.33, which rounds up to grade point 3.
                                                pointEqui = (totalMark / dtTools.Rows.Count)
                                                pointEqui = getTwoDecimals(pointEqui)
                                                pointEquiv = pointEqui
                                                ' The point average goes into the total column,
                                                ' where part 1 shows the raw total.
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 1).Value = pointEqui
                                                ' Outside part 1 there is no percentage, so that
                                                ' cell is cleared.
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 2).Value = Nothing
                                                If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                    pointEquiv = Int(pointEquiv) + 1
                                                End If
                                                ' The rounded-up point selects the overall grade. In
                                                ' mark entry, a missing match leaves the earlier
                                                ' grade cells unchanged.
                                                listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                If listRowsTool.Count > 0 Then
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = listRowsTool(0)("GradeId")
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = listRowsTool(0)("GradeName")
                                                End If

                                            Else
                                                ' In grade entry the point average is computed but
                                                ' not shown. Only the grade cells receive a result.
                                                pointEqui = (totalMark / dtTools.Rows.Count)
                                                pointEqui = getTwoDecimals(pointEqui)
                                                pointEquiv = pointEqui
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 1).Value = Nothing
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 2).Value = Nothing
                                                If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                    pointEquiv = Int(pointEquiv) + 1
                                                End If

                                                listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                If listRowsTool.Count > 0 Then


                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = listRowsTool(0)("GradeId")
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = listRowsTool(0)("GradeName")
                                                Else
                                                    ' In grade entry, an unmatched point clears the
                                                    ' overall grade cells instead of leaving the earlier
                                                    ' values.
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = Nothing
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = Nothing

                                                End If
                                            End If
                                        End If

                                    Else
                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 1).Value = Nothing
                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 2).Value = Nothing
                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = Nothing
                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = Nothing
                                    End If
                                Next
                            End With
                        Else
                            ' listStalk plays the same role that listRows has in the other path.
                            Dim listStalk() As DataRow

                            ' The ToolLck columns are added once and then recomputed on every
                            ' import from the current dtToolLck. A value of 1 means the tool is
                            ' open to this user.
                            If Not dtTools.Columns.Contains("ToolLck") Then
                                ' The column is added with no type, so it defaults to String. The
                                ' later comparisons with 1 rely on Visual Basic's implicit
                                ' conversion.
                                dtTools.Columns.Add("ToolLck")
                            End If
                            If Not dtCriterias.Columns.Contains("ToolLck") Then
                                dtCriterias.Columns.Add("ToolLck")
                            End If

                            ' Each criteria row is flagged when its tool appears in dtToolLck.
                            ' Tool rows get the same flag on 492.
                            For cr = 0 To dtCriterias.Rows.Count - 1
                                ' Every row starts at 0, so a tool that was open during an earlier
                                ' import but is not open now is flagged as closed.
                                dtCriterias.Rows(cr)("ToolLck") = 0
                                For ct = 0 To dtToolLck.Rows.Count - 1
                                    ' This is a nested scan. Each criteria row is compared with
                                    ' every dtToolLck row, so the work grows with both counts.
                                    If dtToolLck.Rows(ct)("CourseSubjectTrialToolId") = dtCriterias.Rows(cr)("CourseSubjectTrialToolId") Then
                                        dtCriterias.Rows(cr)("ToolLck") = 1
                                    End If
                                Next
                            Next

                            For cr = 0 To dtTools.Rows.Count - 1
                                ' Tool rows are reset and flagged the same way as the criteria
                                ' rows above.
                                dtTools.Rows(cr)("ToolLck") = 0
                                For ct = 0 To dtToolLck.Rows.Count - 1
                                    If dtToolLck.Rows(ct)("CourseSubjectTrialToolId") = dtTools.Rows(cr)("CourseSubjectTrialToolId") Then
                                        dtTools.Rows(cr)("ToolLck") = 1
                                    End If
                                Next
                            Next

                            With dgvCriteriaMarkEntry

                                ' This walks the same sheet rows as the other path. Only the
                                ' handling of closed tools differs.
                                For rowCtr = 7 To wsXl.UsedRange.Rows.Count
                                    additionalRow = 3
                                    totalRow = 0

                                    totalMark = 0

                                    For toolRow = 0 To dtTools.Rows.Count - 1
                                        finalRow = 0
                                        avgMark = 0
                                        If dtTools.Rows(toolRow)("CourseSubjectTrialToolId") <> -1 Then

                                            listStalk = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(toolRow)("CourseSubjectTrialToolId"))
                                            avgMark = Nothing
                                            If listStalk.Count > 0 Then
                                                For ctr = 0 To listStalk.Count - 1
                                                    If listStalk(ctr)("CourseSubjectToolCriteriaId") <> -1 Then


                                                        ' The grid column is needed for closed tools as
                                                        ' well, because their existing values are read from
                                                        ' it.
                                                        tmpColIndex = listStalk(ctr)("ColIndex")


                                                        ' For tools not open to this user, the sheet cell is
                                                        ' not read at all. The column still moves forward at
                                                        ' 601, which keeps the later columns lined up with
                                                        ' the sheet.
                                                        If listStalk(ctr)("ToolLck") = 1 Then
                                                            ' Open criteria are handled exactly as in the path
                                                            ' where every tool is open.
                                                            If wsXl.Cells(rowCtr, additionalRow).value IsNot Nothing Then

                                                                If entryMethod = "M" Then


                                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Val(wsXl.Cells(rowCtr, additionalRow).value)


                                                                    If cboPart.Tag <> gcnstPart1Id Then
                                                                        pointEquiv = Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                                        If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                                            pointEquiv = Int(pointEquiv) + 1
                                                                        End If
                                                                        listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                                        If listRowsTool.Count > 0 Then
                                                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = listRowsTool(0)("GradeId")
                                                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = listRowsTool(0)("GradeName")
                                                                        End If
                                                                    End If

                                                                    avgMark = avgMark + Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                                    finalRow = 1
                                                                Else
                                                                    comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                                    listRowsTool = dt.Select("GradeName=" & strSQL(wsXl.Cells(rowCtr, additionalRow).value))
                                                                    If listRowsTool.Count > 0 Then
                                                                        gradeId = listRowsTool(0)("GradeId")
                                                                        comboDatagrid.Value = gradeId
                                                                        avgMark = avgMark + Val(listRowsTool(0)("GradePoint"))
                                                                        finalRow = 1
                                                                    Else


                                                                        comboDatagrid.Value = -99999

                                                                    End If

                                                                End If
                                                            Else
                                                                If cboPart.Tag = gcnstPart1Id Then

                                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing

                                                                Else
                                                                    If entryMethod = "M" Then
                                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing
                                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = Nothing
                                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = Nothing
                                                                    Else
                                                                        comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                                        comboDatagrid.Value = -99999
                                                                    End If
                                                                End If
                                                            End If
                                                        Else
                                                            ' For a tool the user cannot write to, the value
                                                            ' already in the grid is used in the average. A mark
                                                            ' counts only when the cell is not empty.
                                                            If entryMethod = "M" Then
                                                                If dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value <> "" Then
                                                                    ' The existing grid mark is added as it is, through
                                                                    ' Val.
                                                                    avgMark = avgMark + Val(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value)
                                                                    finalRow = 1
                                                                End If
                                                            Else
                                                                comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)


                                                                ' -99999 is the value meaning no grade in a combo
                                                                ' cell. The lookup uses the displayed text because
                                                                ' Value holds a GradeId, not a name.
                                                                If comboDatagrid.Value <> -99999 AndAlso comboDatagrid.Value IsNot Nothing Then
                                                                    listRowsTool = dt.Select("GradeName=" & strSQL(comboDatagrid.EditedFormattedValue.ToString()))
                                                                    If listRowsTool.Count > 0 Then

                                                                        gradeId = listRowsTool(0)("GradeId")
                                                                        ' The GradeId found is written back to the combo
                                                                        ' Value.
                                                                        comboDatagrid.Value = gradeId
                                                                        avgMark = avgMark + Val(listRowsTool(0)("GradePoint"))
                                                                        finalRow = 1
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        additionalRow = additionalRow + 1


                                                    End If


                                                Next
                                                ' The summary below matches the other path but works
                                                ' on listStalk, so open and closed criteria both
                                                ' feed the tool average.
                                                If finalRow = 1 Then
                                                    tmpColIndex = listStalk(listStalk.Count - 1)("ColIndex")
                                                    totalRow = 1
                                                    If cboPart.Tag = gcnstPart1Id Then

                                                        avgMark = getTwoDecimals(avgMark)
                                                        totalMark = totalMark + avgMark
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = avgMark

                                                    Else
                                                        If entryMethod = "M" Then

                                                            ' The divisor again counts the trailing average row
                                                            ' of listStalk, as in the other path.
                                                            pointEqui = (avgMark / (listStalk.Count - 1))
                                                            pointEqui = getTwoDecimals(pointEqui)
                                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = pointEqui
                                                            totalMark = totalMark + pointEqui

                                                            pointEquiv = pointEqui
                                                            If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                                pointEquiv = Int(pointEquiv) + 1
                                                            End If
                                                            listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                            If listRowsTool.Count > 0 Then
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = listRowsTool(0)("GradeId")
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = listRowsTool(0)("GradeName")
                                                            End If
                                                        Else
                                                            pointEqui = (avgMark / (listStalk.Count - 1))
                                                            pointEqui = getTwoDecimals(pointEqui)
                                                            totalMark = totalMark + pointEqui

                                                            pointEquiv = pointEqui
                                                            If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                                pointEquiv = Int(pointEquiv) + 1
                                                            End If
                                                            listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                            If listRowsTool.Count > 0 Then
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = listRowsTool(0)("GradeName")
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = listRowsTool(0)("GradeId")
                                                            End If
                                                        End If


                                                    End If
                                                Else
                                                    ' When no criterion of the tool contributed, its
                                                    ' summary cells are cleared even for a closed tool.
                                                    tmpColIndex = listStalk(listStalk.Count - 1)("ColIndex")
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing
                                                    If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = Nothing
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = Nothing

                                                    Else
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = Nothing

                                                    End If
                                                End If

                                            End If
                                        Else
                                            tmpColIndex = dtTools.Rows(toolRow)("ColIndex")

                                            ' A ToolLck of 1, set earlier, means this
                                            ' criterion-less tool is open, so its sheet column is
                                            ' read.
                                            If dtTools.Rows(toolRow)("ToolLck") = 1 Then
                                                If wsXl.Cells(rowCtr, additionalRow).value IsNot Nothing Then

                                                    If entryMethod = "M" Then

                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Val(wsXl.Cells(rowCtr, additionalRow).value)


                                                        If cboPart.Tag <> gcnstPart1Id Then
                                                            pointEquiv = Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                            If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                                pointEquiv = Int(pointEquiv) + 1
                                                            End If
                                                            listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                            If listRowsTool.Count > 0 Then
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = listRowsTool(0)("GradeId")
                                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = listRowsTool(0)("GradeName")
                                                            End If
                                                        End If
                                                        totalMark = totalMark + Val(wsXl.Cells(rowCtr, additionalRow).value)
                                                        totalRow = 1

                                                    Else
                                                        comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                        listRowsTool = dt.Select("GradeName=" & strSQL(wsXl.Cells(rowCtr, additionalRow).value))

                                                        If listRowsTool.Count > 0 Then
                                                            gradeId = listRowsTool(0)("GradeId")
                                                            comboDatagrid.Value = gradeId
                                                            totalMark = totalMark + Val(listRowsTool(0)("GradePoint"))
                                                            totalRow = 1
                                                        Else


                                                            comboDatagrid.Value = -99999

                                                        End If
                                                    End If


                                                Else
                                                    If entryMethod = "M" Then
                                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value = Nothing

                                                        If cboPart.Tag <> gcnstPart1Id Then
                                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 1).Value = Nothing
                                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex + 2).Value = Nothing
                                                        End If
                                                    Else
                                                        comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                        comboDatagrid.Value = -99999
                                                    End If
                                                End If
                                            Else
                                                ' A tool-level cell outside the user's tools adds to
                                                ' the total only when it already holds a value.
                                                If dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value IsNot Nothing Then

                                                    If entryMethod = "M" Then

                                                        ' The closed tool's existing grid mark is added to
                                                        ' the total.
                                                        totalMark = totalMark + Val(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex).Value)
                                                        totalRow = 1
                                                    Else
                                                        comboDatagrid = CType(dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(tmpColIndex), DataGridViewComboBoxCell)
                                                        If comboDatagrid.Value IsNot Nothing Then


                                                            ' The combo value is used as a GradeName in the
                                                            ' filter, and only a matching row adds its
                                                            ' GradePoint.
                                                            listRowsTool = dt.Select("GradeName=" & strSQL(comboDatagrid.Value))
                                                            If listRowsTool.Count > 0 Then
                                                                gradeId = listRowsTool(0)("GradeId")
                                                                comboDatagrid.Value = gradeId
                                                                totalMark = totalMark + Val(listRowsTool(0)("GradePoint"))
                                                                totalRow = 1
                                                            End If
                                                        End If
                                                    End If
                                                End If


                                            End If
                                            ' Closed tools still consume one sheet column, which
                                            ' keeps the later columns aligned.
                                            additionalRow = additionalRow + 1

                                        End If

                                    Next
                                    ' Totals are written with the same column offsets and rules as
                                    ' in the other path.
                                    If totalRow = 1 Then
                                        If cboPart.Tag = gcnstPart1Id Then
                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 1).Value = getTwoDecimals(totalMark)
                                            percentage = ourRound((totalMark / txtMaxMark.Text) * 100)
                                            dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 2).Value = percentage
                                            listRowsTool = dt.Select("MinPercentage<=" & percentage & " AND MaxPercentage>=" & percentage)
                                            If listRowsTool.Count > 0 Then
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = listRowsTool(0)("GradeId")
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = listRowsTool(0)("GradeName")

                                            End If

                                        Else
                                            If entryMethod = "M" Then
                                                ' The divisor is every tool in dtTools, open or
                                                ' closed.
                                                pointEqui = (totalMark / dtTools.Rows.Count)
                                                pointEqui = getTwoDecimals(pointEqui)
                                                pointEquiv = pointEqui
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 1).Value = pointEqui
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 2).Value = Nothing
                                                If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                    pointEquiv = Int(pointEquiv) + 1
                                                End If
                                                listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                If listRowsTool.Count > 0 Then
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = listRowsTool(0)("GradeId")
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = listRowsTool(0)("GradeName")
                                                End If

                                            Else
                                                pointEqui = (totalMark / dtTools.Rows.Count)
                                                pointEqui = getTwoDecimals(pointEqui)
                                                pointEquiv = pointEqui
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 1).Value = Nothing
                                                dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 2).Value = Nothing
                                                If pointEquiv = 0 Or ((pointEquiv - Int(pointEquiv)) > 0) Then
                                                    pointEquiv = Int(pointEquiv) + 1
                                                End If

                                                listRowsTool = dt.Select("GradePoint =" & pointEquiv)
                                                If listRowsTool.Count > 0 Then


                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = listRowsTool(0)("GradeId")
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = listRowsTool(0)("GradeName")
                                                Else
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = Nothing
                                                    dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = Nothing

                                                End If
                                            End If
                                        End If

                                    Else

                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 1).Value = Nothing
                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 2).Value = Nothing
                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 3).Value = Nothing
                                        dgvCriteriaMarkEntry.Rows(rowCtr - 4).Cells(colIndex + 4).Value = Nothing
                                    End If

                                Next
                            End With

                        End If

                        ' This flags the grid as changed so the imported values are treated as
                        ' edits to be saved.
                        valueChanged = True
                        ' status is not declared in this method, so its value remains visible
                        ' after Import returns.
                        status = 1
                    Else
                        ' With DisplayAlerts False, Excel shows no prompts, such as an overwrite
                        ' confirmation, during the SaveAs below.
                        appXL.DisplayAlerts = False
                        ' From here, any runtime error in this method jumps to L0 instead of being
                        ' raised. The save below writes the sheet that validImport just examined
                        ' back over the chosen file.
                        On Error GoTo L0
                        ' The target is the same path that was opened.
                        wsXl.SaveAs(ofd.FileName)
                        Call clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value, Nothing)
L0:
                        ' Only error 1004 from SaveAs reaches the message below. When SaveAs
                        ' succeeds, Err.Number is 0, so the method exits here; the workbook was
                        ' already released on the line above, which keeps it from being released
                        ' twice at 834. Other errors release it and exit. After a 1004, control
                        ' falls through to the message and then to the release at 834.
                        If Err.Number <> 1004 Then
                            ' For any error other than 1004, the Excel objects are released before
                            ' the method exits.
                            If Err.Number <> 0 Then Call clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value, Nothing)
                            Exit Sub
                        End If
                        ' uMsgE shows the message. Control then continues to the release of the
                        ' Excel objects.
                        uMsgE("To list invalid data, close and import file again.")
                    End If

                End If

                ' The Excel objects are released after a valid import and after a failed save with
                ' error 1004.
                Call clearExcelObjects(appXL, wbXl, wsXl, Nothing, System.Reflection.Missing.Value, Nothing)

            End If
        End If


    End Sub

#End Region

End Class
