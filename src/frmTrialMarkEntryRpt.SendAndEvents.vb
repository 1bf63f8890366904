' Builds the SMS and email send logs for the trial mark report and handles the course and division
' selections that reset the report. contentFill looks up each student's guardian mobile number and
' writes it into the dtSMS columns MobNo and InValidMobNo. sendMsg then reads those columns to
' decide whether a row is sent through clsSMSPack and how it is logged. Every log line passes
' through setTextTOFile or setTextTOFileEmail to LogWriteSMS, which timestamps, writes and flushes
' it to the form-level writer w. That means contentFill has to run before sendMsg, and w must
' refer to an open writer before any send or log routine runs.
Imports System.IO

Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the corrected number, an empty string when GMobileno is null, or "$" followed by the
    ''' raw stored text when the number cannot be corrected. contentFill relies on that "$" marker
    ''' to tell the two cases apart. The lookup reads Rows(0), so the admission number is expected
    ''' to match a student row.
    ''' </summary>
    Function getSMSMobileNo(ByVal AdmissionNo As Long) As String
        Dim dtMobNo As DataTable
        Dim strMobNo As String
        dtMobNo = getDataTable("Select GMobileno From Students WHERE AdmissionNo = " & AdmissionNo, conSchool, Nothing)
        If Not IsDBNull(dtMobNo.Rows(0)("GMobileno")) Then
            strMobNo = getCorrectedMobileNo(dtMobNo.Rows(0)("GMobileno"))
            ' getCorrectedMobileNo returns its failure value -1 as the string "-1", and this
            ' comparison converts it back to a number.
            If strMobNo = -1 Then
                strMobNo = "$" & dtMobNo.Rows(0)("GMobileno")
            Else
                strMobNo = strMobNo
            End If
        Else
            strMobNo = ""
        End If
        getSMSMobileNo = strMobNo
    End Function
    ''' <summary>
    ''' Cleans a stored mobile value into a 12-digit number starting with 91, or returns -1 as a
    ''' string. Only the first number is kept when several are separated by a comma (checked first)
    ''' or a semicolon. For example, "1234567890,5555" has its comma at position 11, gives
    ''' "1234567890" and ends as "911234567890". "12345,678901" has its comma at position 6 and
    ''' gives -1.
    ''' </summary>
    Function getCorrectedMobileNo(ByVal MobileNo As String) As String
        If Len(MobileNo) < 10 Then
            getCorrectedMobileNo = -1
        ElseIf InStr(1, MobileNo, ",") > 0 Then
            ' A separator before position 11 means fewer than 10 characters come before it, which
            ' is too short for a number.
            If InStr(1, MobileNo, ",") < 11 Then
                getCorrectedMobileNo = -1
            Else
                getCorrectedMobileNo = Mid(MobileNo, 1, (InStr(1, MobileNo, ",") - 1))
                getCorrectedMobileNo = Trim(getCorrectedMobileNo)
            End If
        ElseIf InStr(1, MobileNo, ";") > 0 Then
            If InStr(1, MobileNo, ";") < 11 Then
                getCorrectedMobileNo = -1
            Else
                getCorrectedMobileNo = Mid(MobileNo, 1, (InStr(1, MobileNo, ";") - 1))
                getCorrectedMobileNo = Trim(getCorrectedMobileNo)
            End If
        Else
            getCorrectedMobileNo = Trim(MobileNo)
        End If

        ' Normalising step: a leading "00" is rejected. An 11-character value with a leading 0
        ' loses the 0 and gains 91, a 10-character value gains 91, and a 12-character value
        ' already starting with 91 is kept. A "-1" from the checks above falls through to the
        ' final Else and stays -1.
        If Strings.Left(getCorrectedMobileNo, 2) = "00" Then
            getCorrectedMobileNo = -1
        ElseIf Strings.Left(getCorrectedMobileNo, 1) = "0" And Len(getCorrectedMobileNo) = 11 Then
            getCorrectedMobileNo = "91" & Mid(getCorrectedMobileNo, 2)
        ElseIf Len(getCorrectedMobileNo) = 10 Then
            getCorrectedMobileNo = "91" & getCorrectedMobileNo
        ElseIf Strings.Left(getCorrectedMobileNo, 2) = "91" And Len(getCorrectedMobileNo) = 12 Then
            getCorrectedMobileNo = getCorrectedMobileNo
        Else
            getCorrectedMobileNo = -1
        End If
    End Function
    ''' <summary>
    ''' For each dtSMS row, stores the guardian number before fillSMS builds that row. An invalid
    ''' number is marked by MobNo = -1, with the raw text kept in InValidMobNo for the log. An empty
    ''' result leaves both columns as they were.
    ''' </summary>
    Private Sub contentFill()
        Dim i As Int32
        Dim strMobNo As String

        For i = 0 To dtSMS.Rows.Count - 1
            strMobNo = getSMSMobileNo(dtSMS.Rows(i)("AdmissionNo"))
            If strMobNo <> "" Then
                If strMobNo(0) = "$" Then
                    dtSMS.Rows(i)("MobNo") = -1L
                    dtSMS.Rows(i)("InValidMobNo") = strMobNo.TrimStart("$")
                Else
                    dtSMS.Rows(i)("MobNo") = strMobNo
                End If
            End If
            fillSMS(i, dtSMS)
        Next
    End Sub
    ''' <summary>
    ''' Only pads and never truncates: Math.Max keeps the fill count at zero when strMsg is already
    ''' maxLen or longer. For example, SetToLength("7", 2, "0", "Left") gives "07".
    ''' </summary>
    Private Function SetToLength(ByVal strMsg As String, ByVal maxLen As Int32, ByVal strFill As String, ByVal strPos As String) As String
        ' Sets strMsg to maxLen length strFill'ed either at left or right depending on strPos:
        ' Either "Right" or "Left"
        If strPos = "Right" Then
            ' Add strFill to right
            strMsg = strMsg & StrDup(Math.Max(0, maxLen - strMsg.Length), strFill)
        Else
            ' Add strFill to left
            strMsg = StrDup(Math.Max(0, maxLen - strMsg.Length), strFill) & strMsg
        End If
        SetToLength = strMsg
    End Function
    ''' <summary>
    ''' Opens an append writer on a new file in the LogSMS folder under the application's startup
    ''' path, creating the folder if needed. The file is named year_month_day_hour_minute_second.
    ''' Each part after the year is zero-padded to two digits, so a month of 3 becomes "03" and the
    ''' names sort by time. If the same second is reused, the existing file is appended to.
    ''' </summary>
    Private Function OpenLogFile() As StreamWriter
        Dim fileName As String
        Dim logFolder As String = Application.StartupPath
        logFolder = logFolder + "\LogSMS"
        If Not Directory.Exists(logFolder) Then
            Directory.CreateDirectory(logFolder)
        End If
        Dim sysDay, sysMonth, sysYear, sysHr, sysMin, sysSec As String
        sysDay = Date.Now.Date.Day
        sysMonth = Date.Now.Date.Month
        sysYear = Date.Now.Date.Year
        sysHr = Date.Now.Hour
        sysMin = Date.Now.Minute
        sysSec = Date.Now.Second
        fileName = sysYear & "_" & SetToLength(sysMonth, 2, "0", "Left") & "_" & SetToLength(sysDay, 2, "0", "Left") & "_" & SetToLength(sysHr, 2, "0", "Left") & "_" & SetToLength(sysMin, 2, "0", "Left") & "_" & SetToLength(sysSec, 2, "0", "Left")
        OpenLogFile = File.AppendText(logFolder + "\" & fileName & ".txt")
    End Function
    ''' <summary>
    ''' Same file naming as the parameterless overload, but logType is appended straight onto the
    ''' startup path. The caller must therefore include the leading backslash, for example
    ''' "\LogSMS", to get a subfolder.
    ''' </summary>
    Private Function OpenLogFile(ByVal logType As String) As StreamWriter
        Dim fileName As String
        Dim logFolder As String = Application.StartupPath & logType
        If Not Directory.Exists(logFolder) Then
            Directory.CreateDirectory(logFolder)
        End If
        Dim sysDay, sysMonth, sysYear, sysHr, sysMin, sysSec As String
        sysDay = Date.Now.Date.Day
        sysMonth = Date.Now.Date.Month
        sysYear = Date.Now.Date.Year
        sysHr = Date.Now.Hour
        sysMin = Date.Now.Minute
        sysSec = Date.Now.Second
        fileName = sysYear & "_" & SetToLength(sysMonth, 2, "0", "Left") & "_" & SetToLength(sysDay, 2, "0", "Left") & "_" & SetToLength(sysHr, 2, "0", "Left") & "_" & SetToLength(sysMin, 2, "0", "Left") & "_" & SetToLength(sysSec, 2, "0", "Left")
        OpenLogFile = File.AppendText(logFolder + "\" & fileName & ".txt")
    End Function
    ''' <summary>
    ''' Sends one SMS per dtSMS row when sendSMS is set and logs every row it reaches to w.
    ''' SendSmsCount and TotalSmsCount restart at zero, but msgSend and mobFlag are not reset here,
    ''' so they carry over between calls.
    ''' </summary>
    Private Sub sendMsg()
        Dim mobValid As Boolean
        Dim rsult As String
        rsult = ""
        SendSmsCount = 0
        TotalSmsCount = 0
        If sendSMS Then
            For i As Integer = 0 To dtSMS.Rows.Count - 1
                ' When clsSMSPack.includeCode is "Y", the number is checked with
                ' checkMobileCodeValid, otherwise with checkMobileValid. A null MobNo is always
                ' treated as invalid. mobFlag is raised once any row fails.
                If clsSMSPack.includeCode = "Y" Then
                    If Not IsDBNull(dtSMS.Rows(i)("MobNo")) Then
                        mobValid = checkMobileCodeValid(dtSMS.Rows(i)("MobNo"))
                    Else
                        mobValid = False
                    End If
                    If Not mobValid Then
                        mobFlag = True
                    End If
                Else
                    If Not IsDBNull(dtSMS.Rows(i)("MobNo")) Then
                        mobValid = checkMobileValid(dtSMS.Rows(i)("MobNo"))
                    Else
                        mobValid = False
                    End If
                    If Not mobValid Then
                        mobFlag = True
                    End If
                End If

                If mobValid And Not IsDBNull(dtSMS.Rows(i)("SMS")) Then
                    TotalSmsCount = TotalSmsCount + 1
                    ' The balance is checked before this row's MsgCount is added, so the last row
                    ' sent can push msgSend past smsBal. For example, with a balance of 10 and
                    ' msgSend at 9, a row costing 3 is still sent, making 12, and the loop stops
                    ' at the next sendable row. Rows after that point are neither sent nor logged.
                    If msgSend >= clsSMSPack.smsBal Then
                        Exit For
                    End If
                    ' The row's message count is charged before the send, so a failed send still
                    ' uses up balance.
                    msgSend = msgSend + dtSMS.Rows(i)("MsgCount")
                    If clsSMSPack.sendSMSGeneral(dtSMS.Rows(i)("MobNo"), dtSMS.Rows(i)("SMS"), "") Then
                        rsult = "Send"
                        SendSmsCount = SendSmsCount + 1
                    Else
                        rsult = "Not send"
                    End If
                    setTextTOFile(w, dtSMS.Rows(i)("MobNo"), dtSMS.Rows(i)("Name"), rsult, dtSMS.Rows(i)("SMS"))
                ElseIf (Not mobValid) And (Not IsDBNull(dtSMS.Rows(i)("MobNo"))) Then
                    rsult = "Invalid Mobile No"
                    setTextTOFile(w, dtSMS.Rows(i)("InValidMobNo"), dtSMS.Rows(i)("Name"), rsult, dtSMS.Rows(i)("SMS"))
                Else
                    ' Reached when MobNo is null, or when the number is valid but the SMS column
                    ' is null. Both cases are logged as "Invalid Mobile No", with the number or an
                    ' empty string.
                    mobValid = False
                    rsult = "Invalid Mobile No"
                    setTextTOFile(w, IIf(Not IsDBNull(dtSMS.Rows(i)("MobNo")), dtSMS.Rows(i)("MobNo"), ""), dtSMS.Rows(i)("Name"), rsult, dtSMS.Rows(i)("SMS"))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each entry starts on a new line. The short date is padded to 12 characters and the short
    ''' time to 10, followed by the message. The writer is flushed on every entry so lines already
    ''' written stay on disk if the send loop fails.
    ''' </summary>
    Sub LogWriteSMS(ByVal logMessage As String, ByVal w As TextWriter)
        w.Write(vbCrLf)
        Dim strDate As String
        Dim strTime As String
        strDate = Date.Now.ToShortDateString
        strTime = Date.Now.ToShortTimeString
        logMessage = SetToLength(strDate, 12, " ", "Right") & SetToLength(strTime, 10, " ", "Right") & logMessage
        w.WriteLine("{0}", logMessage)
        w.Flush()
    End Sub
    Private Sub saveSMSFile(ByVal strMsg As String, ByVal w As StreamWriter)
        LogWriteSMS(strMsg, w)
    End Sub
    ''' <summary>
    ''' Builds fixed-width columns: number 18, name 40, status 22, then the message with 10 trailing
    ''' spaces. Values longer than their width are not cut, so they push the following columns to
    ''' the right.
    ''' </summary>
    Private Sub setTextTOFile(ByVal w As StreamWriter, ByVal mob As String, ByVal contName As String, ByVal sendStatus As String, ByVal strmsg As String)
        Dim smsString As String
        Dim lstrng As String = " "
        Dim rstr As String = "Right"
        smsString = SetToLength(mob, 18, lstrng, rstr) & SetToLength(contName, 40, lstrng, rstr) & SetToLength(sendStatus, 22, lstrng, rstr) & SetToLength(strmsg, Len(strmsg) + 10, lstrng, rstr)
        'mob, contName (studName), status
        saveSMSFile(smsString, w)
    End Sub
    ''' <summary>
    ''' Writes a line without the date and time prefix, so headings stand apart from timestamped
    ''' entries.
    ''' </summary>
    Sub LogWriteHeading(ByVal logMessage As String, ByVal w As TextWriter)
        w.Write(vbCrLf)
        w.WriteLine("{0}", logMessage)
        w.Flush()
    End Sub

    ''' <summary>
    ''' Checks that the message box holds text and that both USER_EMAIL_ID and EMAIL_VALIDATION_CODE
    ''' have values. Whitespace-only text is cleared so the user starts from an empty box.
    ''' </summary>
    Function ValidSendEmail() As Boolean
        '========== VALIDATING CONTROLS
        If String.IsNullOrWhiteSpace(Trim(rtxtSMS.Text)) Then
            rtxtSMS.Clear()
            uMsgE("Enter message to send ")
            rtxtSMS.Focus()
            Return False
        End If
        If (getParams("USER_EMAIL_ID", conReg, Nothing) = "") Or (getParams("EMAIL_VALIDATION_CODE", conReg, Nothing) = "") Then
            uMsgE("Validation of Email Id not done")
            Return False
        End If

        Return True
    End Function
    Private Sub setTextTOFileEmail(ByVal w As StreamWriter, ByVal email As String, ByVal strname As String, ByVal strmsgStatus As String, ByVal strmsg As String)
        Dim emailString As String
        Dim lstrng As String = " "
        Dim rstr As String = "Right"
        ' Unlike the SMS log, only the status has a fixed width (15). The email, name and message
        ' are each padded by a fixed number of spaces after their own length, so columns do not
        ' line up from row to row.
        emailString = SetToLength(email, Len(email) + 10, lstrng, rstr) & SetToLength(strname, Len(strname) + 5, lstrng, rstr) & SetToLength(strmsgStatus, 15, lstrng, rstr) & SetToLength(strmsg, Len(strmsg) + 10, lstrng, rstr)
        saveSMSFile(emailString, w)
    End Sub
    ''' <summary>
    ''' Runs fillSMS for every row first, then checks the row's Email. Any invalid or null address
    ''' sets mailFlag. Only valid addresses are logged, with status "Send" and the text typed in
    ''' rtxtSMS rather than the row's SMS column. Nothing in this method sends mail.
    ''' </summary>
    Private Sub contentFillEmail()
        Dim i As Int32
        Dim strmsg As String
        Dim emailflg As Boolean
        For i = 0 To dtSMS.Rows.Count - 1
            fillSMS(i, dtSMS)

            If Not IsDBNull(dtSMS.Rows(i)("Email")) Then
                emailflg = checkValidEmail(dtSMS.Rows(i)("Email"))
            Else
                emailflg = False
            End If
            If Not emailflg Then
                mailFlag = True
            End If
            If emailflg Then
                strmsg = "Send"
                setTextTOFileEmail(w, dtSMS.Rows(i)("Email"), dtSMS.Rows(i)("Name"), strmsg, rtxtSMS.Text)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the SMS tab to its starting state and reloads the format list with the
    ''' CustomSMSFormat rows whose RptName is this form's Name.
    ''' </summary>
    Private Sub smsTabRefresh()
        rtxtSMS.Clear()
        cmbFormat.SelectedIndex = -1
        sendSMS = False
        msgStrg = ""
        fStr = ""
        eStr = ""
        startStr = ""
        endStr = ""
        gSelMessageReturnId = -1
        ' The data source is detached first because WinForms does not allow Items to be changed
        ' while a DataSource is bound.
        cmbFormat.DataSource = Nothing
        cmbFormat.Items.Clear()
        ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName = '" & Me.Name & "'", cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
        rtxtSMSContent.Clear()
        tblFormatSettings.Enabled = True
        rtxtSMS.ReadOnly = False
        rtxtSMS.BackColor = Color.White
        ' ReDim leaves cntArray with a single element rather than empty.
        ReDim cntArray(0)
        lblMsgLength.Text = 0
        lblSMSCount.Text = 0
    End Sub
    ''' <summary>
    ''' Applies the same message check as the first step of ValidSendEmail, without the email
    ''' settings check.
    ''' </summary>
    Private Function isSendable()
        If String.IsNullOrWhiteSpace(Trim(rtxtSMS.Text)) Then
            rtxtSMS.Clear()
            uMsgE("Enter message to send ")
            rtxtSMS.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Applies the chosen format: clears the message boxes and asks SMScontentChange to build the
    ''' format text. It then fills the score sheet and previews the first student's message through
    ''' fillSMS(0), and updates the SMS count label. The message box ends read-only whichever way
    ''' SMScontentChange returns.
    ''' </summary>
    Private Sub smsformatSelection()
        ReDim cntArray(0)
        rtxtSMS.Clear()
        rtxtSMSContent.Clear()

        ' -99999 is excluded along with Nothing before the format's content setting is read.
        If cmbFormat.SelectedValue <> -99999 And cmbFormat.SelectedValue <> Nothing Then
            If Not isIncludeContentInFormat() Then
                rtxtSMSContent.Visible = False
            Else
                rtxtSMSContent.Visible = True
            End If
        End If
        totMsgCnt = 0
        rtxtSMS.BackColor = Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(238, Byte), Integer))
        Dim rslt As Boolean
        rslt = SMScontentChange(msgStrg, cmbFormat.SelectedValue)
        ' When SMScontentChange returns True, the replaced text in strReplace is shown in
        ' rtxtSMSContent on top of the read-only message box.
        If rslt Then
            rtxtSMS.ReadOnly = True
            rtxtSMSContent.Visible = True
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.Text = strReplace
        End If


        fillScoreSheet()
        If dtSMS.Rows.Count > 0 Then
            fillSMS(0, dtSMS)
            firstMember = 0
        End If

        lblSMSCount.Text = msgcount()
        rtxtSMS.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Runs init, then sets the promotion check box from the saved form option, where any value
    ''' other than "UnCheck" checks it. StrPromotion mirrors the box as "YES" or "NO". Any error
    ''' goes to errorTrap instead of stopping the form from loading.
    ''' </summary>
    Private Sub frmTrialMarkEntryRpt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            init()
            cboCourse.Focus()
            btnSMS.Enabled = True
            If getFormOptions("Avoid_Non-Promotion_Subject", "frmTrialMarkEntryRpt", "UnCheck") = "UnCheck" Then
                chkPromotion.Checked = False
            Else
                chkPromotion.Checked = True
            End If
            If chkPromotion.Checked = True Then
                StrPromotion = "YES"
            Else
                StrPromotion = "NO"
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Acts only when cboCourse is the active control, so changes made in code while the combo is
    ''' refilled do not trigger the cascade. It refills the dependent lists in order, resets the
    ''' grid and data, and disables printing until the report is viewed again. It also drops the
    ''' custom subject selection.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                    fillDivision()
                    fillPart()
                    fillSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    initGrid()
                    refreshGrid()
                    ShowHeaders = False
                    dt.Clear()
                    btnPrint.Enabled = False
                    contentDelete(clscustomarray.Subject)

                    ' In grade mode, mark-only is turned off and the mark conversion options are
                    ' disabled; otherwise those options are enabled. The promotion check box is
                    ' enabled only for the subject values -9999 and -9998.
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
                        If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                            chkPromotion.Enabled = True
                        Else
                            chkPromotion.Enabled = False
                        End If
                        rbnConToWeightage.Enabled = True
                        rbnConvertToMaxMark.Enabled = True
                        rbnActualMark.Enabled = True
                        lblConvertMaxMark.Enabled = True
                    End If
                    chkSelectAll.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Runs only for a user change of the division combo. The value -9998 opens the custom
    ''' multi-select panel for divisions. Any other real value clears the previous custom ids in
    ''' arrayId, hides the panel, re-enables the listed controls and reloads the division and trial
    ''' ids. Both paths reset the grid and disable printing.
    ''' </summary>
    Private Sub CboDivison_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDivison.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "CboDivison" Then
                    If CboDivison.SelectedValue <> -99999 And CboDivison.SelectedValue <> Nothing Then
                        ctrl = CboDivison
                        If CboDivison.SelectedValue = -9998 Then
                            chkCustomSelectAll.Checked = False
                            listCheck(clscustomarray.Division, CboDivison)
                            showSelectCustom(CboDivison)
                            cmbString = clscustomarray.Division
                            CboDivison.Focus()
                        Else
                            If Not IsNothing(arrayId) Then
                                ' Array.Clear resets the elements but keeps arrayId's length.
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If
                            pnlCustom.Visible = False
                            uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboAssessment, cboTerm, cboTrial, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, lblConvertMaxMark)
                            contentDelete(clscustomarray.Division)
                            getDivisionId()
                            getTrialId()

                            If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                                chkPromotion.Enabled = True
                            Else
                                chkPromotion.Enabled = False
                            End If
                        End If

                        initGrid()
                        refreshGrid()
                        ShowHeaders = False
                        dt.Clear()
                        btnPrint.Enabled = False
                    End If
                    ' This grade-mode block sits outside the value check, so it also runs when the
                    ' selection is -99999 or Nothing.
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
                    chkSelectAll.Visible = False
                    btnPrint.Enabled = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
