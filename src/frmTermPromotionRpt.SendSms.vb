' Builds, previews, sends and logs per-student SMS and email messages for a term promotion report,
' and handles the form's filter, grid and print events. Message rows live in the shared table
' dtSMS: contentFill and smsformatSelection fill it through fillSMS, and getCorrectedMobileNo
' turns stored guardian numbers into 12-digit "91" numbers. nextContact and prevContact preview
' one row at a time, using firstMember as the cursor that smsformatSelection resets to 0.
' isSendable gates sending, and sendMsg then sends row by row against the SMS balance. Each result
' is written to the shared writer w, which must already be open (see OpenLogFile). When
' ShowHeaders is set, the grid's paint handler draws a band of subject names over column groups.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Math
Imports System.Net.Mail

Imports Microsoft.Reporting.WinForms

Imports System.ComponentModel

Partial Public Class frmTermPromotionRpt
    Inherits System.Windows.Forms.Form

#Region " SEND SMS FUNCTIONS "
    ''' <summary>
    ''' Returns the number of 160-character parts needed for rtxtSMS, rounding up. Both lengths are
    ''' set to 160, so the longer-message branch uses the same divisor. Assigning the Double to an
    ''' Integer rounds it, and the comparison then adds one part if the value was rounded down. For
    ''' 170 characters: 170/160 = 1.06, rounded to 1, which is less than 1.06, so the result is 2.
    ''' For 250 characters: 1.56 rounds to 2, so the result is 2. Empty text gives 0.
    ''' </summary>
    Private Function msgcount()
        clsSMSPack.segSMSLen = 160
        clsSMSPack.oneSMSLen = 160
        Dim smsLen As Integer = clsSMSPack.oneSMSLen
        If Len(rtxtSMS.Text) > clsSMSPack.oneSMSLen Then smsLen = clsSMSPack.segSMSLen
        Dim TotalSMS As Integer = 0
        Dim tempTotalSMS As Double
        tempTotalSMS = rtxtSMS.TextLength / smsLen
        TotalSMS = tempTotalSMS
        If tempTotalSMS > TotalSMS Then
            msgcount = TotalSMS + 1
        Else
            msgcount = TotalSMS
        End If
    End Function

    Private Sub nextContact()
        ' totMsgCnt is saved before fillSMS and restored after it, so browsing the preview leaves
        ' the running total as it was.
        Dim MsgCntm As Long = totMsgCnt
        ' The loop runs at most once because of Exit For. It moves the cursor one row forward if
        ' there is one, and does nothing on the last row.
        For i As Integer = firstMember + 1 To dtSMS.Rows.Count - 1
            firstMember = i
            fillSMS(i, dtSMS)
            totMsgCnt = MsgCntm
            Exit For
        Next
        lblSMSCount.Text = msgcount()
    End Sub

    Private Sub prevContact()
        Dim MsgCntm As Long = totMsgCnt
        ' Mirrors nextContact but steps back. When firstMember is 0 the range -1 to 0 is empty, so
        ' the preview stays on the first row.
        For i As Integer = firstMember - 1 To 0 Step -1
            firstMember = i
            fillSMS(i, dtSMS)
            totMsgCnt = MsgCntm
            Exit For
        Next
        lblSMSCount.Text = msgcount()
    End Sub

    Public Function getSMSMobileNo(ByVal AdmissionNo As Long) As String
        ' Reads Rows(0) directly, so a matching student row must exist. The admission number is
        ' placed straight into the SQL text.
        Dim dt As DataTable = getDataTable("SELECT GMobileno From Students WHERE AdmissionNo = " & AdmissionNo, conSchool)
        If Not IsDBNull(dt.Rows(0)("GMobileno")) Then
            getSMSMobileNo = getCorrectedMobileNo(dt.Rows(0)("GMobileno"))
            ' A failed correction comes back as "-1". The raw stored value is then returned with a
            ' "$" prefix so that contentFill can tell an invalid number from a valid one. A null
            ' number gives "".
            If getSMSMobileNo = -1 Then
                getSMSMobileNo = "$" & dt.Rows(0)("GMobileno")
            Else
                getSMSMobileNo = getSMSMobileNo
            End If
        Else
            getSMSMobileNo = ""
        End If
    End Function

    Public Function getCorrectedMobileNo(ByVal MobileNo As String) As String
        ' Returns "-1" for any number that can't be normalised. A value shorter than 10 characters
        ' is rejected here, and the "-1" string also falls through to the final Else below.
        If Len(MobileNo) < 10 Then     'error if length smaller
            getCorrectedMobileNo = -1
        ElseIf InStr(1, MobileNo, ",") > 0 Then     'comma exist in string
            If InStr(1, MobileNo, ",") < 11 Then   'comma is before 11th char.
                getCorrectedMobileNo = -1
            Else
                getCorrectedMobileNo = Mid(MobileNo, 1, InStr(1, MobileNo, ",") - 1)
                getCorrectedMobileNo = Trim(getCorrectedMobileNo)
            End If
        ElseIf InStr(1, MobileNo, ";") > 0 Then     'semicolon exist in string
            If InStr(1, MobileNo, ";") < 11 Then   'semicolon is before 11th char.
                getCorrectedMobileNo = -1
            Else
                getCorrectedMobileNo = Mid(MobileNo, 1, InStr(1, MobileNo, ";") - 1)
                getCorrectedMobileNo = Trim(getCorrectedMobileNo)
            End If

        Else
            getCorrectedMobileNo = Trim(MobileNo)   'trim the mobileno
        End If

        ' Normalises the number to a 12-character "91" form. "09876543210" (11 characters, leading
        ' 0) becomes "919876543210". "9876543210" gets the 91 prefix. "919876543210" is kept as it
        ' is. Anything starting "00" or of any other shape gives "-1". The characters are not
        ' checked to be digits.
        If Microsoft.VisualBasic.Left(getCorrectedMobileNo, 2) = "00" Then    'error if two 00 on start
            getCorrectedMobileNo = -1
        ElseIf Microsoft.VisualBasic.Left(getCorrectedMobileNo, 1) = "0" And Len(getCorrectedMobileNo) = 11 Then    'replace with 91
            getCorrectedMobileNo = "91" & Mid(getCorrectedMobileNo, 2)
        ElseIf Len(getCorrectedMobileNo) = 10 Then    'add 91 if length 10
            getCorrectedMobileNo = "91" & getCorrectedMobileNo
        ElseIf Microsoft.VisualBasic.Left(getCorrectedMobileNo, 2) = "91" And Len(getCorrectedMobileNo) = 12 Then       'OK
            getCorrectedMobileNo = getCorrectedMobileNo
        Else
            getCorrectedMobileNo = -1
        End If
    End Function

    Private Sub contentFill()
        Dim MobileNo As String
        Dim sms As String

        ' For each row, MobNo is set to the corrected number, or to -1 with the raw text kept in
        ' InValidMobNo when the lookup returned a "$" value. An empty lookup leaves MobNo
        ' unchanged. fillSMS then builds that row's message.
        For i As Integer = 0 To dtSMS.Rows.Count - 1
            MobileNo = getSMSMobileNo(dtSMS.Rows(i)("AdmissionNo"))
            If MobileNo <> "" Then
                If MobileNo(0) = "$" Then
                    dtSMS.Rows(i)("MobNo") = -1L
                    ' TrimStart removes every leading "$", not just the one added by
                    ' getSMSMobileNo.
                    dtSMS.Rows(i)("InValidMobNo") = MobileNo.TrimStart("$"c)
                Else
                    dtSMS.Rows(i)("MobNo") = MobileNo
                End If
            End If
            fillSMS(i, dtSMS)
        Next
    End Sub

    ''' <summary>
    ''' Pads strMsg with the first character of strFill up to maxLen. Any strPos other than "Right"
    ''' pads on the left. Longer strings are never cut, because Math.Max keeps the pad count at zero
    ''' or more. ("7", 2, "0", "Left") gives "07".
    ''' </summary>
    Private Function SetToLength(ByVal strMsg As String, ByVal maxLen As Integer, ByVal strFill As String, ByVal strPos As String) As String
        'sets a fixed length for word and fills space or selected characters to right or left of the word based on length
        If strPos = "Right" Then
            strMsg = strMsg & StrDup(Math.Max(0, maxLen - strMsg.Length), strFill)
        Else
            strMsg = StrDup(Math.Max(0, maxLen - strMsg.Length), strFill) & strMsg
        End If
        SetToLength = strMsg
    End Function

    Private Function OpenLogFile() As StreamWriter
        ' Provide steps to create folders
        Dim logPath, strDate, strMse_No, strMonth, strYear, strHour, strMinute, strSec, strFileName As String
        logPath = Application.StartupPath
        ' Log files go in a LogSMS folder under the executable's folder, which is created on first
        ' use.
        logPath = logPath & "\LogSMS"
        If Not Directory.Exists(logPath) Then Directory.CreateDirectory(logPath)
        strDate = CStr(Date.Now.Date.Day)
        strMonth = CStr(Date.Now.Date.Month)
        strYear = CStr(Date.Now.Date.Year)
        strHour = CStr(Date.Now.Hour)
        strMinute = CStr(Date.Now.Minute)
        strSec = CStr(Date.Now.Second)
        ' The file name is the date and time to the second, zero-padded, as in 2_digit month and
        ' day fields after the year. Calls within the same second get the same name, and
        ' AppendText then adds to that file instead of replacing it.
        strFileName = strYear & "_" & SetToLength(strMonth, 2, "0", "Left") & "_" & SetToLength(strDate, 2, "0", "Left") & "_" & SetToLength(strHour, 2, "0", "Left") & "_" & SetToLength(strMinute, 2, "0", "Left") & "_" & SetToLength(strSec, 2, "0", "Left")
        OpenLogFile = File.AppendText(logPath & "\" & strFileName & ".txt")
    End Function

    Private Function OpenLogFile(ByVal logType As String) As StreamWriter
        ' Provide steps to create folders
        Dim logPath, strDate, strMse_No, strMonth, strYear, strHour, strMinute, strSec, strFileName As String
        ' logType is joined to the startup path with no separator, so it must start with its own
        ' backslash to name a subfolder.
        logPath = Application.StartupPath & logType
        If Not Directory.Exists(logPath) Then Directory.CreateDirectory(logPath)
        strDate = CStr(Date.Now.Date.Day)
        strMonth = CStr(Date.Now.Date.Month)
        strYear = CStr(Date.Now.Date.Year)
        strHour = CStr(Date.Now.Hour)
        strMinute = CStr(Date.Now.Minute)
        strSec = CStr(Date.Now.Second)
        strFileName = strYear & "_" & SetToLength(strMonth, 2, "0", "Left") & "_" & SetToLength(strDate, 2, "0", "Left") & "_" & SetToLength(strHour, 2, "0", "Left") & "_" & SetToLength(strMinute, 2, "0", "Left") & "_" & SetToLength(strSec, 2, "0", "Left")
        OpenLogFile = File.AppendText(logPath & "\" & strFileName & ".txt")
    End Function

    Private Sub sendMsg()
        'send and store sms in file
        Dim mobok As Boolean
        Dim strStatus As String = ""
        ' The two counters are reset on each call, but msgSend and mobFlag are not, so they build
        ' up across calls.
        SendSmsCount = 0
        TotalSmsCount = 0
        If sendSMS = True Then
            For i As Integer = 0 To dtSMS.Rows.Count - 1
                'check if mobno is valid
                If clsSMSPack.includeCode = "Y" Then
                    If Not IsDBNull(dtSMS.Rows(i)("MobNo")) Then mobok = checkMobileCodeValid(dtSMS.Rows(i)("MobNo")) Else mobok = False
                    If mobok = False Then mobFlag = True
                Else
                    If Not IsDBNull(dtSMS.Rows(i)("MobNo")) Then mobok = checkMobileValid(dtSMS.Rows(i)("MobNo")) Else mobok = False
                    If mobok = False Then mobFlag = True
                End If

                If mobok = True And Not IsDBNull(dtSMS.Rows(i)("SMS")) Then
                    '=====================Not using multiple core one by one
                    TotalSmsCount = TotalSmsCount + 1
                    ' The balance is checked before this row's MsgCount is added, so the last
                    ' message sent can take msgSend past smsBal. With a balance of 10, msgSend at
                    ' 9 and a row needing 3 parts, the row is sent, msgSend becomes 12, and the
                    ' next eligible row ends the loop.
                    If msgSend < clsSMSPack.smsBal Then
                        msgSend += dtSMS.Rows(i)("MsgCount")
                        If clsSMSPack.sendSMSGeneral(dtSMS.Rows(i)("MobNo"), dtSMS.Rows(i)("SMS"), "") = True Then
                            strStatus = "Send"
                            SendSmsCount = SendSmsCount + 1
                        Else
                            strStatus = "Not send"
                        End If
                        'write entry in log file
                        setTextTOFile(w, dtSMS.Rows(i)("MobNo"), dtSMS.Rows(i)("Name"), strStatus, dtSMS.Rows(i)("SMS"))
                    Else
                        ' Once the balance is used up, every remaining row is skipped, including
                        ' rows with invalid numbers that would otherwise have been logged.
                        Exit For
                    End If

                ElseIf mobok = False And Not IsDBNull(dtSMS.Rows(i)("MobNo")) Then
                    strStatus = "Invalid Mobile No"
                    setTextTOFile(w, dtSMS.Rows(i)("InValidMobNo"), dtSMS.Rows(i)("Name"), strStatus, dtSMS.Rows(i)("SMS"))
                Else
                    mobok = False
                    strStatus = "Invalid Mobile No"
                    setTextTOFile(w, IIf(Not IsDBNull(dtSMS.Rows(i)("MobNo")), dtSMS.Rows(i)("MobNo"), ""), dtSMS.Rows(i)("Name"), strStatus, dtSMS.Rows(i)("SMS"))
                End If
            Next
        End If
    End Sub

    Public Sub LogWriteSMS(ByVal logMessage As String, ByVal w As TextWriter)
        ' A blank line is written before each entry. The date and time are padded to 12 and 10
        ' characters so entries line up in columns.
        w.Write(vbNewLine)
        Dim strDate As String = Date.Now.ToShortDateString
        Dim strTime As String = Date.Now.ToShortTimeString

        logMessage = SetToLength(strDate, 12, " ", "Right") & SetToLength(strTime, 10, " ", "Right") & logMessage

        w.WriteLine("{0}", logMessage)
        ' Update the underlying file.
        w.Flush()
    End Sub

    Private Sub saveSMSFile(ByVal strMsg As String, ByVal w As StreamWriter)
        LogWriteSMS(strMsg, w)
    End Sub

    Private Sub setTextTOFile(ByVal w As StreamWriter, ByVal mob As String, ByVal contName As String, ByVal sendStatus As String, ByVal strmsg As String)   'Set or record message according to length and position
        Dim fill As String = " "
        Dim pos As String = "Right"
        Dim logLine As String
        ' The number, name and status are padded to fixed widths of 18, 40 and 22 characters, and
        ' the message gets 10 trailing spaces. Longer values are not cut, so they push the later
        ' columns to the right.
        logLine = SetToLength(mob, 18, fill, pos) & SetToLength(contName, 40, fill, pos) & SetToLength(sendStatus, 22, fill, pos) & SetToLength(strmsg, Len(strmsg) + 10, fill, pos)
        saveSMSFile(logLine, w)
    End Sub

    Public Sub LogWriteHeading(ByVal logMessage As String, ByVal w As TextWriter)
        w.Write(vbNewLine)
        w.WriteLine("{0}", logMessage)
        ' Update the underlying file.
        w.Flush()
    End Sub

    Public Function ValidSendEmail() As Boolean

        ' Whitespace-only text is cleared before the message is shown, so the box is left empty
        ' with focus in it.
        If String.IsNullOrWhiteSpace(Trim(rtxtSMS.Text)) Then
            rtxtSMS.Clear()
            uMsgE("Enter message to send ")
            rtxtSMS.Focus()
            Return False
        ElseIf getParams("USER_EMAIL_ID", conReg) = "" Or getParams("EMAIL_VALIDATION_CODE", conReg) = "" Then
            uMsgE("Validation of Email Id not done")
            Return False
        ElseIf Not clsSMSPack.CheckInternetConnection() Then
            Return False
        End If
        Return True
    End Function

    Private Sub setTextTOFileEmail(ByVal w As StreamWriter, ByVal email As String, ByVal strname As String, ByVal strmsgStatus As String, ByVal strmsg As String)   'Set or record message according to length and position
        Dim fill As String = " "
        Dim pos As String = "Right"
        Dim logLine As String
        ' Unlike the SMS log, the email and name widths follow each value's own length plus 10 or
        ' 5 spaces. Only the status column has a fixed width of 15.
        logLine = SetToLength(email, Len(email) + 10, fill, pos) & SetToLength(strname, Len(strname) + 5, fill, pos) & SetToLength(strmsgStatus, 15, fill, pos) & SetToLength(strmsg, Len(strmsg) + 10, fill, pos)
        saveSMSFile(logLine, w)
    End Sub

    Private Sub contentFillEmail()
        Dim MobNoOk As Boolean
        Dim strStatus As String

        ' Every row's message is built with fillSMS, but only rows with a valid email get a "Send"
        ' log entry, using the current rtxtSMS text. Any invalid or null email sets mailFlag. No
        ' mail is sent inside this method.
        For i As Integer = 0 To dtSMS.Rows.Count - 1
            fillSMS(i, dtSMS)
            If Not IsDBNull(dtSMS.Rows(i)("Email")) Then MobNoOk = checkValidEmail(dtSMS.Rows(i)("Email")) Else MobNoOk = False
            If MobNoOk = False Then mailFlag = True
            If MobNoOk = True Then
                strStatus = "Send"
                setTextTOFileEmail(w, dtSMS.Rows(i)("Email"), dtSMS.Rows(i)("Name"), strStatus, rtxtSMS.Text)
            End If
        Next
    End Sub

#End Region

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
        ' The DataSource is cleared first because WinForms does not allow Items.Clear on a combo
        ' box that is bound to a data source.
        cmbFormat.DataSource = Nothing
        cmbFormat.Items.Clear()
        ' Reloads the format list with only the CustomSMSFormat rows whose RptName matches this
        ' form's Name.
        ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName = '" & Name & "' ", cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
        rtxtSMSContent.Clear()
        tblFormatSettings.Enabled = True
        rtxtSMS.ReadOnly = False
        rtxtSMS.BackColor = Color.White
        ' Leaves cntArray with a single element.
        ReDim cntArray(0)

        lblMsgLength.Text = 0
        lblSMSCount.Text = 0
    End Sub


    Private Function isSendable()
        If String.IsNullOrWhiteSpace(Trim(rtxtSMS.Text)) Then
            rtxtSMS.Clear()
            uMsgE("Enter message to send ")
            rtxtSMS.Focus()
            Return False
        ElseIf clsSMSPack.setProviderId = Nothing Then
            uMsgE("There is no active provider")
            Return False
        ElseIf Not clsSMSPack.showSMSBalance() Then
            Return False
        End If
        Return True
    End Function

    Private Sub smsformatSelection()
        ReDim cntArray(0)
        rtxtSMS.Clear()
        rtxtSMSContent.Clear()
        ' -99999 is treated as the "no selection" value, so content-box visibility only changes
        ' for a real format.
        If cmbFormat.SelectedValue <> -99999 And cmbFormat.SelectedValue <> Nothing Then
            If Not isIncludeContentInFormat() Then rtxtSMSContent.Visible = False Else rtxtSMSContent.Visible = True
        End If
        totMsgCnt = 0
        rtxtSMS.BackColor = Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(238, Byte), Integer))
        ' When SMScontentChange returns True, the message box is locked and the content box is
        ' shown in front with strReplace, which is used after SMScontentChange returns.
        If SMScontentChange(msgStrg, cmbFormat.SelectedValue) = True Then
            rtxtSMS.ReadOnly = True
            rtxtSMSContent.Visible = True
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.Text = strReplace
        End If
        fillScoreSheet()
        If dtSMS.Rows.Count > 0 Then
            ' Previews the first row and resets the cursor that nextContact and prevContact move
            ' from.
            fillSMS(0, dtSMS)
            firstMember = 0
        End If
        lblSMSCount.Text = msgcount()
        ' The message box ends up read-only whatever the outcome of the format checks.
        rtxtSMS.ReadOnly = True
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                ' The reload runs only when cboCourse itself has focus, so selection changes made
                ' from code while focus is elsewhere do not reload everything. Placeholder and
                ' empty values are also ignored.
                If ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing And cboCourse.SelectedValue <> -99999 Then
                    fillDivision()
                    fillSubject()
                    fillTerm()
                    initGrid()
                    refreshGrid()
                    dt.Clear()
                    ' Turning ShowHeaders off stops the paint handler from drawing subject headers
                    ' that no longer match the cleared grid.
                    ShowHeaders = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboSubject" Then
                    initGrid()
                    refreshGrid()
                    ShowHeaders = False
                    dt.Clear()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboTerm" Then
                    initGrid()
                    refreshGrid()
                    ShowHeaders = False
                    dt.Clear()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            cboCourse.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            ' The cursor is reset in the Catch as well, so an error doesn't leave the wait cursor
            ' showing.
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(sender As System.Object, e As System.EventArgs) Handles btnView.Click
        Try
            Cursor = Cursors.WaitCursor
            If isValidView() Then
                initGrid()
                FillGrid()
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntryRpt_CellPainting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvTrialMarkEntryRpt.CellPainting
    End Sub

    Private Sub dgvTrialMarkEntryRpt_ColumnWidthChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvTrialMarkEntryRpt.ColumnWidthChanged
        Try
            ' Repaints only the top third of the header area, which is the band the Paint handler
            ' draws, so it keeps up with the new column widths.
            Dim rectHeader As Rectangle = dgvTrialMarkEntryRpt.DisplayRectangle
            rectHeader.Height = dgvTrialMarkEntryRpt.ColumnHeadersHeight / 3
            dgvTrialMarkEntryRpt.Invalidate(rectHeader)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntryRpt_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles dgvTrialMarkEntryRpt.Paint
        Try
            If ShowHeaders AndAlso (hashTableSubj IsNot Nothing And hashTableSubj.Count > 0) AndAlso (dtTempSub IsNot Nothing And dtTempSub.Rows.Count > 0) Then
                ' Subject header bands start at grid column 7. The earlier columns are not
                ' grouped.
                Dim col As Integer = 7
                Dim colspan As Integer = 0
                Dim header As String
                For Each dr As DataRow In dtTempSub.Rows
                    header = dr("SubjectName")
                    ' colspan is the number of grid columns for this subject, looked up by
                    ' CourseSubjectId.
                    colspan = hashTableSubjId(dr("CourseSubjectId"))

                    Dim r As Rectangle = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(col, -1, True)
                    Dim w1 As Integer = 0
                    For j As Integer = 0 To colspan - 1
                        ' With cutOverflow True, each header cell's width is only its visible
                        ' part, so the band shrinks for columns that are partly scrolled off and
                        ' adds nothing for hidden ones.
                        w1 += dgvTrialMarkEntryRpt.GetCellDisplayRectangle(col + j, -1, True).Width
                    Next
                    ' The band is inset by 1 pixel on each side and covers a third of the header
                    ' height minus 4. A 60-pixel header gives a band 16 pixels tall.
                    r.X += 1
                    r.Y += 1
                    r.Width = w1 - 2
                    r.Height = r.Height / 3 - 4

                    e.Graphics.FillRectangle(New SolidBrush(Color.LightGray), r)
                    Dim format As New StringFormat()
                    format.Alignment = StringAlignment.Center
                    format.LineAlignment = StringAlignment.Center
                    e.Graphics.DrawString(header, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), r, format)
                    ' Moves to the column after this subject's span. A subject covering 3 columns
                    ' from column 7 uses 7 to 9, and the next band starts at 10.
                    col = col + colspan
                Next
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvTrialMarkEntryRpt_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles dgvTrialMarkEntryRpt.Scroll
        Try
            Dim rectHeader As Rectangle = dgvTrialMarkEntryRpt.DisplayRectangle
            ' Scrolling moves the columns, so the header band is repainted to stay in line with
            ' them.
            rectHeader.Height = dgvTrialMarkEntryRpt.ColumnHeadersHeight / 3
            dgvTrialMarkEntryRpt.Invalidate(rectHeader)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPrint_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click
        Try
            ' Printing needs rows in both the report table dtRpt and the grid.
            If dtRpt.Rows.Count > 0 And dgvTrialMarkEntryRpt.Rows.Count > 0 Then
                ' The default instance of rptTermPromotion is closed before FrmName is set and
                ' Show is called, so any copy already open is replaced rather than just brought
                ' forward.
                rptTermPromotion.Close()
                rptTermPromotion.FrmName = Me.Name
                rptTermPromotion.Show()
                rptTermPromotion.BringToFront()
            Else
                uMsgE("No data to print")
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
