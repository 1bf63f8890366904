' Lets the user pick a course, one of its parts and a subject linked to that part, then removes
' that course-subject link and the dependent rows reachable from it, all in one transaction on the
' shared connection conSchool. Loading fills the three combos as a cascade: courses first, then
' the parts of the chosen course, then the subjects of the chosen course and part. The selection
' handlers repeat the cascade from the combo the user changed. Delete validates the three
' selections, asks isExistInMarkEntries whether anything is there, confirms with the user, and
' then runs delete inside a transaction that the click handler opens, commits or rolls back. Every
' query reads its keys straight from the combos' SelectedValue, so the checks and the deletes use
' whatever ids the combos hold when they run.
Imports System.Data.OleDb

''' <summary>
''' The form keeps no state of its own apart from the caption. The selected course id, part id and
''' course-subject link id live only in the SelectedValue of the three combos, and every method
''' below reads them from there.
''' </summary>
Public Class frmDeleteSubjects
    ''' <summary>
    ''' Passed as the caption of the delete confirmation box in btnDelete_Click.
    ''' </summary>
    Dim cnstFormCaption As String = "Subject"
#Region "Procedure"

    ''' <summary>
    ''' Runs once from the Load handler. It sets up the title and icon, then binds the combos and
    ''' puts focus on the course combo.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    ''' <summary>
    ''' Kept apart from refreshForm, so a refresh after a delete or from the Refresh button rebinds
    ''' the combos without setting up the title and icon again.
    ''' </summary>
    Private Sub initForm()
        mdlForm.showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Called after a successful delete and by the Refresh button as well as at load. The combos
    ''' are rebuilt from the database, so a link that was just removed drops out of cboSubject.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        cboCourse.Focus()
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' Rebuilds the whole cascade. Order matters: fillPart reads cboCourse.SelectedValue, and
    ''' fillSubject reads both cboCourse and cboPart, so each combo must be bound before the next
    ''' one is filled. The dependent combos are filled explicitly here because the
    ''' SelectedIndexChanged handlers act only when the changed combo has focus.
    ''' </summary>
    Private Sub initCombo()
        ' Clearing the data source first makes the combo rebind from scratch instead of keeping
        ' the previous list.
        cboCourse.DataSource = Nothing
        ' Courses are sorted ascending by CourseOrder. CourseID is the value member, so it becomes
        ' the course id that every later query splices into its WHERE text.
        mdlCombo.ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

        fillPart()
        fillSubject()

        cboCourse.Focus()
    End Sub

    ''' <summary>
    ''' Lists only the parts linked to the selected course through USACoursePart, and among those
    ''' only the three part ids held in gcnstPart1Id, gcnstPart2Id and gcnstPart3Id, sorted by
    ''' PartOrder. PartId is the value member that fillSubject and all checks and deletes use as the
    ''' part key.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        ' The code treats -99999 as meaning that no course is chosen. The same test guards
        ' fillSubject and isValidDelete, so all three must keep using the same value.
        If cboCourse.SelectedValue <> -99999 Then
            ' The WHERE clause travels inside the table argument, so the course id is concatenated
            ' into the SQL text. SelectedValue must therefore hold a plain number when this runs.
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseId=" & cboCourse.SelectedValue & " And USAPartMaster.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id & "," & gcnstPart3Id & ")", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        Else
            ' WHERE 1=2 matches no row, so the part combo is rebound with the same columns but an
            ' empty list while no course is chosen.
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE 1=2" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The value member is USACourseSubject.CourseSubjectId, not the subject master id, so
    ''' cboSubject.SelectedValue is the id of the course-subject link. Every check and DELETE below
    ''' compares it with USACourseSubject.CourseSubjectId. For example, the same subject taught in
    ''' two courses has two link ids, and only the link under the chosen course and part is listed.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        ' While no part is chosen, the 1=2 filter binds an empty subject list that keeps the same
        ' columns as the real query.
        If cboPart.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Joins the link table to the subject master for the display name and to USACoursePart
            ' to filter by both course and part. DISTINCT keeps one entry per link id even if the
            ' joins repeat it, and SlOrder sets the display order.
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & cboPart.SelectedValue, cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: course, part, subject, then existing data. The first failure
    ''' shows a message, moves focus to the combo that needs fixing and returns False. The database
    ''' probes therefore run only after all three ids are chosen.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf isExistInMarkEntries() = False Then
            uMsgE("No data to delete.")
            cboCourse.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs a series of SELECT 1 probes, one per chain of dependent tables, each filtered by course
    ''' id, part id and course-subject link id. ExecuteScalar returns the first column of the first
    ''' row, or Nothing when no row matches, so a probe counts only when at least one joined row
    ''' exists. No transaction is open yet, so the probes use conSchool directly. The last probe
    ''' matches the link row in USACourseSubject itself, so a link that still exists under the
    ''' chosen course and part yields True even when no marks or settings hang off it.
    ''' </summary>
    Private Function isExistInMarkEntries() As Boolean
        Dim cmd As OleDbCommand = New OleDbCommand()
        Dim sql As String
        ' The first three probes look at term, periodic and trial rank list detail rows keyed by
        ' the link id. A hit on any of them returns True at once.
        sql = "SELECT 1
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATermRankListDet ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        ' When no row matches, ExecuteScalar yields Nothing, which does not equal 1, and control
        ' falls through to the next probe.
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        sql = "SELECT 1
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicRankListDet ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        sql = "SELECT 1
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATrialRankListDet ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"

        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        sql = "SELECT 1 
