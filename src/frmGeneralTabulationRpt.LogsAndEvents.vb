' Logs SMS and email sends to a text file as fixed-width, time-stamped lines, checks whether a
' message may be sent, and runs the SMS format panel and the selection combos of the tabulation
' report form. Both line builders go through saveSMSFile to LogWriteSMS, so every logged row gets
' the same date and time prefix and is flushed at once. The combo handlers cascade: a user change
' reloads the dependent lists, resets the grid, clears dt and sets ShowHeaders to False, so the
' grouped header captions stay hidden until a new view. Print copies subjects missing from
' hashTableSubj into dtRpt before opening the report.
Imports eSSOnline.UnicodeCryptor
Imports System.IO
Imports Newtonsoft.Json.Linq


Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Writes a line break first, so consecutive entries are separated by an empty line, then the
    ''' message prefixed by a date column of width 12 and a time column of width 10 as passed to
    ''' SetToLength.
    ''' </summary>
    Public Sub LogWriteSMS(ByVal logMessage As String, ByVal w As TextWriter)
        'Creating Log with Date and Time for Every Entry"
        w.Write(Constants.vbCrLf)
        Dim dateVal As String
        Dim timeVal As String

        dateVal = Date.Now.ToShortDateString
        timeVal = Date.Now.ToShortTimeString
        logMessage = SetToLength(dateVal, 12, " ", "Right") + SetToLength(timeVal, 10, " ", "Right") + logMessage
        w.WriteLine("{0}", logMessage)

        'Update the underlying file even if the File is not closed.
        w.Flush()
    End Sub

    ''' <summary>
    ''' Single path for SMS and email rows alike, so both kinds of log line carry the timestamp
    ''' prefix and are flushed per entry.
    ''' </summary>
    Private Sub saveSMSFile(ByVal strMsg As String, ByVal w As IO.StreamWriter)
        LogWriteSMS(strMsg, w)
    End Sub

    Private Sub setTextTOFile(ByVal w As IO.StreamWriter, ByVal mob As String, ByVal contName As String, ByVal sendStatus As String, ByVal strmsg As String)
        Dim logLine As String
        Dim msgpadchar As String = " "
        Dim msgjustify As String = "Right"
        ' Mobile, name and status use fixed widths of 18, 40 and 22, so these columns line up from
        ' row to row; the message field is always its own length plus 10, e.g. a 30-character
        ' message gets width 40.
        logLine = SetToLength(mob, 18, msgpadchar, msgjustify) + SetToLength(contName, 40, msgpadchar, msgjustify) + SetToLength(sendStatus, 22, msgpadchar, msgjustify) + SetToLength(strmsg, Len(strmsg) + 10, msgpadchar, msgjustify)
        saveSMSFile(logLine, w)
    End Sub

    ''' <summary>
    ''' Same layout as LogWriteSMS but with no date or time prefix, so a heading stands on its own
    ''' line after a line break.
    ''' </summary>
    Public Sub LogWriteHeading(ByVal logMessage As String, ByVal w As TextWriter)
        'Heading"
        w.Write(Constants.vbCrLf)
        w.WriteLine("{0}", logMessage)

        'Update the underlying file even if the File is not closed.
        w.Flush()
    End Sub
    ''' <summary>
    ''' Runs three checks in order and returns False at the first failure: non-blank message text,
    ''' then stored email id and validation code, then the internet connection; True only when all
    ''' pass.
    ''' </summary>
    Public Function ValidSendEmail() As Boolean
        ' Whitespace-only text is cleared so the box is empty when focus returns to it.
        If String.IsNullOrWhiteSpace(Trim(rtxtSMS.Text)) Then
            rtxtSMS.Clear()
            uMsgE("Enter message to send ")
            rtxtSMS.Focus()
            ValidSendEmail = False
            Exit Function
        End If

        ' Either setting being empty blocks sending; with Or both getParams calls run even when
        ' the first is already empty.
        If getParams("USER_EMAIL_ID", conReg, Nothing) = "" Or getParams("EMAIL_VALIDATION_CODE", conReg, Nothing) = "" Then
            uMsgE("Validation of Email Id not done")
            ValidSendEmail = False
            Exit Function
        End If

        ' This function shows no message of its own for this case before returning False.
        If Not clsSMSPack.CheckInternetConnection() Then
            ValidSendEmail = False
            Exit Function
        End If

        ValidSendEmail = True
    End Function

    ''' <summary>
    ''' Unlike the SMS layout, email and name widths grow with their values (length plus 10 and plus
    ''' 5), so a 20-character address takes 30 columns and a 12-character name takes 17; only the
    ''' status column is fixed at 15.
    ''' </summary>
    Private Sub setTextTOFileEmail(ByVal w As IO.StreamWriter, ByVal email As String, ByVal strname As String, ByVal strmsgStatus As String, ByVal strmsg As String)
        Dim logLine As String
        Dim msgpadchar As String = " "
        Dim msgjustify As String = "Right"
        logLine = SetToLength(email, Len(email) + 10, msgpadchar, msgjustify) + SetToLength(strname, Len(strname) + 5, msgpadchar, msgjustify) + SetToLength(strmsgStatus, 15, msgpadchar, msgjustify) + SetToLength(strmsg, Len(strmsg) + 10, msgpadchar, msgjustify)
        saveSMSFile(logLine, w)
    End Sub
    ''' <summary>
    ''' For each row of dtSMS it fills the SMS text for that row, then logs rows with a usable
    ''' address to the form-level writer w, which must already be open.
    ''' </summary>
    Private Sub contentFillEmail()
        Dim MsgSend As String
        Dim validEmail As Boolean

        For i As Integer = 0 To dtSMS.Rows.Count - 1

            fillSMS(i, dtSMS)

            ' A DBNull address is treated as invalid without calling checkValidEmail.
            If Not IsDBNull(dtSMS.Rows(i).Item("Email")) Then
                validEmail = checkValidEmail(dtSMS.Rows(i).Item("Email"))
            Else
                validEmail = False
            End If

            ' mailFlag is only ever set to True here, never cleared, so after the loop it tells
            ' whether at least one row had no valid address.
            If validEmail = False Then
                mailFlag = True
            End If

            If validEmail Then
                MsgSend = "Send"
                ' The logged message is the current rtxtSMS text, which fillSMS has just set for
                ' row i.
                setTextTOFileEmail(w, dtSMS.Rows(i).Item("Email"), dtSMS.Rows(i).Item("Name"), MsgSend, rtxtSMS.Text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets the SMS tab to its empty state and reloads the list of saved formats.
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

        ' The DataSource must be cleared before Items.Clear, since Windows Forms does not allow
        ' changing Items of a data-bound ComboBox.
        cmbFormat.DataSource = Nothing
        cmbFormat.Items.Clear()
        ' The filter uses this form's Name, so only formats saved for this report are offered.
        ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName = '" & Me.Name & "'", cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)

        rtxtSMSContent.Clear()

        tblFormatSettings.Enabled = True
        rtxtSMS.ReadOnly = False
        rtxtSMS.BackColor = Color.White
        ' Leaves cntArray with a single element rather than none.
        ReDim cntArray(0)
        lblMsgLength.Text = 0
        lblSMSCount.Text = 0
    End Sub

    ''' <summary>
    ''' Declared with no return type, so it returns an Object holding the Boolean; checks message
    ''' text, an active provider and the SMS balance in that order.
    ''' </summary>
    Private Function isSendable()
        If String.IsNullOrWhiteSpace(Trim(rtxtSMS.Text)) Then
            rtxtSMS.Clear()
            uMsgE("Enter message to send ")
            rtxtSMS.Focus()
            isSendable = False
            Exit Function
        End If

        If clsSMSPack.setProviderId = Nothing Then
            uMsgE("There is no active provider")
            isSendable = False
            Exit Function
        End If
        If Not clsSMSPack.showSMSBalance() Then
            isSendable = False
            Exit Function
        End If
        isSendable = True
    End Function

    ''' <summary>
    ''' A digit is refused when appending it would push the value above 100: with "10" in the box
    ''' and '5' typed, "105" compares as 105 &gt; 100 and the key is marked handled; "" plus '5'
    ''' gives 5 and passes.
    ''' </summary>
    Public Function PercentageTextBox(ByVal txt As TextBox, ByVal IntegerTextBox As Boolean, ByVal e As KeyPressEventArgs, Optional ByVal decimalPlace As Integer = 2, Optional NetgativeSign As Boolean = False) As Boolean

        If IsNumeric(e.KeyChar) Then
            If (txt.Text + e.KeyChar) > 100 Then
                e.Handled = True
                Exit Function
            End If
        End If


        ' Keys that pass the cap, including the decimal point, go on to decimalTextBox with two
        ' decimal places.
        decimalTextBox(txt, False, e, 2, False)

    End Function

    ''' <summary>
    ''' Applies the chosen SMS format: clears both text boxes, previews the message for the first
    ''' member and updates the SMS count.
    ''' </summary>
    Private Sub smsformatSelection()

        ReDim cntArray(0)
        rtxtSMS.Clear()
        rtxtSMSContent.Clear()
        ' The -99999 value and an empty selection skip the visibility change, leaving
        ' rtxtSMSContent as it was.
        If cmbFormat.SelectedValue <> -99999 And cmbFormat.SelectedValue <> Nothing Then
            If Not isIncludeContentInFormat() Then
                rtxtSMSContent.Visible = False
            Else
                rtxtSMSContent.Visible = True
            End If

        End If

        totMsgCnt = 0
        ' Shaded background marks the box as read-only, which it becomes at the end of this
        ' method.
        rtxtSMS.BackColor = Color.FromArgb(215, 224, 238)

        ' When the format changes the content, the replaced text in strReplace is shown in
        ' rtxtSMSContent brought in front of rtxtSMS.
        If SMScontentChange(msgStrg, cmbFormat.SelectedValue) Then
            rtxtSMS.ReadOnly = True
            rtxtSMSContent.Visible = True
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.BringToFront()
            rtxtSMSContent.Text = strReplace
        End If
        fillScoreSheet()

        ' The preview uses only row 0, and only when there are rows; firstMember records that row.
        If dtSMS.Rows.Count > 0 Then
            fillSMS(0, dtSMS)
            firstMember = 0
        End If

        Me.lblSMSCount.Text = msgcount()

        rtxtSMS.ReadOnly = True

    End Sub

    ''' <summary>
    ''' The reload chain runs only when this combo is the focused control, so changes made while
    ''' another control has focus do not cascade.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing And cboCourse.SelectedValue <> -99999 Then
                    fillDivision()
                    fillSubject()
                    fillTerm()
                    FillOptionCombo()
                    initGrid()
                    refreshGrid()
                    dt.Clear()
                    ShowHeaders = False
                    EnableShowOption(cboCourse)
                End If

                ' This check sits outside the focus test, so a value of -9999 always unchecks and
                ' disables Student-wise.
                If cboCourse.SelectedValue = -9999 Then
                    ChkStudentswise.Checked = False
                    ChkStudentswise.Enabled = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" And cboSubject.SelectedValue <> -99999 Then
                    FillOptionCombo()
                    initGrid()
                    refreshGrid()
                    ShowHeaders = False
                    dt.Clear()
                End If

                ' -9999 enables Subject-wise and Promotion-based and checks Promotion-based; any
                ' other value unchecks and disables all three options, including Student-wise.
                If cboSubject.SelectedValue = -9999 Then
                    chkSubjectwise.Enabled = True
                    ChkPromotionBased.Enabled = True
                    ChkPromotionBased.Checked = True
                Else
                    chkSubjectwise.Enabled = False
                    ChkStudentswise.Enabled = False
                    chkSubjectwise.Checked = False
                    ChkStudentswise.Checked = False
                    ChkPromotionBased.Enabled = False
                    ChkPromotionBased.Checked = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the course and subject handlers, no sentinel value stops the reload here.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    FillOptionCombo()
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
    ''' The cursor is reset on both the normal and the error path.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try

            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            cboSection.Focus()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The grid is rebuilt only when isValidView passes.
    ''' </summary>
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try

            Me.Cursor = Cursors.WaitCursor
            If isValidView() Then
                initGrid()
                FillGrid()
            End If
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try

            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub



    Private Sub dgvTrialMarkEntryRpt_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvTrialMarkEntryRpt.CellPainting

    End Sub

    ''' <summary>
    ''' In Student-wise mode a width change invalidates the top half of the header, so the Paint
    ''' handler redraws the group captions at the new widths.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvTrialMarkEntryRpt.ColumnWidthChanged
        Try
            If ChkStudentswise.Checked = True Then
                Dim rtHeader As Rectangle = dgvTrialMarkEntryRpt.DisplayRectangle
                rtHeader.Height = dgvTrialMarkEntryRpt.ColumnHeadersHeight / 2
                dgvTrialMarkEntryRpt.Invalidate(rtHeader)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Draws one caption per hashTableTerm entry over each group of three columns, starting at
    ''' column 10: the first spans columns 10 to 12, the next 13 to 15.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles dgvTrialMarkEntryRpt.Paint
        Try
            If ShowHeaders AndAlso (hashTableTerm IsNot Nothing And hashTableTerm.Count > 0) AndAlso (dtTempSub IsNot Nothing And dtTempSub.Rows.Count > 0) AndAlso ChkStudentswise.Checked = True Then
                Dim strHeading As String

                Dim x As Integer = 10
                Dim w As Integer

                Dim entryTest As Object
                For Each entryTest In hashTableTerm
                    w = 0
                    strHeading = entryTest.Value


                    ' Row index -1 addresses the column header cell.
                    Dim r1 As Rectangle = dgvTrialMarkEntryRpt.GetCellDisplayRectangle(x, -1, True)
                    r1.X += 1
                    r1.Y += 1

                    For intHeader As Integer = 0 To 2
                        w += dgvTrialMarkEntryRpt.GetCellDisplayRectangle(x + intHeader, -1, True).Width
                    Next
                    r1.Width = w - 2
                    ' With a header cell 60 pixels high, the caption gets 60 / 2 - 15 = 15 pixels.
                    r1.Height = (r1.Height / 2) - 15

                    Using b As New Pen(SystemColors.ActiveBorder)
                        ' The line at r1.Bottom lies just below the filled area, so the fill that
                        ' follows does not cover it.
                        e.Graphics.DrawLine(b, r1.X, r1.Bottom, r1.Right, r1.Bottom)
                    End Using


                    e.Graphics.FillRectangle(New System.Drawing.SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.BackColor), r1)
                    Dim fmtTestCaps As New StringFormat()
                    fmtTestCaps.Alignment = StringAlignment.Center
                    fmtTestCaps.LineAlignment = StringAlignment.Center
                    e.Graphics.DrawString(strHeading, dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font, New System.Drawing.SolidBrush(dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.ForeColor), r1, fmtTestCaps)

                    ' Moves to the first column of the next three-column group.
                    x += 3
                Next

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Before printing, adds to dtRpt every subject row of dt whose CourseSubjectId is not a key of
    ''' hashTableSubj.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim flag As Boolean
        Try

            If dtRpt.Rows.Count > 0 And dgvTrialMarkEntryRpt.Rows.Count > 0 Then
                ' j starts at the current row count, which is the index of each row Rows.Add
                ' appends.
                Dim j As Integer = dtRpt.Rows.Count

                For Each drPrint As Object In dt.Rows
                    For Each entry As Object In hashTableSubj

                        ' flag is reset per entry, so after the scan it is True only when a
                        ' matching key stopped the loop.
                        flag = False
                        If entry.key = drPrint.Item("CourseSubjectId") Then
                            flag = True
                            Exit For
                        End If

                    Next

                    If flag = False Then
                        dtRpt.Rows.Add()
                        dtRpt.Rows(j).Item("CourseSubjectId") = drPrint.Item("CourseSubjectId")
                        dtRpt.Rows(j).Item("SubjectName") = drPrint.Item("SubjectName")
                        dtRpt.Rows(j).Item("ShortName") = drPrint.Item("ShortName")
                        dtRpt.Rows(j).Item("SlOrder") = drPrint.Item("SlOrder")
                        j = j + 1
                    End If

                Next

                Set_Parameter_Print()
                ' The report form is closed first, then given this form's name and shown again.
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

    Private Sub CboDivison_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboDivison.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then

                If Me.ActiveControl.Name = "CboDivison" Then
                    fillSubject()
                    initGrid()
                    refreshGrid()
                    ShowHeaders = False
                    dt.Clear()
                End If

                ' Runs whether or not the division combo had focus.
                EnableShowOption(CboDivison)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' KeyValue 13 is Enter; Enter moves focus from course to division, division to term, term to
    ''' subject and subject to the assessment option.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = 13 Then
            CboDivison.Focus()
        End If
    End Sub

    Private Sub CboDivison_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = 13 Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = 13 Then
            rbnAssess.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = 13 Then
            cboSubject.Focus()
        End If
    End Sub

End Class
