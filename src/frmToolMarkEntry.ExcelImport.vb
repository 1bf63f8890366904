' Imports marks from the second worksheet of a chosen .xlsx workbook into dgvToolMarkEntry,
' limited by the tools the signed-in user may still enter. For users whose gLoginUserPowerId is
' not 1, it first queries the USAUserPower tables to build comma-separated ToolId lists: finalised
' tools whose lock date has passed (strTool), then the user's own tools minus those (Tool, copied
' to statusTool). The resulting dtToolLck is compared with the unfiltered dtToolCount to decide
' whether Delete is enabled and whether every tool column is overwritten from the sheet or only
' the flagged ones. After checkValidExcel and validImport pass, each sheet row from 6 onward fills
' one grid row in one of three layouts, and totals, averages and grades are looked up in dt after
' getGrade runs. The Excel objects held in appXL, wbXl and wsXl are released through
' clearExcelObjects on each path that opened them.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class frmToolMarkEntry
    Inherits Form
    Implements IObserver

    ''' <summary>
    ''' Runs its lookups on conSchool through ExecuteScalar and getDataTable, then the file dialog,
    ''' then the grid fill, so the form's combos, courseSubjectTrialId, txtMaxMark and colIndex must
    ''' already describe the grid being filled.
    ''' </summary>
    Private Sub Import()
        ' Collects the ToolIds of finalised tools whose lock date has passed, as a comma list used
        ' later in NOT IN filters to leave those tools out of the user's list.
        Dim strTool As String = ""
        Dim dtToolLists As New DataTable
        Dim dtToolCount As New DataTable
        Dim strSQL = String.Empty
        ' -1 means no matching FinalId or FinalOptionId was found; the later steps run only when a
        ' lookup replaced it.
        Dim intUserPowerId As Integer = -1
        Dim intUserPowerCSTPOP As Integer = -1

        ' A user whose gLoginUserPowerId is 1 skips every permission lookup, so strTool and
        ' dtUserLck stay empty and Tool ends up as an empty string.
        If gLoginUserPowerId <> 1 Then

            ' Finds the FinalId of a final record for this trial and division that has a LockDate
            ' set.
            strSQL = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"

            Dim cmd As New OleDbCommand(strSQL, conSchool)
            ' The scalar query is executed once to test for Nothing and again to read the value.
            If cmd.ExecuteScalar IsNot Nothing Then
                intUserPowerId = cmd.ExecuteScalar
            End If

            If intUserPowerId <> -1 Then

                ' Only checks whether any sub-subject row exists for the FinalId; tools are
                ' gathered only when none does.
                strSQL = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & intUserPowerId & "))"

                cmd = New OleDbCommand(strSQL, conSchool)
                If cmd.ExecuteScalar Is Nothing Then
                    ' With the option combo enabled, tools are narrowed to the FinalOptionId for
                    ' the selected option; otherwise all tools of the FinalId are taken.
                    If cboOption.Enabled = True Then

                        strSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & intUserPowerId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                        cmd = New OleDbCommand(strSQL, conSchool)

                        If cmd.ExecuteScalar IsNot Nothing Then
                            intUserPowerCSTPOP = cmd.ExecuteScalar
                            If intUserPowerCSTPOP <> -1 Then
                                ' Keeps only tools marked Finalised = 'Y' whose LockDate is on or
                                ' before the server date, written as a #MM/dd/yyyy# literal in
                                ' invariant culture so the month-first order does not depend on
                                ' the PC's regional settings.
                                strSQL = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & intUserPowerId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & intUserPowerCSTPOP & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                dtToolLists = getDataTable(strSQL, conSchool, Nothing)
                            End If
                        End If
                    Else

                        ' Same tool filter as the option branch but without the FinalOptionId
                        ' condition.
                        strSQL = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & intUserPowerId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <=" & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        dtToolLists = getDataTable(strSQL, conSchool, Nothing)
                    End If
                End If
            End If
        End If

        ' Joins non-null ToolIds with commas and no leading comma, e.g. rows with ToolId 3, null
        ' and 7 give "3,7".
        If dtToolLists.Rows.Count > 0 Then
            For intRWORD As Integer = 0 To dtToolLists.Rows.Count - 1
                If Not IsDBNull(dtToolLists.Rows(intRWORD).Item("ToolId")) Then
                    strTool &= If(strTool = "", String.Empty, ",") & dtToolLists.Rows(intRWORD).Item("ToolId").ToString
                End If
            Next
        End If

        ' Resets the shared tables and Tool so nothing from an earlier import carries over, which
        ' matters for the power-1 path where no query refills them.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""

        ' The four user queries differ in two ways: whether SubjectId must match the selected
        ' option, and whether strTool is excluded; an empty strTool gets its own query because NOT
        ' IN would otherwise have nothing inside its brackets.
        If cboOption.Enabled = True Then
            If gLoginUserPowerId <> 1 Then
                If strTool = "" Then

                    ' All tools assigned to this user for the subject, option and division.
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                    dtUserLck = getDataTable(strSQL, conSchool, Nothing)

                Else

                    ' The same as above, but skipping the tools listed in strTool.
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & strTool & ") )"
                    dtUserLck = getDataTable(strSQL, conSchool, Nothing)

                End If
            End If
        Else
            If gLoginUserPowerId <> 1 Then
                If strTool = "" Then

                    ' Without an option, SubjectId is not filtered, so rows for every option of
                    ' the subject are taken.
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                    dtUserLck = getDataTable(strSQL, conSchool, Nothing)

                Else

                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & strTool & ") )"
                    dtUserLck = getDataTable(strSQL, conSchool, Nothing)

                End If
            End If
        End If


        ' Builds Tool the same way as strTool, e.g. user rows with ToolId 2 and 5 give "2,5".
        If dtUserLck.Rows.Count > 0 Then
            For intRWORD As Integer = 0 To dtUserLck.Rows.Count - 1
                If Not IsDBNull(dtUserLck.Rows(intRWORD).Item("ToolId")) Then
                    Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(intRWORD).Item("ToolId").ToString
                End If
            Next
        End If

        ' statusTool keeps this list for use outside this method.
        statusTool = Tool
        ' An empty Tool passes an empty filter argument to getCourseSubjectTrialTools; otherwise
        ' the user's ToolId list is passed.
        If Tool = "" Then
            dtToolLck = getCourseSubjectTrialTools(Nothing, "")
        Else
            dtToolLck = getCourseSubjectTrialTools(Nothing, Tool)
        End If


        ' dtToolCount is loaded with the same empty filter and serves as the full list of tool
        ' columns that the grid lays out.
        dtToolCount = getCourseSubjectTrialTools(Nothing, "")

        If gLoginUserPowerId <> 1 Then
            ' Delete is offered, subject to isActionAvailable, only when the user's tool list has
            ' as many rows as the full list; power-1 users keep the button state set elsewhere.
            If dtToolLck.Rows.Count = dtToolCount.Rows.Count Then
                btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Else
                btnDelete.Enabled = False
            End If
        End If

        ' Clmn will hold the grid column each tool occupies and ToolLck a 1 when the tool is also
        ' in dtToolLck; both are added with the default String type, so values assigned later are
        ' kept as text.
        dtToolCount.Columns.Add("Clmn")
        dtToolCount.Columns.Add("ToolLck")

        'Open XL file
        status = 0
        Dim od As New OpenFileDialog
        od.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        od.Filter = "Excel files (*.xlsx)|*.xlsx"
        ' AndAlso means validReplace is asked only after the user picks a file; cancelling either
        ' one exits before Excel is started.
        If od.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso validReplace() Then
            appXL = New Excel.Application
            wbXl = appXL.Workbooks.Open(od.FileName)
            Dim count As Integer = 0
            ' Counts through the sheets to reach the second one, so the first sheet is never read;
            ' with a single sheet the loop ends without assigning wsXl, which keeps its previous
            ' value.
            For Each sheet As Object In appXL.Sheets()
                count += 1
                If count = 2 Then
                    wsXl = wbXl.Worksheets(sheet.Name)
                    Exit For
                End If
            Next
        Else
            Exit Sub
        End If

        ' A failing checkValidExcel skips straight to the final cleanup, while a failing
        ' validImport goes to the save-back branch below.
        If checkValidExcel(wsXl) Then
            If validImport(wsXl) Then
                ' Called before any dt.Select below, which read MinPercentage, MaxPercentage,
                ' GradePoint, GradeId and GradeName from dt.
                getGrade(Nothing)
                Dim drMark() As DataRow
                Dim intCol As Integer
                Dim intItem As Integer
                Dim strRS As String
                Dim decTotalMark As Decimal
                Dim decMark As Decimal
                Dim intGradeId As Integer
                Dim intStack As Integer

                ' Equal counts mean every tool column is written from the sheet; otherwise only
                ' columns whose tool is flagged in dtToolLck take sheet values, and the rest keep
                ' their grid values but still count toward totals.
                If dtToolCount.Rows.Count = dtToolLck.Rows.Count Then
                    'lock tool
                    With dgvToolMarkEntry
                        intItem = 0
                        ' Sheet data starts at row 6 and maps to grid row intRow - 4, so sheet row
                        ' 6 fills grid row 2 and sheet row 7 fills grid row 3.
                        For intRow As Integer = 6 To wsXl.UsedRange.Rows.Count
                            ' Three layouts: for the part whose Tag equals gcnstPart1Id, sheet
                            ' column 3 is attendance and marks start at column 4 with one grid
                            ' column each; with entryMethod "M" marks start at sheet column 3 and
                            ' each tool uses three grid columns; otherwise the sheet holds grade
                            ' names, one combo cell per tool.
                            If cboPart.Tag = gcnstPart1Id Then

                                ' The raw attendance value is copied first and then replaced by a
                                ' normalised "A" or "P".
                                .Rows(intRow - 4).Cells(4).Value = wsXl.Cells(intRow, 3).value
                                'Set Absent row
                                If wsXl.Cells(intRow, 3).value = "A" Or wsXl.Cells(intRow, 3).value = "a" Then
                                    .Rows(intRow - 4).Cells(4).Value = "A"
                                    .Rows(intRow - 4).Cells(4).Style.ForeColor = Color.Red
                                    ' An absent row clears and locks grid columns 5 through
                                    ' colIndex and blanks the four summary columns after them.
                                    For intRW As Integer = 5 To colIndex
                                        .Rows(intRow - 4).Cells(intRW).ReadOnly = True
                                        .Rows(intRow - 4).Cells(intRW).Value = Nothing
                                    Next
                                    .Rows(intRow - 4).Cells(colIndex + 1).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                Else
                                    .Rows(intRow - 4).Cells(4).Value = "P"
                                    .Rows(intRow - 4).Cells(4).Style.ForeColor = Color.Green
                                    intCol = 5
                                    decTotalMark = 0
                                    intItem = 0
                                    ' Sheet column 4 goes to grid column 5, column 5 to grid
                                    ' column 6, and so on up to the last used column.
                                    For intColumn As Integer = 4 To wsXl.UsedRange.Columns.Count
                                        .Rows(intRow - 4).Cells(intCol).ReadOnly = False
                                        ' Empty sheet cells clear the grid cell and add nothing;
                                        ' intItem becomes 1 once any mark is found, so summary
                                        ' columns are filled only for rows with at least one mark.
                                        If wsXl.Cells(intRow, intColumn).value IsNot Nothing Then
                                            'exists
                                            .Rows(intRow - 4).Cells(intCol).Value = Val(wsXl.Cells(intRow, intColumn).value)
                                            decTotalMark += Val(wsXl.Cells(intRow, intColumn).value)
                                            intItem = 1
                                        Else
                                            .Rows(intRow - 4).Cells(intCol).Value = Nothing
                                        End If
                                        intCol = intCol + 1
                                    Next

                                    ' Percentage is total over txtMaxMark times 100, rounded by
                                    ' ourRound; e.g. a total of 36 against a maximum of 50 gives
                                    ' 72.
                                    If intItem = 1 Then
                                        'total score
                                        .Rows(intRow - 4).Cells(colIndex + 1).Value = getTwoDecimals(decTotalMark)
                                        'score percentage
                                        strRS = ourRound(CDbl(decTotalMark) / CDbl(txtMaxMark.Text) * 100)
                                        .Rows(intRow - 4).Cells(colIndex + 2).Value = strRS

                                        ' Picks the grade band whose MinPercentage to
                                        ' MaxPercentage range contains the percentage, e.g. 72
                                        ' matches a 70 to 79 band; with no match the grade cells
                                        ' keep whatever they held.
                                        drMark = dt.Select("MinPercentage<=" & strRS & " AND MaxPercentage>=" & strRS)
                                        If drMark.Count > 0 Then
                                            ' Summary columns hold total at colIndex+1, percentage
                                            ' at colIndex+2, GradeId at colIndex+3 and GradeName
                                            ' at colIndex+4.
                                            .Rows(intRow - 4).Cells(colIndex + 3).Value = drMark(0).Item("GradeId")
                                            .Rows(intRow - 4).Cells(colIndex + 4).Value = drMark(0).Item("GradeName")
                                        End If
                                    Else
                                        .Rows(intRow - 4).Cells(colIndex + 1).Value = Nothing
                                        .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                        .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                        .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                    End If
                                End If
                            ElseIf entryMethod = "M" Then

                                intCol = 5
                                decTotalMark = 0
                                intItem = 0
                                ' Each sheet column advances three grid columns: sheet column 3
                                ' fills grid 5 to 7, column 4 fills grid 8 to 10.
                                For intColumn As Integer = 3 To wsXl.UsedRange.Columns.Count
                                    .Rows(intRow - 4).Cells(intCol).ReadOnly = False
                                    If wsXl.Cells(intRow, intColumn).value IsNot Nothing Then
                                        'exists tool mark
                                        .Rows(intRow - 4).Cells(intCol).Value = Val(wsXl.Cells(intRow, intColumn).value)
                                        'grade
                                        decMark = Val(wsXl.Cells(intRow, intColumn).value)
                                        ' Rounds the mark up to a whole grade point and treats 0
                                        ' as 1, e.g. 2.3 becomes 3, 3 stays 3 and 0 becomes 1,
                                        ' before the GradePoint lookup.
                                        If decMark = 0 Or decMark - Int(decMark) > 0 Then
                                            decMark = Int(decMark) + 1
                                        End If
                                        drMark = dt.Select("GradePoint =" & decMark)
                                        If drMark.Count > 0 Then
                                            ' Per-tool cells take GradeName then GradeId, the
                                            ' reverse of the summary columns' order.
                                            .Rows(intRow - 4).Cells(intCol + 1).Value = drMark(0).Item("GradeName")
                                            .Rows(intRow - 4).Cells(intCol + 2).Value = drMark(0).Item("GradeId")
                                        End If
                                        decTotalMark += Val(wsXl.Cells(intRow, intColumn).value)
                                        intItem = 1
                                    Else
                                        .Rows(intRow - 4).Cells(intCol).Value = Nothing
                                        .Rows(intRow - 4).Cells(intCol + 1).Value = Nothing
                                        .Rows(intRow - 4).Cells(intCol + 2).Value = Nothing
                                    End If
                                    intCol = intCol + 3
                                Next
                                If intItem = 1 Then
                                    'GP
                                    decMark = getTwoDecimals(decTotalMark / (wsXl.UsedRange.Columns.Count - 2))
                                    .Rows(intRow - 4).Cells(colIndex + 1).Value = decMark
                                    ' This layout leaves the percentage column empty.
                                    .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                    'Grade
                                    If decMark = 0 Or decMark - Int(decMark) > 0 Then
                                        decMark = Int(decMark) + 1
                                    End If
                                    drMark = dt.Select("GradePoint=" & decMark)
                                    If drMark.Count > 0 Then
                                        .Rows(intRow - 4).Cells(colIndex + 3).Value = drMark(0).Item("GradeId")
                                        .Rows(intRow - 4).Cells(colIndex + 4).Value = drMark(0).Item("GradeName")
                                    End If
                                Else
                                    .Rows(intRow - 4).Cells(colIndex + 1).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                End If
                            Else
                                ' The new cell is replaced right away by the grid's own cell, so
                                ' each tool column here must hold a DataGridViewComboBoxCell for
                                ' the assignment to succeed.
                                Dim cmbGrd As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
                                'Graded Entry
                                .Rows(intRow - 4).Cells(colIndex + 1).Value = Nothing
                                .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                intCol = 5
                                decTotalMark = 0
                                intItem = 0
                                For intColumn As Integer = 3 To wsXl.UsedRange.Columns.Count
                                    cmbGrd = .Rows(intRow - 4).Cells(intCol)
                                    If wsXl.Cells(intRow, intColumn).value IsNot Nothing Then
                                        ' The sheet text is matched against GradeName after
                                        ' passing through mdlGeneral.strSQL; a match stores the
                                        ' GradeId in the combo and adds its GradePoint to the
                                        ' total.
                                        drMark = dt.Select("GradeName=" & mdlGeneral.strSQL(wsXl.Cells(intRow, intColumn).value))
                                        If drMark.Count > 0 Then
                                            intGradeId = drMark(0).Item("GradeId")
                                            cmbGrd.Value = intGradeId
                                            decTotalMark += Val(drMark(0).Item("GradePoint"))
                                            intItem = 1
                                        Else
                                            ' Unknown grade names and empty cells both set the
                                            ' combo to -99999 and add nothing to the total.
                                            cmbGrd.Value = -99999
                                        End If
                                    Else
                                        cmbGrd.Value = -99999
                                    End If
                                    intCol = intCol + 1
                                Next
                                If intItem = 1 Then
                                    ' Averages grade points over the same tool count as the "M"
                                    ' layout and rounds up the same way, e.g. points 3 and 4 give
                                    ' 3.5, looked up as 4.
                                    decMark = getTwoDecimals(decTotalMark / (wsXl.UsedRange.Columns.Count - 2))
                                    If decMark = 0 Or decMark - Int(decMark) > 0 Then
                                        decMark = Int(decMark) + 1
                                    End If
                                    'Grade
                                    drMark = dt.Select("GradePoint =" & decMark)
                                    If drMark.Count > 0 Then
                                        .Rows(intRow - 4).Cells(colIndex + 3).Value = drMark(0).Item("GradeId")
                                        .Rows(intRow - 4).Cells(colIndex + 4).Value = drMark(0).Item("GradeName")
                                    Else
                                        .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                        .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                    End If
                                Else
                                    .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                End If
                            End If
                        Next
                    End With
                Else
                    'partly locked
                    With dgvToolMarkEntry
                        ' Same three layouts as above, but each tool column is either taken from
                        ' the sheet or kept from the grid, depending on its ToolLck flag.
                        intItem = 0
                        For intRow As Integer = 6 To wsXl.UsedRange.Rows.Count
                            If cboPart.Tag = gcnstPart1Id Then

                                .Rows(intRow - 4).Cells(4).Value = wsXl.Cells(intRow, 3).value
                                'Set Absent row
                                If wsXl.Cells(intRow, 3).value = "A" Or wsXl.Cells(intRow, 3).value = "a" Then
                                    .Rows(intRow - 4).Cells(4).Value = "A"
                                    .Rows(intRow - 4).Cells(4).Style.ForeColor = Color.Red
                                    For intRW As Integer = 5 To colIndex
                                        .Rows(intRow - 4).Cells(intRW).ReadOnly = True
                                        .Rows(intRow - 4).Cells(intRW).Value = Nothing
                                    Next
                                    .Rows(intRow - 4).Cells(colIndex + 1).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                Else
                                    .Rows(intRow - 4).Cells(4).Value = "P"
                                    .Rows(intRow - 4).Cells(4).Style.ForeColor = Color.Green
                                    intCol = 5
                                    decTotalMark = 0
                                    intItem = 0
                                    ' Gives each tool in dtToolCount order its grid column, 5 plus
                                    ' its index, and flags ToolLck = 1 when its
                                    ' CourseSubjectTrialToolId appears in dtToolLck; unmatched
                                    ' rows are not reset here.
                                    For intColumn As Integer = 0 To dtToolCount.Rows.Count - 1
                                        dtToolCount.Rows(intColumn).Item("Clmn") = intCol + intColumn
                                        For intRWLCK As Integer = 0 To dtToolLck.Rows.Count - 1
                                            If dtToolLck.Rows(intRWLCK).Item("CourseSubjectTrialToolId") = dtToolCount.Rows(intColumn).Item("CourseSubjectTrialToolId") Then
                                                dtToolCount.Rows(intColumn).Item("ToolLck") = 1
                                            End If
                                        Next
                                    Next
                                    For intColumn As Integer = 4 To wsXl.UsedRange.Columns.Count

                                        ' Example: tools A, B and C at grid columns 5, 6 and 7
                                        ' with only B flagged: sheet column 5 fills grid 6, while
                                        ' grid 5 and 7 turn read-only and their existing values
                                        ' are added to the total.
                                        If dtToolCount.Select("ToolLck = 1 AND Clmn = " & intCol).Count > 0 Then

                                            .Rows(intRow - 4).Cells(intCol).ReadOnly = False
                                            If wsXl.Cells(intRow, intColumn).value IsNot Nothing Then
                                                'exists
                                                .Rows(intRow - 4).Cells(intCol).Value = Val(wsXl.Cells(intRow, intColumn).value)
                                                decTotalMark += Val(wsXl.Cells(intRow, intColumn).value)
                                                intItem = 1
                                            Else
                                                .Rows(intRow - 4).Cells(intCol).Value = Nothing
                                            End If
                                        Else
                                            .Rows(intRow - 4).Cells(intCol).ReadOnly = True
                                            ' Unflagged columns keep their current grid value,
                                            ' which still feeds the total and sets intItem.
                                            If .Rows(intRow - 4).Cells(intCol).Value IsNot Nothing Then
                                                decTotalMark += Val(.Rows(intRow - 4).Cells(intCol).Value)
                                                intItem = 1
                                            End If
                                        End If
                                        intCol = intCol + 1
                                    Next

                                    If intItem = 1 Then
                                        'total score
                                        .Rows(intRow - 4).Cells(colIndex + 1).Value = getTwoDecimals(decTotalMark)
                                        'score percentage
                                        strRS = ourRound(CDbl(decTotalMark) / CDbl(txtMaxMark.Text) * 100)
                                        .Rows(intRow - 4).Cells(colIndex + 2).Value = strRS
                                        'Grade Id
                                        drMark = dt.Select("MinPercentage<=" & strRS & " AND MaxPercentage>=" & strRS)
                                        If drMark.Count > 0 Then
                                            .Rows(intRow - 4).Cells(colIndex + 3).Value = drMark(0).Item("GradeId")
                                            .Rows(intRow - 4).Cells(colIndex + 4).Value = drMark(0).Item("GradeName")
                                        End If
                                    Else
                                        .Rows(intRow - 4).Cells(colIndex + 1).Value = Nothing
                                        .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                        .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                        .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                    End If
                                End If
                            ElseIf entryMethod = "M" Then
                                intCol = 5
                                decTotalMark = 0
                                intItem = 0
                                intStack = 0


                                ' Tool columns here step by three to match the three-cell layout:
                                ' 5, 8, 11 and so on, with intStack carrying the previous column.
                                For intColumn As Integer = 0 To dtToolCount.Rows.Count - 1
                                    If intColumn = 0 Then
                                        dtToolCount.Rows(intColumn).Item("Clmn") = intCol + intColumn
                                        intStack = intCol + intColumn
                                    Else
                                        dtToolCount.Rows(intColumn).Item("Clmn") = intStack + 3
                                        intStack = intStack + 3
                                    End If

                                    For intRWLCK As Integer = 0 To dtToolLck.Rows.Count - 1
                                        ' Clears the flag before matching; this loop runs only
                                        ' when dtToolLck has rows.
                                        dtToolCount.Rows(intColumn).Item("ToolLck") = 0
                                    Next
                                    For intRWLCK As Integer = 0 To dtToolLck.Rows.Count - 1
                                        If dtToolLck.Rows(intRWLCK).Item("CourseSubjectTrialToolId") = dtToolCount.Rows(intColumn).Item("CourseSubjectTrialToolId") Then
                                            dtToolCount.Rows(intColumn).Item("ToolLck") = 1
                                        End If
                                    Next
                                Next
                                'set unlock
                                For intColumn As Integer = 3 To wsXl.UsedRange.Columns.Count

                                    intStack = 0
                                    ' intStack is reused as a yes/no flag, set to 1 when a flagged
                                    ' tool sits at the current grid column.
                                    For intRWLCK1 As Integer = 0 To dtToolCount.Rows.Count - 1
                                        If (dtToolCount.Rows(intRWLCK1).Item("ToolLck") = 1 And dtToolCount.Rows(intRWLCK1).Item("Clmn") = intCol) Then
                                            intStack = 1
                                        End If
                                    Next

                                    ' Flagged tools take the sheet mark and refresh their grade
                                    ' name and id cells; unflagged ones become read-only and only
                                    ' their existing mark is summed, leaving their grade cells
                                    ' untouched.
                                    If intStack > 0 Then
                                        .Rows(intRow - 4).Cells(intCol).ReadOnly = False
                                        If wsXl.Cells(intRow, intColumn).value IsNot Nothing Then
                                            'exists tool mark
                                            .Rows(intRow - 4).Cells(intCol).Value = Val(wsXl.Cells(intRow, intColumn).value)
                                            'grade
                                            decMark = Val(wsXl.Cells(intRow, intColumn).value)
                                            If decMark = 0 Or decMark - Int(decMark) > 0 Then
                                                decMark = Int(decMark) + 1
                                            End If

                                            drMark = dt.Select("GradePoint =" & decMark)
                                            If drMark.Count > 0 Then
                                                .Rows(intRow - 4).Cells(intCol + 1).Value = drMark(0).Item("GradeName")
                                                .Rows(intRow - 4).Cells(intCol + 2).Value = drMark(0).Item("GradeId")
                                            End If
                                            decTotalMark += Val(wsXl.Cells(intRow, intColumn).value)
                                            intItem = 1
                                        Else
                                            .Rows(intRow - 4).Cells(intCol).Value = Nothing
                                            .Rows(intRow - 4).Cells(intCol + 1).Value = Nothing
                                            .Rows(intRow - 4).Cells(intCol + 2).Value = Nothing
                                        End If
                                    Else
                                        .Rows(intRow - 4).Cells(intCol).ReadOnly = True
                                        If .Rows(intRow - 4).Cells(intCol).Value IsNot Nothing Then
                                            decTotalMark += Val(.Rows(intRow - 4).Cells(intCol).Value)
                                            intItem = 1
                                        End If
                                    End If
                                    intCol = intCol + 3
                                Next
                                If intItem = 1 Then
                                    'GP
                                    decMark = getTwoDecimals(decTotalMark / (wsXl.UsedRange.Columns.Count - 2))
                                    .Rows(intRow - 4).Cells(colIndex + 1).Value = decMark
                                    .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                    'Grade
                                    If decMark = 0 Or decMark - Int(decMark) > 0 Then
                                        decMark = Int(decMark) + 1
                                    End If
                                    drMark = dt.Select("GradePoint=" & decMark)
                                    If drMark.Count > 0 Then
                                        .Rows(intRow - 4).Cells(colIndex + 3).Value = drMark(0).Item("GradeId")
                                        .Rows(intRow - 4).Cells(colIndex + 4).Value = drMark(0).Item("GradeName")
                                    End If
                                Else
                                    .Rows(intRow - 4).Cells(colIndex + 1).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                End If
                            Else
                                Dim cmbGrd As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
                                'Graded Entry
                                .Rows(intRow - 4).Cells(colIndex + 1).Value = Nothing
                                .Rows(intRow - 4).Cells(colIndex + 2).Value = Nothing
                                intCol = 5
                                decTotalMark = 0
                                intItem = 0
                                ' The graded layout uses one column per tool, so each tool sits at
                                ' 5 plus its index.
                                For intColumn As Integer = 0 To dtToolCount.Rows.Count - 1
                                    dtToolCount.Rows(intColumn).Item("Clmn") = intCol + intColumn
                                    For intRWLCK As Integer = 0 To dtToolLck.Rows.Count - 1
                                        dtToolCount.Rows(intColumn).Item("ToolLck") = 0
                                    Next
                                    For intRWLCK As Integer = 0 To dtToolLck.Rows.Count - 1
                                        If dtToolLck.Rows(intRWLCK).Item("CourseSubjectTrialToolId") = dtToolCount.Rows(intColumn).Item("CourseSubjectTrialToolId") Then
                                            dtToolCount.Rows(intColumn).Item("ToolLck") = 1
                                        End If
                                    Next
                                Next
                                For intColumn As Integer = 3 To wsXl.UsedRange.Columns.Count
                                    intStack = 0
                                    For intRWLCK1 As Integer = 0 To dtToolCount.Rows.Count - 1
                                        If (dtToolCount.Rows(intRWLCK1).Item("ToolLck") = 1 And dtToolCount.Rows(intRWLCK1).Item("Clmn") = intCol) Then
                                            intStack = 1
                                        End If
                                    Next
                                    If intStack > 0 Then
                                        ' Flagged tools take the grade name from the sheet, with
                                        ' -99999 for blanks or unknown names.
                                        cmbGrd = .Rows(intRow - 4).Cells(intCol)
                                        If wsXl.Cells(intRow, intColumn).value IsNot Nothing Then

                                            drMark = dt.Select("GradeName=" & mdlGeneral.strSQL(wsXl.Cells(intRow, intColumn).value))
                                            If drMark.Count > 0 Then
                                                intGradeId = drMark(0).Item("GradeId")
                                                cmbGrd.Value = intGradeId
                                                decTotalMark += Val(drMark(0).Item("GradePoint"))
                                                intItem = 1
                                            Else
                                                cmbGrd.Value = -99999
                                            End If
                                        Else
                                            cmbGrd.Value = -99999
                                        End If
                                    Else
                                        ' For unflagged tools the combo's displayed text is
                                        ' matched by GradeName to recover its GradePoint, and its
                                        ' value is set again to the matching GradeId.
                                        cmbGrd = .Rows(intRow - 4).Cells(intCol)
                                        If cmbGrd.Value IsNot Nothing Then
                                            drMark = dt.Select("GradeName=" & mdlGeneral.strSQL(cmbGrd.EditedFormattedValue.ToString))
                                            If drMark.Count > 0 Then
                                                intGradeId = drMark(0).Item("GradeId")
                                                cmbGrd.Value = intGradeId
                                                decTotalMark += Val(drMark(0).Item("GradePoint"))
                                                intItem = 1
                                            End If
                                        End If
                                    End If
                                    intCol = intCol + 1
                                Next
                                If intItem = 1 Then
                                    ' Same averaging and rounding up as the fully-locked graded
                                    ' branch, mixing imported and kept grade points.
                                    decMark = getTwoDecimals(decTotalMark / (wsXl.UsedRange.Columns.Count - 2))
                                    If decMark = 0 Or decMark - Int(decMark) > 0 Then
                                        decMark = Int(decMark) + 1
                                    End If
                                    'Grade
                                    drMark = dt.Select("GradePoint =" & decMark)
                                    If drMark.Count > 0 Then
                                        .Rows(intRow - 4).Cells(colIndex + 3).Value = drMark(0).Item("GradeId")
                                        .Rows(intRow - 4).Cells(colIndex + 4).Value = drMark(0).Item("GradeName")
                                    Else
                                        .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                        .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                    End If
                                Else
                                    .Rows(intRow - 4).Cells(colIndex + 3).Value = Nothing
                                    .Rows(intRow - 4).Cells(colIndex + 4).Value = Nothing
                                End If
                            End If
                        Next
                    End With
                End If
                ' Marks the grid as changed and the import as complete for the rest of the form.
                valueChanged = True
                status = 1
            Else
                'error with file
                Dim fName As Object = Reflection.Missing.Value
                appXL.DisplayAlerts = False
                ' Any error during SaveAs or cleanup jumps to winError; when the save works, the
                ' objects are released and Err.Number is 0 there, so the method exits.
                On Error GoTo winError
                Call wsXl.SaveAs(od.FileName, fName, fName, fName, fName, fName, fName, fName, fName, fName)
                clearExcelObjects(appXL, wbXl, wsXl, Nothing, fName, Nothing)
winError:
                ' An error other than 1004 releases the Excel objects and exits; error 1004 falls
                ' through to the message and then to the final cleanup below.
                If Err.Number <> 1004 Then
                    If Err.Number <> 0 Then clearExcelObjects(appXL, wbXl, wsXl, Nothing, fName, Nothing)
                    Exit Sub
                End If
                uMsgE("To list invalid data, close and import file again.")
            End If
        End If

        ' Final release of the Excel objects after a completed import, a failed checkValidExcel or
        ' the 1004 message.
        Dim fselName As Object = Reflection.Missing.Value
        clearExcelObjects(appXL, wbXl, wsXl, Nothing, fselName, Nothing)
    End Sub

End Class
