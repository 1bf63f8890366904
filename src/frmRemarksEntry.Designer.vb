<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemarksEntry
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemarksEntry))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.gbCoursePeriodicalAssessment = New System.Windows.Forms.GroupBox()
        Me.linklblShowMarks = New System.Windows.Forms.LinkLabel()
        Me.btnView = New System.Windows.Forms.Button()
        Me.btnSelStudents = New System.Windows.Forms.Button()
        Me.txtStudent = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LaStarTerm = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.LaTerm = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LaStrar = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboTrial = New System.Windows.Forms.ComboBox()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.LaPeriodical = New System.Windows.Forms.Label()
        Me.lblPeridicalAssessment = New System.Windows.Forms.Label()
        Me.cboCategory = New System.Windows.Forms.ComboBox()
        Me.lblTerm = New System.Windows.Forms.Label()
        Me.lblCourse = New System.Windows.Forms.Label()
        Me.txtRemarks = New System.Windows.Forms.RichTextBox()
        Me.dgvCoursePeriodicAssessment = New System.Windows.Forms.DataGridView()
        Me.dgvRemarks = New System.Windows.Forms.DataGridView()
        Me.btnCloseTool = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.gbCoursePeriodicalAssessment.SuspendLayout()
        CType(Me.dgvCoursePeriodicAssessment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvRemarks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbCoursePeriodicalAssessment
        '
        Me.gbCoursePeriodicalAssessment.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.linklblShowMarks)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.btnView)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.btnSelStudents)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.txtStudent)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label4)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label9)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.LaStarTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.LaTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label2)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label1)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.LaStrar)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label10)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboTrial)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboCourse)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboDivision)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.LaPeriodical)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblPeridicalAssessment)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboCategory)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblCourse)
        Me.gbCoursePeriodicalAssessment.Location = New System.Drawing.Point(1, -5)
        Me.gbCoursePeriodicalAssessment.Name = "gbCoursePeriodicalAssessment"
        Me.gbCoursePeriodicalAssessment.Size = New System.Drawing.Size(712, 134)
        Me.gbCoursePeriodicalAssessment.TabIndex = 365
        Me.gbCoursePeriodicalAssessment.TabStop = False
        '
        'linklblShowMarks
        '
        Me.linklblShowMarks.AutoSize = True
        Me.linklblShowMarks.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblShowMarks.Location = New System.Drawing.Point(520, 106)
        Me.linklblShowMarks.Name = "linklblShowMarks"
        Me.linklblShowMarks.Size = New System.Drawing.Size(115, 16)
        Me.linklblShowMarks.TabIndex = 379
        Me.linklblShowMarks.TabStop = True
        Me.linklblShowMarks.Text = "View Mark Details"
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(640, 100)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(66, 28)
        Me.btnView.TabIndex = 7
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'btnSelStudents
        '
        Me.btnSelStudents.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSelStudents.Image = CType(resources.GetObject("btnSelStudents.Image"), System.Drawing.Image)
        Me.btnSelStudents.Location = New System.Drawing.Point(681, 68)
        Me.btnSelStudents.Name = "btnSelStudents"
        Me.btnSelStudents.Size = New System.Drawing.Size(24, 23)
        Me.btnSelStudents.TabIndex = 6
        Me.btnSelStudents.UseVisualStyleBackColor = False
        '
        'txtStudent
        '
        Me.txtStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtStudent.Location = New System.Drawing.Point(415, 68)
        Me.txtStudent.Name = "txtStudent"
        Me.txtStudent.ReadOnly = True
        Me.txtStudent.Size = New System.Drawing.Size(260, 23)
        Me.txtStudent.TabIndex = 0
        Me.txtStudent.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(401, 71)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(14, 17)
        Me.Label4.TabIndex = 73
        Me.Label4.Text = "*"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(256, 71)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 16)
        Me.Label9.TabIndex = 72
        Me.Label9.Text = "Student"
        '
        'LaStarTerm
        '
        Me.LaStarTerm.AutoSize = True
        Me.LaStarTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LaStarTerm.ForeColor = System.Drawing.Color.Red
        Me.LaStarTerm.Location = New System.Drawing.Point(401, 16)
        Me.LaStarTerm.Name = "LaStarTerm"
        Me.LaStarTerm.Size = New System.Drawing.Size(14, 17)
        Me.LaStarTerm.TabIndex = 12
        Me.LaStarTerm.Text = "*"
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(415, 12)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(150, 24)
        Me.cboTerm.TabIndex = 4
        '
        'LaTerm
        '
        Me.LaTerm.AutoSize = True
        Me.LaTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LaTerm.Location = New System.Drawing.Point(256, 16)
        Me.LaTerm.Name = "LaTerm"
        Me.LaTerm.Size = New System.Drawing.Size(41, 17)
        Me.LaTerm.TabIndex = 13
        Me.LaTerm.Text = "Term"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(74, 74)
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
        Me.Label1.Location = New System.Drawing.Point(74, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "*"
        '
        'LaStrar
        '
        Me.LaStrar.AutoSize = True
        Me.LaStrar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LaStrar.ForeColor = System.Drawing.Color.Red
        Me.LaStrar.Location = New System.Drawing.Point(401, 44)
        Me.LaStrar.Name = "LaStrar"
        Me.LaStrar.Size = New System.Drawing.Size(14, 17)
        Me.LaStrar.TabIndex = 0
        Me.LaStrar.Text = "*"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(74, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 17)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "*"
        '
        'cboTrial
        '
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrial.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTrial.FormattingEnabled = True
        Me.cboTrial.Location = New System.Drawing.Point(415, 40)
        Me.cboTrial.Name = "cboTrial"
        Me.cboTrial.Size = New System.Drawing.Size(260, 24)
        Me.cboTrial.TabIndex = 5
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(88, 42)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 2
        '
        'cboDivision
        '
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDivision.FormattingEnabled = True
        Me.cboDivision.Location = New System.Drawing.Point(88, 70)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(120, 24)
        Me.cboDivision.TabIndex = 3
        '
        'LaPeriodical
        '
        Me.LaPeriodical.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LaPeriodical.Location = New System.Drawing.Point(256, 44)
        Me.LaPeriodical.Name = "LaPeriodical"
        Me.LaPeriodical.Size = New System.Drawing.Size(150, 17)
        Me.LaPeriodical.TabIndex = 0
        '
        'lblPeridicalAssessment
        '
        Me.lblPeridicalAssessment.AutoSize = True
        Me.lblPeridicalAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeridicalAssessment.Location = New System.Drawing.Point(7, 74)
        Me.lblPeridicalAssessment.Name = "lblPeridicalAssessment"
        Me.lblPeridicalAssessment.Size = New System.Drawing.Size(57, 17)
        Me.lblPeridicalAssessment.TabIndex = 0
        Me.lblPeridicalAssessment.Text = "Division"
        '
        'cboCategory
        '
        Me.cboCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCategory.FormattingEnabled = True
        Me.cboCategory.Location = New System.Drawing.Point(88, 14)
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.Size = New System.Drawing.Size(160, 24)
        Me.cboCategory.TabIndex = 1
        '
        'lblTerm
        '
        Me.lblTerm.AutoSize = True
        Me.lblTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTerm.Location = New System.Drawing.Point(7, 46)
        Me.lblTerm.Name = "lblTerm"
        Me.lblTerm.Size = New System.Drawing.Size(53, 17)
        Me.lblTerm.TabIndex = 0
        Me.lblTerm.Text = "Course"
        '
        'lblCourse
        '
        Me.lblCourse.AutoSize = True
        Me.lblCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourse.Location = New System.Drawing.Point(7, 18)
        Me.lblCourse.Name = "lblCourse"
        Me.lblCourse.Size = New System.Drawing.Size(65, 17)
        Me.lblCourse.TabIndex = 0
        Me.lblCourse.Text = "Category"
        '
        'txtRemarks
        '
        Me.txtRemarks.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRemarks.Location = New System.Drawing.Point(89, 373)
        Me.txtRemarks.MaxLength = 250
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.Size = New System.Drawing.Size(624, 89)
        Me.txtRemarks.TabIndex = 8
        Me.txtRemarks.Text = ""
        '
        'dgvCoursePeriodicAssessment
        '
        Me.dgvCoursePeriodicAssessment.AllowUserToAddRows = False
        Me.dgvCoursePeriodicAssessment.AllowUserToDeleteRows = False
        Me.dgvCoursePeriodicAssessment.AllowUserToResizeColumns = False
        Me.dgvCoursePeriodicAssessment.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        Me.dgvCoursePeriodicAssessment.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvCoursePeriodicAssessment.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCoursePeriodicAssessment.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCoursePeriodicAssessment.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCoursePeriodicAssessment.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCoursePeriodicAssessment.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.dgvCoursePeriodicAssessment.Location = New System.Drawing.Point(1, 131)
        Me.dgvCoursePeriodicAssessment.MultiSelect = False
        Me.dgvCoursePeriodicAssessment.Name = "dgvCoursePeriodicAssessment"
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvCoursePeriodicAssessment.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvCoursePeriodicAssessment.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvCoursePeriodicAssessment.Size = New System.Drawing.Size(712, 236)
        Me.dgvCoursePeriodicAssessment.TabIndex = 0
        Me.dgvCoursePeriodicAssessment.TabStop = False
        '
        'dgvRemarks
        '
        Me.dgvRemarks.AllowUserToAddRows = False
        Me.dgvRemarks.AllowUserToDeleteRows = False
        Me.dgvRemarks.AllowUserToResizeColumns = False
        Me.dgvRemarks.AllowUserToResizeRows = False
        Me.dgvRemarks.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvRemarks.BackgroundColor = System.Drawing.Color.White
        Me.dgvRemarks.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvRemarks.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dgvRemarks.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRemarks.ColumnHeadersVisible = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRemarks.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvRemarks.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvRemarks.Location = New System.Drawing.Point(173, 181)
        Me.dgvRemarks.MaximumSize = New System.Drawing.Size(500, 156)
        Me.dgvRemarks.MultiSelect = False
        Me.dgvRemarks.Name = "dgvRemarks"
        Me.dgvRemarks.RowHeadersVisible = False
        Me.dgvRemarks.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvRemarks.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvRemarks.Size = New System.Drawing.Size(369, 156)
        Me.dgvRemarks.TabIndex = 372
        '
        'btnCloseTool
        '
        Me.btnCloseTool.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCloseTool.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCloseTool.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCloseTool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCloseTool.Image = CType(resources.GetObject("btnCloseTool.Image"), System.Drawing.Image)
        Me.btnCloseTool.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCloseTool.Location = New System.Drawing.Point(439, 476)
        Me.btnCloseTool.Name = "btnCloseTool"
        Me.btnCloseTool.Size = New System.Drawing.Size(77, 30)
        Me.btnCloseTool.TabIndex = 12
        Me.btnCloseTool.Text = "&Close"
        Me.btnCloseTool.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCloseTool.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(346, 476)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 30)
        Me.btnRefresh.TabIndex = 11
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
        Me.btnDelete.Location = New System.Drawing.Point(260, 476)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(82, 30)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(181, 476)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 30)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "&Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 383)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 17)
        Me.Label3.TabIndex = 377
        Me.Label3.Text = "Remarks"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(75, 387)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(14, 17)
        Me.Label5.TabIndex = 378
        Me.Label5.Text = "*"
        '
        'frmRemarksEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(716, 516)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtRemarks)
        Me.Controls.Add(Me.btnCloseTool)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.dgvRemarks)
        Me.Controls.Add(Me.dgvCoursePeriodicAssessment)
        Me.Controls.Add(Me.gbCoursePeriodicalAssessment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmRemarksEntry"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUREMARKSENTRY"
        Me.Text = "Remarks Entry"
        Me.gbCoursePeriodicalAssessment.ResumeLayout(False)
        Me.gbCoursePeriodicalAssessment.PerformLayout()
        CType(Me.dgvCoursePeriodicAssessment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvRemarks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbCoursePeriodicalAssessment As System.Windows.Forms.GroupBox
    Friend WithEvents LaStarTerm As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents LaTerm As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LaStrar As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents LaPeriodical As System.Windows.Forms.Label
    Friend WithEvents lblPeridicalAssessment As System.Windows.Forms.Label
    Friend WithEvents cboCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lblTerm As System.Windows.Forms.Label
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents txtStudent As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtRemarks As System.Windows.Forms.RichTextBox
    Friend WithEvents btnSelStudents As System.Windows.Forms.Button
    Friend WithEvents dgvCoursePeriodicAssessment As System.Windows.Forms.DataGridView
    Friend WithEvents dgvRemarks As System.Windows.Forms.DataGridView
    Friend WithEvents btnCloseTool As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents linklblShowMarks As System.Windows.Forms.LinkLabel
End Class
