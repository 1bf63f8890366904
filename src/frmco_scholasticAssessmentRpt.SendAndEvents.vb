' Sends SMS messages from the rows of dtSMS and writes one padded log line per outcome to the
' shared writer w, through setTextTOFile, then saveSMSFile, then LogWriteSMS. It also validates
' and logs email rows in the same way and resets the SMS compose tab. The combo handlers cascade
' from course down to trial: each one refills only the lists below it, then resets the grid,
' clears dt and sets ShowHeaders to False. The grid's Paint handler reads ShowHeaders,
' entryMethod, chkGrade and Information3List to draw grey group bands across pairs of header
' columns from column 7 onward.
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class frmco_scholasticAssessmentRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only when sendSMS is True, and resets both counters first. A null MobNo counts as
    ''' invalid, and any invalid row sets mobFlag. The balance check happens before the row's
    ''' MsgCount is added. With smsBal 10 and msgSend 9, a row with MsgCount 3 is still sent and
    ''' msgSend becomes 12. The next sendable row then hits Exit For, so that row and all later rows
    ''' get no log line.
    ''' </summary>
    Private Sub sendMsg()
        Dim result As Boolean
        Dim status As String = ""
        SendSmsCount = 0
        TotalSmsCount = 0
        If sendSMS = True Then
            For i As Integer = 0 To dtSMS.Rows.Count - 1
                ' When includeCode is "Y" the number is checked with checkMobileCodeValid,
                ' otherwise with checkMobileValid. Both branches assign result, so no value is
                ' carried over from the previous row.
                If clsSMSPack.includeCode = "Y" Then
                    If IsDBNull(dtSMS.Rows(i)("MobNo")) = False Then
                        result = checkMobileCodeValid(dtSMS.Rows(i)("MobNo"))
                    Else
                        result = False
                    End If
                    If result = False Then
                        mobFlag = True
                    End If
                Else
                    If IsDBNull(dtSMS.Rows(i)("MobNo")) = False Then
                        result = checkMobileValid(dtSMS.Rows(i)("MobNo"))
                    Else
                        result = False
                    End If
                    If result = False Then
                        mobFlag = True
                    End If
                End If

                ' TotalSmsCount counts every valid row that has a message, including rows that are
                ' not sent because the loop stops at the balance limit.
                If result = True And IsDBNull(dtSMS.Rows(i)("SMS")) = False Then
                    TotalSmsCount = TotalSmsCount + 1
                    If msgSend < clsSMSPack.smsBal Then
                        msgSend += dtSMS.Rows(i)("MsgCount")
                        If clsSMSPack.sendSMSGeneral(dtSMS.Rows(i)("MobNo"), dtSMS.Rows(i)("SMS"), "") = True Then
                            status = "Send"
                            SendSmsCount = SendSmsCount + 1
                        Else
                            status = "Not send"
                        End If
                        setTextTOFile(w, dtSMS.Rows(i)("MobNo"), dtSMS.Rows(i)("Name"), status, dtSMS.Rows(i)("SMS"))
                    Else
                        Exit For
                    End If
                ElseIf result = False And IsDBNull(dtSMS.Rows(i)("MobNo")) = False Then
                    status = "Invalid Mobile No"
                    setTextTOFile(w, dtSMS.Rows(i)("InValidMobNo"), dtSMS.Rows(i)("Name"), status, dtSMS.Rows(i)("SMS"))
                Else
                    result = False
                    status = "Invalid Mobile No"
                    setTextTOFile(w, IIf(IsDBNull(dtSMS.Rows(i)("MobNo")) = False, dtSMS.Rows(i)("MobNo"), ""), dtSMS.Rows(i)("Name"), status, dtSMS.Rows(i)("SMS"))
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Each entry starts with a blank line, then the date and time run through SetToLength with
    ''' widths 12 and 10 and prefixed to the message. Flush after every entry pushes each line to
    ''' the stream as soon as it is written.
    ''' </summary>
    Public Sub LogWriteSMS(ByVal logMessage As String, ByVal w As TextWriter)
        w.Write(vbNewLine)
        Dim logDate As String
        Dim strdateTostr As String = SetToLength(Date.Now.ToShortDateString, 12, " ", "Right")
        Dim strtimetostr As String = SetToLength(Date.Now.ToShortTimeString, 10, " ", "Right")

        logDate = strdateTostr & strtimetostr
        logMessage = logDate & logMessage
        w.WriteLine("{0}", logMessage)

        w.Flush()
    End Sub
    ''' <summary>
    ''' Thin pass-through, so SMS and email rows share LogWriteSMS's timestamp prefix.
    ''' </summary>
    Private Sub saveSMSFile(strMsg As String, w As StreamWriter)

        LogWriteSMS(strMsg, w)

    End Sub
    ''' <summary>
    ''' Column widths are 18 for the mobile number, 40 for the name and 22 for the status. The
    ''' message width is its own length plus 10, so a 25-character message gets width 35 and the
    ''' last column is never fixed.
    ''' </summary>
    Private Sub setTextTOFile(w As StreamWriter, mob As String, contName As String, sendStatus As String, strmsg As String)
        Dim strText As String
        Dim strSearch As String = " "
        Dim strDirection As String = "Right"
        strText = SetToLength(mob, 18, strSearch, strDirection) & SetToLength(contName, 40, strSearch, strDirection) & SetToLength(sendStatus, 22, strSearch, strDirection) & SetToLength(strmsg, Len(strmsg) + 10, strSearch, strDirection)
        saveSMSFile(strText, w)
    End Sub
    ''' <summary>
    ''' Unlike LogWriteSMS, this writes the text with no timestamp, after a blank line.
    ''' </summary>
    Public Sub LogWriteHeading(ByVal logMessage As String, ByVal w As TextWriter)
        w.Write(vbNewLine)
        w.WriteLine("{0}", logMessage)
        w.Flush()
    End Sub
    ''' <summary>
    ''' Checks run in order and stop at the first failure. Because Or is used, both getParams
    ''' lookups run even when the first is empty. A failed internet check returns False without
    ''' showing a message here.
    ''' </summary>
    Public Function ValidSendEmail() As Boolean
        If String.IsNullOrWhiteSpace(Trim(rtxtSMS.Text)) Then
            rtxtSMS.Clear()
            uMsgE("Enter message to send ")
            rtxtSMS.Focus()
            Return False
        ElseIf getParams("USER_EMAIL_ID", conReg, Nothing) = "" Or getParams("EMAIL_VALIDATION_CODE", conReg, Nothing) = "" Then
            uMsgE("Validation of Email Id not done")
            Return False
        ElseIf clsSMSPack.CheckInternetConnection = False Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Only the status column has a fixed width (15). The email, name and message widths grow with
    ''' their own lengths plus 10, 5 and 10.
    ''' </summary>
    Private Sub setTextTOFileEmail(w As StreamWriter, email As String, strname As String, strmsgStatus As String, strmsg As String)
        Dim strText As String
        Dim strSearch As String = " "
        Dim strDirection As String = "Right"
        strText = SetToLength(email, Len(email) + 10, strSearch, strDirection) & SetToLength(strname, Len(strname) + 5, strSearch, strDirection) & SetToLength(strmsgStatus, 15, strSearch, strDirection) & SetToLength(strmsg, Len(strmsg) + 10, strSearch, strDirection)
        saveSMSFile(strText, w)
    End Sub
    ''' <summary>
    ''' fillSMS runs for every row before validation, so rtxtSMS.Text holds that row's message when
    ''' it is logged. Rows with a null or invalid email set mailFlag and write nothing. Valid rows
    ''' are logged with status "Send"; this method makes no send call itself.
    ''' </summary>
    Private Sub contentFillEmail()
        Dim status As String
        Dim vbEvent As Boolean
        For i As Integer = 0 To dtSMS.Rows.Count - 1
            fillSMS(i, dtSMS)
            If IsDBNull(dtSMS.Rows(i)("Email")) = False Then
                vbEvent = checkValidEmail(dtSMS.Rows(i)("Email"))
            Else
                vbEvent = False
            End If

            If vbEvent = False Then
                mailFlag = True
            End If

            If vbEvent = True Then
                status = "Send"
                setTextTOFileEmail(w, dtSMS.Rows(i)("Email"), dtSMS.Rows(i)("Name"), status, rtxtSMS.Text)
            End If
        Next
    End Sub
    ''' <summary>
    ''' DataSource is set to Nothing before Items.Clear because WinForms refuses to modify Items on
    ''' a bound combo. The formats are then reloaded, filtered by RptName equal to this form's Name.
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
        cmbFormat.DataSource = Nothing
        cmbFormat.Items.Clear()
        ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName =" & strSQL(Me.Name), cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
        rtxtSMSContent.Clear()
        tblFormatSettings.Enabled = True
        rtxtSMS.ReadOnly = False
        rtxtSMS.BackColor = Color.White
        ' Shrinks cntArray back to a single element, the same reset that smsformatSelection does.
        ReDim cntArray(0)
        lblMsgLength.Text = 0
        lblSMSCount.Text = 0
    End Sub
    ''' <summary>
    ''' Has no As clause, so it returns Object. Its checks are the message text, then an active
    ''' provider, then showSMSBalance, and it stops at the first failure.
    ''' </summary>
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
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' whr supplies the end of the "PartId in (" list, including the closing parenthesis. A part
    ''' value of -9999 uses both gcnstPart2Id and gcnstPart3Id, while part 5 gives "5)". A subject
    ''' filter is appended after that parenthesis.
    ''' </summary>
    Private Sub checkEnrtyMethod()
        Dim dt As DataTable
        Dim whr As String = ""
        If cboPart.SelectedValue = -9999 Then
            whr = gcnstPart2Id & "," & gcnstPart3Id & ")"
        Else
            whr = CLng(cboPart.SelectedValue) & ")"
        End If

        If cboSubject.SelectedValue <> -9999 Then
            whr = whr & " AND USACourseSubject.CourseSubjectId=" & CLng(cboSubject.SelectedValue)
        End If
        dt = getDataTable(" select EntryMethod from   USASubjectMaster INNER JOIN  ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)  INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)  ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)  ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId where CourseId=" & CLng(cboCourse.SelectedValue) & " and PartId in (" & whr & " And USACourseSubjectTrial.TermId = " & CLng(cboTerm.SelectedValue) & " And USACourseSubjectTrial.TrialId = " & CLng(cboTrial.SelectedValue) & " And USACourseSubjectAssessment.AssessmentId = " & CLng(cboAssessment.SelectedValue) & " And CourseId = " & CLng(cboCourse.SelectedValue), conSchool, Nothing)
        ' Only the first row's EntryMethod counts. "G" hides chkGrade, any other value becomes
        ' "M", and no rows gives "". Any value other than "M" sends the Paint handler into its
        ' per-pair branch.
        If dt.Rows.Count > 0 Then
            If dt.Rows(0)("EntryMethod") = "G" Then
                chkGrade.Visible = False
                entryMethod = "G"
            Else
                chkGrade.Visible = True
                entryMethod = "M"
            End If
        Else
            entryMethod = ""
        End If
    End Sub

    ''' <summary>
    ''' Clears both text boxes. The content box's visibility depends on the selected format only
    ''' when a real format is chosen.
    ''' </summary>
    Private Sub smsformatSelection()
        ReDim cntArray(0)

        rtxtSMS.Clear()
        rtxtSMSContent.Clear()

        If cmbFormat.SelectedValue <> -99999 And cmbFormat.SelectedValue <> Nothing Then
            If Not isIncludeContentInFormat() Then
                rtxtSMSContent.Visible = False
            Else
                rtxtSMSContent.Visible = True
            End If
        End If

        totMsgCnt = 0
        rtxtSMS.BackColor = (Color.FromArgb(215, 224, 238))
        ' When SMScontentChange returns True, the content box is shown in front with strReplace,
        ' and rtxtSMS becomes read-only.
        If SMScontentChange(msgStrg, cmbFormat.SelectedValue) Then
            rtxtSMS.ReadOnly = True
            rtxtSMSContent.Visible = True
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.Text = strReplace
        End If
        ' fillScoreSheet runs before the preview, and the first row fills the preview only when
        ' dtSMS has rows. rtxtSMS ends read-only either way.
        fillScoreSheet()
        If dtSMS.Rows.Count > 0 Then
            fillSMS(0, dtSMS)
            firstMember = 0
        End If
        lblSMSCount.Text = msgcount()
        rtxtSMS.ReadOnly = True
    End Sub
    ''' <summary>
    ''' Startup runs init and then focuses the course combo. Exceptions go to errorTrap.
    ''' </summary>
    Private Sub frmTrialMarkEntryRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try


            init()
            cboCourse.Focus()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The ActiveControl name check limits the cascade to changes from the user's own combo. When
    ''' fillPart and the other fill methods change a lower combo's selection, that combo's handler
    ''' sees cboCourse as active and does nothing. A course change refills every lower list, then
    ''' drops the old report data and the header bands.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If (Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing And cboCourse.SelectedValue <> -99999) Then

                    fillDivision()
                    fillPart()
                    fillSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    initGrid()
                    refreshGrid()

                    dt.Clear()
                    ShowHeaders = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The part change refills subject, assessment, term and trial, leaving course and division
    ''' untouched.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboPart" Then
                    fillSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    initGrid()
                    refreshGrid()
                    dt.Clear()
                    ShowHeaders = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The subject change refills assessment, term and trial, then clears the grid and report data.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    fillAssessment()
                    fillTerm()
                    fillTrial()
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


    ''' <summary>
    ''' The assessment change refills term and trial only.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    fillTerm()
                    fillTrial()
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


    ''' <summary>
    ''' This is the only handler that calls checkEnrtyMethod, after the grid is reset. Trial -9999
    ''' forces chkGrade visible even when the entry method "G" has just hidden it.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboTrial" And cboTrial.SelectedValue <> Nothing Then
                    initGrid()
                    refreshGrid()
                    ShowHeaders = False
                    checkEnrtyMethod()
                    dt.Clear()
                    If cboTrial.SelectedValue = -9999 Then
                        chkGrade.Visible = True
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The term change refills trial but does not recompute entryMethod. chkGrade is shown only if
    ''' the refilled trial selection is -9999.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    fillTrial()
                    initGrid()
                    refreshGrid()
                    ShowHeaders = False
                    dt.Clear()
                    If cboTrial.SelectedValue = -9999 Then
                        chkGrade.Visible = True
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is reset on both the success and the error path, so a failed refresh does not
    ''' leave the wait cursor showing.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            cboCourse.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The grid is rebuilt and filled only when isValidView passes.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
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

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub dgvTrialMarkEntryRpt_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvTrialMarkEntryRpt.CellPainting
    End Sub

    ''' <summary>
    ''' Invalidates only the top half of the header area. The Paint handler then redraws its bands
    ''' with the new column widths.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvTrialMarkEntryRpt.ColumnWidthChanged
        Try


            Dim rc As Rectangle = dgvTrialMarkEntryRpt.DisplayRectangle
            rc.Height = dgvTrialMarkEntryRpt.ColumnHeadersHeight / 2
            dgvTrialMarkEntryRpt.Invalidate(rc)

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Draws on top of the finished grid, and only while ShowHeaders is True. Columns from 7 onward
    ''' are taken in pairs (j, j+1), with one band per pair labelled Information3List(n). With
    ''' HeaderList.Count 11, j takes the values 7 and 9, giving two bands over columns 7–8 and 9–10.
    ''' Each band is inset by 1 pixel and is half the header height minus 4.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_Paint(sender As Object, e As PaintEventArgs) Handles dgvTrialMarkEntryRpt.Paint

        Try

            If ShowHeaders = True Then
                Dim n As Integer = 0
                Dim j As Integer = 7
                Dim RCT As Rectangle
                Dim W As Integer

                ' In mark mode with grades unchecked, every band spans both columns of its pair:
                ' the second column's width W is added to the first's, minus 2.
                If chkGrade.Checked = False And entryMethod = "M" Then


                    For j = 7 To HeaderList.Count - 1 Step 2

                        RCT = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(j, -1, True)
                        W = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(j + 1, -1, True).Width
                        RCT.X += 1
                        RCT.Y += 1
                        RCT.Width += W - 2
                        RCT.Height = RCT.Height / 2 - 4
                        e.Graphics.FillRectangle(New SolidBrush(Color.LightGray), RCT)

                        Dim stringFormat As New StringFormat()
                        stringFormat.Alignment = StringAlignment.Center
                        stringFormat.LineAlignment = StringAlignment.Center

                        e.Graphics.DrawString(Information3List(n), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), RCT, stringFormat)
                        n += 1
                    Next
                Else
                    For j = 7 To HeaderList.Count - 1 Step 2
                        Dim C As Integer
                        Dim RCT1 As Rectangle
                        ' For a pair whose entry type is "M", the band covers only the second
                        ' column when chkGrade is checked, and both columns otherwise. Any other
                        ' entry type always covers only the second column, with C set to 0.
                        If Information3List_Entry(n) = "M" Then

                            If chkGrade.Checked = True Then
                                RCT1 = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(j + 1, -1, True)
                                C = 0
                            Else
                                RCT1 = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(j, -1, True)

                                C = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(j + 1, -1, True).Width
                            End If

                        Else
                            C = 0
                            RCT1 = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(j + 1, -1, True)

                        End If
                        RCT1.X += 1
                        RCT1.Y += 1
                        RCT1.Width += C - 2
                        RCT1.Height = RCT1.Height / 2 - 4
                        e.Graphics.FillRectangle(New SolidBrush(Color.LightGray), RCT1)

                        Dim stringFormat1 As New StringFormat()
                        stringFormat1.Alignment = StringAlignment.Center
                        stringFormat1.LineAlignment = StringAlignment.Center

                        e.Graphics.DrawString(Information3List(n), dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), RCT1, stringFormat1)
                        n += 1

                    Next
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
