Partial Class frmTermPromotionRpt
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTermPromotionRpt))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkGradeForSms = New System.Windows.Forms.CheckBox()
        Me.ChkPerentage = New System.Windows.Forms.CheckBox()
        Me.chkScore = New System.Windows.Forms.CheckBox()
        Me.rtxtSMSContent = New System.Windows.Forms.RichTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblSMSCount = New System.Windows.Forms.Label()
        Me.lblMsgLength = New System.Windows.Forms.Label()
        Me.grpOccassionalMsgs = New System.Windows.Forms.GroupBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tblFormatSettings = New System.Windows.Forms.ToolStripButton()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnSmsTabRefresh = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.chkSMS = New System.Windows.Forms.CheckBox()
        Me.chkEmail = New System.Windows.Forms.CheckBox()
        Me.lnkSMSBal = New System.Windows.Forms.LinkLabel()
        Me.rtxtSMS = New System.Windows.Forms.RichTextBox()
        Me.cmbFormat = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.TbpSendSMS = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnSendCancel = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.btnView = New System.Windows.Forms.Button()
        Me.chkAdmission = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkConsolidated = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.RdnBoth = New System.Windows.Forms.RadioButton()
        Me.RdnTerm = New System.Windows.Forms.RadioButton()
        Me.RdnPromotional = New System.Windows.Forms.RadioButton()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CboDivison = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbSendSms = New System.Windows.Forms.TabControl()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnSMS = New System.Windows.Forms.Button()
        Me.dgvTrialMarkEntryRpt = New System.Windows.Forms.DataGridView()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpOccassionalMsgs.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TbpSendSMS.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tbSendSms.SuspendLayout()
        CType(Me.dgvTrialMarkEntryRpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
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
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(26, 100)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(317, 16)
        Me.Label30.TabIndex = 9
        Me.Label30.Text = "use set 'Student Details' in the 'Student->Utility' menu"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(152, 81)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(20, 16)
        Me.Label29.TabIndex = 8
        Me.Label29.Text = "or"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(26, 122)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(191, 16)
        Me.Label28.TabIndex = 7
        Me.Label28.Text = "in 'e-School  Solution' software."
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(26, 64)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(305, 16)
        Me.Label27.TabIndex = 6
        Me.Label27.Text = "use 'Student Present Details' in the 'Student' menu "
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(24, 43)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(175, 16)
        Me.Label26.TabIndex = 5
        Me.Label26.Text = "To set Guardian Mobile No ."
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(8, 42)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 16)
        Me.Label25.TabIndex = 4
        Me.Label25.Text = "2."
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(26, 21)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(286, 16)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "For sending SMS ,Guardian Mobile No. is used"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(49, 37)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(0, 16)
        Me.Label23.TabIndex = 2
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(8, 21)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(18, 16)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "1."
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Location = New System.Drawing.Point(13, -1)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 16)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Note:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkGradeForSms)
        Me.GroupBox2.Controls.Add(Me.ChkPerentage)
        Me.GroupBox2.Controls.Add(Me.chkScore)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Red
        Me.GroupBox2.Location = New System.Drawing.Point(7, 351)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(250, 51)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Score Sheet Includes"
        '
        'chkGradeForSms
        '
        Me.chkGradeForSms.AutoSize = True
        Me.chkGradeForSms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGradeForSms.ForeColor = System.Drawing.Color.Black
        Me.chkGradeForSms.Location = New System.Drawing.Point(175, 20)
        Me.chkGradeForSms.Name = "chkGradeForSms"
        Me.chkGradeForSms.Size = New System.Drawing.Size(65, 20)
        Me.chkGradeForSms.TabIndex = 363
        Me.chkGradeForSms.Text = "Grade"
        Me.chkGradeForSms.UseVisualStyleBackColor = True
        '
        'ChkPerentage
        '
        Me.ChkPerentage.AutoSize = True
        Me.ChkPerentage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkPerentage.ForeColor = System.Drawing.Color.Black
        Me.ChkPerentage.Location = New System.Drawing.Point(72, 20)
        Me.ChkPerentage.Name = "ChkPerentage"
        Me.ChkPerentage.Size = New System.Drawing.Size(97, 20)
        Me.ChkPerentage.TabIndex = 362
        Me.ChkPerentage.Text = "Percentage"
        Me.ChkPerentage.UseVisualStyleBackColor = True
        '
        'chkScore
        '
        Me.chkScore.AutoSize = True
        Me.chkScore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkScore.ForeColor = System.Drawing.Color.Black
        Me.chkScore.Location = New System.Drawing.Point(6, 20)
        Me.chkScore.Name = "chkScore"
        Me.chkScore.Size = New System.Drawing.Size(63, 20)
        Me.chkScore.TabIndex = 361
        Me.chkScore.Text = "Score"
        Me.chkScore.UseVisualStyleBackColor = True
        '
        'rtxtSMSContent
        '
        Me.rtxtSMSContent.Location = New System.Drawing.Point(6, 194)
        Me.rtxtSMSContent.MaxLength = 500
        Me.rtxtSMSContent.Name = "rtxtSMSContent"
        Me.rtxtSMSContent.Size = New System.Drawing.Size(612, 60)
        Me.rtxtSMSContent.TabIndex = 7
        Me.rtxtSMSContent.Text = ""
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(6, 297)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(225, 16)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Approx. SMS Count of One Message"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(6, 267)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(199, 16)
        Me.Label17.TabIndex = 31
        Me.Label17.Text = "Approx. Length of One Message"
        '
        'lblSMSCount
        '
        Me.lblSMSCount.AutoSize = True
        Me.lblSMSCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSMSCount.Location = New System.Drawing.Point(232, 297)
        Me.lblSMSCount.MinimumSize = New System.Drawing.Size(40, 0)
        Me.lblSMSCount.Name = "lblSMSCount"
        Me.lblSMSCount.Size = New System.Drawing.Size(40, 16)
        Me.lblSMSCount.TabIndex = 34
        Me.lblSMSCount.Text = "0"
        '
        'lblMsgLength
        '
        Me.lblMsgLength.AutoSize = True
        Me.lblMsgLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsgLength.Location = New System.Drawing.Point(208, 267)
        Me.lblMsgLength.MinimumSize = New System.Drawing.Size(40, 0)
        Me.lblMsgLength.Name = "lblMsgLength"
        Me.lblMsgLength.Size = New System.Drawing.Size(40, 16)
        Me.lblMsgLength.TabIndex = 32
        Me.lblMsgLength.Text = "0"
        '
        'grpOccassionalMsgs
        '
        Me.grpOccassionalMsgs.BackColor = System.Drawing.Color.White
        Me.grpOccassionalMsgs.Controls.Add(Me.ToolStrip1)
        Me.grpOccassionalMsgs.Location = New System.Drawing.Point(523, 33)
        Me.grpOccassionalMsgs.Name = "grpOccassionalMsgs"
        Me.grpOccassionalMsgs.Size = New System.Drawing.Size(22, 20)
        Me.grpOccassionalMsgs.TabIndex = 6
        Me.grpOccassionalMsgs.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tblFormatSettings})
        Me.ToolStrip1.Location = New System.Drawing.Point(-10, -1)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(35, 25)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "Insert Occasional Messages"
        '
        'tblFormatSettings
        '
        Me.tblFormatSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.tblFormatSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tblFormatSettings.Image = CType(resources.GetObject("tblFormatSettings.Image"), System.Drawing.Image)
        Me.tblFormatSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tblFormatSettings.Name = "tblFormatSettings"
        Me.tblFormatSettings.Size = New System.Drawing.Size(23, 22)
        Me.tblFormatSettings.Text = "ToolStripButton1"
        Me.tblFormatSettings.ToolTipText = "Format Settings"
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.GhostWhite
        Me.btnNext.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(578, 31)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(30, 25)
        Me.btnNext.TabIndex = 2
        Me.btnNext.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnSmsTabRefresh
        '
        Me.btnSmsTabRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSmsTabRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSmsTabRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSmsTabRefresh.Image = CType(resources.GetObject("btnSmsTabRefresh.Image"), System.Drawing.Image)
        Me.btnSmsTabRefresh.Location = New System.Drawing.Point(287, 5)
        Me.btnSmsTabRefresh.Name = "btnSmsTabRefresh"
        Me.btnSmsTabRefresh.Size = New System.Drawing.Size(30, 24)
        Me.btnSmsTabRefresh.TabIndex = 5
        Me.btnSmsTabRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSmsTabRefresh.UseVisualStyleBackColor = False
        '
        'btnPrev
        '
        Me.btnPrev.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPrev.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrev.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnPrev.Image = CType(resources.GetObject("btnPrev.Image"), System.Drawing.Image)
        Me.btnPrev.Location = New System.Drawing.Point(547, 31)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(30, 25)
        Me.btnPrev.TabIndex = 1
        Me.btnPrev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrev.UseVisualStyleBackColor = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.chkSMS)
        Me.GroupBox9.Controls.Add(Me.chkEmail)
        Me.GroupBox9.Controls.Add(Me.lnkSMSBal)
        Me.GroupBox9.Location = New System.Drawing.Point(0, 397)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(624, 50)
        Me.GroupBox9.TabIndex = 9
        Me.GroupBox9.TabStop = False
        '
        'chkSMS
        '
        Me.chkSMS.AutoSize = True
        Me.chkSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSMS.Location = New System.Drawing.Point(387, 20)
        Me.chkSMS.Name = "chkSMS"
        Me.chkSMS.Size = New System.Drawing.Size(59, 20)
        Me.chkSMS.TabIndex = 360
        Me.chkSMS.Text = "SMS"
        Me.chkSMS.UseVisualStyleBackColor = True
        Me.chkSMS.Visible = False
        '
        'chkEmail
        '
        Me.chkEmail.AutoSize = True
        Me.chkEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEmail.Location = New System.Drawing.Point(315, 20)
        Me.chkEmail.Name = "chkEmail"
        Me.chkEmail.Size = New System.Drawing.Size(66, 20)
        Me.chkEmail.TabIndex = 359
        Me.chkEmail.Text = "Email"
        Me.chkEmail.UseVisualStyleBackColor = True
        Me.chkEmail.Visible = False
        '
        'lnkSMSBal
        '
        Me.lnkSMSBal.AutoSize = True
        Me.lnkSMSBal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkSMSBal.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lnkSMSBal.Location = New System.Drawing.Point(8, 19)
        Me.lnkSMSBal.Name = "lnkSMSBal"
        Me.lnkSMSBal.Size = New System.Drawing.Size(146, 17)
        Me.lnkSMSBal.TabIndex = 8
        Me.lnkSMSBal.TabStop = True
        Me.lnkSMSBal.Text = "Show SMS Balance"
        '
        'rtxtSMS
        '
        Me.rtxtSMS.BackColor = System.Drawing.SystemColors.Window
        Me.rtxtSMS.Location = New System.Drawing.Point(6, 58)
        Me.rtxtSMS.MaxLength = 10000
        Me.rtxtSMS.Name = "rtxtSMS"
        Me.rtxtSMS.Size = New System.Drawing.Size(612, 130)
        Me.rtxtSMS.TabIndex = 4
        Me.rtxtSMS.Text = ""
        '
        'cmbFormat
        '
        Me.cmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormat.FormattingEnabled = True
        Me.cmbFormat.Location = New System.Drawing.Point(61, 6)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.Size = New System.Drawing.Size(225, 23)
        Me.cmbFormat.TabIndex = 0
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(8, 38)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(99, 16)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = "SMS Preview"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(8, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 16)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Format"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.chkSelectAll.Location = New System.Drawing.Point(20, 464)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(93, 20)
        Me.chkSelectAll.TabIndex = 12
        Me.chkSelectAll.Text = "Select &All"
        Me.chkSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'TbpSendSMS
        '
        Me.TbpSendSMS.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.TbpSendSMS.Controls.Add(Me.GroupBox3)
        Me.TbpSendSMS.Controls.Add(Me.GroupBox2)
        Me.TbpSendSMS.Controls.Add(Me.Label8)
        Me.TbpSendSMS.Controls.Add(Me.Label17)
        Me.TbpSendSMS.Controls.Add(Me.lblSMSCount)
        Me.TbpSendSMS.Controls.Add(Me.lblMsgLength)
        Me.TbpSendSMS.Controls.Add(Me.grpOccassionalMsgs)
        Me.TbpSendSMS.Controls.Add(Me.rtxtSMS)
        Me.TbpSendSMS.Controls.Add(Me.btnNext)
        Me.TbpSendSMS.Controls.Add(Me.btnSmsTabRefresh)
        Me.TbpSendSMS.Controls.Add(Me.btnPrev)
        Me.TbpSendSMS.Controls.Add(Me.cmbFormat)
        Me.TbpSendSMS.Controls.Add(Me.Label20)
        Me.TbpSendSMS.Controls.Add(Me.Label19)
        Me.TbpSendSMS.Controls.Add(Me.rtxtSMSContent)
        Me.TbpSendSMS.Controls.Add(Me.GroupBox4)
        Me.TbpSendSMS.Controls.Add(Me.GroupBox9)
        Me.TbpSendSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbpSendSMS.Location = New System.Drawing.Point(4, 24)
        Me.TbpSendSMS.Name = "TbpSendSMS"
        Me.TbpSendSMS.Padding = New System.Windows.Forms.Padding(3)
        Me.TbpSendSMS.Size = New System.Drawing.Size(624, 443)
        Me.TbpSendSMS.TabIndex = 0
        Me.TbpSendSMS.Text = "Send SMS"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnSendCancel)
        Me.GroupBox4.Controls.Add(Me.btnSend)
        Me.GroupBox4.Controls.Add(Me.LinkLabel1)
        Me.GroupBox4.Location = New System.Drawing.Point(0, 397)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(624, 50)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        '
        'btnSendCancel
        '
        Me.btnSendCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSendCancel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSendCancel.Image = CType(resources.GetObject("btnSendCancel.Image"), System.Drawing.Image)
        Me.btnSendCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSendCancel.Location = New System.Drawing.Point(533, 10)
        Me.btnSendCancel.Name = "btnSendCancel"
        Me.btnSendCancel.Size = New System.Drawing.Size(82, 30)
        Me.btnSendCancel.TabIndex = 362
        Me.btnSendCancel.Text = "Cance&l"
        Me.btnSendCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSendCancel.UseVisualStyleBackColor = False
        '
        'btnSend
        '
        Me.btnSend.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSend.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSend.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSend.Image = CType(resources.GetObject("btnSend.Image"), System.Drawing.Image)
        Me.btnSend.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSend.Location = New System.Drawing.Point(452, 10)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 30)
        Me.btnSend.TabIndex = 361
        Me.btnSend.Text = "&Send"
        Me.btnSend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSend.UseVisualStyleBackColor = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LinkLabel1.Location = New System.Drawing.Point(8, 19)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(146, 17)
        Me.LinkLabel1.TabIndex = 8
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Show SMS Balance"
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(820, 43)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(82, 30)
        Me.btnView.TabIndex = 11
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'chkAdmission
        '
        Me.chkAdmission.AutoSize = True
        Me.chkAdmission.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAdmission.Location = New System.Drawing.Point(746, 15)
        Me.chkAdmission.Name = "chkAdmission"
        Me.chkAdmission.Size = New System.Drawing.Size(122, 20)
        Me.chkAdmission.TabIndex = 10
        Me.chkAdmission.Text = "Show Admn No."
        Me.chkAdmission.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(316, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 17)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "*"
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(336, 12)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(250, 24)
        Me.cboTerm.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(252, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Term"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(63, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 17)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "*"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(64, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "*"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.GroupBox1.Controls.Add(Me.chkConsolidated)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.btnView)
        Me.GroupBox1.Controls.Add(Me.chkAdmission)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.cboTerm)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboSubject)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CboDivison)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboCourse)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, -4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(930, 76)
        Me.GroupBox1.TabIndex = 416
        Me.GroupBox1.TabStop = False
        '
        'chkConsolidated
        '
        Me.chkConsolidated.AutoSize = True
        Me.chkConsolidated.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConsolidated.Location = New System.Drawing.Point(606, 15)
        Me.chkConsolidated.Name = "chkConsolidated"
        Me.chkConsolidated.Size = New System.Drawing.Size(107, 20)
        Me.chkConsolidated.TabIndex = 5
        Me.chkConsolidated.Text = "Consolidated"
        Me.chkConsolidated.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RdnBoth)
        Me.GroupBox5.Controls.Add(Me.RdnTerm)
        Me.GroupBox5.Controls.Add(Me.RdnPromotional)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.GroupBox5.Location = New System.Drawing.Point(592, 42)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(78, 25)
        Me.GroupBox5.TabIndex = 6
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Grade"
        Me.GroupBox5.Visible = False
        '
        'RdnBoth
        '
        Me.RdnBoth.AutoSize = True
        Me.RdnBoth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdnBoth.ForeColor = System.Drawing.Color.Black
        Me.RdnBoth.Location = New System.Drawing.Point(10, 62)
        Me.RdnBoth.Name = "RdnBoth"
        Me.RdnBoth.Size = New System.Drawing.Size(53, 20)
        Me.RdnBoth.TabIndex = 9
        Me.RdnBoth.TabStop = True
        Me.RdnBoth.Text = "Both"
        Me.RdnBoth.UseVisualStyleBackColor = True
        '
        'RdnTerm
        '
        Me.RdnTerm.AutoSize = True
        Me.RdnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdnTerm.ForeColor = System.Drawing.Color.Black
        Me.RdnTerm.Location = New System.Drawing.Point(10, 39)
        Me.RdnTerm.Name = "RdnTerm"
        Me.RdnTerm.Size = New System.Drawing.Size(143, 20)
        Me.RdnTerm.TabIndex = 8
        Me.RdnTerm.TabStop = True
        Me.RdnTerm.Text = "(Internal + Terminal)"
        Me.RdnTerm.UseVisualStyleBackColor = True
        '
        'RdnPromotional
        '
        Me.RdnPromotional.AutoSize = True
        Me.RdnPromotional.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RdnPromotional.ForeColor = System.Drawing.Color.Black
        Me.RdnPromotional.Location = New System.Drawing.Point(10, 18)
        Me.RdnPromotional.Name = "RdnPromotional"
        Me.RdnPromotional.Size = New System.Drawing.Size(140, 20)
        Me.RdnPromotional.TabIndex = 7
        Me.RdnPromotional.TabStop = True
        Me.RdnPromotional.Text = "(Internal / Terminal)"
        Me.RdnPromotional.UseVisualStyleBackColor = True
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(336, 40)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(250, 24)
        Me.cboSubject.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(252, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Subject"
        '
        'CboDivison
        '
        Me.CboDivison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDivison.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboDivison.FormattingEnabled = True
        Me.CboDivison.Location = New System.Drawing.Point(83, 39)
        Me.CboDivison.Name = "CboDivison"
        Me.CboDivison.Size = New System.Drawing.Size(120, 24)
        Me.CboDivison.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Division"
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(83, 11)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'tbSendSms
        '
        Me.tbSendSms.Controls.Add(Me.TbpSendSMS)
        Me.tbSendSms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbSendSms.Location = New System.Drawing.Point(167, 43)
        Me.tbSendSms.Name = "tbSendSms"
        Me.tbSendSms.SelectedIndex = 0
        Me.tbSendSms.ShowToolTips = True
        Me.tbSendSms.Size = New System.Drawing.Size(632, 471)
        Me.tbSendSms.TabIndex = 422
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(442, 477)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 34)
        Me.btnRefresh.TabIndex = 15
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(536, 477)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 34)
        Me.btnClose.TabIndex = 16
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPrint.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrint.Location = New System.Drawing.Point(363, 477)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 34)
        Me.btnPrint.TabIndex = 14
        Me.btnPrint.Text = "&Print"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'btnSMS
        '
        Me.btnSMS.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSMS.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSMS.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSMS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSMS.Image = CType(resources.GetObject("btnSMS.Image"), System.Drawing.Image)
        Me.btnSMS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSMS.Location = New System.Drawing.Point(294, 477)
        Me.btnSMS.Name = "btnSMS"
        Me.btnSMS.Size = New System.Drawing.Size(65, 34)
        Me.btnSMS.TabIndex = 13
        Me.btnSMS.Text = "&SMS"
        Me.btnSMS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSMS.UseVisualStyleBackColor = False
        Me.btnSMS.Visible = False
        '
        'dgvTrialMarkEntryRpt
        '
        Me.dgvTrialMarkEntryRpt.AllowUserToAddRows = False
        Me.dgvTrialMarkEntryRpt.AllowUserToDeleteRows = False
        Me.dgvTrialMarkEntryRpt.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvTrialMarkEntryRpt.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvTrialMarkEntryRpt.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvTrialMarkEntryRpt.ColumnHeadersHeight = 25
        Me.dgvTrialMarkEntryRpt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvTrialMarkEntryRpt.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.dgvTrialMarkEntryRpt.Location = New System.Drawing.Point(3, 75)
        Me.dgvTrialMarkEntryRpt.Name = "dgvTrialMarkEntryRpt"
        Me.dgvTrialMarkEntryRpt.RowHeadersVisible = False
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvTrialMarkEntryRpt.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvTrialMarkEntryRpt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTrialMarkEntryRpt.Size = New System.Drawing.Size(930, 379)
        Me.dgvTrialMarkEntryRpt.TabIndex = 8
        Me.dgvTrialMarkEntryRpt.TabStop = False
        '
        'frmTermPromotionRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(935, 523)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnSMS)
        Me.Controls.Add(Me.dgvTrialMarkEntryRpt)
        Me.Controls.Add(Me.tbSendSms)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmTermPromotionRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUTERMREPORTPROMOTIONBASED"
        Me.Text = "Term Report - Promotion Based"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpOccassionalMsgs.ResumeLayout(False)
        Me.grpOccassionalMsgs.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TbpSendSMS.ResumeLayout(False)
        Me.TbpSendSMS.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.tbSendSms.ResumeLayout(False)
        CType(Me.dgvTrialMarkEntryRpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
