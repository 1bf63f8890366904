' Checks the form's current selections (course, division, part, subject, option, assessment, term
' and trial) against the database before marks are shown. It refreshes the dependent term and
' trial lists and the maximum-mark box, and resolves the ids used later. isValidView checks the
' selections in a fixed order and then calls isLocked, which runs the allotment, mark-entry-lock
' and date-lock checks in turn. Several members share form fields: dt, courseSubjectTrialId,
' toolNo, gradeTypeId, entryMethod and cboPart.Tag. Each lock check refreshes courseSubjectTrialId
' through getCourseSubjectTrialId before using it, and the grading-scale check relies on getPartId
' having filled cboPart.Tag and gradeTypeId.
Imports System.Data.OleDb
Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Keeps the term and trial lists consistent with getSubjectDetails. If the term is no longer
    ''' listed, it reloads both the term and trial lists. If the term is listed but the trial is
    ''' not, it reloads only the trial list. When all four ids match, it loads the maximum mark.
    ''' Nothing happens when the subject list holds one item or none.
    ''' </summary>
    Private Sub existTerm()
        Dim dtSubjectDetails As New DataTable
        If cboSubject.Items.Count > 1 Then
            dtSubjectDetails = getSubjectDetails()
            If dtSubjectDetails.Rows.Count > 0 Then 'Data found
                ' The filter is built by joining the selected values without quotes, so they must
                ' be numeric. For example, subject 5, assessment 2 and term 3 give
                ' "CourseSubjectId=5 AND CourseSubjectAssessmentId=2 AND TermId=3".
                If dtSubjectDetails.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue).Count > 0 Then 'Data found
                    If dtSubjectDetails.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count > 0 Then 'Data found
                        getMaxMark()
                    Else
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    ' The trial list depends on the term, so both are reloaded, and the old
                    ' maximum mark is cleared so a stale value is not shown.
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            Else
                ' With no subject rows at all, the form is reset the same way as for a missing
                ' term.
                fillTerm()
                fillTrial()
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same check as existTerm but one level down: it only tests the full subject, assessment, term
    ''' and trial match and never reloads the term list.
    ''' </summary>
    Private Sub existTrial()
        Dim dtSubjectDetails As New DataTable
        If cboSubject.Items.Count > 1 Then
            dtSubjectDetails = getSubjectDetails()
            If dtSubjectDetails.Rows.Count > 0 Then 'Data found
                If dtSubjectDetails.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count > 0 Then 'Data found
                    getMaxMark()
                Else
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            Else
                fillTrial()
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Resets the part tag, grade type and entry method first, so that a part with no USACoursePart
    ''' row leaves the empty and -1 values rather than those of a previously selected part. The
    ''' result goes into the shared dt field, replacing whatever it held.
    ''' </summary>
    Private Sub getPartId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        cboPart.Tag = ""
        gradeTypeId = -1
        entryMethod = String.Empty
        Dim sSqlString As String = "Select PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE CoursePartId=" & cboPart.SelectedValue
        dt = getDataTable(sSqlString, conSchool, tranObj)

        If dt.Rows.Count > 0 Then
            ' The tag holds PartId. getMaxMark and isValidGradingScale later compare it with
            ' gcnstPart1Id.
            cboPart.Tag = dt.Rows(0)("PartId")
            gradeTypeId = dt.Rows(0)("GradeTypeId")
            entryMethod = dt.Rows(0).Item("EntryMethod")
        End If
    End Sub

    ''' <summary>
    ''' Decides how the maximum mark is shown, in three cases. For the part matching gcnstPart1Id,
    ''' it uses the trial's own MaxMark. For other parts with manual entry, it uses the highest
    ''' GradePoint of the grade type. For any other entry method, the max-mark box and label are
    ''' hidden.
    ''' </summary>
    Private Sub getMaxMark()
        getPartId()
        ' getPartId leaves the tag as an empty string when no part row is found, and that compares
        ' equal to Nothing, so the whole block is then skipped.
        If cboPart.Tag <> Nothing Then
            Dim sSqlString As String
            If cboPart.Tag = gcnstPart1Id Then
                uVisibleControls(True, txtMaxMark, lblMaxMark)
                sSqlString = "Select MaxMark FROM USACourseSubjectTrial WHERE " & _
                                                          "USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & _
                                                          " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & _
                                                          " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
                ' No row for this assessment, term and trial clears the box instead of keeping the
                ' previous trial's value.
                dt = getDataTable(sSqlString, conSchool)
                If dt.Rows.Count > 0 Then
                    txtMaxMark.Text = dt.Rows(0)("MaxMark")
                Else
                    uTxtClear(txtMaxMark)
                End If
            Else
                If entryMethod = "M" Then ' Manual Entry
                    uVisibleControls(True, txtMaxMark, lblMaxMark)
                    sSqlString = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
                    dt = getDataTable(sSqlString, conSchool)
                    ' MAX over no matching rows still returns one row holding NULL, so the
                    ' IsDBNull test is what actually detects a grade type without grades.
                    If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item(0)) Then
                        txtMaxMark.Text = dt.Rows(0).Item(0)
                    Else
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    ' Non-manual parts show no maximum mark at all.
                    uVisibleControls(False, txtMaxMark, lblMaxMark)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Looks up the trial id for the selected assessment, term and trial and stores it in
    ''' courseSubjectTrialId. The lock checks, getCourseSubjectTrialTools and getIds all read that
    ''' field. The optional transaction lets the lookup run inside a save.
    ''' </summary>
    Private Sub getCourseSubjectTrialId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim sSqlString As String = "Select USACourseSubjectTrial.CourseSubjectTrialId From USACourseSubjectTrial Where  " & _
                                "USACourseSubjectTrial.CourseSubjectAssessmentId =" & cboAssessment.SelectedValue & _
                                " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & _
                                " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue
        If tranObj Is Nothing Then
            dt = getDataTable(sSqlString, conSchool)
        Else
            dt = getDataTable(sSqlString, conSchool, tranObj)
        End If
        ' Precondition: a matching USACourseSubjectTrial row must exist, because the first row is
        ' read without checking the row count.
        courseSubjectTrialId = dt.Rows(0)("CourseSubjectTrialId")
    End Sub

    ''' <summary>
    ''' Stops at the first failed check, showing one message and focusing the offending control. The
    ''' empty selections are tested before isLocked because its queries join those selected values
    ''' into SQL.
    ''' </summary>
    Private Function isValidView() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivision.SelectedValue = -99999 Then
            uMsgE(" Select Division")
            cboDivision.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf isValidOption() Then
            uMsgE(" Select Option")
            cboOption.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf isLocked() Then
            btnView.Focus()
            Return False
        ElseIf isValidGradingScale() Then
            uMsgE("Set grading scale with minimum percentage and max percentage")
            btnView.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Only the part matching gcnstPart1Id is checked. It passes when at least one USAGradeMaster
    ''' row for gradeTypeId has both a minimum and a maximum percentage. ExecuteScalar returns
    ''' Nothing when no row matches, which is reported as True (missing). conSchool must already be
    ''' open, because the command does not open it.
    ''' </summary>
    Private Function isValidGradingScale() As Boolean
        If cboPart.Tag = gcnstPart1Id Then
            Dim sSqlString As String
            sSqlString = "SELECT 1 From USAGradeMaster Where " &
            "(((USAGradeMaster.MinPercentage) Is Not Null) And ((USAGradeMaster.MaxPercentage) Is Not Null) And ((USAGradeMaster.GradeTypeId) =" & gradeTypeId & ")) "
            Dim cmd As New OleDbCommand(sSqlString, conSchool)
            If cmd.ExecuteScalar Is Nothing Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the option list is enabled and still holds the -99999 no-selection
    ''' value. A disabled option list never blocks.
    ''' </summary>
    Private Function isValidOption() As Boolean

        If cboOption.Enabled Then
            If cboOption.SelectedValue = -99999 Then
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Users whose gLoginUserPowerId is 1 skip every check. For other users, the allotment,
    ''' mark-entry-lock and date-lock checks run in that order. The first one returning True resets
    ''' the form through initSet, shows the same message and stops the rest.
    ''' </summary>
    Private Function isLocked() As Boolean
        ' Check whether user is power user
        If gLoginUserPowerId <> 1 Then
            'check allotment
            If checkMarkEntryAllot() Then
                Call initSet()
                uMsgE("User has no power to view this data")
                Return True
            ElseIf checkMarkEntryLock() Then
                Call initSet()
                uMsgE("User has no power to view this data")
                Return True
            ElseIf checkDateEntryLock() Then
                Call initSet()
                uMsgE("User has no power to view this data")
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds a final record with a lock date for this trial and division. If none exists, or the
    ''' final has any sub-subject rows, the result is not locked. Otherwise the lock is decided at
    ''' tool level, and if there are no tool rows it falls back to the option-level or final-level
    ''' Finalised flag with a lock date on or before the server date.
    ''' </summary>
    Private Function checkDateEntryLock() As Boolean
        Dim sSqlString As String = ""
        Dim sFinalId As Integer = -1
        Dim sFinalOptionId As Integer = -1
        Dim cmd As OleDbCommand
        getCourseSubjectTrialId()
        Dim dt2 As DataTable = getCourseSubjectTrialTools()
        ' toolNo is the number of tools defined for the trial. It is the count that all tool locks
        ' must reach before the trial counts as locked.
        toolNo = dt2.Rows.Count


        sSqlString = "SELECT  FinalId" & _
                 " FROM   USAUserPowerFinal" & _
                 " WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
        cmd = New OleDbCommand(sSqlString, conSchool)
        ' ExecuteScalar runs once to test for a result and again to read it. With several matching
        ' finals, the first row's FinalId is used.
        If (cmd.ExecuteScalar() IsNot Nothing) Then
            sFinalId = cmd.ExecuteScalar()
        End If
        If sFinalId <> -1 Then
            sSqlString = "SELECT distinct 1" & _
            " FROM USAUserPowerFinalSubSubject" & _
            " WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & sFinalId & "))"

            cmd = New OleDbCommand(sSqlString, conSchool)
            ' Any sub-subject row for this final ends the check as not locked.
            If cmd.ExecuteScalar Is Nothing Then
                ' When options apply, the lock is looked up for the selected option's row under
                ' this final.
                If cboOption.Enabled Then
                    sSqlString = "SELECT  USAUserPowerFinalOption.FinalOptionId" & _
                                 " FROM  USAUserPowerFinalOption INNER JOIN" & _
                                 " USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId" & _
                                 " WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & sFinalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                    cmd = New OleDbCommand(sSqlString, conSchool)
                    If cmd.ExecuteScalar() IsNot Nothing Then
                        sFinalOptionId = cmd.ExecuteScalar()
                        If sFinalOptionId <> -1 Then
                            'Check tool restricted
                            sSqlString = "Select USAUserPowerFinalTool.FinalToolId" & _
                         " FROM    USAUserPowerFinalTool INNER JOIN" & _
                         " USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId" & _
                         " WHERE (USAUserPowerFinalTool.FinalId = " & sFinalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & sFinalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND " & _
                         "(USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                            Dim dt1 As DataTable = getDataTable(sSqlString, conSchool)
                            If dt1.Rows.Count > 0 Then
                                ' All tools must be locked. For example, with toolNo = 3, two
                                ' finalised and due tool rows give 2 ≠ 3, so the result is not
                                ' locked, while three rows lock it. A partial count never falls
                                ' back to the option-level check.
                                If dt1.Rows.Count = toolNo Then
                                    Return True
                                Else
                                    Return False
                                End If
                            Else


                                ' With no tool-level rows, the option itself is locked when it is
                                ' finalised and its lock date has been reached.
                                sSqlString = "SELECT  USAUserPowerFinalOption.FinalOptionId" & _
                                    " FROM  USAUserPowerFinalOption INNER JOIN" & _
                                    " USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId" & _
                                    " WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & sFinalId & ") And (USAUserPowerFinalOption.FinalOptionId = " & sFinalOptionId & ") AND (USAUserPowerFinalOption.Finalised = 'Y') And USAUserPowerFinalOption.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                cmd = New OleDbCommand(sSqlString, conSchool)

                                If cmd.ExecuteScalar() IsNot Nothing Then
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
                    ' Without options, finalised tool rows are counted for the whole final, with
                    ' no option filter.
                    sSqlString = "Select   USAUserPowerFinalTool.FinalToolId" & _
                                 " FROM      USAUserPowerFinalTool INNER JOIN" & _
                                 " USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId" & _
                                 " WHERE    (USAUserPowerFinalTool.FinalId = " & sFinalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND " & _
                                 "(USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    Dim dt1 As DataTable = getDataTable(sSqlString, conSchool)
                    If dt1.Rows.Count > 0 Then
                        If dt1.Rows.Count = toolNo Then
                            Return True
                        Else
                            Return False
                        End If
                    Else


                        ' With no tool rows, the final record's own Finalised flag and lock date
                        ' decide.
                        sSqlString = "SELECT  FinalId" & _
                 " FROM   USAUserPowerFinal" & _
                 " WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & sFinalId & ") AND (DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'Y') And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        cmd = New OleDbCommand(sSqlString, conSchool)

                        If (cmd.ExecuteScalar() IsNot Nothing) Then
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
    ''' Applies only when the USA_USER_POWER_SUBJECTS parameter is nonzero. The user then needs a
    ''' USAUserPower row for the subject and division, plus the option when one is selected. A
    ''' missing row returns True, meaning the user is blocked. Whether an option was chosen is
    ''' judged here by the -99999 value, not by whether the option list is enabled.
    ''' </summary>
    Private Function checkMarkEntryAllot() As Boolean
        If getParams("USA_USER_POWER_SUBJECTS", conReg) <> 0 Then ' Check User Power Exist or not
            If cboOption.SelectedValue = -99999 Then
                If Not isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " And CourseSubjectId=" & cboSubject.SelectedValue & " And DivisionId=" & cboDivision.SelectedValue, Nothing) Then
                    Return True
                Else
                    Return False
                End If
            Else
                If Not isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " And CourseSubjectId=" & cboSubject.SelectedValue & " And SubjectId=" & cboOption.SelectedValue & " And DivisionId=" & cboDivision.SelectedValue, Nothing) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function

    Private Function checkMarkEntryLock() As Boolean
        Dim sentryId As String
        ' courseSubjectTrialId is refreshed first because getUserPowerFinal receives it.
        getCourseSubjectTrialId()
        sentryId = getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue)
        ' Only the exact value "Y" counts as locked; any other result lets the user through.
        If sentryId = "Y" Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Returns the tools of the current courseSubjectTrialId, ordered by ToolOrder and then
    ''' ToolName. getCourseSubjectTrialId must run first so the field matches the current selection.
    ''' </summary>
    Private Function getCourseSubjectTrialTools(Optional ByVal transObj As OleDbTransaction = Nothing) As DataTable

        Dim sSqlString As String = String.Empty

        sSqlString = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark " &
            " FROM USACourseSubjectTrialTool " &
            "INNER JOIN USAToolMaster ON USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId " &
            " WHERE USACourseSubjectTrialTool.CourseSubjectTrialId=" & courseSubjectTrialId &
            " ORDER BY USACourseSubjectTrialTool.ToolOrder,ToolName" 'ToolOrder

        If transObj Is Nothing Then
            Return getDataTable(sSqlString, conSchool)
        Else
            Return getDataTable(sSqlString, conSchool, transObj)
        End If
    End Function

    ''' <summary>
    ''' Both ids are reset to -1 first, so -1 afterwards means there is no entry header for the
    ''' trial, or no row for the division and option. Each command is given tranObj when one is
    ''' passed, because an OleDb command on a connection with a pending transaction must be enlisted
    ''' in it.
    ''' </summary>
    Private Sub getIds(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim sSqlString As String
        Dim cmd As New OleDbCommand

        trialEntryId = -1
        trialEntryById = -1
        getCourseSubjectTrialId(tranObj)
        sSqlString = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(sSqlString, conSchool)
        Else
            cmd = New OleDbCommand(sSqlString, conSchool, tranObj)
        End If
        If cmd.ExecuteScalar() IsNot Nothing Then
            ' The second lookup runs only when an entry header exists, so trialEntryById can only
            ' be set when trialEntryId is set.
            trialEntryId = cmd.ExecuteScalar()
            sSqlString = "Select USATrialEntryBy.TrialEntryById FROM USATrialEntryBy WHERE USATrialEntryBy.TrialEntryId=" & trialEntryId & " And USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue

            ' The option filter is added only when the option list is enabled, the same rule
            ' isValidOption uses.
            If cboOption.Enabled Then
                sSqlString &= " And USATrialEntryBy.SubjectId =" & cboOption.SelectedValue
            End If
            If tranObj Is Nothing Then
                cmd = New OleDbCommand(sSqlString, conSchool)
            Else
                cmd = New OleDbCommand(sSqlString, conSchool, tranObj)
            End If
            If cmd.ExecuteScalar() IsNot Nothing Then
                trialEntryById = cmd.ExecuteScalar()
            End If

        End If
    End Sub
End Class
