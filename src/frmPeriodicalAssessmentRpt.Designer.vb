<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPeriodicalAssessmentRpt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPeriodicalAssessmentRpt))
        Me.rvToolRpt = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnView = New System.Windows.Forms.Button()
        Me.grpbxPeriodicalAssessment = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkAdmission = New System.Windows.Forms.CheckBox()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbPPTor = New System.Windows.Forms.RadioButton()
        Me.rbAllAnd = New System.Windows.Forms.RadioButton()
        Me.rbPPTand = New System.Windows.Forms.RadioButton()
        Me.rbPTor = New System.Windows.Forms.RadioButton()
        Me.rbAllOR = New System.Windows.Forms.RadioButton()
        Me.chkbSeparate = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboPeriodicalAssessment = New System.Windows.Forms.ComboBox()
        Me.lblPeriodicalAssessment = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboDivison = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rptviewerPeridicalAssessment = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.PnlCustom = New System.Windows.Forms.Panel()
        Me.chkCustomSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnCustomCancel = New System.Windows.Forms.Button()
        Me.btnCustomOK = New System.Windows.Forms.Button()
        Me.lstCustom = New System.Windows.Forms.ListView()
        Me.grpbxPeriodicalAssessment.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PnlCustom.SuspendLayout()
        Me.SuspendLayout()
        '
        'rvToolRpt
        '
        Me.rvToolRpt.BackColor = System.Drawing.Color.Gainsboro
        Me.rvToolRpt.Location = New System.Drawing.Point(1, 130)
        Me.rvToolRpt.Name = "rvToolRpt"
        Me.rvToolRpt.ServerReport.BearerToken = Nothing
        Me.rvToolRpt.Size = New System.Drawing.Size(957, 475)
        Me.rvToolRpt.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(872, 100)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 30)
        Me.btnClose.TabIndex = 12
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
        Me.btnRefresh.Location = New System.Drawing.Point(778, 100)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 30)
        Me.btnRefresh.TabIndex = 11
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
        Me.btnView.Location = New System.Drawing.Point(692, 100)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(82, 30)
        Me.btnView.TabIndex = 10
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'grpbxPeriodicalAssessment
        '
        Me.grpbxPeriodicalAssessment.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.Label5)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.chkAdmission)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.cboSubject)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.Label4)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.GroupBox1)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.btnClose)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.btnRefresh)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.btnView)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.Label11)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.cboTerm)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.Label12)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.cboPeriodicalAssessment)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.lblPeriodicalAssessment)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.Label6)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.Label3)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.cboDivison)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.Label2)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.cboCourse)
        Me.grpbxPeriodicalAssessment.Controls.Add(Me.Label1)
        Me.grpbxPeriodicalAssessment.Location = New System.Drawing.Point(1, -4)
        Me.grpbxPeriodicalAssessment.Name = "grpbxPeriodicalAssessment"
        Me.grpbxPeriodicalAssessment.Size = New System.Drawing.Size(960, 136)
        Me.grpbxPeriodicalAssessment.TabIndex = 3
        Me.grpbxPeriodicalAssessment.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(439, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(14, 17)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "*"
        '
        'chkAdmission
        '
        Me.chkAdmission.AutoSize = True
        Me.chkAdmission.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAdmission.Location = New System.Drawing.Point(455, 65)
        Me.chkAdmission.Name = "chkAdmission"
        Me.chkAdmission.Size = New System.Drawing.Size(122, 20)
        Me.chkAdmission.TabIndex = 5
        Me.chkAdmission.Text = "Show Admn No."
        Me.chkAdmission.UseVisualStyleBackColor = True
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(455, 37)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(260, 24)
        Me.cboSubject.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(262, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 17)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Subject"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbPPTor)
        Me.GroupBox1.Controls.Add(Me.rbAllAnd)
        Me.GroupBox1.Controls.Add(Me.rbPPTand)
        Me.GroupBox1.Controls.Add(Me.rbPTor)
        Me.GroupBox1.Controls.Add(Me.rbAllOR)
        Me.GroupBox1.Controls.Add(Me.chkbSeparate)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(721, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(226, 81)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'rbPPTor
        '
        Me.rbPPTor.AutoSize = True
        Me.rbPPTor.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPPTor.Location = New System.Drawing.Point(69, 50)
        Me.rbPPTor.Name = "rbPPTor"
        Me.rbPPTor.Size = New System.Drawing.Size(129, 20)
        Me.rbPPTor.TabIndex = 40
        Me.rbPPTor.TabStop = True
        Me.rbPPTor.Text = "PPT+MA+PF+SE"
        Me.rbPPTor.UseVisualStyleBackColor = True
        '
        'rbAllAnd
        '
        Me.rbAllAnd.AutoSize = True
        Me.rbAllAnd.Location = New System.Drawing.Point(69, 55)
        Me.rbAllAnd.Name = "rbAllAnd"
        Me.rbAllAnd.Size = New System.Drawing.Size(95, 20)
        Me.rbAllAnd.TabIndex = 9
        Me.rbAllAnd.TabStop = True
        Me.rbAllAnd.Text = "PT+NB+SE"
        Me.rbAllAnd.UseVisualStyleBackColor = True
        '
        'rbPPTand
        '
        Me.rbPPTand.AutoSize = True
        Me.rbPPTand.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbPPTand.Location = New System.Drawing.Point(69, 24)
        Me.rbPPTand.Name = "rbPPTand"
        Me.rbPPTand.Size = New System.Drawing.Size(134, 20)
        Me.rbPPTand.TabIndex = 39
        Me.rbPPTand.TabStop = True
        Me.rbPPTand.Text = "PPT/(MA+PF+SE)"
        Me.rbPPTand.UseVisualStyleBackColor = True
        '
        'rbPTor
        '
        Me.rbPTor.AutoSize = True
        Me.rbPTor.Location = New System.Drawing.Point(69, 35)
        Me.rbPTor.Name = "rbPTor"
        Me.rbPTor.Size = New System.Drawing.Size(100, 20)
        Me.rbPTor.TabIndex = 8
        Me.rbPTor.TabStop = True
        Me.rbPTor.Text = "PT/(NB+SE)"
        Me.rbPTor.UseVisualStyleBackColor = True
        '
        'rbAllOR
        '
        Me.rbAllOR.AutoSize = True
        Me.rbAllOR.Location = New System.Drawing.Point(69, 17)
        Me.rbAllOR.Name = "rbAllOR"
        Me.rbAllOR.Size = New System.Drawing.Size(89, 20)
        Me.rbAllOR.TabIndex = 7
        Me.rbAllOR.TabStop = True
        Me.rbAllOR.Text = "PT/NB/SE"
        Me.rbAllOR.UseVisualStyleBackColor = True
        '
        'chkbSeparate
        '
        Me.chkbSeparate.AutoSize = True
        Me.chkbSeparate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkbSeparate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.chkbSeparate.Location = New System.Drawing.Point(16, -3)
        Me.chkbSeparate.Name = "chkbSeparate"
        Me.chkbSeparate.Size = New System.Drawing.Size(137, 20)
        Me.chkbSeparate.TabIndex = 6
        Me.chkbSeparate.Text = "Separate pass  for"
        Me.chkbSeparate.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(63, 69)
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
        Me.cboTerm.Location = New System.Drawing.Point(83, 65)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(150, 24)
        Me.cboTerm.TabIndex = 2
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 69)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Term"
        '
        'cboPeriodicalAssessment
        '
        Me.cboPeriodicalAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPeriodicalAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPeriodicalAssessment.FormattingEnabled = True
        Me.cboPeriodicalAssessment.Location = New System.Drawing.Point(455, 9)
        Me.cboPeriodicalAssessment.Name = "cboPeriodicalAssessment"
        Me.cboPeriodicalAssessment.Size = New System.Drawing.Size(260, 24)
        Me.cboPeriodicalAssessment.TabIndex = 3
        '
        'lblPeriodicalAssessment
        '
        Me.lblPeriodicalAssessment.AutoSize = True
        Me.lblPeriodicalAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeriodicalAssessment.Location = New System.Drawing.Point(262, 13)
        Me.lblPeriodicalAssessment.Name = "lblPeriodicalAssessment"
        Me.lblPeriodicalAssessment.Size = New System.Drawing.Size(175, 16)
        Me.lblPeriodicalAssessment.TabIndex = 29
        Me.lblPeriodicalAssessment.Text = "Periodic Assessment Group"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(63, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 17)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "*"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(64, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "*"
        '
        'cboDivison
        '
        Me.cboDivison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivison.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDivison.FormattingEnabled = True
        Me.cboDivison.Location = New System.Drawing.Point(83, 37)
        Me.cboDivison.Name = "cboDivison"
        Me.cboDivison.Size = New System.Drawing.Size(150, 24)
        Me.cboDivison.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 41)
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
        Me.cboCourse.Location = New System.Drawing.Point(83, 9)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(150, 24)
        Me.cboCourse.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'rptviewerPeridicalAssessment
        '
        Me.rptviewerPeridicalAssessment.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.rptviewerPeridicalAssessment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.rptviewerPeridicalAssessment.Location = New System.Drawing.Point(1, 134)
        Me.rptviewerPeridicalAssessment.Name = "rptviewerPeridicalAssessment"
        Me.rptviewerPeridicalAssessment.ServerReport.BearerToken = Nothing
        Me.rptviewerPeridicalAssessment.Size = New System.Drawing.Size(960, 446)
        Me.rptviewerPeridicalAssessment.TabIndex = 4
        '
        'PnlCustom
        '
        Me.PnlCustom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.PnlCustom.Controls.Add(Me.chkCustomSelectAll)
        Me.PnlCustom.Controls.Add(Me.btnCustomCancel)
        Me.PnlCustom.Controls.Add(Me.btnCustomOK)
        Me.PnlCustom.Controls.Add(Me.lstCustom)
        Me.PnlCustom.Location = New System.Drawing.Point(418, 143)
        Me.PnlCustom.Name = "PnlCustom"
        Me.PnlCustom.Size = New System.Drawing.Size(216, 190)
        Me.PnlCustom.TabIndex = 380
        '
        'chkCustomSelectAll
        '
        Me.chkCustomSelectAll.AutoSize = True
        Me.chkCustomSelectAll.Location = New System.Drawing.Point(6, 157)
        Me.chkCustomSelectAll.Name = "chkCustomSelectAll"
        Me.chkCustomSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkCustomSelectAll.TabIndex = 1
        Me.chkCustomSelectAll.Text = "Selec&t All"
        Me.chkCustomSelectAll.UseVisualStyleBackColor = True
        '
        'btnCustomCancel
        '
        Me.btnCustomCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomCancel.Image = CType(resources.GetObject("btnCustomCancel.Image"), System.Drawing.Image)
        Me.btnCustomCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomCancel.Location = New System.Drawing.Point(139, 159)
        Me.btnCustomCancel.Name = "btnCustomCancel"
        Me.btnCustomCancel.Size = New System.Drawing.Size(70, 25)
        Me.btnCustomCancel.TabIndex = 3
        Me.btnCustomCancel.Text = "Ca&ncel"
        Me.btnCustomCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomCancel.UseVisualStyleBackColor = False
        '
        'btnCustomOK
        '
        Me.btnCustomOK.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomOK.Image = CType(resources.GetObject("btnCustomOK.Image"), System.Drawing.Image)
        Me.btnCustomOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomOK.Location = New System.Drawing.Point(82, 159)
        Me.btnCustomOK.Name = "btnCustomOK"
        Me.btnCustomOK.Size = New System.Drawing.Size(55, 25)
        Me.btnCustomOK.TabIndex = 2
        Me.btnCustomOK.Text = "&OK"
        Me.btnCustomOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomOK.UseVisualStyleBackColor = False
        '
        'lstCustom
        '
        Me.lstCustom.Location = New System.Drawing.Point(3, 4)
        Me.lstCustom.Name = "lstCustom"
        Me.lstCustom.Size = New System.Drawing.Size(210, 136)
        Me.lstCustom.TabIndex = 0
        Me.lstCustom.UseCompatibleStateImageBehavior = False
        '
        'frmPeriodicalAssessmentRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(960, 586)
        Me.Controls.Add(Me.PnlCustom)
        Me.Controls.Add(Me.rptviewerPeridicalAssessment)
        Me.Controls.Add(Me.grpbxPeriodicalAssessment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmPeriodicalAssessmentRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUPERIODICASSESSMENTREPORT"
        Me.Text = "Periodic Assessment Report"
        Me.grpbxPeriodicalAssessment.ResumeLayout(False)
        Me.grpbxPeriodicalAssessment.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PnlCustom.ResumeLayout(False)
        Me.PnlCustom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents rvToolRpt As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents grpbxPeriodicalAssessment As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboPeriodicalAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents lblPeriodicalAssessment As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboDivison As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rptviewerPeridicalAssessment As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkbSeparate As System.Windows.Forms.CheckBox
    Friend WithEvents rbAllAnd As System.Windows.Forms.RadioButton
    Friend WithEvents rbPTor As System.Windows.Forms.RadioButton
    Friend WithEvents rbAllOR As System.Windows.Forms.RadioButton
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkAdmission As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PnlCustom As System.Windows.Forms.Panel
    Friend WithEvents chkCustomSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnCustomCancel As System.Windows.Forms.Button
    Friend WithEvents btnCustomOK As System.Windows.Forms.Button
    Friend WithEvents lstCustom As System.Windows.Forms.ListView
    Friend WithEvents rbPPTor As System.Windows.Forms.RadioButton
    Friend WithEvents rbPPTand As System.Windows.Forms.RadioButton
End Class
