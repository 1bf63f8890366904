Partial Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form


    Friend WithEvents grpbxAssessment As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents CboDivison As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cboCourse As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents dgvTrialMarkEntryRpt As DataGridView
    Friend WithEvents cboPart As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents cboAssessment As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents cboTerm As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents cboTrial As ComboBox
    Friend WithEvents Label14 As Label
    Friend WithEvents chkAdmission As CheckBox
    Friend WithEvents chkGrade As CheckBox
    Friend WithEvents btnView As Button
    Friend WithEvents btnSMS As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents btnPrint As Button
    Friend WithEvents tbSendSms As TabControl
    Friend WithEvents TbpSendSMS As TabPage
    Friend WithEvents grpOccassionalMsgs As GroupBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tblFormatSettings As ToolStripButton
    Friend WithEvents lnkSMSBal As LinkLabel
    Friend WithEvents rtxtSMS As RichTextBox
    Friend WithEvents btnNext As Button
    Friend WithEvents btnSmsTabRefresh As Button
    Friend WithEvents btnPrev As Button
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents chkSMS As CheckBox
    Friend WithEvents chkEmail As CheckBox
    Friend WithEvents btnSendCancel As Button
    Friend WithEvents btnSend As Button
    Friend WithEvents cmbFormat As ComboBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents rtxtSMSContent As RichTextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents lblSMSCount As Label
    Friend WithEvents lblMsgLength As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
End Class
