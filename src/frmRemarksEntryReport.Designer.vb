<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemarksEntryReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemarksEntryReport))
        Me.gbCoursePeriodicalAssessment = New System.Windows.Forms.GroupBox()
        Me.btnCRClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnView = New System.Windows.Forms.Button()
        Me.lblCourse = New System.Windows.Forms.Label()
        Me.cboCategory = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblStarTerm = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.lblTerm = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStrarPeriodical = New System.Windows.Forms.Label()
        Me.cboPeriodical = New System.Windows.Forms.ComboBox()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.lblPeriodical = New System.Windows.Forms.Label()
        Me.lblPeridicalAssessment = New System.Windows.Forms.Label()
        Me.lblg1 = New System.Windows.Forms.Label()
        Me.rvRemarksEntryRpt = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.gbCoursePeriodicalAssessment.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbCoursePeriodicalAssessment
        '
        Me.gbCoursePeriodicalAssessment.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.btnCRClose)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.btnRefresh)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.btnView)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblCourse)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboCategory)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label10)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblStarTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblTerm)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.Label1)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblStrarPeriodical)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboPeriodical)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboCourse)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.cboDivision)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblPeriodical)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblPeridicalAssessment)
        Me.gbCoursePeriodicalAssessment.Controls.Add(Me.lblg1)
        Me.gbCoursePeriodicalAssessment.Location = New System.Drawing.Point(3, -3)
        Me.gbCoursePeriodicalAssessment.Name = "gbCoursePeriodicalAssessment"
        Me.gbCoursePeriodicalAssessment.Size = New System.Drawing.Size(720, 115)
        Me.gbCoursePeriodicalAssessment.TabIndex = 366
        Me.gbCoursePeriodicalAssessment.TabStop = False
        '
        'btnCRClose
        '
        Me.btnCRClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCRClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCRClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCRClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCRClose.Image = CType(resources.GetObject("btnCRClose.Image"), System.Drawing.Image)
        Me.btnCRClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCRClose.Location = New System.Drawing.Point(623, 72)
        Me.btnCRClose.Name = "btnCRClose"
        Me.btnCRClose.Size = New System.Drawing.Size(75, 30)
        Me.btnCRClose.TabIndex = 8
        Me.btnCRClose.Text = "&Close"
        Me.btnCRClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCRClose.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(531, 72)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 30)
        Me.btnRefresh.TabIndex = 7
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(447, 72)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(82, 30)
        Me.btnView.TabIndex = 6
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'lblCourse
        '
        Me.lblCourse.AutoSize = True
        Me.lblCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourse.Location = New System.Drawing.Point(427, 14)
        Me.lblCourse.Name = "lblCourse"
        Me.lblCourse.Size = New System.Drawing.Size(65, 17)
        Me.lblCourse.TabIndex = 0
        Me.lblCourse.Text = "Category"
        '
        'cboCategory
        '
        Me.cboCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCategory.FormattingEnabled = True
        Me.cboCategory.Location = New System.Drawing.Point(512, 10)
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.Size = New System.Drawing.Size(199, 24)
        Me.cboCategory.TabIndex = 3
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(496, 14)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 17)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "*"
        '
        'lblStarTerm
        '
        Me.lblStarTerm.AutoSize = True
        Me.lblStarTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStarTerm.ForeColor = System.Drawing.Color.Red
        Me.lblStarTerm.Location = New System.Drawing.Point(70, 43)
        Me.lblStarTerm.Name = "lblStarTerm"
        Me.lblStarTerm.Size = New System.Drawing.Size(14, 17)
        Me.lblStarTerm.TabIndex = 12
        Me.lblStarTerm.Text = "*"
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(84, 39)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(121, 24)
        Me.cboTerm.TabIndex = 4
        '
        'lblTerm
        '
        Me.lblTerm.AutoSize = True
        Me.lblTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTerm.Location = New System.Drawing.Point(9, 43)
        Me.lblTerm.Name = "lblTerm"
        Me.lblTerm.Size = New System.Drawing.Size(41, 17)
        Me.lblTerm.TabIndex = 13
        Me.lblTerm.Text = "Term"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(70, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "*"
        '
        'lblStrarPeriodical
        '
        Me.lblStrarPeriodical.AutoSize = True
        Me.lblStrarPeriodical.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStrarPeriodical.ForeColor = System.Drawing.Color.Red
        Me.lblStrarPeriodical.Location = New System.Drawing.Point(433, 43)
        Me.lblStrarPeriodical.Name = "lblStrarPeriodical"
        Me.lblStrarPeriodical.Size = New System.Drawing.Size(14, 17)
        Me.lblStrarPeriodical.TabIndex = 0
        Me.lblStrarPeriodical.Text = "*"
        '
        'cboPeriodical
        '
        Me.cboPeriodical.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPeriodical.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPeriodical.FormattingEnabled = True
        Me.cboPeriodical.Location = New System.Drawing.Point(449, 39)
        Me.cboPeriodical.Name = "cboPeriodical"
        Me.cboPeriodical.Size = New System.Drawing.Size(262, 24)
        Me.cboPeriodical.TabIndex = 5
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(85, 10)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 1
        '
        'cboDivision
        '
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDivision.FormattingEnabled = True
        Me.cboDivision.Location = New System.Drawing.Point(291, 10)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(120, 24)
        Me.cboDivision.TabIndex = 2
        '
        'lblPeriodical
        '
        Me.lblPeriodical.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeriodical.Location = New System.Drawing.Point(211, 43)
        Me.lblPeriodical.Name = "lblPeriodical"
        Me.lblPeriodical.Size = New System.Drawing.Size(216, 17)
        Me.lblPeriodical.TabIndex = 0
        '
        'lblPeridicalAssessment
        '
        Me.lblPeridicalAssessment.AutoSize = True
        Me.lblPeridicalAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeridicalAssessment.Location = New System.Drawing.Point(215, 14)
        Me.lblPeridicalAssessment.Name = "lblPeridicalAssessment"
        Me.lblPeridicalAssessment.Size = New System.Drawing.Size(57, 17)
        Me.lblPeridicalAssessment.TabIndex = 0
        Me.lblPeridicalAssessment.Text = "Division"
        '
        'lblg1
        '
        Me.lblg1.AutoSize = True
        Me.lblg1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblg1.Location = New System.Drawing.Point(9, 14)
        Me.lblg1.Name = "lblg1"
        Me.lblg1.Size = New System.Drawing.Size(53, 17)
        Me.lblg1.TabIndex = 0
        Me.lblg1.Text = "Course"
        '
        'rvRemarksEntryRpt
        '
        Me.rvRemarksEntryRpt.BackColor = System.Drawing.Color.Gainsboro
        Me.rvRemarksEntryRpt.Location = New System.Drawing.Point(3, 114)
        Me.rvRemarksEntryRpt.Name = "rvRemarksEntryRpt"
        Me.rvRemarksEntryRpt.Size = New System.Drawing.Size(720, 425)
        Me.rvRemarksEntryRpt.TabIndex = 0
        Me.rvRemarksEntryRpt.TabStop = False
        '
        'frmRemarksEntryReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(726, 542)
        Me.Controls.Add(Me.rvRemarksEntryRpt)
        Me.Controls.Add(Me.gbCoursePeriodicalAssessment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmRemarksEntryReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUREMARKSENTRYREPORT"
        Me.Text = "Remarks Entry Report"
        Me.gbCoursePeriodicalAssessment.ResumeLayout(False)
        Me.gbCoursePeriodicalAssessment.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbCoursePeriodicalAssessment As System.Windows.Forms.GroupBox
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents cboCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblStarTerm As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents lblTerm As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblStrarPeriodical As System.Windows.Forms.Label
    Friend WithEvents cboPeriodical As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents lblPeriodical As System.Windows.Forms.Label
    Friend WithEvents lblPeridicalAssessment As System.Windows.Forms.Label
    Friend WithEvents lblg1 As System.Windows.Forms.Label
    Friend WithEvents btnCRClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents rvRemarksEntryRpt As Microsoft.Reporting.WinForms.ReportViewer
End Class
