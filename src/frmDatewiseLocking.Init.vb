' Sets up a date-wise locking form. init runs one-time form setup and then refreshForm, which
' resets the custom panel, tree and grid, loads the combos and sets the date. The combos cascade:
' the user filters courses, the course and user filter divisions, the course filters assessments,
' and the course plus assessment filter terms. initCombo must therefore fill them in this order,
' because each fill reads the selected values left by the fills before it. When a parent combo has
' no usable selection, the dependent query adds "1=2", so the combo is still bound but holds no
' rows.
Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form

#Region "Initialize"
    Private Sub init()
        initForm()
        refreshForm()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)

    End Sub
    Private Sub refreshForm()

        customok()
        listLoad()
        initCombo()
        pnlCustom.Visible = False
        chkCustomSelectAll.Checked = False
        contentDelete(clscustomarray.Division)

        tvAvoidStructure.Nodes.Clear()

        initGrid()

        ' The default date comes from getServerDate rather than the workstation clock.
        dtpDate.Value = getServerDate()

        ' Re-enables every selection control and the lock, unlock and temp buttons after a
        ' refresh. Focus goes to the user combo because the cascade starts there.
        uEnableControls(True, cboUser, cboCourse, cboDivision, cboTerm, cboAssessment, cboTrial, dtpDate, btnLock, btnUnlock, btnTemp)
        cboUser.Select()

    End Sub
#End Region

#Region "Others"

#End Region

#Region "Combo"
    Private Sub initCombo()
        fillUser()
        fillCourse()
        fillDivision()
        fillAssessment()
        fillTerm()
        fillTrial()
    End Sub


    Private Sub fillUser()
        ' Unbinding first makes each refill start from an empty combo rather than the previous
        ' binding.
        cboUser.DataSource = Nothing

        ' Lists only users whose UserPowerID is not 1, sorted ascending.
        ucboFillBySort("UserID", "Name", "Users where UserPowerID<>" & 1, cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ' A SelectedValue of -9999 lists every course in CourseOrder. Any other user ID limits the
        ' list to courses reached from that user's USAUserPower rows through subject and course
        ' part.
        If cboUser.SelectedValue = -9999 Then
            ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        Else
            ucboFillBySort("Distinct Courses.CourseID", "Courses.Description", "((Courses RIGHT JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) RIGHT JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) RIGHT JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId WHERE (((USAUserPower.UserId)=" & cboUser.SelectedValue & "))", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "Courses.CourseOrder", Nothing)
        End If
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' Uses Or, so both tests are evaluated. A course value of -99999 or Nothing leaves the
        ' division combo bound with no rows.
        If cboCourse.SelectedValue = -99999 Or cboCourse.SelectedValue = Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            If cboUser.SelectedValue <> -9999 Then
                ' For a specific user, shows only the divisions that user holds in the chosen
                ' course, in SlOrder.
                ucboFillBySort("Distinct Divisions.DivisionID", "Description", "Divisions INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId) ON Divisions.DivisionId = USAUserPower.DivisionId WHERE (((USAUserPower.UserId)=" & cboUser.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", cboDivision, conSchool, True, True, False, False, False, "2", "Asc", "Divisions.SlOrder", Nothing)
            Else
                ucboFillBySort("Distinct Divisions.DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, True, True, False, False, False, "2", "Asc", "Divisions.SlOrder", Nothing)
            End If
        End If
    End Sub

    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        ' Items is cleared after DataSource is set to Nothing, so leftover unbound entries do not
        ' survive the refill.
        cboAssessment.Items.Clear()
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ' Assessments are those linked to any subject of any part of the chosen course.
            ' DISTINCT collapses repeats across subjects.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub


    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' Terms need both a course and an assessment. For example, course 3 with assessment 5
        ' lists the terms that have trials under assessment 5 within course 3, ordered by
        ' TermOrder.
        If (cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing) And cboAssessment.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ' With no course or assessment, the same column shape is queried with "1=2", so the
            ' term combo binds empty.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

#End Region


End Class
