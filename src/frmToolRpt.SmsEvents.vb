' Handles the SMS side of the tool report form: bulk ticking of grid rows, Enter-key focus moves,
' building one SMS row per ticked student, choosing and editing message formats, composing the
' text and sending it. btnSMS_Click must run first. After a successful login it fills the shared
' table dtSMS from the grid, the selected combo boxes and a Students lookup, then opens the
' tbSendSms tab and locks the report controls. btnSend_Click reads dtSMS, checks the balance in
' clsSMSPack and writes to the log writer w. Cancel hides the tab and unlocks the controls. Format
' handling shares cmbFormat, the global gSelCustomFormatID, and the fStr/eStr/startStr strings
' that are used to compose rtxtSMS.
Imports System.IO
Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used as the title of the message box that asks to send a partial batch when the balance is
    ''' too low.
    ''' </summary>
    Private Const cnstFormCaption As String = "Tool Report "

    ''' <summary>
    ''' Handles the 'CheckedChanged' event of the 'chkSelectAll' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            ' The handler acts only when the user is working the checkbox itself. When code
            ' changes Checked and focus is elsewhere, ActiveControl is not chkSelectAll, so the
            ' grid's tick column is left untouched.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "chkSelectAll" Then
                    ' Column 0 of the grid holds each row's tick. Checking sets it on every row.
                    ' Unchecking clears it and also removes row selection, so no highlighted row
                    ' looks chosen.
                    If dgvToolMarkEntryRpt.Rows.Count <> 0 Then
                        If chkSelectAll.Checked = True Then
                            For row As Integer = 0 To dgvToolMarkEntryRpt.Rows.Count - 1 Step 1
                                dgvToolMarkEntryRpt.Item(0, row).Value = True
                            Next
                        Else
                            For row As Integer = 0 To dgvToolMarkEntryRpt.Rows.Count - 1 Step 1
                                dgvToolMarkEntryRpt.Item(0, row).Value = False
                                dgvToolMarkEntryRpt.Rows(row).Selected = False
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure is passed to errorTrap with the "Item" label, as in every other handler
            ' here, and nothing is rethrown.
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'KeyDown' event of the 'cboTrial' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboTrial_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        'On Key Enter Transfer the Focus to Admission CheckBox Of Control.
        If e.KeyValue = 13 Then
            ' KeyValue 13 is the Enter key. Enter moves focus from trial to admission, and from
            ' admission to View (see chkAdmission_KeyDown).
            chkAdmission.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Handles the 'KeyDown' event of the 'chkAdmission' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkAdmission_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkAdmission.KeyDown
        'On Key Enter Transfer the Focus to View Button of Control.
        If e.KeyValue = 13 Then
            ' Last step of the Enter-key chain, so the user can reach View without the mouse.
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Handles the 'Click' event of the 'btnSMS' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSMS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSMS.Click
        Try

            Dim strAdmission As String = String.Empty
            Dim strAdmissionNoActual As String = String.Empty
            Dim strFormat As String
            Dim dtSmsDataTable As New DataTable

            getParams("USA_ABSENT_CHARACTER", conReg, Nothing)


            'Check whether Atleast One Record is Selected or Not
            If isValidSMSStud() = False Then Exit Sub


            ' The login dialog is modal, so pwdValid is read only after the user closes it. A
            ' value of 1 is the only one that opens the SMS tab.
            frmSMSUserLogin.ShowDialog()
            frmSMSUserLogin.BringToFront()
            ' chkSMS is set here whether or not the login succeeds. btnSend_Click exits straight
            ' away while chkSMS is unchecked, so sending depends on this step having run.
            chkSMS.Checked = True
            If frmSMSUserLogin.pwdValid = 1 Then
                tbSendSms.Visible = True
                ' Report controls are disabled while the SMS tab is open. btnSendCancel_Click
                ' re-enables the same set.
                uEnableControls(False, cboAssessment, cboCourse, CboDivison, cboTerm, cboTrial, chkGrade, chkAdmission, cboSubject, cboPart, btnPrint, btnView, dgvToolMarkEntryRpt, chkSelectAll, btnSMS, cboPart, btnClose, btnRefresh)
                tbSendSms.BringToFront()
                rtxtSMS.Clear()

                ' dtSMS is rebuilt from scratch on every press. rowIndex tracks the next row to
                ' fill, because the grid index and the dtSMS index differ once unticked rows are
                ' skipped.
                dtSMS.Rows.Clear()
                Dim rowIndex As Integer = 0
                Dim columnIndex As Integer = 0
                ' The loop starts at grid row 2, so the first two grid rows are never turned into
                ' SMS rows, even when ticked.
                For row As Integer = 2 To dgvToolMarkEntryRpt.Rows.Count - 1 Step 1
                    If dgvToolMarkEntryRpt.Item(0, row).Value = True Then
                        strAdmissionNoActual = dgvToolMarkEntryRpt.Item(3, row).Value
                        ' Column 3 holds the admission number, and any double quote in it is
                        ' doubled before it is placed in the quoted SQL literal. The lookup is
                        ' also limited to the selected division. Row 0 of the result is read
                        ' below, so a ticked student with no match in Students raises an error
                        ' that ends in the catch block.
                        dtSmsDataTable = getDataTable("SELECT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.AdmissionNoActual, Students.GName, Students.GMobileno, Students.DivisionID FROM Students WHERE (((Students.AdmissionNoActual)=""" & Replace(strAdmissionNoActual, """", """""") & """) AND ((Students.DivisionID)=" & CboDivison.SelectedValue & "))", conSchool, Nothing)

                        ' The name and admission number come from the grid (columns 4 and 3). The
                        ' guardian name and internal AdmissionNo come from the Students row.
                        ' Division, term, evaluation and subject are the combo texts, the same for
                        ' every row.
                        dtSMS.Rows.Add()
                        dtSMS.Rows(rowIndex).Item("AdmissionNo") = dtSmsDataTable.Rows(0).Item("AdmissionNo")

                        dtSMS.Rows(rowIndex).Item("Name") = dgvToolMarkEntryRpt.Item(4, row).Value
                        dtSMS.Rows(rowIndex).Item("AdmissionNoActual") = dgvToolMarkEntryRpt.Item(3, row).Value
                        dtSMS.Rows(rowIndex).Item("GName") = dtSmsDataTable.Rows(0).Item("GName")
                        dtSMS.Rows(rowIndex).Item("Division") = CboDivison.Text
                        dtSMS.Rows(rowIndex).Item("Term") = cboTerm.Text
                        dtSMS.Rows(rowIndex).Item("Evaluation") = cboTrial.Text
                        dtSMS.Rows(rowIndex).Item("SubjectName") = cboSubject.Text
                        ' For Part 1, each pass of this loop overwrites columnIndex, so it ends as
                        ' countRow + (tool count − 1). For example, countRow 6 and 3 tools give 8,
                        ' and the mark, percentage and grade are then read from columns 9, 10 and
                        ' 11.
                        If cboPart.SelectedValue = gcnstPart1Id Then
                            For toolIndex As Integer = 0 To dtTool.Rows.Count - 1 Step 1
                                columnIndex = countRow + toolIndex
                            Next
                            ' Column 5 holds "A" for an absent student. An absent or empty mark is
                            ' stored as it stands. Any other mark gets the total and a trailing
                            ' comma, so 18 with tot 25 becomes "18/25,".
                            If dgvToolMarkEntryRpt.Item(5, row).Value.ToString = "A" Or dgvToolMarkEntryRpt.Item(columnIndex + 1, row).Value.ToString = "" Then
                                dtSMS.Rows(rowIndex).Item("Mark") = dgvToolMarkEntryRpt.Item(columnIndex + 1, row).Value
                            Else
                                dtSMS.Rows(rowIndex).Item("Mark") = dgvToolMarkEntryRpt.Item(columnIndex + 1, row).Value & "/" & (tot) & ","
                            End If
                            ' The comma endings on Mark and MarkinPer let these values be joined
                            ' one after another in the message.
                            dtSMS.Rows(rowIndex).Item("MarkinPer") = dgvToolMarkEntryRpt.Item(columnIndex + 2, row).Value & ","
                            dtSMS.Rows(rowIndex).Item("GradeName") = dgvToolMarkEntryRpt.Item(columnIndex + 3, row).Value
                        Else
                            ' In mark entry mode ("M"), each tool takes three grid columns.
                            ' columnIndex becomes countRow + 3 for the first tool and grows by 3
                            ' for each further tool: countRow 6 and 3 tools give 15. With no tools
                            ' it stays 0.
                            If entryMethod = "M" Then
                                columnIndex = 0
                                For toolIndex As Integer = 0 To dtTool.Rows.Count - 1 Step 1
                                    If columnIndex = 0 Then
                                        columnIndex = countRow + 3
                                    Else
                                        columnIndex = columnIndex + 3
                                    End If
                                Next
                                'If the Mark Has Absent(A) or empty Then
                                If dgvToolMarkEntryRpt.Item(5, row).Value = "A" Or dgvToolMarkEntryRpt.Item(columnIndex, row).Value = "" Then
                                    ' An absent or empty mark keeps only the slash. A real mark
                                    ' becomes "mark/MarkEntryMax," — for example, 7 with a maximum
                                    ' of 10 gives "7/10,".
                                    dtSMS.Rows(rowIndex).Item("Mark") = dgvToolMarkEntryRpt.Item(columnIndex, row).Value & "/"
                                Else
                                    'ElseIf the Mark Has Given Mark Then
                                    dtSMS.Rows(rowIndex).Item("Mark") = dgvToolMarkEntryRpt.Item(columnIndex, row).Value & "/" & MarkEntryMax & ","
                                End If
                                ' The grade sits three columns to the right of the mark column
                                ' found above.
                                dtSMS.Rows(rowIndex).Item("GradeName") = dgvToolMarkEntryRpt.Item(columnIndex + 3, row).Value
                            Else
                                ' In grade-only entry there is no mark. As in Part 1, columnIndex
                                ' ends at countRow + (tool count − 1), and the grade is read four
                                ' columns to the right.
                                For toolIndex As Integer = 0 To dtTool.Rows.Count - 1 Step 1
                                    columnIndex = countRow + toolIndex
                                Next
                                dtSMS.Rows(rowIndex).Item("GradeName") = dgvToolMarkEntryRpt.Item(columnIndex + 4, row).Value
                            End If
                        End If
                        ' ScoreSheet and SMS start empty, and the counters start at one mobile
                        ' number and zero message length and parts. They are filled in later,
                        ' during composition and sending.
                        dtSMS.Rows(rowIndex).Item("ScoreSheet") = ""
                        dtSMS.Rows(rowIndex).Item("SMS") = ""
                        dtSMS.Rows(rowIndex).Item("MobCount") = 1
                        dtSMS.Rows(rowIndex).Item("MsgLen") = 0
                        dtSMS.Rows(rowIndex).Item("MsgCount") = 0


                        ' strAdmission collects the internal admission numbers of the ticked
                        ' students as a comma-separated list, for example "12,15,31".
                        rowIndex += 1
                        If strAdmission = String.Empty Then
                            strAdmission = dtSmsDataTable.Rows(0).Item("AdmissionNo")
                        Else
                            strAdmission += "," & dtSmsDataTable.Rows(0).Item("AdmissionNo")
                        End If
                    End If
                Next

                'Check Setting to see Last Format Used
                strFormat = getFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", conReg, Nothing)
                ' The format last used for a successful send on this form is restored when it
                ' exists. smsformatSelection is called directly because the SelectedIndexChanged
                ' handler ignores changes made while cmbFormat is not the active control.
                If strFormat Is Nothing Then
                    cmbFormat.SelectedValue = -99999
                Else
                    cmbFormat.SelectedValue = strFormat
                    smsformatSelection()
                End If
                ' If the stored id no longer matches an item, SelectedValue reads Nothing, and the
                ' combo is set to the -99999 value instead.
                If cmbFormat.SelectedValue = Nothing Then
                    cmbFormat.SelectedValue = -99999
                End If
                cmbFormat.Focus()

                ' The label shows which fields the score sheet holds for each mode: mark only for
                ' Part 1, mark and grade in "M" entry, and grade only otherwise.
                If cboPart.SelectedValue = gcnstPart1Id Then
                    lblScoreSheet.Text = "Tool Name, Mark"
                ElseIf entryMethod = "M" Then
                    lblScoreSheet.Text = "Tool Name, Mark, Grade"
                Else
                    lblScoreSheet.Text = "Tool Name, Grade"
                End If

                'Count Membership
                membCount()

                'Check Setting to see whether already Scoresheet Checked or not
                If getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg, Nothing) = Nothing Then
                    ' When the setting does not exist yet, it is saved with an empty value, so
                    ' later reads find a stored entry.
                    SaveFormSettings(Me.Name, "SHOW_SCORESHEET", "", conReg, Nothing)
                    getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg, Nothing)
                End If
            End If

        Catch ex As Exception
            ' The cursor is reset before the error is shown, so a failure never leaves the wait
            ' cursor on.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'Click' event of the 'btnSendCancel' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSendCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendCancel.Click
        Try
            ' The wait cursor covers the tab reset and the re-enabling of the controls locked by
            ' btnSMS_Click.
            Me.Cursor = Cursors.WaitCursor
            tbSendSms.Visible = False
            ' smsTabRefresh runs while the tab is hidden, so the next btnSMS_Click opens a fresh
            ' tab.
            smsTabRefresh()
            uEnableControls(True, cboAssessment, btnSMS, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, chkAdmission, cboPart, btnPrint, btnView, dgvToolMarkEntryRpt, chkSelectAll, cboPart, btnClose, btnRefresh)
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'Click' event of the 'btnSmsTabRefresh' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSmsTabRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSmsTabRefresh.Click
        Try
            ' After the reset, focus goes to the message box so the user can start typing again.
            smsTabRefresh()

            rtxtSMS.Focus()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'Click' event of the 'tblFormatSettings' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tblFormatSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tblFormatSettings.Click
        Me.Cursor = Cursors.WaitCursor
        ' Any open drop-down list is closed before the modal format dialog appears over it.
        If cmbFormat.DroppedDown Then cmbFormat.DroppedDown = False
        Try

            Dim constantNames_Adv As ArrayList
            Dim dataObtains_Adv As ArrayList

            ' The selected format id is kept in the shared gSelCustomFormatID across the dialog,
            ' and later decides which item is reselected.
            gSelCustomFormatID = cmbFormat.SelectedValue

            ' Both lists are built in the same order with ten entries each, so the entry at any
            ' index in one list lines up with the entry at the same index in the other. They are
            ' handed to the dialog together.
            constantNames_Adv = New ArrayList()
            dataObtains_Adv = New ArrayList()

            With FrmCustomFormat

                'Contents for ComboBox
                constantNames_Adv.Add(CByte(9))
                constantNames_Adv.Add(CByte(10))
                constantNames_Adv.Add(CByte(11))
                constantNames_Adv.Add(CByte(30))
                constantNames_Adv.Add(CByte(31))
                constantNames_Adv.Add(CByte(32))
                constantNames_Adv.Add(CByte(33))
                constantNames_Adv.Add(CByte(34))
                constantNames_Adv.Add(CByte(35))
                constantNames_Adv.Add(CByte(36))

                dataObtains_Adv.Add("Guardian Name")
                dataObtains_Adv.Add("ScoreSheet")
                dataObtains_Adv.Add("Student Name")
                dataObtains_Adv.Add("Division")
                dataObtains_Adv.Add("Term")
                dataObtains_Adv.Add("Evaluation")
                dataObtains_Adv.Add("Subject")
                dataObtains_Adv.Add("Subject Total")
                dataObtains_Adv.Add("Subject Percentage")
                dataObtains_Adv.Add("Subject Grade")

                .getContents(constantNames_Adv, dataObtains_Adv)

                .gSelCustomFormatID = cmbFormat.SelectedValue
                .rptFormName = Me.Name
                .StartPosition = FormStartPosition.Manual
                ' The dialog is placed over the SMS tab's screen position by adding the tab's
                ' offset to the form's location.
                FrmCustomFormat.Location = New Point(tbSendSms.Left + Me.Left, tbSendSms.Top + Me.Top)
                .ShowDialog()
            End With
            FrmCustomFormat.BringToFront()

            ' The data source is cleared first, so the combo can be refilled with this form's
            ' saved formats, sorted ascending by column 2, to include any format added or renamed
            ' in the dialog.
            cmbFormat.DataSource = Nothing
            cmbFormat.Items.Clear()
            ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName = '" & Me.Name & "'", cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
            ' The SMS tab is reset only when the refilled combo has a value other than -1 and the
            ' shared id reads -1 after the dialog closes.
            If (cmbFormat.SelectedValue <> -1) And gSelCustomFormatID = -1 Then
                smsTabRefresh()
            End If

            ' The saved id is reselected. Then gSelCustomFormatID is set back to -1, so a stale id
            ' does not carry into the next time the dialog opens.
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
    ''' Handles the 'SelectedIndexChanged' event of the 'cmbFormat' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Try
            ' Like chkSelectAll, the format is applied only when the user changes the selection.
            ' Changes made in code (as in btnSMS_Click and tblFormatSettings_Click) call
            ' smsformatSelection themselves or skip it.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cmbFormat" Then
                    smsformatSelection()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'Click' event of the 'btnNext' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' Moves the preview to the next recipient. prevContact does the reverse.
            nextContact()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'Click' event of the 'btnPrev' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        Try
            prevContact()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'Click' event of the 'btnSend' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try
            ' Sending needs the state set by btnSMS_Click, which is the only place in this code
            ' that checks chkSMS.
            If chkSMS.Checked = False Then Exit Sub

            'Check whether General Settings Value is Valid Or Not before Sending any SMS.
            If (isValidSMS() = False) Then Exit Sub

            ' The cursor is reset here because isSendable may have changed it before returning
            ' False.
            If isSendable() = False Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Dim strDt As String
            Me.Cursor = Cursors.WaitCursor

            'SendSMS
            sendSMS = True

            'Open the Log File
            w = OpenLogFile()

            'HEADING
            strDt = " Send Date & Time         Mobile         Name                                   Send Status           Message "
            LogWriteHeading(strDt, w)


            ' cntCont is cleared before contentFill builds each row's message. totMsgCnt then adds
            ' up every row's MsgCount, for example three students needing 1, 2 and 1 parts give 4.
            cntCont = 0
            totMsgCnt = 0
            contentFill()
            For rwCount As Integer = 0 To dtSMS.Rows.Count - 1
                totMsgCnt += dtSMS.Rows(rwCount).Item("MsgCount")
            Next
            ' cntCont and sendSMS are reset again after composition, so sendMsg starts from the
            ' first row.
            cntCont = 0
            sendSMS = True

            ' With a zero balance the log is closed and nothing is sent.
            If clsSMSPack.smsBal = 0 Then
                w.Close()
                uMsgI("Your SMS balance is " & clsSMSPack.smsBal & ".Message not send.")
            Else
                ' When more parts are needed than the balance allows, the user must agree to send
                ' as many as the balance covers. Declining closes the log without sending.
                If totMsgCnt > clsSMSPack.smsBal Then
                    If (MessageBox.Show("Your SMS balance is " & clsSMSPack.smsBal & ".You are attempting to send " & totMsgCnt & " messages.Do you want to send " & clsSMSPack.smsBal & " SMS ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes) Then

                        sendMsg()

                        msgSend = 0
                        sendSMS = False
                        w.Close()
                        Me.Cursor = Cursors.Default
                        ' The result message compares SendSmsCount with the number of dtSMS rows,
                        ' so a run that stops at the balance limit reports, for example, "sent to
                        ' 3 out of 5". Only a completed run saves cmbFormat as the
                        ' LAST_SEND_SMSFORMAT setting read by btnSMS_Click.
                        TotalSmsCount = dtSMS.Rows.Count
                        uMsgE("Message has been sent to " & SendSmsCount & " out of " & TotalSmsCount & " number(s).")
                        'Save Currently Selected Format to DB
                        SaveFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg, Nothing)
                        'Refresh SMS Tab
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
                    uMsgE("Message has been sent to " & SendSmsCount & " out of " & TotalSmsCount & " number(s).")
                    'Save Currently Selected Format to DB
                    SaveFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg, Nothing)
                    'Refresh SMS Tab
                    smsTabRefresh()
                End If
            End If

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The log writer is closed on failure too. It is checked for Nothing first, because
            ' the error may come before OpenLogFile has run.
            If w IsNot Nothing Then w.Close()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'LinkClicked' event of the 'lnkSMSBal' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lnkSMSBal_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSMSBal.LinkClicked
        Try
            ' The balance dialog opens only when showSMSBalance returns True.
            If clsSMSPack.showSMSBalance() Then
                frmShowSMSBalance.ShowDialog()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the 'TextChanged' event of the 'rtxtSMS' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rtxtSMS_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtxtSMS.TextChanged
        Try
            Try
                ' The length label counts characters, and msgcount gives the number of SMS parts
                ' for the current text.
                lblMsgLength.Text = Len(rtxtSMS.Text)
                lblSMSCount.Text = msgcount()
                ' When no format is selected, the whole trimmed text is remembered in startStr.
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
    ''' Handles the 'TextChanged' event of the 'rtxtSMSContent' control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rtxtSMSContent_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtxtSMSContent.TextChanged
        Try
            If rtxtSMSContent.Enabled Then
                ' With a format active, the full message is the format's fixed start text, the
                ' user's content and the fixed end text, joined by single spaces. strReplace keeps
                ' the content alone.
                rtxtSMS.Text = fStr + " " + rtxtSMSContent.Text + " " + eStr
                strReplace = rtxtSMSContent.Text
                ' With no format selected and blank content, the composed message is cleared, so
                ' it does not hold only the spaces added above.
                If cmbFormat.SelectedIndex = -1 And Trim(rtxtSMSContent.Text) = "" Then
                    rtxtSMS.Clear()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub


End Class
