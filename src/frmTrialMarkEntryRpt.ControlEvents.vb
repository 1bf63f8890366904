' Handles the events of the trial mark entry report form: option check boxes reset the grid and
' result table, Enter-key handlers move focus through the filter controls, and a set of handlers
' sends SMS messages to selected students. The option handlers run initGrid, refreshGrid,
' ShowHeaders = False and dt.Clear in that order, and most then disable Print. The SMS steps are
' ordered: btnSMS_Click fills dtSMS from the checked grid rows and opens the tbSendSms panel,
' cmbFormat and rtxtSMSContent shape the message, btnSend_Click checks the balance, sends and
' logs, and btnSendCancel_Click closes the panel. Most handlers pass any exception message to
' errorTrap with the tag "Item".
#Region "Imports"
#End Region

Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

#Region "Form Events"

    ''' <summary>
    ''' Repaints a strip at the top of the grid's display area while scrolling. Without this, the
    ''' column header area may keep stale drawing after a scroll.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_Scroll(sender As Object, e As System.Windows.Forms.ScrollEventArgs) Handles dgvTrialMarkEntryRpt.Scroll
        Try
            Dim Rectangle As Rectangle = Me.dgvTrialMarkEntryRpt.DisplayRectangle
            ' The strip is a quarter of the header height, rounded by CInt to the nearest even
            ' integer on a tie: a 40-pixel header gives 10, and a 42-pixel header gives 10.5,
            ' which rounds to 10.
            Rectangle.Height = CInt(Me.dgvTrialMarkEntryRpt.ColumnHeadersHeight / 4)
            Me.dgvTrialMarkEntryRpt.Invalidate(Rectangle)

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Printing runs only when isValidView accepts the current selections; otherwise nothing
    ''' happens.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As System.EventArgs) Handles btnPrint.Click
        Try
            If isValidView() Then
                viewPrint()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Any change to this option discards the shown result: the grid is rebuilt and emptied,
    ''' headers are hidden and dt is cleared. Print is then disabled, so the old data can't be
    ''' printed under the new option.
    ''' </summary>
    Private Sub chkAdmission_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAdmission.CheckedChanged
        Try
            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()
            btnPrint.Enabled = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Grade and mark-only are mutually exclusive. Checking grade unchecks mark-only, which fires
    ''' chkMarkOnly_CheckedChanged and resets the grid a second time.
    ''' </summary>
    Private Sub chkGrade_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGrade.CheckedChanged
        Try
            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()
            If chkGrade.Checked = True Then
                chkMarkOnly.Checked = False
                ' Each of the three radio buttons keeps its current checked state. Only the
                ' Enabled flags below change, so the user's last choice comes back when grade is
                ' turned off.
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
                ' In grade mode the mark conversion choices are locked.
                rbnConToWeightage.Enabled = False
                rbnConvertToMaxMark.Enabled = False
                rbnActualMark.Enabled = False
                lblConvertMaxMark.Enabled = False
            Else
                ' Grade is off here, so the conversion radio buttons and their label become usable
                ' again with their earlier selection.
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
                rbnConvertToMaxMark.Enabled = True
                rbnConToWeightage.Enabled = True
                rbnActualMark.Enabled = True
                lblConvertMaxMark.Enabled = True
            End If
            btnPrint.Enabled = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Checking mark-only clears grade, and chkGrade_CheckedChanged then runs with grade off, which
    ''' re-enables the conversion radio buttons. Unlike the other option handlers, this one does not
    ''' change btnPrint itself.
    ''' </summary>
    Private Sub chkMarkOnly_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkMarkOnly.CheckedChanged
        Try
            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()
            If chkMarkOnly.Checked = True Then
                chkGrade.Checked = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' StrPromotion holds the check state as the text "YES" or "NO" for other code in the class to
    ''' read.
    ''' </summary>
    Private Sub chkPromotion_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPromotion.CheckedChanged
        Try
            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()
            If chkPromotion.Checked Then
                StrPromotion = "YES"
            Else
                StrPromotion = "NO"
            End If
            btnPrint.Enabled = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

