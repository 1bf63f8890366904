<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFinalAssessment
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFinalAssessment))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.gbRound = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.rbRoundTwo = New System.Windows.Forms.RadioButton()
        Me.rbRoundOne = New System.Windows.Forms.RadioButton()
        Me.rbRoundZero = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblSubjectMandatory = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.cboSection = New System.Windows.Forms.ComboBox()
        Me.CboCourse = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.gbConversion = New System.Windows.Forms.GroupBox()
        Me.lblpbSubject = New System.Windows.Forms.Label()
        Me.lblpbPercent = New System.Windows.Forms.Label()
        Me.pbPeriodicalAssessment = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gvAssessment = New System.Windows.Forms.DataGridView()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.gbRound.SuspendLayout()
        Me.gbConversion.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gvAssessment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(444, 421)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.TabIndex = 11
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnGenerate
        '
        Me.btnGenerate.BackColor = System.Drawing.Color.GhostWhite
        Me.btnGenerate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnGenerate.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGenerate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnGenerate.Image = CType(resources.GetObject("btnGenerate.Image"), System.Drawing.Image)
        Me.btnGenerate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGenerate.Location = New System.Drawing.Point(84, 421)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(157, 28)
        Me.btnGenerate.TabIndex = 8
        Me.btnGenerate.Text = "&Generate && Save"
        Me.btnGenerate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGenerate.UseVisualStyleBackColor = False
        '
        'gbRound
        '
        Me.gbRound.Controls.Add(Me.Label8)
        Me.gbRound.Controls.Add(Me.rbRoundTwo)
        Me.gbRound.Controls.Add(Me.rbRoundOne)
        Me.gbRound.Controls.Add(Me.rbRoundZero)
        Me.gbRound.Controls.Add(Me.Label7)
        Me.gbRound.Location = New System.Drawing.Point(262, 40)
        Me.gbRound.Name = "gbRound"
        Me.gbRound.Size = New System.Drawing.Size(319, 33)
        Me.gbRound.TabIndex = 8
        Me.gbRound.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(209, 11)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "decimal places"
        '
        'rbRoundTwo
        '
        Me.rbRoundTwo.AutoSize = True
        Me.rbRoundTwo.Location = New System.Drawing.Point(166, 10)
        Me.rbRoundTwo.Name = "rbRoundTwo"
        Me.rbRoundTwo.Size = New System.Drawing.Size(31, 17)
        Me.rbRoundTwo.TabIndex = 7
        Me.rbRoundTwo.TabStop = True
        Me.rbRoundTwo.Text = "2"
        Me.rbRoundTwo.UseVisualStyleBackColor = True
        '
        'rbRoundOne
        '
        Me.rbRoundOne.AutoSize = True
        Me.rbRoundOne.Location = New System.Drawing.Point(123, 10)
        Me.rbRoundOne.Name = "rbRoundOne"
        Me.rbRoundOne.Size = New System.Drawing.Size(31, 17)
        Me.rbRoundOne.TabIndex = 6
        Me.rbRoundOne.TabStop = True
        Me.rbRoundOne.Text = "1"
        Me.rbRoundOne.UseVisualStyleBackColor = True
        '
        'rbRoundZero
        '
        Me.rbRoundZero.AutoSize = True
        Me.rbRoundZero.Location = New System.Drawing.Point(80, 10)
        Me.rbRoundZero.Name = "rbRoundZero"
        Me.rbRoundZero.Size = New System.Drawing.Size(31, 17)
        Me.rbRoundZero.TabIndex = 5
        Me.rbRoundZero.TabStop = True
        Me.rbRoundZero.Text = "0"
        Me.rbRoundZero.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Round to"
        '
        'lblSubjectMandatory
        '
        Me.lblSubjectMandatory.AutoSize = True
        Me.lblSubjectMandatory.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubjectMandatory.ForeColor = System.Drawing.Color.Red
        Me.lblSubjectMandatory.Location = New System.Drawing.Point(317, 16)
        Me.lblSubjectMandatory.Name = "lblSubjectMandatory"
        Me.lblSubjectMandatory.Size = New System.Drawing.Size(14, 17)
        Me.lblSubjectMandatory.TabIndex = 0
        Me.lblSubjectMandatory.Text = "*"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(333, 12)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(260, 24)
        Me.cboSubject.TabIndex = 4
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(351, 421)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 28)
        Me.btnRefresh.TabIndex = 10
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'cboSection
        '
        Me.cboSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSection.FormattingEnabled = True
        Me.cboSection.Location = New System.Drawing.Point(82, 12)
        Me.cboSection.Name = "cboSection"
        Me.cboSection.Size = New System.Drawing.Size(150, 24)
        Me.cboSection.TabIndex = 1
        '
        'CboCourse
        '
        Me.CboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboCourse.FormattingEnabled = True
        Me.CboCourse.Location = New System.Drawing.Point(82, 40)
        Me.CboCourse.Name = "CboCourse"
        Me.CboCourse.Size = New System.Drawing.Size(150, 24)
        Me.CboCourse.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(66, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "*"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(66, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 17)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "*"
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(82, 69)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(150, 24)
        Me.cboTerm.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Location = New System.Drawing.Point(66, 73)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(14, 17)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "*"
        '
        'gbConversion
        '
        Me.gbConversion.Controls.Add(Me.gbRound)
        Me.gbConversion.Controls.Add(Me.lblpbSubject)
        Me.gbConversion.Controls.Add(Me.lblpbPercent)
        Me.gbConversion.Controls.Add(Me.pbPeriodicalAssessment)
        Me.gbConversion.Controls.Add(Me.Label1)
        Me.gbConversion.Controls.Add(Me.cboSection)
        Me.gbConversion.Controls.Add(Me.Label2)
        Me.gbConversion.Controls.Add(Me.CboCourse)
        Me.gbConversion.Controls.Add(Me.Label3)
        Me.gbConversion.Controls.Add(Me.lblSubjectMandatory)
        Me.gbConversion.Controls.Add(Me.Label6)
        Me.gbConversion.Controls.Add(Me.cboSubject)
        Me.gbConversion.Controls.Add(Me.Label10)
        Me.gbConversion.Controls.Add(Me.Label4)
        Me.gbConversion.Controls.Add(Me.cboTerm)
        Me.gbConversion.Controls.Add(Me.Label16)
        Me.gbConversion.Location = New System.Drawing.Point(3, -2)
        Me.gbConversion.Name = "gbConversion"
        Me.gbConversion.Size = New System.Drawing.Size(599, 137)
        Me.gbConversion.TabIndex = 44
        Me.gbConversion.TabStop = False
        '
        'lblpbSubject
        '
        Me.lblpbSubject.AutoSize = True
        Me.lblpbSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpbSubject.Location = New System.Drawing.Point(262, 87)
        Me.lblpbSubject.Name = "lblpbSubject"
        Me.lblpbSubject.Size = New System.Drawing.Size(0, 16)
        Me.lblpbSubject.TabIndex = 0
        '
        'lblpbPercent
        '
        Me.lblpbPercent.AutoSize = True
        Me.lblpbPercent.BackColor = System.Drawing.Color.Transparent
        Me.lblpbPercent.Location = New System.Drawing.Point(600, 108)
        Me.lblpbPercent.Name = "lblpbPercent"
        Me.lblpbPercent.Size = New System.Drawing.Size(0, 13)
        Me.lblpbPercent.TabIndex = 7
        Me.lblpbPercent.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbPeriodicalAssessment
        '
        Me.pbPeriodicalAssessment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(43, Byte), Integer))
        Me.pbPeriodicalAssessment.Location = New System.Drawing.Point(262, 108)
        Me.pbPeriodicalAssessment.Name = "pbPeriodicalAssessment"
        Me.pbPeriodicalAssessment.Size = New System.Drawing.Size(331, 23)
        Me.pbPeriodicalAssessment.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Section"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Course"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(7, 73)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 17)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Term"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(262, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Subject"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.gvAssessment)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(3, 137)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(599, 280)
        Me.GroupBox1.TabIndex = 45
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Assessment Type Weightage"
        '
        'gvAssessment
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        Me.gvAssessment.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.gvAssessment.BackgroundColor = System.Drawing.SystemColors.Window
        Me.gvAssessment.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gvAssessment.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.gvAssessment.Location = New System.Drawing.Point(4, 19)
        Me.gvAssessment.Name = "gvAssessment"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gvAssessment.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.gvAssessment.Size = New System.Drawing.Size(589, 255)
        Me.gvAssessment.TabIndex = 0
        Me.gvAssessment.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(245, 420)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(102, 30)
        Me.btnDelete.TabIndex = 9
        Me.btnDelete.Text = "&Delete All"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'frmFinalAssessment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(603, 454)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnGenerate)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.gbConversion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmFinalAssessment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUTERMLYCONVERSION"
        Me.Text = "Termly Conversion"
        Me.gbRound.ResumeLayout(False)
        Me.gbRound.PerformLayout()
        Me.gbConversion.ResumeLayout(False)
        Me.gbConversion.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.gvAssessment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnGenerate As System.Windows.Forms.Button
    Friend WithEvents gbRound As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents rbRoundTwo As System.Windows.Forms.RadioButton
    Friend WithEvents rbRoundOne As System.Windows.Forms.RadioButton
    Friend WithEvents rbRoundZero As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblSubjectMandatory As System.Windows.Forms.Label
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents cboSection As System.Windows.Forms.ComboBox
    Friend WithEvents CboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents gbConversion As System.Windows.Forms.GroupBox
    Friend WithEvents lblpbSubject As System.Windows.Forms.Label
    Friend WithEvents lblpbPercent As System.Windows.Forms.Label
    Friend WithEvents pbPeriodicalAssessment As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents gvAssessment As System.Windows.Forms.DataGridView
    Friend WithEvents btnDelete As System.Windows.Forms.Button
End Class
