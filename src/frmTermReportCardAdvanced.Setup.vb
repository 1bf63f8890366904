' Sets up the advanced term report card form: init runs initForm and then getDtGraph, and initForm
' applies the title icon, runs customok and listLoad, then calls refreshForm. refreshForm rebuilds
' the combo boxes, unchecks the option checkboxes, clears the student selection, reads report and
' online settings through mdlDatabase.getParams on conReg into form fields, and sets which
' controls are enabled. initCombo fills the combos in dependency order: course first, then
' division and term from the selected course, then the co-scholastic, remarks and graph term lists
' from the selected term. The three term-dependent fills share the same branching on the sentinel
' values of cboCourse and cboTerm.
Imports Amazon.S3
Imports Amazon.S3.Model
Imports eSSOnline

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' getDtGraph runs only after initForm has finished, so the combos and settings that
    ''' refreshForm sets are already in place when it starts.
    ''' </summary>
    Private Sub init()
        initForm()
        getDtGraph()
    End Sub

    Private Sub initForm()
        mdlForm.showTitleIcon(Me)
        customok()
        listLoad()
        ' refreshForm comes last, so its resets of checkboxes, combos and enabled states apply
        ' after customok and listLoad have run.
        refreshForm()
    End Sub

    Private Sub refreshForm()
        initCombo()
        chkRemarks.Checked = False
        chkLandScape.Checked = False
        chkShowOverallTotal.Checked = False
        chkAvoidGrade.Checked = False
        ' The term-remark combo and both remark-source radio buttons start disabled, and nothing
        ' later in refreshForm enables them again.
        mdlGeneral.uEnableControls(False, New Control() {cboTermRemark, rdbFromGrade, rdbFromRemarksEntry})
        showDate = mdlDatabase.getParams("SHOW_DATE_REPORTCARD", mdlConnection.conReg, Nothing)
        showRemarks = mdlDatabase.getParams("SHOW_REMARKS", mdlConnection.conReg, Nothing)
        clearStdents()
        ' CInt throws if the stored value cannot be converted to an integer, which stops the rest
        ' of the refresh.
        schoolMinPer = CInt(mdlDatabase.getParams("USA_INTERNAL_PROMOTION_MINPER", mdlConnection.conReg, Nothing))
        pgbTermRC.Minimum = 0
        pgbTermRC.Maximum = 100
        ' With a minimum of 10, the report can be shrunk to a tenth of its size but never hidden
        ' entirely.
        trackBar.Minimum = 10
        trackBar.Maximum = 100
        getFormValues()
        abValue = mdlDatabase.getParams("USA_ABSENT_CHARACTER", mdlConnection.conReg, Nothing)
        ' The label is built after getFormValues, from the trackbar value at that point; a value
        ' of 50 gives "Reduced to 50% of normal size".
        lblTrackBarValue.Text = "Reduced to " & CStr(trackBar.Value) & "% of normal size"
        pnlCustom.Visible = False
        contentDelete("cboTerm", clscustomarray.Term)
        contentDelete("cboTermGraph", clscustomarray.GraphTerm)
        contentDelete("cbocoScholasticTerm", clscustomarray.TermCoScho)
        contentDelete("cboTermRemark", clscustomarray.TermRemarks)
        chkCustomSelectAll.Checked = False
        ' btnUpload is enabled in this list, so the connectivity check below must follow it to
        ' switch the button off when there is no web connectivity.
        mdlGeneral.uEnableControls(True, New Control() {cboCourse, cboDivision, cboTerm, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools})
        If mdlStart.gISWebConnectivity Then
            btnUpload.Enabled = True
        Else
            btnUpload.Enabled = False
        End If
        ' chkShowCo_Scholastic_Subjects is not reset by refreshForm, so its current state decides
        ' whether the tools, co-scholastic term and remarks controls are usable.
        If Not chkShowCo_Scholastic_Subjects.Checked Then
            chkShowTools.Enabled = False
            cbocoScholasticTerm.Enabled = False
            chkCoSchoRemarks.Enabled = False
        ElseIf chkShowCo_Scholastic_Subjects.Checked Then
            cbocoScholasticTerm.Enabled = True
            chkShowTools.Enabled = True
            chkCoSchoRemarks.Enabled = True
        End If
        ' chkShowOverallTotal was cleared above, so this branch always disables the avoid-grade
        ' and summary options after a refresh.
        If Not chkShowOverallTotal.Checked Then
            chkAvoidGrade.Enabled = False
            chkShwSumry.Enabled = False
        End If
        If chkShowOverallTotal.Checked And Not chkShwSumry.Enabled Then
            chkAvoidGrade.Enabled = True
            chkShwSumry.Enabled = True
        End If
        cboCourse.Select()
        ' The online identifiers and the S3 bucket path are read again on every refresh, so a
        ' setting changed in between is picked up here.
        customerId = mdlDatabase.getParams("CUSTOMERID", mdlConnection.conReg, Nothing)
        installationId = mdlDatabase.getParams("INSTALLATION-ID", mdlConnection.conReg, Nothing)
        strSchoolId = mdlDatabase.getParams("ESS_ONLINE_SCHOOL_ID", mdlConnection.conReg, Nothing)
        strBaseAddress = mdlDatabase.getParams("ESS_ONLINE_BASEADDRESS", mdlConnection.conReg, Nothing)
        strBucketName = mdlDatabase.getParams("ESS_ONLINE_S3PATH", mdlConnection.conReg, Nothing)
    End Sub

    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelCont = ""
    End Sub

    ''' <summary>
    ''' The order matters: division and term read cboCourse.SelectedValue, and the last four fills
    ''' read cboTerm, so each combo must be filled before the ones that depend on it.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        fillco_Scholastic_Term()
        fillTermRemarks()
        fillTermGraph()
        fillAttendanceTerm()
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        mdlCombo.ucboFillBySort("CourseID", "Description", "Courses", cboCourse, mdlConnection.conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' When the course holds the -99999 sentinel, the condition 1=2 matches no rows, so the
        ' division combo is rebound to the same columns but stays empty.
        If cboCourse.SelectedValue = -99999L Then
            mdlCombo.ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, mdlConnection.conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Divisions are limited to the selected course and ordered by SlOrder.
            mdlCombo.ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, mdlConnection.conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue <> -99999L Then
            ' A term is listed only if at least one trial reaches it through the course's parts,
            ' subjects and assessments; DISTINCT removes the repeats that come from several
            ' subjects sharing a term.
            mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, mdlConnection.conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        Else
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, mdlConnection.conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillco_Scholastic_Term()
        cbocoScholasticTerm.DataSource = Nothing
        ' getScholastic_TermId runs before the branches, and the branches below may read
        ' cboTerm.Tag.
        getScholastic_TermId()
        ' With course 5 and term 3, only term 3 is loaded; with term -9999, every distinct term
        ' linked to course 5's trials is loaded; a course of -99999 gives an empty list; term
        ' -9998 uses cboTerm.Tag, so a Tag of "2,3" becomes TermId IN(2,3).
        If cboCourse.SelectedValue <> -99999L And cboTerm.SelectedValue <> -9998L Then
            If cboTerm.SelectedValue <> -9999L Then
                mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId =" & cboTerm.SelectedValue, cbocoScholasticTerm, mdlConnection.conSchool, False, False, False, False, False, "2", "Asc", "", Nothing)
            Else
                mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cbocoScholasticTerm, mdlConnection.conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
            End If
        ElseIf cboCourse.SelectedValue = -99999L Then
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cbocoScholasticTerm, mdlConnection.conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        ElseIf (cboTerm.SelectedValue = -9998L And cboTerm.Tag <> Nothing) Or (cboTerm.SelectedValue = -9999L And cboTerm.Tag <> Nothing) Then
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId IN(" & cboTerm.Tag & ")", cbocoScholasticTerm, mdlConnection.conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        Else
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId IN(" & cboTerm.SelectedValue & ")", cbocoScholasticTerm, mdlConnection.conSchool, False, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillTermRemarks()
        cboTermRemark.DataSource = Nothing
        ' The remark term list follows the same branch rules as the co-scholastic term list, so a
        ' change to those rules must be made in all three term fills.
        getScholastic_TermId()
        If cboCourse.SelectedValue <> -99999L And cboTerm.SelectedValue <> -9998L Then
            If cboTerm.SelectedValue <> -9999L Then
                mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId =" & cboTerm.SelectedValue, cboTermRemark, mdlConnection.conSchool, False, False, False, False, False, "2", "Asc", "", Nothing)
            Else
                mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTermRemark, mdlConnection.conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
            End If
        ElseIf cboCourse.SelectedValue = -99999L Then
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTermRemark, mdlConnection.conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        ElseIf (cboTerm.SelectedValue = -9998L And cboTerm.Tag <> Nothing) Or (cboTerm.SelectedValue = -9999L And cboTerm.Tag <> Nothing) Then
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId IN(" & cboTerm.Tag & ")", cboTermRemark, mdlConnection.conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        Else
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId IN(" & cboTerm.SelectedValue & ")", cboTermRemark, mdlConnection.conSchool, False, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillTermGraph()
        cboTermGraph.DataSource = Nothing
        ' The graph term list follows the same branch rules as the other term-dependent fills,
        ' except for the extra check on an empty term selection.
        getScholastic_TermId()
        If cboCourse.SelectedValue <> -99999L And cboTerm.SelectedValue <> -9998L Then
            If cboTerm.SelectedValue <> -9999L Then
                ' With no term selected, no query runs, and because DataSource was cleared above,
                ' the graph term combo is left unbound.
                If cboTerm.SelectedValue <> Nothing Then
                    mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId =" & cboTerm.SelectedValue, cboTermGraph, mdlConnection.conSchool, False, False, False, False, False, "2", "Asc", "", Nothing)
                End If
            Else
                ' The DISTINCT join is the same query fillTerm uses for a valid course, so the
                ' graph term combo offers the same terms as cboTerm.
                mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTermGraph, mdlConnection.conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
            End If
        ElseIf cboCourse.SelectedValue = -99999L Then
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTermGraph, mdlConnection.conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        ElseIf (cboTerm.SelectedValue = -9998L And cboTerm.Tag <> Nothing) Or (cboTerm.SelectedValue = -9999L And cboTerm.Tag <> Nothing) Then
            ' The Tag text is placed directly inside IN(...), so it must be a comma-separated list
            ' of term ids for the query to run.
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId IN(" & cboTerm.Tag & ")", cboTermGraph, mdlConnection.conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        Else
            mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId IN(" & cboTerm.SelectedValue & ")", cboTermGraph, mdlConnection.conSchool, False, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
End Class
