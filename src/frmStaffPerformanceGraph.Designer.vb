<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStaffPerformanceGraph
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStaffPerformanceGraph))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rbnCountStudMarkGreater = New System.Windows.Forms.RadioButton()
        Me.txtPercentage = New System.Windows.Forms.TextBox()
        Me.rbnTopMark = New System.Windows.Forms.RadioButton()
        Me.rbnCountStudMarkLesser = New System.Windows.Forms.RadioButton()
        Me.rbnAvgMark = New System.Windows.Forms.RadioButton()
        Me.btnPopupTeacher = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.cboTeacher = New System.Windows.Forms.ComboBox()
        Me.btnView = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblAssess = New System.Windows.Forms.Label()
        Me.CboAssessType = New System.Windows.Forms.ComboBox()
        Me.cboAssessment = New System.Windows.Forms.ComboBox()
        Me.lblOptionStar = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.lblAssessTypeStar = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CboDivision = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAssessType = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbnAssess = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rbnTerm = New System.Windows.Forms.RadioButton()
        Me.rbnPeriAssess = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.rvStaffPerformanceGraph = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.btnClose)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.btnPopupTeacher)
        Me.GroupBox1.Controls.Add(Me.btnRefresh)
        Me.GroupBox1.Controls.Add(Me.cboTeacher)
        Me.GroupBox1.Controls.Add(Me.btnView)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.lblAssess)
        Me.GroupBox1.Controls.Add(Me.CboAssessType)
        Me.GroupBox1.Controls.Add(Me.cboAssessment)
        Me.GroupBox1.Controls.Add(Me.lblOptionStar)
        Me.GroupBox1.Controls.Add(Me.cboCourse)
        Me.GroupBox1.Controls.Add(Me.lblAssessTypeStar)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CboDivision)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblAssessType)
        Me.GroupBox1.Controls.Add(Me.cboSubject)
        Me.GroupBox1.Controls.Add(Me.cboTerm)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Location = New System.Drawing.Point(3, -1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1003, 197)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(628, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 17)
        Me.Label6.TabIndex = 122
        Me.Label6.Text = "*"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(904, 164)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(73, 30)
        Me.btnClose.TabIndex = 19
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.rbnCountStudMarkGreater)
        Me.GroupBox2.Controls.Add(Me.txtPercentage)
        Me.GroupBox2.Controls.Add(Me.rbnTopMark)
        Me.GroupBox2.Controls.Add(Me.rbnCountStudMarkLesser)
        Me.GroupBox2.Controls.Add(Me.rbnAvgMark)
        Me.GroupBox2.Location = New System.Drawing.Point(206, 67)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(499, 69)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(458, 35)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(20, 16)
        Me.Label5.TabIndex = 122
        Me.Label5.Text = "%"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(6, -2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Show in %"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'rbnCountStudMarkGreater
        '
        Me.rbnCountStudMarkGreater.AutoSize = True
        Me.rbnCountStudMarkGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnCountStudMarkGreater.Location = New System.Drawing.Point(124, 19)
        Me.rbnCountStudMarkGreater.Name = "rbnCountStudMarkGreater"
        Me.rbnCountStudMarkGreater.Size = New System.Drawing.Size(220, 20)
        Me.rbnCountStudMarkGreater.TabIndex = 12
        Me.rbnCountStudMarkGreater.TabStop = True
        Me.rbnCountStudMarkGreater.Text = "Count of students having mark >="
        Me.rbnCountStudMarkGreater.UseVisualStyleBackColor = True
        '
        'txtPercentage
        '
        Me.txtPercentage.Location = New System.Drawing.Point(399, 33)
        Me.txtPercentage.Name = "txtPercentage"
        Me.txtPercentage.Size = New System.Drawing.Size(59, 20)
        Me.txtPercentage.TabIndex = 14
        '
        'rbnTopMark
        '
        Me.rbnTopMark.AutoSize = True
        Me.rbnTopMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnTopMark.Location = New System.Drawing.Point(13, 19)
        Me.rbnTopMark.Name = "rbnTopMark"
        Me.rbnTopMark.Size = New System.Drawing.Size(84, 20)
        Me.rbnTopMark.TabIndex = 10
        Me.rbnTopMark.TabStop = True
        Me.rbnTopMark.Text = "Top.Mark"
        Me.rbnTopMark.UseVisualStyleBackColor = True
        '
        'rbnCountStudMarkLesser
        '
        Me.rbnCountStudMarkLesser.AutoSize = True
        Me.rbnCountStudMarkLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnCountStudMarkLesser.Location = New System.Drawing.Point(124, 42)
        Me.rbnCountStudMarkLesser.Name = "rbnCountStudMarkLesser"
        Me.rbnCountStudMarkLesser.Size = New System.Drawing.Size(213, 20)
        Me.rbnCountStudMarkLesser.TabIndex = 13
        Me.rbnCountStudMarkLesser.TabStop = True
        Me.rbnCountStudMarkLesser.Text = "Count of students having mark <"
        Me.rbnCountStudMarkLesser.UseVisualStyleBackColor = True
        '
        'rbnAvgMark
        '
        Me.rbnAvgMark.AutoSize = True
        Me.rbnAvgMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnAvgMark.Location = New System.Drawing.Point(13, 44)
        Me.rbnAvgMark.Name = "rbnAvgMark"
        Me.rbnAvgMark.Size = New System.Drawing.Size(83, 20)
        Me.rbnAvgMark.TabIndex = 11
        Me.rbnAvgMark.TabStop = True
        Me.rbnAvgMark.Text = "Avg.Mark"
        Me.rbnAvgMark.UseVisualStyleBackColor = True
        '
        'btnPopupTeacher
        '
        Me.btnPopupTeacher.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPopupTeacher.Image = CType(resources.GetObject("btnPopupTeacher.Image"), System.Drawing.Image)
        Me.btnPopupTeacher.Location = New System.Drawing.Point(947, 38)
        Me.btnPopupTeacher.Name = "btnPopupTeacher"
        Me.btnPopupTeacher.Size = New System.Drawing.Size(30, 24)
        Me.btnPopupTeacher.TabIndex = 6
        Me.btnPopupTeacher.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(810, 164)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(88, 30)
        Me.btnRefresh.TabIndex = 18
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'cboTeacher
        '
        Me.cboTeacher.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTeacher.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTeacher.FormattingEnabled = True
        Me.cboTeacher.Location = New System.Drawing.Point(644, 38)
        Me.cboTeacher.Name = "cboTeacher"
        Me.cboTeacher.Size = New System.Drawing.Size(297, 24)
        Me.cboTeacher.TabIndex = 5
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(730, 164)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(74, 30)
        Me.btnView.TabIndex = 17
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(548, 41)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(61, 17)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Teacher"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(206, 14)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Term"
        '
        'lblAssess
        '
        Me.lblAssess.AutoSize = True
        Me.lblAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssess.Location = New System.Drawing.Point(206, 167)
        Me.lblAssess.Name = "lblAssess"
        Me.lblAssess.Size = New System.Drawing.Size(175, 16)
        Me.lblAssess.TabIndex = 0
        Me.lblAssess.Text = "Periodic Assessment Group"
        Me.lblAssess.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboAssessType
        '
        Me.CboAssessType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAssessType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboAssessType.FormattingEnabled = True
        Me.CboAssessType.Location = New System.Drawing.Point(403, 164)
        Me.CboAssessType.Name = "CboAssessType"
        Me.CboAssessType.Size = New System.Drawing.Size(305, 24)
        Me.CboAssessType.TabIndex = 16
        '
        'cboAssessment
        '
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAssessment.FormattingEnabled = True
        Me.cboAssessment.Location = New System.Drawing.Point(403, 137)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(204, 24)
        Me.cboAssessment.TabIndex = 15
        '
        'lblOptionStar
        '
        Me.lblOptionStar.AutoSize = True
        Me.lblOptionStar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblOptionStar.ForeColor = System.Drawing.Color.Red
        Me.lblOptionStar.Location = New System.Drawing.Point(389, 167)
        Me.lblOptionStar.Name = "lblOptionStar"
        Me.lblOptionStar.Size = New System.Drawing.Size(14, 17)
        Me.lblOptionStar.TabIndex = 105
        Me.lblOptionStar.Text = "*"
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(71, 10)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 1
        '
        'lblAssessTypeStar
        '
        Me.lblAssessTypeStar.AutoSize = True
        Me.lblAssessTypeStar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblAssessTypeStar.ForeColor = System.Drawing.Color.Red
        Me.lblAssessTypeStar.Location = New System.Drawing.Point(389, 140)
        Me.lblAssessTypeStar.Name = "lblAssessTypeStar"
        Me.lblAssessTypeStar.Size = New System.Drawing.Size(14, 17)
        Me.lblAssessTypeStar.TabIndex = 121
        Me.lblAssessTypeStar.Text = "*"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(206, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Subject"
        '
        'CboDivision
        '
        Me.CboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboDivision.FormattingEnabled = True
        Me.CboDivision.Location = New System.Drawing.Point(71, 38)
        Me.CboDivision.Name = "CboDivision"
        Me.CboDivision.Size = New System.Drawing.Size(120, 24)
        Me.CboDivision.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Division"
        '
        'lblAssessType
        '
        Me.lblAssessType.AutoSize = True
        Me.lblAssessType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssessType.Location = New System.Drawing.Point(206, 140)
        Me.lblAssessType.Name = "lblAssessType"
        Me.lblAssessType.Size = New System.Drawing.Size(117, 16)
        Me.lblAssessType.TabIndex = 120
        Me.lblAssessType.Text = "Assessment Type"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(271, 38)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(182, 24)
        Me.cboSubject.TabIndex = 4
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(271, 10)
        Me.cboTerm.MaxDropDownItems = 20
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(120, 24)
        Me.cboTerm.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbnAssess)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.rbnTerm)
        Me.GroupBox6.Controls.Add(Me.rbnPeriAssess)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(6, 67)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(182, 121)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        '
        'rbnAssess
        '
        Me.rbnAssess.AutoSize = True
        Me.rbnAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnAssess.Location = New System.Drawing.Point(9, 30)
        Me.rbnAssess.Name = "rbnAssess"
        Me.rbnAssess.Size = New System.Drawing.Size(100, 20)
        Me.rbnAssess.TabIndex = 7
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
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Analysis Method "
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'rbnTerm
        '
        Me.rbnTerm.AutoSize = True
        Me.rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnTerm.Location = New System.Drawing.Point(9, 82)
        Me.rbnTerm.Name = "rbnTerm"
        Me.rbnTerm.Size = New System.Drawing.Size(58, 20)
        Me.rbnTerm.TabIndex = 9
        Me.rbnTerm.TabStop = True
        Me.rbnTerm.Text = "Term"
        Me.rbnTerm.UseVisualStyleBackColor = True
        '
        'rbnPeriAssess
        '
        Me.rbnPeriAssess.AutoSize = True
        Me.rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnPeriAssess.Location = New System.Drawing.Point(9, 56)
        Me.rbnPeriAssess.Name = "rbnPeriAssess"
        Me.rbnPeriAssess.Size = New System.Drawing.Size(153, 20)
        Me.rbnPeriAssess.TabIndex = 8
        Me.rbnPeriAssess.TabStop = True
        Me.rbnPeriAssess.Text = "Periodic Assessment"
        Me.rbnPeriAssess.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(260, 14)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 17)
        Me.Label11.TabIndex = 102
        Me.Label11.Text = "*"
        '
        'rvStaffPerformanceGraph
        '
        Me.rvStaffPerformanceGraph.Location = New System.Drawing.Point(3, 195)
        Me.rvStaffPerformanceGraph.Name = "rvStaffPerformanceGraph"
        Me.rvStaffPerformanceGraph.Size = New System.Drawing.Size(1003, 385)
        Me.rvStaffPerformanceGraph.TabIndex = 1
        '
        'frmStaffPerformanceGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1007, 581)
        Me.Controls.Add(Me.rvStaffPerformanceGraph)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmStaffPerformanceGraph"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUSTAFFPERFORMANCEGRAPH"
        Me.Text = "Staff Performance Graph"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblOptionStar As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rbnAssess As System.Windows.Forms.RadioButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents rbnTerm As System.Windows.Forms.RadioButton
    Friend WithEvents rbnPeriAssess As System.Windows.Forms.RadioButton
    Friend WithEvents lblAssess As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents CboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents CboAssessType As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPopupTeacher As System.Windows.Forms.Button
    Friend WithEvents cboTeacher As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtPercentage As System.Windows.Forms.TextBox
    Friend WithEvents rbnCountStudMarkLesser As System.Windows.Forms.RadioButton
    Friend WithEvents rbnCountStudMarkGreater As System.Windows.Forms.RadioButton
    Friend WithEvents rbnAvgMark As System.Windows.Forms.RadioButton
    Friend WithEvents rbnTopMark As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rvStaffPerformanceGraph As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents lblAssessTypeStar As System.Windows.Forms.Label
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents lblAssessType As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
