Partial Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPeriodicalAssessmentReportCard))
        Me.txtLogoLeft = New System.Windows.Forms.TextBox()
        Me.txtLogoTop = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtLogoWidth = New System.Windows.Forms.TextBox()
        Me.txtLogoHeight = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.grpLogoSettings = New System.Windows.Forms.GroupBox()
        Me.chkLogo = New System.Windows.Forms.CheckBox()
        Me.txtPhotoLeft = New System.Windows.Forms.TextBox()
        Me.txtPhotoTop = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.rdbAsPerProportion = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.rdbStudentPhotoWidth = New System.Windows.Forms.RadioButton()
        Me.rdbManualHW = New System.Windows.Forms.RadioButton()
        Me.txtPhotoWidth = New System.Windows.Forms.TextBox()
        Me.chkPrinciSignature = New System.Windows.Forms.CheckBox()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.rdbStudentPhotoHeight = New System.Windows.Forms.RadioButton()
        Me.btnSelStudents = New System.Windows.Forms.Button()
        Me.txtStudent = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboPeriodicalAssessment = New System.Windows.Forms.ComboBox()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.course = New System.Windows.Forms.Label()
        Me.txtPhotoHeightWidth = New System.Windows.Forms.TextBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtCbseLogoWidth = New System.Windows.Forms.TextBox()
        Me.txtCbseLogoHeight = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.chkSchoolName = New System.Windows.Forms.CheckBox()
        Me.txtCbseLogoLeft = New System.Windows.Forms.TextBox()
        Me.txtCbseLogoTop = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.chkCBSELogo = New System.Windows.Forms.CheckBox()
        Me.grpCbseLogo = New System.Windows.Forms.GroupBox()
        Me.chkGraph = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtRemarksHeight = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.chkShowMarkOnly = New System.Windows.Forms.CheckBox()
        Me.chkShowRank = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.chkShowPercentileRank = New System.Windows.Forms.CheckBox()
        Me.rdbDivisionwiseRank = New System.Windows.Forms.RadioButton()
        Me.rdbCourseWiseRank = New System.Windows.Forms.RadioButton()
        Me.lblTrackBarValue = New System.Windows.Forms.Label()
        Me.trackBar = New System.Windows.Forms.TrackBar()
        Me.btnDefaultValues = New System.Windows.Forms.Button()
        Me.txtReportName = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkShowCo_Scholastic_Subjects = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cbocoScholasticTerm = New System.Windows.Forms.ComboBox()
        Me.chkAddress = New System.Windows.Forms.CheckBox()
        Me.txtLogoPlaceHolder = New System.Windows.Forms.TextBox()
        Me.chkShowOnlyGrade = New System.Windows.Forms.CheckBox()
        Me.chkStudentPhoto = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkRemarks = New System.Windows.Forms.CheckBox()
        Me.grpGraphSettings = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.rdbPerformanceGraph = New System.Windows.Forms.RadioButton()
        Me.rdbComaprisonGraph = New System.Windows.Forms.RadioButton()
        Me.rdbColor = New System.Windows.Forms.RadioButton()
        Me.rdbPattern = New System.Windows.Forms.RadioButton()
        Me.txtGraphHeightPholder = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtGraphHeight = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtGraphWidth = New System.Windows.Forms.TextBox()
        Me.txtGraphLeft = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.grpPhotoSettings = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtPhotoHeight = New System.Windows.Forms.TextBox()
        Me.lblManuaelWidth = New System.Windows.Forms.Label()
        Me.lblManualHeight = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rdbPPTandMAorPForSE = New System.Windows.Forms.RadioButton()
        Me.rdbPPTorMAorPForSE = New System.Windows.Forms.RadioButton()
        Me.rdbPtOrNbOrSe = New System.Windows.Forms.RadioButton()
        Me.rdbPtAndNbAndSe = New System.Windows.Forms.RadioButton()
        Me.rdbPtAndNbOrSe = New System.Windows.Forms.RadioButton()
        Me.chkSeperatePass = New System.Windows.Forms.CheckBox()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.lblStudCount = New System.Windows.Forms.Label()
        Me.lblProgressPercentage = New System.Windows.Forms.Label()
        Me.pgbTermRC = New System.Windows.Forms.ProgressBar()
        Me.chkClassTeacherSignature = New System.Windows.Forms.CheckBox()
        Me.GroupBox2.SuspendLayout()
        Me.grpLogoSettings.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.grpCbseLogo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.trackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.grpGraphSettings.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.grpPhotoSettings.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtLogoLeft
        '
        Me.txtLogoLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtLogoLeft.Location = New System.Drawing.Point(46, 54)
        Me.txtLogoLeft.MaxLength = 5
        Me.txtLogoLeft.Name = "txtLogoLeft"
        Me.txtLogoLeft.Size = New System.Drawing.Size(53, 23)
        Me.txtLogoLeft.TabIndex = 17
        '
        'txtLogoTop
        '
        Me.txtLogoTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtLogoTop.Location = New System.Drawing.Point(46, 25)
        Me.txtLogoTop.MaxLength = 5
        Me.txtLogoTop.Name = "txtLogoTop"
        Me.txtLogoTop.Size = New System.Drawing.Size(53, 23)
        Me.txtLogoTop.TabIndex = 16
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(11, 28)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(33, 16)
        Me.Label10.TabIndex = 42
        Me.Label10.Text = "Top"
        '
        'txtLogoWidth
        '
        Me.txtLogoWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtLogoWidth.Location = New System.Drawing.Point(63, 43)
        Me.txtLogoWidth.MaxLength = 5
        Me.txtLogoWidth.Name = "txtLogoWidth"
        Me.txtLogoWidth.Size = New System.Drawing.Size(53, 23)
        Me.txtLogoWidth.TabIndex = 19
        '
        'txtLogoHeight
        '
        Me.txtLogoHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtLogoHeight.Location = New System.Drawing.Point(63, 14)
        Me.txtLogoHeight.MaxLength = 5
        Me.txtLogoHeight.Name = "txtLogoHeight"
        Me.txtLogoHeight.Size = New System.Drawing.Size(53, 23)
        Me.txtLogoHeight.TabIndex = 18
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(9, 46)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(42, 16)
        Me.Label12.TabIndex = 61
        Me.Label12.Text = "Width"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(9, 17)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(47, 16)
        Me.Label13.TabIndex = 60
        Me.Label13.Text = "Height"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtLogoWidth)
        Me.GroupBox2.Controls.Add(Me.txtLogoHeight)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Location = New System.Drawing.Point(117, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(126, 76)
        Me.GroupBox2.TabIndex = 60
        Me.GroupBox2.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(11, 57)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(32, 16)
        Me.Label11.TabIndex = 43
        Me.Label11.Text = "Left "
        '
        'grpLogoSettings
        '
        Me.grpLogoSettings.Controls.Add(Me.GroupBox2)
        Me.grpLogoSettings.Controls.Add(Me.txtLogoLeft)
        Me.grpLogoSettings.Controls.Add(Me.txtLogoTop)
        Me.grpLogoSettings.Controls.Add(Me.Label11)
        Me.grpLogoSettings.Controls.Add(Me.Label10)
        Me.grpLogoSettings.Location = New System.Drawing.Point(269, 174)
        Me.grpLogoSettings.Name = "grpLogoSettings"
        Me.grpLogoSettings.Size = New System.Drawing.Size(246, 94)
        Me.grpLogoSettings.TabIndex = 58
        Me.grpLogoSettings.TabStop = False
        '
        'chkLogo
        '
        Me.chkLogo.AutoSize = True
        Me.chkLogo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.chkLogo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkLogo.Location = New System.Drawing.Point(269, 167)
        Me.chkLogo.Name = "chkLogo"
        Me.chkLogo.Size = New System.Drawing.Size(117, 21)
        Me.chkLogo.TabIndex = 15
        Me.chkLogo.Text = "School Logo"
        Me.chkLogo.UseVisualStyleBackColor = True
        '
        'txtPhotoLeft
        '
        Me.txtPhotoLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtPhotoLeft.Location = New System.Drawing.Point(46, 52)
        Me.txtPhotoLeft.MaxLength = 5
        Me.txtPhotoLeft.Name = "txtPhotoLeft"
        Me.txtPhotoLeft.Size = New System.Drawing.Size(53, 23)
        Me.txtPhotoLeft.TabIndex = 33
        '
        'txtPhotoTop
        '
        Me.txtPhotoTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtPhotoTop.Location = New System.Drawing.Point(46, 23)
        Me.txtPhotoTop.MaxLength = 5
        Me.txtPhotoTop.Name = "txtPhotoTop"
        Me.txtPhotoTop.Size = New System.Drawing.Size(53, 23)
        Me.txtPhotoTop.TabIndex = 32
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(11, 55)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(32, 16)
        Me.Label14.TabIndex = 61
        Me.Label14.Text = "Left "
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.RadioButton2.Location = New System.Drawing.Point(65, 190)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(112, 21)
        Me.RadioButton2.TabIndex = 56
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Converted To"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'rdbAsPerProportion
        '
        Me.rdbAsPerProportion.AutoSize = True
        Me.rdbAsPerProportion.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbAsPerProportion.Location = New System.Drawing.Point(120, 52)
        Me.rdbAsPerProportion.Name = "rdbAsPerProportion"
        Me.rdbAsPerProportion.Size = New System.Drawing.Size(137, 21)
        Me.rdbAsPerProportion.TabIndex = 35
        Me.rdbAsPerProportion.TabStop = True
        Me.rdbAsPerProportion.Text = "As per Proportion"
        Me.rdbAsPerProportion.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(11, 26)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 16)
        Me.Label15.TabIndex = 60
        Me.Label15.Text = "Top"
        '
        'rdbStudentPhotoWidth
        '
        Me.rdbStudentPhotoWidth.AutoSize = True
        Me.rdbStudentPhotoWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbStudentPhotoWidth.Location = New System.Drawing.Point(10, 43)
        Me.rdbStudentPhotoWidth.Name = "rdbStudentPhotoWidth"
        Me.rdbStudentPhotoWidth.Size = New System.Drawing.Size(62, 21)
        Me.rdbStudentPhotoWidth.TabIndex = 37
        Me.rdbStudentPhotoWidth.TabStop = True
        Me.rdbStudentPhotoWidth.Text = "Width"
        Me.rdbStudentPhotoWidth.UseVisualStyleBackColor = True
        Me.rdbStudentPhotoWidth.Visible = False
        '
        'rdbManualHW
        '
        Me.rdbManualHW.AutoSize = True
        Me.rdbManualHW.Checked = True
        Me.rdbManualHW.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbManualHW.Location = New System.Drawing.Point(120, 23)
        Me.rdbManualHW.Name = "rdbManualHW"
        Me.rdbManualHW.Size = New System.Drawing.Size(170, 21)
        Me.rdbManualHW.TabIndex = 34
        Me.rdbManualHW.TabStop = True
        Me.rdbManualHW.Text = "Manual Height && Width"
        Me.rdbManualHW.UseVisualStyleBackColor = True
        '
        'txtPhotoWidth
        '
        Me.txtPhotoWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtPhotoWidth.Location = New System.Drawing.Point(76, 43)
        Me.txtPhotoWidth.MaxLength = 5
        Me.txtPhotoWidth.Name = "txtPhotoWidth"
        Me.txtPhotoWidth.Size = New System.Drawing.Size(53, 23)
        Me.txtPhotoWidth.TabIndex = 40
        '
        'chkPrinciSignature
        '
        Me.chkPrinciSignature.AutoSize = True
        Me.chkPrinciSignature.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkPrinciSignature.Location = New System.Drawing.Point(520, 225)
        Me.chkPrinciSignature.Name = "chkPrinciSignature"
        Me.chkPrinciSignature.Size = New System.Drawing.Size(146, 21)
        Me.chkPrinciSignature.TabIndex = 41
        Me.chkPrinciSignature.Text = "Principal Signature"
        Me.chkPrinciSignature.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPrint.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrint.Location = New System.Drawing.Point(273, 552)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(73, 30)
        Me.btnPrint.TabIndex = 43
        Me.btnPrint.Text = "&Print"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(622, 552)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 30)
        Me.btnClose.TabIndex = 47
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnExport
        '
        Me.btnExport.BackColor = System.Drawing.Color.GhostWhite
        Me.btnExport.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExport.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnExport.Image = CType(resources.GetObject("btnExport.Image"), System.Drawing.Image)
        Me.btnExport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExport.Location = New System.Drawing.Point(350, 552)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(85, 30)
        Me.btnExport.TabIndex = 44
        Me.btnExport.Text = "&Export"
        Me.btnExport.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExport.UseVisualStyleBackColor = False
        '
        'rdbStudentPhotoHeight
        '
        Me.rdbStudentPhotoHeight.AutoSize = True
        Me.rdbStudentPhotoHeight.Checked = True
        Me.rdbStudentPhotoHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbStudentPhotoHeight.Location = New System.Drawing.Point(10, 13)
        Me.rdbStudentPhotoHeight.Name = "rdbStudentPhotoHeight"
        Me.rdbStudentPhotoHeight.Size = New System.Drawing.Size(67, 21)
        Me.rdbStudentPhotoHeight.TabIndex = 36
        Me.rdbStudentPhotoHeight.TabStop = True
        Me.rdbStudentPhotoHeight.Text = "Height"
        Me.rdbStudentPhotoHeight.UseVisualStyleBackColor = True
        Me.rdbStudentPhotoHeight.Visible = False
        '
        'btnSelStudents
        '
        Me.btnSelStudents.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSelStudents.Image = CType(resources.GetObject("btnSelStudents.Image"), System.Drawing.Image)
        Me.btnSelStudents.Location = New System.Drawing.Point(660, 70)
        Me.btnSelStudents.Name = "btnSelStudents"
        Me.btnSelStudents.Size = New System.Drawing.Size(24, 23)
        Me.btnSelStudents.TabIndex = 5
        Me.btnSelStudents.UseVisualStyleBackColor = False
        '
        'txtStudent
        '
        Me.txtStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtStudent.Location = New System.Drawing.Point(77, 70)
        Me.txtStudent.Name = "txtStudent"
        Me.txtStudent.ReadOnly = True
        Me.txtStudent.Size = New System.Drawing.Size(578, 23)
        Me.txtStudent.TabIndex = 52
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(63, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 17)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "*"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(7, 73)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 16)
        Me.Label9.TabIndex = 50
        Me.Label9.Text = "Student"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(438, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(14, 17)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "*"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(437, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(14, 17)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = "*"
        '
        'cboPeriodicalAssessment
        '
        Me.cboPeriodicalAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPeriodicalAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cboPeriodicalAssessment.FormattingEnabled = True
        Me.cboPeriodicalAssessment.Location = New System.Drawing.Point(453, 40)
        Me.cboPeriodicalAssessment.Name = "cboPeriodicalAssessment"
        Me.cboPeriodicalAssessment.Size = New System.Drawing.Size(231, 24)
        Me.cboPeriodicalAssessment.TabIndex = 4
        Me.cboPeriodicalAssessment.Tag = ""
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(453, 11)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(231, 24)
        Me.cboTerm.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(253, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(175, 16)
        Me.Label7.TabIndex = 47
        Me.Label7.Text = "Periodic Assessment Group"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(388, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 16)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = "Term"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(63, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 17)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "*"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(63, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 17)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "*"
        '
        'cboDivision
        '
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cboDivision.FormattingEnabled = True
        Me.cboDivision.Location = New System.Drawing.Point(77, 40)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(141, 24)
        Me.cboDivision.TabIndex = 2
        Me.cboDivision.Tag = ""
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(77, 11)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(141, 24)
        Me.cboCourse.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Division"
        '
        'course
        '
        Me.course.AutoSize = True
        Me.course.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.course.Location = New System.Drawing.Point(7, 15)
        Me.course.Name = "course"
        Me.course.Size = New System.Drawing.Size(51, 16)
        Me.course.TabIndex = 40
        Me.course.Text = "Course"
        '
        'txtPhotoHeightWidth
        '
        Me.txtPhotoHeightWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtPhotoHeightWidth.Location = New System.Drawing.Point(76, 29)
        Me.txtPhotoHeightWidth.MaxLength = 5
        Me.txtPhotoHeightWidth.Name = "txtPhotoHeightWidth"
        Me.txtPhotoHeightWidth.Size = New System.Drawing.Size(53, 23)
        Me.txtPhotoHeightWidth.TabIndex = 39
        Me.txtPhotoHeightWidth.Visible = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(528, 552)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 30)
        Me.btnRefresh.TabIndex = 46
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtCbseLogoWidth)
        Me.GroupBox6.Controls.Add(Me.txtCbseLogoHeight)
        Me.GroupBox6.Controls.Add(Me.Label23)
        Me.GroupBox6.Controls.Add(Me.Label24)
        Me.GroupBox6.Location = New System.Drawing.Point(119, 11)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(138, 76)
        Me.GroupBox6.TabIndex = 60
        Me.GroupBox6.TabStop = False
        '
        'txtCbseLogoWidth
        '
        Me.txtCbseLogoWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtCbseLogoWidth.Location = New System.Drawing.Point(78, 43)
        Me.txtCbseLogoWidth.MaxLength = 5
        Me.txtCbseLogoWidth.Name = "txtCbseLogoWidth"
        Me.txtCbseLogoWidth.Size = New System.Drawing.Size(53, 23)
        Me.txtCbseLogoWidth.TabIndex = 14
        '
        'txtCbseLogoHeight
        '
        Me.txtCbseLogoHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtCbseLogoHeight.Location = New System.Drawing.Point(77, 14)
        Me.txtCbseLogoHeight.MaxLength = 5
        Me.txtCbseLogoHeight.Name = "txtCbseLogoHeight"
        Me.txtCbseLogoHeight.Size = New System.Drawing.Size(53, 23)
        Me.txtCbseLogoHeight.TabIndex = 13
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(19, 46)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(42, 16)
        Me.Label23.TabIndex = 61
        Me.Label23.Text = "Width"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(19, 17)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(47, 16)
        Me.Label24.TabIndex = 60
        Me.Label24.Text = "Height"
        '
        'chkSchoolName
        '
        Me.chkSchoolName.AutoSize = True
        Me.chkSchoolName.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkSchoolName.Location = New System.Drawing.Point(8, 140)
        Me.chkSchoolName.Name = "chkSchoolName"
        Me.chkSchoolName.Size = New System.Drawing.Size(111, 21)
        Me.chkSchoolName.TabIndex = 6
        Me.chkSchoolName.Text = "School Name"
        Me.chkSchoolName.UseVisualStyleBackColor = True
        '
        'txtCbseLogoLeft
        '
        Me.txtCbseLogoLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtCbseLogoLeft.Location = New System.Drawing.Point(46, 54)
        Me.txtCbseLogoLeft.MaxLength = 5
        Me.txtCbseLogoLeft.Name = "txtCbseLogoLeft"
        Me.txtCbseLogoLeft.Size = New System.Drawing.Size(53, 23)
        Me.txtCbseLogoLeft.TabIndex = 12
        '
        'txtCbseLogoTop
        '
        Me.txtCbseLogoTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtCbseLogoTop.Location = New System.Drawing.Point(46, 25)
        Me.txtCbseLogoTop.MaxLength = 5
        Me.txtCbseLogoTop.Name = "txtCbseLogoTop"
        Me.txtCbseLogoTop.Size = New System.Drawing.Size(53, 23)
        Me.txtCbseLogoTop.TabIndex = 11
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(11, 57)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(32, 16)
        Me.Label25.TabIndex = 43
        Me.Label25.Text = "Left "
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(11, 28)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(33, 16)
        Me.Label26.TabIndex = 42
        Me.Label26.Text = "Top"
        '
        'chkCBSELogo
        '
        Me.chkCBSELogo.AutoSize = True
        Me.chkCBSELogo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.chkCBSELogo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkCBSELogo.Location = New System.Drawing.Point(6, 165)
        Me.chkCBSELogo.Name = "chkCBSELogo"
        Me.chkCBSELogo.Size = New System.Drawing.Size(108, 21)
        Me.chkCBSELogo.TabIndex = 10
        Me.chkCBSELogo.Text = "CBSE Logo"
        Me.chkCBSELogo.UseVisualStyleBackColor = True
        '
        'grpCbseLogo
        '
        Me.grpCbseLogo.Controls.Add(Me.GroupBox6)
        Me.grpCbseLogo.Controls.Add(Me.txtCbseLogoLeft)
        Me.grpCbseLogo.Controls.Add(Me.txtCbseLogoTop)
        Me.grpCbseLogo.Controls.Add(Me.Label25)
        Me.grpCbseLogo.Controls.Add(Me.Label26)
        Me.grpCbseLogo.Location = New System.Drawing.Point(6, 174)
        Me.grpCbseLogo.Name = "grpCbseLogo"
        Me.grpCbseLogo.Size = New System.Drawing.Size(260, 94)
        Me.grpCbseLogo.TabIndex = 75
        Me.grpCbseLogo.TabStop = False
        '
        'chkGraph
        '
        Me.chkGraph.AutoSize = True
        Me.chkGraph.Checked = True
        Me.chkGraph.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGraph.Enabled = False
        Me.chkGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.chkGraph.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkGraph.Location = New System.Drawing.Point(6, 270)
        Me.chkGraph.Name = "chkGraph"
        Me.chkGraph.Size = New System.Drawing.Size(72, 21)
        Me.chkGraph.TabIndex = 20
        Me.chkGraph.Text = "Graph"
        Me.chkGraph.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkClassTeacherSignature)
        Me.GroupBox1.Controls.Add(Me.txtRemarksHeight)
        Me.GroupBox1.Controls.Add(Me.Label28)
        Me.GroupBox1.Controls.Add(Me.chkShowMarkOnly)
        Me.GroupBox1.Controls.Add(Me.chkShowRank)
        Me.GroupBox1.Controls.Add(Me.GroupBox8)
        Me.GroupBox1.Controls.Add(Me.lblTrackBarValue)
        Me.GroupBox1.Controls.Add(Me.trackBar)
        Me.GroupBox1.Controls.Add(Me.btnDefaultValues)
        Me.GroupBox1.Controls.Add(Me.txtReportName)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.chkCBSELogo)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.chkLogo)
        Me.GroupBox1.Controls.Add(Me.grpCbseLogo)
        Me.GroupBox1.Controls.Add(Me.chkAddress)
        Me.GroupBox1.Controls.Add(Me.chkSchoolName)
        Me.GroupBox1.Controls.Add(Me.chkGraph)
        Me.GroupBox1.Controls.Add(Me.txtLogoPlaceHolder)
        Me.GroupBox1.Controls.Add(Me.chkShowOnlyGrade)
        Me.GroupBox1.Controls.Add(Me.chkStudentPhoto)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.chkRemarks)
        Me.GroupBox1.Controls.Add(Me.grpGraphSettings)
        Me.GroupBox1.Controls.Add(Me.grpPhotoSettings)
        Me.GroupBox1.Controls.Add(Me.grpLogoSettings)
        Me.GroupBox1.Controls.Add(Me.chkPrinciSignature)
        Me.GroupBox1.Controls.Add(Me.btnSelStudents)
        Me.GroupBox1.Controls.Add(Me.txtStudent)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cboPeriodicalAssessment)
        Me.GroupBox1.Controls.Add(Me.cboTerm)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cboDivision)
        Me.GroupBox1.Controls.Add(Me.cboCourse)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.course)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(708, 537)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = False
        '
        'txtRemarksHeight
        '
        Me.txtRemarksHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtRemarksHeight.Location = New System.Drawing.Point(602, 420)
        Me.txtRemarksHeight.MaxLength = 5
        Me.txtRemarksHeight.Name = "txtRemarksHeight"
        Me.txtRemarksHeight.Size = New System.Drawing.Size(53, 23)
        Me.txtRemarksHeight.TabIndex = 95
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label28.Location = New System.Drawing.Point(473, 423)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(125, 17)
        Me.Label28.TabIndex = 96
        Me.Label28.Text = "Height of Remarks"
        '
        'chkShowMarkOnly
        '
        Me.chkShowMarkOnly.AutoSize = True
        Me.chkShowMarkOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkShowMarkOnly.Location = New System.Drawing.Point(520, 177)
        Me.chkShowMarkOnly.Name = "chkShowMarkOnly"
        Me.chkShowMarkOnly.Size = New System.Drawing.Size(129, 21)
        Me.chkShowMarkOnly.TabIndex = 92
        Me.chkShowMarkOnly.Text = "Show Mark Only"
        Me.chkShowMarkOnly.UseVisualStyleBackColor = True
        '
        'chkShowRank
        '
        Me.chkShowRank.AutoSize = True
        Me.chkShowRank.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowRank.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowRank.Location = New System.Drawing.Point(484, 298)
        Me.chkShowRank.Name = "chkShowRank"
        Me.chkShowRank.Size = New System.Drawing.Size(104, 20)
        Me.chkShowRank.TabIndex = 41
        Me.chkShowRank.Text = "Show Rank"
        Me.chkShowRank.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.chkShowPercentileRank)
        Me.GroupBox8.Controls.Add(Me.rdbDivisionwiseRank)
        Me.GroupBox8.Controls.Add(Me.rdbCourseWiseRank)
        Me.GroupBox8.Location = New System.Drawing.Point(478, 286)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(191, 107)
        Me.GroupBox8.TabIndex = 91
        Me.GroupBox8.TabStop = False
        '
        'chkShowPercentileRank
        '
        Me.chkShowPercentileRank.AutoSize = True
        Me.chkShowPercentileRank.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.chkShowPercentileRank.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowPercentileRank.Location = New System.Drawing.Point(6, 35)
        Me.chkShowPercentileRank.Name = "chkShowPercentileRank"
        Me.chkShowPercentileRank.Size = New System.Drawing.Size(182, 20)
        Me.chkShowPercentileRank.TabIndex = 82
        Me.chkShowPercentileRank.Text = "Show Percentile Rank "
        Me.chkShowPercentileRank.UseVisualStyleBackColor = True
        '
        'rdbDivisionwiseRank
        '
        Me.rdbDivisionwiseRank.AutoSize = True
        Me.rdbDivisionwiseRank.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbDivisionwiseRank.Location = New System.Drawing.Point(6, 80)
        Me.rdbDivisionwiseRank.Name = "rdbDivisionwiseRank"
        Me.rdbDivisionwiseRank.Size = New System.Drawing.Size(147, 21)
        Me.rdbDivisionwiseRank.TabIndex = 78
        Me.rdbDivisionwiseRank.TabStop = True
        Me.rdbDivisionwiseRank.Text = "Division Wise Rank"
        Me.rdbDivisionwiseRank.UseVisualStyleBackColor = True
        '
        'rdbCourseWiseRank
        '
        Me.rdbCourseWiseRank.AutoSize = True
        Me.rdbCourseWiseRank.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbCourseWiseRank.Location = New System.Drawing.Point(6, 57)
        Me.rdbCourseWiseRank.Name = "rdbCourseWiseRank"
        Me.rdbCourseWiseRank.Size = New System.Drawing.Size(143, 21)
        Me.rdbCourseWiseRank.TabIndex = 79
        Me.rdbCourseWiseRank.TabStop = True
        Me.rdbCourseWiseRank.Text = "Course Wise Rank"
        Me.rdbCourseWiseRank.UseVisualStyleBackColor = True
        '
        'lblTrackBarValue
        '
        Me.lblTrackBarValue.AutoSize = True
        Me.lblTrackBarValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrackBarValue.Location = New System.Drawing.Point(475, 485)
        Me.lblTrackBarValue.Name = "lblTrackBarValue"
        Me.lblTrackBarValue.Size = New System.Drawing.Size(10, 13)
        Me.lblTrackBarValue.TabIndex = 90
        Me.lblTrackBarValue.Text = "."
        '
        'trackBar
        '
        Me.trackBar.Location = New System.Drawing.Point(467, 451)
        Me.trackBar.Name = "trackBar"
        Me.trackBar.Size = New System.Drawing.Size(210, 45)
        Me.trackBar.TabIndex = 89
        '
        'btnDefaultValues
        '
        Me.btnDefaultValues.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDefaultValues.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDefaultValues.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDefaultValues.Image = CType(resources.GetObject("btnDefaultValues.Image"), System.Drawing.Image)
        Me.btnDefaultValues.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDefaultValues.Location = New System.Drawing.Point(575, 506)
        Me.btnDefaultValues.Name = "btnDefaultValues"
        Me.btnDefaultValues.Size = New System.Drawing.Size(113, 20)
        Me.btnDefaultValues.TabIndex = 88
        Me.btnDefaultValues.Text = "&Default Values"
        Me.btnDefaultValues.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnDefaultValues.UseVisualStyleBackColor = False
        '
        'txtReportName
        '
        Me.txtReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtReportName.Location = New System.Drawing.Point(126, 503)
        Me.txtReportName.MaxLength = 68
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.Size = New System.Drawing.Size(430, 23)
        Me.txtReportName.TabIndex = 84
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(6, 507)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(121, 16)
        Me.Label27.TabIndex = 83
        Me.Label27.Text = "Report Card Name"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkShowCo_Scholastic_Subjects)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.cbocoScholasticTerm)
        Me.GroupBox4.Location = New System.Drawing.Point(5, 93)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(685, 45)
        Me.GroupBox4.TabIndex = 81
        Me.GroupBox4.TabStop = False
        '
        'chkShowCo_Scholastic_Subjects
        '
        Me.chkShowCo_Scholastic_Subjects.AutoSize = True
        Me.chkShowCo_Scholastic_Subjects.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkShowCo_Scholastic_Subjects.Location = New System.Drawing.Point(5, 12)
        Me.chkShowCo_Scholastic_Subjects.Name = "chkShowCo_Scholastic_Subjects"
        Me.chkShowCo_Scholastic_Subjects.Size = New System.Drawing.Size(209, 21)
        Me.chkShowCo_Scholastic_Subjects.TabIndex = 40
        Me.chkShowCo_Scholastic_Subjects.Text = "Show Co-Scholastic Subjects"
        Me.chkShowCo_Scholastic_Subjects.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label17.ForeColor = System.Drawing.Color.Red
        Me.Label17.Location = New System.Drawing.Point(432, 17)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(14, 17)
        Me.Label17.TabIndex = 79
        Me.Label17.Text = "*"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label16.Location = New System.Drawing.Point(298, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(131, 17)
        Me.Label16.TabIndex = 71
        Me.Label16.Text = "Co-Scholastic Term"
        '
        'cbocoScholasticTerm
        '
        Me.cbocoScholasticTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbocoScholasticTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cbocoScholasticTerm.FormattingEnabled = True
        Me.cbocoScholasticTerm.Location = New System.Drawing.Point(446, 13)
        Me.cbocoScholasticTerm.Name = "cbocoScholasticTerm"
        Me.cbocoScholasticTerm.Size = New System.Drawing.Size(231, 24)
        Me.cbocoScholasticTerm.TabIndex = 78
        '
        'chkAddress
        '
        Me.chkAddress.AutoSize = True
        Me.chkAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkAddress.Location = New System.Drawing.Point(133, 140)
        Me.chkAddress.Name = "chkAddress"
        Me.chkAddress.Size = New System.Drawing.Size(79, 21)
        Me.chkAddress.TabIndex = 7
        Me.chkAddress.Text = "Address"
        Me.chkAddress.UseVisualStyleBackColor = True
        '
        'txtLogoPlaceHolder
        '
        Me.txtLogoPlaceHolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtLogoPlaceHolder.Location = New System.Drawing.Point(569, 140)
        Me.txtLogoPlaceHolder.Name = "txtLogoPlaceHolder"
        Me.txtLogoPlaceHolder.Size = New System.Drawing.Size(53, 23)
        Me.txtLogoPlaceHolder.TabIndex = 9
        '
        'chkShowOnlyGrade
        '
        Me.chkShowOnlyGrade.AutoSize = True
        Me.chkShowOnlyGrade.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkShowOnlyGrade.Location = New System.Drawing.Point(520, 201)
        Me.chkShowOnlyGrade.Name = "chkShowOnlyGrade"
        Me.chkShowOnlyGrade.Size = New System.Drawing.Size(138, 21)
        Me.chkShowOnlyGrade.TabIndex = 42
        Me.chkShowOnlyGrade.Text = "Show Grade Only"
        Me.chkShowOnlyGrade.UseVisualStyleBackColor = True
        '
        'chkStudentPhoto
        '
        Me.chkStudentPhoto.AutoSize = True
        Me.chkStudentPhoto.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.chkStudentPhoto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkStudentPhoto.Location = New System.Drawing.Point(5, 395)
        Me.chkStudentPhoto.Name = "chkStudentPhoto"
        Me.chkStudentPhoto.Size = New System.Drawing.Size(130, 21)
        Me.chkStudentPhoto.TabIndex = 31
        Me.chkStudentPhoto.Text = "Student Photo"
        Me.chkStudentPhoto.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label18.Location = New System.Drawing.Point(329, 141)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(227, 17)
        Me.Label18.TabIndex = 71
        Me.Label18.Text = "Height of School Logo Placeholder"
        '
        'chkRemarks
        '
        Me.chkRemarks.AutoSize = True
        Me.chkRemarks.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkRemarks.Location = New System.Drawing.Point(226, 140)
        Me.chkRemarks.Name = "chkRemarks"
        Me.chkRemarks.Size = New System.Drawing.Size(83, 21)
        Me.chkRemarks.TabIndex = 8
        Me.chkRemarks.Text = "Remarks"
        Me.chkRemarks.UseVisualStyleBackColor = True
        '
        'grpGraphSettings
        '
        Me.grpGraphSettings.Controls.Add(Me.GroupBox7)
        Me.grpGraphSettings.Controls.Add(Me.rdbColor)
        Me.grpGraphSettings.Controls.Add(Me.rdbPattern)
        Me.grpGraphSettings.Controls.Add(Me.txtGraphHeightPholder)
        Me.grpGraphSettings.Controls.Add(Me.Label20)
        Me.grpGraphSettings.Controls.Add(Me.txtGraphHeight)
        Me.grpGraphSettings.Controls.Add(Me.Label19)
        Me.grpGraphSettings.Controls.Add(Me.txtGraphWidth)
        Me.grpGraphSettings.Controls.Add(Me.txtGraphLeft)
        Me.grpGraphSettings.Controls.Add(Me.Label21)
        Me.grpGraphSettings.Controls.Add(Me.Label22)
        Me.grpGraphSettings.Location = New System.Drawing.Point(6, 277)
        Me.grpGraphSettings.Name = "grpGraphSettings"
        Me.grpGraphSettings.Size = New System.Drawing.Size(445, 116)
        Me.grpGraphSettings.TabIndex = 66
        Me.grpGraphSettings.TabStop = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.rdbPerformanceGraph)
        Me.GroupBox7.Controls.Add(Me.rdbComaprisonGraph)
        Me.GroupBox7.Location = New System.Drawing.Point(10, 74)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(429, 38)
        Me.GroupBox7.TabIndex = 64
        Me.GroupBox7.TabStop = False
        '
        'rdbPerformanceGraph
        '
        Me.rdbPerformanceGraph.AutoSize = True
        Me.rdbPerformanceGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbPerformanceGraph.Location = New System.Drawing.Point(10, 10)
        Me.rdbPerformanceGraph.Name = "rdbPerformanceGraph"
        Me.rdbPerformanceGraph.Size = New System.Drawing.Size(151, 21)
        Me.rdbPerformanceGraph.TabIndex = 25
        Me.rdbPerformanceGraph.Text = "Performance Graph"
        Me.rdbPerformanceGraph.UseVisualStyleBackColor = True
        '
        'rdbComaprisonGraph
        '
        Me.rdbComaprisonGraph.AutoSize = True
        Me.rdbComaprisonGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbComaprisonGraph.Location = New System.Drawing.Point(175, 10)
        Me.rdbComaprisonGraph.Name = "rdbComaprisonGraph"
        Me.rdbComaprisonGraph.Size = New System.Drawing.Size(221, 21)
        Me.rdbComaprisonGraph.TabIndex = 25
        Me.rdbComaprisonGraph.Text = "Coursewise Comparison Graph"
        Me.rdbComaprisonGraph.UseVisualStyleBackColor = True
        '
        'rdbColor
        '
        Me.rdbColor.AutoSize = True
        Me.rdbColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbColor.Location = New System.Drawing.Point(344, 54)
        Me.rdbColor.Name = "rdbColor"
        Me.rdbColor.Size = New System.Drawing.Size(59, 21)
        Me.rdbColor.TabIndex = 26
        Me.rdbColor.Text = "Color"
        Me.rdbColor.UseVisualStyleBackColor = True
        '
        'rdbPattern
        '
        Me.rdbPattern.AutoSize = True
        Me.rdbPattern.Checked = True
        Me.rdbPattern.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbPattern.Location = New System.Drawing.Point(344, 19)
        Me.rdbPattern.Name = "rdbPattern"
        Me.rdbPattern.Size = New System.Drawing.Size(72, 21)
        Me.rdbPattern.TabIndex = 25
        Me.rdbPattern.TabStop = True
        Me.rdbPattern.Text = "Pattern"
        Me.rdbPattern.UseVisualStyleBackColor = True
        '
        'txtGraphHeightPholder
        '
        Me.txtGraphHeightPholder.Enabled = False
        Me.txtGraphHeightPholder.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtGraphHeightPholder.Location = New System.Drawing.Point(275, 51)
        Me.txtGraphHeightPholder.MaxLength = 5
        Me.txtGraphHeightPholder.Name = "txtGraphHeightPholder"
        Me.txtGraphHeightPholder.Size = New System.Drawing.Size(53, 23)
        Me.txtGraphHeightPholder.TabIndex = 24
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(135, 54)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(137, 16)
        Me.Label20.TabIndex = 62
        Me.Label20.Text = "Height of Placeholder"
        '
        'txtGraphHeight
        '
        Me.txtGraphHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtGraphHeight.Location = New System.Drawing.Point(275, 17)
        Me.txtGraphHeight.MaxLength = 5
        Me.txtGraphHeight.Name = "txtGraphHeight"
        Me.txtGraphHeight.Size = New System.Drawing.Size(53, 23)
        Me.txtGraphHeight.TabIndex = 23
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(217, 20)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(47, 16)
        Me.Label19.TabIndex = 60
        Me.Label19.Text = "Height"
        '
        'txtGraphWidth
        '
        Me.txtGraphWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtGraphWidth.Location = New System.Drawing.Point(62, 51)
        Me.txtGraphWidth.MaxLength = 5
        Me.txtGraphWidth.Name = "txtGraphWidth"
        Me.txtGraphWidth.Size = New System.Drawing.Size(53, 23)
        Me.txtGraphWidth.TabIndex = 22
        '
        'txtGraphLeft
        '
        Me.txtGraphLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtGraphLeft.Location = New System.Drawing.Point(62, 17)
        Me.txtGraphLeft.MaxLength = 5
        Me.txtGraphLeft.Name = "txtGraphLeft"
        Me.txtGraphLeft.Size = New System.Drawing.Size(53, 23)
        Me.txtGraphLeft.TabIndex = 21
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(11, 54)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(42, 16)
        Me.Label21.TabIndex = 43
        Me.Label21.Text = "Width"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(11, 20)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(29, 16)
        Me.Label22.TabIndex = 42
        Me.Label22.Text = "Left"
        '
        'grpPhotoSettings
        '
        Me.grpPhotoSettings.Controls.Add(Me.GroupBox3)
        Me.grpPhotoSettings.Controls.Add(Me.txtPhotoLeft)
        Me.grpPhotoSettings.Controls.Add(Me.txtPhotoTop)
        Me.grpPhotoSettings.Controls.Add(Me.Label14)
        Me.grpPhotoSettings.Controls.Add(Me.RadioButton2)
        Me.grpPhotoSettings.Controls.Add(Me.rdbAsPerProportion)
        Me.grpPhotoSettings.Controls.Add(Me.Label15)
        Me.grpPhotoSettings.Controls.Add(Me.rdbManualHW)
        Me.grpPhotoSettings.Location = New System.Drawing.Point(6, 402)
        Me.grpPhotoSettings.Name = "grpPhotoSettings"
        Me.grpPhotoSettings.Size = New System.Drawing.Size(445, 94)
        Me.grpPhotoSettings.TabIndex = 59
        Me.grpPhotoSettings.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rdbStudentPhotoWidth)
        Me.GroupBox3.Controls.Add(Me.rdbStudentPhotoHeight)
        Me.GroupBox3.Controls.Add(Me.txtPhotoWidth)
        Me.GroupBox3.Controls.Add(Me.txtPhotoHeightWidth)
        Me.GroupBox3.Controls.Add(Me.txtPhotoHeight)
        Me.GroupBox3.Controls.Add(Me.lblManuaelWidth)
        Me.GroupBox3.Controls.Add(Me.lblManualHeight)
        Me.GroupBox3.Location = New System.Drawing.Point(290, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(149, 78)
        Me.GroupBox3.TabIndex = 64
        Me.GroupBox3.TabStop = False
        '
        'txtPhotoHeight
        '
        Me.txtPhotoHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtPhotoHeight.Location = New System.Drawing.Point(76, 14)
        Me.txtPhotoHeight.MaxLength = 5
        Me.txtPhotoHeight.Name = "txtPhotoHeight"
        Me.txtPhotoHeight.Size = New System.Drawing.Size(53, 23)
        Me.txtPhotoHeight.TabIndex = 38
        '
        'lblManuaelWidth
        '
        Me.lblManuaelWidth.AutoSize = True
        Me.lblManuaelWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblManuaelWidth.Location = New System.Drawing.Point(10, 46)
        Me.lblManuaelWidth.Name = "lblManuaelWidth"
        Me.lblManuaelWidth.Size = New System.Drawing.Size(42, 16)
        Me.lblManuaelWidth.TabIndex = 61
        Me.lblManuaelWidth.Text = "Width"
        '
        'lblManualHeight
        '
        Me.lblManualHeight.AutoSize = True
        Me.lblManualHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblManualHeight.Location = New System.Drawing.Point(10, 17)
        Me.lblManualHeight.Name = "lblManualHeight"
        Me.lblManualHeight.Size = New System.Drawing.Size(47, 16)
        Me.lblManualHeight.TabIndex = 60
        Me.lblManualHeight.Text = "Height"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rdbPPTandMAorPForSE)
        Me.GroupBox5.Controls.Add(Me.rdbPPTorMAorPForSE)
        Me.GroupBox5.Controls.Add(Me.rdbPtOrNbOrSe)
        Me.GroupBox5.Controls.Add(Me.rdbPtAndNbAndSe)
        Me.GroupBox5.Controls.Add(Me.rdbPtAndNbOrSe)
        Me.GroupBox5.Controls.Add(Me.chkSeperatePass)
        Me.GroupBox5.Location = New System.Drawing.Point(166, 544)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(106, 38)
        Me.GroupBox5.TabIndex = 78
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Visible = False
        '
        'rdbPPTandMAorPForSE
        '
        Me.rdbPPTandMAorPForSE.AutoSize = True
        Me.rdbPPTandMAorPForSE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbPPTandMAorPForSE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdbPPTandMAorPForSE.Location = New System.Drawing.Point(10, 52)
        Me.rdbPPTandMAorPForSE.Name = "rdbPPTandMAorPForSE"
        Me.rdbPPTandMAorPForSE.Size = New System.Drawing.Size(134, 20)
        Me.rdbPPTandMAorPForSE.TabIndex = 93
        Me.rdbPPTandMAorPForSE.TabStop = True
        Me.rdbPPTandMAorPForSE.Text = "PPT/(MA+PF+SE)"
        Me.rdbPPTandMAorPForSE.UseVisualStyleBackColor = True
        '
        'rdbPPTorMAorPForSE
        '
        Me.rdbPPTorMAorPForSE.AutoSize = True
        Me.rdbPPTorMAorPForSE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbPPTorMAorPForSE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdbPPTorMAorPForSE.Location = New System.Drawing.Point(10, 23)
        Me.rdbPPTorMAorPForSE.Name = "rdbPPTorMAorPForSE"
        Me.rdbPPTorMAorPForSE.Size = New System.Drawing.Size(129, 20)
        Me.rdbPPTorMAorPForSE.TabIndex = 92
        Me.rdbPPTorMAorPForSE.TabStop = True
        Me.rdbPPTorMAorPForSE.Text = "PPT+MA+PF+SE"
        Me.rdbPPTorMAorPForSE.UseVisualStyleBackColor = True
        '
        'rdbPtOrNbOrSe
        '
        Me.rdbPtOrNbOrSe.AutoSize = True
        Me.rdbPtOrNbOrSe.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbPtOrNbOrSe.Location = New System.Drawing.Point(6, 70)
        Me.rdbPtOrNbOrSe.Name = "rdbPtOrNbOrSe"
        Me.rdbPtOrNbOrSe.Size = New System.Drawing.Size(97, 21)
        Me.rdbPtOrNbOrSe.TabIndex = 30
        Me.rdbPtOrNbOrSe.TabStop = True
        Me.rdbPtOrNbOrSe.Text = "PT+NB+SE"
        Me.rdbPtOrNbOrSe.UseVisualStyleBackColor = True
        '
        'rdbPtAndNbAndSe
        '
        Me.rdbPtAndNbAndSe.AutoSize = True
        Me.rdbPtAndNbAndSe.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbPtAndNbAndSe.Location = New System.Drawing.Point(6, 19)
        Me.rdbPtAndNbAndSe.Name = "rdbPtAndNbAndSe"
        Me.rdbPtAndNbAndSe.Size = New System.Drawing.Size(89, 21)
        Me.rdbPtAndNbAndSe.TabIndex = 28
        Me.rdbPtAndNbAndSe.TabStop = True
        Me.rdbPtAndNbAndSe.Text = "PT/NB/SE"
        Me.rdbPtAndNbAndSe.UseVisualStyleBackColor = True
        '
        'rdbPtAndNbOrSe
        '
        Me.rdbPtAndNbOrSe.AutoSize = True
        Me.rdbPtAndNbOrSe.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbPtAndNbOrSe.Location = New System.Drawing.Point(6, 43)
        Me.rdbPtAndNbOrSe.Name = "rdbPtAndNbOrSe"
        Me.rdbPtAndNbOrSe.Size = New System.Drawing.Size(103, 21)
        Me.rdbPtAndNbOrSe.TabIndex = 29
        Me.rdbPtAndNbOrSe.TabStop = True
        Me.rdbPtAndNbOrSe.Text = "PT/(NB+SE)"
        Me.rdbPtAndNbOrSe.UseVisualStyleBackColor = True
        '
        'chkSeperatePass
        '
        Me.chkSeperatePass.AutoSize = True
        Me.chkSeperatePass.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.chkSeperatePass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkSeperatePass.Location = New System.Drawing.Point(11, 43)
        Me.chkSeperatePass.Name = "chkSeperatePass"
        Me.chkSeperatePass.Size = New System.Drawing.Size(133, 21)
        Me.chkSeperatePass.TabIndex = 27
        Me.chkSeperatePass.Text = "Separate Pass"
        Me.chkSeperatePass.UseVisualStyleBackColor = True
        Me.chkSeperatePass.Visible = False
        '
        'btnUpload
        '
        Me.btnUpload.BackColor = System.Drawing.Color.GhostWhite
        Me.btnUpload.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpload.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnUpload.Image = CType(resources.GetObject("btnUpload.Image"), System.Drawing.Image)
        Me.btnUpload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpload.Location = New System.Drawing.Point(439, 552)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Size = New System.Drawing.Size(85, 30)
        Me.btnUpload.TabIndex = 45
        Me.btnUpload.Text = "&Upload"
        Me.btnUpload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUpload.UseVisualStyleBackColor = False
        '
        'lblStudCount
        '
        Me.lblStudCount.AutoSize = True
        Me.lblStudCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblStudCount.Location = New System.Drawing.Point(4, 541)
        Me.lblStudCount.Name = "lblStudCount"
        Me.lblStudCount.Size = New System.Drawing.Size(10, 13)
        Me.lblStudCount.TabIndex = 59
        Me.lblStudCount.Text = "."
        Me.lblStudCount.Visible = False
        '
        'lblProgressPercentage
        '
        Me.lblProgressPercentage.AutoSize = True
        Me.lblProgressPercentage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblProgressPercentage.Location = New System.Drawing.Point(-1, 569)
        Me.lblProgressPercentage.Name = "lblProgressPercentage"
        Me.lblProgressPercentage.Size = New System.Drawing.Size(13, 13)
        Me.lblProgressPercentage.TabIndex = 58
        Me.lblProgressPercentage.Text = "_"
        Me.lblProgressPercentage.Visible = False
        '
        'pgbTermRC
        '
        Me.pgbTermRC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(43, Byte), Integer))
        Me.pgbTermRC.Location = New System.Drawing.Point(2, 555)
        Me.pgbTermRC.Name = "pgbTermRC"
        Me.pgbTermRC.Size = New System.Drawing.Size(158, 11)
        Me.pgbTermRC.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pgbTermRC.TabIndex = 57
        Me.pgbTermRC.Visible = False
        '
        'chkClassTeacherSignature
        '
        Me.chkClassTeacherSignature.AutoSize = True
        Me.chkClassTeacherSignature.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.chkClassTeacherSignature.Location = New System.Drawing.Point(520, 247)
        Me.chkClassTeacherSignature.Name = "chkClassTeacherSignature"
        Me.chkClassTeacherSignature.Size = New System.Drawing.Size(183, 21)
        Me.chkClassTeacherSignature.TabIndex = 103
        Me.chkClassTeacherSignature.Text = "Class Teacher Signature"
        Me.chkClassTeacherSignature.UseVisualStyleBackColor = True
        '
        'frmPeriodicalAssessmentReportCard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(713, 586)
        Me.Controls.Add(Me.lblStudCount)
        Me.Controls.Add(Me.lblProgressPercentage)
        Me.Controls.Add(Me.pgbTermRC)
        Me.Controls.Add(Me.btnUpload)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmPeriodicalAssessmentReportCard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUPERIODICASSESSMENTREPORTCARD"
        Me.Text = "Periodic Assessment Report Card"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpLogoSettings.ResumeLayout(False)
        Me.grpLogoSettings.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.grpCbseLogo.ResumeLayout(False)
        Me.grpCbseLogo.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.trackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.grpGraphSettings.ResumeLayout(False)
        Me.grpGraphSettings.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.grpPhotoSettings.ResumeLayout(False)
        Me.grpPhotoSettings.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
