Imports System.ComponentModel

Partial Class FrmGradeCountRpt
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGradeCountRpt))
        Me.rvGradeCountRpt = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.CboAssessType = New System.Windows.Forms.ComboBox()
        Me.GrpGrade = New System.Windows.Forms.GroupBox()
        Me.txtGradeNo = New System.Windows.Forms.TextBox()
        Me.BtnGradeno = New System.Windows.Forms.Button()
        Me.CboGrade = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.rbnLesserE = New System.Windows.Forms.RadioButton()
        Me.rbnGreaterE = New System.Windows.Forms.RadioButton()
        Me.rbnEqual = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CboDivison = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnView = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rbnStudent = New System.Windows.Forms.RadioButton()
        Me.rbnDivision = New System.Windows.Forms.RadioButton()
        Me.rbnCourse = New System.Windows.Forms.RadioButton()
        Me.GrpGender = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.rbnFemale = New System.Windows.Forms.RadioButton()
        Me.rbnMale = New System.Windows.Forms.RadioButton()
        Me.rbnAll = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboSection = New System.Windows.Forms.ComboBox()
        Me.lblAssess = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CboStudent = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbnAssess = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rbnTerm = New System.Windows.Forms.RadioButton()
        Me.rbnPeriAssess = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CboPart = New System.Windows.Forms.ComboBox()
        Me.btnSelStudent = New System.Windows.Forms.Button()
        Me.Grpmain = New System.Windows.Forms.GroupBox()
        Me.lblAssessStar = New System.Windows.Forms.Label()
        Me.ChkPromotionBased = New System.Windows.Forms.CheckBox()
        Me.pnlgradeno = New System.Windows.Forms.Panel()
        Me.rbngradeLesser = New System.Windows.Forms.RadioButton()
        Me.rbngradeGreater = New System.Windows.Forms.RadioButton()
        Me.rbngradeAll = New System.Windows.Forms.RadioButton()
        Me.GrpGrade.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GrpGender.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Grpmain.SuspendLayout()
        Me.pnlgradeno.SuspendLayout()
        Me.SuspendLayout()
        '
        'rvGradeCountRpt
        '
        Me.rvGradeCountRpt.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.rvGradeCountRpt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.rvGradeCountRpt.Location = New System.Drawing.Point(2, 161)
        Me.rvGradeCountRpt.Name = "rvGradeCountRpt"
        Me.rvGradeCountRpt.Size = New System.Drawing.Size(959, 380)
        Me.rvGradeCountRpt.TabIndex = 432
        '
        'CboAssessType
        '
        Me.CboAssessType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAssessType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboAssessType.FormattingEnabled = True
        Me.CboAssessType.Location = New System.Drawing.Point(430, 124)
        Me.CboAssessType.Name = "CboAssessType"
        Me.CboAssessType.Size = New System.Drawing.Size(275, 24)
        Me.CboAssessType.TabIndex = 9
        '
        'GrpGrade
        '
        Me.GrpGrade.Controls.Add(Me.txtGradeNo)
        Me.GrpGrade.Controls.Add(Me.BtnGradeno)
        Me.GrpGrade.Controls.Add(Me.CboGrade)
        Me.GrpGrade.Controls.Add(Me.Label6)
        Me.GrpGrade.Controls.Add(Me.rbnLesserE)
        Me.GrpGrade.Controls.Add(Me.rbnGreaterE)
        Me.GrpGrade.Controls.Add(Me.rbnEqual)
        Me.GrpGrade.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpGrade.Location = New System.Drawing.Point(245, 71)
        Me.GrpGrade.Name = "GrpGrade"
        Me.GrpGrade.Size = New System.Drawing.Size(278, 49)
        Me.GrpGrade.TabIndex = 7
        Me.GrpGrade.TabStop = False
        Me.GrpGrade.Text = "Place"
        '
        'txtGradeNo
        '
        Me.txtGradeNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGradeNo.Location = New System.Drawing.Point(230, 19)
        Me.txtGradeNo.Name = "txtGradeNo"
        Me.txtGradeNo.Size = New System.Drawing.Size(36, 22)
        Me.txtGradeNo.TabIndex = 5
        '
        'BtnGradeno
        '
        Me.BtnGradeno.BackColor = System.Drawing.Color.GhostWhite
        Me.BtnGradeno.Location = New System.Drawing.Point(191, 19)
        Me.BtnGradeno.Name = "BtnGradeno"
        Me.BtnGradeno.Size = New System.Drawing.Size(38, 21)
        Me.BtnGradeno.TabIndex = 4
        Me.BtnGradeno.Text = "="
        Me.BtnGradeno.UseVisualStyleBackColor = False
        '
        'CboGrade
        '
        Me.CboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboGrade.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboGrade.FormattingEnabled = True
        Me.CboGrade.Location = New System.Drawing.Point(135, 18)
        Me.CboGrade.Name = "CboGrade"
        Me.CboGrade.Size = New System.Drawing.Size(55, 24)
        Me.CboGrade.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(7, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 16)
        Me.Label6.TabIndex = 47
        Me.Label6.Text = "Grade"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'rbnLesserE
        '
        Me.rbnLesserE.AutoSize = True
        Me.rbnLesserE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnLesserE.Location = New System.Drawing.Point(91, 20)
        Me.rbnLesserE.Name = "rbnLesserE"
        Me.rbnLesserE.Size = New System.Drawing.Size(40, 20)
        Me.rbnLesserE.TabIndex = 2
        Me.rbnLesserE.TabStop = True
        Me.rbnLesserE.Text = "<="
        Me.rbnLesserE.UseVisualStyleBackColor = True
        '
        'rbnGreaterE
        '
        Me.rbnGreaterE.AutoSize = True
        Me.rbnGreaterE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnGreaterE.Location = New System.Drawing.Point(47, 20)
        Me.rbnGreaterE.Name = "rbnGreaterE"
        Me.rbnGreaterE.Size = New System.Drawing.Size(40, 20)
        Me.rbnGreaterE.TabIndex = 1
        Me.rbnGreaterE.TabStop = True
        Me.rbnGreaterE.Text = ">="
        Me.rbnGreaterE.UseVisualStyleBackColor = True
        '
        'rbnEqual
        '
        Me.rbnEqual.AutoSize = True
        Me.rbnEqual.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnEqual.Location = New System.Drawing.Point(10, 20)
        Me.rbnEqual.Name = "rbnEqual"
        Me.rbnEqual.Size = New System.Drawing.Size(33, 20)
        Me.rbnEqual.TabIndex = 0
        Me.rbnEqual.TabStop = True
        Me.rbnEqual.Text = "="
        Me.rbnEqual.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(80, 40)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(159, 24)
        Me.cboCourse.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Division"
        '
        'CboDivison
        '
        Me.CboDivison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDivison.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboDivison.FormattingEnabled = True
        Me.CboDivison.Location = New System.Drawing.Point(80, 67)
        Me.CboDivison.Name = "CboDivison"
        Me.CboDivison.Size = New System.Drawing.Size(159, 24)
        Me.CboDivison.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(246, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Subject"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(320, 14)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(202, 24)
        Me.cboSubject.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 125)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Term"
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(80, 121)
        Me.cboTerm.MaxDropDownItems = 20
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(159, 24)
        Me.cboTerm.TabIndex = 4
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(61, 125)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 17)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "*"
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(710, 126)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(74, 30)
        Me.btnView.TabIndex = 12
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label10)
        Me.GroupBox7.Controls.Add(Me.rbnStudent)
        Me.GroupBox7.Controls.Add(Me.rbnDivision)
        Me.GroupBox7.Controls.Add(Me.rbnCourse)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(711, 8)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(142, 94)
        Me.GroupBox7.TabIndex = 10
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
        'rbnStudent
        '
        Me.rbnStudent.AutoSize = True
        Me.rbnStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnStudent.Location = New System.Drawing.Point(7, 70)
        Me.rbnStudent.Name = "rbnStudent"
        Me.rbnStudent.Size = New System.Drawing.Size(108, 20)
        Me.rbnStudent.TabIndex = 2
        Me.rbnStudent.TabStop = True
        Me.rbnStudent.Text = "Student - wise"
        Me.rbnStudent.UseVisualStyleBackColor = True
        '
        'rbnDivision
        '
        Me.rbnDivision.AutoSize = True
        Me.rbnDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnDivision.Location = New System.Drawing.Point(7, 44)
        Me.rbnDivision.Name = "rbnDivision"
        Me.rbnDivision.Size = New System.Drawing.Size(111, 20)
        Me.rbnDivision.TabIndex = 1
        Me.rbnDivision.TabStop = True
        Me.rbnDivision.Text = "Division - wise"
        Me.rbnDivision.UseVisualStyleBackColor = True
        '
        'rbnCourse
        '
        Me.rbnCourse.AutoSize = True
        Me.rbnCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnCourse.Location = New System.Drawing.Point(7, 18)
        Me.rbnCourse.Name = "rbnCourse"
        Me.rbnCourse.Size = New System.Drawing.Size(106, 20)
        Me.rbnCourse.TabIndex = 0
        Me.rbnCourse.TabStop = True
        Me.rbnCourse.Text = "Course - wise"
        Me.rbnCourse.UseVisualStyleBackColor = True
        '
        'GrpGender
        '
        Me.GrpGender.Controls.Add(Me.Label13)
        Me.GrpGender.Controls.Add(Me.rbnFemale)
        Me.GrpGender.Controls.Add(Me.rbnMale)
        Me.GrpGender.Controls.Add(Me.rbnAll)
        Me.GrpGender.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpGender.Location = New System.Drawing.Point(855, 8)
        Me.GrpGender.Name = "GrpGender"
        Me.GrpGender.Size = New System.Drawing.Size(100, 94)
        Me.GrpGender.TabIndex = 11
        Me.GrpGender.TabStop = False
        Me.GrpGender.Text = "Gender"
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
        Me.rbnFemale.Location = New System.Drawing.Point(6, 70)
        Me.rbnFemale.Name = "rbnFemale"
        Me.rbnFemale.Size = New System.Drawing.Size(72, 20)
        Me.rbnFemale.TabIndex = 2
        Me.rbnFemale.TabStop = True
        Me.rbnFemale.Text = "Female"
        Me.rbnFemale.UseVisualStyleBackColor = True
        '
        'rbnMale
        '
        Me.rbnMale.AutoSize = True
        Me.rbnMale.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnMale.Location = New System.Drawing.Point(6, 44)
        Me.rbnMale.Name = "rbnMale"
        Me.rbnMale.Size = New System.Drawing.Size(56, 20)
        Me.rbnMale.TabIndex = 1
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
        Me.rbnAll.TabIndex = 0
        Me.rbnAll.TabStop = True
        Me.rbnAll.Text = "All"
        Me.rbnAll.UseVisualStyleBackColor = True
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
        'cboSection
        '
        Me.cboSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSection.FormattingEnabled = True
        Me.cboSection.Location = New System.Drawing.Point(80, 13)
        Me.cboSection.MaxDropDownItems = 20
        Me.cboSection.Name = "cboSection"
        Me.cboSection.Size = New System.Drawing.Size(159, 24)
        Me.cboSection.TabIndex = 0
        '
        'lblAssess
        '
        Me.lblAssess.AutoSize = True
        Me.lblAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssess.Location = New System.Drawing.Point(243, 127)
        Me.lblAssess.Name = "lblAssess"
        Me.lblAssess.Size = New System.Drawing.Size(175, 16)
        Me.lblAssess.TabIndex = 44
        Me.lblAssess.Text = "Periodic Assessment Group"
        Me.lblAssess.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(61, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(14, 17)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "*"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(246, 43)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 16)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "Student"
        '
        'CboStudent
        '
        Me.CboStudent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboStudent.FormattingEnabled = True
        Me.CboStudent.Location = New System.Drawing.Point(320, 41)
        Me.CboStudent.Name = "CboStudent"
        Me.CboStudent.Size = New System.Drawing.Size(177, 24)
        Me.CboStudent.TabIndex = 6
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Location = New System.Drawing.Point(61, 43)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(14, 17)
        Me.Label16.TabIndex = 50
        Me.Label16.Text = "*"
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(788, 126)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(88, 30)
        Me.btnRefresh.TabIndex = 13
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
        Me.btnClose.Location = New System.Drawing.Point(880, 126)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(73, 30)
        Me.btnClose.TabIndex = 14
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label15.ForeColor = System.Drawing.Color.Red
        Me.Label15.Location = New System.Drawing.Point(61, 97)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(14, 17)
        Me.Label15.TabIndex = 49
        Me.Label15.Text = "*"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbnAssess)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.rbnTerm)
        Me.GroupBox6.Controls.Add(Me.rbnPeriAssess)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(525, 8)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(184, 113)
        Me.GroupBox6.TabIndex = 8
        Me.GroupBox6.TabStop = False
        '
        'rbnAssess
        '
        Me.rbnAssess.AutoSize = True
        Me.rbnAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnAssess.Location = New System.Drawing.Point(7, 21)
        Me.rbnAssess.Name = "rbnAssess"
        Me.rbnAssess.Size = New System.Drawing.Size(100, 20)
        Me.rbnAssess.TabIndex = 0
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
        Me.Label14.Size = New System.Drawing.Size(111, 16)
        Me.Label14.TabIndex = 48
        Me.Label14.Text = "Grade Count of"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'rbnTerm
        '
        Me.rbnTerm.AutoSize = True
        Me.rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnTerm.Location = New System.Drawing.Point(7, 73)
        Me.rbnTerm.Name = "rbnTerm"
        Me.rbnTerm.Size = New System.Drawing.Size(58, 20)
        Me.rbnTerm.TabIndex = 2
        Me.rbnTerm.TabStop = True
        Me.rbnTerm.Text = "Term"
        Me.rbnTerm.UseVisualStyleBackColor = True
        '
        'rbnPeriAssess
        '
        Me.rbnPeriAssess.AutoSize = True
        Me.rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnPeriAssess.Location = New System.Drawing.Point(7, 47)
        Me.rbnPeriAssess.Name = "rbnPeriAssess"
        Me.rbnPeriAssess.Size = New System.Drawing.Size(153, 20)
        Me.rbnPeriAssess.TabIndex = 1
        Me.rbnPeriAssess.TabStop = True
        Me.rbnPeriAssess.Text = "Periodic Assessment"
        Me.rbnPeriAssess.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 98)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Part"
        '
        'CboPart
        '
        Me.CboPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboPart.FormattingEnabled = True
        Me.CboPart.Location = New System.Drawing.Point(80, 94)
        Me.CboPart.Name = "CboPart"
        Me.CboPart.Size = New System.Drawing.Size(159, 24)
        Me.CboPart.TabIndex = 3
        '
        'btnSelStudent
        '
        Me.btnSelStudent.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSelStudent.Image = CType(resources.GetObject("btnSelStudent.Image"), System.Drawing.Image)
        Me.btnSelStudent.Location = New System.Drawing.Point(498, 43)
        Me.btnSelStudent.Name = "btnSelStudent"
        Me.btnSelStudent.Size = New System.Drawing.Size(24, 21)
        Me.btnSelStudent.TabIndex = 93
        Me.btnSelStudent.UseVisualStyleBackColor = False
        '
        'Grpmain
        '
        Me.Grpmain.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Grpmain.Controls.Add(Me.lblAssessStar)
        Me.Grpmain.Controls.Add(Me.ChkPromotionBased)
        Me.Grpmain.Controls.Add(Me.btnSelStudent)
        Me.Grpmain.Controls.Add(Me.CboPart)
        Me.Grpmain.Controls.Add(Me.Label8)
        Me.Grpmain.Controls.Add(Me.GroupBox6)
        Me.Grpmain.Controls.Add(Me.Label15)
        Me.Grpmain.Controls.Add(Me.btnClose)
        Me.Grpmain.Controls.Add(Me.btnRefresh)
        Me.Grpmain.Controls.Add(Me.Label16)
        Me.Grpmain.Controls.Add(Me.CboStudent)
        Me.Grpmain.Controls.Add(Me.Label9)
        Me.Grpmain.Controls.Add(Me.Label5)
        Me.Grpmain.Controls.Add(Me.lblAssess)
        Me.Grpmain.Controls.Add(Me.cboSection)
        Me.Grpmain.Controls.Add(Me.Label3)
        Me.Grpmain.Controls.Add(Me.GrpGender)
        Me.Grpmain.Controls.Add(Me.GroupBox7)
        Me.Grpmain.Controls.Add(Me.btnView)
        Me.Grpmain.Controls.Add(Me.Label11)
        Me.Grpmain.Controls.Add(Me.cboTerm)
        Me.Grpmain.Controls.Add(Me.Label12)
        Me.Grpmain.Controls.Add(Me.cboSubject)
        Me.Grpmain.Controls.Add(Me.Label4)
        Me.Grpmain.Controls.Add(Me.CboDivison)
        Me.Grpmain.Controls.Add(Me.Label2)
        Me.Grpmain.Controls.Add(Me.cboCourse)
        Me.Grpmain.Controls.Add(Me.Label1)
        Me.Grpmain.Controls.Add(Me.GrpGrade)
        Me.Grpmain.Controls.Add(Me.CboAssessType)
        Me.Grpmain.Location = New System.Drawing.Point(2, -3)
        Me.Grpmain.Name = "Grpmain"
        Me.Grpmain.Size = New System.Drawing.Size(959, 162)
        Me.Grpmain.TabIndex = 430
        Me.Grpmain.TabStop = False
        '
        'lblAssessStar
        '
        Me.lblAssessStar.AutoSize = True
        Me.lblAssessStar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblAssessStar.ForeColor = System.Drawing.Color.Red
        Me.lblAssessStar.Location = New System.Drawing.Point(414, 127)
        Me.lblAssessStar.Name = "lblAssessStar"
        Me.lblAssessStar.Size = New System.Drawing.Size(14, 17)
        Me.lblAssessStar.TabIndex = 95
        Me.lblAssessStar.Text = "*"
        '
        'ChkPromotionBased
        '
        Me.ChkPromotionBased.AutoSize = True
        Me.ChkPromotionBased.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkPromotionBased.Location = New System.Drawing.Point(717, 104)
        Me.ChkPromotionBased.Name = "ChkPromotionBased"
        Me.ChkPromotionBased.Size = New System.Drawing.Size(158, 20)
        Me.ChkPromotionBased.TabIndex = 94
        Me.ChkPromotionBased.Text = "Promotion based only"
        Me.ChkPromotionBased.UseVisualStyleBackColor = True
        '
        'pnlgradeno
        '
        Me.pnlgradeno.BackColor = System.Drawing.Color.White
        Me.pnlgradeno.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlgradeno.Controls.Add(Me.rbngradeLesser)
        Me.pnlgradeno.Controls.Add(Me.rbngradeGreater)
        Me.pnlgradeno.Controls.Add(Me.rbngradeAll)
        Me.pnlgradeno.Location = New System.Drawing.Point(437, 109)
        Me.pnlgradeno.Name = "pnlgradeno"
        Me.pnlgradeno.Size = New System.Drawing.Size(65, 79)
        Me.pnlgradeno.TabIndex = 6
        '
        'rbngradeLesser
        '
        Me.rbngradeLesser.AutoSize = True
        Me.rbngradeLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbngradeLesser.Location = New System.Drawing.Point(12, 49)
        Me.rbngradeLesser.Name = "rbngradeLesser"
        Me.rbngradeLesser.Size = New System.Drawing.Size(40, 20)
        Me.rbngradeLesser.TabIndex = 2
        Me.rbngradeLesser.TabStop = True
        Me.rbngradeLesser.Text = "<="
        Me.rbngradeLesser.UseVisualStyleBackColor = True
        '
        'rbngradeGreater
        '
        Me.rbngradeGreater.AutoSize = True
        Me.rbngradeGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbngradeGreater.Location = New System.Drawing.Point(12, 27)
        Me.rbngradeGreater.Name = "rbngradeGreater"
        Me.rbngradeGreater.Size = New System.Drawing.Size(40, 20)
        Me.rbngradeGreater.TabIndex = 1
        Me.rbngradeGreater.TabStop = True
        Me.rbngradeGreater.Text = ">="
        Me.rbngradeGreater.UseVisualStyleBackColor = True
        '
        'rbngradeAll
        '
        Me.rbngradeAll.AutoSize = True
        Me.rbngradeAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbngradeAll.Location = New System.Drawing.Point(12, 5)
        Me.rbngradeAll.Name = "rbngradeAll"
        Me.rbngradeAll.Size = New System.Drawing.Size(33, 20)
        Me.rbngradeAll.TabIndex = 0
        Me.rbngradeAll.TabStop = True
        Me.rbngradeAll.Text = "="
        Me.rbngradeAll.UseVisualStyleBackColor = True
        '
        'FrmGradeCountRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(963, 543)
        Me.Controls.Add(Me.pnlgradeno)
        Me.Controls.Add(Me.Grpmain)
        Me.Controls.Add(Me.rvGradeCountRpt)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FrmGradeCountRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUGRADECOUNTREPORT"
        Me.Text = "Grade Count Report"
        Me.GrpGrade.ResumeLayout(False)
        Me.GrpGrade.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GrpGender.ResumeLayout(False)
        Me.GrpGender.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.Grpmain.ResumeLayout(False)
        Me.Grpmain.PerformLayout()
        Me.pnlgradeno.ResumeLayout(False)
        Me.pnlgradeno.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
