<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDivisionWisePerformanceGraph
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDivisionWisePerformanceGraph))
        Me.Grpmain = New System.Windows.Forms.GroupBox()
        Me.lblAssessStar = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbnAssess = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rbnTerm = New System.Windows.Forms.RadioButton()
        Me.rbnPeriAssess = New System.Windows.Forms.RadioButton()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblAssess = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rbnDivision = New System.Windows.Forms.RadioButton()
        Me.rbnSubject = New System.Windows.Forms.RadioButton()
        Me.btnView = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CboDivision = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CboAssessType = New System.Windows.Forms.ComboBox()
        Me.rvDivWisePerGrph = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.Grpmain.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grpmain
        '
        Me.Grpmain.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Grpmain.Controls.Add(Me.lblAssessStar)
        Me.Grpmain.Controls.Add(Me.GroupBox6)
        Me.Grpmain.Controls.Add(Me.btnClose)
        Me.Grpmain.Controls.Add(Me.btnRefresh)
        Me.Grpmain.Controls.Add(Me.Label16)
        Me.Grpmain.Controls.Add(Me.lblAssess)
        Me.Grpmain.Controls.Add(Me.GroupBox7)
        Me.Grpmain.Controls.Add(Me.btnView)
        Me.Grpmain.Controls.Add(Me.Label11)
        Me.Grpmain.Controls.Add(Me.cboTerm)
        Me.Grpmain.Controls.Add(Me.Label12)
        Me.Grpmain.Controls.Add(Me.cboSubject)
        Me.Grpmain.Controls.Add(Me.Label4)
        Me.Grpmain.Controls.Add(Me.CboDivision)
        Me.Grpmain.Controls.Add(Me.Label2)
        Me.Grpmain.Controls.Add(Me.cboCourse)
        Me.Grpmain.Controls.Add(Me.Label1)
        Me.Grpmain.Controls.Add(Me.CboAssessType)
        Me.Grpmain.Location = New System.Drawing.Point(1, -3)
        Me.Grpmain.Name = "Grpmain"
        Me.Grpmain.Size = New System.Drawing.Size(946, 125)
        Me.Grpmain.TabIndex = 431
        Me.Grpmain.TabStop = False
        '
        'lblAssessStar
        '
        Me.lblAssessStar.AutoSize = True
        Me.lblAssessStar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblAssessStar.ForeColor = System.Drawing.Color.Red
        Me.lblAssessStar.Location = New System.Drawing.Point(653, 15)
        Me.lblAssessStar.Name = "lblAssessStar"
        Me.lblAssessStar.Size = New System.Drawing.Size(14, 17)
        Me.lblAssessStar.TabIndex = 95
        Me.lblAssessStar.Text = "*"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbnAssess)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.rbnTerm)
        Me.GroupBox6.Controls.Add(Me.rbnPeriAssess)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(288, 11)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(184, 107)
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
        Me.rbnAssess.TabIndex = 5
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
        Me.Label14.Size = New System.Drawing.Size(126, 16)
        Me.Label14.TabIndex = 48
        Me.Label14.Text = "Analysis Method "
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'rbnTerm
        '
        Me.rbnTerm.AutoSize = True
        Me.rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnTerm.Location = New System.Drawing.Point(7, 77)
        Me.rbnTerm.Name = "rbnTerm"
        Me.rbnTerm.Size = New System.Drawing.Size(58, 20)
        Me.rbnTerm.TabIndex = 7
        Me.rbnTerm.TabStop = True
        Me.rbnTerm.Text = "Term"
        Me.rbnTerm.UseVisualStyleBackColor = True
        '
        'rbnPeriAssess
        '
        Me.rbnPeriAssess.AutoSize = True
        Me.rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnPeriAssess.Location = New System.Drawing.Point(7, 49)
        Me.rbnPeriAssess.Name = "rbnPeriAssess"
        Me.rbnPeriAssess.Size = New System.Drawing.Size(153, 20)
        Me.rbnPeriAssess.TabIndex = 6
        Me.rbnPeriAssess.TabStop = True
        Me.rbnPeriAssess.Text = "Periodic Assessment"
        Me.rbnPeriAssess.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(843, 76)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(73, 30)
        Me.btnClose.TabIndex = 14
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(751, 76)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(88, 30)
        Me.btnRefresh.TabIndex = 13
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Location = New System.Drawing.Point(65, 15)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(14, 17)
        Me.Label16.TabIndex = 50
        Me.Label16.Text = "*"
        '
        'lblAssess
        '
        Me.lblAssess.AutoSize = True
        Me.lblAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssess.Location = New System.Drawing.Point(480, 15)
        Me.lblAssess.Name = "lblAssess"
        Me.lblAssess.Size = New System.Drawing.Size(175, 16)
        Me.lblAssess.TabIndex = 44
        Me.lblAssess.Text = "Periodic Assessment Group"
        Me.lblAssess.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label10)
        Me.GroupBox7.Controls.Add(Me.rbnDivision)
        Me.GroupBox7.Controls.Add(Me.rbnSubject)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(478, 32)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(142, 86)
        Me.GroupBox7.TabIndex = 10
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Show"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(6, 2)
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
        Me.rbnDivision.Location = New System.Drawing.Point(7, 53)
        Me.rbnDivision.Name = "rbnDivision"
        Me.rbnDivision.Size = New System.Drawing.Size(111, 20)
        Me.rbnDivision.TabIndex = 11
        Me.rbnDivision.TabStop = True
        Me.rbnDivision.Text = "Division - wise"
        Me.rbnDivision.UseVisualStyleBackColor = True
        '
        'rbnSubject
        '
        Me.rbnSubject.AutoSize = True
        Me.rbnSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnSubject.Location = New System.Drawing.Point(7, 24)
        Me.rbnSubject.Name = "rbnSubject"
        Me.rbnSubject.Size = New System.Drawing.Size(108, 20)
        Me.rbnSubject.TabIndex = 10
        Me.rbnSubject.TabStop = True
        Me.rbnSubject.Text = "Subject - wise"
        Me.rbnSubject.UseVisualStyleBackColor = True
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(673, 76)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(74, 30)
        Me.btnView.TabIndex = 12
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(64, 70)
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
        Me.cboTerm.Location = New System.Drawing.Point(80, 67)
        Me.cboTerm.MaxDropDownItems = 20
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(159, 24)
        Me.cboTerm.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(11, 71)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Term"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(80, 94)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(202, 24)
        Me.cboSubject.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(11, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Subject"
        '
        'CboDivision
        '
        Me.CboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboDivision.FormattingEnabled = True
        Me.CboDivision.Location = New System.Drawing.Point(80, 39)
        Me.CboDivision.Name = "CboDivision"
        Me.CboDivision.Size = New System.Drawing.Size(159, 24)
        Me.CboDivision.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(11, 42)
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
        Me.cboCourse.Location = New System.Drawing.Point(80, 11)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(159, 24)
        Me.cboCourse.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'CboAssessType
        '
        Me.CboAssessType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAssessType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboAssessType.FormattingEnabled = True
        Me.CboAssessType.Location = New System.Drawing.Point(667, 12)
        Me.CboAssessType.Name = "CboAssessType"
        Me.CboAssessType.Size = New System.Drawing.Size(275, 24)
        Me.CboAssessType.TabIndex = 8
        '
        'rvDivWisePerGrph
        '
        Me.rvDivWisePerGrph.Location = New System.Drawing.Point(0, 124)
        Me.rvDivWisePerGrph.Name = "rvDivWisePerGrph"
        Me.rvDivWisePerGrph.Size = New System.Drawing.Size(947, 451)
        Me.rvDivWisePerGrph.TabIndex = 432
        '
        'frmDivisionWisePerformanceGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(949, 575)
        Me.Controls.Add(Me.rvDivWisePerGrph)
        Me.Controls.Add(Me.Grpmain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmDivisionWisePerformanceGraph"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUDIVISIONWISEANALYSISGRAPH"
        Me.Text = "Division wise Analysis Graph"
        Me.Grpmain.ResumeLayout(False)
        Me.Grpmain.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grpmain As System.Windows.Forms.GroupBox
    Friend WithEvents lblAssessStar As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rbnAssess As System.Windows.Forms.RadioButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents rbnTerm As System.Windows.Forms.RadioButton
    Friend WithEvents rbnPeriAssess As System.Windows.Forms.RadioButton
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblAssess As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents rbnDivision As System.Windows.Forms.RadioButton
    Friend WithEvents rbnSubject As System.Windows.Forms.RadioButton
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CboAssessType As System.Windows.Forms.ComboBox
    Friend WithEvents rvDivWisePerGrph As Microsoft.Reporting.WinForms.ReportViewer
End Class
