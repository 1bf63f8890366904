' Deletes the user-power final, option and tool records for the assessment, term and trial picked
' in the form's combo boxes, across each division id listed in cboDivision.Tag. It first loads the
' locked finals (LockDate set) with any sub-subject rows, and leaves alone every
' trial/subject/division whose final has sub-subject rows. It then makes three passes, over
' dtUsrPwrFnlTool, dtUsrPwrFnlOpt and dtUsrPwrFnl in that order, so that tools go before the
' options that hold them and options before their finals. Every query and delete runs on conSchool
' and joins tranObj when one is given, so the caller can commit or roll back the whole unlock as
' one unit.
Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' tranObj may be Nothing; each command below is then built without a transaction, otherwise it
    ''' is enlisted in tranObj.
    ''' </summary>
    Private Sub Unlock(tranObj As OleDb.OleDbTransaction)
        Dim usrPwrFnlCmd As New OleDb.OleDbCommand
        Dim sqlStr As String
        ' Tag holds a comma list of division ids, e.g. "3,5" gives {"3","5"}; the same Tag text is
        ' also pasted into the IN (...) of the lookup query below.
        Dim Divisions() As String = cboDivision.Tag.ToString.Split(",")
        Dim ht As Hashtable
        Dim finalId, finalOptionId, finalToolId As Integer
        Dim dtLocFin As DataTable
        sqlStr = ""

        ' One row per division id, so each pass below handles every source row once per division;
        ' with "3,5" each row is processed twice.
        Dim Div As New DataTable
        Div.Columns.Add("DivisionId")
        For Each str As String In Divisions
            Div.Rows.Add(str)

        Next

        dtLocFin = New DataTable
        ' Collects the locked finals for the chosen assessment, term, trial and divisions; the
        ' LEFT JOIN keeps finals without sub-subjects, leaving FinalSubSubjectId null for them.
        sqlStr = "SELECT USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinal.FinalId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.LockDate, USAUserPowerFinalSubSubject.FinalSubSubjectId
                   FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) LEFT JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    WHERE (((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUserPowerFinal.DivisionId) In (" & cboDivision.Tag & ")) AND ((USAUserPowerFinal.LockDate) Is Not Null))"
        ' dtLocFin is only read through Select in the three passes, to decide which finals must be
        ' skipped.
        dtLocFin = getDataTable(sqlStr, conSchool, tranObj)

        ' First pass, removing the individual tool rows listed in dtUsrPwrFnlTool.
        If dtUsrPwrFnlTool.Rows.Count > 0 Then

            ht = New Hashtable
            'Delete Tools
            For i As Integer = 0 To dtUsrPwrFnlTool.Rows.Count - 1
                For k As Integer = 0 To Div.Rows.Count - 1
                    ' All ids are reset to -1 for each division so an id found for an earlier row
                    ' or division is never reused; -1 means not found.
                    finalId = -1 : finalOptionId = -1 : finalToolId = -1
                    ' A zero count means this trial, subject and division has no locked final with
                    ' sub-subject rows, so its records may be removed.
                    If dtLocFin.Select("CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectTrialId") & " And CourseSubjectId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectId") & " And DivisionId=" & Div.Rows(k).Item("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then


                        'Find the Final Id
                        sqlStr = "SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectId") & ") AND (DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectTrialId") & ")"

                        ' A command on a connection with a pending OleDb transaction must carry
                        ' that transaction, hence the two ways of building it.
                        If tranObj Is Nothing Then
                            usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                        Else
                            usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                        End If

                        ' ExecuteScalar gives Nothing when the query returns no row, in which case
                        ' finalId stays -1 and nothing below runs.
                        If usrPwrFnlCmd.ExecuteScalar IsNot Nothing Then
                            finalId = usrPwrFnlCmd.ExecuteScalar
                        End If

                        'Find Final Option Id
                        If Not IsDBNull(dtUsrPwrFnlTool.Rows(i).Item("SubjectId")) Then

                            ' Rows with a SubjectId reach their tool through the option for that
                            ' subject: first the FinalOptionId, then the tool under both the final
                            ' and that option.
                            If finalId <> -1 Then

                                sqlStr = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectTrialId") & ") AND (USAUserPowerFinalOption.FinalId = " & finalId & ") AND (USAUserPowerFinalOption.SubjectId = " & dtUsrPwrFnlTool.Rows(i)("SubjectId") & ")"

                                If tranObj Is Nothing Then
                                    usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                                Else
                                    usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                                End If

                                ' Without a matching option the tool is not searched for, so
                                ' finalToolId stays -1 and no delete happens.
                                If usrPwrFnlCmd.ExecuteScalar IsNot Nothing Then
                                    finalOptionId = usrPwrFnlCmd.ExecuteScalar
                                    sqlStr = "SELECT USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE        (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinalTool.ToolId = " & dtUsrPwrFnlTool.Rows(i)("ToolId") & ") AND (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectTrialId") & ")"

                                    If tranObj Is Nothing Then
                                        usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                                    Else
                                        usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                                    End If
                                    If usrPwrFnlCmd.ExecuteScalar IsNot Nothing Then
                                        finalToolId = usrPwrFnlCmd.ExecuteScalar
                                    End If
                                End If
                            End If

                        Else
                            ' Rows without a SubjectId match the tool by FinalId and ToolId alone,
                            ' whatever option it sits under.
                            If finalId <> -1 Then

                                sqlStr = "SELECT   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinalTool.ToolId = " & dtUsrPwrFnlTool.Rows(i)("ToolId") & ") AND (USAUserPowerFinal.DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i)("CourseSubjectTrialId") & ")"

                                If tranObj Is Nothing Then
                                    usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                                Else
                                    usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                                End If
                                If usrPwrFnlCmd.ExecuteScalar IsNot Nothing Then
                                    finalToolId = usrPwrFnlCmd.ExecuteScalar
                                End If

                            End If
                        End If

                        ' Deletes one tool row by its id; only reached when the whole chain of
                        ' lookups found a match.
                        If finalToolId <> -1 Then
                            deleteRecords("USAUserPowerFinalTool", "FinalToolId=" & finalToolId, conSchool, tranObj)
                        End If
                    End If
                    ' The tools pass adds nothing to ht; clearing keeps it empty for each
                    ' division.
                    ht.Clear()
                Next
            Next
        End If

        ' Second pass, removing options; it runs after the tools pass so that its check for
        ' remaining tools sees the tools already deleted.
        If dtUsrPwrFnlOpt.Rows.Count > 0 Then
            ht = New Hashtable
            'Delete Options
            For i As Integer = 0 To dtUsrPwrFnlOpt.Rows.Count - 1
                For k As Integer = 0 To Div.Rows.Count - 1
                    ' Reset per division as in the tools pass.
                    finalId = -1 : finalOptionId = -1

                    ' Same skip rule as the tools pass, applied to the option row's trial, subject
                    ' and division.
                    If dtLocFin.Select("CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(i)("CourseSubjectTrialId") & " And CourseSubjectId = " & dtUsrPwrFnlOpt.Rows(i)("CourseSubjectId") & " And DivisionId=" & Div.Rows(k).Item("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then

                        'Find the Final Id
                        sqlStr = "SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & dtUsrPwrFnlOpt.Rows(i)("CourseSubjectId") & ") AND (DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(i)("CourseSubjectTrialId") & ")"

                        If tranObj Is Nothing Then
                            usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                        Else
                            usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                        End If

                        If usrPwrFnlCmd.ExecuteScalar IsNot Nothing Then
                            finalId = usrPwrFnlCmd.ExecuteScalar
                        End If


                        ' The option is found by the final and the row's SubjectId; when either
                        ' lookup fails finalOptionId stays -1 and the option is kept.
                        If finalId <> -1 Then
                            sqlStr = "SELECT USAUserPowerFinalOption.FinalOptionId
                                    FROM USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId
                                    WHERE (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlOpt.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(i)("CourseSubjectTrialId") & ") AND (USAUserPowerFinalOption.FinalId = " & finalId & ") AND (USAUserPowerFinalOption.SubjectId = " & dtUsrPwrFnlOpt.Rows(i)("SubjectId") & ")"

                            If tranObj Is Nothing Then
                                usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                            Else
                                usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                            End If

                            If usrPwrFnlCmd.ExecuteScalar IsNot Nothing Then
                                finalOptionId = usrPwrFnlCmd.ExecuteScalar

                            End If
                        End If
                        If finalOptionId <> -1 Then
                            ' When tools were listed for removal, the option is deleted only if
                            ' the tools pass left no tool under it; any remaining tool keeps it.
                            If dtUsrPwrFnlTool.Rows.Count > 0 Then

                                If isExistingRecord("USAUserPowerFinalTool ", "FinalOptionId=" & finalOptionId, tranObj) = False Then
                                    deleteRecords("USAUserPowerFinalOption", "FinalOptionId=" & finalOptionId, conSchool, tranObj)
                                End If

                            Else
                                ' With no tool list, every tool under this final and option is
                                ' deleted first, then the option itself, so no tool is left
                                ' pointing at a removed option.
                                sqlStr = "delete USAUserPowerFinalTool.*  FROM  USAUserPowerFinalTool INNER JOIN
                                           USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE        (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlOpt.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(i)("CourseSubjectTrialId") & ")"

                                If tranObj Is Nothing Then
                                    usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                                Else
                                    usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                                End If

                                usrPwrFnlCmd.ExecuteNonQuery()
                                deleteRecords("USAUserPowerFinalOption", "FinalOptionId=" & finalOptionId, conSchool, tranObj)

                            End If
                        End If
                    End If
                    ' Reset for the next division, as in the tools pass.
                    ht.Clear()
                Next
            Next
        End If
        ' Third pass, removing the finals themselves once their tools and options have been
        ' handled by the passes above.
        If dtUsrPwrFnl.Rows.Count > 0 Then
            ht = New Hashtable
            For i As Integer = 0 To dtUsrPwrFnl.Rows.Count - 1
                For k As Integer = 0 To Div.Rows.Count - 1
                    ' Only finalId is needed here; reset so a final found for an earlier division
                    ' is not deleted again.
                    finalId = -1

                    ' Same skip rule: a final that has locked sub-subject rows is never touched.
                    If dtLocFin.Select("CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & " And CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & " And DivisionId=" & Div.Rows(k).Item("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then

                        ' Hashtable.Add throws on a key already present, so the Clear at the end
                        ' of each division iteration is what lets this Add succeed every time.
                        ht.Add("DivisionId", Div.Rows(k).Item("DivisionId"))
                        'Find the Final Id
                        sqlStr = "SELECT  FinalId
                                  FROM   USAUserPowerFinal
                                  WHERE (CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND (DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ")"

                        If tranObj Is Nothing Then
                            usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                        Else
                            usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                        End If

                        If usrPwrFnlCmd.ExecuteScalar IsNot Nothing Then
                            finalId = usrPwrFnlCmd.ExecuteScalar
                        End If
                        ' Nothing is deleted when no final matches the row's subject, trial and
                        ' division.
                        If finalId <> -1 Then
                            ' With a tool list, the final goes only when no tool and no option
                            ' rows still refer to it after the first two passes.
                            If dtUsrPwrFnlTool.Rows.Count > 0 Then

                                If isExistingRecord("USAUserPowerFinalTool ", "FinalId=" & finalId, tranObj) = False AndAlso isExistingRecord("USAUserPowerFinalOption ", "FinalId=" & finalId, tranObj) = False Then
                                    deleteRecords("USAUserPowerFinal", "FinalId=" & finalId, conSchool, tranObj)

                                End If
                            Else

                                ' When the row's Option value is 1, only tools whose option has
                                ' SubjectId equal to that value are removed, found through the
                                ' option-to-tool and final-to-option RIGHT JOINs.
                                If dtUsrPwrFnl.Rows(i)("Option") = 1 Then
                                    sqlStr = "DELETE USAUserPowerFinalTool.*
                                            FROM USAUserPowerFinal RIGHT JOIN (USAUserPowerFinalOption RIGHT JOIN USAUserPowerFinalTool ON USAUserPowerFinalOption.FinalOptionId = USAUserPowerFinalTool.FinalOptionId) ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId
                                            WHERE        (USAUserPowerFinalTool.FinalId = " & finalId & ") And  ((USAUserPowerFinalOption.SubjectId)=" & dtUsrPwrFnl.Rows(i)("Option") & ") AND (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ")"

                                    If tranObj Is Nothing Then
                                        usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                                    Else
                                        usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                                    End If

                                    usrPwrFnlCmd.ExecuteNonQuery()

                                Else
                                    ' Any other Option value removes every tool under this final
                                    ' for the row's subject, division and trial.
                                    sqlStr = "delete   USAUserPowerFinalTool.*
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & Div.Rows(k).Item("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ")"

                                    If tranObj Is Nothing Then
                                        usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool)
                                    Else
                                        usrPwrFnlCmd = New OleDb.OleDbCommand(sqlStr, conSchool, tranObj)
                                    End If
                                    usrPwrFnlCmd.ExecuteNonQuery()
                                End If
                                ' The final is deleted only if no option row still refers to it;
                                ' an option left behind keeps the final.
                                If isExistingRecord("USAUserPowerFinalOption ", "FinalId=" & finalId, tranObj) = False Then
                                    deleteRecords("USAUserPowerFinal", "FinalId=" & finalId, conSchool, tranObj)
                                End If

                            End If

                        End If
                    End If

                    ' Empties ht so the DivisionId Add above does not hit a duplicate key on the
                    ' next division.
                    ht.Clear()
                Next
            Next

        End If
    End Sub
End Class
