' Decides whether the current user may open the selected mark-entry sheet, and loads the ids and
' limits the sheet needs. isValidView walks the form's selections in order and then calls
' isLocked. For users whose power id is not 1, isLocked runs the allotment, mark-entry and date
' checks and finally checkDateAndUserLock, which rebuilds the shared dtUserLck table from the
' user's tool powers minus finalised, date-locked tools. getMaxMark calls getPartId first, because
' the values it stores in cboPart.Tag, gradeTypeId and entryMethod drive both the max-mark display
' and isValidGradingScale. getIds fills trialEntryId and trialEntryById and can run inside a
' caller's transaction.
Imports System.Data.OleDb
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Returns True when, after locked tools are removed, the user holds no usable tool power on
    ''' this trial, and False when at least one row remains in dtUserLck. No return type is
    ''' declared, so the Boolean comes back as Object. For power id 1 the queries are skipped and
    ''' dtUserLck stays empty, so the result is True.
    ''' </summary>
    Private Function checkDateAndUserLock()
        Dim mainFinalId As Integer, subjectFinalId As Integer, strSql As String = String.Empty, toolString As String = "", cmd As OleDbCommand, tempDt As New DataTable

        If gLoginUserPowerId <> 1 Then

            ' -1 means no record was found, and each later step runs only when the step before
            ' replaced it with a real id.
            mainFinalId = -1
            subjectFinalId = -1
            strSql = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
            cmd = New OleDbCommand(strSql, conSchool)

            ' ExecuteScalar returns Nothing when the query yields no row, so the id stays -1 when
            ' the trial and division have no dated lock.
            If cmd.ExecuteScalar() IsNot Nothing Then
                mainFinalId = cmd.ExecuteScalar()
            End If
            If mainFinalId <> -1 Then
                strSql = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & mainFinalId & "))"
                cmd = New OleDbCommand(strSql, conSchool)
                ' Tool locks are gathered only when the final record has no sub-subject rows. If
                ' any such row exists, tempDt stays empty and no tool is excluded.
                If cmd.ExecuteScalar() Is Nothing Then
                    ' With an option selected, locks come through the option's FinalOptionId;
                    ' without one they come straight from the final record in the Else branch.
                    If cboOption.Enabled = True Then
                        strSql = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE  (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & mainFinalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                        cmd = New OleDbCommand(strSql, conSchool)
                        If cmd.ExecuteScalar() IsNot Nothing Then
                            subjectFinalId = cmd.ExecuteScalar()
                            If subjectFinalId <> -1 Then
                                ' Only tools marked Finalised 'Y' whose lock date is on or before
                                ' the server date count as locked. The date is written MM/dd/yyyy
                                ' with the invariant culture inside # signs, the Jet/Access date
                                ' literal form, so the comparison does not depend on the machine's
                                ' regional settings.
                                strSql = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinalOption ON USAUserPowerFinalTool.FinalOptionId = USAUserPowerFinalOption.FinalOptionId INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & mainFinalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & subjectFinalId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                tempDt = getDataTable(strSql, conSchool, Nothing)
                            End If
                        End If
                    Else
                        strSql = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinal.FinalId = " & mainFinalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        tempDt = getDataTable(strSql, conSchool, Nothing)
                    End If
                End If
            End If
        End If

        ' Joins the non-null ToolIds into a comma list for the NOT IN filter below; ToolIds 3,
        ' null and 7 give "3,7".
        If tempDt.Rows.Count > 0 Then
            For i As Integer = 0 To tempDt.Rows.Count - 1
                If Not IsDBNull(tempDt.Rows(i)("ToolId")) Then
                    toolString &= If(toolString = "", String.Empty, ",") & tempDt.Rows(i)("ToolId").ToString
                End If
            Next
        End If
        ' These shared tables and Tool are reset on every call, including for power id 1, so lock
        ' data from an earlier selection is not carried over.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()
        If cboOption.Enabled = True Then
            If gLoginUserPowerId <> 1 Then
                ' An empty list would produce NOT IN (), which is invalid SQL, so the unfiltered
                ' query is used when nothing is locked.
                If toolString = "" Then
                    strSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                    strSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & toolString & ") )"
                End If
                dtUserLck = getDataTable(strSql, conSchool, Nothing)
            End If
        Else
            If gLoginUserPowerId <> 1 Then
                If toolString = "" Then
                    strSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                Else
                    strSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & toolString & ") )"
                End If
                dtUserLck = getDataTable(strSql, conSchool, Nothing)
            End If
        End If

        ' Keeps only power rows whose tool is attached to this trial; rows with a null ToolId or
        ' with no USACourseSubjectTrialTool match are dropped. Example: powers on tools 3, 5 and
        ' 9, with only 5 in the trial, leave one row, so the function returns False.
        If dtUserLck.Rows.Count > 0 Then

            Dim tempUserDt As DataTable = dtUserLck.Copy
            ' Clone copies the schema without rows, giving an empty table to import the kept rows
            ' into.
            Dim finalUserDt As DataTable = dtUserLck.Clone

            dtUserLck.Rows.Clear()

            For i As Integer = 0 To tempUserDt.Rows.Count - 1
                If Not IsDBNull(tempUserDt.Rows(i)("ToolId")) Then
                    strSql = "SELECT  top 1 USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark  FROM USACourseSubjectTrialTool INNER JOIN USAToolMaster On USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId   WHERE(((USACourseSubjectTrialTool.ToolId) = " & tempUserDt.Rows(i)("ToolId") & ") And ((USACourseSubjectTrialTool.CourseSubjectTrialId) = " & courseSubjectTrialId & "))"
                    cmd = New OleDbCommand(strSql, conSchool)
                    If cmd.ExecuteScalar() IsNot Nothing Then
                        finalUserDt.ImportRow(tempUserDt.Rows(i))
                    End If
                End If
            Next
            dtUserLck = finalUserDt.Copy
        End If

        If dtUserLck.Rows.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True, after showing a message, as soon as one check forbids the view; power id 1
    ''' always gets False. tempFinalId is reset here so the last check can tell whether an earlier
    ''' call set it.
    ''' </summary>
    Private Function isLocked() As Boolean
        tempFinalId = -1
        If gLoginUserPowerId <> 1 Then
            If checkMarkEntryAllot() = True Then
                uMsgE("User has no power to view this data")
                Return True
            End If

            If checkMarkEntryLock() = True Then
                uMsgE("User has no power to view this data")
                Return True
            End If
            If checkDateEntryLock() = True Then
                uMsgE("User has no power to view this data")
                Return True
            End If
            ' And does not short-circuit, so checkDateAndUserLock always runs and rebuilds
            ' dtUserLck even when tempFinalId is -1. The view is refused only when the function
            ' returns True and tempFinalId no longer holds -1.
            If checkDateAndUserLock() And tempFinalId <> -1 Then
                uMsgE("User has no power to view this data")
                Return True
            End If
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks run top to bottom and stop at the first failure, focusing the control to fix; -99999
    ''' is the combos' "nothing selected" value. The lock and grading checks come last because they
    ''' query with the selected ids.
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
        ElseIf isValidOption() = True Then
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
        ElseIf cboTool.SelectedValue = -99999 Then
            uMsgE(" Select Tool")
            cboTool.Focus()
            Return False
        ElseIf isValidTool() = True Then
            initSet()
            btnView.Focus()
            Return False
        ElseIf isLocked() = True Then
            btnView.Focus()
            Return False
        ElseIf isValidGradingScale() = True Then
            uMsgE("Set Grading scale of Min% and Max % using Grade")
            btnView.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True, meaning the scale is missing, when the part is Part 1 and no grade of
    ''' gradeTypeId has both a minimum and a maximum percentage; other parts always pass. getPartId
    ''' must already have set gradeTypeId and cboPart.Tag.
    ''' </summary>
    Private Function isValidGradingScale() As Boolean
        Dim strSql As String
        If cboPart.Tag = gcnstPart1Id Then
            strSql = "SELECT 1 From USAGradeMaster Where (((USAGradeMaster.MinPercentage) Is Not Null) And ((USAGradeMaster.MaxPercentage) Is Not Null) And ((USAGradeMaster.GradeTypeId) =" & gradeTypeId & ")) "
            Dim cmd As New OleDbCommand
            cmd = New OleDbCommand(strSql, conSchool)
            Return If(cmd.ExecuteScalar Is Nothing, True, False)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Part 1 shows the trial's own MaxMark, entry method "M" shows the highest GradePoint of the
    ''' part's grade type, and any other part hides the box.
    ''' </summary>
    Private Sub getMaxMark()
        Dim strSql As String
        getPartId()
        uVisibleControls(True, txtMaxMark, lblMaxMark)
        ' getPartId leaves Tag as an empty string when no part row matches, and VB compares that
        ' as equal to Nothing. So nothing is loaded, and the controls stay visible with their
        ' previous text.
        If cboPart.Tag <> Nothing Then
            If cboPart.Tag = gcnstPart1Id Then
                strSql = "SELECT USACourseSubjectTrial.MaxMark From USACourseSubjectTrial  Where (((USACourseSubjectTrial.CourseSubjectTrialId) =" & courseSubjectTrialId & "))"
                dt = getDataTable(strSql, conSchool, Nothing)
                If dt.Rows.Count > 0 Then
                    txtMaxMark.Text = dt.Rows(0)("MaxMark")
                End If
            ElseIf entryMethod = "M" Then
                strSql = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
                dt = getDataTable(strSql, conSchool, Nothing)
                ' MAX returns one row even when the grade type has no grades, holding DBNull,
                ' hence the null check.
                If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)(0)) Then
                    txtMaxMark.Text = dt.Rows(0)(0)
                End If
            Else
                uVisibleControls(False, txtMaxMark, lblMaxMark)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Defaults are set first, so a missing CoursePartId leaves Tag empty, gradeTypeId -1 and
    ''' entryMethod empty instead of the previous part's values. The optional transaction lets
    ''' callers read inside their own transaction.
    ''' </summary>
    Private Sub getPartId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim strSql As String
        cboPart.Tag = ""
        gradeTypeId = -1
        entryMethod = String.Empty
        dt = New DataTable
        strSql = "SELECT PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE CoursePartId=" & cboPart.SelectedValue
        dt = getDataTable(strSql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            cboPart.Tag = dt.Rows(0)("PartId")
            gradeTypeId = dt.Rows(0)("GradeTypeId")
            entryMethod = dt.Rows(0)("EntryMethod")
        End If
    End Sub

    ''' <summary>
    ''' Both ids are reset to -1 and stay -1 when no matching row exists; trialEntryById is looked
    ''' up only once a trialEntryId is found.
    ''' </summary>
    Private Sub getIds(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim cmd As New OleDbCommand, strSql As String
        '--------get CourseSubjectTrialId------------
        trialEntryId = -1
        trialEntryById = -1
        getCourseSubjectTrialId(transObj)
        '---------get TrialEntryId------------------------
        strSql = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId
        ' OleDb rejects a command on a connection with a pending transaction unless the command is
        ' enlisted in it, hence the two constructors.
        If transObj Is Nothing Then
            cmd = New OleDbCommand(strSql, conSchool)
        Else
            cmd = New OleDbCommand(strSql, conSchool, transObj)
        End If
        If cmd.ExecuteScalar() IsNot Nothing Then
            trialEntryId = cmd.ExecuteScalar()
            '--------get TrialEntryById----------------------
            strSql = "Select USATrialEntryBy.TrialEntryById FROM USATrialEntryBy WHERE USATrialEntryBy.TrialEntryId=" & trialEntryId & " And USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue
            ' The option filter is added only when the option combo is enabled, the same rule the
            ' lock queries follow.
            If cboOption.Enabled = True Then
                strSql &= " And USATrialEntryBy.SubjectId =" & cboOption.SelectedValue
            End If
            If transObj Is Nothing Then
                cmd = New OleDbCommand(strSql, conSchool)
            Else
                cmd = New OleDbCommand(strSql, conSchool, transObj)
            End If
            If cmd.ExecuteScalar() IsNot Nothing Then
                trialEntryById = cmd.ExecuteScalar()
            End If
        End If

    End Sub
End Class
