' Marks chosen course-subject trials as finalised with the picked lock date, for each division
' listed in the division combo's Tag. The work is done in three passes over form-level tables:
' final rows (dtUsrPwrFnl), then option rows (dtUsrPwrFnlOpt), then tool rows (dtUsrPwrFnlTool).
' Each pass finds any existing record by query and either updates it or inserts one with a new id.
' Later passes look up the FinalId and FinalOptionId written by earlier passes, so the three
' passes must run in this order. Every command joins tranObj when one is given, so a caller can
' commit or roll back the whole lock as one unit.
Imports System.Data.OleDb

Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes lock rows for every source row crossed with every selected division, e.g. Tag "3,7"
    ''' handles each source row once for division 3 and once for division 7.
    ''' </summary>
    Private Sub lock(tranObj As OleDbTransaction)
        Dim Cmd As New OleDbCommand
        Dim SQL As String = ""
        Dim htFinal As Hashtable
        ' Tag holds a comma-separated id list; the same string is spliced unchanged into the SQL
        ' IN clause below, so it must be numeric ids only.
        Dim strDIVId As String() = cboDivision.Tag.ToString.Split(",")
        Dim intFinalId As Integer
        Dim intFinalOptId As Integer
        Dim intFinalToolId As Integer
        Dim strArr As String
        Dim dtDiv As New DataTable
        Dim dtLckDtFinObj As DataTable

        ' Column is added without a type, so each division id is stored as a string; it is
        ' concatenated unquoted into filters and SQL, which relies on it being digits.
        dtDiv.Columns.Add("DivisionId")
        For Each strArr In strDIVId
            dtDiv.Rows.Add(strArr)
        Next
        dtLckDtFinObj = New DataTable
        ' Loads final rows that already carry a lock date for the selected assessment, term, trial
        ' and divisions, left-joined to their sub-subject rows; a null FinalSubSubjectId means the
        ' final has no sub-subject.
        SQL = "SELECT USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinal.FinalId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.LockDate, USAUserPowerFinalSubSubject.FinalSubSubjectId
                   FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) LEFT JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    WHERE (((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUserPowerFinal.DivisionId) In (" & cboDivision.Tag & ")) AND ((USAUserPowerFinal.LockDate) Is Not Null))"

        ' dtLckDtFinObj is only read from here on, as an in-memory filter deciding which
        ' combinations to skip.
        dtLckDtFinObj = getDataTable(SQL, conSchool, tranObj)
        ' Pass 1 creates or updates USAUserPowerFinal rows; the option and tool passes look those
        ' rows up by id.
        If dtUsrPwrFnl.Rows.Count > 0 Then
            ' One hashtable is reused for every row; Hashtable.Add throws on a key already
            ' present, so it is cleared at the end of each inner iteration.
            htFinal = New Hashtable
            For Each drUsrPwrFnl As DataRow In dtUsrPwrFnl.Rows
                For Each drDiv As DataRow In dtDiv.Rows
                    ' -1 marks "no existing final found"; it decides insert versus update at the
                    ' save below.
                    intFinalId = -1
                    ' A combination that already has a locked final with a sub-subject is left
                    ' untouched; only combinations without such a row are written.
                    If dtLckDtFinObj.Select("CourseSubjectTrialId = " & drUsrPwrFnl.Item("CourseSubjectTrialId") & " And CourseSubjectId = " & drUsrPwrFnl.Item("CourseSubjectId") & " And DivisionId=" & drDiv.Item("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then
                        ' DivisionId is added inside the If, so a skipped combination leaves the
                        ' hashtable empty for the Clear below.
                        htFinal.Add("DivisionId", drDiv.Item("DivisionId"))


                        ' Finds the existing final for this course subject, division and trial, if
                        ' any.
                        SQL = "SELECT  FinalId
                                  FROM   USAUserPowerFinal
                                  WHERE (CourseSubjectId = " & drUsrPwrFnl.Item("CourseSubjectId") & ") AND (DivisionId = " & drDiv.Item("DivisionId") & ") AND (CourseSubjectTrialId = " & drUsrPwrFnl.Item("CourseSubjectTrialId") & ")"
                        ' OleDb requires commands on a connection with a pending transaction to
                        ' carry that transaction, hence the branch on tranObj here and at every
                        ' command below.
                        If tranObj Is Nothing Then
                            Cmd = New OleDbCommand(SQL, conSchool)
                        Else
                            Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                        End If
                        ' ExecuteScalar returns Nothing when the query yields no row, in which
                        ' case intFinalId keeps -1.
                        If Cmd.ExecuteScalar IsNot Nothing Then
                            intFinalId = Cmd.ExecuteScalar
                            ' clear all tools
                            If drUsrPwrFnl.Item("Tool") = 0 And drUsrPwrFnl.Item("Option") = 0 Then

                                ' When the source row has both Tool and Option at 0, all tool rows
                                ' under this existing final are deleted before the final is
                                ' re-saved.
                                SQL = "delete   USAUserPowerFinalTool.*
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & intFinalId & ") AND (USAUserPowerFinal.CourseSubjectId = " & drUsrPwrFnl.Item("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & drDiv.Item("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & drUsrPwrFnl.Item("CourseSubjectTrialId") & ")"
                                If tranObj Is Nothing Then
                                    Cmd = New OleDbCommand(SQL, conSchool)
                                Else
                                    Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                                End If
                                Cmd.ExecuteNonQuery()
                            End If
                        End If

                        ' Key columns are written along with the lock fields so a newly inserted
                        ' final row is complete.
                        htFinal.Add("CourseSubjectTrialId", drUsrPwrFnl.Item("CourseSubjectTrialId"))

                        htFinal.Add("CourseSubjectId", drUsrPwrFnl.Item("CourseSubjectId"))
                        htFinal.Add("Finalised", strSQL("Y"))

                        htFinal.Add("LockDate", sqlDate(dtpDate.Value, True))
                        ' With no existing final a new FinalId comes from getNewId and saveRecords
                        ' gets an empty condition; otherwise the existing row is targeted by
                        ' FinalId.
                        If intFinalId = -1 Then
                            htFinal.Add("FinalId", getNewId("FinalId", "USAUserPowerFinal", conSchool, tranObj))
                            saveRecords("USAUserPowerFinal", htFinal, "", conSchool, tranObj)
                        Else
                            saveRecords("USAUserPowerFinal", htFinal, "FinalId=" & intFinalId, conSchool, tranObj)
                        End If
                    End If
                    ' Runs for skipped and processed combinations alike, so the next Add calls
                    ' never meet leftover keys.
                    htFinal.Clear()

                Next
            Next
        End If
        ' Pass 2 handles options per subject; it relies on finals written in pass 1 being visible
        ' through the same transaction.
        If dtUsrPwrFnlOpt.Rows.Count > 0 Then
            htFinal = New Hashtable
            For Each drUsrPwrFnlOpt As DataRow In dtUsrPwrFnlOpt.Rows
                For Each drDiv As DataRow In dtDiv.Rows
                    ' Both ids are reset each time so values from the previous division cannot
                    ' leak into this one.
                    intFinalId = -1
                    intFinalOptId = -1
                    If dtLckDtFinObj.Select("CourseSubjectTrialId = " & drUsrPwrFnlOpt.Item("CourseSubjectTrialId") & " And CourseSubjectId = " & drUsrPwrFnlOpt.Item("CourseSubjectId") & " And DivisionId=" & drDiv.Item("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then
                        ' Same final lookup as pass 1, keyed by course subject, division and
                        ' trial.
                        SQL = "SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & drUsrPwrFnlOpt.Item("CourseSubjectId") & ") AND (DivisionId = " & drDiv.Item("DivisionId") & ") AND (CourseSubjectTrialId = " & drUsrPwrFnlOpt.Item("CourseSubjectTrialId") & ")"
                        If tranObj Is Nothing Then
                            Cmd = New OleDbCommand(SQL, conSchool)
                        Else
                            Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                        End If
                        If (Cmd.ExecuteScalar IsNot Nothing) Then
                            intFinalId = Cmd.ExecuteScalar
                        End If

                        ' An option can only be looked up under an existing final, so this query
                        ' runs only when a FinalId was found.
                        If intFinalId <> -1 Then
                            ' Finds the option row for this subject under the found final.
                            SQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.CourseSubjectId = " & drUsrPwrFnlOpt.Item("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & drDiv.Item("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & drUsrPwrFnlOpt.Item("CourseSubjectTrialId") & ") AND (USAUserPowerFinalOption.FinalId = " & intFinalId & ") AND (USAUserPowerFinalOption.SubjectId = " & drUsrPwrFnlOpt.Item("SubjectId") & ")"
                            If tranObj Is Nothing Then
                                Cmd = New OleDbCommand(SQL, conSchool)
                            Else
                                Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                            End If

                            If (Cmd.ExecuteScalar IsNot Nothing) Then
                                intFinalOptId = Cmd.ExecuteScalar
                                ' When the option row exists and the source row's Tool is 0, the
                                ' tool rows attached to that option are removed.
                                If drUsrPwrFnlOpt.Item("Tool") = 0 Then
                                    SQL = "delete USAUserPowerFinalTool.* FROM  USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE        (USAUserPowerFinalTool.FinalId = " & intFinalId & ") And  (USAUserPowerFinalTool.FinalOptionId=" & intFinalOptId & ") AND (USAUserPowerFinal.CourseSubjectId = " & drUsrPwrFnlOpt.Item("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & drDiv.Item("DivisionId") & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & drUsrPwrFnlOpt.Item("CourseSubjectTrialId") & ")"

                                    If tranObj Is Nothing Then
                                        Cmd = New OleDbCommand(SQL, conSchool)
                                    Else
                                        Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                                    End If

                                    Cmd.ExecuteNonQuery()
                                End If
                            End If
                        End If

                        ' FinalId is whatever the lookup produced; no new final is created in this
                        ' pass.
                        htFinal.Add("FinalId", intFinalId)

                        htFinal.Add("SubjectId", drUsrPwrFnlOpt.Item("SubjectId"))
                        htFinal.Add("Finalised", strSQL("Y"))

                        htFinal.Add("LockDate", sqlDate(dtpDate.Value, True))

                        ' A new FinalOptionId is taken when no option row matched, else the
                        ' matching row is updated by FinalOptionId.
                        If intFinalOptId = -1 Then
                            htFinal.Add("FinalOptionId", getNewId("FinalOptionId", "USAUserPowerFinalOption", conSchool, tranObj))
                            saveRecords("USAUserPowerFinalOption", htFinal, "", conSchool, tranObj)
                        Else
                            saveRecords("USAUserPowerFinalOption", htFinal, "FinalOptionId=" & intFinalOptId, conSchool, tranObj)
                        End If
                    End If
                    ' Clearing is required for the same duplicate-key reason as in pass 1.
                    htFinal.Clear()
                Next
            Next
        End If
        ' Pass 3 handles tools and needs both the finals of pass 1 and the options of pass 2 to
        ' find existing tool rows.
        If dtUsrPwrFnlTool.Rows.Count > 0 Then
            htFinal = New Hashtable
            For Each drUsrPwrFnlTool As DataRow In dtUsrPwrFnlTool.Rows
                For Each drDiv As DataRow In dtDiv.Rows
                    intFinalId = -1
                    intFinalOptId = -1
                    intFinalToolId = -1
                    If dtLckDtFinObj.Select("CourseSubjectTrialId = " & drUsrPwrFnlTool.Item("CourseSubjectTrialId") & " And CourseSubjectId = " & drUsrPwrFnlTool.Item("CourseSubjectId") & " And DivisionId=" & drDiv.Item("DivisionId") & " And FinalSubSubjectId Is Not Null").Count = 0 Then
                        ' Same final lookup as the earlier passes.
                        SQL = "SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & drUsrPwrFnlTool.Item("CourseSubjectId") & ") AND (DivisionId = " & drDiv.Item("DivisionId") & ") AND (CourseSubjectTrialId = " & drUsrPwrFnlTool.Item("CourseSubjectTrialId") & ")"
                        If tranObj Is Nothing Then
                            Cmd = New OleDbCommand(SQL, conSchool)
                        Else
                            Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                        End If
                        If (Cmd.ExecuteScalar IsNot Nothing) Then
                            intFinalId = Cmd.ExecuteScalar
                        End If
                        ' A tool row with a SubjectId belongs to an option, so the tool lookup
                        ' must go through the option; a null SubjectId means the tool hangs
                        ' directly off the final.
                        If Not IsDBNull(drUsrPwrFnlTool.Item("SubjectId")) Then
                            If intFinalId <> -1 Then


                                ' Finds the option under this final for the tool's subject; the
                                ' tool lookup below runs only if it exists.
                                SQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.CourseSubjectId = " & drUsrPwrFnlTool.Item("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & drDiv.Item("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & drUsrPwrFnlTool.Item("CourseSubjectTrialId") & ") AND (USAUserPowerFinalOption.FinalId = " & intFinalId & ") AND (USAUserPowerFinalOption.SubjectId = " & drUsrPwrFnlTool.Item("SubjectId") & ")"
                                If tranObj Is Nothing Then
                                    Cmd = New OleDbCommand(SQL, conSchool)
                                Else
                                    Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                                End If
                                If (Cmd.ExecuteScalar IsNot Nothing) Then
                                    intFinalOptId = Cmd.ExecuteScalar

                                    ' Matches the tool by final, option and ToolId, so the same
                                    ' ToolId under different options gives different rows.
                                    SQL = "SELECT USAUserPowerFinalTool.FinalToolId
                                            FROM USAUserPowerFinal INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE        (USAUserPowerFinalTool.FinalId = " & intFinalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & intFinalOptId & ") AND (USAUserPowerFinalTool.ToolId = " & drUsrPwrFnlTool.Item("ToolId") & ") AND (USAUserPowerFinal.CourseSubjectId = " & drUsrPwrFnlTool.Item("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & drDiv.Item("DivisionId") & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & drUsrPwrFnlTool.Item("CourseSubjectTrialId") & ")"
                                    If tranObj Is Nothing Then
                                        Cmd = New OleDbCommand(SQL, conSchool)
                                    Else
                                        Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                                    End If

                                    If (Cmd.ExecuteScalar IsNot Nothing) Then
                                        intFinalToolId = Cmd.ExecuteScalar
                                    End If
                                End If
                            End If
                        Else
                            If intFinalId <> -1 Then

                                ' Without a subject the tool is matched by final and ToolId only,
                                ' with no FinalOptionId condition.
                                SQL = "SELECT   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & intFinalId & ") AND (USAUserPowerFinalTool.ToolId = " & drUsrPwrFnlTool.Item("ToolId") & ") AND (USAUserPowerFinal.CourseSubjectId = " & drUsrPwrFnlTool.Item("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & drDiv.Item("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & drUsrPwrFnlTool.Item("CourseSubjectTrialId") & ")"
                                If tranObj Is Nothing Then
                                    Cmd = New OleDbCommand(SQL, conSchool)
                                Else
                                    Cmd = New OleDbCommand(SQL, conSchool, tranObj)
                                End If
                                If (Cmd.ExecuteScalar IsNot Nothing) Then
                                    intFinalToolId = Cmd.ExecuteScalar
                                End If
                            End If
                        End If

                        ' Option-bound tools store the looked-up FinalOptionId (-1 if none was
                        ' found); final-level tools store a database null.
                        If Not IsDBNull(drUsrPwrFnlTool.Item("SubjectId")) Then
                            htFinal.Add("FinalOptionId", intFinalOptId)
                        Else
                            htFinal.Add("FinalOptionId", DBNull.Value)
                        End If
                        htFinal.Add("FinalId", intFinalId)
                        htFinal.Add("ToolId", drUsrPwrFnlTool.Item("ToolId"))
                        htFinal.Add("Finalised", strSQL("Y"))

                        htFinal.Add("LockDate", sqlDate(dtpDate.Value, True))
                        ' Insert with a new FinalToolId when no tool row matched, else update the
                        ' existing row by FinalToolId.
                        If intFinalToolId = -1 Then
                            htFinal.Add("FinalToolId", getNewId("FinalToolId", "USAUserPowerFinalTool", conSchool, tranObj))
                            saveRecords("USAUserPowerFinalTool", htFinal, "", conSchool, tranObj)
                        Else
                            saveRecords("USAUserPowerFinalTool", htFinal, "FinalToolId=" & intFinalToolId, conSchool, tranObj)
                        End If
                    End If
                    ' Empties the hashtable before the next division or tool row so no Add call
                    ' meets an existing key.
                    htFinal.Clear()
                Next
            Next
        End If

    End Sub

End Class