#Region "Controls Events"

    ''' <summary>
    ''' The Enter handlers form a chain: course, division, subject, assessment, term, trial,
    ''' admission, grade. From there the chain goes to mark-only, then promotion, then the checked
    ''' conversion radio button, then View. cboPart also jumps to subject.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivison.Focus()
        End If
    End Sub

    Private Sub CboDivison_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboPart_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkAdmission.Focus()
        End If
    End Sub

    Private Sub chkAdmission_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles chkAdmission.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkGrade.Focus()
        End If
    End Sub

    ''' <summary>
    ''' With grade checked, mark-only and the conversion options don't apply, so Enter goes straight
    ''' to View.
    ''' </summary>
    Private Sub chkGrade_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles chkGrade.KeyDown
        If e.KeyValue = Keys.Enter Then
            If chkGrade.Checked Then
                btnView.Focus()
            Else
                chkMarkOnly.Focus()
            End If
        End If
    End Sub

    Private Sub chkMarkOnly_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles chkMarkOnly.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkPromotion.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Focus goes to whichever conversion radio button is checked. If none is checked, Enter leaves
    ''' focus where it is.
    ''' </summary>
    Private Sub chkPromotion_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles chkPromotion.KeyDown
        If e.KeyValue = Keys.Enter Then
            If rbnActualMark.Checked Then
                rbnActualMark.Focus()
            ElseIf rbnConToWeightage.Checked Then
                rbnConToWeightage.Focus()
            ElseIf rbnConvertToMaxMark.Checked Then
                rbnConvertToMaxMark.Focus()
            End If

        End If
    End Sub

    Private Sub rbnActualMark_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnActualMark.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

    Private Sub rbnConvertToMaxMark_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnConvertToMaxMark.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

    Private Sub rbnConToWeightage_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnConToWeightage.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

#End Region

