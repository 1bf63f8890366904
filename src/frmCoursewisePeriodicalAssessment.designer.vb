<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCoursewisePeriodicalAssessment
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCoursewisePeriodicalAssessment))
        Me.gbCoursePeriodicalAssessment = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtGroupOrder = New System.Windows.Forms.TextBox()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.cboPeriodicaAssessmentGroup = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblPeridicalAssessment = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.lblTerm = New System.Windows.Forms.Label()
        Me.lblCourse = New System.Windows.Forms.Label()
        Me.grpbxAssessment = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dgvCoursePeriodicAssessment = New System.Windows.Forms.DataGridView()
        Me.chklistAssessment = New System.Windows.Forms.CheckedListBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gbxConvertFunction = New System.Windows.Forms.GroupBox()
        Me.rbtBest = New System.Windows.Forms.RadioButton()
        Me.rbtAverage = New System.Windows.Forms.RadioButton()
        Me.cboAssessmentType = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtToMax = New System.Windows.Forms.TextBox()
        Me.lblToMax = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.gbCoursePeriodicalAssessment.SuspendLayout()
        Me.grpbxAssessment.SuspendLayout()
        CType(Me.dgvCoursePeriodicAssessment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxConvertFunction.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbCoursePeriodicalAssessment
        '
        Me.gbCoursePeriodicalAssessment.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label2)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label1)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label16)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label10)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.txtGroupOrder)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboPeriodicaAssessmentGroup)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label8)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblPeridicalAssessment)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboCourse)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblCourse)
        Me.gbCoursePeriodicalAssessment.Location = New System.Drawing.Point(1, -5)
        Me.gbCoursePeriodicalAssessment.Name = "gbCoursePeriodicalAssessment"
        Me.gbCoursePeriodicalAssessment.Size = New System.Drawing.Size(851, 69)
        Me.gbCoursePeriodicalAssessment.TabIndex = 364
        Me.gbCoursePeriodicalAssessment.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(565, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(14, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "*"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(119, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "*"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Location = New System.Drawing.Point(565, 39)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(14, 17)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "*"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(119, 14)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 17)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "*"
        '
        'txtGroupOrder
        '
        Me.txtGroupOrder.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGroupOrder.Location = New System.Drawing.Point(579, 36)
        Me.txtGroupOrder.MaxLength = 3
        Me.txtGroupOrder.Name = "txtGroupOrder"
        Me.txtGroupOrder.Size = New System.Drawing.Size(50, 23)
        Me.txtGroupOrder.TabIndex = 3
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(133, 38)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(120, 24)
        Me.cboTerm.TabIndex = 1
        '
        'cboPeriodicaAssessmentGroup
        '
        Me.cboPeriodicaAssessmentGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPeriodicaAssessmentGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPeriodicaAssessmentGroup.FormattingEnabled = True
        Me.cboPeriodicaAssessmentGroup.Location = New System.Drawing.Point(579, 10)
        Me.cboPeriodicaAssessmentGroup.Name = "cboPeriodicaAssessmentGroup"
        Me.cboPeriodicaAssessmentGroup.Size = New System.Drawing.Size(267, 24)
        Me.cboPeriodicaAssessmentGroup.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(361, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 17)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Group Order"
        '
        'lblPeridicalAssessment
        '
        Me.lblPeridicalAssessment.AutoSize = True
        Me.lblPeridicalAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeridicalAssessment.Location = New System.Drawing.Point(361, 14)
        Me.lblPeridicalAssessment.Name = "lblPeridicalAssessment"
        Me.lblPeridicalAssessment.Size = New System.Drawing.Size(183, 17)
        Me.lblPeridicalAssessment.TabIndex = 0
        Me.lblPeridicalAssessment.Text = "Periodic Assessment Group"
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(133, 10)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 0
        '
        'lblTerm
        '
        Me.lblTerm.AutoSize = True
        Me.lblTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTerm.Location = New System.Drawing.Point(7, 42)
        Me.lblTerm.Name = "lblTerm"
        Me.lblTerm.Size = New System.Drawing.Size(41, 17)
        Me.lblTerm.TabIndex = 0
        Me.lblTerm.Text = "Term"
        '
        'lblCourse
        '
        Me.lblCourse.AutoSize = True
        Me.lblCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourse.Location = New System.Drawing.Point(7, 14)
        Me.lblCourse.Name = "lblCourse"
        Me.lblCourse.Size = New System.Drawing.Size(53, 17)
        Me.lblCourse.TabIndex = 0
        Me.lblCourse.Text = "Course"
        '
        'grpbxAssessment
        '
        Me.grpbxAssessment.Controls.Add(Me.Label4)
        Me.grpbxAssessment.Controls.Add(Me.dgvCoursePeriodicAssessment)
        Me.grpbxAssessment.Controls.Add(Me.chklistAssessment)
        Me.grpbxAssessment.Controls.Add(Me.btnAdd)
        Me.grpbxAssessment.Controls.Add(Me.btnCancel)
        Me.grpbxAssessment.Controls.Add(Me.Label3)
        Me.grpbxAssessment.Controls.Add(Me.gbxConvertFunction)
        Me.grpbxAssessment.Controls.Add(Me.cboAssessmentType)
        Me.grpbxAssessment.Controls.Add(Me.Label13)
        Me.grpbxAssessment.Controls.Add(Me.Label7)
        Me.grpbxAssessment.Controls.Add(Me.Label9)
        Me.grpbxAssessment.Controls.Add(Me.txtToMax)
        Me.grpbxAssessment.Controls.Add(Me.lblToMax)
        Me.grpbxAssessment.Location = New System.Drawing.Point(1, 63)
        Me.grpbxAssessment.Name = "grpbxAssessment"
        Me.grpbxAssessment.Size = New System.Drawing.Size(851, 401)
        Me.grpbxAssessment.TabIndex = 365
        Me.grpbxAssessment.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(361, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 17)
        Me.Label4.TabIndex = 365
        Me.Label4.Text = "Convert"
        '
        'dgvCoursePeriodicAssessment
        '
        Me.dgvCoursePeriodicAssessment.AllowUserToAddRows = False
        Me.dgvCoursePeriodicAssessment.AllowUserToDeleteRows = False
        Me.dgvCoursePeriodicAssessment.AllowUserToResizeColumns = False
        Me.dgvCoursePeriodicAssessment.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        Me.dgvCoursePeriodicAssessment.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCoursePeriodicAssessment.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCoursePeriodicAssessment.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCoursePeriodicAssessment.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCoursePeriodicAssessment.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvCoursePeriodicAssessment.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.dgvCoursePeriodicAssessment.Location = New System.Drawing.Point(6, 146)
        Me.dgvCoursePeriodicAssessment.Name = "dgvCoursePeriodicAssessment"
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvCoursePeriodicAssessment.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvCoursePeriodicAssessment.Size = New System.Drawing.Size(840, 249)
        Me.dgvCoursePeriodicAssessment.TabIndex = 364
        '
        'chklistAssessment
        '
        Me.chklistAssessment.CheckOnClick = True
        Me.chklistAssessment.FormattingEnabled = True
        Me.chklistAssessment.Location = New System.Drawing.Point(133, 46)
        Me.chklistAssessment.Name = "chklistAssessment"
        Me.chklistAssessment.Size = New System.Drawing.Size(221, 94)
        Me.chklistAssessment.TabIndex = 5
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.Color.GhostWhite
        Me.btnAdd.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdd.Location = New System.Drawing.Point(694, 111)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(70, 30)
        Me.btnAdd.TabIndex = 10
        Me.btnAdd.Text = "&Add"
        Me.btnAdd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAdd.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(770, 111)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 30)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "   C&lear"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(7, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 17)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Assessment Type"
        '
        'gbxConvertFunction
        '
        Me.gbxConvertFunction.Controls.Add(Me.rbtBest)
        Me.gbxConvertFunction.Controls.Add(Me.rbtAverage)
        Me.gbxConvertFunction.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxConvertFunction.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.gbxConvertFunction.Location = New System.Drawing.Point(441, 7)
        Me.gbxConvertFunction.Name = "gbxConvertFunction"
        Me.gbxConvertFunction.Size = New System.Drawing.Size(114, 72)
        Me.gbxConvertFunction.TabIndex = 15
        Me.gbxConvertFunction.TabStop = False
        '
        'rbtBest
        '
        Me.rbtBest.AutoSize = True
        Me.rbtBest.ForeColor = System.Drawing.Color.Black
        Me.rbtBest.Location = New System.Drawing.Point(6, 44)
        Me.rbtBest.Name = "rbtBest"
        Me.rbtBest.Size = New System.Drawing.Size(54, 21)
        Me.rbtBest.TabIndex = 9
        Me.rbtBest.TabStop = True
        Me.rbtBest.Text = "Best"
        Me.rbtBest.UseVisualStyleBackColor = True
        '
        'rbtAverage
        '
        Me.rbtAverage.AutoSize = True
        Me.rbtAverage.ForeColor = System.Drawing.Color.Black
        Me.rbtAverage.Location = New System.Drawing.Point(6, 11)
        Me.rbtAverage.Name = "rbtAverage"
        Me.rbtAverage.Size = New System.Drawing.Size(79, 21)
        Me.rbtAverage.TabIndex = 8
        Me.rbtAverage.TabStop = True
        Me.rbtAverage.Text = "Average"
        Me.rbtAverage.UseVisualStyleBackColor = True
        '
        'cboAssessmentType
        '
        Me.cboAssessmentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessmentType.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAssessmentType.FormattingEnabled = True
        Me.cboAssessmentType.Location = New System.Drawing.Point(133, 16)
        Me.cboAssessmentType.Name = "cboAssessmentType"
        Me.cboAssessmentType.Size = New System.Drawing.Size(221, 24)
        Me.cboAssessmentType.TabIndex = 4
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Red
        Me.Label13.Location = New System.Drawing.Point(100, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(14, 17)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "*"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(7, 49)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 17)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Assessment"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(576, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 17)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "To Max."
        '
        'txtToMax
        '
        Me.txtToMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToMax.Location = New System.Drawing.Point(659, 14)
        Me.txtToMax.MaxLength = 3
        Me.txtToMax.Name = "txtToMax"
        Me.txtToMax.Size = New System.Drawing.Size(50, 23)
        Me.txtToMax.TabIndex = 6
        Me.txtToMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblToMax
        '
        Me.lblToMax.AutoSize = True
        Me.lblToMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToMax.ForeColor = System.Drawing.Color.Red
        Me.lblToMax.Location = New System.Drawing.Point(645, 17)
        Me.lblToMax.Name = "lblToMax"
        Me.lblToMax.Size = New System.Drawing.Size(14, 17)
        Me.lblToMax.TabIndex = 0
        Me.lblToMax.Text = "*"
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(251, 470)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 30)
        Me.btnSave.TabIndex = 12
        Me.btnSave.Text = "&Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(433, 470)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 30)
        Me.btnRefresh.TabIndex = 15
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(330, 470)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(99, 30)
        Me.btnDelete.TabIndex = 14
        Me.btnDelete.Text = "&Delete All"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(526, 470)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 30)
        Me.btnClose.TabIndex = 16
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnEdit
        '
        Me.btnEdit.BackColor = System.Drawing.Color.GhostWhite
        Me.btnEdit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEdit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnEdit.Image = CType(resources.GetObject("btnEdit.Image"), System.Drawing.Image)
        Me.btnEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEdit.Location = New System.Drawing.Point(104, 470)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(68, 30)
        Me.btnEdit.TabIndex = 13
        Me.btnEdit.Text = "&Edit"
        Me.btnEdit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnEdit.UseVisualStyleBackColor = False
        Me.btnEdit.Visible = False
        '
        'frmCoursewisePeriodicalAssessment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(853, 504)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.grpbxAssessment)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.gbCoursePeriodicalAssessment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmCoursewisePeriodicalAssessment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUPERIODICASSESSMENTCONVERSIONSETTINGS"
        Me.Text = " Periodic Assessment Conversion Settings"
        Me.gbCoursePeriodicalAssessment.ResumeLayout(False)
        Me.gbCoursePeriodicalAssessment.PerformLayout()
        Me.grpbxAssessment.ResumeLayout(False)
        Me.grpbxAssessment.PerformLayout()
        CType(Me.dgvCoursePeriodicAssessment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxConvertFunction.ResumeLayout(False)
        Me.gbxConvertFunction.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbCoursePeriodicalAssessment As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtGroupOrder As System.Windows.Forms.TextBox
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents cboPeriodicaAssessmentGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblPeridicalAssessment As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents lblTerm As System.Windows.Forms.Label
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents grpbxAssessment As System.Windows.Forms.GroupBox
    Friend WithEvents dgvCoursePeriodicAssessment As System.Windows.Forms.DataGridView
    Friend WithEvents chklistAssessment As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbxConvertFunction As System.Windows.Forms.GroupBox
    Friend WithEvents rbtBest As System.Windows.Forms.RadioButton
    Friend WithEvents rbtAverage As System.Windows.Forms.RadioButton
    Friend WithEvents cboAssessmentType As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtToMax As System.Windows.Forms.TextBox
    Friend WithEvents lblToMax As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
