' Drives the co-scholastic assessment report form: its filter combos, the grid of students,
' printing, and composing and sending SMS to the students ticked in the grid. fillCourseSubject
' turns the current combo selections into one SQL query over the course, subject, assessment and
' trial tables. Changing a filter checkbox or the division rebuilds the grid and clears dt, so
' printing has nothing to work on until the data is loaded again. The SMS path runs in order:
' btnSMS validates, asks for login and copies ticked rows into dtSMS. The format and score-sheet
' options then refill the message, and btnSend checks the total message count against the SMS
' balance before sending and writing a log. Cancel, a grid click or a select-all change hides the
' SMS panel and enables the filters again.
Imports System.IO
Partial Public Class frmco_scholasticAssessmentRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one row per course-subject trial for the selected course, term and assessment. Each
    ''' row carries the highest GradePoint of the grade type joined through USACoursePart, plus the
    ''' entry method and the subject names, sorted by SlOrder and then SubjectName.
    ''' </summary>
    Private Function fillCourseSubject() As DataTable
        ' Starting with a condition that is always true lets every filter below be appended as "
        ' AND ..." without checking whether it is the first one.
        Dim strCondition As String = " 1 = 1"
        Dim strSub As String = ""
        getTrialId()
        If cboSubject.SelectedValue <> -9999 Then
            strCondition &= " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        Else
            ' When -9999 is selected, every subject in the list except item 0 is included. For
            ' example, items with Id values 4, 7 and 9 at positions 1 to 3 give "4,7,9". With only
            ' one item the loop does not run and the list stays empty.
            For a As Integer = 1 To cboSubject.Items.Count - 1
                Dim drv As DataRowView = cboSubject.Items(a)
                ' Only the last item is written without a trailing comma, so the list never ends
                ' in ",".
                If a <> cboSubject.Items.Count - 1 Then
                    strSub &= drv("Id") & ","
                Else
                    strSub &= drv("Id")
                End If
            Next
            strCondition &= " AND USACourseSubject.CourseSubjectId IN (" & strSub & ")"
        End If
        If cboPart.SelectedValue <> -9999 Then
            strCondition &= " AND USACoursePart.PartId=" & cboPart.SelectedValue
        Else
            ' With -9999 selected for part, the filter takes both part constants rather than every
            ' part.
            strCondition &= " AND USACoursePart.PartId in (" & gcnstPart2Id & "," & gcnstPart3Id & ")"
        End If
        If cboTrial.SelectedValue <> -9999 Then
            strCondition &= " AND USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
        Else
            ' With -9999 selected for trial, cboTrial.Tag is placed unchanged inside IN (...), so
            ' it must already hold a comma-separated list of trial ids.
            strCondition &= " And USACourseSubjectTrial.TrialId in (" & cboTrial.Tag & " )"
        End If
        ' Term, assessment and course are always single-value filters taken straight from their
        ' combos, whatever is chosen in the other three. MAX(GradePoint) collapses the grade rows
        ' of the joined USAGradeMaster into one value per group.
        Return getDataTable("SELECT MAX(GradePoint) as GradePoint,EntryMethod,USACourseSubject.CourseSubjectId,USACourseSubjectTrial.CourseSubjectTrialId, " &
                            "USASubjectMaster.SubjectName, USASubjectMaster.ShortName FROM (USACoursePart INNER JOIN " &
                            "(USASubjectMaster INNER JOIN (USACourseSubject  INNER JOIN (USACourseSubjectAssessment INNER JOIN " &
                            "USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)  " &
                            "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON " &
                            "USASubjectMaster.SubjectId = USACourseSubject.SubjectId)  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                            "INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId where " & strCondition &
                            " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & "  And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And CourseId=" & cboCourse.SelectedValue &
                             " group by CourseSubjectTrialId,USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName," &
                             " USASubjectMaster.ShortName,USACourseSubject.SlOrder,EntryMethod Order by USACourseSubject.SlOrder,USASubjectMaster.SubjectName", conSchool)
    End Function

    Private Sub dgvTrialMarkEntryRpt_Scroll(sender As Object, e As System.Windows.Forms.ScrollEventArgs) Handles dgvTrialMarkEntryRpt.Scroll
    End Sub

    ''' <summary>
    ''' Both dt and the grid must have rows. The report form is closed before FrmName is set and
    ''' shown again, so it opens with this form's key rather than staying on an earlier instance.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            If dt.Rows.Count > 0 And dgvTrialMarkEntryRpt.Rows.Count > 0 Then
                rptTrialMarkEntry.Close()
                rptTrialMarkEntry.FrmName = "CoScholasticAsesmntRpt"
                rptTrialMarkEntry.Show()
                rptTrialMarkEntry.BringToFront()
            Else
                uMsgE("No data to print")
            End If
            Exit Sub
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Toggling this option invalidates the loaded data. The grid is reinitialised, headers are
    ''' hidden and dt is emptied, so btnPrint reports no data until the view is loaded again.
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
    ''' Same reset as chkAdmission: the grid is rebuilt and dt cleared, so a grade/mark switch never
    ''' prints data loaded under the other setting.
    ''' </summary>
    Private Sub chkGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkGrade.CheckedChanged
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
    ''' A new division likewise resets the grid and clears dt before any report can be printed.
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
    ''' Enter moves focus through a fixed order: Course, Division, Part, Subject, Assessment, Term,
    ''' Trial, Admission, Grade and finally the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivison.Focus()
        End If
    End Sub

    Private Sub CboDivison_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboPart.Focus()
        End If
    End Sub

    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkAdmission.Focus()
        End If
    End Sub

    Private Sub chkAdmission_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAdmission.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkGrade.Focus()
        End If
    End Sub

    Private Sub chkGrade_KeyDown(sender As Object, e As KeyEventArgs) Handles chkGrade.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the SMS panel for the ticked students. It stops early if isValidSMSStud fails or the
    ''' login dialog does not leave pwdValid equal to 1.
    ''' </summary>
    Private Sub btnSMS_Click(sender As Object, e As EventArgs) Handles btnSMS.Click
        Try
            Dim strAdmnNo As String = String.Empty
            If Not isValidSMSStud() Then
                Exit Sub
            End If
            ' ShowDialog blocks until the login form closes, so pwdValid is read only after the
            ' user has finished with it.
            frmSMSUserLogin.ShowDialog()
            frmSMSUserLogin.BringToFront()
            chkSMS.Checked = True
            If frmSMSUserLogin.pwdValid <> 1 Then
                Exit Sub
            End If
            tbSendSms.Visible = True
            ' Filters, grid and buttons are disabled while the SMS panel is open, so the recipient
            ' list built below cannot change underneath the message being composed.
            uEnableControls(False, cboAssessment, cboCourse, CboDivison, cboTerm, cboTrial, chkGrade, chkAdmission,
                            cboSubject, cboPart, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll, btnSMS)

            tbSendSms.BringToFront()
            rtxtSMS.Clear()

            ' dtSMS is rebuilt from scratch, and z counts only ticked rows. For example, if grid
            ' rows 0 and 2 are ticked, they become dtSMS rows 0 and 1. Grid columns 5, 4 and 6
            ' fill AdmissionNo, Name and GName, and the message fields start empty with zero
            ' length and count.
            dtSMS.Rows.Clear()
            Dim z As Integer = 0
            For j As Integer = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                If dgvTrialMarkEntryRpt.Item(0, j).Value = True Then
                    dtSMS.Rows.Add()
                    dtSMS.Rows(z).Item("AdmissionNo") = dgvTrialMarkEntryRpt.Item(5, j).Value
                    dtSMS.Rows(z).Item("Name") = dgvTrialMarkEntryRpt.Item(4, j).Value
                    dtSMS.Rows(z).Item("GName") = dgvTrialMarkEntryRpt.Item(6, j).Value
                    dtSMS.Rows(z)("ScoreSheet") = ""
                    dtSMS.Rows(z)("SMS") = ""
                    dtSMS.Rows(z)("MobCount") = 1
                    dtSMS.Rows(z)("MsgLen") = 0
                    dtSMS.Rows(z)("MsgCount") = 0
                    z += 1
                    ' Ticked admission numbers are joined with commas, e.g. "101,105".
                    If strAdmnNo = String.Empty Then
                        strAdmnNo = dgvTrialMarkEntryRpt.Item(5, j).Value
                    Else
                        strAdmnNo += "," & dgvTrialMarkEntryRpt.Item(5, j).Value
                    End If
                End If
            Next

            ' The format used by the last successful send is restored. If no setting exists, or
            ' the stored value is not in the list and SelectedValue comes back Nothing, the combo
            ' is set to -99999.
            Dim lastSendSMS As String = getFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", conReg)
            If lastSendSMS Is Nothing Then
                cmbFormat.SelectedValue = -99999

            Else
                cmbFormat.SelectedValue = lastSendSMS  'last send sms format is taken to display
                smsformatSelection()
            End If
            If cmbFormat.SelectedValue = Nothing Then
                cmbFormat.SelectedValue = -99999
            End If
            cmbFormat.Focus()

            membCount()

            Dim stScoreSheet As Object
            ' In grade mode, or when entryMethod is "G", only grades can be sent, so the score
            ' option is forced off and locked. Otherwise the saved SHOW_SCORESHEET letters decide:
            ' "S" ticks score and "G" ticks grade.
            If chkGrade.Checked Or entryMethod = "G" Then
                chkGradeForSms.Checked = True
                chkScore.Checked = False
                chkScore.Enabled = False
            Else
                chkScore.Enabled = True
                stScoreSheet = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg)
                ' A missing setting is first saved as an empty string and read back, so the
                ' Contains calls below work on a string. Changing chkScore or chkGradeForSms here
                ' fires their handlers, which save the setting and refill the messages.
                If stScoreSheet = Nothing Then
                    SaveFormSettings(Me.Name, "SHOW_SCORESHEET", "", conReg)
                    stScoreSheet = getFormSettings(Me.Name, "SHOW_SCORESHEET", conReg)
                End If
                If stScoreSheet.Contains("S") = True Then
                    chkScore.Checked = True
                Else
                    chkScore.Checked = False
                End If
                If stScoreSheet.Contains("G") = True Then
                    chkGradeForSms.Checked = True
                Else
                    chkGradeForSms.Checked = False
                End If
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the user is on cmbFormat. Values set from code, as in btnSMS, which calls
    ''' smsformatSelection itself, do not trigger a second selection.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFormat.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cmbFormat" Then
                smsformatSelection()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The full message is fStr, the editable content and eStr joined by spaces, and strReplace
    ''' keeps the content alone. With no format selected and blank content, the preview is emptied
    ''' instead of showing just fStr and eStr.
    ''' </summary>
    Private Sub rtxtSMSContent_TextChanged(sender As Object, e As EventArgs) Handles rtxtSMSContent.TextChanged
        Try
            If rtxtSMSContent.Enabled = True Then
                rtxtSMS.Text = fStr & " " & rtxtSMSContent.Text & " " & eStr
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
    ''' Hides the SMS panel, resets it through smsTabRefresh and enables the filters and grid again.
    ''' The cursor is restored on both the normal and the error path.
    ''' </summary>
    Private Sub btnSendCancel_Click(sender As Object, e As EventArgs) Handles btnSendCancel.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            tbSendSms.Visible = False
            smsTabRefresh()
            uEnableControls(True, cboAssessment, btnSMS, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, chkAdmission,
                                chkGrade, cboPart, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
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
    ''' Sending needs chkSMS ticked and both isValidSMS and isSendable to pass. The log file is
    ''' opened and given its column heading before any message is built.
    ''' </summary>
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Try
            If chkSMS.Checked = True Then
                If Not isValidSMS() Then
                    Exit Sub
                End If
                If isSendable() Then
                    Me.Cursor = Cursors.WaitCursor
                    sendSMS = True
                    w = OpenLogFile()
                    Dim str As String
                    str = " Send Date & Time         Mobile         Name                                   Send Status           Message "
                    LogWriteHeading(str, w)
                    cntCont = 0
                    totMsgCnt = 0
                    contentFill()

                    ' Totals the message units of all recipients after contentFill. For example,
                    ' three recipients needing 2 messages each give totMsgCnt = 6.
                    For l As Integer = 0 To dtSMS.Rows.Count - 1
                        totMsgCnt += dtSMS.Rows(l).Item("MsgCount")
                    Next
                    ' cntCont is set to 0 again after contentFill, so sendMsg starts from 0
                    ' whatever contentFill left in it.
                    cntCont = 0
                    sendSMS = True
                    ' A zero balance closes the log and sends nothing. If the total is larger than
                    ' the balance, e.g. 60 needed against 50 available, the user must confirm
                    ' before sendMsg runs.
                    If clsSMSPack.smsBal = 0 Then
                        w.Close()
                        uMsgI("Your SMS balance is " & clsSMSPack.smsBal & ".Message not send.")
                    Else
                        If totMsgCnt > clsSMSPack.smsBal Then
                            If MessageBox.Show("Your SMS balance is " & clsSMSPack.smsBal & ".You are attempting to send " & totMsgCnt &
                                              " messages.Do you want to send " & clsSMSPack.smsBal & " SMS ?",
                                               "Co-Scholastic Assessment Mark Entry Report",
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                                sendMsg()
                                msgSend = 0
                                sendSMS = False
                                w.Close() 'closes the log file
                                Me.Cursor = Cursors.Default
                                TotalSmsCount = dtSMS.Rows.Count
                                uMsgE("Message has been sent to " & SendSmsCount & " out of " & TotalSmsCount & " number(s).")
                                ' The format is saved only after a send, which is the value btnSMS
                                ' restores next time.
                                SaveFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg)
                                smsTabRefresh()
                            Else
                                w.Close()
                                uMsgI("Message not send.")
                            End If
                        Else
                            sendMsg()
                            msgSend = 0
                            sendSMS = False
                            w.Close() 'closes the log file
                            Me.Cursor = Cursors.Default
                            TotalSmsCount = dtSMS.Rows.Count

                            uMsgE("Message has been sent to " & SendSmsCount & " out of " & TotalSmsCount & " number(s).")
                            SaveFormSettings(Me.Name, "LAST_SEND_SMSFORMAT", cmbFormat.SelectedValue, conReg)
                            smsTabRefresh()
                        End If
                    End If
                End If
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ' w is closed here only if it was opened, because an exception can be thrown before
            ' OpenLogFile runs.
            If w IsNot Nothing Then w.Close()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the score-sheet flag from the two checkboxes: both ticked gives "SG", score only
    ''' gives "S", neither gives "". It saves the flag, then rebuilds the score sheet and messages
    ''' starting from row 0 of dtSMS.
    ''' </summary>
    Private Sub ChkPerentage_CheckedChanged(sender As Object, e As EventArgs)
        Try
            Dim strScoreSheet As String = ""
            If chkScore.Checked = True Then
                strScoreSheet = strScoreSheet & "S"
            End If
            If chkGradeForSms.Checked = True Then
                strScoreSheet = strScoreSheet & "G"
            End If

            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", strScoreSheet, conReg)

            fillScoreSheet()
            fillSMS(0, dtSMS)

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same flag logic as chkGradeForSms. It also runs when btnSMS sets Checked from code, but only
    ''' if the value actually changes.
    ''' </summary>
    Private Sub chkScore_CheckedChanged(sender As Object, e As EventArgs) Handles chkScore.CheckedChanged
        Try
            Dim strScoreSheet As String = ""
            If chkScore.Checked = True Then
                strScoreSheet = strScoreSheet & "S"
            End If
            If chkGradeForSms.Checked = True Then
                strScoreSheet = strScoreSheet & "G"
            End If

            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", strScoreSheet, conReg)

            fillScoreSheet()
            fillSMS(0, dtSMS)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds and saves the "S"/"G" flag and refills the SMS text whenever the grade option is
    ''' toggled.
    ''' </summary>
    Private Sub chkGradeForSms_CheckedChanged(sender As Object, e As EventArgs) Handles chkGradeForSms.CheckedChanged
        Try
            Dim strScoreSheet As String = ""
            If chkScore.Checked = True Then
                strScoreSheet = strScoreSheet & "S"
            End If
            If chkGradeForSms.Checked = True Then
                strScoreSheet = strScoreSheet & "G"
            End If

            SaveFormSettings(Me.Name, "SHOW_SCORESHEET", strScoreSheet, conReg)

            fillScoreSheet()
            fillSMS(0, dtSMS)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' CommitEdit pushes a pending checkbox edit into the cell before column 0 is read; otherwise
    ''' the click just made would not yet be counted. Any click drops the prepared SMS list and
    ''' closes the panel.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTrialMarkEntryRpt.CellContentClick
        Try
            dgvTrialMarkEntryRpt.CommitEdit(DataGridViewDataErrorContexts.Commit)
            dtSMS.Rows.Clear()
            tbSendSms.Visible = False
            mobFlag = False
            mailFlag = False
            smsTabRefresh()
            uEnableControls(True, cboAssessment, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject,
                                cboPart, btnPrint, chkGrade, chkAdmission, btnView, dgvTrialMarkEntryRpt, chkSelectAll, btnSMS)
            ' Select-all is ticked only when no row is unticked. Setting it here fires
            ' chkSelectAll_CheckedChanged, whose ActiveControl guard keeps it from re-marking
            ' every row.
            Dim rowCountN As Integer = 0
            For i = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                If dgvTrialMarkEntryRpt.Item(0, i).Value = False Then
                    rowCountN = 1
                    Exit For
                End If
            Next
            If rowCountN = 0 Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Runs its body only when the user clicked the checkbox itself, so changes made from the grid
    ''' click handler do not overwrite individual ticks.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "chkSelectAll" Then
                tbSendSms.Visible = False
                mobFlag = False
                mailFlag = False
                smsTabRefresh()
                uEnableControls(True, cboAssessment, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, cboPart, chkAdmission,
                                chkGrade, btnPrint, btnView, dgvTrialMarkEntryRpt, btnSMS, chkSelectAll)
                If dgvTrialMarkEntryRpt.Rows.Count = 0 Then
                    Exit Sub
                End If
                ' Sets column 0 of every row to match the checkbox. Unticking also clears row
                ' selection.
                If chkSelectAll.Checked = True Then
                    For i = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                        dgvTrialMarkEntryRpt.Item(0, i).Value = True
                    Next
                Else
                    For i = 0 To dgvTrialMarkEntryRpt.Rows.Count - 1
                        dgvTrialMarkEntryRpt.Item(0, i).Value = False
                        dgvTrialMarkEntryRpt.Rows(i).Selected = False
                    Next
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the character count and the value from msgcount for the current text. With no format
    ''' selected, startStr keeps the text without trailing spaces.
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
    ''' The balance dialog opens only when clsSMSPack.showSMSBalance returns True.
    ''' </summary>
    Private Sub lnkSMSBal_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkSMSBal.LinkClicked
        Try
            If clsSMSPack.showSMSBalance() Then
                frmShowSMSBalance.ShowDialog()
            End If
            Exit Sub
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
