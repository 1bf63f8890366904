' Prepares and resets the co-scholastic report card form. init runs initForm once, which calls
' mdlForm.showTitleIcon, customok and listLoad and then refreshForm. refreshForm rebuilds the
' course, division and term combos in that order, because the division and term queries read the
' course combo's selected value. It then reads display parameters, clears the chosen students,
' sets control ranges, loads saved layout settings through getFormValues and re-enables the main
' controls. getCo_Scholastic_TermId turns the term selection into an Id list kept in the combo's
' Tag, and form fields such as showDate, showRemarks, abValue and strSelCont carry state to the
' rest of the class.
Imports System.ComponentModel
Imports Microsoft.Reporting.WinForms

Partial Public Class frmCoScholasticReportCard
    Inherits System.Windows.Forms.Form

    Private Sub init()
        initForm()
    End Sub

    Private Sub initForm()
        mdlForm.showTitleIcon(Me)
        customok()
        listLoad()
        refreshForm()
    End Sub

    ''' <summary>
    ''' Can be called again to reset the form. The trackbar range has to be set before getFormValues
    ''' assigns trackBar.Value, because a WinForms TrackBar throws ArgumentOutOfRangeException for a
    ''' value outside Minimum..Maximum.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        showDate = mdlDatabase.getParams("SHOW_DATE_REPORTCARD", mdlConnection.conReg, Nothing)
        showRemarks = mdlDatabase.getParams("SHOW_REMARKS", mdlConnection.conReg, Nothing)
        clearStdents()
        pgbTermRC.Minimum = 0
        pgbTermRC.Maximum = 100
        ' A saved TRACKBAR_VAL must fall within 10 to 100; getFormValues turns a missing value of
        ' 0 into 100.
        trackBar.Minimum = 10
        trackBar.Maximum = 100
        getFormValues()
        abValue = mdlDatabase.getParams("USA_ABSENT_CHARACTER", mdlConnection.conReg, Nothing)
        cboCourse.Select()
        ' Runs after getFormValues, so the label shows the loaded value, for example "Reduced to
        ' 75% of normal size".
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
        pnlCustom.Visible = False
        contentDelete(clscustomarray.Term)
        chkCustomSelectAll.Checked = False
        uEnableControls(True, cboCourse, cboDivision, btnSelStudents, cbocoScholasticTerm, btnPrint, btnExport, chkShowTools)
    End Sub

    ''' <summary>
    ''' Empties both the visible student box and strSelCont, which holds the student selection built
    ''' elsewhere in the class.
    ''' </summary>
    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelCont = ""
    End Sub

    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillco_Scholastic_Term()
    End Sub

    Private Sub fillCourse()
        ' Clearing DataSource first drops the old binding before ucboFillBySort binds the new
        ' list.
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, mdlConnection.conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' When the course combo's value is -99999, the "where 1=2" filter matches no rows, so the
        ' division list gets no real divisions.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, mdlConnection.conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' The filter is built by appending the selected course value to the SQL text, and rows
            ' are sorted by SlOrder.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, mdlConnection.conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        End If

    End Sub

    Private Sub fillco_Scholastic_Term()
        cbocoScholasticTerm.DataSource = Nothing
        ' Items.Clear is only allowed once DataSource is Nothing; a bound ComboBox throws
        ' ArgumentException on Items.Clear, so this order matters.
        cbocoScholasticTerm.Items.Clear()
        If cboCourse.SelectedValue <> -99999 Then
            ' DISTINCT gives one row per term that has a subject trial under any course part of
            ' the selected course, labelled with TermName from USATermMaster.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cbocoScholasticTerm, mdlConnection.conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cbocoScholasticTerm, mdlConnection.conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen term Id or Ids in cbocoScholasticTerm.Tag as text for later use by the
    ''' class.
    ''' </summary>
    Private Sub getCo_Scholastic_TermId()
        cbocoScholasticTerm.Tag = ""
        ' For -9999, the Id column of every item from index 2 on is joined with commas. For
        ' example, items 2, 3 and 4 with Ids 5, 7 and 9 give "5,7,9". With two or fewer items the
        ' loop does not run, and Tag stays "".
        If cbocoScholasticTerm.SelectedValue = -9999 Then
            For i As Integer = 2 To cbocoScholasticTerm.Items.Count - 1
                If i = 2 Then
                    Dim DRV As DataRowView = cbocoScholasticTerm.Items.Item(i)
                    cbocoScholasticTerm.Tag = DRV("Id").ToString
                Else
                    Dim DRV As DataRowView = cbocoScholasticTerm.Items.Item(i)
                    cbocoScholasticTerm.Tag += "," & DRV("Id").ToString
                End If
            Next
        ElseIf cbocoScholasticTerm.SelectedValue = -9998 Then
            ' For -9998, the Tag takes customCourseId instead of a value from the list.
            cbocoScholasticTerm.Tag = customCourseId
        Else
            cbocoScholasticTerm.Tag = cbocoScholasticTerm.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Every setting is read by form name and key from conReg, and empty results fall back to fixed
    ''' defaults.
    ''' </summary>
    Private Sub getFormValues()
        chkSchoolName.Checked = getFormSettings(Me.Name, "SCHOOL_NAME", mdlConnection.conReg, Nothing)
        chkAddress.Checked = getFormSettings(Me.Name, "SHOW_ADDRESS", mdlConnection.conReg, Nothing)
        chkPrinciSignature.Checked = getFormSettings(Me.Name, "PRINCIPAL_SIGN", mdlConnection.conReg, Nothing)
        chkClassTeacherSignature.Checked = getFormSettings(Me.Name, "CLASS_TEACHER_SIGN", mdlConnection.conReg, Nothing)
        chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", mdlConnection.conReg, Nothing)

        ' A missing setting (Nothing) counts as checked, so only a stored False leaves fill colour
        ' off. SHOW_BORDER and PAPERSIZE_A4 below follow the same rule.
        If getFormSettings(Me.Name, "SHOW_FILL_COLOR", mdlConnection.conReg, Nothing) = Nothing Or getFormSettings(Me.Name, "SHOW_FILL_COLOR", mdlConnection.conReg, Nothing) = True Then
            chkShowFillColor.Checked = True
        Else
            chkShowFillColor.Checked = False
        End If

        If getFormSettings(Me.Name, "SHOW_BORDER", mdlConnection.conReg, Nothing) = Nothing Or getFormSettings(Me.Name, "SHOW_BORDER", mdlConnection.conReg, Nothing) = True Then
            chkShowBorder.Checked = True
        Else
            chkShowBorder.Checked = False
        End If
        cbocoScholasticTerm.Enabled = True
        chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", mdlConnection.conReg, Nothing)
        chkShowTools.Enabled = True

        ' Only one of the two paper boxes is set here, and the other box is not cleared by this
        ' code.
        If getFormSettings(Me.Name, "PAPERSIZE_A4", mdlConnection.conReg, Nothing) = Nothing Or getFormSettings(Me.Name, "PAPERSIZE_A4", mdlConnection.conReg, Nothing) = True Then
            chkA4.Checked = True
        Else
            chkA5.Checked = True
        End If

        txtLogoPlaceHolder.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", mdlConnection.conReg, Nothing)
        If String.IsNullOrWhiteSpace(txtLogoPlaceHolder.Text) Then txtLogoPlaceHolder.Text = 2

        chkStudentPhoto.Checked = getFormSettings(Me.Name, "STUDENT_PHOTO", mdlConnection.conReg, Nothing)
        rdbManualHW.Checked = True
        ' Photo position and size are not read from settings. Only empty boxes get defaults, so
        ' values already typed survive a refresh.
        If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then txtPhotoTop.Text = 0.6
        If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then txtPhotoLeft.Text = 13.4
        If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then txtPhotoHeight.Text = 2.1
        If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then txtPhotoWidth.Text = 1.58
        If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then txtPhotoHeightWidth.Text = 3.5

        chkCBSELogo.Checked = getFormSettings(Me.Name, "CBSE_LOGO", mdlConnection.conReg, Nothing)
        ' The CBSE logo position boxes can be edited only while the CBSE logo is checked. Their
        ' stored values are still loaded either way.
        If chkCBSELogo.Checked Then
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
        ' Stored values are loaded first, and any blank box then gets a default in the lines
        ' after.
        txtCbseLogoTop.Text = getFormSettings(Me.Name, "CBSE_LOGO_TOP", mdlConnection.conReg, Nothing)
        txtCbseLogoLeft.Text = getFormSettings(Me.Name, "CBSE_LOGO_LEFT", mdlConnection.conReg, Nothing)
        txtCbseLogoHeight.Text = getFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", mdlConnection.conReg, Nothing)
        txtCbseLogoWidth.Text = getFormSettings(Me.Name, "CBSE_LOGO_WIDTH", mdlConnection.conReg, Nothing)

        If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then txtCbseLogoTop.Text = 0
        If String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then txtCbseLogoLeft.Text = 0
        If String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then txtCbseLogoHeight.Text = 2
        If String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then txtCbseLogoWidth.Text = 2.2

        chkLogo.Checked = getFormSettings(Me.Name, "SCHOOL_LOGO", mdlConnection.conReg, Nothing)

        If chkLogo.Checked Then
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

        txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT", mdlConnection.conReg, Nothing)
        txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH", mdlConnection.conReg, Nothing)
        txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_TOP", mdlConnection.conReg, Nothing)
        txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_LEFT", mdlConnection.conReg, Nothing)
        ' Default school logo placement depends on the CBSE logo. With it, left 2.1 plus width
        ' 14.1 ends at 16.2, the same right edge as left 0 plus width 16.2 without it.
        If chkCBSELogo.Checked Then
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then txtLogoTop.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then txtLogoLeft.Text = 2.1
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then txtLogoHeight.Text = 2
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 14.1
        Else
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then txtLogoTop.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then txtLogoLeft.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then txtLogoHeight.Text = 2
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 16.2
        End If

        txtReportName.Text = getFormSettings(Me.Name, "REPORT_NAME", mdlConnection.conReg, Nothing)
        ' An empty stored name falls back to a title that includes the current academic year from
        ' mdlStart.gAcademicYearDesc.
        If txtReportName.Text = "" Then
            txtReportName.Text = "Report Card for Co-Scholastic Areas (Academic Session : " & mdlStart.gAcademicYearDesc & ")"
        End If

        ' A missing setting converts to 0 in the Integer, so the trackbar then shows 100 percent.
        Dim TrackValue As Integer = getFormSettings(Me.Name, "TRACKBAR_VAL", mdlConnection.conReg, Nothing)
        If TrackValue = 0 Then
            trackBar.Value = 100
        Else
            trackBar.Value = TrackValue
        End If

    End Sub

End Class
