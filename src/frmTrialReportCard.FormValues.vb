' Loads the report card form's saved display and layout settings into its controls, fills fallback
' values where a setting is blank, and can reset position and size boxes to fixed layout presets.
' getFormValues reads each setting through getFormSettings, using the form's Name and a key on
' conReg, then enables or shows the dependent controls to match. It ends by calling three helpers,
' so they see the control states it has just set. loadDefaultValues reads assessmentCount and the
' current option controls to choose a preset, so it gives the intended layout only after those
' controls hold their final values. getClassTeacherDetails looks up the selected division's class
' teacher and leaves a signature path in classTeacherSignaturePath.
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Microsoft.Reporting.WinForms
Imports eSSOnline
Imports Newtonsoft.Json
Imports System.Drawing.Imaging
Imports Amazon.S3.Transfer
Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checkboxes and radio buttons are assigned the returned setting directly, so each stored
    ''' value has to convert implicitly to Boolean.
    ''' </summary>
    Private Sub getFormValues()
        chkSchoolName.Checked = getFormSettings(Name, "SCHOOL_NAME", conReg)

        txtLogoPlaceHolder.Text = getFormSettings(Name, "LOGO_HEIGHT_PLACEHOLDER", conReg)
        If String.IsNullOrWhiteSpace(txtLogoPlaceHolder.Text) Then
            ' A blank stored height falls back to 2; the numeric literal is converted to the text
            ' "2".
            txtLogoPlaceHolder.Text = 2
        End If

        txtRemarksHeight.Text = getFormSettings(Name, "REMARKS_HEIGHT", conReg)
        If String.IsNullOrWhiteSpace(txtRemarksHeight.Text) Then
            txtRemarksHeight.Text = 2
        End If

        chkPrinciSignature.Checked = getFormSettings(Name, "PRINCIPAL_SIGN", conReg)

        chkClassTeacherSignature.Checked = getFormSettings(Name, "CLASS_TEACHER_SIGN", conReg)

        chkRemarks.Checked = getFormSettings(Name, "REMARKS", conReg)

        Dim ShowTotal As String = getFormSettings(Name, "SHOW_TOTAL", conReg)
        ' String comparison with Nothing in VB treats Nothing and "" alike, so a missing or empty
        ' setting turns the total on. Only the text False turns it off, and any other stored text
        ' also shows the total.
        If ShowTotal = Nothing Then
            chkShowTotal.Checked = True
        Else
            If ShowTotal = "False" Then
                chkShowTotal.Checked = False
            Else
                chkShowTotal.Checked = True
            End If
        End If

        rdbActualMark.Checked = getFormSettings(Name, "ACTUAL_MARK", conReg)

        rdbConvertedTo.Checked = getFormSettings(Name, "CONVERTED_TO_MARK", conReg)
        rdbBothActualAnConverted.Checked = getFormSettings(Name, "BOTH_ACTUAL_CONVERTEDTO", conReg)

        rdbConvertedTo.Checked = getFormSettings(Name, "CONVERTED_TO_MARK", conReg)
        lblConvertedVal.Text = getFormSettings(Name, "UASASSESSMENTCONVERTIONMARK", conReg)

        ' Setting a radio button to False does not check a sibling, so when no mark mode was
        ' saved, actual marks become the default.
        If rdbActualMark.Checked = False And rdbConvertedTo.Checked = False And rdbBothActualAnConverted.Checked = False Then
            rdbActualMark.Checked = True
        End If

        chkGraph.Checked = getFormSettings(Name, "SHOW_GRPAH", conReg)
        ' The graph position and size boxes are editable only while the graph option is on.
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

        If getFormSettings(Name, "GRAPH_PATTERN", conReg) = True Then
            rdbPattern.Checked = True
        Else
            rdbColor.Checked = True
        End If

        chkStudentPhoto.Checked = getFormSettings(Name, "STUDENT_PHOTO", conReg)

        ' MANUAL_H_W is checked before AS_PER_PROPORTION, and manual sizing is the fallback when
        ' neither is stored.
        If getFormSettings(Name, "MANUAL_H_W", conReg) = True Then
            rdbManualHW.Checked = True
        ElseIf getFormSettings(Name, "AS_PER_PROPORTION", conReg) = True Then
            rdbAsPerProportion.Checked = True
        Else
            rdbManualHW.Checked = True
        End If

        ' In manual mode the separate height and width boxes are shown, and the single
        ' proportional box with its height/width choice is hidden.
        If rdbManualHW.Checked = True Then
            rdbManualHW.Checked = True
            rdbAsPerProportion.Checked = False

            txtPhotoHeight.Visible = True
            txtPhotoWidth.Visible = True

            txtPhotoHeight.Enabled = True
            txtPhotoWidth.Enabled = True

            txtPhotoHeightWidth.Visible = False
            rdbStudentPhotoHeight.Visible = False
            rdbStudentPhotoWidth.Visible = False
        Else
            rdbAsPerProportion.Checked = True
            ' PROPOTION_HEIGHT decides whether the single value is a height (blank gives 3) or a
            ' width (blank gives 2.5).
            If getFormSettings(Name, "PROPOTION_HEIGHT", conReg) Then
                rdbStudentPhotoHeight.Checked = True
                txtPhotoHeightWidth.Text = getFormSettings(Name, "STUD_PHOTO_HEIGHT", conReg)
                If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                    txtPhotoHeightWidth.Text = 3
                End If
            Else
                rdbStudentPhotoWidth.Checked = True
                txtPhotoHeightWidth.Text = getFormSettings(Name, "STUD_PHOTO_WIDTH", conReg)
                If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                    txtPhotoHeightWidth.Text = 2.5
                End If
            End If
            rdbManualHW.Checked = False
            rdbAsPerProportion.Checked = True

            txtPhotoHeight.Visible = False
            txtPhotoWidth.Visible = False
            If chkStudentPhoto.Checked = True Then
                txtPhotoHeight.Enabled = False
                txtPhotoWidth.Enabled = False
            End If
            txtPhotoHeightWidth.Visible = True
        End If

        ' This runs after the sizing branch, so whether any photo box is enabled depends only on
        ' chkStudentPhoto. Boxes hidden above stay hidden but become enabled when photos are on.
        If chkStudentPhoto.Checked = True Then
            txtPhotoHeight.Enabled = True
            txtPhotoWidth.Enabled = True
            txtPhotoHeightWidth.Enabled = True
            txtPhotoTop.Enabled = True
            txtPhotoLeft.Enabled = True
        Else
            txtPhotoHeight.Enabled = False
            txtPhotoWidth.Enabled = False
            txtPhotoHeightWidth.Enabled = False
            txtPhotoTop.Enabled = False
            txtPhotoLeft.Enabled = False
        End If

        chkLogo.Checked = getFormSettings(Name, "SCHOOL_LOGO", conReg)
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

        chkCBSELogo.Checked = getFormSettings(Name, "CBSE_LOGO", conReg)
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

        ' The CBSE logo values are loaded after the enable step. Blanks fall back to top 0, left
        ' 0, height 2.5 and width 2.
        txtCbseLogoTop.Text = getFormSettings(Name, "CBSE_LOGO_TOP", conReg)
        txtCbseLogoLeft.Text = getFormSettings(Name, "CBSE_LOGO_LEFT", conReg)
        txtCbseLogoHeight.Text = getFormSettings(Name, "CBSE_LOGO_HEIGHT", conReg)
        txtCbseLogoWidth.Text = getFormSettings(Name, "CBSE_LOGO_WIDTH", conReg)

        If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then
            txtCbseLogoTop.Text = 0
        End If

        If String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then
            txtCbseLogoLeft.Text = 0
        End If

        If String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then
            txtCbseLogoHeight.Text = 2.5
        End If

        If String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then
            txtCbseLogoWidth.Text = 2
        End If

        chkShowOnlyGrade.Checked = getFormSettings(Name, "SHOW_ONLY_GRADE", conReg)
        chkShowMarkOnly.Checked = getFormSettings(Name, "SHOW_ONLY_MARK", conReg)
        chkAddress.Checked = getFormSettings(Name, "SHOW_ADDRESS", conReg)

        txtReportName.Text = getFormSettings(Name, "REPORT_NAME", conReg)
        ' An empty name becomes "Assessment Report Card - Session " followed by gAcademicYearDesc.
        If txtReportName.Text = "" Then
            txtReportName.Text = "Assessment Report Card" & " - " & "Session" & " " & gAcademicYearDesc
        End If

        chkShowRank.Checked = getFormSettings(Name, "SHOW_RANK", conReg)
        chkPercentileRank.Checked = getFormSettings(Name, "SHOW_PERCENTILE_RANK", conReg)

        ' The rank scope applies only when at least one rank option is on. A stored "C" selects
        ' course-wise, and any other value, including blank, selects division-wise. With both rank
        ' options off, both scope buttons are cleared and disabled, and this branch does not
        ' re-enable them.
        If chkShowRank.Checked = True Or chkPercentileRank.Checked = True Then
            If getFormSettings(Name, "RANK_TYPE", conReg) = "C" Then
                rdbCourseWiseRank.Checked = True
            Else
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            rdbCourseWiseRank.Checked = False
            rdbDivisionwiseRank.Checked = False
            rdbCourseWiseRank.Enabled = False
            rdbDivisionwiseRank.Enabled = False
        End If

        ' A stored 0 means no saved position, so the trackbar starts at 100. TrackBar.Value throws
        ' ArgumentOutOfRangeException for a value outside its Minimum to Maximum range.
        Dim trackVal As Integer = getFormSettings(Name, "TRACKBAR_VAL", conReg)
        If trackVal = 0 Then
            trackBar.Value = 100
        Else
            trackBar.Value = trackVal
        End If
        getGraphSavedAndDefaultValues()
        getStudentPhotoSavedAndDefaultValues()
        getSchoolLogoSavedAndDefaultValues()

    End Sub
    ''' <summary>
    ''' The presets form an If/ElseIf chain whose conditions overlap, so the first match wins and
    ''' reordering branches changes the results. For example, with assessmentCount 4, both marks
    ''' shown, grade-only off and graph on, the conditions at 244 (needs fewer than 4) and 265
    ''' (needs both-marks off) fail, and the branch at 286 applies, giving photo column 11 and graph
    ''' left 12.65. If no branch matches, every box keeps its current text.
    ''' </summary>
    Private Sub loadDefaultValues()
        txtLogoPlaceHolder.Text = 2

        ' A count of 0 or 1 always takes this preset, whatever the other options are.
        If assessmentCount = 0 Or assessmentCount = 1 Then
            studPhotoColNo = 5
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 1
            txtPhotoHeight.Text = 3.5
            txtPhotoWidth.Text = 2.5

            txtGraphLeft.Text = 0.45
            txtGraphWidth.Text = 17.6
            txtGraphHeightPholder.Text = 5
            txtGraphHeight.Text = 5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            ' Both logo heights copy txtLogoPlaceHolder, which was set to 2 at the top of this
            ' method, so they become "2" in every branch.
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 15.7
        ElseIf assessmentCount > 1 And assessmentCount < 4 And rdbBothActualAnConverted.Checked = True And chkShowOnlyGrade.Checked = False And chkGraph.Checked = True Then
            studPhotoColNo = 5
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 2
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5

            txtGraphLeft.Text = 8.4
            txtGraphWidth.Text = 9.95
            txtGraphHeight.Text = 4
            txtGraphHeightPholder.Text = 5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 15.9
        ElseIf assessmentCount > 1 And assessmentCount < 5 And rdbBothActualAnConverted.Checked = False And chkShowOnlyGrade.Checked = False And chkGraph.Checked = True Then
            studPhotoColNo = 5
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 2
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5

            txtGraphLeft.Text = 8.78
            txtGraphWidth.Text = 9.1
            txtGraphHeight.Text = 4
            txtGraphHeightPholder.Text = 5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 15.4
        ElseIf assessmentCount > 3 And rdbBothActualAnConverted.Checked = True And chkShowOnlyGrade.Checked = False Then
            studPhotoColNo = 11
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 8
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5

            txtGraphLeft.Text = 12.65
            txtGraphWidth.Text = 14.1
            txtGraphHeight.Text = 3.2
            txtGraphHeightPholder.Text = 5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 24.3
        ElseIf assessmentCount > 4 And rdbBothActualAnConverted.Checked = False And chkShowOnlyGrade.Checked = False Then
            studPhotoColNo = 5
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 8
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5

            txtGraphLeft.Text = 12.65
            txtGraphWidth.Text = 13.5
            txtGraphHeight.Text = 3.2
            txtGraphHeightPholder.Text = 5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 23.7
        ElseIf assessmentCount > 1 And chkShowOnlyGrade.Checked = True And chkGraph.Checked = True Then
            studPhotoColNo = 5
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 2.5
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5

            txtGraphLeft.Text = 8.9
            txtGraphWidth.Text = 9.1
            txtGraphHeight.Text = 4.5
            txtGraphHeightPholder.Text = 5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 15.5
        ElseIf assessmentCount <= 4 And chkGraph.Checked = False And chkShowOnlyGrade.Checked = False And rdbBothActualAnConverted.Checked = False Then
            studPhotoColNo = 15
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 14
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 15.5
        ElseIf assessmentCount > 1 And assessmentCount < 4 And rdbBothActualAnConverted.Checked = True And chkShowOnlyGrade.Checked = False And chkGraph.Checked = False Then
            studPhotoColNo = 15
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 14
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 15.9
        ElseIf assessmentCount > 1 And chkShowOnlyGrade.Checked = True And chkGraph.Checked = False Then
            studPhotoColNo = 12
            txtPhotoTop.Text = 0
            txtPhotoLeft.Text = 14
            txtPhotoHeight.Text = 3
            txtPhotoWidth.Text = 2.5

            txtGraphLeft.Text = 8.9
            txtGraphWidth.Text = 9.1
            txtGraphHeight.Text = 4.5
            txtGraphHeightPholder.Text = 5

            txtCbseLogoTop.Text = 0
            txtCbseLogoLeft.Text = 0
            txtCbseLogoHeight.Text = txtLogoPlaceHolder.Text
            txtCbseLogoWidth.Text = 2

            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2
            txtLogoHeight.Text = txtLogoPlaceHolder.Text
            txtLogoWidth.Text = 15.5
        End If

        ' This runs after the chain. For 5 or more assessments with both-marks display and
        ' grade-only off, it overrides the column from the branch at 307 (5) to 11.
        If assessmentCount >= 5 And rdbBothActualAnConverted.Checked = False And chkShowOnlyGrade.Checked = False Then
            studPhotoColNo = 11
        End If

        ' The single proportional photo box is reset to 3 for height or 2.5 for width, the same
        ' fallbacks getFormValues uses.
        If rdbAsPerProportion.Checked = True Then
            If rdbStudentPhotoHeight.Checked = True Then
                txtPhotoHeightWidth.Text = 3
            Else
                txtPhotoHeightWidth.Text = 2.5
            End If
        End If

    End Sub

    ''' <summary>
    ''' The path is cleared first, so it stays empty when the division has no row.
    ''' </summary>
    Private Sub getClassTeacherDetails()
        classTeacherSignaturePath = ""
        ' Val turns the selected division value into a number (non-numeric text gives 0), so
        ' division 7 gives "...where DivisionId=7".
        strQry = "SELECT Divisions.DivisionID, Divisions.ClassTeacher FROM Divisions where DivisionId=" & Val(cboDivision.SelectedValue)
        dtClassTeacher = getDataTable(strQry, conSchool)

        If dtClassTeacher.Rows.Count > 0 Then
            ' Only the first row is used. The path is gDataPath, then
            ' "linkedFiles/Staff/Signature/", then the ClassTeacher value.
            classTeacherSignaturePath = gDataPath & "linkedFiles/Staff/Signature/" & dtClassTeacher.Rows(0)("ClassTeacher")
        End If
    End Sub

End Class
