' Builds the list of staff subject assignments for the chosen user, course and part, and separates
' them by lock state. getUserDetails merges subject and sub-subject assignments into one table.
' Each assignment with a finalised, undated record for the chosen assessment, term and trial goes
' to dtSubjectStatus as locked; the rest go to dtUsers. DatewiseLckIsDone reads dtUsers after
' calling getDatewiseDetails, so both methods share that field.
Imports System.IO.File
Imports Microsoft.Reporting.WinForms
Imports System.Data.SqlClient
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Transfer
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    Private Function getUserDetails()
        Dim LockStatus As Integer = 0
        ' Each condition starts as a tautology so every optional filter can be appended with " AND
        ' ..." whether or not an earlier one was added.
        Dim StrCondition As String = " 1=1"
        Dim StrSubSubCondition As String = " 1=1"
        ' This seed already carries its own "And" because it is spliced after the Finalised test
        ' inside the third query's WHERE clause.
        Dim strCondition1 As String = "And 1=1"
        ' Stays 0 unless at least one assignment matches a finalised record below.
        TrmLockStatus = 0
        ' Rows.Add further down is positional, so the column order set here must match the
        ' argument order of those calls.
        dtSubjectStatus.Columns.Clear()
        dtSubjectStatus.Columns.Add("UserName")
        dtSubjectStatus.Columns.Add("Division")
        dtSubjectStatus.Columns.Add("Subject")
        dtSubjectStatus.Columns.Add("OptSubject")
        dtSubjectStatus.Columns.Add("SubSubject")
        dtSubjectStatus.Columns.Add("Term")
        dtSubjectStatus.Columns.Add("Assessment")
        dtSubjectStatus.Columns.Add("Status")

        ' A combo value of -9999 means no filter. For example, user 12 with the other combos at
        ' -9999 gives " 1=1 AND ((USAUserPower.UserId)= 12 )".
        If cboUser.SelectedValue <> -9999 Then StrCondition = StrCondition & " AND ((USAUserPower.UserId)= " & CLng(cboUser.SelectedValue) & " )"
        If cboCourse.SelectedValue <> -9999 Then StrCondition = StrCondition & " AND ((USACoursePart.CourseId)= " & CLng(cboCourse.SelectedValue) & " )"
        If cboPart.SelectedValue <> -9999 Then StrCondition = StrCondition & " AND ((USACoursePart.PartId)= " & CLng(cboPart.SelectedValue) & " )"
        Dim dtTemp As DataTable = getDataTable("SELECT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId, USACoursePart.CourseId ,USACoursePart.CoursePartId FROM USACoursePart 
                    INNER JOIN (USAUserPower INNER JOIN USACourseSubject ON USAUserPower.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                    ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where " & StrCondition, conSchool, Nothing)


        ' The same three filters are applied to the sub-subject assignment table.
        If cboUser.SelectedValue <> -9999 Then StrSubSubCondition = StrSubSubCondition & " AND ((USAUserPowerSubSubject.UserId)= " & CLng(cboUser.SelectedValue) & " )"
        If cboCourse.SelectedValue <> -9999 Then StrSubSubCondition = StrSubSubCondition & " AND ((USACoursePart.CourseId)= " & CLng(cboCourse.SelectedValue) & " )"
        If cboPart.SelectedValue <> -9999 Then StrSubSubCondition = StrSubSubCondition & " AND ((USACoursePart.PartId)= " & CLng(cboPart.SelectedValue) & " )"
        Dim dtSubSubjectId As DataTable = getDataTable("SELECT USAUserPowerSubSubject.UserId, USAUserPowerSubSubject.CourseSubjectId, USAUserPowerSubSubject.DivisionId, USAUserPowerSubSubject.SubjectId as SubSubjectId, USACoursePart.CoursePartId, USACoursePart.CourseId
                    FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId
                    Where " & StrSubSubCondition, conSchool, Nothing)

        ' Sub-subject rows are appended by position: SubjectId and ToolId are set to null and the
        ' sub-subject id goes in the new last column. Rows from the first query keep a null
        ' SubSubjectId.
        dtTemp.Columns.Add("SubSubjectId")
        If dtSubSubjectId.Rows.Count > 0 Then
            For i As Integer = 0 To dtSubSubjectId.Rows.Count - 1
                dtTemp.Rows.Add(dtSubSubjectId.Rows(i)("UserId"), dtSubSubjectId.Rows(i)("CourseSubjectId"), dtSubSubjectId.Rows(i)("DivisionId"), DBNull.Value, DBNull.Value, dtSubSubjectId.Rows(i)("CourseId"), dtSubSubjectId.Rows(i)("CoursePartId"), dtSubSubjectId.Rows(i)("SubSubjectId"))
            Next
        End If
        ' Clone copies only the schema, so dtUsers starts empty on every call.
        dtUsers = dtTemp.Clone()
        ' No user filter is applied here, so finalised records are matched to assignments by
        ' course subject and division only.
        If cboCourse.SelectedValue <> -9999 Then strCondition1 = strCondition1 & " AND ((USACoursePart.CourseId)= " & CLng(cboCourse.SelectedValue) & " )"
        If cboPart.SelectedValue <> -9999 Then strCondition1 = strCondition1 & " AND ((USACoursePart.PartId)= " & CLng(cboPart.SelectedValue) & " )"


        Dim dtTemp1 As DataTable = getDataTable("SELECT Distinct USAUserPowerFinal.FinalId,USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinal.Finalised, USACoursePart.CourseId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId
                FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                WHERE (((USAUserPowerFinal.Finalised)='Y') " & strCondition1 & " AND ((USACourseSubjectAssessment.AssessmentId)=" & CLng(cboAssessment.SelectedValue) & ") AND ((USACourseSubjectTrial.TermId)=" & CLng(cboTerm.SelectedValue) & ") AND ((USACourseSubjectTrial.TrialId)=" & CLng(cboTrial.SelectedValue) & ")  And LockDate IS NULL )", conSchool, Nothing)

        ' An assignment counts as locked if any finalised row shares both its CourseSubjectId and
        ' its DivisionId. The scan is rows times rows and does not stop at the first match.
        For j As Integer = 0 To dtTemp.Rows.Count - 1
            LockStatus = 0
            For k As Integer = 0 To dtTemp1.Rows.Count - 1
                If dtTemp1.Rows(k)("CourseSubjectId") = dtTemp.Rows(j)("CourseSubjectId") And dtTemp1.Rows(k)("DivisionId") = dtTemp.Rows(j)("DivisionId") Then
                    LockStatus = 1
                    TrmLockStatus = 1
                End If
            Next
            If LockStatus = 0 Then
                dtUsers.ImportRow(dtTemp.Rows(j))
            Else
                ' A null SubjectId marks a row that came from the sub-subject query or a plain
                ' subject assignment. The Subject column receives the CourseSubjectId, and the
                ' Term and Assessment columns receive the selected term and trial values.
                If IsDBNull(dtTemp.Rows(j)("SubjectId")) Then
                    If IsDBNull(dtTemp.Rows(j)("SubSubjectId")) Then
                        dtSubjectStatus.Rows.Add(dtTemp.Rows(j)("UserId"), dtTemp.Rows(j)("DivisionId"), dtTemp.Rows(j)("CourseSubjectId"), DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mark entry locking is done")
                    Else
                        dtSubjectStatus.Rows.Add(dtTemp.Rows(j)("UserId"), dtTemp.Rows(j)("DivisionId"), dtTemp.Rows(j)("CourseSubjectId"), DBNull.Value, dtTemp.Rows(j)("SubSubjectId"), cboTerm.SelectedValue, cboTrial.SelectedValue, "Mark entry locking is done")
                    End If
                Else
                    dtSubjectStatus.Rows.Add(dtTemp.Rows(j)("UserId"), dtTemp.Rows(j)("DivisionId"), dtTemp.Rows(j)("CourseSubjectId"), dtTemp.Rows(j)("SubjectId"), DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mark entry locking is done")
                End If
            End If
        Next
        ' Only unlocked assignments are returned. Locked ones are recorded in dtSubjectStatus.
        Return dtUsers
    End Function


    ''' <summary>
    ''' The result is True when dtUsers holds at least one row once getDatewiseDetails has run, and
    ''' False when it is empty.
    ''' </summary>
    Private Function DatewiseLckIsDone()
        Call getDatewiseDetails()
        If dtUsers.Rows.Count > 0 Then
            DatewiseLckIsDone = True
        Else
            DatewiseLckIsDone = False
        End If

    End Function


End Class
