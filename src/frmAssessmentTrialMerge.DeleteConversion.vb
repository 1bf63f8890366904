' This partial form class decides whether marks for a course subject trial are locked, and removes
' previously generated conversion records (periodic assessment finals and course final
' term/overall records) for the selected course and term. delConversionChecking fills the shared
' fields PexistConvert, TexistConvert and PValues and asks the user to confirm. deleteConversion
' reads those same fields, so it must run after that check, inside the caller's transaction.
' checkDateEntryLockForAll calls getCourseSubjectTrialIdForAll before any query that embeds
' courseSubjectTrialId, and sets toolNo from the tools table before comparing counts. The
' combo-box handlers refill dependent lists and reset the maximum mark when the user changes
' course, division or term.
Option Explicit On

Imports System.Data.OleDb
Imports System.Math

Partial Public Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Declarations"

#End Region

    ''' <summary>
    ''' Check if locked
    ''' </summary>
    Private Function checkDateEntryLockForAll(ByVal SubID As String, ByVal OptSubStatus As String, _
                                          Optional ByVal OptionalSubjectID As String = Nothing, _
                                          Optional ByVal transObj As OleDbTransaction = Nothing) As Boolean

        ' finalId and FinalOptionId start at -1, which serves as "not found"; every branch that
        ' still sees -1 returns False.
        Dim strSQL As String = ""
        Dim finalId As Integer = -1
        Dim FinalOptionId As Integer = -1

        ' Called before any query below, all of which embed courseSubjectTrialId.
        getCourseSubjectTrialIdForAll(SubID, transObj)

        Dim dsExam As DataTable

        ' toolNo is a shared field holding the number of tools for the trial; a fully locked set
        ' of tool rows must match this count exactly.
        Dim dtToolsTable As DataTable = getCourseSubjectTrialTools(transObj)
        toolNo = dtToolsTable.Rows.Count   ' toolMarkTerms - All tools having same term.

        ' Finds a final header for this trial and the selected division that has any lock date at
        ' all; whether that date has passed is checked later.
        strSQL = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivison.SelectedValue & ")"

        Dim cmd As New OleDbCommand(strSQL, conSchool, transObj)
        ' ExecuteScalar returns Nothing when no row matches, so finalId stays -1 and both branches
        ' below return False.
        If cmd.ExecuteScalar IsNot Nothing Then
            finalId = cmd.ExecuteScalar()
        End If

        ' "Y" takes the optional-subject path, where the lock is tested for the option row of
        ' OptionalSubjectID rather than for the whole final.
        If OptSubStatus = "Y" Then
            If finalId <> -1 Then
                ' Looks for the option row of the given optional subject under this final; if none
                ' exists the subject counts as not locked.
                strSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & OptionalSubjectID & ")"
                cmd = New OleDbCommand(strSQL, conSchool, transObj)
                If cmd.ExecuteScalar Is Nothing Then
                    Return False
                Else
                    FinalOptionId = cmd.ExecuteScalar()
                    If FinalOptionId <> -1 Then

                        ' Selects tools of this option that are finalised and whose lock date is
                        ' on or before the server date. The date is written as MM/dd/yyyy with the
                        ' invariant culture inside # delimiters, so the machine's locale cannot
                        ' swap day and month.
                        strSQL = "Select USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & FinalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        dsExam = getDataTable(strSQL, conSchool, transObj)
                        If dsExam.Rows.Count > 0 Then
                            ' Example: toolNo = 3 with 3 locked tool rows gives True; 2 locked
                            ' rows gives False, so a partly locked set counts as unlocked.
                            If dsExam.Rows.Count = toolNo Then
                                'all tools are locked
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            ' When no tool rows are locked, the lock is taken from the option row
                            ' itself: it must be finalised with its lock date reached.
                            strSQL = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.FinalOptionId = " & FinalOptionId & ") AND (USAUserPowerFinalOption.Finalised = 'Y') And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            cmd = New OleDbCommand(strSQL, conSchool, transObj)
                            If cmd.ExecuteScalar IsNot Nothing Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        Else
            ' Non-optional path: the same two-level test, first against all tools of the final,
            ' then against the final header.
            If finalId <> -1 Then
                strSQL = "Select   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                dsExam = getDataTable(strSQL, conSchool, transObj)
                ' As above, the tool count must equal toolNo for True; a partial match returns
                ' False without checking the header.
                If dsExam.Rows.Count > 0 Then
                    If dsExam.Rows.Count = toolNo Then
                        'all tools are locked
                        Return True
                    Else
                        Return False
                    End If
                Else
                    ' Fallback to the header: a finalised final whose lock date has been reached
                    ' counts as locked.
                    strSQL = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & finalId & ") AND (DivisionId = " & cboDivison.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'Y') And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    cmd = New OleDbCommand(strSQL, conSchool, transObj)
                    If cmd.ExecuteScalar IsNot Nothing Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If

        End If
    End Function

    ''' <summary>
    ''' Deletes Conversion Data with Termwise 
    ''' </summary>
    Private Sub deleteConversion(ByVal tranObj As OleDbTransaction)


        ' Work tables for the distinct ids at each level; they are re-created in each block so the
        ' two blocks share no rows.
        Dim cmd As OleDbCommand = New OleDbCommand
        Dim dtCheck(), dtFilterResult() As DataRow
        Dim dtPeriodicDet2, dtPeriodicMark2, dtPeriodicFinal2 As New DataTable
        Dim dtConversion2, dtConversion As New DataTable

        ' PexistConvert is set only after PValues has been built from at least one id, so the IN
        ' list below is never empty here.
        If PexistConvert Then
            dtPeriodicDet2 = New DataTable
            dtPeriodicMark2 = New DataTable
            dtPeriodicFinal2 = New DataTable
            ' Joins final, mark and mark detail rows for the selected course, term and the
            ' periodic assessments in PValues, giving one row per detail record.
            dtConversion = getDataTable("Select USAPeriodicAssessmentFinal.PAFinalId, USAPeriodicAssessmentFinalMark.PAFinalMarkId, USAPeriodicAssessmentFinalMarkDet.PAFinalMarkDetId FROM ((((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal On USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinalMark On USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet On USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On (USACourseSubjectTrial.TermId = USAPeriodicAssessmentFinal.TermId) And (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")))", conSchool, tranObj)

            ' ToTable(True, column) keeps distinct ids, because parent ids repeat once per detail
            ' row; for example one PAFinalId with two marks of three details each appears six
            ' times but is deleted once.
            dtPeriodicDet2 = dtConversion.DefaultView.ToTable(True, "PAFinalMarkDetId")
            dtPeriodicMark2 = dtConversion.DefaultView.ToTable(True, "PAFinalMarkId")
            dtPeriodicFinal2 = dtConversion.DefaultView.ToTable(True, "PAFinalId")
            ' Deletes children before parents (detail, then mark, then final) so no row is removed
            ' while rows still refer to it.
            For Count As Integer = 0 To dtPeriodicDet2.Rows.Count - 1
                deleteRecords("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkDetId=" & dtPeriodicDet2.Rows(Count).Item("PAFinalMarkDetId"), conSchool, tranObj)
            Next

            For Count As Integer = 0 To dtPeriodicMark2.Rows.Count - 1
                deleteRecords("USAPeriodicAssessmentFinalMark", "PAFinalMarkId=" & dtPeriodicMark2.Rows(Count).Item("PAFinalMarkId"), conSchool, tranObj)
            Next

            For Count As Integer = 0 To dtPeriodicFinal2.Rows.Count - 1
                deleteRecords("USAPeriodicAssessmentFinal", "PAFinalId=" & dtPeriodicFinal2.Rows(Count).Item("PAFinalId"), conSchool, tranObj)
            Next

        End If

        ' TexistConvert is set by delConversionChecking when course final term rows exist for this
        ' course and term.
        If TexistConvert Then
            dtPeriodicDet2 = New DataTable
            dtPeriodicMark2 = New DataTable
            dtPeriodicFinal2 = New DataTable
            ' Loads final records for the course across every term, not only the selected one; the
            ' other terms are needed below to decide whether an overall record can go.
            dtConversion = getDataTable("Select USACourseFinalOverAll.FinalId, USACourseFinalTerm.FinalTermId, USACourseFinalAssessment.FinalAssessmentId,USACourseFinalTerm.TermId From USACoursePart INNER Join (USACourseSubject INNER Join ((USACourseFinalOverAll INNER Join USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER Join USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) On USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where (((USACoursePart.CourseId) =" & cboCourse.SelectedValue & ")) ", conSchool, tranObj)

            ' Restricts to the selected term; if nothing matches, the three work tables stay empty
            ' and the loops below do nothing.
            dtCheck = dtConversion.Select("TermId=" & cboTerm.SelectedValue)
            If dtCheck.Count > 0 Then
                dtConversion2 = dtCheck.CopyToDataTable
                dtPeriodicDet2 = dtConversion2.DefaultView.ToTable(True, "FinalAssessmentId")
                dtPeriodicMark2 = dtConversion2.DefaultView.ToTable(True, "FinalTermId")
                dtPeriodicFinal2 = dtConversion2.DefaultView.ToTable(True, "FinalId")
            End If

            ' Assessment rows are removed before their term rows, keeping the same child-first
            ' order.
            For Count As Integer = 0 To dtPeriodicDet2.Rows.Count - 1
                deleteRecords("USACourseFinalAssessment", "FinalAssessmentId=" & dtPeriodicDet2.Rows(Count).Item("FinalAssessmentId"), conSchool, tranObj)
            Next

            For Count As Integer = 0 To dtPeriodicMark2.Rows.Count - 1
                deleteRecords("USACourseFinalTerm", "FinalTermId=" & dtPeriodicMark2.Rows(Count).Item("FinalTermId"), conSchool, tranObj)
            Next

            For Count As Integer = 0 To dtPeriodicFinal2.Rows.Count - 1
                ' An overall record is deleted only when it has no term rows left in other terms.
                ' Example: FinalId 5 with terms 1 and 2, deleting term 2, finds the term 1 row and
                ' keeps FinalId 5; with only term 2 it is removed.
                dtFilterResult = dtConversion.Select("FinalId=" & dtPeriodicFinal2.Rows(Count).Item("FinalId") & " And TermId <>" & cboTerm.SelectedValue)
                If dtFilterResult.Count = 0 Then
                    deleteRecords("USACourseFinalOverAll", "FinalId=" & dtPeriodicFinal2.Rows(Count).Item("FinalId"), conSchool, tranObj)
                End If
            Next

        End If


    End Sub

    Private Function delConversionChecking() As Boolean
        Dim strPeriodicsql, strTermsql As String
        Dim PeriodicDts As New DataTable
        Dim cmd As New OleDbCommand
        ' Flags and PValues are reset on each call so a result from an earlier selection cannot
        ' reach deleteConversion.
        PexistConvert = False
        TexistConvert = False
        PValues = String.Empty
        Dim TermIDs = String.Empty
        ' Called before the final-setting query below, which embeds subjectIds.
        SelectedSubjectsIds()

        ' Finds periodic assessment ids configured for the selected course, assessment, term and
        ' trial.
        strPeriodicsql = "SELECT  USACoursePeriodicAssessment.PeriodicAssessmentId
                         FROM    USACoursePeriodicAssessment INNER JOIN
                                 USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                        WHERE   (USACoursePeriodicAssessment.CourseId =" & cboCourse.SelectedValue & ") AND (USACoursePeriodicAssessment.AssessmentId =" & cboAssessPromo.SelectedValue & ") AND (USACoursePeriodicAssessment.TermId =" & cboTerm.SelectedValue & ") AND (USACoursePeriodicAssessmentDet.TrialId =" & cboTrial.SelectedValue & ") "

        PeriodicDts = getDataTable(strPeriodicsql, conSchool, Nothing)

        If PeriodicDts.Rows.Count > 0 Then
            For Count As Integer = 0 To PeriodicDts.Rows.Count - 1
                ' Builds the IN list; ids 4 and 7 give "4,7," and TrimEnd then leaves "4,7".
                PValues = PValues & PeriodicDts.Rows(Count).Item("PeriodicAssessmentId") & ","
            Next
            PValues = PValues.TrimEnd(","c)
            ' SELECT DISTINCT 1 only tests for existence; a non-Nothing scalar means at least one
            ' converted periodic row exists.
            strPeriodicsql = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                 WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")) And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "

            ' Runs without a transaction, as the check happens before the caller's delete
            ' transaction.
            cmd = New OleDbCommand(strPeriodicsql, conSchool)
            If Not cmd.ExecuteScalar Is Nothing Then
                PexistConvert = True
            End If
        End If

        ' Term conversion is looked for only when final settings exist for the selected subjects,
        ' assessment, trial and term.
        strPeriodicsql = "SELECT USACourseFinalSetting.FinalSettingId FROM USACourseFinalSetting INNER JOIN
                         USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId
                         WHERE (USACourseFinalSetting.CourseSubjectAssessmentId IN (SELECT CourseSubjectAssessmentId FROM USACourseSubjectAssessment WHERE (CourseSubjectId IN(" & subjectIds & ")) AND (AssessmentId =" & cboAssessPromo.SelectedValue & "))) AND (USACourseFinalSettingDet.TrialId =" & cboTrial.SelectedValue & ") AND (USACourseFinalSetting.TermId =" & cboTerm.SelectedValue & ") "
        PeriodicDts = getDataTable(strPeriodicsql, conSchool, Nothing)

        If PeriodicDts.Rows.Count > 0 Then
            ' Existence test for course final term rows in the selected term for the course.
            strTermsql = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "

            cmd = New OleDbCommand(strTermsql, conSchool)
            If Not cmd.ExecuteScalar Is Nothing Then
                TexistConvert = True
            End If
        End If

        ' The user is asked only when something would be deleted; with no conversion data the
        ' check passes without a prompt, and a "No" returns False.
        If PexistConvert Or TexistConvert Then
            If MessageBox.Show("Corresponding conversion mark details will be deleted. Do you want continue ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If

    End Function

    Private Sub frmAssessmentTrialMerge_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' init runs first, then the generate button is enabled according to the user's
            ' permission for the save action.
            init()

            btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)

        Catch ex As Exception
            ' Errors during loading are passed to errorTrap instead of propagating out of the Load
            ' event.
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged

        Try
            ' The ActiveControl name test makes the handler react only when this combo has focus,
            ' not when its value is set by code, and only once a course is chosen.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then

                    ' Every list that depends on the course is refilled, since divisions,
                    ' subjects, terms, assessments and trials all follow from it.
                    fillDivision()
                    fillSubject()
                    fillTerm()
                    fillAssessNotPromo()
                    fillAssessPromo()
                    fillTrialsInList()
                    RefreshRbBrn()
                    RefreshRbBrn()
                    ' The trial combo is refilled with no preselection and the maximum mark is
                    ' cleared, because a value from the previous course no longer applies.
                    fillTrialsInCmbo(Nothing)
                    txtMaxMark.Text = ""
                    MaxMark = 0

                End If

            End If


        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' A division change refills only the assessment and trial lists; subjects and terms depend on
    ''' the course and stay as they are.
    ''' </summary>
    Private Sub cboDivison_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDivison.SelectedIndexChanged

        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivison" And cboCourse.SelectedValue <> Nothing Then

                    fillAssessNotPromo()
                    fillAssessPromo()

                    fillTrialsInList()
                    RefreshRbBrn()
                    fillTrialsInCmbo(Nothing)
                    ' The maximum mark is cleared in both the text box and the MaxMark field so
                    ' the two stay consistent.
                    txtMaxMark.Text = ""
                    MaxMark = 0

                End If

            End If


        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' A term change refills the assessments and trials for the new term and resets the maximum
    ''' mark, as the division handler does.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged

        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" And cboCourse.SelectedValue <> Nothing Then

                    fillAssessNotPromo()
                    fillAssessPromo()
                    fillTrialsInList()
                    RefreshRbBrn()
                    fillTrialsInCmbo(Nothing)
                    txtMaxMark.Text = ""
                    MaxMark = 0

                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

End Class
