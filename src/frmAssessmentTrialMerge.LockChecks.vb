' Gatekeeping checks for generating merged trial marks into an assessment, plus the helpers they
' depend on. isLocked runs three checks in order: subject allotment, the final-power flag and
' date-based locks. Users whose gLoginUserPowerId is 1 skip all three. The lock checks first
' resolve the form field courseSubjectTrialId from the selected subject, assessment, term and
' trial. That field is then shared with getCourseSubjectTrialTools and the lock queries, so
' getCourseSubjectTrialId must run before them. The file also holds a staff picker pop-up and a
' progress-bar updater.
Imports System.Data.OleDb

Partial Public Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Returns False as soon as any trial mark entry exists for the selected trial, division, term,
    ''' assessment and subject list, and True when none is found. subjectIds is spliced into an IN
    ''' list, so it may hold several comma-separated ids.
    ''' </summary>
    Private Function isnotDoneMarkEntryTrial() As Boolean
        If cboOption.Enabled = False Then
            ' With the option combo disabled, entries for every option subject count; no
            ' USATrialEntryBy.SubjectId filter is applied.
            If isExistingRecord("USACourseSubjectAssessment  " &
                                                   "INNER JOIN (USACourseSubjectTrial " &
                                                   "INNER JOIN (USATrialMarkEntry " &
                                                   "INNER JOIN USATrialEntryBy " &
                                                   "On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " &
                                                   " On USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) " &
                                                   "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId", "TrialId=" & cboTrial.SelectedValue &
                                                   " And DivisionId=" & cboDivison.SelectedValue &
                                                   " And USATrialMarkEntry.TermId=" & cboTerm.SelectedValue &
                                                   " And AssessmentId=" & cboAssessPromo.SelectedValue &
                                                   " And USATrialMarkEntry.CourseSubjectId In (" & subjectIds & ")", Nothing) Then
                Return False
            End If
        Else
            ' With the option combo enabled, the same join is narrowed to entries whose
            ' USATrialEntryBy.SubjectId equals the chosen option.
            If isExistingRecord("USACourseSubjectAssessment  " &
                                                "INNER JOIN (USACourseSubjectTrial " &
                                                "INNER JOIN (USATrialMarkEntry " &
                                                "INNER JOIN USATrialEntryBy " &
                                                "On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " &
                                                " On USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) " &
                                                "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId", "TrialId=" & cboTrial.SelectedValue &
                                                " And DivisionId=" & cboDivison.SelectedValue &
                                                " And USATrialMarkEntry.TermId=" & cboTerm.SelectedValue &
                                                " And AssessmentId=" & cboAssessPromo.SelectedValue &
                                                " And USATrialMarkEntry.CourseSubjectId In (" & subjectIds & ")" &
                                                " AND ((USATrialEntryBy.SubjectId)=" & cboOption.SelectedValue & ")", Nothing) Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Opens the shared frmSelect picker modally over the Staffs table, ordered by Name, with the
    ''' condition TeachingStaff&lt;&gt;0.
    ''' </summary>
    Private Sub SelectTeacher()

        With frmSelect
            .LoadSelectDet("StaffID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Staffs"
            .currOrderBy = "Name"
            .IsExtendedSearch = False
            ' popupPosition decides both the horizontal offset and the caption. "EnteredBy" puts
            ' the pop-up 90 pixels right of this form; any other value puts it 425 pixels right.
            If popupPosition = "EnteredBy" Then
                .currLeft = Me.Location.X + 90
            Else
                .currLeft = Me.Location.X + 425
            End If

            .currTop = Me.Location.Y + 200
            .currConn = conSchool
            .currWhere = "TeachingStaff<>0"
            .currFormHW(310, 350)
            If popupPosition = "EnteredBy" Then
                .currCapName1 = "Entered By"
            Else
                .currCapName1 = "Checked By"
            End If

            .currColWidth(8, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With

    End Sub

    ''' <summary>
    ''' Returns True when the user lacks an allotment, which isLocked treats as a block. When the
    ''' USA_USER_POWER_SUBJECTS parameter is 0, allotments are not enforced and the function returns
    ''' False.
    ''' </summary>
    Private Function checkMarkEntryAllot() As Boolean
        If getParams("USA_USER_POWER_SUBJECTS", conReg, Nothing) <> 0 Then

            ' The option value -99999 means no single option is chosen. In that case a
            ' USAUserPower row for any subject in subjectIds within the division is enough to
            ' allow entry.
            If cboOption.SelectedValue = -99999 Then

                If Not isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " And CourseSubjectId in(" & subjectIds & ") And DivisionId=" & cboDivison.SelectedValue, Nothing) Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' A specific option needs an allotment row matching the selected subject, the
                ' option subject and the division together.
                If Not isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " And CourseSubjectId=" & cboSubject.SelectedValue & " And SubjectId=" & cboOption.SelectedValue & " And DivisionId=" & cboDivison.SelectedValue, Nothing) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Sets the form field courseSubjectTrialId in two lookups: subject plus assessment give
    ''' CourseSubjectAssessmentId, then that id plus term and trial give the trial id. Passing
    ''' tranObj runs both reads inside the caller's transaction.
    ''' </summary>
    Private Sub getCourseSubjectTrialId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim dt, dt1 As DataTable
        Dim courseSubjectAssessmentId As New Long
        Dim strSelect As String
        ' subjectIds follows "=" here, so on this path it must hold exactly one id, unlike the IN
        ' list in isnotDoneMarkEntryTrial.
        strSelect = "select CourseSubjectAssessmentId,AssessmentShort from USACourseSubjectAssessment INNER JOIN USAAssessmentMaster 
                                ON USACourseSubjectAssessment.AssessmentId = USAAssessmentMaster.AssessmentId 
                                WHERE CourseSubjectId =" & subjectIds & " and USACourseSubjectAssessment.AssessmentId=" & cboAssessPromo.SelectedValue & ""

        If tranObj Is Nothing Then
            dt1 = getDataTable(strSelect, conSchool, Nothing)
        Else
            dt1 = getDataTable(strSelect, conSchool, tranObj)
        End If

        ' Only the first row is used, and at least one matching row is required; an empty result
        ' raises an exception on Rows(0).
        courseSubjectAssessmentId = dt1.Rows(0).Item("CourseSubjectAssessmentId")

        Dim subTrialSelect As String = "Select USACourseSubjectTrial.CourseSubjectTrialId From USACourseSubjectTrial Where  USACourseSubjectTrial.CourseSubjectAssessmentId =" & courseSubjectAssessmentId & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue
        If tranObj Is Nothing Then
            dt = getDataTable(subTrialSelect, conSchool, Nothing)
        Else
            dt = getDataTable(subTrialSelect, conSchool, tranObj)
        End If

        ' This field is read afterwards by getCourseSubjectTrialTools, checkMarkEntryLock and
        ' checkDateEntryLock.
        courseSubjectTrialId = dt.Rows(0).Item("CourseSubjectTrialId")
    End Sub
    ''' <summary>
    ''' Same two-step lookup as getCourseSubjectTrialId, but for an explicit subject id. This lets a
    ''' caller resolve each subject in turn; it overwrites the same courseSubjectTrialId field.
    ''' </summary>
    Private Sub getCourseSubjectTrialIdForAll(ByVal SubID As String, Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim dt, dt1 As DataTable
        Dim courseSubjectAssessmentId As New Long
        Dim strSelect As String
        strSelect = "select CourseSubjectAssessmentId,AssessmentShort from USACourseSubjectAssessment INNER JOIN USAAssessmentMaster 
                                ON USACourseSubjectAssessment.AssessmentId = USAAssessmentMaster.AssessmentId 
                                WHERE CourseSubjectId =" & SubID & " and USACourseSubjectAssessment.AssessmentId=" & cboAssessPromo.SelectedValue & ""

        If tranObj Is Nothing Then
            dt1 = getDataTable(strSelect, conSchool, Nothing)
        Else
            dt1 = getDataTable(strSelect, conSchool, tranObj)
        End If

        courseSubjectAssessmentId = dt1.Rows(0).Item("CourseSubjectAssessmentId")

        Dim subTrialSelect As String = "Select USACourseSubjectTrial.CourseSubjectTrialId From USACourseSubjectTrial Where  USACourseSubjectTrial.CourseSubjectAssessmentId =" & courseSubjectAssessmentId & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue
        If tranObj Is Nothing Then
            dt = getDataTable(subTrialSelect, conSchool, Nothing)
        Else
            dt = getDataTable(subTrialSelect, conSchool, tranObj)
        End If

        courseSubjectTrialId = dt.Rows(0).Item("CourseSubjectTrialId")
    End Sub
    ''' <summary>
    ''' Returns True when getUserPowerFinal reports "Y" for the resolved trial, subject and
    ''' division. For the subject values -9999 and -9998 no lookup runs, and the function falls
    ''' through to its default of False.
    ''' </summary>
    Private Function checkMarkEntryLock() As Boolean

        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            getCourseSubjectTrialId()
            If getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivison.SelectedValue, Nothing) = "Y" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' The order matters: the checks short-circuit, so a failed allotment check shows its message
    ''' and stops before the lock queries run. Every block shows the same message and returns True.
    ''' </summary>
    Private Function isLocked() As Boolean
        If gLoginUserPowerId <> 1 Then
            If checkMarkEntryAllot() Then
                uMsgE("User has no power to Generate this data")
                Return True
            ElseIf checkMarkEntryLock() Then
                uMsgE("User has no power to Generate this data")
                Return True
            ElseIf checkDateEntryLock() Then
                uMsgE("User has no power to Generate this data")
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Percentage is curTot divided by totCnt, times 100, passed through ourRound. For example, 3
    ''' of 8 gives 37.5 before rounding. totCnt must be greater than zero, and the rounded value
    ''' must fit the progress bar's range.
    ''' </summary>
    Private Sub setProgressBar(ByVal totCnt As Long, ByVal curTot As Long)
        Dim percntage As Decimal
        percntage = (curTot / totCnt) * 100
        percntage = ourRound(percntage)
        Me.ProgressBar1.Value = Convert.ToInt32(percntage)
        Me.LaPbPer.Text = ourRound(percntage) & "%"
    End Sub

    ''' <summary>
    ''' Lists the tools of the current courseSubjectTrialId, ordered by ToolOrder and then name. The
    ''' row count is used as the tool total in checkDateEntryLock.
    ''' </summary>
    Private Function getCourseSubjectTrialTools(Optional ByVal transObj As OleDbTransaction = Nothing) As DataTable
        Dim strSelect As String = String.Empty
        strSelect = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark  FROM USACourseSubjectTrialTool INNER JOIN USAToolMaster ON USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId " &
                          " WHERE USACourseSubjectTrialTool.CourseSubjectTrialId=" & courseSubjectTrialId &
                          " ORDER BY USACourseSubjectTrialTool.ToolOrder,ToolName"
        Dim dt As DataTable
        If transObj Is Nothing Then
            dt = getDataTable(strSelect, conSchool, Nothing)
        Else
            dt = getDataTable(strSelect, conSchool, transObj)
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Returns True only when the current trial is date-locked for the division. Every tool has to
    ''' be finalised with a LockDate on or before the server date; with no tool rows, a finalised
    ''' lock at option or trial level is enough. With no USAUserPowerFinal row carrying a LockDate
    ''' it returns False, as it does for the subject values -9999 and -9998.
    ''' </summary>
    Private Function checkDateEntryLock() As Boolean
        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            Dim strSelect As String = ""
            Dim finalId As Integer = -1
            Dim finalOptionId As Integer = -1
            Dim dt1 As DataTable
            getCourseSubjectTrialId()
            Dim cmd1 As OleDbCommand
            Dim dt As DataTable = getCourseSubjectTrialTools()
            ' toolNo is a form field, so the tool count stays available after this check.
            toolNo = dt.Rows.Count

            ' ExecuteScalar gives Nothing when no row matches, so finalId keeps -1 as the "no
            ' final record" marker. conSchool must already be open for these commands.
            strSelect = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivison.SelectedValue & ")"
            cmd1 = New OleDbCommand(strSelect, conSchool)

            If cmd1.ExecuteScalar IsNot Nothing Then
                finalId = cmd1.ExecuteScalar
            End If

            ' An enabled option combo means locks are held per option subject, which adds a
            ' USAUserPowerFinalOption level between the final record and its tools.
            If cboOption.Enabled = True Then
                If finalId <> -1 Then
                    strSelect = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                    cmd1 = New OleDbCommand(strSelect, conSchool)

                    If cmd1.ExecuteScalar IsNot Nothing Then
                        finalOptionId = cmd1.ExecuteScalar
                    End If

                    If finalOptionId <> -1 Then
                        ' Dates are written as #MM/dd/yyyy# using the invariant culture, the
                        ' Access-style date literal, so the comparison does not depend on the
                        ' machine's regional settings.
                        strSelect = "Select USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        dt1 = getDataTable(strSelect, conSchool, Nothing)

                        If dt1.Rows.Count > 0 Then
                            ' A partial set of locked tools does not lock the trial. For example,
                            ' with toolNo 4, four matching rows return True while three return
                            ' False.
                            If dt1.Rows.Count = toolNo Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            ' No tool-level lock exists, so the option record itself decides:
                            ' finalised with a LockDate on or before the server date means locked.
                            strSelect = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinalOption.Finalised = 'Y') And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            cmd1 = New OleDbCommand(strSelect, conSchool)

                            If cmd1.ExecuteScalar IsNot Nothing Then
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
                ' Without an option, tools are checked directly under the final record, and the
                ' final record itself is the fallback.
                If finalId <> -1 Then
                    strSelect = "Select   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    dt1 = getDataTable(strSelect, conSchool, Nothing)

                    If dt1.Rows.Count > 0 Then
                        If dt1.Rows.Count = toolNo Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        ' The fallback here needs USAUserPowerFinal itself to be finalised and
                        ' past its LockDate.
                        strSelect = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & finalId & ") AND (DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'Y') And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        cmd1 = New OleDbCommand(strSelect, conSchool)

                        If cmd1.ExecuteScalar IsNot Nothing Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    Return False
                End If
            End If
        End If
    End Function

End Class
