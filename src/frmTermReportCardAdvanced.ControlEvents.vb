' Holds the event handlers and helpers behind the report-card options form. Checkbox and radio
' handlers keep dependent options enabled, ticked or hidden so that combinations the form does not
' allow cannot be chosen, and several handlers reload stored values through getFormSettings. The
' term combos share a custom-pick flow: choosing -9998 records the combo in ctrl and its key in
' cmbString, shows pnlCustom and disables the main controls. btnCustomOK_Click or
' btnCustomCancel_Click then closes that flow, with the picked entries kept as rows in dsCustom.
' customok must build the dsCustom table before contentDelete or the OK and Cancel handlers read
' Tables(0).
Imports Microsoft.Reporting.WinForms
Imports System.Runtime.InteropServices

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

#Region " EventS"

    ''' <summary>
    ''' Restores the layout text boxes to fixed numbers. Numeric literals are assigned straight to
    ''' Text and turned into strings by implicit conversion.
    ''' </summary>
    Private Sub btnDefaultValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultValues.Click
        'Logo Position 
        If chkCBSELogo.Checked = False Then
            'Normal Logo 
            txtLogoTop.Text = 0
            ' The logo's left edge plus its width ends at the same point in both cases: 0 + 18.1 =
            ' 18.1 here, and 2.1 + 16 = 18.1 in the other branch.
            txtLogoLeft.Text = 0
            txtLogoHeight.Text = 2
            txtLogoWidth.Text = 18.1
        Else
            'CBSE Logo 
            txtLogoTop.Text = 0
            ' Moving the logo right by 2.1 leaves room at the left for the second logo, which is
            ' placed below at left 0 with width 2.2.
            txtLogoLeft.Text = 2.1
            txtLogoHeight.Text = 2
            txtLogoWidth.Text = 16
        End If
        'Place Holder 
        If (chkCBSELogo.Checked = True) Or (chkLogo.Checked = True) Then
            ' When neither logo box is ticked, the placeholder keeps whatever value it already
            ' had.
            txtLogoPlaceHolder.Text = 2
        End If
        'UPTO Logo 
        txtcbseLogoTop.Text = 0
        txtcbseLogoLeft.Text = 0
        txtCbseLogoHeight.Text = 2
        txtCbseLogoWidth.Text = 2.2
        'Graph 
        If chkShowTools.Checked = False Then
            ' Without tools the graph uses the full 18.1 width from a small left offset. With
            ' tools it starts at 8.4 and is 10.2 wide, so its right edge moves to 18.6.
            txtGraphLeft.Text = 0.49
            txtGraphWidth.Text = 18.1
            txtGraphHeight.Text = 5
            txtGraphHeightPholder.Text = 5
        Else
            txtGraphLeft.Text = 8.4
            txtGraphWidth.Text = 10.2
            txtGraphHeight.Text = 6.8
            txtGraphHeightPholder.Text = 5
        End If
        'Student Photo 
        txtPhotoTop.Text = 0.6
        txtPhotoLeft.Text = 15.1
        txtPhotoHeight.Text = 3
        txtPhotoWidth.Text = 2.5
        txtPhotoHeightWidth.Text = 3.5
    End Sub
    Private Sub trackBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trackBar.Scroll
        ' Echoes the slider position. For example, a value of 80 shows "Reduced to 80% of normal
        ' size".
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
    End Sub
    ''' <summary>
    ''' This handler and chkShowPercentileRank_CheckedChanged share the two rank-scope radio
    ''' buttons. The buttons stay enabled while either box is ticked and are cleared and disabled
    ''' only when both are unticked.
    ''' </summary>
    Private Sub chkShowRank_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowRank.CheckedChanged
        If chkShowRank.Checked Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
            ' If neither scope is chosen, division-wise becomes the default, so a rank option is
            ' never left without a scope.
            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            ' The radios are cleared only when the other rank box is also off, because that box
            ' still needs them.
            If chkShowPercentileRank.Checked = False Then
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False
                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of chkShowRank_CheckedChanged with the roles of the two boxes swapped.
    ''' </summary>
    Private Sub chkShowPercentileRank_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPercentileRank.CheckedChanged

        If chkShowPercentileRank.Checked Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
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
    Private Sub chkShowPromotionGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPromotionGrade.CheckedChanged
        ' Reloads both grade choices from stored settings before applying the tick state, so any
        ' unsaved choice made on the radios is overwritten every time this box toggles.
        rdbPromotionGrade.Checked = getFormSettings(Me.Name, "SHOW_PROMOTION_GRADE", conReg, Nothing)
        rdbOverAllGrade.Checked = getFormSettings(Me.Name, "SHOW_OVERALL_GRADE", conReg, Nothing)

        If chkShowPromotionGrade.Checked Then
            ' When no promotion grade was stored, overall grade becomes the default, so one of the
            ' pair is always selected while enabled.
            If rdbPromotionGrade.Checked = False Then
                rdbOverAllGrade.Checked = True
            End If
            rdbPromotionGrade.Enabled = True
            rdbOverAllGrade.Enabled = True
            ' rbnOverall and the promotion-grade pair exclude each other: ticking the box clears
            ' and locks rbnOverall, and unticking makes rbnOverall the forced selection.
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
    End Sub
    ''' <summary>
    ''' Proportional sizing shows only the single combined size box. Otherwise the separate height
    ''' and width boxes are shown.
    ''' </summary>
    Private Sub rdbAsPerProportion_CheckedChanged(sender As Object, e As EventArgs) Handles rdbAsPerProportion.CheckedChanged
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
    ''' Manual mode shows separate height and width inputs with their labels. Otherwise it shows the
    ''' single combined value and the radios that pick which dimension it applies to. This overlaps
    ''' with rdbAsPerProportion_CheckedChanged on the same photo boxes.
    ''' </summary>
    Private Sub rdbManualHW_CheckedChanged(sender As Object, e As EventArgs) Handles rdbManualHW.CheckedChanged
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
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Runs the shared export/print routine with the "E" argument. The progress widgets are
            ' hidden only after it returns.
            ExportOrPrint("E")

            lblStudCount.Visible = False
            lblProgressPercentage.Visible = False
            pgbTermRC.Visible = False
            ' The label text is reset after hiding, so it shows 100% the next time the progress
            ' widgets are made visible.
            lblProgressPercentage.Text = "100%"

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Restores the cursor on failure too, so the wait cursor never stays on after an
            ' error.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        refreshForm()

        ' pnlAdd is hidden only after refreshForm has run.
        pnlAdd.Visible = False
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub
    ''' <summary>
    ''' chkLod works as a re-entrancy flag. When lstCustom_ItemCheck unticks this box it sets chkLod
    ''' to 1 first, so this handler skips the loop and does not uncheck every item. The flag is
    ''' reset to 0 on each call.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For idx As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(idx).Checked = True
                    Next
                Else
                    For idx As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(idx).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so the item being clicked is judged by
    ''' e.NewValue and every other item by its current Checked value. For example, with three items
    ''' where items 0 and 2 are checked and item 1 is being ticked, no item fails and select-all
    ''' becomes ticked.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For k As Integer = 0 To lstCustom.Items.Count - 1
                If k = e.Index Then
                    If e.NewValue <> CheckState.Unchecked Then
                        Continue For
                    End If
                    ' Raises chkLod around the change so that chkCustomSelectAll_CheckedChanged
                    ' leaves the other items' ticks alone.
                    chkLod = 1
                    chkCustomSelectAll.Checked = False
                    chkLod = 0
                    Exit Sub
                End If
                If lstCustom.Items(k).Checked = False Then
                    chkLod = 1
                    chkCustomSelectAll.Checked = False
                    chkLod = 0
                    Exit Sub
                End If
            Next
            ' Reached only when every item will be checked. Here chkLod is 0, so the select-all
            ' handler runs its check-all loop.
            chkCustomSelectAll.Checked = True
            chkLod = 0

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnCustomOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomOK.Click
        Try
            ' Fills strarray with the picked entries and sets index to their count. A count above
            ' 0 means at least one entry was picked.
            customOKk()
            If index > 0 Then
                If cmbString = clscustomarray.Term Then
                    If ctrl.Name = "cboTerm" Then
                        ' Replaces the stored selection for this control. The old rows are removed
                        ' before the new ones are added, so entries are not duplicated.
                        contentDelete(ctrl.Name, clscustomarray.Term)
                        customAdd(ctrl.Name, clscustomarray.Term, strarray)

                        getScholastic_TermId()
                        ' Reads the Tag string left after getScholastic_TermId. A length of one or
                        ' less unticks and locks the overall-total option.
                        If cboTerm.Tag.ToString.Length <= 1 Then
                            chkShowOverallTotal.Checked = False
                            chkShowOverallTotal.Enabled = False
                        Else
                            chkShowOverallTotal.Enabled = True
                        End If
                        ' Choosing terms for cboTerm also refills the co-scholastic, remarks,
                        ' graph and attendance term lists.
                        fillco_Scholastic_Term()
                        fillTermRemarks()
                        fillTermGraph()
                        fillAttendanceTerm()

                    ElseIf ctrl.Name = "cboTermGraph" Then
                        contentDelete(ctrl.Name, clscustomarray.GraphTerm)
                        chkCustomSelectAll.Checked = False
                        customAdd(ctrl.Name, clscustomarray.GraphTerm, strarray)

                    ElseIf ctrl.Name = "cboTermRemark" Then
                        contentDelete(ctrl.Name, clscustomarray.TermRemarks)
                        chkCustomSelectAll.Checked = False
                        customAdd(ctrl.Name, clscustomarray.TermRemarks, strarray)

                    ElseIf ctrl.Name = "cbocoScholasticTerm" Then
                        contentDelete(ctrl.Name, clscustomarray.TermCoScho)
                        chkCustomSelectAll.Checked = False
                        customAdd(ctrl.Name, clscustomarray.TermCoScho, strarray)
                        chkCustomSelectAll.Checked = False
                    End If
                End If
            Else
                ' Set only selected value, if nothing is checked in custom list
                If cboTerm.SelectedValue <> -99999 Then
                    If ctrl.Name = "cboTerm" Then
                        If index = 0 And (ctrl.SelectedValue = -9998) Then
                            ctrl.SelectedValue = -9999
                        Else
                            ctrl.SelectedValue = cboTerm.SelectedValue
                        End If

                        ' When the combo is cboTerm itself, the dependent lists are refetched just
                        ' as on the picked path.
                        getScholastic_TermId()
                        fillTermRemarks()
                        fillco_Scholastic_Term()
                        fillTermGraph()
                        fillAttendanceTerm()
                    ElseIf index = 0 And (ctrl.SelectedValue = -9998) Then
                        ctrl.SelectedValue = -9999
                    Else
                        ctrl.SelectedValue = cboTerm.SelectedValue
                    End If
                Else
                    If ctrl.Name = "cboTerm" Then
                        ctrl.SelectedValue = -9999
                    Else
                        ctrl.SelectedValue = -9999
                    End If
                End If
                ' Removes any stored picks for this control under the Term key, because the custom
                ' selection is being dropped.
                contentDelete(ctrl.Name, clscustomarray.Term)
                chkCustomSelectAll.Checked = False
            End If

            ' When select-all is ticked, the combo is set back to -9998 so it keeps showing the
            ' custom entry.
            If chkCustomSelectAll.Checked Then
                ctrl.SelectedValue = -9998
            End If
            ctrl.Focus()
            ' Re-enables the controls that were disabled when the custom panel opened, then closes
            ' the panel.
            uEnableControls(True, cboCourse, cboDivision, cboTerm, cboAttendanceTerm, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
            pnlCustom.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnCustomCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomCancel.Click
        Dim indexValue As Integer
        pnlCustom.Visible = False
        ' Looks for any stored row whose first column equals cmbString. A match sets indexValue to
        ' 1, which keeps the stored picks.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For k As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(k).Item(0) = cmbString Then
                    indexValue = 1
                End If
            Next
        Else
            ' With no stored rows at all, the co-scholastic term combo copies cboTerm's value, or
            ' -9999 when cboTerm holds -99999.
            If cboTerm.SelectedValue <> -99999 Then
                cbocoScholasticTerm.SelectedValue = cboTerm.SelectedValue
            Else
                cbocoScholasticTerm.SelectedValue = -9999
            End If
        End If
        If indexValue = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Course Then
                ' For the course key, an empty combo with no stored match has its course rows
                ' deleted, so nothing stale is left behind.
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(ctrl.Name, clscustomarray.Course)
                    chkCustomSelectAll.Checked = False
                End If
            End If
        End If
        chkCustomSelectAll.Checked = False
        ' This re-enable list does not include cboAttendanceTerm, unlike the one in
        ' btnCustomOK_Click.
        uEnableControls(True, cboCourse, cboDivision, cboTerm, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
    End Sub
    Private Sub cbocoScholasticTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbocoScholasticTerm.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Reacts only while this combo is the active control, so value changes made in code
            ' while another control has focus are ignored.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cbocoScholasticTerm" AndAlso cbocoScholasticTerm.SelectedValue <> Nothing Then

                ' Any concrete value other than the custom or -99999 entries unticks select-all.
                If cbocoScholasticTerm.SelectedValue <> -9998 AndAlso cbocoScholasticTerm.SelectedValue <> -99999 Then
                    chkCustomSelectAll.Checked = False
                End If

                ' ctrl and cmbString tell btnCustomOK_Click and btnCustomCancel_Click which combo
                ' and key the open panel belongs to.
                ctrl = cbocoScholasticTerm
                If cbocoScholasticTerm.SelectedValue = -9998 Then

                    ' Loads the list items for this key, shows the picker, and locks the main
                    ' controls until OK or Cancel is pressed.
                    listCheck(clscustomarray.TermCoScho, cbocoScholasticTerm)
                    showSelectCustom(cbocoScholasticTerm)
                    cmbString = clscustomarray.TermCoScho
                    uEnableControls(False, cboCourse, cboDivision, cboTerm, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
                    cbocoScholasticTerm.Focus()
                Else
                    If Not IsNothing(arrayId) Then
                        ' Leaving the custom entry clears arrayId, hides the panel and drops the
                        ' stored picks for this combo.
                        Array.Clear(arrayId, 0, arrayId.Length)
                    End If
                    pnlCustom.Visible = False
                    contentDelete(ctrl.Name, clscustomarray.TermCoScho)
                    chkCustomSelectAll.Checked = False
                    cbocoScholasticTerm.Focus()
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(Err.Description, "Item")
        End Try
    End Sub
    Private Sub txtRemarksHeight_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRemarksHeight.KeyPress
        Try
            ' Key filtering is handed to decimalTextBox with this box and the key event.
            decimalTextBox(txtRemarksHeight, False, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub chkShowMarkOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowMarkOnly.CheckedChanged
        ' Runs only for user clicks on this box. Marks-only and grade-only exclude each other.
        If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "chkShowMarkOnly" Then
            If chkShowMarkOnly.Checked Then
                chkShowOnlyGrade.Checked = False
                ' With overall total on and summary disabled, marks-only mode locks the
                ' avoid-grade option.
                If chkShowOverallTotal.Checked = True And chkShwSumry.Enabled = False Then
                    chkAvoidGrade.Enabled = False
                End If
                ' A ticked summary forces percentage and grand total on and locks them. Otherwise
                ' they are unlocked and reloaded from stored settings.
                If chkShwSumry.Checked = True Then
                    chkShwPercAndGrtot.Enabled = False
                    chkShwPercAndGrtot.Checked = True
                Else
                    chkShwPercAndGrtot.Enabled = True
                    chkShwPercAndGrtot.Checked = getFormSettings(Me.Name, "SHOW_PERCENTAGE_AND_GRANDTOTAL", conReg, Nothing)
                End If
                If chkRemarks.Checked Then
                    cboTermRemark.Enabled = True

                    ' In marks-only mode, grade cannot be the source of remarks, so remarks entry
                    ' is forced whenever a remark term is chosen.
                    If cboTermRemark.SelectedValue <> -99999 Then
                        rdbFromGrade.Enabled = False
                        rdbFromRemarksEntry.Checked = True
                    Else
                        rdbFromRemarksEntry.Enabled = False
                        rdbFromGrade.Enabled = False
                    End If
                End If
            Else
                ' Unticking marks-only locks the percentage option. The grade-based remarks source
                ' is offered again only while grand total is on.
                chkShwPercAndGrtot.Enabled = False
                If chkShowGrandTotal.Checked Then
                    chkShowOnlyGrade.Enabled = True
                    If chkShowOverallTotal.Checked = True And chkShwSumry.Enabled = False And chkShowOnlyGrade.Checked = True Then
                        chkAvoidGrade.Enabled = True
                    End If

                    If chkRemarks.Checked Then
                        cboTermRemark.Enabled = True

                        If cboTermRemark.SelectedValue <> -99999 Then
                            rdbFromRemarksEntry.Checked = getFormSettings(Me.Name, "FROM_REMARKSENTRY", conReg, Nothing)
                            If chkShowOnlyGrade.Enabled = True Then
                                rdbFromGrade.Enabled = True
                                rdbFromGrade.Checked = getFormSettings(Me.Name, "FROM_GRADE", conReg, Nothing)
                            End If
                            ' If neither remarks source was stored, remarks entry becomes the
                            ' default.
                            If rdbFromRemarksEntry.Checked = False And rdbFromGrade.Checked = False Then
                                rdbFromRemarksEntry.Checked = True
                            End If
                        Else
                            rdbFromGrade.Enabled = False
                            rdbFromRemarksEntry.Enabled = False
                        End If
                    End If
                End If
            End If
            ' Reset to an empty string on every toggle of this box made by the user.
            terminalGrandGradeName = ""
        End If

    End Sub
    Private Sub chkShowOnlyGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowOnlyGrade.CheckedChanged
        ' Reacts only to user clicks. Grade-only unticks marks-only and unlocks avoid-grade under
        ' the same overall-total and summary condition that marks-only uses to lock it.
        If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "chkShowOnlyGrade" Then
            If chkShowOnlyGrade.Checked Then
                If chkShowOverallTotal.Checked = True And chkShwSumry.Enabled = False Then
                    chkAvoidGrade.Enabled = True
                End If
                chkShowMarkOnly.Checked = False
                If chkShowGrandTotal.Checked = True AndAlso chkRemarks.Checked = True Then
                    cboTermRemark.Enabled = True

                    If cboTermRemark.SelectedValue <> -99999 Then
                        rdbFromGrade.Enabled = True
                        ' Stored remarks-source choices are reloaded, with remarks entry as the
                        ' fallback when neither was stored.
                        rdbFromRemarksEntry.Checked = getFormSettings(Me.Name, "FROM_REMARKSENTRY", conReg, Nothing)
                        rdbFromGrade.Checked = getFormSettings(Me.Name, "FROM_GRADE", conReg, Nothing)
                        If rdbFromRemarksEntry.Checked = False And rdbFromGrade.Checked = False Then
                            rdbFromRemarksEntry.Checked = True
                        End If
                    Else
                        rdbFromGrade.Enabled = False
                        rdbFromRemarksEntry.Enabled = False
                    End If
                End If
            Else
                If chkShowOverallTotal.Checked = True And chkShwSumry.Enabled = False Then
                    chkAvoidGrade.Enabled = False
                End If
            End If
        End If
    End Sub
    Private Sub chkRemarks_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemarks.CheckedChanged
        If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "chkRemarks" Then
            ' Refills the remarks term list first, so the SelectedValue checked below reflects the
            ' refreshed list.
            fillTermRemarks()
            If chkRemarks.Checked Then
                cboTermRemark.Enabled = True

                If cboTermRemark.SelectedValue <> -99999 Then
                    rdbFromGrade.Enabled = True
                    rdbFromRemarksEntry.Enabled = True
                    rdbFromRemarksEntry.Checked = getFormSettings(Me.Name, "FROM_REMARKSENTRY", conReg, Nothing)
                    rdbFromGrade.Checked = getFormSettings(Me.Name, "FROM_GRADE", conReg, Nothing)
                    If rdbFromRemarksEntry.Checked = False And rdbFromGrade.Checked = False Then
                        rdbFromRemarksEntry.Checked = True
                    End If
                    ' Grade-based remarks are not allowed in marks-only mode or without grand
                    ' total, so that source is cleared and locked.
                    If chkShowMarkOnly.Checked = True Or chkShowGrandTotal.Checked = False Then
                        rdbFromGrade.Enabled = False
                        rdbFromGrade.Checked = False
                    End If
                Else
                    rdbFromGrade.Enabled = False
                    rdbFromRemarksEntry.Enabled = False
                End If

            Else
                ' Unticking remarks locks the remark term combo and clears both source radios.
                cboTermRemark.Enabled = False
                rdbFromGrade.Enabled = False
                rdbFromRemarksEntry.Enabled = False
                rdbFromRemarksEntry.Checked = False
                rdbFromGrade.Checked = False
                cboTermRemark.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Has no ActiveControl guard, so it also runs when the box is changed in code.
    ''' </summary>
    Private Sub chkShowGrandTotal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowGrandTotal.CheckedChanged

        terminalGrandGradeName = ""
        If chkShowGrandTotal.Checked = True Then
            ' Remark sources are reloaded only when marks-only is off, because marks-only forbids
            ' the grade source.
            If chkShowMarkOnly.Checked = False Then

                If chkRemarks.Checked = True Then
                    cboTermRemark.Enabled = True

                    If cboTermRemark.SelectedValue <> -99999 Then
                        rdbFromGrade.Enabled = True
                        rdbFromRemarksEntry.Checked = getFormSettings(Me.Name, "FROM_REMARKSENTRY", conReg, Nothing)
                        rdbFromGrade.Checked = getFormSettings(Me.Name, "FROM_GRADE", conReg, Nothing)
                        If rdbFromRemarksEntry.Checked = False And rdbFromGrade.Checked = False Then
                            rdbFromRemarksEntry.Checked = True
                        End If
                    Else
                        rdbFromGrade.Enabled = False
                        rdbFromRemarksEntry.Enabled = False
                    End If
                End If
            End If
        Else
            ' Without grand total, grade cannot be the remarks source, so remarks entry is forced.
            If chkRemarks.Checked = True Then
                rdbFromGrade.Enabled = False
                rdbFromRemarksEntry.Checked = True
            End If
        End If
    End Sub

