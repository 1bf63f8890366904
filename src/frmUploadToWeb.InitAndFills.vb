' Sets up the upload form: prepares the upload table, builds the student grid, fills cascading
' section, course, division, assessment and term combo boxes, and loads connection settings. init
' runs once and calls refreshForm, which can be called again to reset the form; refreshUpload
' refills only the upload-side combos. Each fill routine reads the SelectedValue of the combo
' filled before it, so the calls must run in the order initCombo and fillUploadCombo use. A
' SelectedValue of -99999 acts as a "nothing chosen" marker that switches a query to one whose 1=2
' condition matches no rows.
Partial Public Class frmUploadToWeb
    Inherits System.Windows.Forms.Form

#Region "Utility Functions"

    ''' <summary>
    ''' dtUploadColAdd is reached only from here, so the upload table's columns are added once per
    ''' form instance.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call customok()
        Call dtUploadColAdd()
        Call refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    Private Sub dtUploadColAdd()
        ' Clear drops rows but keeps columns; adding a column name that already exists throws, so
        ' a second call would fail.
        dtUpload.Clear()
        dtUpload.Columns.Add("AdmissionNoActual")
        dtUpload.Columns.Add("AdmissionNo")
        dtUpload.Columns.Add("ClNo")
        dtUpload.Columns.Add("Name")
        dtUpload.Columns.Add("Division")
    End Sub

    Private Sub refreshForm()
        Call initCombo()
        Call initGrid()
        Call refreshGrid()

        Call cboSection.Select()
        chkSelectAll.Checked = False
        tbpUpload.Visible = False

        pnlCustom.Visible = False

        ' Both lists are emptied again in refreshUpload, so a reset and an upload-combo refill
        ' start from the same empty state.
        contentDelete(clscustomarray.Trial)
        contentDelete(clscustomarray.Assessment)

        ' The four online settings are reread from conReg on every refresh rather than cached once
        ' at load.
        installationId = getParams("INSTALLATION-ID", conReg)
        strSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg)
        strBaseAddress = getParams("ESS_ONLINE_BASEADDRESS", conReg)
        strBucketName = getParams("ESS_ONLINE_S3PATH", conReg)

        ' A refresh resets this flag to 0.
        IsjsonGenerated = 0
    End Sub

    Private Sub refreshUpload()

        Call fillUploadCombo()

        contentDelete(clscustomarray.Trial)
        contentDelete(clscustomarray.Assessment)
    End Sub

    Private Sub refreshGrid()
        dgvUploadToWeb.Rows.Clear()
        ' Starts the grid with 26 blank rows so it shows a full sheet before any students are
        ' loaded.
        dgvUploadToWeb.Rows.Add(26)
        dgvUploadToWeb.CurrentCell.Selected = False

        ' The checkbox column is hidden and the identifying columns are locked, so the user cannot
        ' edit admission number, class number, name or division here.
        dgvUploadToWeb.Columns(cxCheckBox).Visible = False
        dgvUploadToWeb.Columns(cxSlNo).ReadOnly = True
        dgvUploadToWeb.Columns(cxAdmissionNo).ReadOnly = True
        dgvUploadToWeb.Columns(cxClassNo).ReadOnly = True
        dgvUploadToWeb.Columns(cxName).ReadOnly = True
        dgvUploadToWeb.Columns(cxDivision).ReadOnly = True
    End Sub

    Private Sub initGrid()
        chkSelectAll.Checked = False
        dtStud.Clear()

        With dgvUploadToWeb
            .Columns.Clear()

            'add a checkbox column
            Dim chk As New DataGridViewCheckBoxColumn
            ' The checkbox column takes index 0, so the headers filled next begin at column 1.
            .Columns.Insert(0, chk)
            chk.HeaderText = ""
            udgdColumnAlign(dgvUploadToWeb, DataGridViewContentAlignment.MiddleCenter, 0)
            .Columns(cxCheckBox).Visible = False

            uDgdfillHeader(dgvUploadToWeb, {"Sl No.", "Admn No.", "Cl No.", "Name", "Division", "AdmnNoOri"})
            ' Seven widths: one for the checkbox column plus one for each of the six headers.
            uDgdSetColumnWidthAuto(dgvUploadToWeb, {0.5, 0.5, 1, 1, 3, 1, 0})
            udgdColumnAlign(dgvUploadToWeb, DataGridViewContentAlignment.MiddleLeft, 4)
            udgdColumnAlign(dgvUploadToWeb, DataGridViewContentAlignment.MiddleCenter, 3, 2, 1)

            ' Indexes 1 to 5 cover the visible data columns, so those columns keep their row order
            ' when a header is clicked.
            udgdColumnNotSortable(dgvUploadToWeb, 3, 2, 4, 1, 5)

            .ColumnHeadersDefaultCellStyle.Font = New Font(DefaultFont, FontStyle.Bold)
            .ColumnHeadersHeight = 25
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        initGridColor()
    End Sub

    Private Sub initGridColor()
        With dgvUploadToWeb
            .Rows.Add(25)
            For intRow = 0 To .Rows.Count - 1
                ' Even rows are white and odd rows tinted, e.g. row 0 white, row 1 RGB(234, 239,
                ' 238), row 2 white.
                If intRow Mod 2 = 0 Then
                    .Rows(intRow).DefaultCellStyle.BackColor = Color.White
                Else
                    .Rows(intRow).DefaultCellStyle.BackColor = Color.FromArgb(234, 239, 238)
                End If
            Next
            ' Leaves no highlighted cell after the blank rows are added.
            .ClearSelection()
            .CurrentCell = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Order matters: fillCourse reads the section, fillDivision reads the course, and
    ''' fillAssessment reads the course.
    ''' </summary>
    Private Sub initCombo()
        Call fillSection()
        Call fillCourse()
        Call fillDivision()
        Call fillAssessment()

    End Sub

    Private Sub fillUploadCombo()
        Call fillAssessment()
        Call fillTerm()
        Call fillTrial()

        Call listLoad()
    End Sub

    Private Sub fillSection()
        cboSection.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, , , True, , , "2", "Asc", "SlOrder")
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ' With no section chosen, the 1=2 condition returns no courses, so the course combo stays
        ' empty of real rows.
        If cboSection.SelectedValue = -99999L Then
            ucboFillBySort("CourseID", "Description", "Courses where 1=2 ", cboCourse, conSchool, , , True, , , "2", "Asc", "CourseOrder")
        Else
            ucboFillBySort("Courses.CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, , , True, , , "2", "Asc", "CourseOrder")
        End If
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, , , True, , , "2", "Asc", "")
        Else
            ' This branch orders divisions by SlOrder, while the no-course branch above passes an
            ' empty sort column.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, True, , , , , "2", "Asc", "SlOrder")
        End If
    End Sub

    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ' Lists each assessment once, using only those marked ConsiderPromotion='Y' for the chosen
        ' course in part gcnstPart1Id, sorted by AssessmentOrder.
        ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACourseSubjectAssessment.ConsiderPromotion='Y' And USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id, cboAssessment, conSchool, , , True, , , "2", "Asc", "AssessmentOrder")
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' getAssementId runs before the branches below, one of which reads cboAssessment.Tag.
        Call getAssementId()
        If cboAssessment.SelectedValue = -99999L Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, , , True, , , "2", "Asc", "USATermMaster.TermOrder")

        ElseIf cboAssessment.SelectedValue = -9998L Or cboAssessment.SelectedValue = -9999L Then
            ' For the -9998 and -9999 choices, the terms come from all assessment ids in
            ' cboAssessment.Tag, which sits inside IN (...) as a comma-separated list.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId in (" & cboAssessment.Tag & " ) and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, , , True, , , "2", "Asc", "USATermMaster.TermOrder")
        Else
            ' For one real assessment, only the terms of its trials in the chosen course are
            ' listed, once each, sorted by TermOrder.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue & "  and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, , , True, , , "2", "Asc", "USATermMaster.TermOrder")
        End If
    End Sub

#End Region

End Class
