' Fills the cascading filter combos of the grade-wise student count report form and resets the
' form to its starting state. init runs initForm and then refreshForm, which reloads every combo
' through initCombo, clears the report table DtRpt and restores the default radio-button and
' grade-number settings. initCombo fills sections first and then the dependent lists in a fixed
' order, because each fill method builds its SQL filter from the SelectedValue of combos filled
' before it. The values -99999 and -9999 and an empty selection each pick a different filter
' branch, and a 1=2 condition fills a combo with no data rows. FillOptionCombo loads either
' assessment trials or periodic assessment groups, depending on which radio button is checked.
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb
''' <summary>
''' Report : Grade wise student count.
''' </summary>
Partial Public Class FrmGradeCountRpt
    Inherits System.Windows.Forms.Form

#Region "General - Start"

#Region "declaration"
#End Region
    ''' <summary>
    ''' Entry point for setting up the form: the title and icon are applied once, then all lists and
    ''' controls are brought to their default state.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call refreshForm()
    End Sub

    Private Sub initForm()
        Call showTitleIcon(Me)

    End Sub

    ''' <summary>
    ''' Puts the whole form back to its defaults; it can run again after setup because every combo
    ''' is emptied before it is refilled.
    ''' </summary>
    Private Sub refreshForm()
        ' The combos are refilled before the report table is cleared and the defaults below are
        ' applied.
        Call initCombo() 'Initialise Combo
        'Clear datatable
        DtRpt.Clear()

        ' Both assessment-type options are re-enabled before rbnAssess is checked, so the default
        ' choice is always selectable.
        rbnAssess.Enabled = True
        rbnPeriAssess.Enabled = True

        rbnAssess.Checked = True
        rbnStudent.Checked = True
        rbnCourse.Checked = True
        rbnAll.Checked = True
        rbnEqual.Checked = True
        ' The viewer stays hidden until the form shows it again.
        rvGradeCountRpt.Visible = False 'Make ReportViewer invisible 

        ' The grade-number input, its operator button and its panel are reset together: the text
        ' is emptied, the button goes back to "=" and the panel is hidden.
        txtGradeNo.Text = ""
        BtnGradeno.Text = "="
        pnlgradeno.Visible = False

        ChkPromotionBased.Enabled = True

        ' In both helper calls the flag comes first and is followed by the controls it applies to.
        uEnableControls(True, rbnCourse, rbnDivision, rbnStudent)
        uVisibleControls(False, BtnGradeno, pnlgradeno, txtGradeNo)
    End Sub

    ''' <summary>
    ''' The order of the calls below matters: course reads the section, division, part and term read
    ''' the course, subject reads the course and part, students read the division, and the option
    ''' combo reads term, course, subject and part.
    ''' </summary>
    Private Sub initCombo(Optional wMsg As String = "")
        cboSection.DataSource = Nothing
        cboSection.Items.Clear()
        'fill section
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        fillCourse()
        fillDivision()
        fillPart()
        fillTerm()
        fillSubject()
        FillGrade()
        fillStudents()
        FillOptionCombo()

    End Sub
    ''' <summary>
    ''' Fills courses for the chosen section. The filter is only narrowed by section when LoadFlag
    ''' is False and the section value is neither -99999 nor empty; otherwise the 1=2 condition
    ''' leaves the list with no rows.
    ''' </summary>
    Private Sub fillCourse()
        Dim wStr As String = "1=1"
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        If LoadFlag = False Then
            If cboSection.SelectedValue <> -99999 And cboSection.SelectedValue <> Nothing Then
                ' For example, section 3 gives "Courses Where 1=1 And SectionID=3", sorted by
                ' CourseOrder.
                wStr = wStr & " And SectionID=" & cboSection.SelectedValue
                ucboFillBySort("CourseID", "Description", "Courses Where " & wStr, _
                                  cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
            Else
                ucboFillBySort("CourseID", "Description", "Courses Where 1=2", _
                                 cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
            End If
        Else
            ucboFillBySort("CourseID", "Description", "Courses Where 1=2", _
                                cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Chooses the division filter from the course selection. An empty value or -99999 yields no
    ''' rows with the blank flag set; -9999 lists every division of the selected section, ordered by
    ''' course; any other course lists its own divisions, ordered by SlOrder.
    ''' </summary>
    Private Sub fillDivision()
        Dim wStr As String = "1=1"
        Dim wOrd As String = "1"
        Dim wAll As Boolean
        Dim wBlank As Boolean
        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()
        If cboCourse.SelectedValue = Nothing Then
            wStr = " 1 = 2 "
            wBlank = True
        ElseIf cboCourse.SelectedValue = -99999 Then
            wStr = " 1 = 2 "
            wBlank = True
        ElseIf cboCourse.SelectedValue = -9999 Then
            ' With course -9999 the filter moves to the section: section 3 gives "1=1 And
            ' B.SectionId=3".
            wStr = wStr & " And B.SectionId=" & cboSection.SelectedValue
            wOrd = " A.CourseId"
            wAll = True
        Else
            wStr = wStr & " And B.CourseID=" & cboCourse.SelectedValue
            wOrd = " A.SlOrder"
            wAll = True
        End If

        ucboFillBySort("A.DivisionID", "A.Description", "divisions A inner Join courses B on A.Courseid = B.CourseId where " & wStr, _
                       CboDivison, conSchool, wAll, False, wBlank, False, False, "2", "Asc", wOrd, Nothing)
        ' rbnDivision is only switched on here, for the branches that set wAll; the other branches
        ' leave its enabled state unchanged.
        If wAll = True Then
            rbnDivision.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Lists the terms that have trials defined. An empty course or -99999 gives 1=2, -9999 keeps
    ''' the condition 1=1 so every course's terms are included, and any other course limits the list
    ''' to that course's parts.
    ''' </summary>
    Private Sub fillTerm()

        Dim wStr As String = "1=1"
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue = Nothing Then
            wStr = " 1 = 2 "
        ElseIf cboCourse.SelectedValue = -99999 Then
            wStr = " 1 = 2 "
        ElseIf cboCourse.SelectedValue = -9999 Then
            wStr = " 1 = 1 "
        Else
            wStr = wStr & " And USACoursePart.CourseId=" & cboCourse.SelectedValue
        End If
        ' Only the -99999 case skips the long join through course parts and subjects; the shorter
        ' join below is still filtered to no rows.
        If cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
                Where " & wStr, _
                cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            If cboCourse.SelectedValue = -99999 Then
                wStr = " 1 = 2 "
            End If
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId 
                Where " & wStr, _
              cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Fills the part combo. With no usable course, it gets an empty list and stays enabled.
    ''' </summary>
    Private Sub fillPart()
        CboPart.DataSource = Nothing
        CboPart.Items.Clear()
        Dim selQry As String = String.Empty
        Dim selCmd As New OleDbCommand
        If cboCourse.SelectedValue = Nothing Then
            ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", _
                                CboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            CboPart.Enabled = True
        ElseIf cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", _
                                CboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            CboPart.Enabled = True
        Else
            ' The key stored here is CoursePartId, not PartId, so later filters compare against
            ' USACoursePart.CoursePartId.
            ucboFillBySort("CoursePartId", "PartName", " USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE CourseID=" & cboCourse.SelectedValue, _
              CboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)

            ' When the filled list holds exactly two items, the part id is read again with a
            ' parameterised query. ExecuteScalar returns the first column of the first row, that
            ' value is selected, and the combo is locked so it cannot be changed.
            If CboPart.Items.Count = 2 Then
                selQry = "SELECT CoursePartId FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE CourseID=?"
                selCmd = New OleDbCommand(selQry, conSchool)
                selCmd.Parameters.AddWithValue("@CourseID", cboCourse.SelectedValue)
                CboPart.SelectedValue = selCmd.ExecuteScalar
                CboPart.Enabled = False
            Else
                CboPart.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills subjects for the selected course and part, and resets MainPartId to 0 unless a
    ''' specific part is chosen.
    ''' </summary>
    Private Sub fillSubject()
        Dim wStr As String = "1=1"
        Dim wOrd As String = "1"
        Dim wAll As Boolean
        Dim wBlank As Boolean
        MainPartId = 0
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        If cboCourse.SelectedValue = Nothing Then
            wStr = " 1 = 2 "
            wBlank = True
        ElseIf cboCourse.SelectedValue = -99999 Then
            wStr = " 1 = 2 "
            wBlank = True
        ElseIf CboPart.SelectedValue = Nothing Then
            wStr = " 1 = 2 "
            wBlank = True
        ElseIf CboPart.SelectedValue = -99999 Then
            wStr = " 1 = 2 "
            wBlank = True
        ElseIf CboPart.SelectedValue = -9999 Then
            wStr = " 1 = 2 "
            wAll = True
        Else
            ' For example, part 34 in course 12 gives "1=1 And USACourseSubject.CoursePartId = 34
            ' And USACoursePart.CourseId=12", ordered by subject SlOrder.
            wStr = wStr & " And USACourseSubject.CoursePartId = " & CboPart.SelectedValue & " And USACoursePart.CourseId=" & cboCourse.SelectedValue
            wOrd = " USACourseSubject.SlOrder"
            wAll = True
            ' MainPartId takes the master PartId behind the chosen CoursePartId.
            MainPartId = getValue("USACoursePart", "USACoursePart.PartId", "USACoursePart.CoursePartId =" & CboPart.SelectedValue, Nothing, Nothing)

        End If


        ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN ((((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
            WHERE " & wStr, _
                       cboSubject, conSchool, wAll, False, wBlank, False, False, "2", "Asc", wOrd, Nothing)
        ' The check box is enabled and ticked only when wAll is set; in the other branches it
        ' keeps its earlier state.
        If wAll = True Then
            ChkPromotionBased.Enabled = True
            ChkPromotionBased.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Lists students for the chosen division, or for the whole course when the division is -9999,
    ''' and further limited by gender when a gender option is checked.
    ''' </summary>
    Private Sub fillStudents()
        ' The group is enabled first, so within this method the gender tests below depend only on
        ' which radio button is checked.
        GrpGender.Enabled = True
        Dim wStr As String = "1=1"
        CboStudent.DataSource = Nothing
        CboStudent.Items.Clear()
        Dim wAll As Boolean
        Dim wBlank As Boolean
        If CboDivison.SelectedValue = Nothing Then
            wStr = " 1 = 2 "
            wBlank = True
        ElseIf CboDivison.SelectedValue = -99999 Then
            wStr = " 1 = 2 "
            wBlank = True
        ElseIf CboDivison.SelectedValue = -9999 Then
            wStr = wStr & " And CourseId=" & cboCourse.SelectedValue
            wAll = True
        Else
            wStr = wStr & " And DivisionId=" & CboDivison.SelectedValue
            wAll = True
        End If

        ' Male adds "And Gender ='M'" and female adds "And Gender ='F'"; with neither checked,
        ' both genders are listed.
        If GrpGender.Enabled = True And rbnMale.Checked = True Then
            wStr = wStr & " And Gender ='M'"
        ElseIf GrpGender.Enabled = True And rbnFemale.Checked = True Then
            wStr = wStr & " And Gender ='F'"
        End If

        ' Students without a division are always excluded, whatever the other filters are.
        ucboFillBySort("AdmissionNo", "Name", "Students where DivisionId Is not null AND " & wStr, _
                       CboStudent, conSchool, wAll, False, wBlank, False, False, "2", "Asc", "", Nothing)

    End Sub

    ''' <summary>
    ''' Shows the option label and combo only for the two assessment radio buttons, and sets the
    ''' label text to match the one that is checked.
    ''' </summary>
    Private Sub EnableOptionCombo()
        If rbnAssess.Checked = True Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblAssess.Text = "Assessment"
            lblAssessStar.Visible = True
        ElseIf rbnPeriAssess.Checked = True Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblAssess.Text = "Periodic Assessment Group"
            lblAssessStar.Visible = True
        Else
            lblAssess.Visible = False
            CboAssessType.Visible = False
            lblAssessStar.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Fills CboAssessType according to the checked assessment option; course -99999 always yields
    ''' an empty trial list.
    ''' </summary>
    Private Sub FillOptionCombo()
        Dim wStr As String
        CboAssessType.DataSource = Nothing
        CboAssessType.Items.Clear()

        wStr = "1=1"
        Dim wDet As String = ""
        If cboCourse.SelectedValue = -99999 Then
            wDet = "USATrialMaster WHERE 1=2"
            ucboFillBySort("USATrialMaster.TrialId", "USATrialMaster.TrialName", wDet, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "USATrialMaster.TrialName", Nothing)
        Else
            If rbnAssess.Checked = True Then
                ' In the assessment branch, each of term, course, subject and part adds its
                ' condition only when its value is not -9999, not -99999 and not empty.
                If cboTerm.SelectedValue <> -9999 And cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue <> Nothing Then
                    wStr = wStr & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue
                End If
                If cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
                    wStr = wStr & " And USACoursePart.CourseId = " & cboCourse.SelectedValue
                End If

                If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> Nothing Then
                    wStr = wStr & " And USACourseSubjectAssessment.CourseSubjectID = " & cboSubject.SelectedValue
                End If

                If CboPart.SelectedValue <> -9999 And CboPart.SelectedValue <> -99999 And CboPart.SelectedValue <> Nothing Then
                    wStr = wStr & " And USACoursePart.CoursePartId = " & CboPart.SelectedValue
                End If

                ucboFillBySort("DISTINCT USATrialMaster.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN (USATermMaster 
                    INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                    INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId 
                    WHERE " & wStr, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            ElseIf rbnPeriAssess.Checked = True Then
                ' This branch tests only for -9999 and -99999, so an empty selection still adds
                ' its condition.
                If cboSection.SelectedValue <> -9999 And cboSection.SelectedValue <> -99999 Then
                    wStr = wStr & " And SectionId = " & cboSection.SelectedValue
                End If
                If cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -99999 Then
                    wStr = wStr & " And B.CourseID = " & cboCourse.SelectedValue
                End If
                If cboTerm.SelectedValue <> -9999 And cboTerm.SelectedValue <> -99999 Then
                    wStr = wStr & " And B.TermId = " & cboTerm.SelectedValue
                End If
                ' The GROUP BY on id and name collapses rows repeated by the course join, so each
                ' periodic assessment appears once.
                wDet = "(USAPeriodicAssessment AS A INNER JOIN USACoursePeriodicAssessment AS B ON A.PeriodicAssessmentId = B.PeriodicAssessmentId) INNER JOIN Courses ON B.CourseId = Courses.CourseID
                where " & wStr & " GROUP BY A.PeriodicAssessmentId, A.PeriodicAssessment, A.PeriodicAssessment"

                ucboFillBySort("A.PeriodicAssessmentId", "A.PeriodicAssessment", wDet, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "A.PeriodicAssessmentId", Nothing)

            Else
                ' With neither assessment option checked, the combo is filled with no rows.
                ucboFillBySort("USAPeriodicAssessment.PeriodicAssessmentId", "USAPeriodicAssessment.PeriodicAssessment", _
                    " USAPeriodicAssessment where 1 =2 ", CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "USAPeriodicAssessment.PeriodicAssessment", Nothing)

            End If
        End If
    End Sub

#End Region

End Class