#End Region

#Region " Private Functions "
    ''' <summary>
    ''' Copies the second-column text of each checked item into strarray, packed from position 0,
    ''' and leaves index as the count. For example, if items 1 and 3 of five are checked, strarray
    ''' holds their texts at 0 and 1 and index is 2. strarray must already exist, since it is
    ''' cleared before any resize.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        ' The array only grows, never shrinks, so only the first index entries are meaningful.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For idx As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(idx).Checked Then
                strarray(index) = lstCustom.Items(idx).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub
    Private Sub cboAttendanceTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAttendanceTerm.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Same guard as the co-scholastic combo: only user changes made while this combo is
            ' active are handled.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAttendanceTerm" AndAlso cboAttendanceTerm.SelectedValue <> Nothing Then

                If cboAttendanceTerm.SelectedValue <> -9998 AndAlso cboAttendanceTerm.SelectedValue <> -99999 Then
                    chkCustomSelectAll.Checked = False
                End If

                ctrl = cboAttendanceTerm
                ' The custom entry records ctrl and cmbString and locks the main controls. This
                ' handler does not call listCheck or showSelectCustom.
                If cboAttendanceTerm.SelectedValue = -9998 Then
                    cmbString = clscustomarray.AttendanceTerm
                    uEnableControls(False, cboCourse, cboDivision, cboTerm, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
                    cboAttendanceTerm.Focus()

                Else
                    If Not IsNothing(arrayId) Then
                        Array.Clear(arrayId, 0, arrayId.Length)
                    End If
                    pnlCustom.Visible = False
                    chkCustomSelectAll.Checked = False
                    cboAttendanceTerm.Focus()
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(Err.Description, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the table that stores custom picks, with columns CtrlName, Name, Condition and Id.
    ''' contentDelete and the cancel handler read it as Tables(0).
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("CtrlName")
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    ''' <summary>
    ''' Deletes every stored row whose CtrlName column equals the first argument and whose Name
    ''' column equals the second. AcceptChanges then commits the deletions.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String, ByVal ctrlName As String)

        Dim name1, dataName As String
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                name1 = dsCustom.Tables(0).Rows(i).Item("CtrlName").ToString
                dataName = dsCustom.Tables(0).Rows(i).Item("Name").ToString
                If name1 = Name And dataName = ctrlName Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next

            dsCustom.AcceptChanges()
        End If
    End Sub
#End Region


End Class
