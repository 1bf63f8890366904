' Sets up the course sub-subject form and its cascading section, course, subject and assessment
' combos. init calls initForm, which sets the inactive row colour, shows the title icon and runs
' refreshForm, then calls customok. refreshForm refills the combos, the subject grid, the list and
' the grid layout, clears both mark boxes, hides the custom panel and unlocks the selection
' controls. Where a parent combo holds -99999, the child combo is filled from a WHERE 1=2 query,
' which matches no rows.
Imports System.Data.OleDb

Partial Public Class frmCourseSubSubject
    Inherits System.Windows.Forms.Form


#Region "Initialization"

    Private Sub init()
        Call initForm()

        ' customok runs only after initForm has reloaded the combos and grids through refreshForm.
        Call customok()

    End Sub

    Private Sub initForm()
        gInactiveRowColor = Color.FromArgb(235, 235, 235)

        Call showTitleIcon(Me)
        Call refreshForm()
    End Sub

    Private Sub refreshForm()
        Call fillCombo()
        Call filldgvSub()
        Call listLoad()
        Call initGrid()
        txtMaxMark.Clear()
        txtSubSubjectMaxMark.Clear()
        pnlCustom.Visible = False
        chkCustomSelectAll.Checked = False
        Call contentDelete(clscustomarray.Trial)

        ' Selection controls are unlocked so a fresh choice can be made after each refresh.
        Call uEnableControls(True, cboCourse, cboTerm, cboAssessment, cboTrial, btnView, btnRefresh)

        ' Read on every refresh, so a changed ESS_ONLINE_SCHOOL_ID parameter is picked up without
        ' reopening the form.
        strEssOnlineSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg, Nothing) '22-01-2019

    End Sub

    Private Sub fillCombo()

        cboSection.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool,
        False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        cboCourse.DataSource = Nothing
        ' The course combo starts with no rows; fillCourse later loads courses for the chosen
        ' section, sorted by CourseOrder.
        ucboFillBySort("CourseID", "Description",
        "Courses WHERE 1=2" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        Call fillSubject()

        Call fillEmptyAssessment()

        Call fillEmptyTerm()

        Call fillEmptyTrial()

    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName",
            "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" &
            " WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Finds the course's CoursePartId for part 1; the ? placeholder is bound by position,
            ' as OleDb requires.
            strQry = "SELECT USACoursePart.CoursePartId FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE (((USACoursePart.[CourseID])=?) AND ((USAPartMaster.PartId)=1))"

            cmd = New OleDbCommand(strQry, conSchool)
            cmd.Parameters.AddWithValue("@CourseID", cboCourse.SelectedValue)
            ' ExecuteScalar returns the first column of the first row, or Nothing when the course
            ' has no part 1.
            coursePartId = cmd.ExecuteScalar

            ' Subjects are keyed by CourseSubjectId, which fillAssessment uses as its filter;
            ' subjects with status 'O' are left out.
            ucboFillBySort("USACourseSubject.CourseSubjectId", "SubjectName",
            "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId where " &
            " (USASubjectMaster.SubjectStatus)<>'O' AND USACourseSubject.CoursePartId=" & coursePartId, cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillCourse()

        If cboSection.SelectedValue = -99999 Then
            ucboFillBySort("CourseID", "Description",
            "Courses WHERE 1=2" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("CourseID", "Description",
            "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        End If

    End Sub

    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort",
            "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId " &
            "WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Lists the assessments set up for the chosen course subject, keyed by
            ' CourseSubjectAssessmentId.
            ucboFillBySort("USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort",
            "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId " &
            "WHERE  USACourseSubjectAssessment.CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillEmptyAssessment()
        cboAssessment.DataSource = Nothing
        ' Unlike fillAssessment, this empty fill uses AssessmentId and AssessmentName as value and
        ' display columns.
        ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentName",
        "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId " &
        "WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

#End Region

End Class