FROM (((USASubjectMaster RIGHT JOIN (USACoursePart LEFT JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) LEFT JOIN USACourseFinalOverAll ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) LEFT JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) LEFT JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            isExistInMarkEntries = True
        Else
            ' Same shape as the probe before it, following the periodic assessment final chain
            ' from USAPeriodicAssessmentFinal through its mark rows to the mark detail rows.
            sql = "SELECT 1 
FROM (((USASubjectMaster RIGHT JOIN (USACoursePart LEFT JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) LEFT JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) LEFT JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) LEFT JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
            If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
                isExistInMarkEntries = True
            Else
                ' Looks for student option rows that point directly at the link.
                sql = " SELECT 1
FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
                    isExistInMarkEntries = True
                Else
                    ' Follows the link through its assessments and trials to the trial mark
                    ' entries. Every join is inner, so a hit needs at least one entry detail row.
                    sql = "SELECT 1
FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                    If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
                        isExistInMarkEntries = True
                    Else
                        isExistInMarkEntries = False
                    End If
                End If
            End If
        End If

        ' Final setting detail rows reached through the link's assessments. This probe returns
        ' True directly.
        sql = "SELECT 1 
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        ' Periodic assessment settings are joined to USACoursePart by CourseId only. This probe
        ' therefore hits when the course has any periodic assessment detail and the chosen link
        ' exists under the course and part, even if no setting is tied to this subject.
        sql = "SELECT 1 
FROM ((USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId) INNER JOIN USACoursePart ON USACoursePeriodicAssessment.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        ' The next four probes climb the setup tree one level at a time: tool criteria, trial
        ' tools, trials, then assessments. A link that has only higher-level setup still counts.
        sql = "SELECT 1
  FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrialTool INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        sql = "SELECT 1
  FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        sql = " SELECT 1
 FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        sql = "SELECT 1
 FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        ' Matches the plain link row. Reaching the end with no match means the link is absent for
        ' this course and part, and the function returns False.
        sql = "SELECT 1
FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        If New OleDb.OleDbCommand(sql, conSchool).ExecuteScalar = 1 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Removes everything tied to the chosen course-subject link and then the link itself, using
    ''' only the caller's transaction. It neither commits nor rolls back, so btnDelete_Click owns
    ''' the outcome, and an exception here leaves every statement already run to be undone by that
    ''' rollback. Each DELETE Table.* FROM join removes rows only from the named table and finds
    ''' them by joining back to USACoursePart and USACourseSubject. Child tables must therefore be
    ''' emptied before the parents they join through, or the children can no longer be reached.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        Dim cmd As OleDbCommand = New OleDbCommand()
        Dim sql As String

        '===Term
        sql = "DELETE USATermRankListDet.*
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATermRankListDet ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        ' Every command gets tranObj. While conSchool has a pending local transaction, OleDb
        ' refuses to run a command whose Transaction is not set.
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' After this subject's term rank detail rows are gone, checks whether any detail row
        ' remains under the course's term rank lists. The query passes tranObj, so it sees the
        ' delete just made. Example: with details for subjects A and B, deleting A leaves B's
        ' rows, the count stays above zero and the headers stay; deleting B later leaves zero rows
        ' and the course's headers are removed.
        If getDataTable("SELECT USATermRankListDet.*
FROM (USACoursePart INNER JOIN USATermRankList ON USACoursePart.CourseId = USATermRankList.CourseId) INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, tranObj).Rows.Count = 0 Then
            ' Headers are removed by course id alone, whichever part was chosen, because the
            ' remaining-detail test above spans the whole course.
            sql = "DELETE USATermRankList.*
FROM USATermRankList
WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & "))"
            Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()
        End If
        '===Periodic
        sql = "DELETE USAPeriodicRankListDet.*
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicRankListDet ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' Periodic rank lists follow the same pattern as the term lists: detail rows for the link
        ' first, then the course's headers only if no detail row is left for the course.
        If getDataTable("SELECT USAPeriodicRankListDet.*
FROM (USACoursePart INNER JOIN USAPeriodicRankList ON USACoursePart.CourseId = USAPeriodicRankList.CourseId) INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, tranObj).Rows.Count = 0 Then
            sql = "DELETE USAPeriodicRankList.*
FROM USAPeriodicRankList
WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & "))"
            Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()
        End If

        '===Trial
        sql = "DELETE USATrialRankListDet.*
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATrialRankListDet ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' Trial rank lists repeat the same detail-then-header rule. The remaining-detail query
        ' must run after the detail delete and inside the transaction, or it would still count the
        ' rows being removed.
        If getDataTable("SELECT USATrialRankListDet.*
FROM (USACoursePart INNER JOIN USATrialRankList ON USACoursePart.CourseId = USATrialRankList.CourseId) INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, tranObj).Rows.Count = 0 Then
            sql = "DELETE USATrialRankList.*
FROM USATrialRankList
WHERE (((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & "))"
            Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()
        End If

        '==========Final
        sql = "DELETE USACourseFinalAssessment.*
FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        ' The final chain runs assessment, then term, then overall. The assessment delete reaches
        ' the link through USACourseFinalTerm and USACourseFinalOverAll, and the term delete
        ' reaches it through USACourseFinalOverAll, so reversing the order would leave rows that
        ' no later statement can find.
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USACourseFinalTerm.*
FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' Last of the final chain. Its rows point directly at the link's CourseSubjectId.
        sql = "DELETE USACourseFinalOverAll.*
FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseFinalOverAll ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        '=================OverAll

        sql = "DELETE USAPeriodicAssessmentFinalMarkDet.*
FROM (((USASubjectMaster RIGHT JOIN (USACoursePart LEFT JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) LEFT JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) LEFT JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) LEFT JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        ' The periodic assessment final chain runs mark detail, then mark, then the final row.
        ' Each delete reaches its table through the parent that the next step removes, so this
        ' order keeps the path intact until each level is cleared.
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USAPeriodicAssessmentFinalMark.*
FROM USASubjectMaster RIGHT JOIN (((USACoursePart LEFT JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) LEFT JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) LEFT JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USAPeriodicAssessmentFinal.*
FROM USASubjectMaster RIGHT JOIN ((USACoursePart LEFT JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) LEFT JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        '================
        sql = "DELETE USAStudentOptions.*
FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        ' Student option rows point directly at the link, and no statement here reaches anything
        ' through them, so they only need to go before the final link delete.
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        '=================TrialMark
        sql = "DELETE  USASubSubjectToolMarkEntryDet.*
FROM (((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        ' Sub-subject trial marks are cleared in four steps: tool mark details, trial mark
        ' details, entry-by rows, then the entries. Entry-by rows join to
        ' USASubSubjectTrialMarkEntry, so they must go before the entries. These joins also
        ' inner-join Courses and USASubjectMaster, so rows are reached only while the course and
        ' subject master rows exist.
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE  USASubSubjectTrialMarkEntryDet.*
FROM ((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USASubSubjectTrialEntryBy.*
FROM ((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE  USASubSubjectTrialMarkEntry.*
FROM (USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()


        ' Continuous Marks
        sql = "DELETE USACriteriaMarkEntryDet.*
FROM Courses INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USATrialMarkEntry INNER JOIN (USATrialMarkEntryDet INNER JOIN (USAToolMarkEntryDet INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON Courses.CourseId = USACoursePart.CourseId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        ' Continuous marks go from the deepest table up: criteria details, tool details, trial
        ' details, entry-by rows, then the trial mark entries. Each level is found through the one
        ' above it.
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USAToolMarkEntryDet.*
FROM Courses INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USATrialMarkEntry INNER JOIN (USATrialMarkEntryDet INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON Courses.CourseId = USACoursePart.CourseId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USATrialMarkEntryDet.*
FROM Courses INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON Courses.CourseId = USACoursePart.CourseId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USATrialEntryBy.*
FROM (USASubjectMaster INNER JOIN (((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATrialMarkEntry ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        ' USATrialEntryBy is reached through USATrialMarkEntry, so it has to be cleared before the
        ' entries in the next statement.
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USATrialMarkEntry.*
FROM Courses INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USATrialMarkEntry ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON Courses.CourseId = USACoursePart.CourseId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' Final setting details, then the settings. Both reach the link through
        ' USACourseSubjectAssessment, so they must run before the assessment delete further down.
        sql = "DELETE USACourseFinalSettingDet.*
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USACourseFinalSetting.*
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' Periodic assessment settings are course-wide, so they are removed only when no other
        ' subject of the course remains. The count passes tranObj so it runs inside the transaction.
        cmd = New OleDb.OleDbCommand("SELECT COUNT(*)
FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE USACoursePart.CourseId=? AND USACourseSubject.CourseSubjectId<>?", conSchool, tranObj)
        ' OleDb placeholders are positional, so the first ? takes the course id and the second the
        ' link id, and the AddWithValue calls must stay in that order. The count covers every part
        ' of the course. Example: a course with three links counts 2 when one of them is being
        ' deleted, so the course-wide settings stay; a course with a single link counts 0.
        cmd.Parameters.AddWithValue("?", cboCourse.SelectedValue)
        cmd.Parameters.AddWithValue("?", cboSubject.SelectedValue)
        ' The count runs before the link row itself is deleted at the end, which is why the link
        ' is excluded by id rather than by having been removed.
        If cmd.ExecuteScalar() = 0 Then
            sql = "DELETE USACoursePeriodicAssessmentDet.*
FROM ((USACoursePeriodicAssessment INNER JOIN USACoursePart ON USACoursePeriodicAssessment.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
            Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

            ' This table is matched to USACoursePart by CourseId alone, so the join only needs the
            ' selected subject to exist under the course and part. Every periodic assessment row of
            ' the course is removed, which is why this runs only when no other subject remains. Its
            ' detail rows must be deleted first, as above.
            sql = "DELETE USACoursePeriodicAssessment.*
FROM (USACoursePeriodicAssessment INNER JOIN USACoursePart ON USACoursePeriodicAssessment.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
            Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()
        End If

        ' Sub-subject trial tools go before the sub-subject trials they join through.
        sql = "DELETE USACourseSubSubjectTrialTool.*
FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USACourseSubSubjectTrial.*
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()


        ' Tool criteria are found through trial tools and trials, so they go before both. The
        ' trial tools in the next statement likewise go before the trials.
        sql = " DELETE USACourseSubjectToolCriteria.*
  FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrialTool INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USACourseSubjectTrialTool.*
FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' User power final rows: the sub-subject, tool and option children go first, then the
        ' final rows. The tool and option deletes also join USACourseSubjectTrial, and
        ' USAUserPowerFinal is matched through it, so all four must run before the trials are
        ' removed below.
        sql = "DELETE USAUserPowerFinalSubSubject.*
FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USAUserPowerFinalTool.*
FROM ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON (USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USAUserPowerFinalOption.*
FROM ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON (USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' The join requires the final row to match both a trial of the link's assessments and the
        ' link id, so only final rows tied to this link through one of its trials are removed.
        sql = "DELETE USAUserPowerFinal.*
FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON (USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) AND (USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' Trials, then assessments. Every earlier statement that joins through these two tables
        ' has already run, so they can now go.
        sql = "DELETE USACourseSubjectTrial.*
FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USACourseSubjectAssessment.*
 FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' User power rows and their sub-subject rows are keyed directly by the link. The
        ' sub-subject rows go first.
        sql = "DELETE  USAUserPowerSubSubject.*
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        sql = "DELETE USAUserPower.*
FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' Uploaded mark rows keyed by the link.
        sql = "DELETE USAUploadMark .*
        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUploadMark ON USACourseSubject.CourseSubjectId = USAUploadMark.CourseSubjectId
        WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()

        ' The link row goes last because every DELETE above finds its rows by joining to it.
        ' Removing it sooner would leave those rows unreachable by this method.
        sql = "DELETE USACourseSubject.*
FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "))"

        Call New OleDb.OleDbCommand(sql, conSchool, tranObj).ExecuteNonQuery()
    End Sub


#End Region

#Region "Event"
    ''' <summary>
    ''' The wait cursor is reset on both paths, and any error from binding the combos is reported
    ''' through errorTrap instead of ending the load.
    ''' </summary>
    Private Sub frmDeleteSubjects_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            init()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Refills only while cboCourse itself has focus, so SelectedIndexChanged raised while a data
    ''' source is assigned in code does not start another refill; initCombo fills the dependent
    ''' combos itself. Parts are filled before subjects because fillSubject reads the new part
    ''' selection.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False AndAlso (Me.ActiveControl.Name = "cboCourse" And _
                  cboCourse.SelectedValue <> Nothing) Then
                fillPart()
                fillSubject()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same focus guard as the course handler. Only the subject list depends on the part, so only
    ''' it is refilled.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False AndAlso (Me.ActiveControl.Name = "cboPart" And _
                  cboPart.SelectedValue <> Nothing) Then
                fillSubject()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Validation and confirmation run before any transaction exists, so an early exit leaves
    ''' nothing to undo.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction = Nothing
        ' Set only after BeginTransaction has succeeded, so the Catch block calls Rollback only
        ' when a transaction exists, and never on a tranObj that is still Nothing.
        Dim transactionOpen As Boolean = False

        Try
            If isValidDelete() = False Then Exit Sub
            ' A negative answer from the confirmation helper ends the click with no change made.
            If Not uMsgBoxDelete(cnstFormCaption, "Subject " & cboSubject.Text & " From RALLEREL") Then Exit Sub


            Me.Cursor = Cursors.WaitCursor
            ' Started on the shared connection. delete receives it and attaches it to every
            ' command and every read it makes.
            tranObj = conSchool.BeginTransaction
            transactionOpen = True

            delete(tranObj)

            ' Commit makes all the deletes permanent together. If any statement in delete throws,
            ' control goes to Catch before this line, and the rollback undoes every statement
            ' already run.
            tranObj.Commit()
            uMsgI("Deleted Successfully")
            transactionOpen = False

            ' Rebinding reloads the combos from the database, so the removed link no longer
            ' appears in the subject list.
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            If transactionOpen Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "")

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Enter, key value 13, moves focus from course to part. The next two handlers carry it on to
    ''' subject and then to the Delete button, so the whole form can be worked from the keyboard.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboPart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnDelete.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the combos from the database without touching the title and icon that initForm set
    ''' at load.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            cboCourse.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