#Region "SMS"
    ''' <summary>
    ''' Builds the SMS recipient list from the report grid and opens the send panel. This happens
    ''' only after isValidSMSStud passes and the SMS login dialog reports pwdValid = 1. The block
    ''' after the If runs in every case and restores the Enabled state of the conversion radio
    ''' buttons, their label and chkPromotion.
    ''' </summary>
    Private Sub btnSMS_Click(sender As System.Object, e As System.EventArgs) Handles btnSMS.Click
        Try
            Dim FileName As String = String.Empty
            Dim StrStandardsAcad As String
            Dim i As Integer
            Dim svDivision As String
            Dim strStudent As String


            Dim dtbl As DataTable
            Dim j As Integer

            If isValidSMSStud() = True Then
                ' ShowDialog is modal, so pwdValid is read only after the login form has closed.
                frmSMSUserLogin.ShowDialog()
                frmSMSUserLogin.BringToFront()
                ' chkSMS is set before the login result is checked, so it is True even when the
                ' login fails. btnSend_Click only proceeds when chkSMS is checked.
                chkSMS.Checked = True

                If frmSMSUserLogin.pwdValid = 1 Then
                    tbSendSms.Visible = True
                    uEnableControls(False, cboAssessment, cboCourse, CboDivison, cboTerm, cboTrial, chkGrade, chkAdmission, cboSubject, cboPart, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll, btnSMS, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, lblConvertMaxMark)
                    tbSendSms.BringToFront()
                    rtxtSMS.Clear()
                    ' Previous recipients are removed so that j, the row index used below, starts
                    ' again at 0 and lines up with the rows added by dtSMS.Rows.Add.
                    dtSMS.Rows.Clear()


                    j = 0

                    ' CboDivison.Tag is placed directly inside the IN list, so it must already
                    ' hold a comma-separated list of division IDs. The rows come back ordered by
                    ' SlOrder.
                    dtbl = getDataTable("SELECT DivisionID, Description, SlOrder FROM  Divisions WHERE (DivisionID IN (" & CboDivison.Tag & ")) ORDER BY SlOrder", conSchool, Nothing)

                    For i = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                        ' A grid row whose check cell is read-only is treated as a division
                        ' heading. Its column 4 text up to the first "(" becomes the current
                        ' division for the student rows after it. For example, "VIII A (32)" gives
                        ' "VIII A ", which is trimmed further down.
                        If dgvTrialMarkEntryRpt.Rows(i).Cells(0).ReadOnly Then
                            svDivision = dgvTrialMarkEntryRpt.Item(4, i).Value
                            svDivision = Split(svDivision, "(")(0)
                        End If


                        ' When the selection covers exactly one division, its Description from the
                        ' Divisions table is used for every row, overriding any heading text.
                        If dtbl.Rows.Count = 1 Then
                            svDivision = dtbl.Rows(0).Item("Description")
                        End If



                        ' Only rows whose check cell holds True become recipients. Column 5 is
                        ' read as the admission number, column 4 as the name and column 6 as
                        ' GName.
                        If dgvTrialMarkEntryRpt.Item(0, i).Value = True Then
                            ' Rows.Add appends a new row at index j because the table was emptied
                            ' above and j counts the rows added so far.
                            dtSMS.Rows.Add()
                            dtSMS.Rows(j).Item("AdmissionNo") = dgvTrialMarkEntryRpt.Item(5, i).Value
                            strStudent = dgvTrialMarkEntryRpt.Item(4, i).Value
                            strStudent = strStudent.Trim()
                            dtSMS.Rows(j).Item("Name") = strStudent
                            dtSMS.Rows(j).Item("GName") = dgvTrialMarkEntryRpt.Item(6, i).Value
                            dtSMS.Rows(j).Item("ScoreSheet") = ""
                            dtSMS.Rows(j).Item("Assessment") = cboTrial.Text

                            ' svDivision is still Nothing if no heading row came before and there
                            ' is more than one division, so it is trimmed only when set.
                            If Not IsNothing(svDivision) Then
                                svDivision = svDivision.Trim()
                            End If
                            dtSMS.Rows(j).Item("Division") = svDivision
                            dtSMS.Rows(j).Item("SMS") = ""
                            ' Each recipient starts with one mobile number and empty message
                            ' counters. MsgLen and MsgCount are filled once the message text is
                            ' built.
                            dtSMS.Rows(j).Item("MobCount") = 1
                            dtSMS.Rows(j).Item("MsgLen") = 0
                            dtSMS.Rows(j).Item("MsgCount") = 0
                            j = j + 1

                            ' FileName collects the admission numbers of the checked rows,
                            ' separated by commas; for example, rows 101 and 102 give "101,102".
                            If FileName = String.Empty Then
                                FileName = dgvTrialMarkEntryRpt.Item(5, i).Value
                            Else
                                FileName += "," & dgvTrialMarkEntryRpt.Item(5, i).Value
                            End If


                        End If

                    Next

                    ' The format used for the last successful send is restored. If no setting
                    ' exists, the combo is set to -99999.
                    StrStandardsAcad = getFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", conReg, Nothing)
                    If StrStandardsAcad Is Nothing Then
                        cmbFormat.SelectedValue = -99999
                    Else
                        ' smsformatSelection is called directly because
                        ' cmbFormat_SelectedIndexChanged reacts only when cmbFormat is the active
                        ' control, and at this point focus is still on the SMS button.
                        cmbFormat.SelectedValue = StrStandardsAcad
                        smsformatSelection()
                    End If
                    ' If the saved value matches no item, SelectedValue stays Nothing and the
                    ' combo falls back to -99999.
                    If cmbFormat.SelectedValue = Nothing Then
                        cmbFormat.SelectedValue = -99999
                    End If
                    cmbFormat.Focus()
                    If FileName <> Nothing Then
                    End If

                    membCount()
                    ' In grade mode the message carries grades only: percentage and score are
                    ' cleared and locked.
                    If chkGrade.Checked Then
                        chkGradeForSms.Checked = True
                        ChkPerentage.Checked = False
                        chkScore.Checked = False
                        ChkPerentage.Enabled = False
                        chkScore.Enabled = False

                    Else
                        ChkPerentage.Enabled = True
                        chkScore.Enabled = True
                        Dim StrChkCheck As Object
                        ' SHOW_SCORESHEET is a string of letters: S checks score, P checks
                        ' percentage and G checks grade. For example, "SG" checks score and grade
                        ' but leaves percentage clear.
                        StrChkCheck = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg, Nothing)
                        ' A missing setting is first saved as an empty string and read again, so
                        ' the Contains calls below work on a string and all three boxes end up
                        ' unchecked.
                        If StrChkCheck = Nothing Then
                            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", "", conReg, Nothing)
                            StrChkCheck = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg, Nothing)

                        End If
                        If StrChkCheck.Contains("S") = True Then
                            chkScore.Checked = True
                        Else
                            chkScore.Checked = False

                        End If
                        If StrChkCheck.Contains("P") = True Then
                            ChkPerentage.Checked = True
                        Else
                            ChkPerentage.Checked = False

                        End If
                        If StrChkCheck.Contains("G") = True Then
                            chkGradeForSms.Checked = True
                        Else
                            chkGradeForSms.Checked = False

                        End If


                    End If


                End If

            End If
            If chkGrade.Checked = True Then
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
                ' chkPromotion is enabled only when the selected subject value is -9999 or -9998.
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
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Try
            ' smsformatSelection runs only for changes made while the user is on the combo.
            ' Changes made in code while focus is elsewhere are skipped, and btnSMS_Click calls
            ' smsformatSelection itself after setting the value.
            If IsNothing(ActiveControl) = False Then
                If ActiveControl.Name = "cmbFormat" Then
                   smsformatSelection()
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rtxtSMSContent_TextChanged(sender As System.Object, e As System.EventArgs) Handles rtxtSMSContent.TextChanged
        Try

            ' The preview in rtxtSMS is fStr, a space, the typed text, a space and eStr.
            ' strReplace keeps the typed text alone.
            If rtxtSMSContent.Enabled Then
                rtxtSMS.Text = fStr & " " & rtxtSMSContent.Text & " " & eStr
                strReplace = rtxtSMSContent.Text
                ' With no format selected and only blanks typed, the preview is cleared so it
                ' doesn't show only the surrounding fStr and eStr parts.
                If cmbFormat.SelectedIndex = -1 And Trim(rtxtSMSContent.Text) = "" Then
                    rtxtSMS.Clear()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the SMS panel, lets smsTabRefresh reset it and re-enables the report controls. The
    ''' block that follows then decides which conversion and promotion controls stay enabled, based
    ''' on grade mode and the selected subject.
    ''' </summary>
    Private Sub btnSendCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnSendCancel.Click
        Try
            Cursor = Cursors.WaitCursor
            tbSendSms.Visible = False
            smsTabRefresh()
            uEnableControls(True, cboAssessment, btnSMS, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, chkAdmission, chkGrade, cboPart, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, lblConvertMaxMark)
            Cursor = Cursors.Default
            If chkGrade.Checked = True Then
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
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' nextContact and prevContact step through the recipients; any error goes to errorTrap.
    ''' </summary>
    Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click
        Try
            nextContact()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPrev_Click(sender As System.Object, e As System.EventArgs) Handles btnPrev.Click
        Try
            prevContact()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Sending needs three checks in order: chkSMS is checked (set by btnSMS_Click), isValidSMS
    ''' passes and isSendable passes. The log file is opened only after all three pass.
    ''' </summary>
    Private Sub btnSend_Click(sender As System.Object, e As System.EventArgs) Handles btnSend.Click
        Try
            If chkSMS.Checked = True Then
                If isValidSMS() Then
                    If isSendable() Then
                        Me.Cursor = Cursors.WaitCursor
                        sendSMS = True
                        w = OpenLogFile()
                        ' The header's column spacing lays out the log as send time, mobile, name,
                        ' status and message.
                        Dim StrheadLog = " Send Date & Time         Mobile         Name                                   Send Status           Message "

                        LogWriteHeading(StrheadLog, w)

                        cntCont = 0
                        totMsgCnt = 0
                        ' contentFill must run before the total is taken, because the MsgCount
                        ' values summed below are read from dtSMS after it runs. For example,
                        ' three recipients with MsgCount 1, 2 and 1 give totMsgCnt = 4.
                        contentFill()
                        For i As Integer = 0 To dtSMS.Rows.Count - 1
                            totMsgCnt += dtSMS.Rows(i).Item("MsgCount")
                        Next
                        cntCont = 0
                        sendSMS = True

                        ' With a zero balance the log is closed and nothing is sent.
                        If clsSMSPack.smsBal = 0 Then
                            w.Close()
                            uMsgI("Your SMS balance is " & clsSMSPack.smsBal & ".Message not send.")
                        Else
                            ' When the total is more than the balance, the user is asked whether
                            ' to send up to the balance. For example, a balance of 3 against 4
                            ' messages asks about sending 3.
                            If totMsgCnt > clsSMSPack.smsBal Then
                                If MessageBox.Show("Your SMS balance is " & clsSMSPack.smsBal & ".You are attempting to send " & totMsgCnt & " messages.Do you want to send " & clsSMSPack.smsBal & " SMS ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

                                    sendMsg()
                                    msgSend = 0
                                    sendSMS = False
                                    w.Close()
                                    Me.Cursor = Cursors.Default
                                    ' The result message reports SendSmsCount against the number
                                    ' of dtSMS rows, not against the number of messages.
                                    TotalSmsCount = dtSMS.Rows.Count
                                    uMsgE("Message has been sent to " + CStr(SendSmsCount) + " out of " + CStr(TotalSmsCount) + " number(s).")

                                    ' The chosen format is saved only after a send, and
                                    ' btnSMS_Click restores it the next time the panel opens.
                                    SaveFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg, Nothing)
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
                                Me.Cursor = Cursors.Default
                                TotalSmsCount = dtSMS.Rows.Count
                                uMsgE("Message has been sent to " + CStr(SendSmsCount) + " out of " + CStr(TotalSmsCount) + " number(s).")

                                SaveFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg, Nothing)
                                smsTabRefresh()
                            End If

                        End If



                    End If
                    ' The cursor is reset here as well, because the wait cursor set above stays on
                    ' when isSendable fails.
                    Me.Cursor = Cursors.Default
                End If
            End If

            ' Runs whether or not anything was sent. It applies the grade-mode Enabled rules to
            ' the conversion controls, and chkPromotion is enabled only for subject -9999 or
            ' -9998.
            If chkGrade.Checked = True Then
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
        Catch ex As Exception
            ' The log writer is opened partway through the handler, so it is closed only if it was
            ' created, before the message goes to errorTrap.
            If w IsNot Nothing Then w.Close()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

End Class
