' Lets the user edit SMS formats for this report and reloads the format list afterwards. The
' selected format id is copied into gSelCustomFormatID and into FrmCustomFormat, which opens
' modally. Once it closes, cmbFormat is refilled from CustomSMSFormat rows whose RptName equals
' this form's name, the id is reselected, and gSelCustomFormatID is reset to -1.
Partial Public Class frmco_scholasticAssessmentRpt
   Inherits System.Windows.Forms.Form

   Private Sub tblFormatSettings_Click(sender As Object, e As EventArgs) Handles tblFormatSettings.Click
      Me.Cursor = Cursors.WaitCursor
      If cmbFormat.DroppedDown Then cmbFormat.DroppedDown = False
      Try
         Dim alFormatId As New ArrayList, alFormatName As New ArrayList
         gSelCustomFormatID = CInt(cmbFormat.SelectedValue)
         With My.Forms.FrmCustomFormat
            ' Each id pairs by position with the name at the same index in alFormatName, so both
            ' lists must keep the same length and order.
            alFormatId.Add(CByte(9)) : alFormatId.Add(CByte(10)) : alFormatId.Add(CByte(11))
            alFormatName.Add("Guardian Name") : alFormatName.Add("ScoreSheet") : alFormatName.Add("Student Name")
            .getContents(alFormatId, alFormatName)
            .gSelCustomFormatID = CInt(cmbFormat.SelectedValue)
            .rptFormName = Me.Name
            .StartPosition = FormStartPosition.Manual
            My.Forms.FrmCustomFormat.Location = New Point(tbSendSms.Left + Me.Left, tbSendSms.Top + Me.Top)
            .ShowDialog()
            My.Forms.FrmCustomFormat.BringToFront()
         End With

         cmbFormat.DataSource = Nothing : cmbFormat.Items.Clear() : ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where RptName = " & strSQL(Me.Name), cmbFormat, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
         If cmbFormat.SelectedValue <> -1L And gSelCustomFormatID = -1L Then smsTabRefresh()
         cmbFormat.SelectedValue = gSelCustomFormatID
         ' If the reloaded list no longer holds the saved id, the selection is set to -99999
         ' instead.
         gSelCustomFormatID = -1 : If cmbFormat.SelectedValue = Nothing Then cmbFormat.SelectedValue = -99999
         Me.Cursor = Cursors.Default
      Catch ex As Exception
         Me.Cursor = Cursors.Default
         errorTrap(ex.Message, "Item")
      End Try
   End Sub
   Private Sub btnSmsTabRefresh_Click(sender As Object, e As EventArgs) Handles btnSmsTabRefresh.Click
      Try
         smsTabRefresh() : rtxtSMS.Focus()
      Catch ex As Exception
         errorTrap(ex.Message, "Item")
      End Try
   End Sub
End Class
