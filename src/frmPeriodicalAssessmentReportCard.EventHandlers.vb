' Event handlers for the periodical assessment report card form, which keep the layout and option
' controls consistent with each other and start the output runs. Radio buttons and check boxes
' show, hide, enable or clear their dependent controls, and some of them reload saved layout
' values through getSchoolLogoSavedAndDefaultValues and getGraphSavedAndDefaultValues. The numeric
' layout boxes all filter keystrokes through decimalTextBox with the same arguments. Print, Export
' and Upload each call ExportOrPrint with a one-letter mode ("P", "E" or "U") and share the same
' error handling. Rank options are restored from getFormSettings under this form's Name, and the
' two rank check boxes share one pair of rank-type radio buttons.
Imports Amazon.S3.Model

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In proportion mode only the single combined size box is shown; otherwise the separate height
    ''' and width boxes are shown. rdbManualHW_CheckedChanged sets these same three boxes, with
    ''' matching values in each branch.
    ''' </summary>
    Private Sub rdbAsPerProportion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbAsPerProportion.CheckedChanged
        If rdbAsPerProportion.Checked Then
            txtPhotoHeight.Visible = False
            txtPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = True
        Else
            txtPhotoHeight.Visible = True
            txtPhotoWidth.Visible = True
            txtPhotoHeightWidth.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Manual mode shows both size labels and boxes and hides the height/width choice radios and
    ''' the combined box. Leaving manual mode reverses every one of these settings.
    ''' </summary>
    Private Sub rdbManualHW_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbManualHW.CheckedChanged
        If rdbManualHW.Checked Then
            lblManuaelWidth.Visible = True
            lblManualHeight.Visible = True
            txtPhotoHeight.Visible = True
            txtPhotoWidth.Visible = True
            rdbStudentPhotoHeight.Visible = False
            rdbStudentPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = False
        Else
            lblManuaelWidth.Visible = False
            lblManualHeight.Visible = False
            txtPhotoHeight.Visible = False
            txtPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = True
            rdbStudentPhotoHeight.Visible = True
            rdbStudentPhotoWidth.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The progress label, student count and progress bar are hidden only when ExportOrPrint
    ''' returns normally. If it throws, they keep their state, and the catch restores the default
    ''' cursor before reporting through errorTrap.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ExportOrPrint("P")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as btnPrint_Click, with mode "E" passed to ExportOrPrint.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            ExportOrPrint("E")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        refreshForm()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnDefaultValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultValues.Click
        loadDefaultValues()
    End Sub

    ''' <summary>
    ''' Each layout box from here on passes its own control and the KeyPress args to decimalTextBox
    ''' with identical options, so every one of these boxes filters input the same way.
    ''' </summary>
    Private Sub txtCbseLogoTop_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCbseLogoTop.KeyPress
        decimalTextBox(txtCbseLogoTop, False, e, 2, False)
    End Sub

    Private Sub txtCbseLogoLeft_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCbseLogoLeft.KeyPress
        decimalTextBox(txtCbseLogoLeft, False, e, 2, False)
    End Sub

    Private Sub txtCbseLogoHeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCbseLogoHeight.KeyPress
        decimalTextBox(txtCbseLogoHeight, False, e, 2, False)
    End Sub

    Private Sub txtCbseLogoWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCbseLogoWidth.KeyPress
        decimalTextBox(txtCbseLogoWidth, False, e, 2, False)
    End Sub

    Private Sub txtLogoTop_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLogoTop.KeyPress
        decimalTextBox(txtLogoTop, False, e, 2, False)
    End Sub

    Private Sub txtLogoLeft_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLogoLeft.KeyPress
        decimalTextBox(txtLogoLeft, False, e, 2, False)
    End Sub

    Private Sub txtLogoHeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLogoHeight.KeyPress
        decimalTextBox(txtLogoHeight, False, e, 2, False)
    End Sub

    Private Sub txtLogoWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLogoWidth.KeyPress
        decimalTextBox(txtLogoWidth, False, e, 2, False)
    End Sub

    Private Sub txtGraphLeft_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGraphLeft.KeyPress
        decimalTextBox(txtGraphLeft, False, e, 2, False)
    End Sub

    Private Sub txtGraphWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGraphWidth.KeyPress
        decimalTextBox(txtGraphWidth, False, e, 2, False)
    End Sub

    Private Sub txtGraphHeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGraphHeight.KeyPress
        decimalTextBox(txtGraphHeight, False, e, 2, False)
    End Sub

    Private Sub txtGraphHeightPholder_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGraphHeightPholder.KeyPress
        decimalTextBox(txtGraphHeightPholder, False, e, 2, False)
    End Sub

    Private Sub txtPhotoTop_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPhotoTop.KeyPress
        decimalTextBox(txtPhotoTop, False, e, 2, False)
    End Sub

    Private Sub txtPhotoLeft_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPhotoLeft.KeyPress
        decimalTextBox(txtPhotoLeft, False, e, 2, False)
    End Sub

    Private Sub txtPhotoHeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPhotoHeight.KeyPress
        decimalTextBox(txtPhotoHeight, False, e, 2, False)
    End Sub

    ''' <summary>
    ''' This toggles only Enabled, never Visible. Which sizing boxes are shown is still decided by
    ''' the rdbManualHW and rdbAsPerProportion handlers.
    ''' </summary>
    Private Sub chkStudentPhoto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStudentPhoto.CheckedChanged
        If chkStudentPhoto.Checked = True Then

            txtPhotoTop.Enabled = True
            txtPhotoLeft.Enabled = True
            rdbManualHW.Enabled = True
            rdbAsPerProportion.Enabled = True
            rdbStudentPhotoHeight.Enabled = True
            rdbStudentPhotoWidth.Enabled = True
            txtPhotoHeight.Enabled = True
            txtPhotoWidth.Enabled = True
            txtPhotoHeightWidth.Enabled = True

        Else

            txtPhotoTop.Enabled = False
            txtPhotoLeft.Enabled = False
            rdbManualHW.Enabled = False
            rdbAsPerProportion.Enabled = False
            rdbStudentPhotoHeight.Enabled = False
            rdbStudentPhotoWidth.Enabled = False
            txtPhotoHeight.Enabled = False
            txtPhotoWidth.Enabled = False
            txtPhotoHeightWidth.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Only the Delete key clears the chosen students through clearStdents; other keys reach the
    ''' text box unchanged.
    ''' </summary>
    Private Sub txtStudent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStudent.KeyDown
        If e.KeyValue = Keys.Delete Then
            clearStdents()
        End If
    End Sub

    Private Sub cboPeriodicalAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPeriodicalAssessment.SelectedIndexChanged
        Try
            ' The ActiveControl name test lets the reload run only while this combo box has focus.
            ' A selection change made from code while another control is focused is ignored.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboPeriodicalAssessment" Then
                ' Nothing and -99999 are both skipped, so no helper runs and the rank settings are
                ' not restored for either value.
                If cboPeriodicalAssessment.SelectedValue <> Nothing AndAlso cboPeriodicalAssessment.SelectedValue <> -99999L Then
                    ' newTabulation decides which of the two helpers prepares the form for the
                    ' chosen assessment.
                    If newTabulation = True Then
                        periodicAssContainsPpt_Ma_Pf_Se()
                    Else
                        periodicAssContainsPtNbSe()
                    End If
                    ' Restoring these check boxes raises their CheckedChanged handlers whenever
                    ' the saved value differs from the current one, so the rank-type radios follow
                    ' as well.
                    chkShowRank.Checked = getFormSettings(Name, "SHOW_RANK", conReg, Nothing)
                    chkShowPercentileRank.Checked = getFormSettings(Name, "SHOW_PERCENTILE_RANK", conReg, Nothing)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkShowCo_Scholastic_Subjects_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowCo_Scholastic_Subjects.CheckedChanged
        ' The term list is filled before the check state is tested, so it is refilled on both
        ' check and uncheck, and only its Enabled state depends on the box.
        fillco_Scholastic_Term()
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            cbocoScholasticTerm.Enabled = True
        Else
            cbocoScholasticTerm.Enabled = False
        End If
        getSchoolLogoSavedAndDefaultValues()
        getGraphSavedAndDefaultValues()
    End Sub

    ''' <summary>
    ''' Logo and graph values are reloaded on both check and uncheck.
    ''' </summary>
    Private Sub chkShowOnlyGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowOnlyGrade.CheckedChanged
        getSchoolLogoSavedAndDefaultValues()
        getGraphSavedAndDefaultValues()

        ' Show-only-grade and show-mark-only exclude each other. Clearing chkShowMarkOnly raises
        ' its handler, which does nothing when unchecked, so the two handlers cannot loop.
        If chkShowOnlyGrade.Checked Then chkShowMarkOnly.Checked = False

    End Sub

    Private Sub trackBar_Scroll(sender As Object, e As EventArgs) Handles trackBar.Scroll
        ' For example, a track bar value of 80 shows "Reduced to 80% of normal size".
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
    End Sub

    ''' <summary>
    ''' The rank-type radios serve both this box and chkShowPercentileRank. They are enabled while
    ''' either box is checked, and they are cleared and disabled only when both are unchecked.
    ''' </summary>
    Private Sub chkShowRank_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowRank.CheckedChanged
        If chkShowRank.Checked = True Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True

            ' A saved RANK_TYPE of "C" selects course-wise rank. Any other saved value selects
            ' division-wise rank.
            If getFormSettings(Name, "RANK_TYPE", conReg, Nothing) = "C" Then
                rdbCourseWiseRank.Checked = True
            Else
                rdbDivisionwiseRank.Checked = True
            End If

            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            If chkShowPercentileRank.Checked = False Then
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False

                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mirrors chkShowRank_CheckedChanged with the roles of the two rank check boxes swapped, so
    ''' whichever box is unchecked last clears and disables the shared radios.
    ''' </summary>
    Private Sub chkShowPercentileRank_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPercentileRank.CheckedChanged
        If chkShowPercentileRank.Checked = True Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True

            If getFormSettings(Name, "RANK_TYPE", conReg, Nothing) = "C" Then
                rdbCourseWiseRank.Checked = True
            Else
                rdbDivisionwiseRank.Checked = True
            End If

            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            If chkShowRank.Checked = False Then
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False

                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' There is no Checked test, so this runs on both check and uncheck. It reloads the layout
    ''' values, re-enables both rank boxes and restores them from saved settings, which can in turn
    ''' fire their handlers.
    ''' </summary>
    Private Sub rdbPPTorMAorPForSE_CheckedChanged(sender As Object, e As EventArgs) Handles rdbPPTorMAorPForSE.CheckedChanged

        getSchoolLogoSavedAndDefaultValues()
        getGraphSavedAndDefaultValues()

        chkShowRank.Enabled = True
        chkShowPercentileRank.Enabled = True

        chkShowRank.Checked = getFormSettings(Name, "SHOW_RANK", conReg, Nothing)
        chkShowPercentileRank.Checked = getFormSettings(Name, "SHOW_PERCENTILE_RANK", conReg, Nothing)

    End Sub

    ''' <summary>
    ''' Clearing chkShowOnlyGrade raises its handler, which reloads the logo and graph values but
    ''' leaves this box alone because it is now unchecked.
    ''' </summary>
    Private Sub chkShowMarkOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowMarkOnly.CheckedChanged
        If chkShowMarkOnly.Checked = True Then
            chkShowOnlyGrade.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the same decimalTextBox filtering as the other layout boxes.
    ''' </summary>
    Private Sub txtRemarksHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtRemarksHeight.KeyPress
        decimalTextBox(txtRemarksHeight, False, e, 2, False)
    End Sub

    Private Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click
        Try
            ' getS3Client is called before ExportOrPrint, so an exception from it is caught and
            ' reported before the upload run starts. The rest follows btnPrint_Click, with mode
            ' "U".
            clsAmazonS3.getS3Client()
            ExportOrPrint("U")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The combined size box and the manual width box below use the same filter as the other size
    ''' fields.
    ''' </summary>
    Private Sub txtPhotoHeightWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPhotoHeightWidth.KeyPress
        decimalTextBox(txtPhotoHeightWidth, False, e, 2, False)
    End Sub

    Private Sub txtPhotoWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPhotoWidth.KeyPress
        decimalTextBox(txtPhotoWidth, False, e, 2, False)
    End Sub

End Class
