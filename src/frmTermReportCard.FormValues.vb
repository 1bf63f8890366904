' Loads the term report card form's saved options into its controls, and prepares the
' co-scholastic term list and the graph table. getFormValues reads each option through
' getFormSettings, keyed by the form's name, and fills in fixed defaults wherever a text setting
' comes back blank. It calls getGraphSavedData only after chkShowTools is settled, because that
' method picks its setting keys from that checkbox. fillco_Scholastic_Term fills
' cbocoScholasticTerm for the selected course. getCo_Scholastic_TermId later turns the combo's
' selection into a term id string kept in its Tag.
Imports JalviRia
Imports Microsoft.Reporting.WinForms
Imports Newtonsoft.Json

Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the co-scholastic term choices for the course now selected in cboCourse.
    ''' </summary>
    Private Sub fillco_Scholastic_Term()
        ' The DataSource is released first because WinForms does not allow Items to be changed
        ' while the combo is data-bound.
        cbocoScholasticTerm.DataSource = Nothing
        cbocoScholasticTerm.Items.Clear()

        If cboCourse.SelectedValue <> -99999 Then
            ' Lists each distinct term that has a trial for any subject of the selected course.
            ' The course id goes through CLng before it is joined into the SQL text.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & CLng(cboCourse.SelectedValue), cbocoScholasticTerm, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        Else
            ' WHERE 1=2 never matches, so the combo is set up from USATermMaster with no rows.
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cbocoScholasticTerm, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Gives dtGraph a new, empty table with four untyped columns, which default to String. Any
    ''' earlier table and its rows are dropped.
    ''' </summary>
    Private Sub getDtGraph()
        dtGraph = New DataTable
        dtGraph.Columns.Add("SubjectName")
        dtGraph.Columns.Add("MarkInPer")
        dtGraph.Columns.Add("MaxPer")
        dtGraph.Columns.Add("AvgPer")
    End Sub
    ''' <summary>
    ''' Loads the graph's position and size boxes from one of two setting groups. CASE1 keys and
    ''' defaults are used while chkShowTools is checked, and CASE2 otherwise. A blank stored value
    ''' falls back to that group's fixed default.
    ''' </summary>
    Private Sub getGraphSavedData()
        If chkShowTools.Checked = True Then
            txtGraphLeft.Text = getFormSettings(Me.Name, "CASE1_GRAPH_LEFT", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Me.Name, "CASE1_GRAPH_HEIGHT", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Me.Name, "CASE1_GRAPH_WIDTH", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Me.Name, "CASE1_GRAPH_PLACEHOLDER_HEIGHT", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 8.4
            End If
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 6.8
            End If
            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 10.2
            End If
            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If
        Else
            ' Without the tools option, the default graph is wider and further left: left 0.49 and
            ' width 18.1, against 8.4 and 10.2 in the tools case.
            txtGraphLeft.Text = getFormSettings(Me.Name, "CASE2_GRAPH_LEFT", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Me.Name, "CASE2_GRAPH_HEIGHT", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Me.Name, "CASE2_GRAPH_WIDTH", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Me.Name, "CASE2_GRAPH_PLACEHOLDER_HEIGHT", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 0.49
            End If
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 5
            End If
            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 18.1
            End If
            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores in cbocoScholasticTerm.Tag the term id text that matches the current selection. Tag
    ''' is reset to an empty string first, so a list too short for the loop below leaves it empty.
    ''' </summary>
    Private Sub getCo_Scholastic_TermId()
        cbocoScholasticTerm.Tag = ""
        Dim rowView, rowView2 As DataRowView
        ' For -9999, the Id of every item from index 2 on is joined with commas. Items at 0 and 1
        ' are skipped. For example, Ids 5, 7 and 9 at indexes 2 to 4 give "5,7,9".
        If cbocoScholasticTerm.SelectedValue = -9999 Then
            For counter As Int32 = 2 To cbocoScholasticTerm.Items.Count - 1
                If counter = 2 Then
                    rowView = cbocoScholasticTerm.Items(counter)
                    cbocoScholasticTerm.Tag = rowView("Id").ToString
                Else
                    rowView2 = cbocoScholasticTerm.Items(counter)
                    cbocoScholasticTerm.Tag += "," & rowView2("Id").ToString
                End If
            Next
        ElseIf cbocoScholasticTerm.SelectedValue = -9998 Then
            ' For -9998 the Tag takes customCourseId instead of a combo value.
            cbocoScholasticTerm.Tag = customCourseId
        Else
            cbocoScholasticTerm.Tag = cbocoScholasticTerm.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Copies every stored report option into the form's controls. Enabled states follow their
    ''' checkboxes, and a blank text value gets a fixed default.
    ''' </summary>
    Private Sub getFormValues()
        chkSchoolName.Checked = getFormSettings(Me.Name, "SCHOOL_NAME", conReg, Nothing)
        chkRemarks.Checked = getFormSettings(Me.Name, "REMARKS", conReg, Nothing)
        chkAddress.Checked = getFormSettings(Me.Name, "SHOW_ADDRESS", conReg, Nothing)
        chkPromotionalRemarks.Checked = getFormSettings(Me.Name, "PRO_REMARKS", conReg, Nothing)
        chkPrinciSignature.Checked = getFormSettings(Me.Name, "PRINCIPAL_SIGN", conReg, Nothing)
        chkClassTeacherSignature.Checked = getFormSettings(Me.Name, "CLASS_TEACHER_SIGN", conReg, Nothing)
        chkShowOnlyGrade.Checked = getFormSettings(Me.Name, "SHOW_ONLY_GRADE", conReg, Nothing)
        chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", conReg, Nothing)
        ' A missing (Nothing) or True setting checks the box, so fill colour, border and mark-only
        ' all default to on.
        If getFormSettings(Me.Name, "SHOW_FILL_COLOR", conReg, Nothing) = Nothing Or getFormSettings(Me.Name, "SHOW_FILL_COLOR", conReg, Nothing) = True Then
            chkShowFillColor.Checked = True
        Else
            chkShowFillColor.Checked = False
        End If
        If getFormSettings(Me.Name, "SHOW_BORDER", conReg, Nothing) = Nothing Or getFormSettings(Me.Name, "SHOW_BORDER", conReg, Nothing) = True Then
            chkShowBorder.Checked = True
        Else
            chkShowBorder.Checked = False
        End If
        If getFormSettings(Me.Name, "SHOW_MARK_ONLY", conReg, Nothing) = Nothing Or getFormSettings(Me.Name, "SHOW_MARK_ONLY", conReg, Nothing) = True Then
            chkShowMarkOnly.Checked = True
        Else
            chkShowMarkOnly.Checked = False
        End If
        chkShowGrandTotal.Checked = getFormSettings(Me.Name, "SHOW_GRANDTOTAL", conReg, Nothing)
        chkShowCo_Scholastic_Subjects.Checked = getFormSettings(Me.Name, "SHOW_CO_SCHOLASTIC", conReg, Nothing)
        ' Co-scholastic subjects gate both the term combo and the tools option. When they are off,
        ' chkShowTools is forced unchecked, and getGraphSavedData then uses the CASE2 keys.
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            cbocoScholasticTerm.Enabled = True
            chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", conReg, Nothing)
            chkShowTools.Enabled = True
        Else
            cbocoScholasticTerm.Enabled = False
            chkShowTools.Checked = False
            chkShowTools.Enabled = False
        End If

        ' A blank logo placeholder height becomes 2.
        txtLogoPlaceHolder.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", conReg, Nothing)
        If String.IsNullOrWhiteSpace(txtLogoPlaceHolder.Text) Then
            txtLogoPlaceHolder.Text = 2
        End If

        chkGraph.Checked = getFormSettings(Me.Name, "GRPAH", conReg, Nothing)
        ' The graph boxes are only enabled or disabled here. Their text is loaded later by
        ' getGraphSavedData.
        If chkGraph.Checked = True Then
            txtGraphLeft.Enabled = True
            txtGraphHeight.Enabled = True
            txtGraphWidth.Enabled = True
            txtGraphHeightPholder.Enabled = True
        Else
            txtGraphLeft.Enabled = False
            txtGraphHeight.Enabled = False
            txtGraphWidth.Enabled = False
            txtGraphHeightPholder.Enabled = False
        End If
        ' Only a True GRAPH_PATTERN selects the pattern style. Any other value, including a
        ' missing one, selects colour.
        If getFormSettings(Me.Name, "GRAPH_PATTERN", conReg, Nothing) = True Then
            rdbPattern.Checked = True
        Else
            rdbColor.Checked = True
        End If


        chkStudentPhoto.Checked = getFormSettings(Me.Name, "STUDENT_PHOTO", conReg, Nothing)

        ' Manual height/width mode is always selected on load. The photo boxes are not read from
        ' settings here, so the defaults below apply only while a box is still empty.
        rdbManualHW.Checked = True
        If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
            txtPhotoTop.Text = 0.6
        End If
        If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
            txtPhotoLeft.Text = 15.3
        End If
        If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
            txtPhotoHeight.Text = 3.5
        End If
        If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
            txtPhotoWidth.Text = 2.5
        End If
        If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
            txtPhotoHeightWidth.Text = 3.5
        End If


        chkCBSELogo.Checked = getFormSettings(Me.Name, "CBSE_LOGO", conReg, Nothing)
        ' The CBSE logo boxes are enabled to match the checkbox, but their values are still loaded
        ' whether or not it is checked.
        If chkCBSELogo.Checked = True Then
            txtCbseLogoHeight.Enabled = True
            txtCbseLogoLeft.Enabled = True
            txtCbseLogoTop.Enabled = True
            txtCbseLogoWidth.Enabled = True
        Else
            txtCbseLogoHeight.Enabled = False
            txtCbseLogoLeft.Enabled = False
            txtCbseLogoTop.Enabled = False
            txtCbseLogoWidth.Enabled = False
        End If
        txtCbseLogoTop.Text = getFormSettings(Me.Name, "CBSE_LOGO_TOP", conReg, Nothing)
        txtCbseLogoLeft.Text = getFormSettings(Me.Name, "CBSE_LOGO_LEFT", conReg, Nothing)
        txtCbseLogoHeight.Text = getFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", conReg, Nothing)
        txtCbseLogoWidth.Text = getFormSettings(Me.Name, "CBSE_LOGO_WIDTH", conReg, Nothing)
        If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then
            txtCbseLogoTop.Text = 0
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then
            txtCbseLogoLeft.Text = 0
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then
            txtCbseLogoHeight.Text = 2
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then
            txtCbseLogoWidth.Text = 2.2
        End If


        chkLogo.Checked = getFormSettings(Me.Name, "SCHOOL_LOGO", conReg, Nothing)
        If chkLogo.Checked = True Then
            txtLogoHeight.Enabled = True
            txtLogoWidth.Enabled = True
            txtLogoLeft.Enabled = True
            txtLogoTop.Enabled = True
        Else
            txtLogoHeight.Enabled = False
            txtLogoWidth.Enabled = False
            txtLogoLeft.Enabled = False
            txtLogoTop.Enabled = False
        End If
        txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT", conReg, Nothing)
        txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH", conReg, Nothing)
        txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_TOP", conReg, Nothing)
        txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_LEFT", conReg, Nothing)

        ' With the CBSE logo shown, the school logo defaults to left 2.1 and width 14.1 instead of
        ' 0 and 16.2. Both end at 16.2, so the right edge stays put.
        If chkCBSELogo.Checked = True Then
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2.1
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 14.1
            End If
        Else
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 16.2
            End If
        End If
        chkShowRank.Checked = getFormSettings(Me.Name, "SHOW_RANK", conReg, Nothing)
        chkShowPercentileRank.Checked = getFormSettings(Me.Name, "SHOW_PERCENTILE_RANK", conReg, Nothing)
        ' The rank type is restored only while course or percentile rank is shown. "C" picks
        ' course-wise and any other value picks division-wise. Otherwise both radio buttons are
        ' disabled and keep their current state.
        If chkShowRank.Checked Or chkShowPercentileRank.Checked Then
            If getFormSettings(Me.Name, "RANK_TYPE", conReg, Nothing) = "C" Then
                rdbCourseWiseRank.Checked = True
            Else
                rdbDivisionwiseRank.Checked = True
            End If
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
        Else
            rdbCourseWiseRank.Enabled = False
            rdbDivisionwiseRank.Enabled = False
        End If

        txtReportName.Text = getFormSettings(Me.Name, "REPORT_NAME", conReg, Nothing)
        ' Only an exactly empty name is replaced by the default, which includes the academic
        ' session text.
        If txtReportName.Text = "" Then
            txtReportName.Text = "Term Report Card - Session " & gAcademicYearDesc
        End If
        Dim vtrackBarVal As Integer = getFormSettings(Me.Name, "TRACKBAR_VAL", conReg, Nothing)
        ' A stored value that converts to 0 resets the track bar to 100.
        If vtrackBarVal = 0 Then
            trackBar.Value = 100
        Else
            trackBar.Value = vtrackBarVal
        End If
        ' This must run after chkShowTools is final (set at 90 and possibly cleared at 114), since
        ' that checkbox chooses the graph setting keys.
        getGraphSavedData()
        ' Grade-only is decided again here, overriding the earlier assignment. It is on when the
        ' setting is missing or True, but it is cleared whenever mark-only is checked, so
        ' mark-only wins.
        If getFormSettings(Me.Name, "SHOW_ONLY_GRADE", conReg, Nothing) = Nothing Or getFormSettings(Me.Name, "SHOW_ONLY_GRADE", conReg, Nothing) = True Then
            chkShowOnlyGrade.Checked = True
            If chkShowMarkOnly.Checked Then
                chkShowOnlyGrade.Checked = False
            End If
        Else
            chkShowOnlyGrade.Checked = False
        End If
        ' The remarks height gets no default and stays blank when nothing is stored.
        txtRemarksHeight.Text = getFormSettings(Me.Name, "REMARKS_HEIGHT", conReg, Nothing)
    End Sub

End Class
