' Prepares the term report card form: init runs initForm, which sets the title icon, custom
' settings and lists and then calls refreshForm, before getDtGraph runs. refreshForm rebuilds the
' course, division, term and co-scholastic term combos. It reads report and online-upload settings
' from conReg through getParams into shared fields. It also returns the progress bar, zoom track
' bar, custom panel and buttons to their starting state. The division and term combos read the
' course combo's selection, so fillCourse runs before them; a course value of -99999 makes both
' fill empty.
Imports Microsoft.Reporting.WinForms
Imports Newtonsoft.Json

Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    Private Sub init()
        initForm()
        getDtGraph()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
        customok()
        listLoad()
        refreshForm()
    End Sub
    Private Sub refreshForm()
        ' The course combo is filled first, so fillDivision and fillTerm can read its selected
        ' value.
        initCombo()
        showDate = getParams("SHOW_DATE_REPORTCARD", conReg, Nothing)
        showRemarks = getParams("SHOW_REMARKS", conReg, Nothing)
        clearStdents()
        schoolMinPer = CInt(getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing))
        pgbTermRC.Minimum = 0
        pgbTermRC.Maximum = 100
        ' The track bar is a zoom percentage from 10 to 100, and the label reports it; a value of
        ' 60 shows "Reduced to 60% of normal size".
        trackBar.Minimum = 10
        trackBar.Maximum = 100
        getFormValues()

        abValue = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)

        cboCourse.Select()
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"

        pnlCustom.Visible = False
        lblProgressPercentage.Visible = False
        lblStudCount.Visible = False
        contentDelete(clscustomarray.Term)
        chkCustomSelectAll.Checked = False

        uEnableControls(True, cboCourse, cboDivision, cboTerm, btnSelStudents, cbocoScholasticTerm, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)

        ' uEnableControls has just enabled the upload button, so this check must follow it to turn
        ' upload off again when there is no web connectivity.
        If gISWebConnectivity Then
            btnUpload.Enabled = True
        Else
            btnUpload.Enabled = False
        End If

        lblProgressPercentage.Text = ""
        pgbTermRC.Visible = False

        ' The tools checkbox was also enabled above, and it is disabled again here while
        ' co-scholastic subjects are hidden.
        If chkShowCo_Scholastic_Subjects.Checked = False Then
            chkShowTools.Enabled = False
        End If

        installationId = getParams("INSTALLATION-ID", conReg, Nothing)
        strSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg, Nothing)
        strBaseAddress = getParams("ESS_ONLINE_BASEADDRESS", conReg, Nothing)
        strBucketName = getParams("ESS_ONLINE_S3PATH", conReg, Nothing)
    End Sub

    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelCont = ""
    End Sub

    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        fillco_Scholastic_Term()
    End Sub
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' -99999 means no course is selected; the always-false condition 1=2 binds the combo to an
        ' empty list.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If

    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        If cboCourse.SelectedValue <> -99999L Then
            ' Lists each term once if it has a trial for any assessment of any subject in a part
            ' of the selected course.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

End Class
