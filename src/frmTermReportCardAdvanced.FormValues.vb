' Restores the report card form's saved options into its controls when called. Each option is read
' through getFormSettings, keyed by the form's Name and a setting name, with conReg passed in.
' Dependent controls are then enabled, disabled or cleared to match, and blank layout boxes get
' default numbers. Later steps override earlier ones: show-mark-only and the grand-total check
' both change the remark-source radios set further up, so the order of the blocks matters.
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WinForms
Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    Private Sub getFormValues()
        chkSchoolName.Checked = getFormSettings(Name, "SCHOOL_NAME", conReg, Nothing)
        chkShwPercAndGrtot.Checked = getFormSettings(Name, "SHOW_PERCENTAGE_AND_GRANDTOTAL", conReg, Nothing)
        chkPromotionalRemarks.Checked = getFormSettings(Name, "PRO_REMARKS", conReg, Nothing)
        chkAddress.Checked = getFormSettings(Name, "SHOW_ADDRESS", conReg, Nothing)
        chkPrinciSignature.Checked = getFormSettings(Name, "PRINCIPAL_SIGN", conReg, Nothing)
        chkClassTeacherSignature.Checked = getFormSettings(Name, "CLASS_TEACHER_SIGN", conReg, Nothing)
        chkShowTools.Checked = getFormSettings(Name, "SHOW_TOOLS", conReg, Nothing)

        ' Only the exact string "UnCheck" clears the promotion-grade box; any other returned value
        ' checks it.
        If getFormOptions("CHECK_SHOW_PROMOTION_GRADE", "frmTermReportCardAdvanced", "Check") = "UnCheck" Then
            chkShowPromotionGrade.Checked = False
        Else
            chkShowPromotionGrade.Checked = True
        End If

        ' Both grade radios are restored first and then reconciled below against
        ' chkShowPromotionGrade.
        rdbPromotionGrade.Checked = getFormSettings(Name, "SHOW_PROMOTION_GRADE", conReg, Nothing)
        rdbOverAllGrade.Checked = getFormSettings(Name, "SHOW_OVERALL_GRADE", conReg, Nothing)

        ' With promotion grade shown, one of the two grade radios must end up chosen, falling back
        ' to overall grade, and rbnOverall is cleared and locked. With it hidden, the reverse
        ' holds: both radios are cleared and disabled and rbnOverall is forced on.
        If chkShowPromotionGrade.Checked Then
            If rdbPromotionGrade.Checked = False Then
                rdbOverAllGrade.Checked = True
            End If
            rdbPromotionGrade.Enabled = True
            rdbOverAllGrade.Enabled = True
            rbnOverall.Checked = False
            rbnOverall.Enabled = False
        Else
            rdbOverAllGrade.Checked = False
            rdbPromotionGrade.Checked = False
            rdbPromotionGrade.Enabled = False
            rdbOverAllGrade.Enabled = False
            rbnOverall.Checked = True
            rbnOverall.Enabled = True
        End If

        ' A missing setting (Nothing) counts as True, so fill colour defaults to on. The setting
        ' is read twice here because Or evaluates both sides. The border and additional-total
        ' checks below follow the same rule.
        If getFormSettings(Name, "SHOW_FILL_COLOR", conReg, Nothing) = Nothing Or getFormSettings(Name, "SHOW_FILL_COLOR", conReg, Nothing) = True Then
            chkShowFillColor.Checked = True
        Else
            chkShowFillColor.Checked = False
        End If

        If getFormSettings(Name, "SHOW_BORDER", conReg, Nothing) = Nothing Or getFormSettings(Name, "SHOW_BORDER", conReg, Nothing) = True Then
            chkShowBorder.Checked = True
        Else
            chkShowBorder.Checked = False
        End If
        If getFormSettings(Name, "SHOW_ADD_TOTAL", conReg, Nothing) = Nothing Or getFormSettings(Name, "SHOW_ADD_TOTAL", conReg, Nothing) = True Then
            chkShowAdditionalTotal.Checked = True
        Else
            chkShowAdditionalTotal.Checked = False
        End If


        ' SHOW_TOOLS is read again here even though it was set near the top. When co-scholastic
        ' subjects are off, the tools and co-scholastic remarks boxes are cleared and disabled
        ' whatever was saved.
        chkShowCo_Scholastic_Subjects.Checked = getFormSettings(Name, "SHOW_CO_SCHOLASTIC", conReg, Nothing)
        If chkShowCo_Scholastic_Subjects.Checked = True Then

            cbocoScholasticTerm.Enabled = True
            chkShowTools.Checked = getFormSettings(Name, "SHOW_TOOLS", conReg, Nothing)
            chkShowTools.Enabled = True
            chkCoSchoRemarks.Enabled = True
            chkCoSchoRemarks.Checked = getFormSettings(Name, "CO_SCHOLASTIC_REMARKS", conReg, Nothing)
        Else
            cbocoScholasticTerm.Enabled = False
            chkShowTools.Checked = False
            chkShowTools.Enabled = False
            chkCoSchoRemarks.Checked = False
            chkCoSchoRemarks.Enabled = False
        End If
        ' A blank saved value falls back to 2; the number becomes the text "2" through implicit
        ' conversion.
        txtLogoPlaceHolder.Text = getFormSettings(Name, "LOGO_HEIGHT_PLACEHOLDER", conReg, Nothing)
        If String.IsNullOrWhiteSpace(txtLogoPlaceHolder.Text) Then
            txtLogoPlaceHolder.Text = 2
        End If

        chkGraph.Checked = getFormSettings(Name, "GRPAH", conReg, Nothing)
        ' The graph position and size boxes are only enabled, never cleared, so their text stays
        ' visible while disabled.
        If chkGraph.Checked Then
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
        ' Only a saved True selects pattern; a False or missing value selects colour.
        If getFormSettings(Name, "GRAPH_PATTERN", conReg, Nothing) = True Then
            rdbPattern.Checked = True
        Else
            rdbColor.Checked = True
        End If

        chkStudentPhoto.Checked = getFormSettings(Name, "STUDENT_PHOTO", conReg, Nothing)
        ' The photo boxes are not loaded from settings here. Each one that is still blank gets a
        ' fixed default, for example a blank txtPhotoTop becomes "0.6".
        rdbManualHW.Checked = True

        If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
            txtPhotoTop.Text = 0.6
        End If
        If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
            txtPhotoLeft.Text = 15.1
        End If
        If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
            txtPhotoHeight.Text = 3
        End If
        If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
            txtPhotoWidth.Text = 2.5
        End If
        If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
            txtPhotoHeightWidth.Text = 3.5
        End If

        ' The CBSE logo checkbox only controls whether its four boxes are enabled. Their saved
        ' values are loaded regardless, and blanks default to top 0, left 0, height 2, width 2.2.
        chkCBSELogo.Checked = getFormSettings(Name, "CBSE_LOGO", conReg, Nothing)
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
        txtCbseLogoTop.Text = getFormSettings(Name, "CBSE_LOGO_TOP", conReg, Nothing)
        txtCbseLogoLeft.Text = getFormSettings(Name, "CBSE_LOGO_LEFT", conReg, Nothing)
        txtCbseLogoHeight.Text = getFormSettings(Name, "CBSE_LOGO_HEIGHT", conReg, Nothing)
        txtCbseLogoWidth.Text = getFormSettings(Name, "CBSE_LOGO_WIDTH", conReg, Nothing)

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

        chkLogo.Checked = getFormSettings(Name, "SCHOOL_LOGO", conReg, Nothing)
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
        txtLogoHeight.Text = getFormSettings(Name, "LOGO_HEIGHT", conReg, Nothing)
        txtLogoWidth.Text = getFormSettings(Name, "LOGO_WIDTH", conReg, Nothing)
        txtLogoLeft.Text = getFormSettings(Name, "LOGO_TOP", conReg, Nothing)
        txtLogoTop.Text = getFormSettings(Name, "LOGO_LEFT", conReg, Nothing)
        ' The default school logo geometry depends on the CBSE logo. With it, left is 2.1 and
        ' width is 14.1; without it, left is 0 and width is 16.2. In both cases the right edge is
        ' at 16.2 (2.1 + 14.1), so the school logo shifts over to leave room. The defaults fill
        ' only blank boxes.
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

        txtReportName.Text = getFormSettings(Name, "REPORT_NAME", conReg, Nothing)
        ' An empty saved name is replaced by a default title ending in gAcademicYearDesc.
        If txtReportName.Text = "" Then
            txtReportName.Text = "Term Wise Report Card - Session " & gAcademicYearDesc
        End If

        ' A missing value converts to 0 and is treated like 0, giving 100. Any other saved value
        ' must lie within the trackbar's Minimum and Maximum, or the Value assignment throws.
        Dim trackbarvalue As Integer = getFormSettings(Name, "TRACKBAR_VAL", conReg, Nothing)
        If trackbarvalue = 0 Then
            trackBar.Value = 100
        Else
            trackBar.Value = trackbarvalue
        End If

        getGraphSavedData()

        chkShowRank.Checked = getFormSettings(Name, "SHOW_RANK", conReg, Nothing)
        chkShowPercentileRank.Checked = getFormSettings(Name, "SHOW_PERCENTILE_RANK", conReg, Nothing)
        ' Rank type is applied only when either rank option is on. "C" selects course-wise;
        ' anything else, including a missing value, selects division-wise. With both options off,
        ' the radios are disabled but keep their current state.
        If chkShowRank.Checked = True Or chkShowPercentileRank.Checked = True Then
            If getFormSettings(Name, "RANK_TYPE", conReg, Nothing) = "C" Then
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

        txtRemarksHeight.Text = getFormSettings(Name, "REMARKS_HEIGHT", conReg, Nothing)
        chkRemarks.Checked = getFormSettings(Name, "REMARKS", conReg, Nothing)
        ' With remarks off, the remark-term combo and both source radios are disabled and cleared.
        If chkRemarks.Checked = False Then
            cboTermRemark.Enabled = False
            rdbFromRemarksEntry.Enabled = False
            rdbFromGrade.Enabled = False
            rdbFromRemarksEntry.Checked = False
            rdbFromGrade.Checked = False
        Else
            cboTermRemark.Enabled = True
            ' The source radios are enabled and restored only when the selected term remark
            ' differs from -99999L. Otherwise they keep whatever state they already had.
            If cboTermRemark.SelectedValue <> -99999L Then
                rdbFromRemarksEntry.Enabled = True
                rdbFromGrade.Enabled = True
                rdbFromRemarksEntry.Checked = getFormSettings(Name, "FROM_REMARKSENTRY", conReg, Nothing)
                rdbFromGrade.Checked = getFormSettings(Name, "FROM_GRADE", conReg, Nothing)

            End If
        End If


        ' Show-mark-only defaults to on when missing. When on, it disables and clears rdbFromGrade
        ' even if that radio was restored from FROM_GRADE above.
        If getFormSettings(Name, "SHOW_MARK_ONLY", conReg, Nothing) = Nothing Or getFormSettings(Name, "SHOW_MARK_ONLY", conReg, Nothing) = True Then
            chkShowMarkOnly.Checked = True
            rdbFromGrade.Enabled = False
            rdbFromGrade.Checked = False
        Else
            chkShowMarkOnly.Checked = False
        End If
        ' Show-only-grade defaults to on but is unchecked whenever show-mark-only is on, so after
        ' this block the two are never both checked.
        If getFormSettings(Name, "SHOW_ONLY_GRADE", conReg, Nothing) = Nothing Or getFormSettings(Name, "SHOW_ONLY_GRADE", conReg, Nothing) = True Then
            chkShowOnlyGrade.Enabled = True
            chkShowOnlyGrade.Checked = True
            If chkShowMarkOnly.Checked = True Then
                chkShowOnlyGrade.Checked = False
            End If
        Else
            chkShowOnlyGrade.Checked = False
        End If
        chkShowGrandTotal.Checked = getFormSettings(Name, "SHOW_GRANDTOTAL", conReg, Nothing)


        ' Runs after the remarks block, so with grand total off the remark source is forced to
        ' remarks entry and grade is disabled. This applies even when remarks are off.
        If chkShowGrandTotal.Checked = False Then
            rdbFromGrade.Enabled = False
            rdbFromRemarksEntry.Checked = True
        End If
        ' Both boxes are enabled on every path, undoing nothing set above since they are not
        ' disabled earlier in this method.
        chkShowOnlyGrade.Enabled = True
        chkShwInternalTotal.Enabled = True

    End Sub
End Class
