' Changes Finalised from 'Y' to 'T' in the final, option and tool tables for the assessment, term
' and trial picked in the combo boxes, across every division listed in cboDivision.Tag. Templock
' runs three passes in order: tools from dtUsrPwrFnlTool, then options from dtUsrPwrFnlOpt, then
' finals from dtUsrPwrFnl, each crossed with every division. Each pass first skips pairs whose
' locked final has sub-subject rows. A release then cascades upward: a tool can release its
' option, and an option its final, once no 'Y' rows remain beneath. Every command runs on
' conSchool and is given tranObj when one is passed.
Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form

#Region "Modules"

#Region "Functions"

#Region "Template Locking"
    ''' <summary>
    ''' Each release runs as a separate UPDATE through tranObj, so the caller decides whether all
    ''' three passes commit or roll back together. Nothing is returned; the effect is only in the
    ''' database.
    ''' </summary>
    Private Sub Templock(ByVal tranObj As OleDb.OleDbTransaction)

        Dim cmdDatabaseCommand As New OleDb.OleDbCommand()
        ' The comma list is used twice: split here to drive the per-division loops, and pasted
        ' whole into the IN clause below. For example, a Tag of "3,5" gives two division rows, so
        ' a pass over two tool rows makes four iterations.
        Dim dr() As String = cboDivision.Tag.ToString().Split(",")
        Dim StrFinalId As Integer = 0
        ' -1 is the "not found" value for all three ids. Every later step tests against it, so a
        ' lookup that returns no row stops the cascade for that row and division.
        Dim strFinalOptionId As Integer = -1
        Dim strFinalToolId As Integer = -1
        Dim strSQL As String = ""
        Dim d As String
        ' Division ids are held as strings in a one-column table. They are concatenated straight
        ' into SQL and into Select filters, so the Tag must hold plain numeric ids.
        Dim dtDivisionList As New DataTable
        dtDivisionList.Columns.Add("DivisionId")
        For Each d In dr
            dtDivisionList.Rows.Add(d)
        Next
        Dim dtUsrPwrExists As New DataTable

        ' The LEFT JOIN keeps locked finals that have no sub-subject rows, with FinalSubSubjectId
        ' Null. Only LockDate-set finals come back, so this table lists locked finals and whether
        ' each has sub-subjects.
        strSQL = "SELECT USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinal.FinalId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.LockDate, USAUserPowerFinalSubSubject.FinalSubSubjectId
                   FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) LEFT JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    WHERE (((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUserPowerFinal.DivisionId) In (" & cboDivision.Tag & ")) AND ((USAUserPowerFinal.LockDate) Is Not Null))"

        ' Loaded once, inside the transaction, and reused by all three passes as an in-memory
        ' filter, so the database is not queried again for the skip test.
        dtUsrPwrExists = getDataTable(strSQL, conSchool, tranObj)

        If dtUsrPwrFnlTool.Rows.Count > 0 Then
            For iList As Integer = 0 To dtUsrPwrFnlTool.Rows.Count - 1
                For iCount As Integer = 0 To dtDivisionList.Rows.Count - 1
                    ' The ids are reset for every row and division pair. Without this, an id found
                    ' in an earlier iteration would carry over and release the wrong record.
                    StrFinalId = -1
                    strFinalOptionId = -1
                    strFinalToolId = -1
                    ' The pair is skipped when a locked final for this course subject, trial and
                    ' division has at least one sub-subject row. Those finals are never touched by
                    ' any pass here.
                    If dtUsrPwrExists.Select("CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectTrialId") & " And CourseSubjectId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectId") & " And DivisionId=" & dtDivisionList.Rows(iCount)("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then
                        strSQL = "SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectId") & ") AND (DivisionId = " & dtDivisionList.Rows(iCount)("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectTrialId") & ")"

                        ' The command is built with the transaction only when one exists, so these
                        ' lookups also work with tranObj set to Nothing.
                        cmdDatabaseCommand = If(tranObj Is Nothing, New OleDb.OleDbCommand(strSQL, conSchool), New OleDb.OleDbCommand(strSQL, conSchool, tranObj))

                        ' ExecuteScalar gives Nothing when no final matches. StrFinalId then stays
                        ' -1 and both branches below do nothing.
                        If Not cmdDatabaseCommand.ExecuteScalar() Is Nothing Then StrFinalId = cmdDatabaseCommand.ExecuteScalar

                        ' Tool rows that carry a SubjectId sit under an option, so the option is
                        ' found first and the tool is matched by it. Rows without one go to the
                        ' Else branch, which matches the tool on the final alone.
                        If Not IsDBNull(dtUsrPwrFnlTool.Rows(iList)("SubjectId")) Then
                            If StrFinalId <> -1 Then
                                ' The option is looked up whatever its Finalised state. Only the
                                ' tool lookup below requires 'Y'.
                                strSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & dtDivisionList.Rows(iCount)("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectTrialId") & ") AND (USAUserPowerFinalOption.FinalId = " & StrFinalId & ") AND (USAUserPowerFinalOption.SubjectId = " & dtUsrPwrFnlTool.Rows(iList)("SubjectId") & ")"

                                cmdDatabaseCommand = If(tranObj Is Nothing, New OleDb.OleDbCommand(strSQL, conSchool), New OleDb.OleDbCommand(strSQL, conSchool, tranObj))

                                If Not cmdDatabaseCommand.ExecuteScalar() Is Nothing Then
                                    strFinalOptionId = cmdDatabaseCommand.ExecuteScalar

                                    ' The tool must still be 'Y' to be found. A tool already
                                    ' released leaves strFinalToolId at -1, which stops the
                                    ' cascade for this pair.
                                    strSQL = "SELECT USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                            WHERE        (USAUserPowerFinalTool.FinalId = " & StrFinalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & strFinalOptionId & ") AND (USAUserPowerFinalTool.ToolId = " & dtUsrPwrFnlTool.Rows(iList)("ToolId") & ") AND (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & dtDivisionList.Rows(iCount)("DivisionId") & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectTrialId") & ") AND (USAUserPowerFinalTool.Finalised = 'Y')"

                                    cmdDatabaseCommand = If(tranObj Is Nothing, New OleDb.OleDbCommand(strSQL, conSchool), New OleDb.OleDbCommand(strSQL, conSchool, tranObj))

                                    If Not cmdDatabaseCommand.ExecuteScalar() Is Nothing Then strFinalToolId = cmdDatabaseCommand.ExecuteScalar

                                    If strFinalToolId <> -1 Then
                                        ' Only the single FinalToolId row is changed. The join to
                                        ' the final table narrows nothing beyond that id.
                                        strSQL = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId SET USAUserPowerFinalTool.Finalised = 'T'
                                            WHERE  (USAUserPowerFinalTool.FinalToolId = " & strFinalToolId & ")"

                                        cmdDatabaseCommand = New OleDb.OleDbCommand(strSQL, conSchool, tranObj)
                                        cmdDatabaseCommand.ExecuteNonQuery()

                                        ' The check counts 'Y' tools under the whole final, not
                                        ' only under this option. The option is released only
                                        ' after every tool of the final is done. For example, with
                                        ' tools A and B both 'Y', releasing A leaves B, so the
                                        ' option stays 'Y' until B's row is processed.
                                        If Not isExistingRecord("USAUserPowerFinalTool ", "FinalId=" & StrFinalId & " AND (USAUserPowerFinalTool.Finalised = 'Y')", tranObj) Then
                                            strSQL = "UPDATE       USAUserPowerFinalOption
                                                SET     Finalised = 'T' 
                                                WHERE  (USAUserPowerFinalOption.FinalOptionId = " & strFinalOptionId & ") "
                                            cmdDatabaseCommand = New OleDb.OleDbCommand(strSQL, conSchool, tranObj)
                                            cmdDatabaseCommand.ExecuteNonQuery()

                                            ' The final is released only when no option under it
                                            ' is still 'Y'. This is the last step of the
                                            ' tool-option-final cascade.
                                            If Not isExistingRecord("USAUserPowerFinalOption ", "FinalId=" & StrFinalId & " AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) Then
                                                strSQL = "UPDATE  USAUserPowerFinal
                                                  SET   Finalised = 'T'
                                                  WHERE  (FinalId=" & StrFinalId & ")"
                                                cmdDatabaseCommand = New OleDb.OleDbCommand(strSQL, conSchool, tranObj)
                                                cmdDatabaseCommand.ExecuteNonQuery()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Without a SubjectId there is no option to release. The tool is found
                            ' by FinalId and ToolId alone.
                            If StrFinalId <> -1 Then
                                strSQL = "SELECT   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & StrFinalId & ") AND (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectId") & ") AND (USAUserPowerFinalTool.ToolId = " & dtUsrPwrFnlTool.Rows(iList)("ToolId") & ") AND (USAUserPowerFinal.DivisionId = " & dtDivisionList.Rows(iCount)("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(iList)("CourseSubjectTrialId") & ") AND (USAUserPowerFinalTool.Finalised = 'Y')"

                                cmdDatabaseCommand = If(tranObj Is Nothing, New OleDb.OleDbCommand(strSQL, conSchool), New OleDb.OleDbCommand(strSQL, conSchool, tranObj))

                                If Not cmdDatabaseCommand.ExecuteScalar() Is Nothing Then strFinalToolId = cmdDatabaseCommand.ExecuteScalar

                                If strFinalToolId <> -1 Then
                                    strSQL = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId SET USAUserPowerFinalTool.Finalised = 'T'
                                            WHERE  (USAUserPowerFinalTool.FinalToolId = " & strFinalToolId & ")"

                                    cmdDatabaseCommand = New OleDb.OleDbCommand(strSQL, conSchool, tranObj)
                                    cmdDatabaseCommand.ExecuteNonQuery()

                                    ' Both the tool and the option tables must be clear of 'Y'
                                    ' under this final before it is released. No option row is
                                    ' changed on this path.
                                    If Not isExistingRecord("USAUserPowerFinalTool ", "FinalId=" & StrFinalId & " AND (USAUserPowerFinalTool.Finalised = 'Y')", tranObj) Then
                                        If Not isExistingRecord("USAUserPowerFinalOption ", "FinalId=" & StrFinalId & " AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) Then

                                            strSQL = "UPDATE  USAUserPowerFinal
                                                  SET   Finalised = 'T'
                                                  WHERE  (FinalId=" & StrFinalId & ")"

                                            cmdDatabaseCommand = New OleDb.OleDbCommand(strSQL, conSchool, tranObj)
                                            cmdDatabaseCommand.ExecuteNonQuery()

                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If
        ' The option pass runs after the tool pass. The 'Y'-tool check below therefore sees the
        ' tools the first pass already changed to 'T'.
        If dtUsrPwrFnlOpt.Rows.Count > 0 Then
            For iList As Integer = 0 To dtUsrPwrFnlOpt.Rows.Count - 1
                For iCount As Integer = 0 To dtDivisionList.Rows.Count - 1
                    StrFinalId = -1
                    strFinalOptionId = -1
                    ' The skip rule is the same as in the tool pass. Locked finals with
                    ' sub-subjects are left alone here too.
                    If dtUsrPwrExists.Select("CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(iList)("CourseSubjectTrialId") & " And CourseSubjectId = " & dtUsrPwrFnlOpt.Rows(iList)("CourseSubjectId") & " And DivisionId=" & dtDivisionList.Rows(iCount)("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then
                        strSQL = "SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & dtUsrPwrFnlOpt.Rows(iList)("CourseSubjectId") & ") AND (DivisionId = " & dtDivisionList.Rows(iCount)("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(iList)("CourseSubjectTrialId") & ")"

                        cmdDatabaseCommand = If(tranObj Is Nothing, New OleDb.OleDbCommand(strSQL, conSchool), New OleDb.OleDbCommand(strSQL, conSchool, tranObj))

                        If Not cmdDatabaseCommand.ExecuteScalar() Is Nothing Then StrFinalId = cmdDatabaseCommand.ExecuteScalar
                        If StrFinalId <> -1 Then

                            ' Unlike the tool pass, the option itself must still be 'Y'. An option
                            ' already released by the tool cascade is not found again, and
                            ' strFinalOptionId stays -1.
                            strSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnlOpt.Rows(iList)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & dtDivisionList.Rows(iCount)("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(iList)("CourseSubjectTrialId") & ") AND (USAUserPowerFinalOption.FinalId = " & StrFinalId & ") AND (USAUserPowerFinalOption.SubjectId = " & dtUsrPwrFnlOpt.Rows(iList)("SubjectId") & ") AND (USAUserPowerFinalOption.Finalised = 'Y')"
                            cmdDatabaseCommand = If(tranObj Is Nothing, New OleDb.OleDbCommand(strSQL, conSchool), New OleDb.OleDbCommand(strSQL, conSchool, tranObj))

                            If Not cmdDatabaseCommand.ExecuteScalar() Is Nothing Then strFinalOptionId = cmdDatabaseCommand.ExecuteScalar

                        End If
                        ' The test sits outside the StrFinalId block. It is safe because
                        ' strFinalOptionId can only leave -1 when a final was found.
                        If strFinalOptionId <> -1 Then
                            ' An option with a tool row still marked 'Y' is never released
                            ' here. Releasing those is left to the tool pass.
                            If Not isExistingRecord("USAUserPowerFinalTool ", "FinalOptionId=" & strFinalOptionId & " AND (USAUserPowerFinalTool.Finalised = 'Y')", tranObj) Then
                                strSQL = "UPDATE       USAUserPowerFinalOption
                                                SET     Finalised = 'T'
                                                WHERE  (USAUserPowerFinalOption.FinalOptionId = " & strFinalOptionId & ") "
                                cmdDatabaseCommand = New OleDb.OleDbCommand(strSQL, conSchool, tranObj)
                                cmdDatabaseCommand.ExecuteNonQuery()
                                ' After releasing one option, the final follows only if none of
                                ' its other options remain 'Y'.
                                If Not isExistingRecord("USAUserPowerFinalOption ", "FinalId=" & StrFinalId & " AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) Then
                                    strSQL = "UPDATE  USAUserPowerFinal
                                                  SET   Finalised = 'T'
                                                  WHERE  (FinalId=" & StrFinalId & ")"
                                    cmdDatabaseCommand = New OleDb.OleDbCommand(strSQL, conSchool, tranObj)
                                    cmdDatabaseCommand.ExecuteNonQuery()
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If
        ' The final pass handles finals listed without options or tools, and any final left 'Y' by
        ' the earlier passes. It runs last so it sees every release made before it.
        If dtUsrPwrFnl.Rows.Count > 0 Then
            For iList As Integer = 0 To dtUsrPwrFnl.Rows.Count - 1
                For iCount As Integer = 0 To dtDivisionList.Rows.Count - 1
                    StrFinalId = -1
                    If dtUsrPwrExists.Select("CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(iList)("CourseSubjectTrialId") & " And CourseSubjectId = " & dtUsrPwrFnl.Rows(iList)("CourseSubjectId") & " And DivisionId=" & dtDivisionList.Rows(iCount)("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then
                        ' Only a final still marked 'Y' is returned. Finals the cascades already
                        ' released leave StrFinalId at -1 and are skipped.
                        strSQL = "SELECT  FinalId
                                  FROM   USAUserPowerFinal
                                  WHERE (CourseSubjectId = " & dtUsrPwrFnl.Rows(iList)("CourseSubjectId") & ") AND (DivisionId = " & dtDivisionList.Rows(iCount)("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(iList)("CourseSubjectTrialId") & " And Finalised = 'Y')"
                        cmdDatabaseCommand = If(tranObj Is Nothing, New OleDb.OleDbCommand(strSQL, conSchool), New OleDb.OleDbCommand(strSQL, conSchool, tranObj))

                        If Not cmdDatabaseCommand.ExecuteScalar() Is Nothing Then StrFinalId = cmdDatabaseCommand.ExecuteScalar

                        If StrFinalId <> -1 Then
                            ' The same guard applies as in the cascades. A final that still has
                            ' any 'Y' tool or 'Y' option under it stays finalised.
                            If Not isExistingRecord("USAUserPowerFinalTool ", "FinalId=" & StrFinalId & " AND (USAUserPowerFinalTool.Finalised = 'Y')", tranObj) Then
                                If Not isExistingRecord("USAUserPowerFinalOption ", "FinalId=" & StrFinalId & " AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) Then
                                    strSQL = "UPDATE  USAUserPowerFinal
                                                  SET   Finalised = 'T'
                                                  WHERE  (FinalId=" & StrFinalId & ")"

                                    cmdDatabaseCommand = New OleDb.OleDbCommand(strSQL, conSchool, tranObj)
                                    cmdDatabaseCommand.ExecuteNonQuery()
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If


    End Sub
#End Region

#End Region

#End Region
#Region "Controls"

#End Region
End Class
