' Part of a mark entry upload form: it checks the selection criteria, asks the user to confirm
' deletion, and builds the list of users whose subject rights still allow entry. getUserDetails
' reads the course, part and user combo boxes into SQL filters. It merges subject and sub-subject
' rights into the shared dtUsers table and drops rows already finalised for the chosen assessment,
' term and trial. getDetails and DatewiseLckIsDone only test whether dtUsers holds rows after
' their fill call, so dtUsers must be rebuilt before it is read. TrmLockStatus is also set by that
' rebuild.
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    Dim cnstFormCaption As String
    Dim dtUsers As DataTable
    ''' <summary>
    ''' Reset to 0 on each getUserDetails call, and set to 1 when any user row matched a finalised,
    ''' unlocked row.
    ''' </summary>
    Dim TrmLockStatus As Integer
    Dim ToolId As Integer
    Dim SubSubjectId As Integer

    Private Function isValidCancel()
        ' The checks run in combo order, so only the first unchosen criterion is reported and
        ' focused. The -99999 value is the one the prompts treat as nothing chosen.
        If cboPart.SelectedValue = -99999 Then
            uMsgE(" Select Part")
            cboPart.Focus()
            isValidCancel = False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            isValidCancel = False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            isValidCancel = False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            isValidCancel = False
        Else
            isValidCancel = True
        End If
    End Function

    Private Function confirmationMsg()
        Dim reply
        ' DefaultButton2 makes No the default, so pressing Enter does not confirm the delete.
        reply = MsgBox("Uploaded details and Online Mark entries of specified Criteria will be deleted!" + vbCrLf + "Do you want to continue ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, "Confirm " + cnstFormCaption + " Remove ")
        If reply = MsgBoxResult.Yes Then
            confirmationMsg = True
        ElseIf reply = MsgBoxResult.No Then
            confirmationMsg = False
        End If
    End Function

    Private Function getDetails()
        ' getUserDetails assigns dtUsers as a side effect, and the count below reads that fresh
        ' table.
        getUserDetails()
        If dtUsers.Rows.Count > 0 Then
            getDetails = True
        Else
            getDetails = False
        End If
    End Function

    '--------------------------------------------------------------------------------------------------------------------------
    ' Usage   : To get List of users
    '--------------------------------------------------------------------------------------------------------------------------
    Private Function getUserDetails()
        Dim i As Integer = 0
        ' Each condition starts from a true clause so every optional filter can be appended with a
        ' leading AND, whether or not an earlier one was added.
        Dim strUserCondition As String = " 1=1"
        Dim strUserPwCondition As String = " 1=1"
        Dim strFinalCondition As String = "And 1=1"
        TrmLockStatus = 0

        ' User and course use -9999 as their unselected value, while part uses -99999. Each filter
        ' is added only when a real value is chosen.
        If cboUser.SelectedValue <> -9999 Then
            strUserCondition = strUserCondition & " AND ((USAUserPower.UserId)= " & cboUser.SelectedValue & " )"
        End If

        If cboCourse.SelectedValue <> -9999 Then
            strUserCondition = strUserCondition & " AND ((USACoursePart.CourseId)= " & cboCourse.SelectedValue & " )"
        End If
        If cboPart.SelectedValue <> -99999 Then
            strUserCondition = strUserCondition & " AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & " )"
        End If

        Dim dtUsersWithoutSubSubId As DataTable = getDataTable("SELECT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId, USACoursePart.CourseId ,USACoursePart.CoursePartId FROM USACoursePart 
                    INNER JOIN (USAUserPower INNER JOIN USACourseSubject ON USAUserPower.CourseSubjectId = USACourseSubject.CourseSubjectId)
                    ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where " & strUserCondition, conSchool, Nothing)

        If cboUser.SelectedValue <> -9999 Then
            strUserPwCondition = strUserPwCondition & " AND ((USAUserPowerSubSubject.UserId)= " & cboUser.SelectedValue & " )"
        End If

        If cboCourse.SelectedValue <> -9999 Then
            strUserPwCondition = strUserPwCondition & " AND ((USACoursePart.CourseId)= " & cboCourse.SelectedValue & " )"
        End If
        If cboPart.SelectedValue <> -99999 Then
            strUserPwCondition = strUserPwCondition & " AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & " )"
        End If

        ' Sub-subject rights live in a separate table. The alias SubSubjectId keeps the name apart
        ' from the SubjectId column of the first query.
        Dim dtSubSubjects As DataTable = getDataTable("SELECT USAUserPowerSubSubject.UserId, USAUserPowerSubSubject.CourseSubjectId, USAUserPowerSubSubject.DivisionId, USAUserPowerSubSubject.SubjectId as SubSubjectId, USACoursePart.CoursePartId, USACoursePart.CourseId
                    FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId
                    Where " & strUserPwCondition, conSchool, Nothing)

        ' The extra column lets both sources share one schema. Rows from the first query keep it
        ' empty.
        dtUsersWithoutSubSubId.Columns.Add("SubSubjectId")

        If dtSubSubjects.Rows.Count > 0 Then
            For k As Integer = 0 To dtSubSubjects.Rows.Count - 1
                ' The values must follow the column order of the first query plus the added
                ' column. SubjectId and ToolId stay DBNull because sub-subject rights carry
                ' neither.
                dtUsersWithoutSubSubId.Rows.Add(New Object() {dtSubSubjects.Rows(k)("UserId"), dtSubSubjects.Rows(k)("CourseSubjectId"), dtSubSubjects.Rows(k)("DivisionId"), DBNull.Value, DBNull.Value, dtSubSubjects.Rows(k)("CourseId"), dtSubSubjects.Rows(k)("CoursePartId"), dtSubSubjects.Rows(k)("SubSubjectId")})
            Next
        End If

        ' Clone copies the columns without rows, so dtUsers starts empty and receives only the
        ' rows kept by the loop below.
        dtUsers = dtUsersWithoutSubSubId.Clone()

        If cboCourse.SelectedValue <> -9999 Then
            strFinalCondition = strFinalCondition & " AND ((USACoursePart.CourseId)= " & cboCourse.SelectedValue & " )"
        End If
        If cboPart.SelectedValue <> -99999 Then
            strFinalCondition = strFinalCondition & " AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & " )"
        End If

        ' The condition starts with "And" because it follows the Finalised clause. This query is
        ' not filtered by user, so finalisation by anyone blocks the matching subject and division
        ' for all users.
        Dim dtFinalised As DataTable = getDataTable("SELECT Distinct USAUserPowerFinal.FinalId,USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinal.Finalised, USACoursePart.CourseId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId
                FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                WHERE (((USAUserPowerFinal.Finalised)='Y') " & strFinalCondition & " AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")  And LockDate IS NULL )", conSchool, Nothing)

        ' A user row is kept only when no finalised, unlocked row has the same CourseSubjectId and
        ' DivisionId. For example, user row (12, 3) is dropped if dtFinalised holds (12, 3), but kept
        ' if dtFinalised only holds (12, 4).
        For k As Integer = 0 To dtUsersWithoutSubSubId.Rows.Count - 1
            ' Reset for each user row, so one match marks only that row for dropping.
            i = 0
            For j As Integer = 0 To dtFinalised.Rows.Count - 1
                ' Every finalised row is scanned even after a match. VB's And evaluates both
                ' comparisons.
                If dtFinalised.Rows(j)("CourseSubjectId") = dtUsersWithoutSubSubId.Rows(k)("CourseSubjectId") And dtFinalised.Rows(j)("DivisionId") = dtUsersWithoutSubSubId.Rows(k)("DivisionId") Then
                    i = 1
                    TrmLockStatus = 1
                End If
            Next

            If i = 0 Then
                ' ImportRow copies the row into dtUsers, which has the same schema from the
                ' earlier Clone.
                dtUsers.ImportRow(dtUsersWithoutSubSubId.Rows(k))
            End If
        Next

        Return dtUsers
    End Function

    Private Function DatewiseLckIsDone()
        ' The result depends on dtUsers holding rows after getDatewiseDetails runs. It returns
        ' True for one or more rows and False for zero.
        getDatewiseDetails()
        If dtUsers.Rows.Count > 0 Then
            DatewiseLckIsDone = True
        Else
            DatewiseLckIsDone = False
        End If
    End Function
End Class
