' Works on the marks for the form's selected course, term, trial, tool and division.
' delConversionChecking checks for existing conversion records and asks the user before going on;
' its Boolean result is the caller's go/no-go signal. save runs inside the caller's
' OleDbTransaction and works in order: getDataOfPromTrial loads the marks, then convertMarkIn,
' CovertMarkPerAndGrade and SaveAll process them per course subject, and for users whose power id
' isn't 1 the user-power final rows are then marked finalised. Outcomes come back through form
' fields such as MarkEntryDoneorNot and ToolNotSet, not through return values.
Imports System.Data.OleDb

Partial Public Class frmAssessmentToolMerge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when conversion records exist and the user answers No. Returns True when
    ''' none exist (no prompt) or when the user answers Yes. PexistConvert and TexistConvert are
    ''' left set, so the caller can tell which kind was found.
    ''' </summary>
    Private Function delConversionChecking() As Boolean
        Dim existChecking As New OleDbCommand
        ' The flags and PValues are reset on every call so results from an earlier selection don't
        ' leak into this check.
        PexistConvert = False
        TexistConvert = False
        Dim sqlExist As String
        Dim dtExist As New DataTable
        PValues = String.Empty
        ' Called before subjectIds is read by the T query further down.
        SelectedSubjectsIds()
        'P Conversion  Records
        sqlExist = "SELECT  USACoursePeriodicAssessment.PeriodicAssessmentId
                         FROM    USACoursePeriodicAssessment INNER JOIN
                                 USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                        WHERE   (USACoursePeriodicAssessment.CourseId =" & cboCourse.SelectedValue & ") AND (USACoursePeriodicAssessment.AssessmentId =" & cboAssessPromo.SelectedValue & ") AND (USACoursePeriodicAssessment.TermId =" & cboTerm.SelectedValue & ") AND (USACoursePeriodicAssessmentDet.TrialId =" & cboTrial.SelectedValue & ") "
        ' Finds the periodic assessment ids that have a detail row for the chosen course,
        ' cboAssessPromo assessment, term and trial; the inner join drops headers with no detail.
        dtExist = getDataTable(sqlExist)
        If dtExist.Rows.Count > 0 Then
            For i As Integer = 0 To dtExist.Rows.Count - 1
                ' Builds a comma list for an IN clause: ids 4 and 7 give "4,7," and TrimEnd then
                ' leaves "4,7". The list is only built when rows exist, so the IN clause is never
                ' empty.
                PValues = PValues & dtExist.Rows(i).Item("PeriodicAssessmentId") & ","
            Next
            PValues = PValues.TrimEnd(",")
            ' SELECT DISTINCT 1 yields one constant row if any final periodic record matches those
            ' ids for this term and course, and no row otherwise.
            sqlExist = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                 WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")) And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "
            existChecking = New OleDbCommand(sqlExist, conSchool)
            ' ExecuteScalar returns Nothing when the query has no rows, so PexistConvert becomes
            ' True only when a matching final record exists.
            If Not existChecking.ExecuteScalar Is Nothing Then
                PexistConvert = True
            End If
        End If

        'T Conversion  Records
        sqlExist = "SELECT USACourseFinalSetting.FinalSettingId FROM USACourseFinalSetting INNER JOIN
                         USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId
                         WHERE (USACourseFinalSetting.CourseSubjectAssessmentId IN (SELECT CourseSubjectAssessmentId FROM USACourseSubjectAssessment WHERE (CourseSubjectId IN(" + subjectIds + ")) AND (AssessmentId =" & cboAssessPromo.SelectedValue & "))) AND (USACourseFinalSettingDet.TrialId =" & cboTrial.SelectedValue & ") AND (USACourseFinalSetting.TermId =" & cboTerm.SelectedValue & ") "
        ' Looks for final settings of the selected subjects under the cboAssessPromo assessment,
        ' for this trial and term.
        dtExist = getDataTable(sqlExist)
        If dtExist.Rows.Count > 0 Then
            Dim sqlTExist As String
            ' This follow-up is scoped only by term and course, not by the FinalSettingIds just
            ' found; those rows only decide whether the check runs at all.
            sqlTExist = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "
            existChecking = New OleDbCommand(sqlTExist, conSchool)
            If Not existChecking.ExecuteScalar Is Nothing Then
                TexistConvert = True
            End If
        End If

        ' If either kind of record exists, the user must confirm. With neither, the method returns
        ' True without prompting.
        If PexistConvert = True Or TexistConvert = True Then
            If MessageBox.Show("Corresponding conversion mark details will be deleted. Do you want continue ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                delConversionChecking = True
            Else
                delConversionChecking = False
            End If
        Else
            delConversionChecking = True
        End If
    End Function


    ''' <summary>
    ''' tranObj is handed to every data call below except getServerDate, so the loading, conversion,
    ''' saving and finalising all commit or roll back together in the caller's transaction.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)

        Dim dtAllTool As New DataTable
        Dim dtIterateTool As New DataTable
        Dim sqlQuery As String
        ' Status fields start at "NO" and stay that way when no marks or no converted rows are
        ' found.
        userPowerLock = String.Empty
        MarkEntryDoneorNot = "NO"
        ToolNotSet = "NO"

        ' convertMarkDt is a form field, so the helpers called below can reach the same loaded
        ' marks.
        convertMarkDt = getDataOfPromTrial(tranObj)
        If convertMarkDt.Rows.Count > 0 Then
            MarkEntryDoneorNot = "YES"
            ' ToTable(True, column) keeps distinct values only; mark rows for subjects 11, 11 and
            ' 12 give two rows, 11 and 12. dtCourseSubjectId drives the per-subject loop below.
            dtCourseSubjectId = convertMarkDt.DefaultView.ToTable(True, "CourseSubjectId")
            dtAdmissionNo = convertMarkDt.DefaultView.ToTable(True, "AdmissionNo")
            dtSubject = convertMarkDt.DefaultView.ToTable(True, "CourseSubjectId")

            ''4.do ConvertMark And Insert

            convertMarkIn(tranObj)
            ' This is the number of mark rows in convertMarkDt, not the number of distinct
            ' admission numbers.
            TotalStudCount = convertMarkDt.Rows.Count

            ' The progress bar is shown and reset to a 0–100 percentage scale before the long
            ' conversion call starts.
            uVisibleControls(True, ProgressBar1, LaPbPer)
            LaPbPer.Text = "0%"
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100

            dtAllTool = CovertMarkPerAndGrade(convertMarkDt, tranObj)
            If dtAllTool.Rows.Count > 0 Then
                ' ToolNotSet is set to "YES" here, when converted rows exist, and back to "NO" in
                ' the Else branch when none come back.
                ToolNotSet = "YES"
                Dim ToolResult() As DataRow
                For i = 0 To dtCourseSubjectId.Rows.Count - 1
                    ' The filter compares CourseSubjectId unquoted, which relies on it being
                    ' numeric.
                    ToolResult = dtAllTool.Select("CourseSubjectId=" & dtCourseSubjectId.Rows(i).Item("CourseSubjectId"))
                    If (ToolResult.Count > 0) Then
                        ' CopyToDataTable throws on an empty row set, so the Count check above is
                        ' required before it.
                        dtIterateTool = ToolResult.CopyToDataTable
                        ' Each subject's rows are saved as one group, and only the first row's
                        ' CourseSubjectTrialId is passed for the whole group.
                        SaveAll(dtIterateTool, tranObj, dtCourseSubjectId.Rows(i).Item("CourseSubjectId"), ToolResult(0).Item("CourseSubjectTrialId"))
                    End If
                Next
                ' Power id 1 skips all finalisation. The steps below use the form field
                ' courseSubjectTrialId and the combo values, not values from the loop above.
                If gLoginUserPowerId <> 1 Then
                    userPowerLock = getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivison.SelectedValue, tranObj)
                    ' The update is made only when getUserPowerFinal returns "T".
                    If userPowerLock = "T" Then
                        updateUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivison.SelectedValue, tranObj)
                    End If
                    ' Mirrors the branch in getDataOfPromTrial: an enabled option combo means
                    ' option-based marks, so finalising goes tool, then option, then final row.
                    If cboOption.Enabled Then

                        'tool Based finalsave
                        sqlQuery = " UPDATE ( (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)  SET  USAUserPowerFinalTool.Finalised = 'Y'
                          Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & cboTool.SelectedValue & ")) And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        ' Only tool rows whose LockDate is on or before the server date are
                        ' flagged. The date is written as MM/dd/yyyy with invariant culture inside
                        ' # delimiters, the Access date literal form, so machine regional settings
                        ' don't change it.
                        Dim cmdO As OleDbCommand = New OleDbCommand(sqlQuery, conSchool, tranObj)
                        cmdO.ExecuteNonQuery()

                        ' The option-level update runs only when isExistingRecord returns False
                        ' for finalised tool rows of this division, trial, tool and option.
                        If Not isExistingRecord(" ((USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)" _
                                , " (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & cboTool.SelectedValue & ")) And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") AND (USAUserPowerFinalTool.Finalised = 'Y')", tranObj) Then
                            sqlQuery = " UPDATE   USAUserPowerFinalOption INNER JOIN
                                USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId  SET  USAUserPowerFinalOption.Finalised = 'Y'
                               Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            Dim cmdOO As OleDbCommand = New OleDbCommand(sqlQuery, conSchool, tranObj)
                            cmdOO.ExecuteNonQuery()
                            ' Likewise, the overall final row is updated only when
                            ' isExistingRecord finds no finalised option row for this division and
                            ' course subject trial.
                            If Not isExistingRecord(" USAUserPowerFinalOption INNER JOIN
                                              USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId " _
                                    , " (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) Then
                                sqlQuery = " UPDATE   USAUserPowerFinal
                                   SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                Dim cmdOOO As OleDbCommand = New OleDbCommand(sqlQuery, conSchool, tranObj)
                                cmdOOO.ExecuteNonQuery()
                            End If
                        End If
                    Else
                        ' Without an option there is no option level, so the cascade goes straight
                        ' from tool rows to the USAUserPowerFinal row, using the same lock-date
                        ' rule.
                        sqlQuery = "  Update   USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & cboTool.SelectedValue & ")) And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        Dim cmdI As OleDbCommand = New OleDbCommand(sqlQuery, conSchool, tranObj)
                        cmdI.ExecuteNonQuery()
                        ' The final-level update depends only on isExistingRecord returning False
                        ' for finalised tool rows of this division, trial and tool.
                        If Not isExistingRecord(" USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId " _
                                , " (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & cboTool.SelectedValue & ")) AND (USAUserPowerFinalTool.Finalised = 'Y')", tranObj) Then
                            sqlQuery = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y'
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            Dim cmdII As OleDbCommand = New OleDbCommand(sqlQuery, conSchool, tranObj)
                            cmdII.ExecuteNonQuery()
                        End If
                    End If
                End If
            Else
                ToolNotSet = "NO"
            End If
        Else
            MarkEntryDoneorNot = "NO"
        End If

    End Sub

    ''' <summary>
    ''' Loads one row per student mark per trial tool for the chosen division, cboAssessment
    ''' assessment, term, tool and checked trials, within the selected subjects. Two query shapes
    ''' cover option subjects and ordinary ones, and the caller's transaction is passed through.
    ''' </summary>
    Private Function getDataOfPromTrial(ByVal tranObj As OleDbTransaction)
        Dim TrialIds As String = ""
        Dim sqlQuery As String
        For i As Integer = 0 To chklbTrial.CheckedItems.Count - 1
            ' Each checked item is read by its "TrialId" column; with trials 2 and 5 checked, the
            ' loop gives "2,5," and TrimEnd leaves "2,5".
            TrialIds = TrialIds & chklbTrial.CheckedItems(i)("TrialId") & ","
        Next
        TrialIds = TrialIds.TrimEnd(",")
        ' The option query also joins USAStudentOptions and keeps only entries whose
        ' USATrialEntryBy.SubjectId is set and whose student option matches cboOption. The other
        ' query keeps only entries where that SubjectId is Null, so the two branches never return
        ' the same entries.
        If cboOption.Enabled Then
            sqlQuery = "SELECT DISTINCT USACourseSubjectTrialTool.CourseSubjectTrialId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USATrialMarkEntryDet.AdmissionNo, USAToolMarkEntryDet.Mark AS ToolMark, USACourseSubjectTrialTool.MaxMark AS ToolMaxMark, USATrialMarkEntryDet.Attendance, USAToolMaster.ToolName, USATrialMarkEntryDet.Mark, USACourseSubjectTrial.MaxMark, USACourseSubjectTrialTool.ToolId, USAStudentOptions.SubjectId
                        FROM (((Students INNER JOIN USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) INNER JOIN USATrialEntryBy ON Students.DivisionID = USATrialEntryBy.DivisionId) INNER JOIN (USAToolMaster INNER JOIN ((((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) INNER JOIN USAStudentOptions ON (Students.AdmissionNo = USAStudentOptions.AdmissionNo) AND (USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId)
                        WHERE (((Students.DivisionID)=" & cboDivison.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USATrialEntryBy.SubjectId) Is Not Null) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId) In (" & TrialIds & ")) AND ((USACourseSubject.CourseSubjectId) In (" & subjectIds & ")) AND ((USACourseSubjectTrialTool.ToolId)=" & cboTool.SelectedValue & ")) AND (USAStudentOptions.SubjectId)=" & cboOption.SelectedValue
        Else
            sqlQuery = " SELECT DISTINCT USACourseSubjectTrialTool.CourseSubjectTrialId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USATrialMarkEntryDet.AdmissionNo, USAToolMarkEntryDet.Mark AS ToolMark, USACourseSubjectTrialTool.MaxMark AS ToolMaxMark, USATrialMarkEntryDet.Attendance, USAToolMaster.ToolName, USATrialMarkEntryDet.Mark, USACourseSubjectTrial.MaxMark, USACourseSubjectTrialTool.ToolId
                        FROM ((Students INNER JOIN USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) INNER JOIN USATrialEntryBy ON Students.DivisionID = USATrialEntryBy.DivisionId) INNER JOIN (USAToolMaster INNER JOIN ((((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId
                        WHERE (((USACourseSubjectTrialTool.ToolId)=" & cboTool.SelectedValue & ") AND ((Students.DivisionID)=" & cboDivison.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USATrialEntryBy.SubjectId) Is Null) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId) In (" & TrialIds & ")) AND ((USACourseSubject.CourseSubjectId) In (" & subjectIds & ")))"
        End If

        ' sqlTran is given by name so the read sees rows already written earlier in the same
        ' transaction.
        Return getDataTable(sqlQuery, sqlTran:=tranObj)

    End Function
End Class
