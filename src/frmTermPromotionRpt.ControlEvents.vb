' Handles the user events of a report form that lists students in a grid and lets the user text
' the selected ones. Changing a filter (admission, division, consolidated, report-type radios)
' resets the grid through initGrid, refreshGrid, ShowHeaders and dt, and Enter moves focus down a
' fixed chain from cboCourse to btnView. btnSMS_Click copies ticked grid rows into dtSMS, locks
' the report controls and shows tbSendSms, and btnSend_Click sends from dtSMS against the SMS
' balance. btnSendCancel_Click, grid ticks and chkSelectAll unlock the controls again. Score,
' percentage and grade choices persist in SHOW_SCORESHEET, and the format used for a completed
' send persists in LAST_SEND_SMSFORMAT.
Imports Microsoft.Reporting.WinForms

Partial Public Class frmTermPromotionRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any change of the admission filter invalidates the grid, so it is rebuilt and dt emptied.
    ''' The same reset sequence appears in the division, consolidated and radio handlers.
    ''' </summary>
    Private Sub chkAdmission_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdmission.CheckedChanged
        Try
            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same reset as chkAdmission_CheckedChanged. It runs whenever the division selection changes,
    ''' including changes made from code.
    ''' </summary>
    Private Sub CboDivison_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivison.SelectedIndexChanged
        Try
            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus along the entry chain: cboCourse, CboDivison, cboTerm, cboSubject,
    ''' chkConsolidated, RdnPromotional, RdnTerm, RdnBoth, chkAdmission, btnView. Other keys are
    ''' left to the control.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivison.Focus()
        End If
    End Sub


    Private Sub CboDivison_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub


    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkConsolidated.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Last link of the Enter chain. It lands on btnView so the report can be shown.
    ''' </summary>
    Private Sub chkAdmission_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAdmission.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the SMS panel for the ticked students. Nothing happens unless isValidSMSStud passes
    ''' and the login dialog leaves pwdValid at 1.
    ''' </summary>
    Private Sub btnSMS_Click(sender As Object, e As EventArgs) Handles btnSMS.Click
        Try
            Dim StudStr As String = String.Empty
            If isValidSMSStud() Then

                ' ShowDialog is modal, so pwdValid is read only after the login form closes.
                ' chkSMS is ticked whatever the login result, and btnSend_Click sends only while
                ' it is ticked.
                frmSMSUserLogin.ShowDialog()
                frmSMSUserLogin.BringToFront()
                chkSMS.Checked = True

                If frmSMSUserLogin.pwdValid = 1 Then

                    tbSendSms.Visible = True

                    ' Locks the filters, grid and selection while the panel is open, so the grid
                    ' cannot change under the recipients copied into dtSMS. btnSendCancel_Click,
                    ' grid clicks and chkSelectAll undo this.
                    uEnableControls(False, _
                                    cboCourse, _
                                    CboDivison, _
                                    cboTerm, _
                                    chkAdmission, _
                                    cboSubject, _
                                    btnPrint, _
                                    btnView, _
                                    dgvTrialMarkEntryRpt, _
                                    chkSelectAll, _
                                    btnSMS, _
                                    RdnBoth, RdnPromotional, RdnTerm)

                    ' Re-enables btnSMS right after the lock unless RdnBoth is checked. This keeps
                    ' the same rule as RdnBoth_CheckedChanged: SMS is available only while RdnBoth
                    ' is off.
                    btnSMS.Enabled = IIf(RdnBoth.Checked, False, True)

                    tbSendSms.BringToFront()

                    rtxtSMS.Clear()

                    dtSMS.Rows.Clear()

                    ' memIdx counts dtSMS rows separately from the grid index i, because unticked
                    ' rows are skipped. With grid rows 0 and 2 ticked, they land in dtSMS rows 0
                    ' and 1. Grid columns read: 0 tick box, 2 admission number, 4 name, 5 guardian
                    ' name, 6 mobile number.
                    Dim memIdx As Integer = 0
                    For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                        If dgvTrialMarkEntryRpt(0, i).Value = True Then
                            dtSMS.Rows.Add()
                            dtSMS.Rows(memIdx)("AdmissionNo") = dgvTrialMarkEntryRpt(2, i).Value
                            dtSMS.Rows(memIdx)("Name") = dgvTrialMarkEntryRpt(4, i).Value
                            dtSMS.Rows(memIdx)("GName") = dgvTrialMarkEntryRpt(5, i).Value

                            ' ScoreSheet and SMS start empty, MobCount at 1, and MsgLen and
                            ' MsgCount at 0. btnSend_Click totals MsgCount only after contentFill
                            ' has run.
                            dtSMS.Rows(memIdx)("ScoreSheet") = ""
                            dtSMS.Rows(memIdx)("Division") = CboDivison.Text
                            dtSMS.Rows(memIdx)("Term") = cboTerm.Text
                            dtSMS.Rows(memIdx)("SMS") = ""
                            dtSMS.Rows(memIdx)("MobCount") = 1
                            dtSMS.Rows(memIdx)("MobNo") = dgvTrialMarkEntryRpt(6, i).Value
                            dtSMS.Rows(memIdx)("MsgLen") = 0
                            dtSMS.Rows(memIdx)("MsgCount") = 0
                            memIdx = memIdx + 1

                            If StudStr = String.Empty Then
                                StudStr = dgvTrialMarkEntryRpt(2, i).Value
                            Else
                                StudStr = StudStr + ("," & dgvTrialMarkEntryRpt(2, i).Value)
                            End If

                        End If
                    Next


                    ' Restores the format last saved after a send. With no stored value, or a
                    ' stored ID that selects nothing, the combo falls back to -99999.
                    ' smsformatSelection is called explicitly because
                    ' cmbFormat_SelectedIndexChanged ignores changes made while cmbFormat lacks
                    ' focus.
                    Dim SelCustFormatID As String = getFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", conReg, Nothing)
                    If SelCustFormatID Is Nothing Then
                        cmbFormat.SelectedValue = -99999
                    Else
                        cmbFormat.SelectedValue = SelCustFormatID
                        smsformatSelection()
                    End If

                    If cmbFormat.SelectedValue = Nothing Then
                        cmbFormat.SelectedValue = -99999
                    End If
                    cmbFormat.Focus()

                    Call membCount()

                    ' StrGrade "B" allows only the grade option, so percentage and score are
                    ' unticked and locked. Setting any of these Checked values from code fires its
                    ' CheckedChanged handler, which rewrites SHOW_SCORESHEET and rebuilds the
                    ' score sheet and message text.
                    If StrGrade = "B" Then
                        chkGradeForSms.Checked = True
                        ChkPerentage.Checked = False
                        chkScore.Checked = False

                        ChkPerentage.Enabled = False
                        chkScore.Enabled = False
                    Else
                        ChkPerentage.Enabled = True
                        chkScore.Enabled = True
                        ' SHOW_SCORESHEET holds the letters S, P and G for score, percentage and
                        ' grade. A missing or empty value is saved as empty and read again before
                        ' the Contains tests below. Example: stored "SG" ticks chkScore and
                        ' chkGradeForSms and unticks ChkPerentage. Each change fires a handler
                        ' that re-saves from the boxes' current state. The letters were captured
                        ' in rSoorSheet first, so once all three boxes are set, the saved value
                        ' equals what was read.
                        Dim rSoorSheet = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg, Nothing)
                        If rSoorSheet = Nothing Then
                            Call SaveFormSettings(Me.Name, "SHOW_SCORESHEET", "", conReg, Nothing)
                            rSoorSheet = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg, Nothing)
                        End If

                        If rSoorSheet.Contains("S") = True Then
                            chkScore.Checked = True
                        Else
                            chkScore.Checked = False
                        End If

                        If rSoorSheet.Contains("P") = True Then
                            ChkPerentage.Checked = True
                        Else
                            ChkPerentage.Checked = False
                        End If

                        If rSoorSheet.Contains("G") = True Then
                            chkGradeForSms.Checked = True
                        Else
                            chkGradeForSms.Checked = False
                        End If

                    End If

                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while the user is on cmbFormat. SelectedValue assignments from code in
    ''' btnSMS_Click and tblFormatSettings_Click therefore do not rebuild the message; those paths
    ''' decide for themselves whether to call smsformatSelection.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFormat.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cmbFormat" Then
                    smsformatSelection()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' While rtxtSMSContent is enabled, the preview is rebuilt as fStr, the typed text and eStr
    ''' joined by single spaces. With fStr "A" and eStr "B", typing "x" gives "A x B". strReplace
    ''' keeps the bare typed text. With no format selected and only blanks typed, the preview is
    ''' cleared instead.
    ''' </summary>
    Private Sub rtxtSMSContent_TextChanged(sender As Object, e As EventArgs) Handles rtxtSMSContent.TextChanged
        Try

            If rtxtSMSContent.Enabled = True Then
                rtxtSMS.Text = fStr + " " + rtxtSMSContent.Text + " " + eStr
                strReplace = rtxtSMSContent.Text
                If cmbFormat.SelectedIndex = -1 And Trim(rtxtSMSContent.Text) = "" Then
                    rtxtSMS.Clear()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub

    ''' <summary>
    ''' Closes the SMS panel without sending and unlocks the same controls btnSMS_Click locked,
    ''' reapplying the RdnBoth rule for btnSMS.
    ''' </summary>
    Private Sub btnSendCancel_Click(sender As Object, e As EventArgs) Handles btnSendCancel.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            tbSendSms.Visible = False

            smsTabRefresh()

            ' enabling disabled controls
            uEnableControls(True, _
                            cboCourse, _
                            CboDivison, _
                            cboTerm, _
                            chkAdmission, _
                            cboSubject, _
                            btnPrint, _
                            btnView, _
                            dgvTrialMarkEntryRpt, _
                            chkSelectAll, _
                            btnSMS,
                            RdnBoth, RdnPromotional, RdnTerm)

            btnSMS.Enabled = IIf(RdnBoth.Checked, False, True)

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to nextContact; failures are only reported through errorTrap, as in btnPrev_Click.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            nextContact()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        Try
            prevContact()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Sends only when chkSMS is ticked and both isValidSMS and isSendable pass. The log w is
    ''' opened after those checks and closed on each exit branch below, including the catch.
    ''' </summary>
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Try
            If chkSMS.Checked = True Then

                If isValidSMS() Then
                    If isSendable() Then

                        Me.Cursor = Cursors.WaitCursor

                        sendSMS = True
                        w = OpenLogFile()

                        Dim hdr As String = " Send Date & Time         Mobile         Name                                   Send Status           Message "
                        LogWriteHeading(hdr, w)

                        ' cntCont and totMsgCnt are reset before contentFill. totMsgCnt then
                        ' becomes the sum of MsgCount over all dtSMS rows.
                        cntCont = 0
                        totMsgCnt = 0
                        contentFill()

                        For k As Integer = 0 To dtSMS.Rows.Count - 1
                            totMsgCnt += dtSMS.Rows(k)("MsgCount")
                        Next

                        cntCont = 0
                        sendSMS = True

                        ' Example: with a balance of 50, 80 messages asks for confirmation and 30
                        ' messages are sent at once. A balance of 0 sends nothing and reports the
                        ' balance.
                        If clsSMSPack.smsBal <> 0 Then
                            If totMsgCnt > clsSMSPack.smsBal Then
                                ' The prompt offers to send smsBal messages. On Yes, sendMsg runs,
                                ' SendSmsCount is reported against the dtSMS row count, and the
                                ' format is saved to LAST_SEND_SMSFORMAT for the next
                                ' btnSMS_Click. Declining closes the log and sends nothing.
                                If MessageBox.Show("Your SMS balance is " + CStr(clsSMSPack.smsBal) + ".You are attempting to send " + CStr(totMsgCnt) + " messages.Do you want to send " + CStr(clsSMSPack.smsBal) + " SMS ?", Me.Name, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                                    sendMsg()
                                    msgSend = 0
                                    sendSMS = False
                                    w.Close()
                                    Me.Cursor = Cursors.Default
                                    TotalSmsCount = dtSMS.Rows.Count
                                    uMsgE("Message has been sent to " + CStr(SendSmsCount) + " out of " + CStr(TotalSmsCount) + " number(s).")

                                    ' Updating Send Format.
                                    SaveFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg, Nothing)
                                    smsTabRefresh()

                                Else
                                    w.Close()
                                    uMsgI("Message not send.")
                                End If
                            Else
                                ' Within balance: the same completion steps as the confirmed
                                ' branch. It resets msgSend and sendSMS, closes the log, reports,
                                ' saves the format and refreshes the panel.
                                sendMsg()
                                msgSend = 0
                                sendSMS = False
                                w.Close()
                                Me.Cursor = Cursors.Default
                                TotalSmsCount = dtSMS.Rows.Count
                                uMsgE("Message has been sent to " + CStr(SendSmsCount) + " out of " + CStr(TotalSmsCount) + " number(s).")

                                'Updating Send Format.
                                SaveFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg, Nothing)
                                smsTabRefresh()

                            End If

                        Else
                            w.Close()
                            uMsgI("Your SMS balance is " + CStr(clsSMSPack.smsBal) + ".Message not send.")
                        End If

                    End If

                    ' Restores the cursor on paths that did not already, such as declining the
                    ' prompt, a zero balance or isSendable failing.
                    Me.Cursor = Cursors.Default
                End If

            End If
        Catch ex As Exception
            If w IsNot Nothing Then w.Close()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The three option boxes share one rule. Rebuild the flag string from all three boxes in S, P,
    ''' G order, save it to SHOW_SCORESHEET, then refresh with fillScoreSheet and fillSMS from row
    ''' 0. With score and grade ticked, the saved value is "SG". btnSMS_Click reads the letters with
    ''' Contains, so their order does not matter there.
    ''' </summary>
    Private Sub ChkPerentage_CheckedChanged(sender As Object, e As EventArgs) Handles ChkPerentage.CheckedChanged
        Try
            Dim CString As String = ""

            If chkScore.Checked Then
                CString = CString & "S"
            End If

            If ChkPerentage.Checked Then
                CString = CString & "P"
            End If

            If chkGradeForSms.Checked Then
                CString = CString & "G"
            End If

            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", CString, conReg, Nothing)

            fillScoreSheet()
            fillSMS(0, dtSMS)

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same flag rebuild as ChkPerentage_CheckedChanged. The three handlers read all three boxes,
    ''' so whichever box changes last saves the full state.
    ''' </summary>
    Private Sub chkScore_CheckedChanged(sender As Object, e As EventArgs) Handles chkScore.CheckedChanged
        Try

            Dim CString As String = ""

            If chkScore.Checked Then
                CString = CString & "S"
            End If

            If ChkPerentage.Checked Then
                CString = CString & "P"
            End If

            If chkGradeForSms.Checked Then
                CString = CString & "G"
            End If

            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", CString, conReg, Nothing)

            fillScoreSheet()
            fillSMS(0, dtSMS)

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Third copy of the flag rebuild, run for the grade box, including when btnSMS_Click sets it
    ''' from code.
    ''' </summary>
    Private Sub chkGradeForSms_CheckedChanged(sender As Object, e As EventArgs) Handles chkGradeForSms.CheckedChanged
        Try

            Dim CString As String = ""

            If chkScore.Checked Then
                CString = CString & "S"
            End If

            If ChkPerentage.Checked Then
                CString = CString & "P"
            End If

            If chkGradeForSms.Checked Then
                CString = CString & "G"
            End If

            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", CString, conReg, Nothing)

            fillScoreSheet()
            fillSMS(0, dtSMS)

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' CommitEdit pushes the clicked tick box value into the cell before the rows are scanned;
    ''' until then the cell being edited still reports its old value. Any tick change discards dtSMS
    ''' and closes the SMS panel, so recipients are rebuilt only through btnSMS.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntryRpt.CellContentClick
        Try
            dgvTrialMarkEntryRpt.CommitEdit(DataGridViewDataErrorContexts.Commit)

            dtSMS.Rows.Clear()

            tbSendSms.Visible = False
            mobFlag = False
            mailFlag = False


            smsTabRefresh()

            ' enabling disabled controls
            uEnableControls(True, cboCourse, _
                            CboDivison, _
                            cboTerm, _
                            cboSubject, _
                             btnPrint, RdnPromotional, RdnTerm, RdnBoth, _
                            chkAdmission, _
                            btnView, dgvTrialMarkEntryRpt, chkSelectAll, btnSMS)

            btnSMS.Enabled = IIf(RdnBoth.Checked, False, True)

            ' iCtr becomes 1 at the first unticked row, so chkSelectAll ends ticked only when
            ' every row is ticked, or when the grid is empty. Setting it fires
            ' chkSelectAll_CheckedChanged. Because the grid, not chkSelectAll, holds focus, that
            ' handler's focus test keeps it from overwriting the rows.
            Dim iCtr As Integer = 0

            For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                If dgvTrialMarkEntryRpt(0, i).Value = False Then
                    iCtr = 1
                    Exit For
                End If
            Next
            If iCtr = 0 Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the user toggles chkSelectAll itself; changes made from code are ignored. It
    ''' closes the SMS panel like a grid click, then either ticks every row or unticks and deselects
    ''' every row.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "chkSelectAll" Then
                    tbSendSms.Visible = False

                    mobFlag = False
                    mailFlag = False


                    smsTabRefresh()


                    uEnableControls(True, cboCourse, _
                                    CboDivison, _
                                    cboTerm, _
                                    cboSubject, _
                                    chkAdmission, _
                                    RdnPromotional, RdnTerm, RdnBoth, _
                                    btnPrint, _
                                    btnView, dgvTrialMarkEntryRpt, btnSMS, chkSelectAll)




                    btnSMS.Enabled = IIf(RdnBoth.Checked, False, True)

                    If dgvTrialMarkEntryRpt.Rows.Count <> 0 Then
                        If chkSelectAll.Checked = True Then
                            For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                                dgvTrialMarkEntryRpt(0, i).Value = True
                            Next
                        Else
                            For i As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                                dgvTrialMarkEntryRpt(0, i).Value = False
                                dgvTrialMarkEntryRpt.Rows(i).Selected = False
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the preview length and the msgcount result. With no format selected, startStr keeps
    ''' the typed text without trailing spaces.
    ''' </summary>
    Private Sub rtxtSMS_TextChanged(sender As Object, e As EventArgs) Handles rtxtSMS.TextChanged
        Try
            Try
                lblMsgLength.Text = CStr(Len(rtxtSMS.Text))
                lblSMSCount.Text = CStr(msgcount())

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

    ''' <summary>
    ''' Serves both lnkSMSBal and LinkLabel1. The balance dialog opens only when
    ''' clsSMSPack.showSMSBalance returns True.
    ''' </summary>
    Private Sub lnkSMSBal_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkSMSBal.LinkClicked, LinkLabel1.LinkClicked
        Try
            If clsSMSPack.showSMSBalance() Then
                frmShowSMSBalance.ShowDialog()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Opens FrmCustomFormat over the SMS panel to edit formats, then refills cmbFormat and
    ''' reselects the previous format where it still exists.
    ''' </summary>
    Private Sub tblFormatSettings_Click(sender As Object, e As EventArgs) Handles tblFormatSettings.Click

        Me.Cursor = Cursors.WaitCursor
        If cmbFormat.DroppedDown = True Then
            cmbFormat.DroppedDown = False
        End If

        Try
            Dim dTypes As New ArrayList
            Dim dValues As New ArrayList

            ' Captured before the dialog so the same format can be reselected once cmbFormat is
            ' refilled. It is set to -1 afterwards.
            gSelCustomFormatID = cmbFormat.SelectedValue

            With FrmCustomFormat

                ' dTypes and dValues are paired by index: the first type goes with "Guardian Name"
                ' and the last with "Term". A new field needs an entry at the same position in
                ' both lists.
                dTypes.Add(CByte(9))
                dTypes.Add(CByte(10))
                dTypes.Add(CByte(11))
                dTypes.Add(CByte(30))
                dTypes.Add(CByte(31))

                ' In the Order
                dValues.Add("Guardian Name")       '9
                dValues.Add("Student Name")
                dValues.Add("ScoreSheet")
                dValues.Add("Division")
                dValues.Add("Term")

                .getContents(dTypes, dValues)

                .gSelCustomFormatID = cmbFormat.SelectedValue
                .rptFormName = Me.Name

                .StartPosition = FormStartPosition.Manual
                ' Me.Left and Me.Top are screen coordinates, so adding the panel offset places the
                ' dialog at the panel's position.
                FrmCustomFormat.Location = New Point(tbSendSms.Left + Me.Left, tbSendSms.Top + Me.Top)
                .ShowDialog()

                FrmCustomFormat.BringToFront()
                ' The old binding and items are dropped before ucboFillBySort reloads the
                ' CustomSMSFormat rows whose RptName matches this form, so formats added or
                ' removed in the dialog appear.
                cmbFormat.DataSource = Nothing
                cmbFormat.Items.Clear()


                ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName =' " + Me.Name + " '", cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)

                smsTabRefresh()

                cmbFormat.SelectedValue = gSelCustomFormatID

                gSelCustomFormatID = -1

                ' If the remembered format no longer exists, nothing is selected and the combo
                ' falls back to -99999, as in btnSMS_Click.
                If cmbFormat.SelectedValue = Nothing Then
                    cmbFormat.SelectedValue = -99999
                End If

            End With

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the SMS panel through smsTabRefresh and returns the caret to the message box.
    ''' </summary>
    Private Sub btnSmsTabRefresh_Click(sender As Object, e As EventArgs) Handles btnSmsTabRefresh.Click
        Try
            smsTabRefresh()
            rtxtSMS.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A radio's CheckedChanged fires both for the box being checked and for the one being cleared,
    ''' so switching report types runs two of these handlers. The checked radio is drawn bold. While
    ''' RdnBoth is checked, btnSMS stays disabled, matching the IIf checks elsewhere.
    ''' </summary>
    Private Sub RdnBoth_CheckedChanged(sender As Object, e As EventArgs) Handles RdnBoth.CheckedChanged
        If RdnBoth.Checked = True Then

            btnSMS.Enabled = False

            RdnBoth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Else
            btnSMS.Enabled = True

            RdnBoth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If

        initGrid()
        refreshGrid()
        ShowHeaders = False
        dt.Clear()


        refreshGrid()

    End Sub

    ''' <summary>
    ''' Same grid reset as the other filter handlers, for the consolidated option.
    ''' </summary>
    Private Sub chkConsolidated_CheckedChanged(sender As Object, e As EventArgs) Handles chkConsolidated.CheckedChanged
        Try
            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub frmTermPromotionRpt_Click(sender As Object, e As EventArgs) Handles Me.Click

    End Sub

    ''' <summary>
    ''' Enter continues the chain from chkConsolidated to RdnPromotional.
    ''' </summary>
    Private Sub chkConsolidated_KeyDown(sender As Object, e As KeyEventArgs) Handles chkConsolidated.KeyDown
        If e.KeyValue = Keys.Enter Then
            RdnPromotional.Focus()
        End If
    End Sub

    ''' <summary>
    ''' init runs before any focus move. Focus then goes to cboCourse, the start of the Enter chain.
    ''' </summary>
    Private Sub frmTermPromotionRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
            cboCourse.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter continues the chain to RdnTerm. refreshGrid runs on every key press here, not only on
    ''' Enter.
    ''' </summary>
    Private Sub RdnPromotional_KeyDown(sender As Object, e As KeyEventArgs) Handles RdnPromotional.KeyDown
        If e.KeyValue = Keys.Enter Then
            RdnTerm.Focus()
        End If

        refreshGrid()

    End Sub

    ''' <summary>
    ''' Same pattern as RdnPromotional_KeyDown, with Enter moving to RdnBoth.
    ''' </summary>
    Private Sub RdnTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles RdnTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            RdnBoth.Focus()
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Same pattern again, with Enter moving to chkAdmission, which leads on to btnView.
    ''' </summary>
    Private Sub RdnBoth_KeyDown(sender As Object, e As KeyEventArgs) Handles RdnBoth.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkAdmission.Focus()
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Bolds the checked radio and applies the full grid reset, as in RdnBoth_CheckedChanged.
    ''' </summary>
    Private Sub RdnPromotional_CheckedChanged(sender As Object, e As EventArgs) Handles RdnPromotional.CheckedChanged
        If RdnPromotional.Checked = True Then

            RdnPromotional.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)

        Else

            RdnPromotional.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If

        initGrid()
        refreshGrid()
        ShowHeaders = False
        dt.Clear()

        refreshGrid()

    End Sub

    ''' <summary>
    ''' Unlike the other two radios, only refreshGrid runs here. When switching from RdnPromotional
    ''' or RdnBoth, that radio's handler fires as it clears and performs initGrid and dt.Clear.
    ''' </summary>
    Private Sub RdnTerm_CheckedChanged(sender As Object, e As EventArgs) Handles RdnTerm.CheckedChanged
        If RdnTerm.Checked = True Then

            RdnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)

        Else

            RdnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If

        refreshGrid()
    End Sub


End Class
