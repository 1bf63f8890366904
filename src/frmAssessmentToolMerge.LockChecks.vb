' Form-level checks that decide whether mark entry may go ahead for the selected division,
' subject, option, term, trial, assessment and tool. Each check relies on courseSubjectTrialId.
' getCourseSubjectTrialId recomputes it from the assessment, term and trial combos, so those
' selections must be set before any check runs. The lock checks follow a chain of lookups: first
' the USAUserPowerFinal row for the trial and division, then the option row when the option combo
' is enabled, then finalised tool rows whose LockDate has passed on the server date.
' checkDateEntryLock also leaves the found FinalId in tempFinalId. checkDateAndUserLock refills
' dtUserLck and resets dtToolLck, Tool and dtcolCount for the rest of the form.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Microsoft.Reporting.WinForms
Imports Amazon.S3
Imports Amazon
Partial Public Class frmAssessmentToolMerge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the selected tool is locked, meaning a finalised USAUserPowerFinalTool row
    ''' exists for it with a LockDate on or before the server date. If any link in the final, option
    ''' or tool chain is missing, the result is False.
    ''' </summary>
    Private Function checkDateEntryLock() As Boolean
        ' tempFinalId is reset first, so a caller never sees the FinalId from an earlier selection
        ' when no final row is found.
        tempFinalId = -1
        Dim strSQL As String = ""
        Dim finalId As Integer = -1, finalOptionId As Integer = -1

        ' Refreshes courseSubjectTrialId from the current combos, because every query below
        ' filters on it.
        getCourseSubjectTrialId()

        strSQL = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivison.SelectedValue & ")"

        Dim oleDbComm As New OleDb.OleDbCommand(strSQL, conSchool)
        ' ExecuteScalar yields Nothing when the query returns no row, which leaves finalId at -1.
        ' If several finals match, only the first row's value is used.
        If Not oleDbComm.ExecuteScalar Is Nothing Then
            finalId = CInt(oleDbComm.ExecuteScalar)
            tempFinalId = finalId
        End If

        ' An enabled option combo means finals are tracked per option, so an extra FinalOptionId
        ' lookup sits between the final row and the tool rows.
        If cboOption.Enabled = True Then

            If finalId <> -1 Then
                strSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                oleDbComm = New OleDb.OleDbCommand(strSQL, conSchool)
                ' If there is no option row for the selected option, no lock can apply and the
                ' function returns False.
                If Not oleDbComm.ExecuteScalar Is Nothing Then
                    finalOptionId = CInt(oleDbComm.ExecuteScalar)
                    If finalOptionId <> -1 Then
                        ' The server date is written as MM/dd/yyyy with the invariant culture
                        ' inside # marks. This is the Access date literal form, so the LockDate
                        ' comparison does not depend on the client locale.
                        strSQL = "SELECT USAUserPowerFinalTool.FinalToolId
                                    FROM (USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinalOption.FinalOptionId = USAUserPowerFinalTool.FinalOptionId
                                    WHERE (((USAUserPowerFinalTool.FinalId)=" & finalId & ") AND ((USAUserPowerFinalTool.FinalOptionId)=" & finalOptionId & ") AND ((USAUserPowerFinalTool.ToolId)=" & cboTool.SelectedValue & ") AND ((USAUserPowerFinal.DivisionId)=" & cboDivison.SelectedValue & ") AND ((USAUserPowerFinal.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USAUserPowerFinalTool.Finalised)='Y') AND ((USAUserPowerFinalTool.LockDate)<= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#))"
                        ' Any matching row means the tool is locked; the row contents are not
                        ' read.
                        Dim dt As DataTable = getDataTable(strSQL, conSchool)
                        If dt.Rows.Count > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Else
            ' Without options, the tool row is matched directly on FinalId, tool, division and
            ' trial.
            If finalId <> -1 Then

                strSQL = "Select   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND ((USAUserPowerFinalTool.ToolId)=" & cboTool.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                Dim dt As DataTable = getDataTable(strSQL, conSchool)
                If dt.Rows.Count > 0 Then 'Entry date locked
                    Return True
                Else 'Entry date not locked
                    Return False
                End If
            Else  'Entry date not locked
                Return False
            End If
        End If
    End Function

    'To check whether both mark entry date and user are locked

    Private Function checkDateAndUserLock()
        ' Returns True when the user has no open tool left, that is, every tool allotted in
        ' USAUserPower for this subject and division either has a passed lock or is not part of
        ' the current trial. Returns False when at least one usable tool remains.
        Dim strSQL As String = String.Empty
        Dim dtLckdUsers As New DataTable
        Dim finalId As Integer, finalOptionId As Integer
        Dim oleDbComm As OleDbCommand, strUserNotIn As String = ""

        ' When gLoginUserPowerId is 1, none of the lock or allotment queries run. dtUserLck is
        ' then empty after the Clear below, so the function returns True.
        If gLoginUserPowerId <> 1 Then

            finalId = -1
            finalOptionId = -1

            strSQL = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivison.SelectedValue & ")"
            oleDbComm = New OleDb.OleDbCommand(strSQL, conSchool)
            If Not oleDbComm.ExecuteScalar Is Nothing Then
                finalId = CInt(oleDbComm.ExecuteScalar)
            End If
            If cboOption.Enabled Then
                If finalId <> -1 Then
                    strSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE  (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                    oleDbComm = New OleDb.OleDbCommand(strSQL, conSchool)
                    If Not oleDbComm.ExecuteScalar Is Nothing Then
                        finalOptionId = CInt(oleDbComm.ExecuteScalar)
                        If finalOptionId <> -1 Then
                            ' Unlike checkDateEntryLock, these queries do not filter on the
                            ' selected tool. They collect every locked tool of the final so that
                            ' all of them can be excluded at once below.
                            strSQL = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            dtLckdUsers = getDataTable(strSQL, conSchool)

                        End If
                    End If
                End If
            Else
                If finalId <> -1 Then
                    strSQL = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    dtLckdUsers = getDataTable(strSQL, conSchool)
                End If
            End If

        End If

        ' Builds a comma list of locked ToolIds for a NOT IN clause; for example, locked tools 4
        ' and 7 give "4,7". Null ToolIds are skipped.
        If dtLckdUsers.Rows.Count > 0 Then
            For intRow As Integer = 0 To dtLckdUsers.Rows.Count - 1
                If Not IsDBNull(dtLckdUsers.Rows(intRow).Item("ToolId")) Then
                    strUserNotIn &= dtLckdUsers.Rows(intRow).Item("ToolId").ToString()
                    strUserNotIn &= If(intRow < dtLckdUsers.Rows.Count - 1, ",", String.Empty)
                End If
            Next
        End If
        ' Shared form state is reset on every call: dtcolCount is rebuilt with a single ColIndex
        ' column and no rows, and Tool is emptied.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()
        If cboOption.Enabled Then
            If gLoginUserPowerId <> 1 Then
                ' An empty list would produce NOT IN (), which Access rejects, so the exclusion
                ' clause is only added when at least one tool is locked.
                If strUserNotIn = "" Then
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivison.SelectedValue & "))"


                Else
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivison.SelectedValue & ") And USAUserPower.ToolId Not in (" & strUserNotIn & ") )"
                End If
                dtUserLck = getDataTable(strSQL, conSchool)
            End If
        Else
            ' Without options, the allotment is matched on user, subject and division only, so
            ' tools allotted under any option count.
            If gLoginUserPowerId <> 1 Then
                If strUserNotIn = "" Then
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivison.SelectedValue & "))"

                Else
                    strSQL = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivison.SelectedValue & ") And USAUserPower.ToolId Not in (" & strUserNotIn & ") )"
                End If
                dtUserLck = getDataTable(strSQL, conSchool)
            End If
        End If

        ' Keeps only allotted tools that exist in USACourseSubjectTrialTool for the current trial,
        ' because a tool allotted to the user but not set up for this trial must not count as
        ' open. The rows are copied out, dtUserLck is emptied, and the matches are imported into a
        ' clone with the same columns.
        If dtUserLck.Rows.Count > 0 Then
            'remove tools which are not present in course subject trial tool
            Dim dtTempMirror As DataTable = dtUserLck.Copy()
            Dim dtUserLckTemp As DataTable = dtUserLck.Clone()
            dtUserLck.Rows.Clear()
            For intRow As Integer = 0 To dtTempMirror.Rows.Count - 1
                If Not IsDBNull(dtTempMirror.Rows(intRow).Item("ToolId")) Then
                    ' TOP 1 together with ExecuteScalar only tests whether the tool exists; the
                    ' ToolName and MaxMark columns are not read here.
                    strSQL = "SELECT  top 1 USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark  FROM USACourseSubjectTrialTool INNER JOIN USAToolMaster On USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId   WHERE(((USACourseSubjectTrialTool.ToolId) = " & dtTempMirror.Rows(intRow).Item("ToolId") & ") And ((USACourseSubjectTrialTool.CourseSubjectTrialId) = " & courseSubjectTrialId & "))"
                    oleDbComm = New OleDb.OleDbCommand(strSQL, conSchool)
                    If Not oleDbComm.ExecuteScalar Is Nothing Then
                        dtUserLckTemp.ImportRow(dtTempMirror.Rows(intRow))

                    End If
                End If
            Next
            ' dtUserLck is replaced by a copy of the filtered table, so later readers of the field
            ' see only tools belonging to this trial.
            dtUserLck = dtUserLckTemp.Copy()
        End If

        ' Any row left is an allotted, unlocked tool in this trial, meaning the user can still
        ' enter marks, so the check reports False.
        If dtUserLck.Rows.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when the current user has no USAUserPower allotment for the selected subject,
    ''' division and tool. Returns False when an allotment exists, or when the
    ''' USA_USER_POWER_SUBJECTS parameter is 0, in which case the check never reports a missing
    ''' allotment.
    ''' </summary>
    Private Function checkMarkEntryAllot() As Boolean
        If getParams("USA_USER_POWER_SUBJECTS", conReg) = 0 Then Return False
        ' An option value of -99999 leaves SubjectId out of the match, so an allotment under any
        ' option satisfies it.
        If cboOption.SelectedValue = -99999 Then
            If isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " AND CourseSubjectId=" & cboSubject.SelectedValue & " AND DivisionId=" & cboDivison.SelectedValue & " AND USAUserPower.ToolId=" & cboTool.SelectedValue) = False Then
                Return True
            Else
                Return False
            End If
        Else
            If isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " AND CourseSubjectId=" & cboSubject.SelectedValue & " AND SubjectId=" & cboOption.SelectedValue & " AND DivisionId=" & cboDivison.SelectedValue & " AND USAUserPower.ToolId=" & cboTool.SelectedValue) = False Then
                Return True
            Else
                Return False
            End If
        End If

    End Function
    
    'To check whether marks have been finalised
    Private Function checkMarkEntryLock() As Boolean
        ' Returns True only when getUserPowerFinal reports "Y" for the trial, subject and
        ' division; any other value counts as not finalised.
        getCourseSubjectTrialId()
        If getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivison.SelectedValue) = "Y" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Resolves courseSubjectTrialId in two steps: first the CourseSubjectAssessmentId for
    ''' subjectIds and the selected assessment, then the trial row for the selected term and trial.
    ''' Rows(0) is read without a count check, so a selection with no matching row raises an
    ''' exception rather than keeping the previous id.
    ''' </summary>
    Private Sub getCourseSubjectTrialId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim dtCourseSubAss As DataTable, dtCourseTrials As DataTable
        Dim courseSubjectAssessmentId As Long
        Dim strSQL As String = "select CourseSubjectAssessmentId,AssessmentShort from USACourseSubjectAssessment INNER JOIN USAAssessmentMaster 
                                ON USACourseSubjectAssessment.AssessmentId = USAAssessmentMaster.AssessmentId 
                                WHERE CourseSubjectId=" & subjectIds & " and USACourseSubjectAssessment.AssessmentId=" & cboAssessPromo.SelectedValue & ""
        If tranObj Is Nothing Then
            dtCourseSubAss = getDataTable(strSQL, conSchool)
        Else
            dtCourseSubAss = getDataTable(strSQL, conSchool)
        End If
        courseSubjectAssessmentId = CLng(dtCourseSubAss.Rows(0)("CourseSubjectAssessmentId"))
        Dim strSQL1 As String = "Select USACourseSubjectTrial.CourseSubjectTrialId From USACourseSubjectTrial Where  USACourseSubjectTrial.CourseSubjectAssessmentId =" & courseSubjectAssessmentId & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue
        If tranObj Is Nothing Then
            dtCourseTrials = getDataTable(strSQL1, conSchool)
        Else
            ' When a transaction is supplied, the trial lookup runs within it.
            dtCourseTrials = getDataTable(strSQL1, conSchool, tranObj)
        End If
        courseSubjectTrialId = CLng(dtCourseTrials.Rows(0)("CourseSubjectTrialId"))
    End Sub

End Class
