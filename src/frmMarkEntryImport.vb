' Drives a form for choosing which user, course, part, assessment, term and trial a mark import
' applies to, with each combo's choices narrowed by the selections above it. refreshForm fills the
' combos in the fixed order user, course, part, assessment, term, trial, because each fill reads
' the SelectedValue of combos filled before it. Course uses -9999 as its no-selection value, while
' part, assessment, term and trial use -99999, and the fill and check methods test those values to
' pick their query. existTerm and existTrial reload only the lower combos when the current
' selection no longer matches a stored assessment-term-trial row, and isValidImport checks the
' same sentinels before an import.
Imports System.Data.OleDb
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs initForm and then refreshForm, so the form starts with freshly filled combos and the
    ''' progress and status controls hidden.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
    End Sub
    Private Sub refreshForm()
        initCombo()
        cboUser.Select()
        ' Each refresh hides the progress bar and both status labels and clears both checkboxes,
        ' so no earlier import state carries over.
        pgbImprtMrk.Visible = False
        lblPer.Visible = False
        lblUser.Visible = False
        chkRplceMrkEntry.Checked = False
        chkOfflineImport.Checked = False
        ' The offline import checkbox is shown only when gIsProgrammer is set; otherwise it stays
        ' hidden and unchecked.
        If gIsProgrammer Then
            chkOfflineImport.Visible = True
        Else
            chkOfflineImport.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Order matters: each fill reads the SelectedValue of combos filled earlier, so moving a call
    ''' would build its query from a stale or empty selection. wMsg is not read.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")
        fillUser()
        fillCourse()
        fillPart()
        fillAssessment()
        fillTerm()
        fillTrial()
    End Sub
    Private Sub fillUser()
        ' Unbinding first lets the helper bind a fresh list; the Items.Clear calls in the other
        ' fill methods would throw while a DataSource is still set.
        cboUser.DataSource = Nothing
        ' Lists users from the conReg connection, leaving out those whose UserPowerID is 1.
        ucboFillBySort("UserID", "Name", "Users where UserPowerID<>" & 1, cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        Dim wSql As String = ""
        Dim cmdCourseSubjectByPart As New OleDb.OleDbCommand
        ' With course at its -9999 no-selection value, parts linked to any course are listed,
        ' DISTINCT so a part shared by several courses appears once; either way only the three
        ' gcnstPart ids qualify.
        If Me.cboCourse.SelectedValue = -9999L Then
            ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName",
                          "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE USAPartMaster.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id & "," & gcnstPart3Id & ")", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        Else
            ' A chosen course limits parts to that course; for example, course 5 gives WHERE
            ' CourseId=5 And USAPartMaster.PartId In (...).
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName",
                           "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseId=" & Me.cboCourse.SelectedValue & " And USAPartMaster.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id _
                           & "," & gcnstPart3Id & ")", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        End If
    End Sub
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ' No part is selected, so the WHERE 1=2 query returns no rows and the combo is emptied
        ' while still being filled through the same helper.
        If Me.cboPart.SelectedValue = -99999L Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId",
                           "AssessmentShort",
                            "USAAssessmentMaster WHERE 1=2",
                            cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ' Assessments are those attached to a course subject in the chosen part, and also in the
        ' chosen course when one is selected.
        If Me.cboCourse.SelectedValue <> -9999L Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId",
                            "AssessmentShort",
                            " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & Me.cboCourse.SelectedValue & " AND USACoursePart.PartId=" & Me.cboPart.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId",
                           "AssessmentShort",
                            " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where  USACoursePart.PartId=" & Me.cboPart.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' Terms come from trials set up for the selected assessment, limited to the chosen course;
        ' the part selection is tested here but is not added to the filter.
        If cboCourse.SelectedValue <> -9999L And cboAssessment.SelectedValue <> -99999L And cboPart.SelectedValue <> -99999L Then
            ucboFillBySort("DISTINCT USATermMaster.TermId",
                           "USATermMaster.TermName",
                           "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue &
                           " and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboCourse.SelectedValue = -9999L Then
            ' With course at -9999, the list holds terms for the assessment across every course.
            ucboFillBySort("DISTINCT USATermMaster.TermId",
                           "USATermMaster.TermName",
                           "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' A course is chosen but the assessment or part is unselected, so WHERE 1=2 leaves the
            ' term list empty.
            ucboFillBySort("DISTINCT USATermMaster.TermId",
                           "USATermMaster.TermName",
                           "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    Private Sub fillTrial()

        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' With course, assessment and term chosen, trials are filtered by course, assessment, term
        ' and part together.
        If cboCourse.SelectedValue <> -9999L And cboAssessment.SelectedValue <> -99999L And cboTerm.SelectedValue <> -99999L Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId",
                           "USATrialMaster.TrialName",
                           "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " &
                        "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf (cboCourse.SelectedValue = -9999L) And (cboPart.SelectedValue <> -99999L) Then
            ' Without a course but with a part chosen, the same join is used with only the course
            ' condition dropped.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId",
                           "USATrialMaster.TrialName",
                           "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " &
                        "WHERE USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Any other combination leaves the trial list empty.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId",
                           "USATrialMaster.TrialName",
                           "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " &
                        "WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Keeps the term and trial combos consistent after an upstream change by checking the current
    ''' selection against every stored assessment-trial row.
    ''' </summary>
    Private Sub existTerm()
        Dim dtSubjectDetails As New DataTable
        dtSubjectDetails = getSubjectDetails()
        ' For example, assessment 3 and term 2 give the filter AssessmentId=3 AND TermId=2; if
        ' matching rows exist, only the trial is rechecked, otherwise both the term and trial
        ' lists are rebuilt.
        If dtSubjectDetails.Select(" AssessmentId=" & Me.cboAssessment.SelectedValue & " AND TermId=" & Me.cboTerm.SelectedValue).Count > 0 Then
            If dtSubjectDetails.Select(" AssessmentId=" & Me.cboAssessment.SelectedValue & " AND TermId=" & Me.cboTerm.SelectedValue & " AND TrialId=" & Me.cboTrial.SelectedValue).Count <= 0 Then
                fillTrial()
            End If
        Else
            fillTerm()
            fillTrial()
        End If
    End Sub
    ''' <summary>
    ''' This narrower check refills trials only when the selected assessment, term and trial have no
    ''' stored row, and leaves the terms untouched.
    ''' </summary>
    Private Sub existTrial()
        Dim dtSubjectDetails As New DataTable
        dtSubjectDetails = getSubjectDetails()
        If dtSubjectDetails.Select(" AssessmentId=" & Me.cboAssessment.SelectedValue & " AND TermId=" & Me.cboTerm.SelectedValue & " AND TrialId=" & Me.cboTrial.SelectedValue).Count <= 0 Then
            fillTrial()
        End If
    End Sub
    Private Function getSubjectDetails() As DataTable
        ' The join is unfiltered, so each call loads every assessment-trial row, and callers then
        ' filter it in memory with DataTable.Select.
        Dim wSql As String = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, TermId, TrialId, MaxMark, CourseSubjectTrialId FROM  USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId "
        dt = getDataTable(wSql, conSchool, Nothing)
        Return dt
    End Function

    ''' <summary>
    ''' Checks part, assessment, term and trial in that order; the first one still at -99999 shows a
    ''' message, moves focus to its combo and returns False. Course and user are not checked, and
    ''' the trial combo's message reads Select Assessment.
    ''' </summary>
    Private Function isValidImport()
        If cboPart.SelectedValue = -99999L Then
            uMsgE(" Select Part") : cboPart.Focus() : Return False
        End If
        If cboAssessment.SelectedValue = -99999L Then
            uMsgE(" Select Assessment Type") : cboAssessment.Focus() : Return False
        End If
        If cboTerm.SelectedValue = -99999L Then
            uMsgE(" Select Term") : cboTerm.Focus() : Return False
        End If
        If cboTrial.SelectedValue = -99999L Then
            uMsgE(" Select Assessment") : cboTrial.Focus() : Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Calls getUserDetails and returns True only when dtUsers then holds at least one row.
    ''' </summary>
    Private Function getDetails()
        getUserDetails()
        If dtUsers.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
