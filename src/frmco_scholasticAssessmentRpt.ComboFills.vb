' Fills the report form's selection combos from the school database through ucboFillBySort,
' building each query from joins over the course, part, subject, assessment, term and trial
' tables. Each fill method clears its combo, reads the current values of the combos it depends on,
' and chooses a filter: one subject, one part when the subject value is -9999, both gcnstPart2Id
' and gcnstPart3Id when part and subject are both -9999, or the never-true 1=2 condition. The
' values flow from course to part, division and subject, then to assessment, term and trial.
' initCombo loads every course and leaves the other combos empty.
Partial Public Class frmco_scholasticAssessmentRpt
    Inherits System.Windows.Forms.Form

#Region "Cobo Fill Method"

    ''' <summary>
    ''' Rebuilds the term list for the chosen course and assessment, narrowed by subject or part.
    ''' The join runs from term through USACourseSubjectTrial, assessment, course subject and course
    ''' part. A term is offered only if some trial under the matching assessment uses it. The
    ''' DISTINCT prefix on the value column collapses the repeated rows that several trials in one
    ''' term would produce.
    ''' </summary>
    Private Sub fillTerm()
        ' DataSource must be released first, because a bound ComboBox raises an exception if its
        ' Items collection is changed while DataSource is set.
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' This branch needs course, assessment and subject all different from -99999, and a
        ' subject other than -9999. A subject of -9999 falls through to the part-level branches
        ' below. A -99999 on any of the three lands in the empty query at the end, unless the
        ' subject is -9999.
        If cboCourse.SelectedValue <> -99999L And cboAssessment.SelectedValue <> -99999L And cboSubject.SelectedValue <> -99999L And cboSubject.SelectedValue <> -9999L Then
            ' The ids are joined straight into the SQL text, so each SelectedValue must render as
            ' a plain number. TermName is the display column and USATermMaster.TermOrder is passed
            ' as the ascending sort column.
            ucboFillBySort("DISTINCT USATermMaster.TermId", _
                "USATermMaster.TermName", _
                "USACoursePart INNER JOIN (" & _
                "USACourseSubject INNER JOIN (" & _
                "USACourseSubjectAssessment INNER JOIN (" & _
                "USATermMaster INNER JOIN USACourseSubjectTrial" & _
                " ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON " & _
                "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " & _
                "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON " & _
                "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " & _
                "Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & _
                " and USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " and USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, _
                cboTerm, _
                conSchool, _
                False, False, True, False, False, _
                "2", "Asc", "USATermMaster.TermOrder", Nothing)

        ElseIf cboSubject.SelectedValue = -9999L And cboPart.SelectedValue <> -9999L Then
            ' Part-level branch: the subject filter is replaced by USACoursePart.PartId, so terms
            ' from every subject in that part count. Example: course 5, subject -9999 and part 7
            ' fail the first test on the subject and match this one, which ends the filter with
            ' "USACoursePart.PartId =7". Course and assessment are not tested against -99999 here,
            ' so their values go into the filter as they are.
            ucboFillBySort("DISTINCT USATermMaster.TermId", _
                "USATermMaster.TermName", _
                "USACoursePart INNER JOIN (" & _
                "USACourseSubject INNER JOIN (" & _
                "USACourseSubjectAssessment INNER JOIN (" & _
                "USATermMaster INNER JOIN USACourseSubjectTrial" & _
                " ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON " & _
                "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " & _
                "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON " & _
                "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " & _
                "Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & _
                " and USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " and USACoursePart.PartId =" & cboPart.SelectedValue, _
                cboTerm, _
                conSchool, _
                False, False, True, False, False, _
                "2", "Asc", "USATermMaster.TermOrder", Nothing)

        ElseIf cboSubject.SelectedValue = -9999L And cboPart.SelectedValue = -9999L Then
            ' With both subject and part at -9999, the part filter becomes an IN list of
            ' gcnstPart2Id and gcnstPart3Id, the same two parts that fillPart offers.
            ucboFillBySort("DISTINCT USATermMaster.TermId", _
                "USATermMaster.TermName", _
                "USACoursePart INNER JOIN (" & _
                "USACourseSubject INNER JOIN (" & _
                "USACourseSubjectAssessment INNER JOIN (" & _
                "USATermMaster INNER JOIN USACourseSubjectTrial" & _
                " ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON " & _
                "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " & _
                "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON " & _
                "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " & _
                "Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & _
                " and USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " and USACoursePart.PartId In (" & gcnstPart2Id & "," & gcnstPart3Id & ")", _
                cboTerm, _
                conSchool, _
                False, False, True, False, False, _
                "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ' The condition 1=2 is never true, so the query returns no rows and no terms are
            ' listed while the earlier selections are incomplete.
            ucboFillBySort("DISTINCT USATermMaster.TermId", _
                "USATermMaster.TermName", _
                "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId" & _
                " Where 1=2", _
                cboTerm, _
                conSchool, _
                False, False, True, False, False, _
                "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists the parts of the selected course, passing PartOrder as the sort column. fillSubject,
    ''' fillAssessment, fillTerm and fillTrial read this combo's value afterwards.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        ' Only -99999 is screened out for the course. Any other value reaches the query, and a
        ' course with no USACoursePart rows simply yields an empty list.
        If cboCourse.SelectedValue <> -99999L Then

            ' The join to USACoursePart keeps only parts attached to the course. The IN list then
            ' limits them to the two parts held in gcnstPart2Id and gcnstPart3Id.
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN " & _
                        "USACoursePart ON USAPartMaster.PartId = USACoursePart" & _
                        ".PartId WHERE CourseId=" & cboCourse.SelectedValue & " And USAPartMaster.PartId In (" & gcnstPart2Id & "," & _
                        gcnstPart3Id & ")", cboPart, conSchool, True, False, False, _
                        False, False, "2", "Asc", "PartOrder", Nothing)


        Else

            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN " & _
                      "USACoursePart ON USAPartMaster.PartId = USACoursePart" & _
                      ".PartId WHERE 1=2" & cboCourse.SelectedValue, _
                      cboPart, conSchool, True, False, False, _
                      False, False, "2", "Asc", "PartOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists the divisions of the selected course, passing SlOrder as the sort column. No other
    ''' fill method in this class reads this combo's value.
    ''' </summary>
    Private Sub fillDivision()
        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()

        If cboCourse.SelectedValue <> -99999L And cboCourse.SelectedValue <> Nothing Then


            ' Divisions is queried directly by CourseID with no join, so only divisions stored
            ' against that course id appear.
            ucboFillBySort("DivisionID", _
                "Description", _
                "Divisions where CourseID=" & cboCourse.SelectedValue, CboDivison, conSchool, False, False, True, _
                False, False, "2", "Asc", "SlOrder", Nothing)

        Else

            ' Without a usable course, the never-true 1=2 filter leaves the division list empty.
            ucboFillBySort("DivisionID", _
                "Description", _
                "Divisions where 1=2", CboDivison, conSchool, False, False, True, _
                False, False, "2", "Asc", "SlOrder", Nothing)

        End If
    End Sub
    ''' <summary>
    ''' Lists the course subjects for the selected course. SubjectName is shown, but the value is
    ''' USACourseSubject.CourseSubjectId, which fillAssessment, fillTerm and fillTrial match against
    ''' USACourseSubject.CourseSubjectId.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        ' A concrete part narrows the list to that part. A part of -9999 widens it to both
        ' gcnstPart2Id and gcnstPart3Id. A course of -99999 fails both tests and leaves the list
        ' empty.
        If cboPart.SelectedValue <> -9999L And cboCourse.SelectedValue <> -99999L Then
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", _
                "USASubjectMaster.SubjectName", _
                "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject" & _
                " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON " & _
                "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " & _
                "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " And USACoursePart.PartId=" & cboPart.SelectedValue, _
                cboSubject, conSchool, True, False, False, False, False, _
                "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        ElseIf cboPart.SelectedValue = -9999L And cboCourse.SelectedValue <> -99999L Then
            ' Subjects from both the gcnstPart2Id and gcnstPart3Id parts of the course are listed
            ' together in one combo.
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", _
                "USASubjectMaster.SubjectName", _
                "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject" & _
                " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON " & _
                "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " & _
                "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " And USACoursePart.PartId In (" & gcnstPart2Id & "," & gcnstPart3Id & ")", _
                cboSubject, conSchool, True, False, False, False, False, _
                "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        Else
            ' In this empty fallback, unlike the other branches, there is no DISTINCT and the sort
            ' column is passed as an empty string.
            ucboFillBySort("USACourseSubject.CourseSubjectId", _
                " USASubjectMaster.SubjectName", _
                "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject" & _
                " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON " & _
                "USACoursePart.CoursePartId = USACourseSubject.CoursePartId " & _
                "WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, _
                "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists assessments, shown by AssessmentShort, that are linked through
    ''' USACourseSubjectAssessment to the chosen course and to either one subject, one part, or both
    ''' fixed parts. Its value feeds the AssessmentId filter in fillTerm and fillTrial.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ' Example: course 5 with subject 12 takes this branch and filters on CourseSubjectId=12.
        ' Subject -9999 with part 7 takes the second branch, and subject and part both at -9999
        ' take the third. Subject -99999 ends in the empty query.
        If cboCourse.SelectedValue <> -99999L And cboSubject.SelectedValue <> -99999L And cboSubject.SelectedValue <> -9999L Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", _
                "AssessmentShort", _
                " USAAssessmentMaster " & _
                "INNER JOIN (USACoursePart " & _
                "INNER JOIN (USACourseSubject " & _
                "INNER JOIN USACourseSubjectAssessment " & _
                "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                "On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId" & _
                " where USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, _
                False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubject.SelectedValue = -9999L And cboPart.SelectedValue <> -9999L Then
            ' This branch matches on USACoursePart.PartId, so assessments from any subject of that
            ' part are offered. DISTINCT collapses an assessment shared by several subjects into
            ' one row.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", _
                "AssessmentShort", _
                " USAAssessmentMaster " & _
                "INNER JOIN (USACoursePart " & _
                "INNER JOIN (USACourseSubject " & _
                "INNER JOIN USACourseSubjectAssessment " & _
                "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                "On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId" & _
                " where USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboAssessment, conSchool, False, False, True, _
                False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubject.SelectedValue = -9999L And cboPart.SelectedValue = -9999L Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", _
                "AssessmentShort", _
                " USAAssessmentMaster " & _
                "INNER JOIN (USACoursePart " & _
                "INNER JOIN (USACourseSubject " & _
                "INNER JOIN USACourseSubjectAssessment " & _
                "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                "On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId" & _
                " where USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " AND USACoursePart.PartId In (" & gcnstPart2Id & "," & gcnstPart3Id & ")", cboAssessment, conSchool, False, False, True, _
                False, False, "2", "Asc", "", Nothing)
        Else
            ' The never-true 1=2 condition gives an empty assessment list when the course or
            ' subject is -99999.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", _
                "AssessmentShort", _
                " USAAssessmentMaster " & _
                "INNER JOIN (USACoursePart " & _
                "INNER JOIN (USACourseSubject " & _
                "INNER JOIN USACourseSubjectAssessment " & _
                "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                "On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, _
                False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists the trials for the chosen course, assessment and term, narrowed by subject or part in
    ''' the same way as fillTerm. It then shows or hides chkGrade based on the value left in the
    ''' refilled trial combo. Because it filters on TermId from cboTerm, fillTerm should already
    ''' have run for the current course and assessment.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' This is the strictest test in the class. Course, assessment and term must all differ
        ' from -99999, the course must not be Nothing, and the subject must be neither -99999 nor
        ' -9999.
        If cboCourse.SelectedValue <> -99999L And cboAssessment.SelectedValue <> -99999L And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999L And cboSubject.SelectedValue <> -99999L And cboSubject.SelectedValue <> -9999L Then
            ' The join goes through USACourseSubjectTrial, which holds both TermId and TrialId. A
            ' trial is offered only if it is recorded for the selected term under the selected
            ' assessment and subject.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", _
                "USATrialMaster.TrialName", _
                "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " & _
                "USACourseSubject On USACoursePart.CoursePartId = " & _
                "USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN " & _
                "USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                "USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " & _
                "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = " & _
                "USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & _
                " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & _
                " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTrial, _
                conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubject.SelectedValue = -9999L And cboPart.SelectedValue <> -9999L Then
            ' Unlike the first branch, the part-level branches do not test course, assessment or
            ' term, so whatever those combos hold is written into the filter.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", _
                "USATrialMaster.TrialName", _
                "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " & _
                "USACourseSubject On USACoursePart.CoursePartId = " & _
                "USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN " & _
                "USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                "USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " & _
                "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = " & _
                "USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & _
                " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & _
                " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboTrial, _
                conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubject.SelectedValue = -9999L And cboPart.SelectedValue = -9999L Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", _
                "USATrialMaster.TrialName", _
                "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " & _
                "USACourseSubject On USACoursePart.CoursePartId = " & _
                "USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN " & _
                "USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                "USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " & _
                "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = " & _
                "USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & _
                " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & _
                " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & _
                " AND USACoursePart.PartId In (" & gcnstPart2Id & "," & gcnstPart3Id & ")", cboTrial, _
                conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        Else
            ' Empty fallback, using the never-true 1=2 condition.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", _
                "USATrialMaster.TrialName", _
                "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN " & _
                "USACourseSubject On USACoursePart.CoursePartId = " & _
                "USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN " & _
                "USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                "USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = " & _
                "USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = " & _
                "USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, _
                conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
        ' This runs after every branch, including the empty one, so chkGrade follows the trial
        ' combo's value after the refill. It is hidden when that value equals -9999 and shown for
        ' any other value.
        If cboTrial.SelectedValue = -9999L Then
            chkGrade.Visible = False
        Else
            chkGrade.Visible = True
        End If

    End Sub

#End Region

#Region "initCombo method"

    ''' <summary>
    ''' Resets the form's combos. The course list gets every row of Courses, with CourseOrder passed
    ''' as the sort column. Assessment, subject, division, trial, term and part are each bound to a
    ''' query with the never-true 1=2 condition, so they start empty until the fill methods run.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", _
                "Description", _
                "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

        cboAssessment.DataSource = Nothing
        ucboFillBySort("USAAssessmentMaster.AssessmentId", _
            "AssessmentName", _
            "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment" & _
            " On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId" & _
            " WHERE 1=2", cboAssessment, conSchool, False, False, True, _
            False, False, "2", "Asc", "", Nothing)
        cboSubject.DataSource = Nothing
        ' This placeholder uses USASubjectMaster.SubjectId as its value column, while fillSubject
        ' later supplies USACourseSubject.CourseSubjectId.
        ucboFillBySort("USASubjectMaster.SubjectId", _
            "SubjectName", _
            "USASubjectMaster INNER JOIN USACourseSubject" & _
            " On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & _
            " WHERE 1=2", cboSubject, conSchool, False, False, True, _
            False, False, "2", "Asc", "", Nothing)

        CboDivison.DataSource = Nothing
        ucboFillBySort("DivisionID", _
                "Description", _
                "Divisions where 1=2", CboDivison, conSchool, False, False, True, _
                False, False, "2", "Asc", "SlOrder", Nothing)

        cboTrial.DataSource = Nothing
        ucboFillBySort("TrialId", _
            "TrialName", _
                "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, _
            False, False, "2", "Asc", "TrialName", Nothing)

        ' The term placeholder keeps the same USATermMaster.TermOrder sort column that fillTerm
        ' passes on every branch.
        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", _
            "USATermMaster.TermName", _
            "USATermMaster INNER JOIN USACourseSubjectTrial" & _
            " On USATermMaster.TermId = USACourseSubjectTrial.TermId" & _
            " Where 1=2", cboTerm, conSchool, False, False, True, _
            False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)

        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", _
            "USAPartMaster.PartName", _
            "USAPartMaster  WHERE 1=2", cboPart, conSchool, True, False, False, _
            False, False, "2", "Asc", "USAPartMaster.PartOrder", Nothing)

    End Sub

#End Region

End Class
