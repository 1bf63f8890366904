' Runs the SMS side of the tabulation report. The user ticks students in dgvTrialMarkEntryRpt, and
' btnSMS_Click, after a password dialog, turns the ticked rows into dtSMS rows, locks the report
' controls and shows the tbSendSms tab. The format combo, the content box and the score,
' percentage and rank checkboxes then reshape the rtxtSMS preview. btnSend_Click opens a log,
' totals MsgCount over dtSMS, checks that total against clsSMSPack.smsBal and calls sendMsg.
' Cancelling, re-ticking the grid or using select-all hides the tab and re-enables the report
' controls, so dtSMS always has to be rebuilt by btnSMS before the next send.
Imports System.Data.SqlClient
Imports eSSOnline.Common

Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form
#Region "SMS Settings"

    ''' <summary>
    ''' Opens the send tab only when isValidSMSStud passes and the login dialog leaves pwdValid at
    ''' 1. It then builds dtSMS from every grid row whose tick column 0 is True and whose column 2
    ''' (used as AdmissionNo) is not Nothing. After that it restores the last format and the score,
    ''' percentage and rank choices.
    ''' </summary>
    Private Sub btnSMS_Click(sender As Object, e As EventArgs) Handles btnSMS.Click
        Try
            Dim sFormat As String
            Dim sTempMsg As String = String.Empty
            Dim iCount As Integer
            Dim dtTemp As New DataTable
            If isValidSMSStud() = True Then
                frmSMSUserLogin.ShowDialog()
                frmSMSUserLogin.BringToFront()

                chkSMS.Checked = True
                If frmSMSUserLogin.pwdValid = 1 Then
                    chkSMS.Checked = True
                    tbSendSms.Visible = True
                    uEnableControls(False, cboSection, cboCourse, CboDivison, cboTerm, chkSubjectwise, cboSubject, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll, btnSMS, rbnFemale, rbnAll, rbnMale, rbnCourse, rbnDivision, btnSelStudents, chkSelectAll, rbnTop, txtTop, rbnGreater, txtGreater, btnRefresh, btnClose, rbnAssess, rbnPeriAssess, rbnTerm)
                    tbSendSms.BringToFront()
                    rtxtSMS.Clear()
                    ' dtSMS is emptied here, so iCount (the index of the row just added) stays
                    ' equal to dtSMS.Rows.Count - 1 after each Add below.
                    dtSMS.Rows.Clear()
                    iCount = 0
                    For n As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                        If dgvTrialMarkEntryRpt.Item(0, n).Value = True And dgvTrialMarkEntryRpt.Item(2, n).Value IsNot Nothing Then
                            ' In subject-wise mode a student can appear on several grid rows, and
                            ' these are merged into one dtSMS row. Each repeat appends ",<column
                            ' 8>" to CourseSubjectId1 and uses Continue For so that iCount is not
                            ' advanced. For example, admission 101 ticked on rows with subject ids
                            ' 5 and 7 gives one row with CourseSubjectId1 "5,7".
                            If chkSubjectwise.Checked = True And ChkStudentswise.Checked = False Then
                                If dtSMS.Rows.Count > 0 Then
                                    Dim dRows() As DataRow = dtSMS.Select("AdmissionNo=" & dgvTrialMarkEntryRpt.Item(2, n).Value)
                                    If dRows.Count > 0 Then
                                        Dim IDX As Integer = dtSMS.Rows.IndexOf(dRows(0))
                                        Dim course As String = dRows(0).Item("CourseSubjectId1") & "," & dgvTrialMarkEntryRpt.Item(8, n).Value
                                        dtSMS.Rows(IDX).Item("CourseSubjectId1") = course
                                        Continue For
                                    Else
                                        dtSMS.Rows.Add()
                                        dtSMS.Rows.Item(iCount).Item("CourseSubjectId1") = dgvTrialMarkEntryRpt.Item(8, n).Value
                                    End If
                                Else
                                    dtSMS.Rows.Add()
                                    dtSMS.Rows.Item(iCount).Item("CourseSubjectId1") = dgvTrialMarkEntryRpt.Item(8, n).Value
                                End If

                            Else
                                ' Outside subject-wise mode, or when student-wise is also ticked,
                                ' every ticked grid row becomes its own dtSMS row with an empty
                                ' CourseSubjectId1.
                                dtSMS.Rows.Add()
                                dtSMS.Rows.Item(iCount).Item("CourseSubjectId1") = ""
                            End If
                            dtSMS.Rows.Item(iCount).Item("AdmissionNo") = dgvTrialMarkEntryRpt.Item(2, n).Value
                            dtSMS.Rows.Item(iCount).Item("Name") = dgvTrialMarkEntryRpt.Item(5, n).Value
                            dtSMS.Rows.Item(iCount).Item("GName") = dgvTrialMarkEntryRpt.Item(6, n).Value
                            dtSMS.Rows.Item(iCount).Item("ScoreSheet") = ""
                            dtSMS.Rows.Item(iCount).Item("Division") = dgvTrialMarkEntryRpt.Item(7, n).Value
                            dtSMS.Rows.Item(iCount).Item("Term") = cboTerm.Text
                            ' Evaluation takes the term text when the term option is chosen,
                            ' otherwise the assessment type text; Term is always the term text.
                            If rbnTerm.Checked = True Then
                                dtSMS.Rows.Item(iCount).Item("Evaluation") = cboTerm.Text
                            Else
                                dtSMS.Rows.Item(iCount).Item("Evaluation") = CboAssessType.Text
                            End If
                            dtSMS.Rows.Item(iCount).Item("SMS") = ""
                            ' btnSend_Click sums MsgCount after calling contentFill, so these zero
                            ' starting values are what the total sees unless contentFill changes
                            ' them.
                            dtSMS.Rows.Item(iCount).Item("MobCount") = 1
                            dtSMS.Rows.Item(iCount).Item("MsgLen") = 0
                            dtSMS.Rows.Item(iCount).Item("MsgCount") = 0
                            iCount = iCount + 1
                            If sTempMsg = String.Empty Then
                                sTempMsg = dgvTrialMarkEntryRpt.Item(3, n).Value
                            Else
                                sTempMsg = sTempMsg + ("," & dgvTrialMarkEntryRpt.Item(3, n).Value)
                            End If
                        End If
                    Next
                    ' Reselects the format saved by btnSend_Click under LAST_SEND_SMSFORMAT.
                    ' smsformatSelection is called directly because cmbFormat_SelectedIndexChanged
                    ' ignores changes made in code.
                    sFormat = getFormSettings(Name, "LAST_SEND_SMSFORMAT", conReg, Nothing)
                    If sFormat Is Nothing Then
                        cmbFormat.SelectedValue = -99999
                    Else
                        cmbFormat.SelectedValue = sFormat
                        smsformatSelection()
                    End If
                    ' A saved format that is no longer in the list leaves SelectedValue as
                    ' Nothing, so it falls back to the same -99999 value used when no setting
                    ' exists.
                    If cmbFormat.SelectedValue = Nothing Then
                        cmbFormat.SelectedValue = -99999
                    End If
                    cmbFormat.Focus()
                    membCount()
                    ' When StrGrade is "B", only rank can be shown, and the score and percentage
                    ' boxes are cleared and locked.
                    If StrGrade = "B" Then
                        chkRank.Checked = True
                        ChkPerentage.Checked = False
                        chkScore.Checked = False
                        ChkPerentage.Enabled = False
                        chkScore.Enabled = False
                    Else
                        ChkPerentage.Enabled = True
                        chkScore.Enabled = True
                        Dim objShow As Object = Nothing
                        ' SHOW_SCORESHEET holds letters S, P and G written by the three checkbox
                        ' handlers. A missing setting is saved as an empty string and read again,
                        ' so the Contains calls below run on a string.
                        objShow = getFormSettings(Name, "SHOW_SCORESHEET", conReg, Nothing)
                        If objShow = Nothing Then
                            SaveFormSettings(Name, "SHOW_SCORESHEET", "", conReg, Nothing)
                            objShow = getFormSettings(Name, "SHOW_SCORESHEET", conReg, Nothing)
                        End If
                        ' Changing Checked here raises the CheckedChanged handlers, and each of
                        ' them saves SHOW_SCORESHEET again and refills the score sheet and
                        ' preview.
                        If objShow.Contains("S") = True Then
                            chkScore.Checked = True
                        Else
                            chkScore.Checked = False
                        End If
                        If objShow.Contains("P") = True Then
                            ChkPerentage.Checked = True
                        Else
                            ChkPerentage.Checked = False
                        End If
                        If objShow.Contains("G") = True Then
                            chkRank.Checked = True
                        Else
                            chkRank.Checked = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reacts only when cmbFormat has focus, so the SelectedValue assignments made in code
    ''' elsewhere do not trigger smsformatSelection a second time.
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
    ''' While the content box is enabled, every edit rebuilds the preview as fStr, a space, the
    ''' content, a space and eStr, and keeps the raw content in strReplace.
    ''' </summary>
    Private Sub rtxtSMSContent_TextChanged(sender As Object, e As EventArgs) Handles rtxtSMSContent.TextChanged
        Try
            If rtxtSMSContent.Enabled = True Then
                rtxtSMS.Text = fStr + " " + rtxtSMSContent.Text + " " + eStr
                strReplace = rtxtSMSContent.Text
                ' With no format selected and blank content, the preview is cleared instead of
                ' being left holding only the joining spaces.
                If cmbFormat.SelectedIndex = -1 And Trim(rtxtSMSContent.Text) = "" Then rtxtSMS.Clear()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the send tab, re-enables the report controls and then reapplies the enabling that
    ''' depends on the current course, division and subject choices.
    ''' </summary>
    Private Sub btnSendCancel_Click(sender As Object, e As EventArgs) Handles btnSendCancel.Click
        Try
            Cursor = Cursors.WaitCursor
            tbSendSms.Visible = False
            smsTabRefresh()
            uEnableControls(True, cboSection, cboCourse, CboDivison, cboTerm, chkSubjectwise, cboSubject, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll, btnSMS, rbnFemale, rbnAll, rbnMale, btnSelStudents, btnRefresh, btnClose)
            ' -9999 in these combos is compared as a selection value; the course check only ever
            ' disables student-wise and never enables it.
            If cboCourse.SelectedValue = -9999 Then
                ChkStudentswise.Enabled = False
            End If
            If CboDivison.SelectedValue = -9999 Then
                rbnDivision.Enabled = True
                rbnCourse.Enabled = True
            Else
                rbnDivision.Enabled = False
                rbnCourse.Enabled = False
            End If
            ' With a specific subject chosen, the subject-wise, student-wise and promotion options
            ' are all locked; with -9999 only subject-wise and promotion are unlocked.
            If cboSubject.SelectedValue = -9999 Then
                chkSubjectwise.Enabled = True
                ChkPromotionBased.Enabled = True
            Else
                chkSubjectwise.Enabled = False
                ChkStudentswise.Enabled = False
                ChkPromotionBased.Enabled = False
            End If
            rbnGreater.Enabled = True
            rbnTop.Enabled = True
            ' Only the text box that belongs to the checked option is re-enabled, so the other one
            ' keeps whatever state it had.
            If rbnTop.Checked = True Then
                txtTop.Enabled = True
            End If
            If rbnGreater.Checked = True Then
                txtGreater.Enabled = True
            End If
            rbnAssess.Enabled = True
            rbnPeriAssess.Enabled = True
            rbnTerm.Enabled = True
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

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
    ''' Sends only when chkSMS is ticked and isValidSMS and isSendable both pass. The log writer w
    ''' is opened and given its heading before the balance check, so each branch below has to close
    ''' it.
    ''' </summary>
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Try
            If chkSMS.Checked = True Then
                If isValidSMS() = True Then
                    If isSendable() Then
                        Cursor = Cursors.WaitCursor
                        sendSMS = True
                        w = OpenLogFile()
                        Dim sHeading As String = " Send Date & Time         Mobile         Name                                   Send Status           Message "
                        LogWriteHeading(sHeading, w)
                        cntCont = 0
                        totMsgCnt = 0
                        contentFill()
                        ' The total counts messages (MsgCount), not recipients, so a student whose
                        ' text spans two messages adds 2.
                        For n As Integer = 0 To dtSMS.Rows.Count - 1
                            totMsgCnt = totMsgCnt + dtSMS.Rows.Item(n).Item("MsgCount")
                        Next
                        cntCont = 0
                        sendSMS = True
                        ' A zero balance stops the send. A balance smaller than the total asks
                        ' before sending: for example, with smsBal 50 and totMsgCnt 80, the prompt
                        ' offers to send 50.
                        If clsSMSPack.smsBal <> 0 Then
                            If totMsgCnt > clsSMSPack.smsBal Then
                                Dim decision As Integer = MessageBox.Show("Your SMS balance is " & clsSMSPack.smsBal & ".You are attempting to send " & totMsgCnt & " messages.Do you want to send " & clsSMSPack.smsBal & " SMS ?", Name, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                                If decision = vbYes Then
                                    sendMsg()
                                    msgSend = 0
                                    sendSMS = False
                                    w.Close()
                                    Cursor = Cursors.Default
                                    ' The result compares SendSmsCount with the dtSMS row count,
                                    ' which is one per recipient student rather than per message.
                                    TotalSmsCount = dtSMS.Rows.Count
                                    uMsgE("Message has been sent to " + CStr(SendSmsCount) + " out of " + CStr(TotalSmsCount) + " number(s).")
                                    ' Saving the chosen format lets btnSMS_Click reselect it next
                                    ' time the tab opens.
                                    SaveFormSettings(Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg, Nothing)
                                    smsTabRefresh()
                                Else
                                    w.Close()
                                    uMsgI("Message not send.")
                                End If
                            Else
                                sendMsg()
                                msgSend = 0
                                sendSMS = False
                                w.Close()
                                Cursor = Cursors.Default
                                TotalSmsCount = dtSMS.Rows.Count
                                uMsgE("Message has been sent to " + CStr(SendSmsCount) + " out of " + CStr(TotalSmsCount) + " number(s).")
                                SaveFormSettings(Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg, Nothing)
                                smsTabRefresh()
                            End If
                        Else
                            w.Close()
                            uMsgI("Your SMS balance is " & clsSMSPack.smsBal & ".Message not send.")
                        End If
                    End If
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ' w may not have been opened if the failure came before OpenLogFile, hence the Nothing
            ' check.
            If w IsNot Nothing Then w.Close()
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' All three checkbox handlers rebuild the setting in the fixed order S, P, G, so for example
    ''' score plus rank is stored as "SG". Each then refills the score sheet and calls fillSMS(0,
    ''' dtSMS) to redo the preview.
    ''' </summary>
    Private Sub ChkPerentage_CheckedChanged(sender As Object, e As EventArgs) Handles ChkPerentage.CheckedChanged
        Try
            Dim sFormat As String = ""
            If chkScore.Checked = True Then sFormat = sFormat + "S"
            If ChkPerentage.Checked = True Then sFormat = sFormat + "P"
            If chkRank.Checked = True Then sFormat = sFormat + "G"
            SaveFormSettings(Name, "SHOW_SCORESHEET", sFormat, conReg, Nothing)
            fillScoreSheet()
            fillSMS(0, dtSMS)
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkScore_CheckedChanged(sender As Object, e As EventArgs) Handles chkScore.CheckedChanged
        Try
            Dim sFormat As String = ""
            If chkScore.Checked = True Then sFormat = sFormat + "S"
            If ChkPerentage.Checked = True Then sFormat = sFormat + "P"
            If chkRank.Checked = True Then sFormat = sFormat + "G"
            SaveFormSettings(Name, "SHOW_SCORESHEET", sFormat, conReg, Nothing)
            fillScoreSheet()
            fillSMS(0, dtSMS)
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkGradeForSms_CheckedChanged(sender As Object, e As EventArgs) Handles chkRank.CheckedChanged
        Try
            Dim sFormat As String = ""
            If chkScore.Checked = True Then sFormat = sFormat + "S"
            If ChkPerentage.Checked = True Then sFormat = sFormat + "P"
            If chkRank.Checked = True Then sFormat = sFormat + "G"
            SaveFormSettings(Name, "SHOW_SCORESHEET", sFormat, conReg, Nothing)
            fillScoreSheet()
            fillSMS(0, dtSMS)
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' CommitEdit pushes the pending checkbox edit into the cell first, so the loop below reads the
    ''' new tick state. Any change of selection throws away dtSMS and hides the tab, forcing btnSMS
    ''' to rebuild it.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTrialMarkEntryRpt.CellContentClick
        Try
            dgvTrialMarkEntryRpt.CommitEdit(DataGridViewDataErrorContexts.Commit)
            dtSMS.Rows.Clear()
            tbSendSms.Visible = False
            mobFlag = False
            mailFlag = False
            smsTabRefresh()
            uEnableControls(True, cboCourse, CboDivison, cboTerm, cboSubject, btnPrint, rbnAll, rbnMale, rbnFemale, btnView, dgvTrialMarkEntryRpt, chkSelectAll, btnSMS)
            Dim flag As Integer = 0
            ' Select-all ends up checked only when every row with a column 2 value is ticked; rows
            ' without one are ignored. Setting it here does not run its handler's body, because
            ' the grid, not chkSelectAll, is the active control.
            For n As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                If dgvTrialMarkEntryRpt.Item(2, n).Value IsNot Nothing Then
                    If dgvTrialMarkEntryRpt.Item(0, n).Value = False Then
                        flag = 1
                        Exit For
                    End If

                End If
            Next
            If flag = 0 Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the user toggles the box, not when the grid handler sets it. Ticking marks
    ''' only rows that have a column 2 value, while unticking clears every row and also drops the
    ''' row selection.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "chkSelectAll" Then
                    tbSendSms.Visible = False
                    mobFlag = False
                    mailFlag = False
                    smsTabRefresh()
                    uEnableControls(True, cboCourse, CboDivison, cboTerm, cboSubject, chkSubjectwise, rbnAll, rbnMale, rbnFemale, btnPrint, btnView, dgvTrialMarkEntryRpt, btnSMS, chkSelectAll)
                    If dgvTrialMarkEntryRpt.Rows.Count <> 0 Then
                        If chkSelectAll.Checked = True Then
                            For n As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                                If dgvTrialMarkEntryRpt.Item(2, n).Value IsNot Nothing Then
                                    dgvTrialMarkEntryRpt.Item(0, n).Value = True
                                End If
                            Next
                        Else
                            For n As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                                dgvTrialMarkEntryRpt.Item(0, n).Value = False
                                dgvTrialMarkEntryRpt.Rows(n).Selected = False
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
    ''' Updates the length and message-count labels on every preview change. When no format is
    ''' selected, startStr keeps the right-trimmed preview text.
    ''' </summary>
    Private Sub rtxtSMS_TextChanged(sender As Object, e As EventArgs) Handles rtxtSMS.TextChanged
        Try
            Try
                lblMsgLength.Text = Len(rtxtSMS.Text)


                lblSMSCount.Text = msgcount()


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
    ''' Serves two link labels, and the balance dialog opens only when showSMSBalance returns True.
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
    ''' Opens the custom format editor over the send tab with a fixed list of hidden indexes and
    ''' custom field names. It then reloads cmbFormat from the CustomSMSFormat rows for this form's
    ''' name and tries to keep the previous selection.
    ''' </summary>
    Private Sub tblFormatSettings_Click(sender As Object, e As EventArgs) Handles tblFormatSettings.Click
        Cursor = Cursors.WaitCursor
        If cmbFormat.DroppedDown Then cmbFormat.DroppedDown = False
        Try
            Dim cArrHide As New ArrayList
            Dim cArrCust As New ArrayList
            ' The current format is kept in gSelCustomFormatID before the dialog and restored
            ' after the reload, then reset to -1.
            gSelCustomFormatID = cmbFormat.SelectedValue
            With FrmCustomFormat
                cArrHide.Add(9) : cArrHide.Add(10) : cArrHide.Add(11)
                cArrHide.Add(30) : cArrHide.Add(31) : cArrHide.Add(32)

                cArrCust.Add("Guardian Name") : cArrCust.Add("Student Name")
                cArrCust.Add("ScoreSheet") : cArrCust.Add("Division")
                cArrCust.Add("Term") : cArrCust.Add("Evaluation")
                .getContents(cArrHide, cArrCust)
                .gSelCustomFormatID = cmbFormat.SelectedValue
                .rptFormName = Name
                .StartPosition = FormStartPosition.Manual
                FrmCustomFormat.Location = New Point(tbSendSms.Left + Me.Left, tbSendSms.Top + Me.Top)
                .ShowDialog()
                FrmCustomFormat.BringToFront()
            End With
            ' DataSource must be cleared before Items.Clear, because a ComboBox does not allow its
            ' Items to be changed while it is data-bound.
            cmbFormat.DataSource = Nothing : cmbFormat.Items.Clear()
            ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName ='" & Name & "'", cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
            ' The tab is refreshed when the reload leaves a selection other than -1 while
            ' gSelCustomFormatID holds -1.
            If cmbFormat.SelectedValue <> -1 And gSelCustomFormatID = -1 Then
                smsTabRefresh()
            End If
            cmbFormat.SelectedValue = gSelCustomFormatID
            gSelCustomFormatID = -1
            ' If the restored id no longer exists, SelectedValue becomes Nothing and falls back to
            ' -99999, as in btnSMS_Click.
            If cmbFormat.SelectedValue = Nothing Then
                cmbFormat.SelectedValue = -99999
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the send tab and returns focus to the preview box.
    ''' </summary>
    Private Sub btnSmsTabRefresh_Click(sender As Object, e As EventArgs) Handles btnSmsTabRefresh.Click
        Try
            smsTabRefresh()
            rtxtSMS.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

#End Region
    ''' <summary>
    ''' Only becoming checked rebuilds the grid; unchecking just restores the regular font.
    ''' </summary>
    Private Sub rbnFemale_CheckedChanged(sender As Object, e As EventArgs) Handles rbnFemale.CheckedChanged
        If rbnFemale.Checked Then
            rbnFemale.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            initGrid()
            refreshGrid()
        Else
            rbnFemale.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Enter (key value 13) moves focus along All, Male, Female and then View.
    ''' </summary>
    Private Sub rbnAll_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnAll.KeyDown
        If e.KeyValue = 13 Then
            rbnMale.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Handles only user changes. It refills course, division, term and subject in that order,
    ''' resets the grid and then clears dt and ShowHeaders.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboSection" Then
                    Cursor = Cursors.WaitCursor
                    fillCourse()
                    fillDivision()
                    fillTerm()
                    fillSubject()
                    initGrid()
                    refreshGrid()
                    dt.Clear()
                    ShowHeaders = False
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbnMale_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnMale.KeyDown
        If e.KeyValue = 13 Then
            rbnFemale.Focus()
        End If
    End Sub

    Private Sub rbnFemale_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnFemale.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub
End Class
