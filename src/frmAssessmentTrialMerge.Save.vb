' Saves converted trial marks for each course subject found in the fetched data, then marks the
' matching user-power records as finalised, all inside the caller's OleDb transaction. The save
' method loads the marks and derives distinct lookup tables from them. It then converts marks to
' percentages and grades and splits the result per course subject. Users whose power id is 1 save
' each course subject directly. Other users save only where a USAUserPower row grants access, the
' final power is not "Y" and the date-entry lock check returns False. Form-level fields such as
' courseSubjectTrialId, userPowerLock and MarkEntryDoneorNot carry state between the helper calls.
Imports System.Data.OleDb
Partial Public Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' tranObj must be an open transaction on conSchool. Each command here is built with it because
    ''' OleDb refuses to run a command on a connection with a pending transaction unless the command
    ''' is enlisted in it. Nothing is committed or rolled back here, so the caller decides the
    ''' outcome of all saves and updates together.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        Dim drClassStudentPerDt() As DataRow
        Dim drClassStudentPerSubject() As DataRow
        Dim classStudentdt As New DataTable
        Dim dtCsv As New DataTable
        Dim slctcomd As New OleDbCommand
        Dim sql As String
        Dim Str As String = ""
        Dim dtSub As New DataTable
        Dim dtSubSave As New DataTable
        ' Reset for each run. userPowerLock is reassigned only in the finalisation block.
        ' MarkEntryDoneorNot turns to "YES" once any SaveAll call runs, so it stays "NO" when the
        ' permission or lock checks skip every course subject.
        userPowerLock = String.Empty
        MarkEntryDoneorNot = "NO"
        ' convertMarkDt is the source for all the distinct lookup tables below, so it must be
        ' loaded before them.
        convertMarkDt = getDataOfPromTrial(tranObj)
        ' ToTable(True, ...) keeps distinct value combinations. For example, rows with
        ' CourseSubjectId 5, 5 and 7 give a two-row table of 5 and 7, and the main loop runs once
        ' for each of those rows.
        dtCourseSubjectId = convertMarkDt.DefaultView.ToTable(True, "CourseSubjectId")
        dtAdmissionNo = convertMarkDt.DefaultView.ToTable(True, "AdmissionNo")
        dtSubjectOnly = convertMarkDt.DefaultView.ToTable(True, "SubjectId")
        ' Course subjects whose pairs here all have a null SubjectId later take the general, non
        ' subject-wise permission path.
        dtSubject = convertMarkDt.DefaultView.ToTable(True, "CourseSubjectId", "SubjectId")
        convertMarkIn(tranObj)
        ' Counts rows of the fetched marks, not distinct AdmissionNo values.
        TotalStudCount = convertMarkDt.Rows.Count()
        ' The progress display starts at 0% on a 0 to 100 scale; nothing in this method advances
        ' it.
        uVisibleControls(True, ProgressBar1, LaPbPer)
        LaPbPer.Text = "0%"
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 100
        ' classStudentdt holds the converted rows that are actually saved. It must carry
        ' CourseSubjectId, SubjectId and CourseSubjectTrialId columns because the filters and
        ' SaveAll arguments below read them.
        classStudentdt = CovertMarkPerAndGrade(convertMarkDt, tranObj)
        Dim ds As New DataSet

        For i As Integer = 0 To dtCourseSubjectId.Rows.Count - 1
            ' The filter string is built by concatenation, so CourseSubjectId must be numeric. An
            ' empty match skips the course subject entirely.
            drClassStudentPerDt = classStudentdt.Select("CourseSubjectId=" & dtCourseSubjectId.Rows(i)("CourseSubjectId"))
            If drClassStudentPerDt.Count > 0 Then
                dtCsv = drClassStudentPerDt.CopyToDataTable
                ' Power id 1 bypasses every permission and lock check and saves directly in the
                ' Else branch; any other id goes through the checks.
                If gLoginUserPowerId <> 1 Then
                    ' Example: course subject 5 has subjects 11 and 12, and the user holds a
                    ' USAUserPower row only for 11. Then just the rows for subject 11 are saved,
                    ' and 12 is skipped without any message.
                    drClassStudentPerSubject = dtSubject.Select("CourseSubjectId=" & dtCourseSubjectId.Rows(i)("CourseSubjectId") & " and SubjectId IS Not Null")
                    If drClassStudentPerSubject.Count > 0 Then
                        dtSub = drClassStudentPerSubject.CopyToDataTable
                        For k As Integer = 0 To dtSub.Rows.Count - 1
                            ' dtSubSave is used only for its first row's SubjectId, which equals
                            ' dtSub.Rows(k)'s value.
                            dtSubSave = dtSub.Select("SubjectId=" & dtSub.Rows(k)("SubjectId")).CopyToDataTable
                            If isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " And CourseSubjectId in(" & dtCsv.Rows(0)("CourseSubjectId") & ") And DivisionId=" & cboDivison.SelectedValue & " And SubjectId=" & dtSubSave.Rows(0)("SubjectId"), tranObj) = True Then
                                ' courseSubjectTrialId is a form-level field read immediately
                                ' after this call, so the call has to come first.
                                getCourseSubjectTrialIdForAll(dtCsv.Rows(0)("CourseSubjectId"), tranObj)
                                ' A final power value of "Y" blocks saving this course subject;
                                ' any other value lets the lock check run.
                                If getUserPowerFinal(courseSubjectTrialId, dtCsv.Rows(0)("CourseSubjectId"), cboDivison.SelectedValue, tranObj) <> "Y" Then
                                    Str = "Y" 'Subject wise
                                    ' Str "Y" asks for the subject-wise lock check with the
                                    ' specific SubjectId. Only a False result allows the save.
                                    If checkDateEntryLockForAll(dtCsv.Rows(0)("CourseSubjectId"), Str, dtSubSave.Rows(0)("SubjectId"), tranObj) = False Then

                                        Dim dtSub1 As New DataTable
                                        Dim selectedSubjectId As Long
                                        selectedSubjectId = dtSub.Rows(k)("SubjectId")
                                        ' Narrows the course subject's rows to the current
                                        ' subject, so SaveAll writes only rows the user holds
                                        ' power for. The trial id comes from the first row of the
                                        ' whole course subject.
                                        dtSub1 = dtCsv.Select("SubjectId=" & strCSV(dtSub.Rows(k)("SubjectId"))).CopyToDataTable
                                        SaveAll(dtSub1, tranObj, dtCourseSubjectId.Rows(i)("CourseSubjectId"), drClassStudentPerDt(0)("CourseSubjectTrialId"))
                                        MarkEntryDoneorNot = "YES"
                                    End If
                                End If
                            End If
                        Next
                    ElseIf isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " And CourseSubjectId in(" & dtCsv.Rows(0)("CourseSubjectId") & ") And DivisionId=" & cboDivison.SelectedValue, tranObj) = True Then
                        ' Reached when no subject-level pairs exist. Permission is checked at
                        ' course-subject and division level only, and the lock check runs in
                        ' general mode with no SubjectId.
                        getCourseSubjectTrialIdForAll(dtCsv.Rows(0)("CourseSubjectId"), tranObj)
                        If getUserPowerFinal(courseSubjectTrialId, dtCsv.Rows(0)("CourseSubjectId"), cboDivison.SelectedValue, tranObj) <> "Y" Then
                            Str = "N"     ' General
                            If checkDateEntryLockForAll(dtCsv.Rows(0)("CourseSubjectId"), Str, Nothing, tranObj) = False Then
                                ' The whole course subject's rows are saved in one call.
                                SaveAll(dtCsv, tranObj, dtCourseSubjectId.Rows(i)("CourseSubjectId"), drClassStudentPerDt(0)("CourseSubjectTrialId"))
                                MarkEntryDoneorNot = "YES"
                            End If
                        End If
                    End If
                Else
                    ' Save path for power id 1, with no permission or lock checks.
                    SaveAll(dtCsv, tranObj, dtCourseSubjectId.Rows(i)("CourseSubjectId"), drClassStudentPerDt(0)("CourseSubjectTrialId"))
                    MarkEntryDoneorNot = "YES"
                End If
            End If
        Next
        ' Finalisation runs only for users whose power id is not 1; power id 1 leaves the
        ' USAUserPowerFinal records untouched.
        If gLoginUserPowerId <> 1 Then
            ' -9999 and -9998 send the code to the per-course-subject loop in the Else branch. Any
            ' other value finalises one trial through getCourseSubjectTrialId and the form-level
            ' subjectIds.
            If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                getCourseSubjectTrialId(tranObj)
                userPowerLock = getUserPowerFinal(courseSubjectTrialId, subjectIds, cboDivison.SelectedValue, tranObj)
                ' A lock value of "T" triggers updateUserPowerFinal before the finalised flags are
                ' set.
                If userPowerLock = "T" Then
                    updateUserPowerFinal(courseSubjectTrialId, subjectIds, cboDivison.SelectedValue, tranObj)
                End If
                ' With the option box enabled, only tool and option rows for the selected option
                ' subject are finalised. Otherwise every tool row of the division and trial is.
                If cboOption.Enabled = True Then
                    ' Dates go in as Jet # literals in month/day/year order with the invariant
                    ' culture, so day and month are not swapped under a local date format. Only
                    ' rows whose LockDate is on or before the server date are finalised. Values
                    ' are concatenated into the SQL, so they must be numeric.
                    sql = "UPDATE (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId SET USAUserPowerFinalTool.Finalised = 'Y'
                         Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                    slctcomd.ExecuteNonQuery()

                    ' The same date cut-off applies to the option rows themselves, so an option
                    ' whose LockDate is still ahead of the server date stays unfinalised.
                    sql = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId SET USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                    slctcomd.ExecuteNonQuery()
                    ' The parent USAUserPowerFinal row is marked finalised only when, after the
                    ' two updates above, no option row for this division and trial is finalised.
                    ' If any option row is finalised, the parent row stays as it is.
                    If isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) = False Then
                        sql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                        slctcomd.ExecuteNonQuery()

                    End If
                Else
                    ' With no option, all tool rows whose lock date has passed are finalised, and
                    ' the next statement finalises the parent row.
                    sql = "  Update   USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                    slctcomd.ExecuteNonQuery()

                    ' The parent row is finalised under the same lock-date cut-off.
                    sql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                    slctcomd.ExecuteNonQuery()

                End If
            Else
                ' For the two sentinel selections, finalisation repeats per course subject from
                ' the saved data. courseSubjectTrialId is refreshed for each course subject before
                ' it is used.
                For k As Integer = 0 To dtCourseSubjectId.Rows.Count - 1
                    getCourseSubjectTrialIdForAll(dtCourseSubjectId.Rows(k)("CourseSubjectId"), tranObj)
                    userPowerLock = getUserPowerFinal(courseSubjectTrialId, dtCourseSubjectId.Rows(k)("CourseSubjectId"), cboDivison.SelectedValue, tranObj)
                    If userPowerLock = "T" Then
                        updateUserPowerFinal(courseSubjectTrialId, dtCourseSubjectId.Rows(k)("CourseSubjectId"), cboDivison.SelectedValue, tranObj)
                    End If
                    ' Uses the same subject split as the save loop. Subjects found here get
                    ' option-level updates guarded by USAUserPower; course subjects without them
                    ' fall through to the Else branch.
                    drClassStudentPerSubject = dtSubject.Select("CourseSubjectId=" & dtCourseSubjectId.Rows(k)("CourseSubjectId") & " and SubjectId IS Not Null")
                    If drClassStudentPerSubject.Count > 0 Then
                        dtSub = drClassStudentPerSubject.CopyToDataTable
                        For LoopDtSub As Integer = 0 To dtSub.Rows.Count() - 1
                            dtSubSave = dtSub.Select("SubjectId=" & dtSub.Rows(LoopDtSub)("SubjectId")).CopyToDataTable
                            ' Subjects without a USAUserPower row for this user and division are
                            ' skipped, as in the save loop, so no flags are set for them.
                            If isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " And CourseSubjectId in(" & dtCourseSubjectId.Rows(k)("CourseSubjectId") & ") And DivisionId=" & cboDivison.SelectedValue & " And SubjectId=" & dtSubSave.Rows(0)("SubjectId"), tranObj) = True Then
                                sql = "UPDATE (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId SET USAUserPowerFinalTool.Finalised = 'Y'
                                        Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  And (USAUserPowerFinalOption.SubjectId = " & dtSubSave.Rows(0)("SubjectId") & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                                slctcomd.ExecuteNonQuery()

                                sql = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId SET USAUserPowerFinalOption.Finalised = 'Y'
                                   Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & dtSubSave.Rows(0)("SubjectId") & ") And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                                slctcomd.ExecuteNonQuery()

                                ' This check runs after each subject, so once one option row is
                                ' finalised, later subjects no longer change the parent row.
                                If isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) = False Then
                                    sql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                    slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                                    slctcomd.ExecuteNonQuery()
                                End If
                            End If
                        Next
                    Else
                        ' Course subjects with no subject pairs finalise all their tool rows and
                        ' then the parent row under the lock-date cut-off, with no USAUserPower
                        ' check here.
                        sql = "  Update   USAUserPowerFinalTool INNER Join
                                 USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                                 Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                        slctcomd.ExecuteNonQuery()

                        sql = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        slctcomd = New OleDbCommand(sql, conSchool, tranObj)
                        slctcomd.ExecuteNonQuery()

                    End If
                Next
            End If
        End If
    End Sub
End Class
