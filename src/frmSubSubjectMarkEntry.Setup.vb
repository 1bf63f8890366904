' Sets up the mark-entry form and keeps its chain of selection combos consistent. Course,
' division, part, subject, sub-subject, assessment, term and trial lists are each filled by a
' query that filters on the value chosen in the combo above. init runs initForm and then
' refreshForm. refreshForm refills every combo in dependency order, resets the entry state, and
' applies the saved option and the save/delete permissions. The exist* methods load the trial
' configuration for all listed subjects and test whether the current selections still form a valid
' combination. If they do, getMaxMark is called; if not, the combos from the first broken level
' down are refilled and the max mark is cleared.
Imports System.Data.OleDb

Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' initForm runs first, so the title icon is applied before refreshForm fills the combos and
    ''' resets the entry state.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' The steps run in order: initCombo fills parents before children, the date is reset to the
    ''' transaction date, the max mark and entry state are cleared, and focus is put on the course
    ''' combo.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        dtpDate.Value = gTranDate
        uTxtClear({txtMaxMark})
        initSet()

        cboCourse.Select()
        ' Only a stored value of exactly 1 checks the box; any other value returned for
        ' AVOID_TERMINATE_STUDENTS leaves it unchecked.
        If getFormSettings(Name, "AVOID_TERMINATE_STUDENTS", conReg, Nothing) = 1 Then
            chkAvoidStudents.Checked = True
        Else
            chkAvoidStudents.Checked = False
        End If

        ' Each button is enabled separately, by looking up the current user's right for that
        ' action under this form's caption.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' Every record id goes back to -1, and the delete flag, change flag and lock text are cleared,
    ''' so nothing from a previous selection carries into the next entry.
    ''' </summary>
    Private Sub initSet()
        'initial all variable with data type
        initGrid()
        flagDelete = 0
        trialEntryId = -1
        courseSubjectTrialId = -1
        SubSubjectTrialEntryById = -1
        SubSubjectTrialEntryId = -1
        courseSubSubjectTrialId = -1
        valueChanged = False
        userPowerLock = String.Empty
    End Sub

    ''' <summary>
    ''' The order matters because each fill reads the SelectedValue of a combo filled earlier.
    ''' Division, part and subject read course or part; sub-subject and assessment read subject;
    ''' term reads assessment; trial reads term. Teachers do not depend on any of them.
    ''' </summary>
    Private Sub initCombo()
        'initilise all
        fillCourse()
        fillDivision()
        fillPart()
        fillSubject()
        fillSubSubject()
        fillAssessment()
        fillTerm()
        fillTrial()
        fillTeacher()
    End Sub

    ''' <summary>
    ''' The combo is unbound and emptied before refilling, so no rows from an earlier load remain.
    ''' Courses are sorted ascending by CourseOrder.
    ''' </summary>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()

        ' -99999 is compared as the no-course value. "WHERE 1=2" gives an empty list instead of
        ' querying divisions for a course that is not real.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If

    End Sub

    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        Dim Qry As String = String.Empty
        Dim cmd As New OleDbCommand
        ' The placeholder check is against the course, as in fillDivision. An empty part list is
        ' built when no course is chosen.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Only the course part whose PartId equals gcnstPart1Id is listed, and the key is
            ' CoursePartId. The combo is then disabled, so the user cannot move off that part.
            ucboFillBySort("CoursePartId", "PartName", " USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE CourseID=" & cboCourse.SelectedValue & " and USAPartMaster.PartId=" & gcnstPart1Id, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            If cboPart.Items.Count > 1 Then
                cboPart.SelectedIndex = gcnstPart1Id
            End If
            cboPart.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The subject query filters on cboPart.SelectedValue even though the guard tests the course,
    ''' so fillPart must already have run for the current course.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' A subject is listed only if at least one of its assessments has a trial with a
            ' sub-subject trial row, and only if its SubjectStatus is not 'O'. Subjects with
            ' nothing to enter marks against stay out of the list.
            ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE CoursePartId=" & cboPart.SelectedValue &
                            " And CourseSubjectId IN (SELECT USACourseSubjectAssessment.CourseSubjectId
                            FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) AND (USASubjectMaster.SubjectStatus)<>'O'", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Sub-subjects are the distinct subject ids configured as sub-subject trials under the
    ''' selected course subject, ordered by SubSubjectOrder.
    ''' </summary>
    Private Sub fillSubSubject()
        cboSubSubject.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId
            WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubSubjectTrial.SubSubjectOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Assessments are limited to those with a trial for the selected sub-subject. Because this
    ''' reads cboSubSubject, fillSubSubject has to run first.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()

        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' The key is CourseSubjectAssessmentId, not AssessmentId, so the same assessment gets
            ' a different key under each course subject. existAssesment relies on this to remap
            ' keys.
            ucboFillBySort("distinct USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", " (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
WHERE (((USACourseSubjectAssessment.[CourseSubjectId])=" & cboSubject.SelectedValue & ")) AND (USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue & ")", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Terms are those in which the selected assessment has a trial carrying the selected
    ''' sub-subject. They are ordered by TermOrder.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboAssessment.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId
WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & "))", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Trials must match all four upper selections at once: assessment, term, sub-subject and
    ''' course subject.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        If cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
WHERE (USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue & " AND USACourseSubSubjectTrial.CourseSubjectId=" & cboSubject.SelectedValue & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The teacher and checked-by combos are filled from the same query, which lists staff whose
    ''' TeachingStaff value is nonzero.
    ''' </summary>
    Private Sub fillTeacher()
        cboTeacher.DataSource = Nothing
        cboTeacher.Items.Clear()
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboTeacher, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        cboCheckedBy.DataSource = Nothing
        cboCheckedBy.Items.Clear()
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboCheckedBy, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

    End Sub

    ''' <summary>
    ''' Builds a comma list of the CourseSubjectIds in the subject combo, skipping the -99999 entry.
    ''' For items 12, 15 and -99999, the loop gives "12,15," and TrimEnd gives "12,15". The query
    ''' returns one row per sub-subject trial, with its term, trial and max mark.
    ''' </summary>
    Private Function getSubjectDetails() As DataTable
        Dim subjectList As String = String.Empty
        Dim qry As String
        For i As Integer = 0 To cboSubject.Items.Count - 1
            If cboSubject.Items(i)(0) <> -99999 Then
                subjectList = subjectList & cboSubject.Items(i)(0) & ","
            End If
        Next
        subjectList = subjectList.TrimEnd(","c)


        qry = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.MaxMark, USACourseSubjectTrial.CourseSubjectTrialId,USACourseSubSubjectTrial.SubjectId
FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId
WHERE (((USACourseSubjectAssessment.CourseSubjectId) In(" & subjectList & ")))"

        ' The table is stored in the shared field dt and also returned.
        dt = getDataTable(qry, conSchool, Nothing)
        getSubjectDetails = dt
    End Function

    ''' <summary>
    ''' Checks whether the chosen assessment still fits after the subject or sub-subject changes.
    ''' The old CourseSubjectAssessmentId is turned into its AssessmentId, and the row for the same
    ''' AssessmentId is found under the new subject and sub-subject. Example: if key 7 has
    ''' AssessmentId 3 and subject 15 holds AssessmentId 3 as key 9, the assessment list is refilled
    ''' and 9 is selected.
    ''' </summary>
    Private Sub existAssesment()
        Dim fillDt As New DataTable

        ' Nothing is checked or refilled when the subject combo holds one item or none.
        If cboSubject.Items.Count > 1 Then
            fillDt = getSubjectDetails()
            If fillDt.Rows.Count > 0 Then
                Dim drr() As DataRow
                drr = fillDt.Select("CourseSubjectAssessmentId=" & cboAssessment.SelectedValue)
                If drr.Count > 0 Then
                    Dim drr1 As DataRow()
                    drr1 = fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And AssessmentId=" & drr(0).Item("AssessmentId") & " And SubjectId=" & cboSubSubject.SelectedValue)
                    If drr1.Count > 0 Then
                        ' The combo has to be refilled for the new subject before key 9 can be
                        ' selected, because the old list holds keys for the previous subject.
                        fillAssessment()
                        cboAssessment.SelectedValue = drr1(0).Item("CourseSubjectAssessmentId")
                        ' The term and trial tests use the remapped key from drr1, not the combo,
                        ' so they check against the subject now selected.
                        If fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & drr1(0).Item("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                            If fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & drr1(0).Item("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                                getMaxMark()
                            Else
                                fillTrial()
                                uTxtClear({txtMaxMark})
                            End If
                        Else
                            fillTerm()
                            fillTrial()
                            uTxtClear({txtMaxMark})
                        End If
                    Else
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        uTxtClear({txtMaxMark})
                    End If
                Else
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    uTxtClear({txtMaxMark})
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same checks as existAssesment. The difference is that when the assessment has no
    ''' match, the sub-subject list is also refilled before assessment, term and trial.
    ''' </summary>
    Private Sub existSubSubject()
        Dim fillDt As New DataTable

        If cboSubject.Items.Count > 1 Then
            fillDt = getSubjectDetails()
            If fillDt.Rows.Count > 0 Then
                Dim drr() As DataRow
                drr = fillDt.Select("CourseSubjectAssessmentId=" & cboAssessment.SelectedValue)
                If drr.Count > 0 Then
                    Dim drr1 As DataRow()
                    drr1 = fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And AssessmentId=" & drr(0).Item("AssessmentId") & " And SubjectId=" & cboSubSubject.SelectedValue)
                    If drr1.Count > 0 Then
                        fillAssessment()
                        cboAssessment.SelectedValue = drr1(0).Item("CourseSubjectAssessmentId")
                        If fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & drr1(0).Item("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                            If fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & drr1(0).Item("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                                getMaxMark()
                            Else
                                fillTrial()
                                uTxtClear({txtMaxMark})
                            End If
                        Else
                            fillTerm()
                            fillTrial()
                            uTxtClear({txtMaxMark})
                        End If
                    Else
                        fillSubSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        uTxtClear({txtMaxMark})
                    End If
                Else
                    fillSubSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    uTxtClear({txtMaxMark})
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks only the term and trial levels, using the combo values as they stand with no
    ''' assessment remapping. An empty configuration table also causes term and trial to be
    ''' refilled.
    ''' </summary>
    Private Sub existTerm()
        Dim fillDt As New DataTable

        If cboSubject.Items.Count > 1 Then
            fillDt = getSubjectDetails()
            If fillDt.Rows.Count > 0 Then
                ' The first test checks that the term exists for this subject, assessment and
                ' sub-subject; the second adds the trial. Failing the first rebuilds both lists,
                ' and failing the second rebuilds only the trial list.
                If fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                    If fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                        getMaxMark()
                    Else
                        fillTrial()
                        uTxtClear({txtMaxMark})
                    End If
                Else
                    fillTerm()
                    fillTrial()
                    uTxtClear({txtMaxMark})
                End If
            Else
                fillTerm()
                fillTrial()
                uTxtClear({txtMaxMark})
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks only the trial level. If the full five-part match exists, getMaxMark is called;
    ''' otherwise the trial list is refilled and the max mark is cleared.
    ''' </summary>
    Private Sub existTrial()
        Dim fillDt As New DataTable

        If cboSubject.Items.Count > 1 Then
            fillDt = getSubjectDetails()
            If fillDt.Rows.Count > 0 Then
                If fillDt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                    getMaxMark()
                Else
                    fillTrial()
                    uTxtClear({txtMaxMark})
                End If
            Else
                fillTrial()
                uTxtClear({txtMaxMark})
            End If
        End If

    End Sub
End Class
