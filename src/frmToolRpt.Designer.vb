' The layout of frmToolRpt (its controls, Dispose and New are declared in frmToolRpt.vb): the
' layout of the sibling report frmTrialMarkEntryRpt with frmToolRpt's own controls.
Partial Class frmToolRpt
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnView = New System.Windows.Forms.Button()
        Me.chkGrade = New System.Windows.Forms.CheckBox()
        Me.chkAdmission = New System.Windows.Forms.CheckBox()
        Me.cboTrial = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboAssessment = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboPart = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CboDivison = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbSendSms = New System.Windows.Forms.TabControl()
        Me.TbpSendSMS = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblSMSCount = New System.Windows.Forms.Label()
        Me.lblMsgLength = New System.Windows.Forms.Label()
        Me.grpOccassionalMsgs = New System.Windows.Forms.GroupBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tblFormatSettings = New System.Windows.Forms.ToolStripButton()
        Me.rtxtSMS = New System.Windows.Forms.RichTextBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnSmsTabRefresh = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.chkSMS = New System.Windows.Forms.CheckBox()
        Me.chkEmail = New System.Windows.Forms.CheckBox()
        Me.btnSendCancel = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.lnkSMSBal = New System.Windows.Forms.LinkLabel()
        Me.cmbFormat = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.rtxtSMSContent = New System.Windows.Forms.RichTextBox()
        Me.dgvToolMarkEntryRpt = New System.Windows.Forms.DataGridView()
        Me.btnSMS = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblScoreSheet = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.tbSendSms.SuspendLayout()
        Me.TbpSendSMS.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpOccassionalMsgs.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.dgvToolMarkEntryRpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.GroupBox1.Controls.Add(Me.btnView)
        Me.GroupBox1.Controls.Add(Me.chkGrade)
        Me.GroupBox1.Controls.Add(Me.chkAdmission)
        Me.GroupBox1.Controls.Add(Me.cboTrial)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.cboTerm)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.cboAssessment)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.cboPart)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboSubject)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CboDivison)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboCourse)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(1, -5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(960, 137)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        'btnView
        '
        Me.btnView.Location = New System.Drawing.Point(859, 102)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(82, 30)
        Me.btnView.TabIndex = 15
        Me.btnView.Text = "&View"
        Me.chkGrade.AutoSize = True
        Me.chkGrade.Location = New System.Drawing.Point(669, 32)
        Me.chkGrade.Name = "chkGrade"
        Me.chkGrade.Size = New System.Drawing.Size(131, 20)
        Me.chkGrade.TabIndex = 9
        Me.chkGrade.Text = "Show Grade Only"
        Me.chkAdmission.AutoSize = True
        Me.chkAdmission.Location = New System.Drawing.Point(669, 11)
        Me.chkAdmission.Name = "chkAdmission"
        Me.chkAdmission.Size = New System.Drawing.Size(122, 20)
        Me.chkAdmission.TabIndex = 8
        Me.chkAdmission.Text = "Show Admn No."
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrial.Location = New System.Drawing.Point(397, 68)
        Me.cboTrial.Name = "cboTrial"
        Me.cboTrial.Size = New System.Drawing.Size(250, 24)
        Me.cboTrial.TabIndex = 7
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(257, 74)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(82, 16)
        Me.Label14.TabIndex = 35
        Me.Label14.Text = "Assessment"
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(375, 46)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 17)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "*"
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Location = New System.Drawing.Point(397, 41)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(250, 24)
        Me.cboTerm.TabIndex = 6
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(257, 46)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Term"
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessment.Location = New System.Drawing.Point(397, 14)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(250, 24)
        Me.cboAssessment.TabIndex = 5
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(257, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(117, 16)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "Assessment Type"
        Me.cboPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPart.Location = New System.Drawing.Point(83, 72)
        Me.cboPart.Name = "cboPart"
        Me.cboPart.Size = New System.Drawing.Size(120, 24)
        Me.cboPart.TabIndex = 3
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 16)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Part"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(64, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "*"
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Location = New System.Drawing.Point(83, 102)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(237, 24)
        Me.cboSubject.TabIndex = 4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 106)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Subject"
        Me.CboDivison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDivison.Location = New System.Drawing.Point(83, 43)
        Me.CboDivison.Name = "CboDivison"
        Me.CboDivison.Size = New System.Drawing.Size(120, 24)
        Me.CboDivison.TabIndex = 2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Division"
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Location = New System.Drawing.Point(83, 14)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(375, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 17)
        Me.Label6.Text = "*"
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(375, 74)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(14, 17)
        Me.Label13.Text = "*"
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(64, 106)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(14, 17)
        Me.Label9.Text = "*"
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 355)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(90, 16)
        Me.Label7.Text = "Score Sheet :"
        Me.TbpSendSMS.Controls.Add(Me.Label7)
        Me.lblScoreSheet.AutoSize = True
        Me.lblScoreSheet.Location = New System.Drawing.Point(100, 355)
        Me.lblScoreSheet.Name = "lblScoreSheet"
        Me.lblScoreSheet.Size = New System.Drawing.Size(0, 16)
        Me.lblScoreSheet.Text = ""
        Me.TbpSendSMS.Controls.Add(Me.lblScoreSheet)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(7, 380)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(300, 16)
        Me.Label15.Text = "(what the score sheet of each student shows)"
        Me.TbpSendSMS.Controls.Add(Me.Label15)
        Me.tbSendSms.Controls.Add(Me.TbpSendSMS)
        Me.tbSendSms.Location = New System.Drawing.Point(244, 79)
        Me.tbSendSms.Name = "tbSendSms"
        Me.tbSendSms.SelectedIndex = 0
        Me.tbSendSms.ShowToolTips = True
        Me.tbSendSms.Size = New System.Drawing.Size(632, 471)
        Me.tbSendSms.TabIndex = 413
        Me.TbpSendSMS.Controls.Add(Me.GroupBox3)
        Me.TbpSendSMS.Controls.Add(Me.Label8)
        Me.TbpSendSMS.Controls.Add(Me.Label17)
        Me.TbpSendSMS.Controls.Add(Me.lblSMSCount)
        Me.TbpSendSMS.Controls.Add(Me.lblMsgLength)
        Me.TbpSendSMS.Controls.Add(Me.grpOccassionalMsgs)
        Me.TbpSendSMS.Controls.Add(Me.rtxtSMS)
        Me.TbpSendSMS.Controls.Add(Me.btnNext)
        Me.TbpSendSMS.Controls.Add(Me.btnSmsTabRefresh)
        Me.TbpSendSMS.Controls.Add(Me.btnPrev)
        Me.TbpSendSMS.Controls.Add(Me.GroupBox9)
        Me.TbpSendSMS.Controls.Add(Me.cmbFormat)
        Me.TbpSendSMS.Controls.Add(Me.Label20)
        Me.TbpSendSMS.Controls.Add(Me.Label19)
        Me.TbpSendSMS.Controls.Add(Me.rtxtSMSContent)
        Me.TbpSendSMS.Location = New System.Drawing.Point(4, 24)
        Me.TbpSendSMS.Name = "TbpSendSMS"
        Me.TbpSendSMS.Size = New System.Drawing.Size(624, 443)
        Me.TbpSendSMS.TabIndex = 0
        Me.TbpSendSMS.Text = "Send SMS"
        Me.GroupBox3.Controls.Add(Me.Label30)
        Me.GroupBox3.Controls.Add(Me.Label29)
        Me.GroupBox3.Controls.Add(Me.Label28)
        Me.GroupBox3.Controls.Add(Me.Label27)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Location = New System.Drawing.Point(263, 260)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(355, 141)
        Me.GroupBox3.TabIndex = 36
        Me.GroupBox3.TabStop = False
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(26, 100)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(317, 16)
        Me.Label30.TabIndex = 9
        Me.Label30.Text = "use set 'Student Details' in the 'Student->Utility' menu"
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(152, 81)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(20, 16)
        Me.Label29.TabIndex = 8
        Me.Label29.Text = "or"
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(26, 122)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(191, 16)
        Me.Label28.TabIndex = 7
        Me.Label28.Text = "in 'e-School  Solution' software."
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(26, 64)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(305, 16)
        Me.Label27.TabIndex = 6
        Me.Label27.Text = "use 'Student Present Details' in the 'Student' menu "
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(24, 43)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(175, 16)
        Me.Label26.TabIndex = 5
        Me.Label26.Text = "To set Guardian Mobile No ."
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(8, 42)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 16)
        Me.Label25.TabIndex = 4
        Me.Label25.Text = "2."
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(26, 21)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(286, 16)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "For sending SMS ,Guardian Mobile No. is used"
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(49, 37)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(0, 16)
        Me.Label23.TabIndex = 2
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 21)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(18, 16)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "1."
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(13, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 16)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Note:"
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 297)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(225, 16)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Approx. SMS Count of One Message"
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 267)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(199, 16)
        Me.Label17.TabIndex = 31
        Me.Label17.Text = "Approx. Length of One Message"
        Me.lblSMSCount.AutoSize = True
        Me.lblSMSCount.Location = New System.Drawing.Point(232, 297)
        Me.lblSMSCount.Name = "lblSMSCount"
        Me.lblSMSCount.Size = New System.Drawing.Size(40, 16)
        Me.lblSMSCount.TabIndex = 34
        Me.lblSMSCount.Text = "0"
        Me.lblMsgLength.AutoSize = True
        Me.lblMsgLength.Location = New System.Drawing.Point(208, 267)
        Me.lblMsgLength.Name = "lblMsgLength"
        Me.lblMsgLength.Size = New System.Drawing.Size(40, 16)
        Me.lblMsgLength.TabIndex = 32
        Me.lblMsgLength.Text = "0"
        Me.grpOccassionalMsgs.Controls.Add(Me.ToolStrip1)
        Me.grpOccassionalMsgs.Location = New System.Drawing.Point(523, 33)
        Me.grpOccassionalMsgs.Name = "grpOccassionalMsgs"
        Me.grpOccassionalMsgs.Size = New System.Drawing.Size(22, 20)
        Me.grpOccassionalMsgs.TabIndex = 6
        Me.grpOccassionalMsgs.TabStop = False
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tblFormatSettings})
        Me.ToolStrip1.Location = New System.Drawing.Point(-10, -1)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(66, 25)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "Insert Occasional Messages"
        Me.tblFormatSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tblFormatSettings.Name = "tblFormatSettings"
        Me.tblFormatSettings.Size = New System.Drawing.Size(23, 22)
        Me.tblFormatSettings.Text = "ToolStripButton1"
        Me.tblFormatSettings.ToolTipText = "Format Settings"
        Me.rtxtSMS.Location = New System.Drawing.Point(6, 58)
        Me.rtxtSMS.MaxLength = 10000
        Me.rtxtSMS.Name = "rtxtSMS"
        Me.rtxtSMS.Size = New System.Drawing.Size(612, 130)
        Me.rtxtSMS.TabIndex = 5
        Me.rtxtSMS.Text = ""
        Me.btnNext.Location = New System.Drawing.Point(578, 31)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(30, 25)
        Me.btnNext.TabIndex = 4
        Me.btnSmsTabRefresh.Location = New System.Drawing.Point(287, 5)
        Me.btnSmsTabRefresh.Name = "btnSmsTabRefresh"
        Me.btnSmsTabRefresh.Size = New System.Drawing.Size(30, 24)
        Me.btnSmsTabRefresh.TabIndex = 2
        Me.btnPrev.Location = New System.Drawing.Point(547, 31)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(30, 25)
        Me.btnPrev.TabIndex = 3
        Me.GroupBox9.Controls.Add(Me.chkSMS)
        Me.GroupBox9.Controls.Add(Me.chkEmail)
        Me.GroupBox9.Controls.Add(Me.btnSendCancel)
        Me.GroupBox9.Controls.Add(Me.btnSend)
        Me.GroupBox9.Controls.Add(Me.lnkSMSBal)
        Me.GroupBox9.Location = New System.Drawing.Point(0, 397)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(624, 50)
        Me.GroupBox9.TabIndex = 9
        Me.GroupBox9.TabStop = False
        Me.chkSMS.AutoSize = True
        Me.chkSMS.Location = New System.Drawing.Point(387, 20)
        Me.chkSMS.Name = "chkSMS"
        Me.chkSMS.Size = New System.Drawing.Size(59, 20)
        Me.chkSMS.TabIndex = 360
        Me.chkSMS.Text = "SMS"
        Me.chkSMS.Visible = False
        Me.chkEmail.AutoSize = True
        Me.chkEmail.Location = New System.Drawing.Point(315, 20)
        Me.chkEmail.Name = "chkEmail"
        Me.chkEmail.Size = New System.Drawing.Size(66, 20)
        Me.chkEmail.TabIndex = 359
        Me.chkEmail.Text = "Email"
        Me.btnSendCancel.Location = New System.Drawing.Point(534, 12)
        Me.btnSendCancel.Name = "btnSendCancel"
        Me.btnSendCancel.Size = New System.Drawing.Size(82, 30)
        Me.btnSendCancel.TabIndex = 12
        Me.btnSendCancel.Text = "Cance&l"
        Me.btnSend.Location = New System.Drawing.Point(456, 12)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 30)
        Me.btnSend.TabIndex = 11
        Me.btnSend.Text = "&Send"
        Me.lnkSMSBal.AutoSize = True
        Me.lnkSMSBal.Location = New System.Drawing.Point(8, 19)
        Me.lnkSMSBal.Name = "lnkSMSBal"
        Me.lnkSMSBal.Size = New System.Drawing.Size(146, 17)
        Me.lnkSMSBal.TabIndex = 10
        Me.lnkSMSBal.TabStop = True
        Me.lnkSMSBal.Text = "Show SMS Balance"
        Me.cmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormat.Location = New System.Drawing.Point(61, 6)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.Size = New System.Drawing.Size(225, 23)
        Me.cmbFormat.TabIndex = 1
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(8, 38)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(99, 16)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = "SMS Preview"
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 16)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Format"
        Me.rtxtSMSContent.Location = New System.Drawing.Point(6, 194)
        Me.rtxtSMSContent.MaxLength = 500
        Me.rtxtSMSContent.Name = "rtxtSMSContent"
        Me.rtxtSMSContent.Size = New System.Drawing.Size(612, 60)
        Me.rtxtSMSContent.TabIndex = 6
        Me.rtxtSMSContent.Text = ""
        Me.dgvToolMarkEntryRpt.AllowUserToAddRows = False
        Me.dgvToolMarkEntryRpt.AllowUserToDeleteRows = False
        Me.dgvToolMarkEntryRpt.AllowUserToResizeRows = False
        Me.dgvToolMarkEntryRpt.ColumnHeadersHeight = 25
        Me.dgvToolMarkEntryRpt.Location = New System.Drawing.Point(0, 137)
        Me.dgvToolMarkEntryRpt.Name = "dgvToolMarkEntryRpt"
        Me.dgvToolMarkEntryRpt.RowHeadersVisible = False
        Me.dgvToolMarkEntryRpt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvToolMarkEntryRpt.Size = New System.Drawing.Size(960, 368)
        Me.dgvToolMarkEntryRpt.TabIndex = 2
        Me.dgvToolMarkEntryRpt.TabStop = False
        Me.btnSMS.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSMS.Location = New System.Drawing.Point(294, 516)
        Me.btnSMS.Name = "btnSMS"
        Me.btnSMS.Size = New System.Drawing.Size(65, 34)
        Me.btnSMS.TabIndex = 17
        Me.btnSMS.Text = "S&MS"
        Me.btnRefresh.Location = New System.Drawing.Point(442, 516)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 34)
        Me.btnRefresh.TabIndex = 19
        Me.btnRefresh.Text = "&Refresh"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(536, 516)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 34)
        Me.btnClose.TabIndex = 20
        Me.btnClose.Text = "&Close"
        Me.btnPrint.Location = New System.Drawing.Point(363, 516)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 34)
        Me.btnPrint.TabIndex = 18
        Me.btnPrint.Text = "&Print"
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(12, 508)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(93, 20)
        Me.chkSelectAll.TabIndex = 16
        Me.chkSelectAll.Text = "Select &All"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(960, 552)
        Me.Controls.Add(Me.tbSendSms)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.btnSMS)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.dgvToolMarkEntryRpt)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmToolRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUTOOLMARKENTRYREPORT"
        Me.Text = "Tool Mark Entry Report"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tbSendSms.ResumeLayout(False)
        Me.TbpSendSMS.ResumeLayout(False)
        Me.TbpSendSMS.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grpOccassionalMsgs.ResumeLayout(False)
        Me.grpOccassionalMsgs.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.dgvToolMarkEntryRpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
