' Saves a criteria mark entry for the chosen course-subject trial, term, subject and division
' inside the OleDb transaction the caller passes in. For users whose power id is not 1, it then
' pushes the 'Finalised' flag upward through the tool, option, sub-subject and final lock tables.
' save first makes sure a USATrialMarkEntry header exists, then writes the entry-by rows and calls
' saveTrialMarkEntryDet, which walks the grid and saves or deletes each student's detail rows.
' Every statement here runs on conSchool under tranObj. State such as trialEntryId, statusTool and
' userPowerLock lives in form fields rather than being passed as arguments.
Imports System.Data.OleDb

Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Runs every step in a fixed order: header, entry-by rows, detail rows, upload-mark update,
    ''' then finalisation. The later steps depend on trialEntryId, which is settled at the start.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDb.OleDbTransaction)
        ' Cleared on each save so a lock result from an earlier save cannot steer this one,
        ' including for power id 1, which never reads it.
        userPowerLock = String.Empty
        ' getIds runs before trialEntryId is tested, so the test below sees the ids it leaves
        ' behind.
        Call getIds(tranObj)
        Dim strsql As String
        ' -1 marks a form that has no header id yet. A header for this trial and term may already
        ' be in the table, so it is looked up before a new one is created, which avoids a second
        ' header for the same pair.
        If trialEntryId = -1 Then
            strsql = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry
                      WHERE (((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
            dt = getDataTable(strsql, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                trialEntryId = dt.Rows(0).Item("TrialEntryId")
            Else
                ' A new id is drawn and the header row is written only when the lookup found
                ' nothing.
                trialEntryId = getNewId("TrialEntryId", "USATrialMarkEntry", conSchool, tranObj)
                Call saveTrialMarkEntry(tranObj)
            End If
        End If
        ' These calls come after the header step because the rows they write hang off
        ' trialEntryId.
        Call saveTrialMarkentryBy(tranObj)
        Call saveTrialMarkEntryDet(tranObj)
        ' Only status 1 triggers the upload-mark update, and statusTool is handed on with it.
        If status = 1 Then
            Call UpdtUploadMark(tranObj, statusTool)
        End If
        ' Users with power id 1 skip all lock and finalisation handling below. Their marks are
        ' saved but nothing is marked Finalised.
        If gLoginUserPowerId <> 1 Then
            userPowerLock = getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, tranObj)
            ' The final-power update runs only when getUserPowerFinal returns exactly "T".
            If userPowerLock = "T" Then
                updateUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, tranObj)
            End If
            ' An enabled option box selects the path whose joins and filters also go through
            ' USAUserPowerFinalOption by the chosen option subject. Otherwise tools are matched
            ' straight against USAUserPowerFinal.
            If cboOption.Enabled Then
                ' An empty statusTool finalises every tool for this division and trial. A
                ' non-empty one is spliced raw into an IN (...) list, so it must already be a
                ' comma-separated list of numeric ToolIds.
                If statusTool = "" Then
                    ' The server date is written as an Access #MM/dd/yyyy# literal with the
                    ' invariant culture, so the month always comes first whatever the machine
                    ' locale. Only rows whose LockDate has passed are set to 'Y'.
                    strsql = " UPDATE ( (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)  SET  USAUserPowerFinalTool.Finalised = 'Y'
                          Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                    Dim cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                    cmdobj.ExecuteNonQuery()
                    ' Finalisation climbs one level only when isExistingRecord returns False for
                    ' rows still not 'Y'. For example, if two tools match and one has a future
                    ' LockDate, the update above leaves it unset, the check finds it, and the
                    ' option stays open. Under SQL comparison rules, a NULL Finalised does not
                    ' satisfy <> 'Y', so it does not block.
                    If Not isExistingRecord(" ((USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") AND (USAUserPowerFinalTool.Finalised <> 'Y')", tranObj) Then
                        ' The option row is updated for the chosen subject only and is still held
                        ' back by its own LockDate.
                        strsql = " UPDATE   USAUserPowerFinalOption INNER JOIN
                                USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId  SET  USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                        cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                        cmdobj.ExecuteNonQuery()
                        ' This check drops the option filter, so every option of this division and
                        ' trial must be 'Y' before the final row can move.
                        If Not isExistingRecord(" USAUserPowerFinalOption INNER JOIN
                                              USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId ", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised <> 'Y')", tranObj) Then
                            ' Sub-subject rows must also all be 'Y'. Nothing in this method sets
                            ' them, so they must already be finalised.
                            If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                                ' The top-level final row gets 'Y' only after all lower checks
                                ' pass, and only once its own LockDate has passed.
                                strsql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y'
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                                cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                                cmdobj.ExecuteNonQuery()
                            End If
                        End If
                    End If
                Else
                    ' Same as the empty-statusTool branch, except only the tools listed in
                    ' statusTool are set to 'Y'.
                    strsql = " UPDATE ( (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)  SET  USAUserPowerFinalTool.Finalised = 'Y'
                          Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & statusTool & ")) And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                    Dim cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                    cmdobj.ExecuteNonQuery()
                    ' The check is limited to the listed tools, so tools outside statusTool do not
                    ' stop the option from being finalised.
                    If Not isExistingRecord(" ((USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & statusTool & ")) And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") AND (USAUserPowerFinalTool.Finalised <> 'Y')", tranObj) Then
                        strsql = " UPDATE   USAUserPowerFinalOption INNER JOIN
                                USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId  SET  USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                        cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                        cmdobj.ExecuteNonQuery()
                        If Not isExistingRecord(" USAUserPowerFinalOption INNER JOIN
                                              USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId ", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised <> 'Y')", tranObj) Then
                            If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                                strsql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y'
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                                cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                                cmdobj.ExecuteNonQuery()
                            End If
                        End If
                    End If
                End If
            Else
                ' With no option in play, tools join straight to USAUserPowerFinal and the option
                ' level is skipped. Sub-subjects are still checked before the final row moves.
                If statusTool = "" Then
                    strsql = "  Update   USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                    Dim cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                    cmdobj.ExecuteNonQuery()
                    ' The final row may move only if isExistingRecord finds no tool row for this
                    ' division and trial that is still not 'Y'.
                    If Not isExistingRecord(" USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId ", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinalTool.Finalised <> 'Y')", tranObj) Then
                        If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                            strsql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y'
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                            cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                            cmdobj.ExecuteNonQuery()
                        End If
                    End If
                Else
                    ' Only the tools listed in statusTool are finalised here, and the check below
                    ' is limited to the same list.
                    strsql = "  Update   USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & statusTool & ")) And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                    Dim cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                    cmdobj.ExecuteNonQuery()
                    If Not isExistingRecord(" USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId ", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & statusTool & ")) AND (USAUserPowerFinalTool.Finalised <> 'Y')", tranObj) Then
                        If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                            strsql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y'
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & ""
                            cmdobj = New OleDbCommand(strsql, conSchool, tranObj)
                            cmdobj.ExecuteNonQuery()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings the stored detail rows in line with the grid, one student row at a time. A row with
    ''' marks is saved, and a previously saved row whose marks were cleared is deleted along with
    ''' its child rows.
    ''' </summary>
    Private Sub saveTrialMarkEntryDet(ByVal tranObj As OleDb.OleDbTransaction)
        ' The tool-entry details are loaded once, before the loop, and filtered in memory for each
        ' row. This gives the ToolEntryDetIds needed to delete criteria rows.
        dtToolEntry = getToolMarkDetails(tranObj)
        With Me.dgvCriteriaMarkEntry
            Dim j As Integer

            ' Grid rows 0 to 2 are skipped, and student data starts at row 3. A grid with three or
            ' fewer rows saves nothing.
            For i As Integer = 3 To .Rows.Count - 1
                ' Rows with no admission number are ignored entirely. They are neither saved nor
                ' deleted.
                If .Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                    ' A value in the cell after colIndex counts as a mark, and the whole row is
                    ' saved.
                    If .Rows(i).Cells(colIndex + 1).Value IsNot Nothing Then
                        Call saveTrialDetails(i, tranObj)
                    ElseIf entryMethod = "G" AndAlso .Rows(i).Cells(colIndex + 3).Value IsNot Nothing Then
                        Call saveTrialDetails(i, tranObj)
                    ' No data, but a stored TrialEntryDetId other than -1 means the row was saved
                    ' before and is now cleared, so its records are removed.
                    ElseIf .Rows(i).Cells(cxTrialEntryDetId).Value <> -1 Then
                        Dim dr4() As DataRow
                        ' The id is concatenated into a DataTable filter expression, which selects
                        ' every tool-entry row for this trial detail.
                        dr4 = dtToolEntry.Select("TrialEntryDetId=" & .Rows(i).Cells(cxTrialEntryDetId).Value & "")
                        For j = 0 To dr4.Count - 1
                            ' Criteria rows are deleted before tool rows, and tool rows before the
                            ' trial detail row. Children go first so no remaining row refers to a
                            ' removed parent.
                            deleteRecords("USACriteriaMarkEntryDet", "ToolEntryDetId=" & dr4(j)("ToolEntryDetId"), conSchool, tranObj)
                        Next
                        deleteRecords("USAToolMarkEntryDet", "TrialEntryDetId=" & .Rows(i).Cells(cxTrialEntryDetId).Value, conSchool, tranObj)
                        deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" & .Rows(i).Cells(cxTrialEntryDetId).Value, conSchool, tranObj)
                    End If
                End If
            Next
        End With
    End Sub

End Class
