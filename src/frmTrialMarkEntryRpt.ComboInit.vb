' Fills and validates the form's filter combo boxes, and builds the SQL that loads course-subject
' trial rows for the chosen filters. initCombo binds every filter combo: courses are loaded from
' Courses, and the others get queries ending in WHERE 1=2 so they start with no data rows.
' fillTrial later reloads cboTrial from the course, term, subject and assessment selections. The
' subject, assessment and trial combos follow one rule: a specific id is filtered with '=', while
' the values -9999 and -9998 switch the filter to an IN list taken from the combo's Tag.
' isValidView checks the required selections, and fillCourseSubject returns the matching rows
' through getDataTable on conSchool.
Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads cboTrial with the distinct trials linked to the current selections. The If/ElseIf
    ''' chain is evaluated top to bottom and the first matching branch picks the WHERE clause, so
    ''' the order of the branches matters.
    ''' </summary>
    Private Sub fillTrial()

        Dim wSubjectId As Int32 = getSubjectId()
        Dim wAssningId As Int32 = getAssementId()

        ' The binding must be dropped before Items.Clear, because a data-bound ComboBox does not
        ' allow its Items collection to be changed.
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' When cboAssessment holds exactly two items, cboTrial is bound to the same query with
        ' WHERE 1=2. That query returns no rows, so cboTrial ends up empty.
        If cboAssessment.Items.Count = 2 Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " _
                  & "USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial " _
                  & "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " _
                  & "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)

        ElseIf cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9998 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            ' Every filter here is a single id: course, assessment, term and subject. This branch
            ' applies only when course is not Nothing and none of the checked combos holds a
            ' sentinel value (-99999 for course, term and subject; -9999 or -9998 for assessment
            ' and subject).
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " _
                  & "USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial " _
                  & "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " _
                  & "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)

        ElseIf cboCourse.SelectedValue <> -99999 And (cboAssessment.SelectedValue = -9999 Or cboAssessment.SelectedValue = -9998) And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            ' Same as above, except that the assessment combo holds -9999 or -9998. Its Tag
            ' therefore supplies the id list for an IN clause instead of a single AssessmentId.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " _
                  & "USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial " _
                  & "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " _
                  & "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId in  (" & cboAssessment.Tag & ") And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)

        ElseIf (cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998) And cboAssessment.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9998 And cboTerm.SelectedValue <> -99999 Then
            ' Subject holds -9999 or -9998 while assessment is a single id, and course is not
            ' checked here. Example: subject -9998 with Tag "4,7", assessment 5 and term 3 fails
            ' both earlier branches and lands here, giving CourseSubjectId In (4,7) And
            ' AssessmentId=5 And TermId=3.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " _
                  & "USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial " _
                  & "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " _
                  & "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId In (" & cboSubject.Tag & ") And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)

        ElseIf cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 And cboAssessment.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9998 And cboTerm.SelectedValue <> -99999 Then
            ' Same filter as the first single-id branch, but without its course and subject -99999
            ' checks. It catches cases that branch rejected on those checks alone, and writes
            ' whatever the combos hold into the query.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " _
                  & "USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial " _
                  & "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " _
                  & "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId = " & cboSubject.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)

        ElseIf cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 And (cboAssessment.SelectedValue = -9999 Or cboAssessment.SelectedValue = -9998) And cboTerm.SelectedValue <> -99999 Then
            ' Single subject id, with an assessment IN list taken from cboAssessment.Tag.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " _
                  & "USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial " _
                  & "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " _
                  & "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId = " & cboSubject.SelectedValue & " And USACourseSubjectAssessment.AssessmentId In (" & cboAssessment.Tag & " ) And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)

        ElseIf (cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998) And (cboAssessment.SelectedValue = -9999 Or cboAssessment.SelectedValue = -9998) And cboTerm.SelectedValue <> -99999 Then
            ' Both subject and assessment use their Tag lists in IN clauses, while course and term
            ' stay single ids.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " _
                  & "USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial " _
                  & "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " _
                  & "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId In (" & cboSubject.Tag & ") And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.AssessmentId In (" & cboAssessment.Tag & ")", cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)

        Else
            ' Reached when cboTerm holds -99999, because for any other term the four preceding
            ' branches together cover every subject and assessment case. The WHERE 1=2 query
            ' leaves cboTrial with no data rows.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " _
                  & "USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial " _
                  & "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " _
                  & "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Resets every filter combo to its starting state by unbinding it and then rebinding it.
    ''' cboCourse is loaded from Courses ordered by CourseOrder. Every other query ends in WHERE
    ''' 1=2, so those combos carry their id and name columns but no data rows until a later fill
    ''' with real criteria.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")

        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

        cboAssessment.DataSource = Nothing
        ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentName", "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        cboSubject.DataSource = Nothing
        ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        CboDivison.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        cboTrial.DataSource = Nothing
        ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "TrialName", Nothing)

        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)

        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster  WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "USAPartMaster.PartOrder", Nothing)

    End Sub

    ''' <summary>
    ''' Returns True only when none of course, part, assessment, term and trial holds -99999. The
    ''' checks run in that order and stop at the first failure, which focuses that combo and shows a
    ''' message through uMsgI. Subject and division are not checked. With no As clause, the function
    ''' returns an Object holding a Boolean.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgI("Select Course")
            isValidView = False
        ElseIf cboPart.SelectedValue = -99999 Then
            cboPart.Select()
            uMsgI("Select Part")
            isValidView = False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            cboAssessment.Select()
            uMsgI("Select Assessment Type")
            isValidView = False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgI("Select Term")
            isValidView = False
        ElseIf cboTrial.SelectedValue = -99999 Then
            cboTrial.Select()
            uMsgI("Select Assessment")
            isValidView = False
        Else
            isValidView = True
        End If
    End Function

    ''' <summary>
    ''' Returns the course-subject trial rows for the current subject, assessment, trial and term
    ''' selections. The WHERE text starts as " 1 = 1" so that each filter can be appended with a
    ''' leading AND, whichever filters apply.
    ''' </summary>
    Private Function fillCourseSubject() As DataTable

        Dim wSql As String = " 1 = 1"
        Dim wSubjectId As String = ""

        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            wSql = wSql & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        ElseIf cboSubject.SelectedValue = -9999 Then
            ' Builds the id list from the combo's own rows, taking each row's Id column. The loop
            ' starts at index 1, so the item at index 0 is left out, and no comma is added after
            ' the last item. Example: Ids 4, 7, 9 at indexes 1 to 3 give "4,7,9".
            For wIdx As Integer = 1 To cboSubject.Items.Count - 1 Step 1
                Dim rowView As DataRowView = CType(cboSubject.Items(wIdx), DataRowView)
                If wIdx <> cboSubject.Items.Count - 1 Then
                    wSubjectId = wSubjectId & rowView("Id") & ","
                Else
                    wSubjectId = wSubjectId & rowView("Id")
                End If
            Next
            wSql += " AND USACourseSubject.CourseSubjectId IN (" & wSubjectId & ")"
        ElseIf cboSubject.SelectedValue = -9998 Then
            ' For -9998 the list comes from cboSubject.Tag rather than from the items.
            wSql = wSql & " AND USACourseSubject.CourseSubjectId IN (" & cboSubject.Tag & ")"
        End If

        ' Assessment and trial have no separate -9999 branch, so either sentinel uses the combo's
        ' Tag as the IN list. Example: subject 12 with assessment -9998 and Tag "3,5" gives " 1 =
        ' 1 AND USACourseSubject.CourseSubjectId=12 And USACourseSubjectAssessment.AssessmentId IN
        ' (3,5)".
        If cboAssessment.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9998 Then
            wSql = wSql & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue
        Else
            wSql = wSql & " And USACourseSubjectAssessment.AssessmentId IN (" & cboAssessment.Tag & ")"
        End If

        If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
            wSql = wSql & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
        Else
            wSql = wSql & " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
        End If

        ' Term is always a single id. TrialId is returned as STrialId. Rows are ordered by subject
        ' SlOrder, then assessment short name, then trial name, which keeps each subject's trials
        ' together.
        fillCourseSubject = getDataTable("SELECT USACourseSubject.CourseSubjectId, USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectTrial.MaxMark, USATrialMaster.TrialName," _
            & "USACourseSubjectAssessment.AssessmentId, USAAssessmentMaster.AssessmentName,USAAssessmentMaster.AssessmentShort,USACourseSubjectTrial.TrialId As STrialId,USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder, USACourseSubjectAssessment.Weightage" & vbCrLf _
            & "FROM USAAssessmentMaster INNER JOIN (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId" _
            & " where " & wSql _
            & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue _
            & " Order by USACourseSubject.SlOrder,USAAssessmentMaster.AssessmentShort,USATrialMaster.TrialName", conSchool, Nothing)

    End Function

End Class
