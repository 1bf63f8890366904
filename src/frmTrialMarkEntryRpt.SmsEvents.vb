' Event handlers for a trial mark-entry report form that keep the report grid, the SMS composition
' tab and a custom multi-select panel in step with each other. The score, percentage and grade
' check boxes build a short letter code that is saved as a form setting and then used to rebuild
' the score sheet and the SMS table. Grid clicks and the select-all box reset the SMS tab and keep
' the row tick column consistent with the select-all box. The custom panel writes the chosen items
' for one filter combo, then refreshes the dependent combos in a fixed order. Many handlers end by
' enabling or disabling the mark-conversion radio buttons and the promotion box depending on
' whether grade mode is on.
Imports Microsoft.Reporting.WinForms
Imports RALLEREL.clsTrialMarkEntry
Imports RALLEREL.clsTrial
Imports RALLEREL.clsTrialResult
Imports RALLEREL.clsBatchTransfer
Imports RALLEREL.clscoursedetails

Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the letter code from whichever boxes are ticked, always in the order S, P, G, so
    ''' score plus grade gives "SG" and nothing ticked gives an empty code. The code is saved under
    ''' SHOW_SCORESHEET for this form before the score sheet and the SMS table are rebuilt, so the
    ''' rebuild and any later load see the same choice.
    ''' </summary>
    Private Sub ChkPerentage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkPerentage.CheckedChanged
        Try
            Dim str As String = ""
            If chkScore.Checked Then
                str &= "S"
            End If
            If ChkPerentage.Checked Then
                str &= "P"
            End If
            If chkGradeForSms.Checked Then
                str &= "G"
            End If
            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", str, conReg, Nothing)
            fillScoreSheet()
            fillSMS(0, dtSMS)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same code build, save and rebuild as the percentage handler, so the saved setting matches
    ''' all three boxes whichever of them changed.
    ''' </summary>
    Private Sub chkScore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScore.CheckedChanged
        Try

            Dim str As String = ""
            If chkScore.Checked Then
                str &= "S"
            End If
            If ChkPerentage.Checked Then
                str &= "P"
            End If
            If chkGradeForSms.Checked Then
                str &= "G"
            End If
            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", str, conReg, Nothing)
            fillScoreSheet()
            fillSMS(0, dtSMS)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Third copy of the same code build, save and rebuild. All three handlers must stay identical,
    ''' or the saved code would depend on which box was clicked last.
    ''' </summary>
    Private Sub chkGradeForSms_CheckedChanged(sender As Object, e As EventArgs) Handles chkGradeForSms.CheckedChanged
        Try
            Dim str As String = ""
            If chkScore.Checked Then
                str &= "S"
            End If
            If ChkPerentage.Checked Then
                str &= "P"
            End If
            If chkGradeForSms.Checked Then
                str &= "G"
            End If
            ' The save comes before the rebuild, so the rebuild runs after the new code has been
            ' stored.
            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", str, conReg, Nothing)
            fillScoreSheet()
            ' Row index 0 and the shared SMS table are passed, so the SMS rows are recreated from
            ' the first row on.
            fillSMS(0, dtSMS)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Any click in the report grid throws away the composed SMS rows and hides the send tab, so
    ''' messages built from an earlier tick pattern cannot be sent. It then re-enables the filter
    ''' controls and sets the select-all box from the tick column.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTrialMarkEntryRpt.CellContentClick
        Try
            ' For a check box cell, CellContentClick fires before the new value is committed.
            ' Committing first makes the loop below read the tick the user just made.
            dgvTrialMarkEntryRpt.CommitEdit(DataGridViewDataErrorContexts.Commit)

            dtSMS.Rows.Clear()
            tbSendSms.Visible = False
            mobFlag = False
            mailFlag = False
            smsTabRefresh()

            uEnableControls(True, cboAssessment, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, cboPart, btnPrint, chkGrade, chkAdmission, btnView, dgvTrialMarkEntryRpt, chkSelectAll, btnSMS, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion)
            ' The SMS button stays off while the trial combo holds -9999 or -9998. These are the
            ' same two values the custom panel writes into a combo.
            If cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                btnSMS.Enabled = False
            Else
                btnSMS.Enabled = True
            End If

            ' spFlg1 turns 1 at the first row that is unticked in column 0 but has a value in
            ' column 3. Rows whose column 3 is Nothing are ignored, so an empty grid, or a grid
            ' where every such row is ticked, leaves it 0.
            Dim spFlg1 As Integer = 0
            For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                If dgvTrialMarkEntryRpt.Item(0, i).Value = False Then
                    If Not dgvTrialMarkEntryRpt.Item(3, i).Value Is Nothing Then
                        spFlg1 = 1
                        Exit For
                    End If

                End If
            Next
            ' Setting Checked here raises the select-all handler. That handler only changes the
            ' grid when the select-all box itself is the active control, so these assignments do
            ' not tick or untick rows.
            If spFlg1 = 0 Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' The bulk tick and untick runs only when the user changed the box directly. Assignments made
    ''' from the grid click handler pass through and only update the grade-mode controls.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "chkSelectAll" Then
                    tbSendSms.Visible = False
                    mobFlag = False
                    mailFlag = False
                    smsTabRefresh()

                    uEnableControls(True, cboAssessment, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, chkAdmission, chkGrade, btnPrint, btnView, dgvTrialMarkEntryRpt, btnSMS, chkSelectAll, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion)

                    If cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                        btnSMS.Enabled = False
                    Else
                        btnSMS.Enabled = True
                    End If


                    ' Ticking selects only rows with a value in column 3, the same rule the grid
                    ' click handler uses when it decides whether all rows are ticked. Unticking
                    ' clears column 0 and the row highlight on every row.
                    If dgvTrialMarkEntryRpt.Rows.Count <> 0 Then
                        If chkSelectAll.Checked = True Then
                            For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                                If Not dgvTrialMarkEntryRpt.Item(3, i).Value Is Nothing Then
                                    dgvTrialMarkEntryRpt.Item(0, i).Value = True
                                End If
                            Next
                        Else
                            For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                                dgvTrialMarkEntryRpt.Item(0, i).Value = False
                                dgvTrialMarkEntryRpt.Rows(i).Selected = False
                            Next
                        End If
                    End If
                End If
            End If

            ' In grade mode the mark-only box is cleared and the conversion radios and their label
            ' are disabled, because the conversion choice is not offered there.
            If chkGrade.Checked Then
                chkMarkOnly.Checked = False
                If rbnActualMark.Checked = True Then
                    rbnActualMark.Checked = True
                Else
                    rbnActualMark.Checked = False
                End If
                If rbnConToWeightage.Checked = True Then
                    rbnConToWeightage.Checked = True
                Else
                    rbnConToWeightage.Checked = False
                End If
                If rbnConvertToMaxMark.Checked = True Then
                    rbnConvertToMaxMark.Checked = True
                Else
                    rbnConvertToMaxMark.Checked = False
                End If

                rbnConToWeightage.Enabled = False
                rbnConvertToMaxMark.Enabled = False
                rbnActualMark.Enabled = False
                lblConvertMaxMark.Enabled = False

                ' Promotion can be chosen only while the subject combo holds -9999 or -9998, in
                ' either branch.
                If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                    chkPromotion.Enabled = True
                Else
                    chkPromotion.Enabled = False
                End If
            Else

                If rbnActualMark.Checked = True Then
                    rbnActualMark.Checked = True
                Else
                    rbnActualMark.Checked = False
                End If
                If rbnConToWeightage.Checked = True Then
                    rbnConToWeightage.Checked = True
                Else
                    rbnConToWeightage.Checked = False
                End If
                If rbnConvertToMaxMark.Checked = True Then
                    rbnConvertToMaxMark.Checked = True
                Else
                    rbnConvertToMaxMark.Checked = False
                End If

                ' Outside grade mode the conversion radios and their label become usable again.
                rbnConvertToMaxMark.Enabled = True
                rbnActualMark.Enabled = True
                lblConvertMaxMark.Enabled = True

                If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                    chkPromotion.Enabled = True
                Else
                    chkPromotion.Enabled = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Updates the character count, and a message count from msgcount, on every edit.
    ''' </summary>
    Private Sub rtxtSMS_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtxtSMS.TextChanged
        Try
            Try
                lblMsgLength.Text = Len(rtxtSMS.Text)
                lblSMSCount.Text = msgcount()

                ' With no saved format selected (index -1), the trimmed text is kept in startStr
                ' as the free-typed message. While a format is selected, startStr is left as it
                ' was.
                If cmbFormat.SelectedIndex = -1 Then
                    startStr = RTrim(rtxtSMS.Text)
                End If

            Catch ex As Exception
                errorTrap(ex.Message, "Item")
            End Try
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub lnkSMSBal_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSMSBal.LinkClicked
        Try
            ' The balance dialog opens only when showSMSBalance returns True.
            If clsSMSPack.showSMSBalance() Then
                My.Forms.frmShowSMSBalance.ShowDialog()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the custom SMS format editor for this form, then reloads the format list and restores
    ''' the previous selection. The wait cursor is set before the Try block and reset on both the
    ''' normal path and the error path.
    ''' </summary>
    Private Sub tblFormatSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tblFormatSettings.Click

        Me.Cursor = Cursors.WaitCursor
        ' Closes an open drop-down so it does not stay open behind the modal editor.
        If cmbFormat.DroppedDown Then
            cmbFormat.DroppedDown = False
        End If

        Try
            ' The two lists are paired by position. Byte 9 goes with "Guardian Name", 10 with
            ' "ScoreSheet" and 11 with "Student Name". An entry added to one list needs its
            ' partner at the same position in the other.
            Dim contentsName As New ArrayList
            Dim contentsId As New ArrayList

            ' The current format id is kept in the shared gSelCustomFormatID so it can be restored
            ' after the list is reloaded below.
            gSelCustomFormatID = cmbFormat.SelectedValue

            With My.Forms.FrmCustomFormat

                contentsName.Add(CByte(9))
                contentsName.Add(CByte(10))
                contentsName.Add(CByte(11))

                contentsId.Add("Guardian Name")
                contentsId.Add("ScoreSheet")
                contentsId.Add("Student Name")

                .getContents(contentsName, contentsId)

                .gSelCustomFormatID = cmbFormat.SelectedValue
                .rptFormName = Me.Name

                .StartPosition = FormStartPosition.Manual
                ' Places the editor at the send tab's position, converted to screen coordinates by
                ' adding the form's own left and top.
                My.Forms.FrmCustomFormat.Location = New Point(tbSendSms.Left + Me.Left, tbSendSms.Top + Me.Top)
                .ShowDialog()

            End With

            My.Forms.FrmCustomFormat.BringToFront()
            ' The data source is detached and the items cleared before the refill, so formats
            ' added, renamed or deleted in the editor show up.
            cmbFormat.DataSource = Nothing
            cmbFormat.Items.Clear()

            ' Reloads FormatId and FormatName rows saved for this form name, sorted ascending on
            ' column 2.
            ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName = '" & Me.Name & "'", cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
            ' If the reloaded combo has a selection but no format was chosen before the editor
            ' opened (-1), the SMS tab is refreshed.
            If (cmbFormat.SelectedValue <> -1 And gSelCustomFormatID = -1) Then
                smsTabRefresh()
            End If
            ' Puts back the format chosen before the editor, then resets the shared id to -1 so it
            ' does not carry over to the next use. If that id is no longer in the list, -99999 is
            ' selected instead.
            cmbFormat.SelectedValue = gSelCustomFormatID
            gSelCustomFormatID = -1
            If cmbFormat.SelectedValue = Nothing Then
                cmbFormat.SelectedValue = -99999
            End If

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the SMS tab and puts the caret back in the message box for typing.
    ''' </summary>
    Private Sub btnSmsTabRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSmsTabRefresh.Click
        Try
            smsTabRefresh()
            rtxtSMS.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' chkLod is 1 only while lstCustom_ItemCheck is changing this box. In that case the change
    ''' only mirrors the items, so the bulk tick or untick is skipped. The flag is always reset to 0
    ''' afterwards.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before an item's state changes. The item being changed is therefore judged
    ''' by e.NewValue, and every other item by its current Checked state.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For i As Integer = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    ' If the changing item is about to be unticked, select-all is cleared with
                    ' chkLod raised, so the other items keep their ticks.
                    If e.NewValue Then
                        Continue For
                    Else
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
                ' The first other item that is still unticked clears select-all the same way and
                ' ends the scan. With three items where one is unticked, ticking a second leaves
                ' select-all off.
                If Not lstCustom.Items(i).Checked Then
                    chkLod = 1
                    chkCustomSelectAll.Checked = False
                    chkLod = 0
                    Exit Sub
                End If
            Next
            ' Reached only when every item will be ticked after this change. chkLod is 0 here, so
            ' if the box was off, its handler runs and ticks all items.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the custom panel's choice to the combo in ctrl for the kind named in cmbString, then
    ''' re-derives ids and refills dependent combos. After that it closes the panel and restores the
    ''' controls for grade mode or mark mode.
    ''' </summary>
    Private Sub btnCustomOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCustomOK.Click
        Try
            customOKk()

            ' An index above zero stores strarray as the new list for this kind. Otherwise the
            ' stored list is cleared and the combo is set to -9999.
            If index > 0 Then

                If cmbString = clscustomarray.Division Then

                    ' The old list is deleted before customAdd, so the stored items are replaced
                    ' and not appended to.
                    contentDelete(clscustomarray.Division)

                    customAdd(clscustomarray.Division, strarray)
                    getDivisionId()
                ElseIf cmbString = clscustomarray.Assessment Then

                    contentDelete(clscustomarray.Assessment)

                    customAdd(clscustomarray.Assessment, strarray)
                    ' A change of assessment refills term and then trial, because both lists
                    ' follow from the assessment ids just derived.
                    getAssementId()
                    fillTerm()
                    fillTrial()

                ElseIf cmbString = clscustomarray.Trial Then

                    contentDelete(clscustomarray.Trial)

                    customAdd(clscustomarray.Trial, strarray)
                    getTrialId()

                ElseIf cmbString = clscustomarray.Subject Then

                    contentDelete(clscustomarray.Subject)

                    customAdd(clscustomarray.Subject, strarray)
                    ' A change of subject refills term, trial and assessment, then derives trial
                    ' ids again from the refilled trial list.
                    getSubjectId()
                    fillTerm()
                    fillTrial()
                    fillAssessment()
                    getTrialId()
                End If

            Else
                ' -9999 is written to the combo when no item was kept.
                ctrl.SelectedValue = -9999

                If cmbString = clscustomarray.Division Then
                    contentDelete(clscustomarray.Division)
                    getDivisionId()
                ElseIf cmbString = clscustomarray.Assessment Then

                    contentDelete(clscustomarray.Assessment)
                    getAssementId()
                    fillTerm()
                    fillTrial()

                ElseIf cmbString = clscustomarray.Trial Then

                    contentDelete(clscustomarray.Trial)

                    getTrialId()

                ElseIf cmbString = clscustomarray.Subject Then

                    contentDelete(clscustomarray.Subject)
                    getSubjectId()
                    fillTerm()
                    fillTrial()
                    fillAssessment()
                    getTrialId()
                End If
            End If

            ' With every item ticked, the combo is set to -9998. The dependent refreshes are
            ' repeated so they use that value and not the one set above.
            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
                If cmbString = clscustomarray.Assessment Then
                    fillTerm()
                    fillTrial()
                    getAssementId()

                ElseIf cmbString = clscustomarray.Trial Then

                    getTrialId()
                ElseIf cmbString = clscustomarray.Division Then
                    getDivisionId()

                ElseIf cmbString = clscustomarray.Subject Then
                    getSubjectId()
                    fillTerm()
                    fillTrial()
                    fillAssessment()
                    getTrialId()

                End If
            End If
            ' Focus goes back to the combo before the panel is hidden.
            ctrl.Focus()
            pnlCustom.Visible = False

            ' The controls re-enabled depend on which combo opened the panel. The Division case
            ' also re-enables the convert-to-max-mark label.
            If ctrl.Name = "cboAssessment" Then
                uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboTerm, cboTrial, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConvertToMaxMark, rbnActualMark, chkPromotion, rbnConToWeightage)
            ElseIf ctrl.Name = "CboDivison" Then
                uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboAssessment, cboTrial, cboTerm, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConvertToMaxMark, rbnActualMark, chkPromotion, rbnConToWeightage, lblConvertMaxMark)
            ElseIf ctrl.Name = "cboTrial" Then
                uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboAssessment, cboTerm, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConvertToMaxMark, rbnActualMark, chkPromotion, rbnConToWeightage)
            ElseIf ctrl.Name = "cboSubject" Then
                uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboTrial, cboAssessment, cboTerm, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion)
            End If

            ' Print is turned off after every change of custom selection.
            btnPrint.Enabled = False

            ' Same grade-mode handling as the select-all handler. In grade mode mark-only is
            ' cleared and the conversion radios and label are disabled. Otherwise the three radios
            ' and the label are enabled again.
            If chkGrade.Checked Then
                chkMarkOnly.Checked = False
                If rbnActualMark.Checked = True Then
                    rbnActualMark.Checked = True
                Else
                    rbnActualMark.Checked = False
                End If
                If rbnConToWeightage.Checked = True Then
                    rbnConToWeightage.Checked = True
                Else
                    rbnConToWeightage.Checked = False
                End If
                If rbnConvertToMaxMark.Checked = True Then
                    rbnConvertToMaxMark.Checked = True
                Else
                    rbnConvertToMaxMark.Checked = False
                End If

                rbnConToWeightage.Enabled = False
                rbnConvertToMaxMark.Enabled = False
                rbnActualMark.Enabled = False
                lblConvertMaxMark.Enabled = False

                ' Promotion is offered only while the subject combo holds -9999 or -9998.
                If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                    chkPromotion.Enabled = True
                Else
                    chkPromotion.Enabled = False
                End If
            Else
                If rbnActualMark.Checked = True Then
                    rbnActualMark.Checked = True
                Else
                    rbnActualMark.Checked = False
                End If
                If rbnConToWeightage.Checked = True Then
                    rbnConToWeightage.Checked = True
                Else
                    rbnConToWeightage.Checked = False
                End If
                If rbnConvertToMaxMark.Checked = True Then
                    rbnConvertToMaxMark.Checked = True
                Else
                    rbnConvertToMaxMark.Checked = False
                End If

                rbnConToWeightage.Enabled = True
                rbnConvertToMaxMark.Enabled = True
                rbnActualMark.Enabled = True
                lblConvertMaxMark.Enabled = True

                If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                    chkPromotion.Enabled = True
                Else
                    chkPromotion.Enabled = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the custom panel without saving the choice, then re-enables the filter controls. A
    ''' combo with no stored list for its kind is reset to -9999.
    ''' </summary>
    Private Sub btnCustomCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False
        uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboAssessment, cboTrial, cboTerm, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, rbnConToWeightage, lblConvertMaxMark)
        ' chkFlag starts at 0 and becomes 1 if any stored row's first column equals cmbString,
        ' meaning this kind already has a saved list.
        Dim chkFlag As Integer
        ' When no list is stored at all, the division, assessment and subject combos are all reset
        ' to -9999. The three scans that follow give the same chkFlag result.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    chkFlag = 1
                End If
            Next
        Else
            CboDivison.SelectedValue = -9999
        End If

        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    chkFlag = 1
                End If
            Next
        Else
            cboAssessment.SelectedValue = -9999
        End If

        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    chkFlag = 1
                End If
            Next
        Else
            cboSubject.SelectedValue = -9999
        End If

        ' Only a kind with no saved list is reset. Its stored content is deleted when the combo
        ' has no selection (index -1), and the combo is then set to -9999.
        If chkFlag = 0 Then
            ctrl.Focus()

            If cmbString = clscustomarray.Assessment Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Assessment)
                End If
            ElseIf cmbString = clscustomarray.Division Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Division)
                End If
            ElseIf cmbString = clscustomarray.Trial Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Trial)
                End If
            ElseIf cmbString = clscustomarray.Subject Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Subject)
                End If
            End If

            ctrl.SelectedValue = -9999
        End If
        ' If the custom select-all box was ticked, unticking it here runs its handler with chkLod
        ' at 0, which clears every tick in the custom list.
        chkCustomSelectAll.Checked = False
        ' Same grade-mode handling as after OK. The radios and label are disabled in grade mode
        ' and enabled otherwise, and promotion depends on the subject combo's value.
        If chkGrade.Checked Then
            chkMarkOnly.Checked = False
            If rbnActualMark.Checked = True Then
                rbnActualMark.Checked = True
            Else
                rbnActualMark.Checked = False
            End If
            If rbnConToWeightage.Checked = True Then
                rbnConToWeightage.Checked = True
            Else
                rbnConToWeightage.Checked = False
            End If
            If rbnConvertToMaxMark.Checked = True Then
                rbnConvertToMaxMark.Checked = True
            Else
                rbnConvertToMaxMark.Checked = False
            End If

            rbnConToWeightage.Enabled = False
            rbnConvertToMaxMark.Enabled = False
            rbnActualMark.Enabled = False
            lblConvertMaxMark.Enabled = False

            If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                chkPromotion.Enabled = True
            Else
                chkPromotion.Enabled = False
            End If
        Else
            If rbnActualMark.Checked = True Then
                rbnActualMark.Checked = True
            Else
                rbnActualMark.Checked = False
            End If
            If rbnConToWeightage.Checked = True Then
                rbnConToWeightage.Checked = True
            Else
                rbnConToWeightage.Checked = False
            End If
            If rbnConvertToMaxMark.Checked = True Then
                rbnConvertToMaxMark.Checked = True
            Else
                rbnConvertToMaxMark.Checked = False
            End If

            rbnConToWeightage.Enabled = True
            rbnConvertToMaxMark.Enabled = True
            rbnActualMark.Enabled = True
            lblConvertMaxMark.Enabled = True

            If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                chkPromotion.Enabled = True
            Else
                chkPromotion.Enabled = False
            End If
        End If
    End Sub

End Class
