Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

#Region " Designer Codes "

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGeneralTabulationRpt))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblTerm = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnSendCancel = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.btnView = New System.Windows.Forms.Button()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkRank = New System.Windows.Forms.CheckBox()
        Me.ChkPerentage = New System.Windows.Forms.CheckBox()
        Me.chkScore = New System.Windows.Forms.CheckBox()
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.chkSMS = New System.Windows.Forms.CheckBox()
        Me.chkEmail = New System.Windows.Forms.CheckBox()
        Me.lnkSMSBal = New System.Windows.Forms.LinkLabel()
        Me.cmbFormat = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.rtxtSMSContent = New System.Windows.Forms.RichTextBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblstar = New System.Windows.Forms.Label()
        Me.CboAssessType = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblAssess = New System.Windows.Forms.Label()
        Me.cboAssess = New System.Windows.Forms.ComboBox()
        Me.ChkPromotionBased = New System.Windows.Forms.CheckBox()
        Me.cboSection = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.rbnFemale = New System.Windows.Forms.RadioButton()
        Me.rbnMale = New System.Windows.Forms.RadioButton()
        Me.rbnAll = New System.Windows.Forms.RadioButton()
        Me.ChkStudentswise = New System.Windows.Forms.CheckBox()
        Me.chkSubjectwise = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rbnDivision = New System.Windows.Forms.RadioButton()
        Me.rbnCourse = New System.Windows.Forms.RadioButton()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtBWTo = New System.Windows.Forms.TextBox()
        Me.txtBWFrom = New System.Windows.Forms.TextBox()
        Me.txtLesser = New System.Windows.Forms.TextBox()
        Me.txtGreater = New System.Windows.Forms.TextBox()
        Me.rbnBetween = New System.Windows.Forms.RadioButton()
        Me.rbnLesser = New System.Windows.Forms.RadioButton()
        Me.rbnGreater = New System.Windows.Forms.RadioButton()
        Me.txtLast = New System.Windows.Forms.TextBox()
        Me.txtAverage = New System.Windows.Forms.TextBox()
        Me.txtTop = New System.Windows.Forms.TextBox()
        Me.rbnLast = New System.Windows.Forms.RadioButton()
        Me.rbnAverage = New System.Windows.Forms.RadioButton()
        Me.rbnTop = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbnAssess = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rbnTerm = New System.Windows.Forms.RadioButton()
        Me.rbnPeriAssess = New System.Windows.Forms.RadioButton()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CboDivison = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSMS = New System.Windows.Forms.Button()
        Me.tbSendSms = New System.Windows.Forms.TabControl()
        Me.dgvTrialMarkEntryRpt = New System.Windows.Forms.DataGridView()
        Me.grpSearch = New System.Windows.Forms.GroupBox()
        Me.btnSelStudents = New System.Windows.Forms.Button()
        Me.txtStudent = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TbpSendSMS.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpOccassionalMsgs.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.tbSendSms.SuspendLayout()
        CType(Me.dgvTrialMarkEntryRpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTerm
        '
        Me.lblTerm.AutoSize = True
        Me.lblTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTerm.ForeColor = System.Drawing.Color.Red
        Me.lblTerm.Location = New System.Drawing.Point(61, 100)
        Me.lblTerm.Name = "lblTerm"
        Me.lblTerm.Size = New System.Drawing.Size(14, 17)
        Me.lblTerm.TabIndex = 34
        Me.lblTerm.Text = "*"
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(80, 96)
        Me.cboTerm.MaxDropDownItems = 20
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(159, 24)
        Me.cboTerm.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Term"
        '
        'btnSendCancel
        '
        Me.btnSendCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSendCancel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSendCancel.Image = CType(resources.GetObject("btnSendCancel.Image"), System.Drawing.Image)
        Me.btnSendCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSendCancel.Location = New System.Drawing.Point(533, 12)
        Me.btnSendCancel.Name = "btnSendCancel"
        Me.btnSendCancel.Size = New System.Drawing.Size(82, 30)
        Me.btnSendCancel.TabIndex = 3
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
        Me.btnSend.Location = New System.Drawing.Point(452, 12)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 30)
        Me.btnSend.TabIndex = 2
        Me.btnSend.Text = "&Send"
        Me.btnSend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSend.UseVisualStyleBackColor = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(393, 16)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(59, 20)
        Me.CheckBox1.TabIndex = 13
        Me.CheckBox1.TabStop = False
        Me.CheckBox1.Text = "SMS"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(881, 119)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(91, 30)
        Me.btnView.TabIndex = 14
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(321, 16)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(66, 20)
        Me.CheckBox2.TabIndex = 12
        Me.CheckBox2.TabStop = False
        Me.CheckBox2.Text = "Email"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.chkSelectAll.Location = New System.Drawing.Point(11, 36)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(93, 20)
        Me.chkSelectAll.TabIndex = 0
        Me.chkSelectAll.TabStop = False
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
        Me.TbpSendSMS.Controls.Add(Me.GroupBox4)
        Me.TbpSendSMS.Controls.Add(Me.GroupBox9)
        Me.TbpSendSMS.Controls.Add(Me.cmbFormat)
        Me.TbpSendSMS.Controls.Add(Me.Label20)
        Me.TbpSendSMS.Controls.Add(Me.Label19)
        Me.TbpSendSMS.Controls.Add(Me.rtxtSMSContent)
        Me.TbpSendSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbpSendSMS.Location = New System.Drawing.Point(4, 24)
        Me.TbpSendSMS.Name = "TbpSendSMS"
        Me.TbpSendSMS.Padding = New System.Windows.Forms.Padding(3)
        Me.TbpSendSMS.Size = New System.Drawing.Size(624, 443)
        Me.TbpSendSMS.TabIndex = 0
        Me.TbpSendSMS.Text = "Send SMS"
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
        Me.GroupBox3.Location = New System.Drawing.Point(269, 256)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(355, 141)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(32, 96)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(317, 16)
        Me.Label30.TabIndex = 9
        Me.Label30.Text = "use set 'Student Details' in the 'Student->Utility' menu"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(158, 77)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(20, 16)
        Me.Label29.TabIndex = 8
        Me.Label29.Text = "or"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(32, 118)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(191, 16)
        Me.Label28.TabIndex = 7
        Me.Label28.Text = "in 'e-School  Solution' software."
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(32, 60)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(305, 16)
        Me.Label27.TabIndex = 6
        Me.Label27.Text = "use 'Student Present Details' in the 'Student' menu "
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(30, 39)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(175, 16)
        Me.Label26.TabIndex = 5
        Me.Label26.Text = "To set Guardian Mobile No ."
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(14, 38)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(18, 16)
        Me.Label25.TabIndex = 4
        Me.Label25.Text = "2."
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(32, 17)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(286, 16)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "For sending SMS ,Guardian Mobile No. is used"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(55, 33)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(0, 16)
        Me.Label23.TabIndex = 2
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(14, 17)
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
        Me.Label16.Location = New System.Drawing.Point(19, -4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 16)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Note:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkRank)
        Me.GroupBox2.Controls.Add(Me.ChkPerentage)
        Me.GroupBox2.Controls.Add(Me.chkScore)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Red
        Me.GroupBox2.Location = New System.Drawing.Point(13, 347)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(250, 51)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Score Sheet Includes"
        '
        'chkRank
        '
        Me.chkRank.AutoSize = True
        Me.chkRank.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRank.ForeColor = System.Drawing.Color.Black
        Me.chkRank.Location = New System.Drawing.Point(181, 16)
        Me.chkRank.Name = "chkRank"
        Me.chkRank.Size = New System.Drawing.Size(59, 20)
        Me.chkRank.TabIndex = 3
        Me.chkRank.Text = "Rank"
        Me.chkRank.UseVisualStyleBackColor = True
        '
        'ChkPerentage
        '
        Me.ChkPerentage.AutoSize = True
        Me.ChkPerentage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkPerentage.ForeColor = System.Drawing.Color.Black
        Me.ChkPerentage.Location = New System.Drawing.Point(78, 16)
        Me.ChkPerentage.Name = "ChkPerentage"
        Me.ChkPerentage.Size = New System.Drawing.Size(97, 20)
        Me.ChkPerentage.TabIndex = 2
        Me.ChkPerentage.Text = "Percentage"
        Me.ChkPerentage.UseVisualStyleBackColor = True
        '
        'chkScore
        '
        Me.chkScore.AutoSize = True
        Me.chkScore.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkScore.ForeColor = System.Drawing.Color.Black
        Me.chkScore.Location = New System.Drawing.Point(12, 16)
        Me.chkScore.Name = "chkScore"
        Me.chkScore.Size = New System.Drawing.Size(63, 20)
        Me.chkScore.TabIndex = 1
        Me.chkScore.Text = "Score"
        Me.chkScore.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 293)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(225, 16)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Approx. SMS Count of One Message"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(12, 263)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(199, 16)
        Me.Label17.TabIndex = 31
        Me.Label17.Text = "Approx. Length of One Message"
        '
        'lblSMSCount
        '
        Me.lblSMSCount.AutoSize = True
        Me.lblSMSCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSMSCount.Location = New System.Drawing.Point(238, 293)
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
        Me.lblMsgLength.Location = New System.Drawing.Point(214, 263)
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
        Me.grpOccassionalMsgs.Location = New System.Drawing.Point(529, 29)
        Me.grpOccassionalMsgs.Name = "grpOccassionalMsgs"
        Me.grpOccassionalMsgs.Size = New System.Drawing.Size(22, 20)
        Me.grpOccassionalMsgs.TabIndex = 6
        Me.grpOccassionalMsgs.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tblFormatSettings})
        Me.ToolStrip1.Location = New System.Drawing.Point(-7, -3)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(35, 25)
        Me.ToolStrip1.TabIndex = 3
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
        'rtxtSMS
        '
        Me.rtxtSMS.BackColor = System.Drawing.SystemColors.Window
        Me.rtxtSMS.Location = New System.Drawing.Point(12, 54)
        Me.rtxtSMS.MaxLength = 10000
        Me.rtxtSMS.Name = "rtxtSMS"
        Me.rtxtSMS.Size = New System.Drawing.Size(612, 130)
        Me.rtxtSMS.TabIndex = 6
        Me.rtxtSMS.Text = ""
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.GhostWhite
        Me.btnNext.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(584, 27)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(30, 25)
        Me.btnNext.TabIndex = 5
        Me.btnNext.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnSmsTabRefresh
        '
        Me.btnSmsTabRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSmsTabRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSmsTabRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSmsTabRefresh.Image = CType(resources.GetObject("btnSmsTabRefresh.Image"), System.Drawing.Image)
        Me.btnSmsTabRefresh.Location = New System.Drawing.Point(293, 1)
        Me.btnSmsTabRefresh.Name = "btnSmsTabRefresh"
        Me.btnSmsTabRefresh.Size = New System.Drawing.Size(30, 24)
        Me.btnSmsTabRefresh.TabIndex = 2
        Me.btnSmsTabRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSmsTabRefresh.UseVisualStyleBackColor = False
        '
        'btnPrev
        '
        Me.btnPrev.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPrev.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrev.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnPrev.Image = CType(resources.GetObject("btnPrev.Image"), System.Drawing.Image)
        Me.btnPrev.Location = New System.Drawing.Point(553, 27)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(30, 25)
        Me.btnPrev.TabIndex = 4
        Me.btnPrev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrev.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnSendCancel)
        Me.GroupBox4.Controls.Add(Me.btnSend)
        Me.GroupBox4.Controls.Add(Me.CheckBox1)
        Me.GroupBox4.Controls.Add(Me.CheckBox2)
        Me.GroupBox4.Controls.Add(Me.LinkLabel1)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 393)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(624, 50)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LinkLabel1.Location = New System.Drawing.Point(14, 15)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(146, 17)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Show SMS Balance"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.chkSMS)
        Me.GroupBox9.Controls.Add(Me.chkEmail)
        Me.GroupBox9.Controls.Add(Me.lnkSMSBal)
        Me.GroupBox9.Location = New System.Drawing.Point(6, 393)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(624, 50)
        Me.GroupBox9.TabIndex = 9
        Me.GroupBox9.TabStop = False
        '
        'chkSMS
        '
        Me.chkSMS.AutoSize = True
        Me.chkSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSMS.Location = New System.Drawing.Point(393, 16)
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
        Me.chkEmail.Location = New System.Drawing.Point(321, 16)
        Me.chkEmail.Name = "chkEmail"
        Me.chkEmail.Size = New System.Drawing.Size(66, 20)
        Me.chkEmail.TabIndex = 359
        Me.chkEmail.Text = "Email"
        Me.chkEmail.UseVisualStyleBackColor = True
        '
        'lnkSMSBal
        '
        Me.lnkSMSBal.AutoSize = True
        Me.lnkSMSBal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkSMSBal.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lnkSMSBal.Location = New System.Drawing.Point(14, 15)
        Me.lnkSMSBal.Name = "lnkSMSBal"
        Me.lnkSMSBal.Size = New System.Drawing.Size(146, 17)
        Me.lnkSMSBal.TabIndex = 8
        Me.lnkSMSBal.TabStop = True
        Me.lnkSMSBal.Text = "Show SMS Balance"
        '
        'cmbFormat
        '
        Me.cmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormat.FormattingEnabled = True
        Me.cmbFormat.Location = New System.Drawing.Point(67, 2)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.Size = New System.Drawing.Size(225, 23)
        Me.cmbFormat.TabIndex = 1
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(14, 34)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(99, 16)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = "SMS Preview"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(14, 4)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 16)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Format"
        '
        'rtxtSMSContent
        '
        Me.rtxtSMSContent.Location = New System.Drawing.Point(12, 190)
        Me.rtxtSMSContent.MaxLength = 500
        Me.rtxtSMSContent.Name = "rtxtSMSContent"
        Me.rtxtSMSContent.Size = New System.Drawing.Size(612, 60)
        Me.rtxtSMSContent.TabIndex = 7
        Me.rtxtSMSContent.Text = ""
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(555, 537)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 34)
        Me.btnRefresh.TabIndex = 18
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
        Me.btnClose.Location = New System.Drawing.Point(649, 537)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 34)
        Me.btnClose.TabIndex = 19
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
        Me.btnPrint.Location = New System.Drawing.Point(476, 537)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 34)
        Me.btnPrint.TabIndex = 17
        Me.btnPrint.Text = "&Print"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.GroupBox1.Controls.Add(Me.lblstar)
        Me.GroupBox1.Controls.Add(Me.CboAssessType)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lblAssess)
        Me.GroupBox1.Controls.Add(Me.cboAssess)
        Me.GroupBox1.Controls.Add(Me.ChkPromotionBased)
        Me.GroupBox1.Controls.Add(Me.cboSection)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.ChkStudentswise)
        Me.GroupBox1.Controls.Add(Me.chkSubjectwise)
        Me.GroupBox1.Controls.Add(Me.GroupBox7)
        Me.GroupBox1.Controls.Add(Me.GroupBox8)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.btnView)
        Me.GroupBox1.Controls.Add(Me.lblTerm)
        Me.GroupBox1.Controls.Add(Me.cboTerm)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.cboSubject)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CboDivison)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboCourse)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(2, -5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(975, 159)
        Me.GroupBox1.TabIndex = 429
        Me.GroupBox1.TabStop = False
        '
        'lblstar
        '
        Me.lblstar.AutoSize = True
        Me.lblstar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblstar.ForeColor = System.Drawing.Color.Red
        Me.lblstar.Location = New System.Drawing.Point(416, 119)
        Me.lblstar.Name = "lblstar"
        Me.lblstar.Size = New System.Drawing.Size(14, 17)
        Me.lblstar.TabIndex = 47
        Me.lblstar.Text = "*"
        '
        'CboAssessType
        '
        Me.CboAssessType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAssessType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboAssessType.FormattingEnabled = True
        Me.CboAssessType.Location = New System.Drawing.Point(431, 116)
        Me.CboAssessType.Name = "CboAssessType"
        Me.CboAssessType.Size = New System.Drawing.Size(275, 24)
        Me.CboAssessType.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(61, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(14, 17)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "*"
        '
        'lblAssess
        '
        Me.lblAssess.AutoSize = True
        Me.lblAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssess.Location = New System.Drawing.Point(247, 117)
        Me.lblAssess.Name = "lblAssess"
        Me.lblAssess.Size = New System.Drawing.Size(175, 16)
        Me.lblAssess.TabIndex = 44
        Me.lblAssess.Text = "Periodic Assessment Group"
        Me.lblAssess.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'cboAssess
        '
        Me.cboAssess.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAssess.FormattingEnabled = True
        Me.cboAssess.Location = New System.Drawing.Point(433, 164)
        Me.cboAssess.Name = "cboAssess"
        Me.cboAssess.Size = New System.Drawing.Size(275, 24)
        Me.cboAssess.TabIndex = 6
        '
        'ChkPromotionBased
        '
        Me.ChkPromotionBased.AutoSize = True
        Me.ChkPromotionBased.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkPromotionBased.Location = New System.Drawing.Point(716, 126)
        Me.ChkPromotionBased.Name = "ChkPromotionBased"
        Me.ChkPromotionBased.Size = New System.Drawing.Size(160, 20)
        Me.ChkPromotionBased.TabIndex = 12
        Me.ChkPromotionBased.Text = "Promotion based Only"
        Me.ChkPromotionBased.UseVisualStyleBackColor = True
        '
        'cboSection
        '
        Me.cboSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSection.FormattingEnabled = True
        Me.cboSection.Location = New System.Drawing.Point(80, 13)
        Me.cboSection.MaxDropDownItems = 20
        Me.cboSection.Name = "cboSection"
        Me.cboSection.Size = New System.Drawing.Size(159, 24)
        Me.cboSection.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 16)
        Me.Label3.TabIndex = 42
        Me.Label3.Text = "Section"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.rbnFemale)
        Me.GroupBox5.Controls.Add(Me.rbnMale)
        Me.GroupBox5.Controls.Add(Me.rbnAll)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(876, 7)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(95, 102)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Gender"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(59, 16)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Gender"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'rbnFemale
        '
        Me.rbnFemale.AutoSize = True
        Me.rbnFemale.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnFemale.Location = New System.Drawing.Point(6, 65)
        Me.rbnFemale.Name = "rbnFemale"
        Me.rbnFemale.Size = New System.Drawing.Size(72, 20)
        Me.rbnFemale.TabIndex = 28
        Me.rbnFemale.TabStop = True
        Me.rbnFemale.Text = "Female"
        Me.rbnFemale.UseVisualStyleBackColor = True
        '
        'rbnMale
        '
        Me.rbnMale.AutoSize = True
        Me.rbnMale.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnMale.Location = New System.Drawing.Point(6, 42)
        Me.rbnMale.Name = "rbnMale"
        Me.rbnMale.Size = New System.Drawing.Size(56, 20)
        Me.rbnMale.TabIndex = 27
        Me.rbnMale.TabStop = True
        Me.rbnMale.Text = "Male"
        Me.rbnMale.UseVisualStyleBackColor = True
        '
        'rbnAll
        '
        Me.rbnAll.AutoSize = True
        Me.rbnAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnAll.Location = New System.Drawing.Point(6, 19)
        Me.rbnAll.Name = "rbnAll"
        Me.rbnAll.Size = New System.Drawing.Size(41, 20)
        Me.rbnAll.TabIndex = 26
        Me.rbnAll.TabStop = True
        Me.rbnAll.Text = "All"
        Me.rbnAll.UseVisualStyleBackColor = True
        '
        'ChkStudentswise
        '
        Me.ChkStudentswise.AutoSize = True
        Me.ChkStudentswise.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkStudentswise.Location = New System.Drawing.Point(716, 102)
        Me.ChkStudentswise.Name = "ChkStudentswise"
        Me.ChkStudentswise.Size = New System.Drawing.Size(109, 20)
        Me.ChkStudentswise.TabIndex = 11
        Me.ChkStudentswise.Text = "Student - wise"
        Me.ChkStudentswise.UseVisualStyleBackColor = True
        '
        'chkSubjectwise
        '
        Me.chkSubjectwise.AutoSize = True
        Me.chkSubjectwise.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubjectwise.Location = New System.Drawing.Point(716, 79)
        Me.chkSubjectwise.Name = "chkSubjectwise"
        Me.chkSubjectwise.Size = New System.Drawing.Size(109, 20)
        Me.chkSubjectwise.TabIndex = 10
        Me.chkSubjectwise.Text = "Subject - wise"
        Me.chkSubjectwise.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label10)
        Me.GroupBox7.Controls.Add(Me.rbnDivision)
        Me.GroupBox7.Controls.Add(Me.rbnCourse)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(709, 7)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(164, 72)
        Me.GroupBox7.TabIndex = 9
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Show"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(6, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 16)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "Show"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'rbnDivision
        '
        Me.rbnDivision.AutoSize = True
        Me.rbnDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnDivision.Location = New System.Drawing.Point(7, 44)
        Me.rbnDivision.Name = "rbnDivision"
        Me.rbnDivision.Size = New System.Drawing.Size(111, 20)
        Me.rbnDivision.TabIndex = 23
        Me.rbnDivision.TabStop = True
        Me.rbnDivision.Text = "Division - wise"
        Me.rbnDivision.UseVisualStyleBackColor = True
        '
        'rbnCourse
        '
        Me.rbnCourse.AutoSize = True
        Me.rbnCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnCourse.Location = New System.Drawing.Point(7, 19)
        Me.rbnCourse.Name = "rbnCourse"
        Me.rbnCourse.Size = New System.Drawing.Size(106, 20)
        Me.rbnCourse.TabIndex = 22
        Me.rbnCourse.TabStop = True
        Me.rbnCourse.Text = "Course - wise"
        Me.rbnCourse.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label6)
        Me.GroupBox8.Controls.Add(Me.Label7)
        Me.GroupBox8.Controls.Add(Me.txtBWTo)
        Me.GroupBox8.Controls.Add(Me.txtBWFrom)
        Me.GroupBox8.Controls.Add(Me.txtLesser)
        Me.GroupBox8.Controls.Add(Me.txtGreater)
        Me.GroupBox8.Controls.Add(Me.rbnBetween)
        Me.GroupBox8.Controls.Add(Me.rbnLesser)
        Me.GroupBox8.Controls.Add(Me.rbnGreater)
        Me.GroupBox8.Controls.Add(Me.txtLast)
        Me.GroupBox8.Controls.Add(Me.txtAverage)
        Me.GroupBox8.Controls.Add(Me.txtTop)
        Me.GroupBox8.Controls.Add(Me.rbnLast)
        Me.GroupBox8.Controls.Add(Me.rbnAverage)
        Me.GroupBox8.Controls.Add(Me.rbnTop)
        Me.GroupBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.Location = New System.Drawing.Point(433, 7)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(273, 102)
        Me.GroupBox8.TabIndex = 8
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Place"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(7, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.TabIndex = 47
        Me.Label6.Text = "Place"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(215, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 16)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "&&"
        '
        'txtBWTo
        '
        Me.txtBWTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtBWTo.Location = New System.Drawing.Point(232, 65)
        Me.txtBWTo.MaxLength = 5
        Me.txtBWTo.Name = "txtBWTo"
        Me.txtBWTo.Size = New System.Drawing.Size(34, 23)
        Me.txtBWTo.TabIndex = 12
        '
        'txtBWFrom
        '
        Me.txtBWFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtBWFrom.Location = New System.Drawing.Point(180, 65)
        Me.txtBWFrom.MaxLength = 5
        Me.txtBWFrom.Name = "txtBWFrom"
        Me.txtBWFrom.Size = New System.Drawing.Size(34, 23)
        Me.txtBWFrom.TabIndex = 11
        '
        'txtLesser
        '
        Me.txtLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtLesser.Location = New System.Drawing.Point(180, 41)
        Me.txtLesser.MaxLength = 5
        Me.txtLesser.Name = "txtLesser"
        Me.txtLesser.Size = New System.Drawing.Size(34, 23)
        Me.txtLesser.TabIndex = 10
        '
        'txtGreater
        '
        Me.txtGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtGreater.Location = New System.Drawing.Point(180, 18)
        Me.txtGreater.MaxLength = 5
        Me.txtGreater.Name = "txtGreater"
        Me.txtGreater.Size = New System.Drawing.Size(34, 23)
        Me.txtGreater.TabIndex = 9
        '
        'rbnBetween
        '
        Me.rbnBetween.AutoSize = True
        Me.rbnBetween.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnBetween.Location = New System.Drawing.Point(116, 68)
        Me.rbnBetween.Name = "rbnBetween"
        Me.rbnBetween.Size = New System.Drawing.Size(63, 20)
        Me.rbnBetween.TabIndex = 5
        Me.rbnBetween.TabStop = True
        Me.rbnBetween.Text = "% B/w"
        Me.rbnBetween.UseVisualStyleBackColor = True
        '
        'rbnLesser
        '
        Me.rbnLesser.AutoSize = True
        Me.rbnLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnLesser.Location = New System.Drawing.Point(116, 44)
        Me.rbnLesser.Name = "rbnLesser"
        Me.rbnLesser.Size = New System.Drawing.Size(52, 20)
        Me.rbnLesser.TabIndex = 4
        Me.rbnLesser.TabStop = True
        Me.rbnLesser.Text = "%<="
        Me.rbnLesser.UseVisualStyleBackColor = True
        '
        'rbnGreater
        '
        Me.rbnGreater.AutoSize = True
        Me.rbnGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnGreater.Location = New System.Drawing.Point(116, 21)
        Me.rbnGreater.Name = "rbnGreater"
        Me.rbnGreater.Size = New System.Drawing.Size(52, 20)
        Me.rbnGreater.TabIndex = 3
        Me.rbnGreater.TabStop = True
        Me.rbnGreater.Text = "%>="
        Me.rbnGreater.UseVisualStyleBackColor = True
        '
        'txtLast
        '
        Me.txtLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtLast.Location = New System.Drawing.Point(76, 65)
        Me.txtLast.MaxLength = 5
        Me.txtLast.Name = "txtLast"
        Me.txtLast.Size = New System.Drawing.Size(34, 23)
        Me.txtLast.TabIndex = 8
        '
        'txtAverage
        '
        Me.txtAverage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtAverage.Location = New System.Drawing.Point(76, 41)
        Me.txtAverage.MaxLength = 5
        Me.txtAverage.Name = "txtAverage"
        Me.txtAverage.Size = New System.Drawing.Size(34, 23)
        Me.txtAverage.TabIndex = 7
        '
        'txtTop
        '
        Me.txtTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtTop.Location = New System.Drawing.Point(76, 18)
        Me.txtTop.MaxLength = 5
        Me.txtTop.Name = "txtTop"
        Me.txtTop.Size = New System.Drawing.Size(34, 23)
        Me.txtTop.TabIndex = 6
        '
        'rbnLast
        '
        Me.rbnLast.AutoSize = True
        Me.rbnLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnLast.Location = New System.Drawing.Point(6, 68)
        Me.rbnLast.Name = "rbnLast"
        Me.rbnLast.Size = New System.Drawing.Size(68, 20)
        Me.rbnLast.TabIndex = 2
        Me.rbnLast.TabStop = True
        Me.rbnLast.Text = "Bottom"
        Me.rbnLast.UseVisualStyleBackColor = True
        '
        'rbnAverage
        '
        Me.rbnAverage.AutoSize = True
        Me.rbnAverage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnAverage.Location = New System.Drawing.Point(6, 44)
        Me.rbnAverage.Name = "rbnAverage"
        Me.rbnAverage.Size = New System.Drawing.Size(67, 20)
        Me.rbnAverage.TabIndex = 1
        Me.rbnAverage.TabStop = True
        Me.rbnAverage.Text = "Middle"
        Me.rbnAverage.UseVisualStyleBackColor = True
        '
        'rbnTop
        '
        Me.rbnTop.AutoSize = True
        Me.rbnTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnTop.Location = New System.Drawing.Point(6, 21)
        Me.rbnTop.Name = "rbnTop"
        Me.rbnTop.Size = New System.Drawing.Size(51, 20)
        Me.rbnTop.TabIndex = 0
        Me.rbnTop.TabStop = True
        Me.rbnTop.Text = "Top"
        Me.rbnTop.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbnAssess)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.rbnTerm)
        Me.GroupBox6.Controls.Add(Me.rbnPeriAssess)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(242, 7)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(188, 102)
        Me.GroupBox6.TabIndex = 6
        Me.GroupBox6.TabStop = False
        '
        'rbnAssess
        '
        Me.rbnAssess.AutoSize = True
        Me.rbnAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnAssess.Location = New System.Drawing.Point(7, 19)
        Me.rbnAssess.Name = "rbnAssess"
        Me.rbnAssess.Size = New System.Drawing.Size(100, 20)
        Me.rbnAssess.TabIndex = 49
        Me.rbnAssess.TabStop = True
        Me.rbnAssess.Text = "Assessment"
        Me.rbnAssess.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(6, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(122, 16)
        Me.Label14.TabIndex = 48
        Me.Label14.Text = "Analysis Method"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'rbnTerm
        '
        Me.rbnTerm.AutoSize = True
        Me.rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnTerm.Location = New System.Drawing.Point(7, 68)
        Me.rbnTerm.Name = "rbnTerm"
        Me.rbnTerm.Size = New System.Drawing.Size(58, 20)
        Me.rbnTerm.TabIndex = 3
        Me.rbnTerm.TabStop = True
        Me.rbnTerm.Text = "Term"
        Me.rbnTerm.UseVisualStyleBackColor = True
        '
        'rbnPeriAssess
        '
        Me.rbnPeriAssess.AutoSize = True
        Me.rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnPeriAssess.Location = New System.Drawing.Point(7, 44)
        Me.rbnPeriAssess.Name = "rbnPeriAssess"
        Me.rbnPeriAssess.Size = New System.Drawing.Size(153, 20)
        Me.rbnPeriAssess.TabIndex = 2
        Me.rbnPeriAssess.TabStop = True
        Me.rbnPeriAssess.Text = "Periodic Assessment"
        Me.rbnPeriAssess.UseVisualStyleBackColor = True
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(80, 124)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(159, 24)
        Me.cboSubject.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 126)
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
        Me.CboDivison.Location = New System.Drawing.Point(80, 69)
        Me.CboDivison.Name = "CboDivison"
        Me.CboDivison.Size = New System.Drawing.Size(159, 24)
        Me.CboDivison.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 73)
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
        Me.cboCourse.Location = New System.Drawing.Point(80, 41)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(159, 24)
        Me.cboCourse.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'btnSMS
        '
        Me.btnSMS.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSMS.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSMS.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSMS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSMS.Image = CType(resources.GetObject("btnSMS.Image"), System.Drawing.Image)
        Me.btnSMS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSMS.Location = New System.Drawing.Point(407, 537)
        Me.btnSMS.Name = "btnSMS"
        Me.btnSMS.Size = New System.Drawing.Size(65, 34)
        Me.btnSMS.TabIndex = 16
        Me.btnSMS.Text = "S&MS"
        Me.btnSMS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSMS.UseVisualStyleBackColor = False
        Me.btnSMS.Visible = False
        '
        'tbSendSms
        '
        Me.tbSendSms.Controls.Add(Me.TbpSendSMS)
        Me.tbSendSms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbSendSms.Location = New System.Drawing.Point(168, 46)
        Me.tbSendSms.Name = "tbSendSms"
        Me.tbSendSms.SelectedIndex = 0
        Me.tbSendSms.ShowToolTips = True
        Me.tbSendSms.Size = New System.Drawing.Size(632, 471)
        Me.tbSendSms.TabIndex = 26
        Me.tbSendSms.TabStop = False
        '
        'dgvTrialMarkEntryRpt
        '
        Me.dgvTrialMarkEntryRpt.AllowUserToAddRows = False
        Me.dgvTrialMarkEntryRpt.AllowUserToDeleteRows = False
        Me.dgvTrialMarkEntryRpt.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvTrialMarkEntryRpt.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTrialMarkEntryRpt.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvTrialMarkEntryRpt.ColumnHeadersHeight = 25
        Me.dgvTrialMarkEntryRpt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvTrialMarkEntryRpt.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.dgvTrialMarkEntryRpt.Location = New System.Drawing.Point(2, 156)
        Me.dgvTrialMarkEntryRpt.Name = "dgvTrialMarkEntryRpt"
        Me.dgvTrialMarkEntryRpt.RowHeadersVisible = False
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvTrialMarkEntryRpt.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvTrialMarkEntryRpt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTrialMarkEntryRpt.Size = New System.Drawing.Size(974, 366)
        Me.dgvTrialMarkEntryRpt.TabIndex = 0
        Me.dgvTrialMarkEntryRpt.TabStop = False
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.btnSelStudents)
        Me.grpSearch.Controls.Add(Me.txtStudent)
        Me.grpSearch.Controls.Add(Me.chkSelectAll)
        Me.grpSearch.Controls.Add(Me.Label9)
        Me.grpSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSearch.Location = New System.Drawing.Point(2, 525)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Size = New System.Drawing.Size(399, 52)
        Me.grpSearch.TabIndex = 15
        Me.grpSearch.TabStop = False
        '
        'btnSelStudents
        '
        Me.btnSelStudents.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSelStudents.Image = CType(resources.GetObject("btnSelStudents.Image"), System.Drawing.Image)
        Me.btnSelStudents.Location = New System.Drawing.Point(360, 16)
        Me.btnSelStudents.Name = "btnSelStudents"
        Me.btnSelStudents.Size = New System.Drawing.Size(25, 24)
        Me.btnSelStudents.TabIndex = 15
        Me.btnSelStudents.UseVisualStyleBackColor = False
        '
        'txtStudent
        '
        Me.txtStudent.Enabled = False
        Me.txtStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtStudent.Location = New System.Drawing.Point(71, 15)
        Me.txtStudent.Name = "txtStudent"
        Me.txtStudent.ReadOnly = True
        Me.txtStudent.Size = New System.Drawing.Size(287, 23)
        Me.txtStudent.TabIndex = 1
        Me.txtStudent.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(10, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 16)
        Me.Label9.TabIndex = 54
        Me.Label9.Text = "Student"
        '
        'frmGeneralTabulationRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(976, 580)
        Me.Controls.Add(Me.tbSendSms)
        Me.Controls.Add(Me.dgvTrialMarkEntryRpt)
        Me.Controls.Add(Me.grpSearch)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSMS)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmGeneralTabulationRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUTABULATIONANALYSIS"
        Me.Text = "Tabulation Analysis"
        Me.TbpSendSMS.ResumeLayout(False)
        Me.TbpSendSMS.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpOccassionalMsgs.ResumeLayout(False)
        Me.grpOccassionalMsgs.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.tbSendSms.ResumeLayout(False)
        CType(Me.dgvTrialMarkEntryRpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
