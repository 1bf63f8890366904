Partial Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTrialMarkEntryRpt))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpbxAssessment = New System.Windows.Forms.GroupBox()
        Me.chkPromotion = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblConvertMaxMark = New System.Windows.Forms.Label()
        Me.rbnConToWeightage = New System.Windows.Forms.RadioButton()
        Me.rbnActualMark = New System.Windows.Forms.RadioButton()
        Me.rbnConvertToMaxMark = New System.Windows.Forms.RadioButton()
        Me.chkMarkOnly = New System.Windows.Forms.CheckBox()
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkGradeForSms = New System.Windows.Forms.CheckBox()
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
        Me.dgvTrialMarkEntryRpt = New System.Windows.Forms.DataGridView()
        Me.btnSMS = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.lstCustom = New System.Windows.Forms.ListView()
        Me.btnCustomOK = New System.Windows.Forms.Button()
        Me.btnCustomCancel = New System.Windows.Forms.Button()
        Me.chkCustomSelectAll = New System.Windows.Forms.CheckBox()
        Me.pnlCustom = New System.Windows.Forms.Panel()
        Me.grpbxAssessment.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tbSendSms.SuspendLayout()
        Me.TbpSendSMS.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpOccassionalMsgs.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.dgvTrialMarkEntryRpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCustom.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpbxAssessment
        '
        Me.grpbxAssessment.Controls.Add(Me.chkPromotion)
        Me.grpbxAssessment.Controls.Add(Me.GroupBox1)
        Me.grpbxAssessment.Controls.Add(Me.chkMarkOnly)
        Me.grpbxAssessment.Controls.Add(Me.btnView)
        Me.grpbxAssessment.Controls.Add(Me.chkGrade)
        Me.grpbxAssessment.Controls.Add(Me.chkAdmission)
        Me.grpbxAssessment.Controls.Add(Me.cboTrial)
        Me.grpbxAssessment.Controls.Add(Me.Label14)
        Me.grpbxAssessment.Controls.Add(Me.Label11)
        Me.grpbxAssessment.Controls.Add(Me.cboTerm)
        Me.grpbxAssessment.Controls.Add(Me.Label12)
        Me.grpbxAssessment.Controls.Add(Me.cboAssessment)
        Me.grpbxAssessment.Controls.Add(Me.Label10)
        Me.grpbxAssessment.Controls.Add(Me.cboPart)
        Me.grpbxAssessment.Controls.Add(Me.Label5)
        Me.grpbxAssessment.Controls.Add(Me.Label3)
        Me.grpbxAssessment.Controls.Add(Me.cboSubject)
        Me.grpbxAssessment.Controls.Add(Me.Label4)
        Me.grpbxAssessment.Controls.Add(Me.CboDivison)
        Me.grpbxAssessment.Controls.Add(Me.Label2)
        Me.grpbxAssessment.Controls.Add(Me.cboCourse)
        Me.grpbxAssessment.Controls.Add(Me.Label1)
        Me.grpbxAssessment.Location = New System.Drawing.Point(1, -5)
        Me.grpbxAssessment.Name = "grpbxAssessment"
        Me.grpbxAssessment.Size = New System.Drawing.Size(960, 137)
        Me.grpbxAssessment.TabIndex = 1
        Me.grpbxAssessment.TabStop = False
        '
        'chkPromotion
        '
        Me.chkPromotion.AutoSize = True
        Me.chkPromotion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPromotion.Location = New System.Drawing.Point(669, 74)
        Me.chkPromotion.Name = "chkPromotion"
        Me.chkPromotion.Size = New System.Drawing.Size(284, 20)
        Me.chkPromotion.TabIndex = 11
        Me.chkPromotion.Text = "Avoid Non-Promotional Subjects from Total"
        Me.chkPromotion.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblConvertMaxMark)
        Me.GroupBox1.Controls.Add(Me.rbnConToWeightage)
        Me.GroupBox1.Controls.Add(Me.rbnActualMark)
        Me.GroupBox1.Controls.Add(Me.rbnConvertToMaxMark)
        Me.GroupBox1.Location = New System.Drawing.Point(397, 95)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(443, 38)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        '
        'lblConvertMaxMark
        '
        Me.lblConvertMaxMark.AutoSize = True
        Me.lblConvertMaxMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConvertMaxMark.Location = New System.Drawing.Point(202, 15)
        Me.lblConvertMaxMark.Name = "lblConvertMaxMark"
        Me.lblConvertMaxMark.Size = New System.Drawing.Size(27, 16)
        Me.lblConvertMaxMark.TabIndex = 3
        Me.lblConvertMaxMark.Text = "ma"
        '
        'rbnConToWeightage
        '
        Me.rbnConToWeightage.AutoSize = True
        Me.rbnConToWeightage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnConToWeightage.Location = New System.Drawing.Point(257, 13)
        Me.rbnConToWeightage.Name = "rbnConToWeightage"
        Me.rbnConToWeightage.Size = New System.Drawing.Size(155, 20)
        Me.rbnConToWeightage.TabIndex = 14
        Me.rbnConToWeightage.TabStop = True
        Me.rbnConToWeightage.Text = "Convert to Weightage"
        Me.rbnConToWeightage.UseVisualStyleBackColor = True
        '
        'rbnActualMark
        '
        Me.rbnActualMark.AutoSize = True
        Me.rbnActualMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnActualMark.Location = New System.Drawing.Point(9, 13)
        Me.rbnActualMark.Name = "rbnActualMark"
        Me.rbnActualMark.Size = New System.Drawing.Size(96, 20)
        Me.rbnActualMark.TabIndex = 12
        Me.rbnActualMark.TabStop = True
        Me.rbnActualMark.Text = "Actual Mark"
        Me.rbnActualMark.UseVisualStyleBackColor = True
        '
        'rbnConvertToMaxMark
        '
        Me.rbnConvertToMaxMark.AutoSize = True
        Me.rbnConvertToMaxMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnConvertToMaxMark.Location = New System.Drawing.Point(124, 13)
        Me.rbnConvertToMaxMark.Name = "rbnConvertToMaxMark"
        Me.rbnConvertToMaxMark.Size = New System.Drawing.Size(86, 20)
        Me.rbnConvertToMaxMark.TabIndex = 13
        Me.rbnConvertToMaxMark.TabStop = True
        Me.rbnConvertToMaxMark.Text = "Convert to"
        Me.rbnConvertToMaxMark.UseVisualStyleBackColor = True
        '
        'chkMarkOnly
        '
        Me.chkMarkOnly.AutoSize = True
        Me.chkMarkOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMarkOnly.Location = New System.Drawing.Point(669, 53)
        Me.chkMarkOnly.Name = "chkMarkOnly"
        Me.chkMarkOnly.Size = New System.Drawing.Size(123, 20)
        Me.chkMarkOnly.TabIndex = 10
        Me.chkMarkOnly.Text = "Show Mark Only"
        Me.chkMarkOnly.UseVisualStyleBackColor = True
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(859, 102)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(82, 30)
        Me.btnView.TabIndex = 15
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'chkGrade
        '
        Me.chkGrade.AutoSize = True
        Me.chkGrade.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGrade.Location = New System.Drawing.Point(669, 32)
        Me.chkGrade.Name = "chkGrade"
        Me.chkGrade.Size = New System.Drawing.Size(131, 20)
        Me.chkGrade.TabIndex = 9
        Me.chkGrade.Text = "Show Grade Only"
        Me.chkGrade.UseVisualStyleBackColor = True
        '
        'chkAdmission
        '
        Me.chkAdmission.AutoSize = True
        Me.chkAdmission.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAdmission.Location = New System.Drawing.Point(669, 11)
        Me.chkAdmission.Name = "chkAdmission"
        Me.chkAdmission.Size = New System.Drawing.Size(122, 20)
        Me.chkAdmission.TabIndex = 8
        Me.chkAdmission.Text = "Show Admn No."
        Me.chkAdmission.UseVisualStyleBackColor = True
        '
        'cboTrial
        '
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrial.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTrial.FormattingEnabled = True
        Me.cboTrial.Location = New System.Drawing.Point(397, 68)
        Me.cboTrial.Name = "cboTrial"
        Me.cboTrial.Size = New System.Drawing.Size(250, 24)
        Me.cboTrial.TabIndex = 7
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(257, 74)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(82, 16)
        Me.Label14.TabIndex = 35
        Me.Label14.Text = "Assessment"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(375, 46)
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
        Me.cboTerm.Location = New System.Drawing.Point(397, 41)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(250, 24)
        Me.cboTerm.TabIndex = 6
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(257, 46)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Term"
        '
        'cboAssessment
        '
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAssessment.FormattingEnabled = True
        Me.cboAssessment.Location = New System.Drawing.Point(397, 14)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(250, 24)
        Me.cboAssessment.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(257, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(117, 16)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "Assessment Type"
        '
        'cboPart
        '
        Me.cboPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPart.FormattingEnabled = True
        Me.cboPart.Location = New System.Drawing.Point(83, 72)
        Me.cboPart.Name = "cboPart"
        Me.cboPart.Size = New System.Drawing.Size(120, 24)
        Me.cboPart.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 16)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Part"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(64, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "*"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(83, 102)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(237, 24)
        Me.cboSubject.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 106)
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
        Me.CboDivison.Location = New System.Drawing.Point(83, 43)
        Me.CboDivison.Name = "CboDivison"
        Me.CboDivison.Size = New System.Drawing.Size(120, 24)
        Me.CboDivison.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 47)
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
        Me.cboCourse.Location = New System.Drawing.Point(83, 14)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'tbSendSms
        '
        Me.tbSendSms.Controls.Add(Me.TbpSendSMS)
        Me.tbSendSms.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbSendSms.Location = New System.Drawing.Point(244, 79)
        Me.tbSendSms.Name = "tbSendSms"
        Me.tbSendSms.SelectedIndex = 0
        Me.tbSendSms.ShowToolTips = True
        Me.tbSendSms.Size = New System.Drawing.Size(632, 471)
        Me.tbSendSms.TabIndex = 413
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
        Me.Label16.Location = New System.Drawing.Point(13, 0)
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
        Me.chkGradeForSms.TabIndex = 9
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
        Me.ChkPerentage.TabIndex = 8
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
        Me.chkScore.TabIndex = 7
        Me.chkScore.Text = "Score"
        Me.chkScore.UseVisualStyleBackColor = True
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
        Me.ToolStrip1.Size = New System.Drawing.Size(66, 25)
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
        'rtxtSMS
        '
        Me.rtxtSMS.BackColor = System.Drawing.SystemColors.Window
        Me.rtxtSMS.Location = New System.Drawing.Point(6, 58)
        Me.rtxtSMS.MaxLength = 10000
        Me.rtxtSMS.Name = "rtxtSMS"
        Me.rtxtSMS.Size = New System.Drawing.Size(612, 130)
        Me.rtxtSMS.TabIndex = 5
        Me.rtxtSMS.Text = ""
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
        Me.btnNext.TabIndex = 4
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
        Me.btnPrev.Location = New System.Drawing.Point(547, 31)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(30, 25)
        Me.btnPrev.TabIndex = 3
        Me.btnPrev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrev.UseVisualStyleBackColor = False
        '
        'GroupBox9
        '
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
        '
        'btnSendCancel
        '
        Me.btnSendCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSendCancel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSendCancel.Image = CType(resources.GetObject("btnSendCancel.Image"), System.Drawing.Image)
        Me.btnSendCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSendCancel.Location = New System.Drawing.Point(534, 12)
        Me.btnSendCancel.Name = "btnSendCancel"
        Me.btnSendCancel.Size = New System.Drawing.Size(82, 30)
        Me.btnSendCancel.TabIndex = 12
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
        Me.btnSend.Location = New System.Drawing.Point(456, 12)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 30)
        Me.btnSend.TabIndex = 11
        Me.btnSend.Text = "&Send"
        Me.btnSend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSend.UseVisualStyleBackColor = False
        '
        'lnkSMSBal
        '
        Me.lnkSMSBal.AutoSize = True
        Me.lnkSMSBal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkSMSBal.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lnkSMSBal.Location = New System.Drawing.Point(8, 19)
        Me.lnkSMSBal.Name = "lnkSMSBal"
        Me.lnkSMSBal.Size = New System.Drawing.Size(146, 17)
        Me.lnkSMSBal.TabIndex = 10
        Me.lnkSMSBal.TabStop = True
        Me.lnkSMSBal.Text = "Show SMS Balance"
        '
        'cmbFormat
        '
        Me.cmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFormat.FormattingEnabled = True
        Me.cmbFormat.Location = New System.Drawing.Point(61, 6)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.Size = New System.Drawing.Size(225, 23)
        Me.cmbFormat.TabIndex = 1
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
        'rtxtSMSContent
        '
        Me.rtxtSMSContent.Location = New System.Drawing.Point(6, 194)
        Me.rtxtSMSContent.MaxLength = 500
        Me.rtxtSMSContent.Name = "rtxtSMSContent"
        Me.rtxtSMSContent.Size = New System.Drawing.Size(612, 60)
        Me.rtxtSMSContent.TabIndex = 6
        Me.rtxtSMSContent.Text = ""
        '
        'dgvTrialMarkEntryRpt
        '
        Me.dgvTrialMarkEntryRpt.AllowUserToAddRows = False
        Me.dgvTrialMarkEntryRpt.AllowUserToDeleteRows = False
        Me.dgvTrialMarkEntryRpt.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvTrialMarkEntryRpt.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvTrialMarkEntryRpt.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvTrialMarkEntryRpt.ColumnHeadersHeight = 25
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvTrialMarkEntryRpt.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvTrialMarkEntryRpt.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.dgvTrialMarkEntryRpt.Location = New System.Drawing.Point(0, 137)
        Me.dgvTrialMarkEntryRpt.Name = "dgvTrialMarkEntryRpt"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvTrialMarkEntryRpt.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvTrialMarkEntryRpt.RowHeadersVisible = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvTrialMarkEntryRpt.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTrialMarkEntryRpt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTrialMarkEntryRpt.Size = New System.Drawing.Size(960, 368)
        Me.dgvTrialMarkEntryRpt.TabIndex = 2
        Me.dgvTrialMarkEntryRpt.TabStop = False
        '
        'btnSMS
        '
        Me.btnSMS.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSMS.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSMS.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSMS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSMS.Image = CType(resources.GetObject("btnSMS.Image"), System.Drawing.Image)
        Me.btnSMS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSMS.Location = New System.Drawing.Point(294, 516)
        Me.btnSMS.Name = "btnSMS"
        Me.btnSMS.Size = New System.Drawing.Size(65, 34)
        Me.btnSMS.TabIndex = 17
        Me.btnSMS.Text = "S&MS"
        Me.btnSMS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSMS.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(442, 516)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 34)
        Me.btnRefresh.TabIndex = 19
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
        Me.btnClose.Location = New System.Drawing.Point(536, 516)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 34)
        Me.btnClose.TabIndex = 20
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
        Me.btnPrint.Location = New System.Drawing.Point(363, 516)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 34)
        Me.btnPrint.TabIndex = 18
        Me.btnPrint.Text = "&Print"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.chkSelectAll.Location = New System.Drawing.Point(12, 508)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(93, 20)
        Me.chkSelectAll.TabIndex = 16
        Me.chkSelectAll.Text = "Select &All"
        Me.chkSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'lstCustom
        '
        Me.lstCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCustom.HideSelection = False
        Me.lstCustom.Location = New System.Drawing.Point(-1, -2)
        Me.lstCustom.Name = "lstCustom"
        Me.lstCustom.Size = New System.Drawing.Size(175, 157)
        Me.lstCustom.TabIndex = 0
        Me.lstCustom.UseCompatibleStateImageBehavior = False
        '
        'btnCustomOK
        '
        Me.btnCustomOK.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomOK.Image = CType(resources.GetObject("btnCustomOK.Image"), System.Drawing.Image)
        Me.btnCustomOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomOK.Location = New System.Drawing.Point(35, 180)
        Me.btnCustomOK.Name = "btnCustomOK"
        Me.btnCustomOK.Size = New System.Drawing.Size(55, 25)
        Me.btnCustomOK.TabIndex = 2
        Me.btnCustomOK.Text = "&OK"
        Me.btnCustomOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomOK.UseVisualStyleBackColor = False
        '
        'btnCustomCancel
        '
        Me.btnCustomCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomCancel.Image = CType(resources.GetObject("btnCustomCancel.Image"), System.Drawing.Image)
        Me.btnCustomCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomCancel.Location = New System.Drawing.Point(92, 180)
        Me.btnCustomCancel.Name = "btnCustomCancel"
        Me.btnCustomCancel.Size = New System.Drawing.Size(70, 25)
        Me.btnCustomCancel.TabIndex = 3
        Me.btnCustomCancel.Text = "Ca&ncel"
        Me.btnCustomCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomCancel.UseVisualStyleBackColor = False
        '
        'chkCustomSelectAll
        '
        Me.chkCustomSelectAll.AutoSize = True
        Me.chkCustomSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCustomSelectAll.Location = New System.Drawing.Point(6, 157)
        Me.chkCustomSelectAll.Name = "chkCustomSelectAll"
        Me.chkCustomSelectAll.Size = New System.Drawing.Size(83, 20)
        Me.chkCustomSelectAll.TabIndex = 1
        Me.chkCustomSelectAll.Text = "Selec&t All"
        Me.chkCustomSelectAll.UseVisualStyleBackColor = True
        '
        'pnlCustom
        '
        Me.pnlCustom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlCustom.Controls.Add(Me.chkCustomSelectAll)
        Me.pnlCustom.Controls.Add(Me.btnCustomCancel)
        Me.pnlCustom.Controls.Add(Me.btnCustomOK)
        Me.pnlCustom.Controls.Add(Me.lstCustom)
        Me.pnlCustom.Location = New System.Drawing.Point(20, 174)
        Me.pnlCustom.Name = "pnlCustom"
        Me.pnlCustom.Size = New System.Drawing.Size(174, 211)
        Me.pnlCustom.TabIndex = 416
        '
        'frmTrialMarkEntryRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(960, 552)
        Me.Controls.Add(Me.pnlCustom)
        Me.Controls.Add(Me.tbSendSms)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.btnSMS)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.dgvTrialMarkEntryRpt)
        Me.Controls.Add(Me.grpbxAssessment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmTrialMarkEntryRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUASSESSMENTMARKENTRYREPORT"
        Me.Text = "Assessment Mark Entry Report"
        Me.grpbxAssessment.ResumeLayout(False)
        Me.grpbxAssessment.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tbSendSms.ResumeLayout(False)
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
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.dgvTrialMarkEntryRpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCustom.ResumeLayout(False)
        Me.pnlCustom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
