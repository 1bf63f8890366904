Partial Public Class frmToolMarkEntry
    Inherits Form


    ''' <summary>
    ''' Saves the marks inside the caller's transaction. For users other than power id 1, it then
    ''' marks lock rows as finalised, working upward from the tool level. Every lookup and command
    ''' takes tranObj, so the header, detail and finalisation writes all belong to one transaction.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDb.OleDbTransaction)
        ' This is cleared first so a value from an earlier save never carries into the lock check
        ' further down, which refreshes it only for users other than power id 1.
        userPowerLock = String.Empty
        getIds(tranObj)
        Dim sql As String
        Dim cmd As OleDb.OleDbCommand
        ' A trialEntryId of -1 means no header row is known yet. The header is then found by
        ' CourseSubjectTrialId and TermId, so each pair maps to one header that later saves reuse
        ' instead of inserting a second one.
        If trialEntryId = -1 Then

            sql = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry
                      WHERE (((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
            ' dt is the form-level field, so this overwrites whatever it held before.
            dt = getDataTable(sql, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                ' If several headers match the pair, the first row returned is used.
                trialEntryId = dt.Rows(0)("TrialEntryId")
            Else
                ' The new id must be assigned before saveTrialMarkEntry runs, because that method
                ' writes trialEntryId into the inserted row.
                trialEntryId = getNewId("TrialEntryId", "USATrialMarkEntry", conSchool, tranObj)
                saveTrialMarkEntry(tranObj)
            End If
        End If
        ' Both child saves run only after either branch has settled trialEntryId, and they run in
        ' this order.
        Call saveTrialMarkentryBy(tranObj)
        Call saveTrialMarkEntryDet(tranObj)
        ' Only a status of 1 triggers the upload update. It receives the same statusTool list that
        ' limits finalising below.
        If status = 1 Then
            Call UpdtUploadMark(tranObj, statusTool)
        End If
        ' Power id 1 skips every lock check and all finalisation. Its marks are saved, but no
        ' Finalised flag changes.
        If gLoginUserPowerId <> 1 Then
            ' The trial, subject and division are read within the same transaction, so the lookup
            ' sees the marks just written.
            userPowerLock = getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, tranObj)
            ' Only a result of "T" calls updateUserPowerFinal. Any other string, including empty,
            ' leaves the lock alone.
            If userPowerLock = "T" Then
                Call updateUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, tranObj)
            End If
            ' With the option combo enabled, the cascade has three levels: tool, then option, then
            ' final. Otherwise tools join the final row directly and the option level is skipped.
            If cboOption.Enabled Then
                ' An empty statusTool finalises every tool of the division and trial. Otherwise
                ' the list is spliced into IN (...), so "3,7" becomes ToolId IN (3,7).
                If statusTool = "" Then
                    ' A tool row is finalised only once its LockDate is on or before the server
                    ' date. The date is written month first with the invariant culture, so the
                    ' #...# literal is read the same way whatever the machine's regional settings.
                    sql = " UPDATE ( (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)  SET  USAUserPowerFinalTool.Finalised = 'Y'
                          Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    ' Each statement gets a new command on conSchool, enlisted in tranObj.
                    cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                    cmd.ExecuteNonQuery()
                    ' The option is finalised only if no tool row for this option is still
                    ' unfinalised. A tool whose lock date is still ahead keeps its flag open,
                    ' which holds back the option and every level above it on this save.
                    If Not isExistingRecord(" ((USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") AND (USAUserPowerFinalTool.Finalised <> 'Y')", tranObj) Then
                        sql = " UPDATE   USAUserPowerFinalOption INNER JOIN
                                USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId  SET  USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalOption.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                        cmd.ExecuteNonQuery()
                        ' This check has no SubjectId filter. The final row therefore waits until
                        ' every option of the division and trial is finalised, not just the
                        ' current one.
                        If Not isExistingRecord(" USAUserPowerFinalOption INNER JOIN
                                              USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId ", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised <> 'Y')", tranObj) Then
                            ' Every sub-subject row must also be finalised before the top row can
                            ' be.
                            If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                                ' The final row carries its own LockDate. Even with every child
                                ' finalised, it stays open until that date is reached.
                                sql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                                cmd.ExecuteNonQuery()
                            End If
                        End If
                    End If
                Else
                    ' This matches the all-tools branch, limited to the ToolIds listed in
                    ' statusTool.
                    sql = " UPDATE ( (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)  SET  USAUserPowerFinalTool.Finalised = 'Y'
                          Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & statusTool & ")) And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                    cmd.ExecuteNonQuery()
                    ' The pending check is also limited to the listed tools. Tools outside
                    ' statusTool that are still open do not hold back the option in this branch.
                    If Not isExistingRecord(" ((USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & statusTool & ")) And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") AND (USAUserPowerFinalTool.Finalised <> 'Y')", tranObj) Then
                        sql = " UPDATE   USAUserPowerFinalOption INNER JOIN
                                USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId  SET  USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalOption.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                        cmd.ExecuteNonQuery()
                        ' As in the all-tools branch, this check spans every option of the
                        ' division and trial.
                        If Not isExistingRecord(" USAUserPowerFinalOption INNER JOIN
                                              USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId ", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised <> 'Y')", tranObj) Then
                            If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                                sql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                                cmd.ExecuteNonQuery()
                            End If
                        End If
                    End If
                End If

            Else
                ' There is no option level here. Tool rows join the final row directly, and a
                ' finished tool level leads straight to the sub-subject check.
                If statusTool = "" Then
                    sql = "  Update   USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                    cmd.ExecuteNonQuery()
                    ' Any unfinalised tool of the division and trial blocks the final row.
                    If Not isExistingRecord(" USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId ", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinalTool.Finalised <> 'Y')", tranObj) Then
                        If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                            sql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y'
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                            cmd.ExecuteNonQuery()
                        End If
                    End If
                Else
                    ' statusTool limits both this update and the pending check below to the listed
                    ' tools.
                    sql = "  Update   USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & statusTool & ")) And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                    cmd.ExecuteNonQuery()
                    ' Only the listed tools are checked, so other open tools of the division and
                    ' trial do not stop the top row from being finalised.
                    If Not isExistingRecord(" USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId ", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & statusTool & ")) AND (USAUserPowerFinalTool.Finalised <> 'Y')", tranObj) Then
                        If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                            sql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y'
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            cmd = New OleDb.OleDbCommand(sql, conSchool, tranObj)
                            cmd.ExecuteNonQuery()
                        End If
                    End If
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Inserts the header row for the current trialEntryId. save calls it only when no header
    ''' exists for the CourseSubjectTrialId and TermId pair, and only after assigning the new id.
    ''' </summary>
    Private Sub saveTrialMarkEntry(ByVal tranObj As OleDb.OleDbTransaction)
        ' ht is a form-level field. It is replaced here so that no key from an earlier call is
        ' added again, since Hashtable.Add throws on a duplicate key.
        ht = New Hashtable
        ' These keys match the column names save queries on USATrialMarkEntry. The stored
        ' CourseSubjectTrialId and TermId are the pair that the lookup in save uses to find this
        ' header later.
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("CourseSubjectTrialId", courseSubjectTrialId)
        ht.Add("CourseSubjectId", cboSubject.SelectedValue)
        ht.Add("TermId", cboTerm.SelectedValue)
        ' The insert uses conSchool and tranObj, so it belongs to the caller's transaction along
        ' with the detail rows saved after it.
        saveRecords("USATrialMarkEntry", ht, "", conSchool, tranObj)
    End Sub

End Class
