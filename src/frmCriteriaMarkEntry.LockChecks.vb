' Decides whether mark entry is open for the subject, assessment, term, trial, division and option
' chosen in the form's combo boxes, and reloads the trial and tool lists when that choice changes.
' The two subs read getSubjectDetails and then either reuse the stored trial through
' getCourseSubjectTrialId and getMaxMark or rebuild it with fillTrial, and always finish with
' fillTool. Every lock check first calls getCourseSubjectTrialId, which sets the shared
' courseSubjectTrialId field that all later queries filter on, so that call must come before any
' query. checkDateEntryLock and chkDateLocked follow the USAUserPowerFinal record for the trial
' and division down to its options and tools; the first matches Finalised 'Y' rows and also leaves
' the found FinalId in tempFinalId, while the second matches 'T' rows. All SQL is built by joining
' combo values into the query text and runs on conSchool.
Imports System.Data.OleDb
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Subs"
    ''' <summary>
    ''' Reloads state after a trial choice: when the current subject, assessment, term and trial
    ''' match a row from getSubjectDetails, the stored trial id and max mark are reused; otherwise
    ''' the trial list is rebuilt. Does nothing when the subject list holds one item or none.
    ''' </summary>
    Private Sub existTrial()
        Dim table As New DataTable

        If cboSubject.Items.Count > 1 Then
            table = getSubjectDetails()

            If table.Rows.Count > 0 Then
                ' The filter string puts each SelectedValue in without quotes, so it only works
                ' when every one of these combos holds a numeric id.
                If table.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count > 0 Then
                    ' getCourseSubjectTrialId must run before getMaxMark and fillTool, because
                    ' both follow it here and it sets the shared courseSubjectTrialId.
                    getCourseSubjectTrialId()
                    getMaxMark()
                    fillTool()
                Else
                    ' An unmatched combination, or an empty details table below, rebuilds the
                    ' trial list before the tool list is refreshed.
                    fillTrial()
                    fillTool()
                End If
            Else
                fillTrial()
                fillTool()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as existTrial but without matching the selected trial: any row from
    ''' getSubjectDetails is enough to reload the trial id and max mark before filling tools.
    ''' </summary>
    Private Sub existTool()
        Dim table As New DataTable

        If cboSubject.Items.Count > 1 Then
            table = getSubjectDetails()

            If table.Rows.Count > 0 Then
                getCourseSubjectTrialId()
                getMaxMark()
                fillTool()
            Else
                fillTool()
            End If
        End If
    End Sub

#End Region

#Region "Functions"


    ''' <summary>
    ''' True only when the option combo is enabled and holds the value -99999L; a disabled combo
    ''' always gives False, whatever it holds.
    ''' </summary>
    Private Function isValidOption() As Boolean
        If cboOption.Enabled Then
            If cboOption.SelectedValue = -99999L Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ' Check if a HoD has allotted mark entry to teacher
    Private Function checkMarkEntryAllot() As Boolean
        ' A zero value for this parameter turns the allotment check off, so the function returns
        ' False without touching USAUserPower.
        If getParams("USA_USER_POWER_SUBJECTS", conReg) <> 0 Then
            ' With -99999L selected, the lookup leaves out SubjectId and matches on user, subject
            ' and division only; any other option also has to match SubjectId.
            If cboOption.SelectedValue = -99999L Then
                ' True means no matching USAUserPower row exists, so the result reports a missing
                ' allotment, not a present one.
                If Not isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " AND CourseSubjectId=" & cboSubject.SelectedValue & " AND DivisionId=" & cboDivision.SelectedValue) Then
                    Return True
                Else
                    Return False
                End If
            Else
                If Not isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " AND CourseSubjectId=" & cboSubject.SelectedValue & " AND SubjectId=" & cboOption.SelectedValue & " AND DivisionId=" & cboDivision.SelectedValue) Then
                    Return True
                Else
                    Return False
                End If

            End If
        Else
            Return False
        End If
    End Function

    ' Check if there's already teacher assigned an access of mark entry
    Private Function checkMarkEntryLock() As Boolean
        ' Refreshes courseSubjectTrialId so the lookup below uses the current combo choice and not
        ' an id left over from an earlier selection.
        getCourseSubjectTrialId()
        ' Only the exact string "Y" counts as locked; any other value returned gives False.
        If getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue) = "Y" Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function checkDateEntryLock() As Boolean
        ' Reset first, so a FinalId left from an earlier call is not kept when no final record
        ' with a LockDate is found this time.
        tempFinalId = -1
        Dim finalId As Integer = -1
        Dim finalOptionId As Integer = -1
        Dim qry As String = ""

        getCourseSubjectTrialId()

        qry = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"

        Dim cmd As New OleDbCommand(qry, conSchool)
        ' ExecuteScalar gives the first column of the first row, or Nothing when there are no
        ' rows; the query then runs again to read that value.
        If cmd.ExecuteScalar IsNot Nothing Then
            finalId = cmd.ExecuteScalar
            tempFinalId = finalId
        End If

        ' Still -1 means no USAUserPowerFinal row with a LockDate exists for this trial and
        ' division, so the result is False.
        If finalId <> -1 Then
            qry = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalId & "))"

            cmd = New OleDbCommand(qry, conSchool)
            ' When the final has any USAUserPowerFinalSubSubject row, this check returns False;
            ' only finals without sub-subjects go on.
            If cmd.ExecuteScalar Is Nothing Then
                ' An enabled option combo leads to the per-option tool checks; otherwise the tools
                ' of the whole final are checked from the else branch.
                If cboOption.Enabled Then
                    qry = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"

                    cmd = New OleDbCommand(qry, conSchool)

                    ' No USAUserPowerFinalOption row for the selected option under this final
                    ' gives False.
                    If cmd.ExecuteScalar IsNot Nothing Then
                        finalOptionId = cmd.ExecuteScalar

                        If finalOptionId <> -1 Then
                            ' The # delimiters make an Access-style date literal. The server date
                            ' is written month-first, as Jet reads such a literal.
                            qry = "Select USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                           USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                            Dim table As DataTable = getDataTable(qry, conSchool)

                            If table.Rows.Count > 0 Then
                                ' Locked only when every tool is finalised and its date reached:
                                ' with toolNo 3 and two matching rows the result is False, with
                                ' three it is True.
                                If table.Rows.Count = toolNo Then
                                    Return True
                                Else
                                    Return False
                                End If
                            Else
                                ' With no finalised, date-reached tool rows, the choice falls back
                                ' to the Finalised flag and LockDate of the final itself for this
                                ' option.
                                qry = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.Finalised = 'Y') And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                cmd = New OleDbCommand(qry, conSchool)

                                If cmd.ExecuteScalar IsNot Nothing Then
                                    Return True
                                Else
                                    Return False
                                End If
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    qry = "Select   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinal.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    Dim table As DataTable = getDataTable(qry, conSchool)

                    ' Same count rule as the option path: the number of finalised, date-reached
                    ' tools over the whole final must equal toolNo.
                    If table.Rows.Count > 0 Then
                        If table.Rows.Count = toolNo Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        ' This fallback compares LockDate with a strict less-than, so a final
                        ' locked as of today is not matched here; the other date checks use
                        ' less-than-or-equal.
                        qry = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & finalId & ") AND (DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'Y') And USAUserPowerFinal.LockDate < " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        cmd = New OleDbCommand(qry, conSchool)

                        If cmd.ExecuteScalar IsNot Nothing Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Follows the same path as checkDateEntryLock but matches Finalised = 'T', leaves tempFinalId
    ''' alone and returns True as soon as any tool row matches, with no comparison against toolNo.
    ''' </summary>
    Private Function chkDateLocked() As Boolean

        ' A user whose power id is 1 is never reported as date-locked, and no query is run.
        If gLoginUserPowerId = 1 Then
            Return False
        Else
            Dim finalId As Integer = -1
            Dim finalOptionId As Integer = -1
            Dim qry As String = ""

            getCourseSubjectTrialId()

            qry = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"

            Dim cmd As New OleDbCommand(qry, conSchool)
            If cmd.ExecuteScalar IsNot Nothing Then
                finalId = cmd.ExecuteScalar
            End If

            ' Without a final record carrying a LockDate, the check reports not locked.
            If finalId <> -1 Then
                qry = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalId & "))"

                cmd = New OleDbCommand(qry, conSchool)
                ' As in checkDateEntryLock, a final with sub-subject rows gives False here.
                If cmd.ExecuteScalar Is Nothing Then
                    If cboOption.Enabled Then
                        qry = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"

                        cmd = New OleDbCommand(qry, conSchool)

                        If cmd.ExecuteScalar IsNot Nothing Then
                            finalOptionId = cmd.ExecuteScalar

                            If finalOptionId <> -1 Then
                                qry = "Select USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                          USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'T') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                ' One matching tool row is enough; for example, one 'T' tool out
                                ' of three already returns True.
                                If getDataTable(qry, conSchool).Rows.Count > 0 Then
                                    Return True
                                Else
                                    ' With no tool rows, the final itself is checked for this
                                    ' option with Finalised 'T' and a LockDate on or before the
                                    ' server date.
                                    qry = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE  (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.Finalised = 'T') And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                    If getDataTable(qry, conSchool).Rows.Count > 0 Then
                                        Return True
                                    Else
                                        Return False
                                    End If
                                End If
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        qry = "Select   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinal.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'T') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        ' Whole-final path, used when the option combo is disabled: any 'T' tool
                        ' with a reached LockDate locks entry.
                        If getDataTable(qry, conSchool).Rows.Count > 0 Then
                            Return True
                        Else
                            ' Unlike the matching fallback in checkDateEntryLock, this one uses
                            ' less-than-or-equal, so a LockDate equal to today's server date
                            ' counts as locked.
                            qry = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & finalId & ") AND (DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'T') And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            cmd = New OleDbCommand(qry, conSchool)

                            If cmd.ExecuteScalar IsNot Nothing Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function

#End Region

End Class
