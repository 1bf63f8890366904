<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCoursePromotionSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCoursePromotionSettings))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpSchool = New System.Windows.Forms.GroupBox()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rdbOverAll = New System.Windows.Forms.RadioButton()
        Me.rdbInternalOrTerminal = New System.Windows.Forms.RadioButton()
        Me.rdbInternalAndTerminal = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCourse = New System.Windows.Forms.Label()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.dgvCoursePromotion = New System.Windows.Forms.DataGridView()
        Me.pnlCustom = New System.Windows.Forms.Panel()
        Me.chkCustomSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnCustomCancel = New System.Windows.Forms.Button()
        Me.btnCustomOK = New System.Windows.Forms.Button()
        Me.lstCustom = New System.Windows.Forms.ListView()
        Me.grpSchool.SuspendLayout()
        CType(Me.dgvCoursePromotion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCustom.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSchool
        '
        Me.grpSchool.Controls.Add(Me.cboCourse)
        Me.grpSchool.Controls.Add(Me.Label2)
        Me.grpSchool.Controls.Add(Me.rdbOverAll)
        Me.grpSchool.Controls.Add(Me.rdbInternalOrTerminal)
        Me.grpSchool.Controls.Add(Me.rdbInternalAndTerminal)
        Me.grpSchool.Controls.Add(Me.Label1)
        Me.grpSchool.Controls.Add(Me.lblCourse)
        Me.grpSchool.Location = New System.Drawing.Point(1, -5)
        Me.grpSchool.Name = "grpSchool"
        Me.grpSchool.Size = New System.Drawing.Size(520, 117)
        Me.grpSchool.TabIndex = 16
        Me.grpSchool.TabStop = False
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(144, 15)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(150, 24)
        Me.cboCourse.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label2.Location = New System.Drawing.Point(9, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(123, 17)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Promotion Method"
        '
        'rdbOverAll
        '
        Me.rdbOverAll.AutoSize = True
        Me.rdbOverAll.Checked = True
        Me.rdbOverAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbOverAll.Location = New System.Drawing.Point(144, 43)
        Me.rdbOverAll.Name = "rdbOverAll"
        Me.rdbOverAll.Size = New System.Drawing.Size(72, 21)
        Me.rdbOverAll.TabIndex = 2
        Me.rdbOverAll.TabStop = True
        Me.rdbOverAll.Text = "OverAll"
        Me.rdbOverAll.UseVisualStyleBackColor = True
        '
        'rdbInternalOrTerminal
        '
        Me.rdbInternalOrTerminal.AutoSize = True
        Me.rdbInternalOrTerminal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbInternalOrTerminal.Location = New System.Drawing.Point(144, 86)
        Me.rdbInternalOrTerminal.Name = "rdbInternalOrTerminal"
        Me.rdbInternalOrTerminal.Size = New System.Drawing.Size(220, 21)
        Me.rdbInternalOrTerminal.TabIndex = 4
        Me.rdbInternalOrTerminal.Text = "Internal/Terminal (Subjectwise)"
        Me.rdbInternalOrTerminal.UseVisualStyleBackColor = True
        '
        'rdbInternalAndTerminal
        '
        Me.rdbInternalAndTerminal.AutoSize = True
        Me.rdbInternalAndTerminal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.rdbInternalAndTerminal.Location = New System.Drawing.Point(144, 64)
        Me.rdbInternalAndTerminal.Name = "rdbInternalAndTerminal"
        Me.rdbInternalAndTerminal.Size = New System.Drawing.Size(224, 21)
        Me.rdbInternalAndTerminal.TabIndex = 3
        Me.rdbInternalAndTerminal.Text = "Internal+Terminal (Subjectwise)"
        Me.rdbInternalAndTerminal.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label1.Location = New System.Drawing.Point(9, 75)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 17)
        Me.Label1.TabIndex = 18
        '
        'lblCourse
        '
        Me.lblCourse.AutoSize = True
        Me.lblCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblCourse.Location = New System.Drawing.Point(9, 17)
        Me.lblCourse.Name = "lblCourse"
        Me.lblCourse.Size = New System.Drawing.Size(53, 17)
        Me.lblCourse.TabIndex = 17
        Me.lblCourse.Text = "Course"
        '
        'btnEdit
        '
        Me.btnEdit.BackColor = System.Drawing.Color.GhostWhite
        Me.btnEdit.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEdit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnEdit.Image = CType(resources.GetObject("btnEdit.Image"), System.Drawing.Image)
        Me.btnEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEdit.Location = New System.Drawing.Point(127, 476)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(70, 30)
        Me.btnEdit.TabIndex = 6
        Me.btnEdit.Text = "&Edit"
        Me.btnEdit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnEdit.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(384, 476)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(77, 30)
        Me.btnClose.TabIndex = 9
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
        Me.btnRefresh.Location = New System.Drawing.Point(288, 476)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(92, 30)
        Me.btnRefresh.TabIndex = 8
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(201, 476)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(83, 30)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(48, 476)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 30)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "&Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'dgvCoursePromotion
        '
        Me.dgvCoursePromotion.AllowUserToAddRows = False
        Me.dgvCoursePromotion.AllowUserToDeleteRows = False
        Me.dgvCoursePromotion.AllowUserToResizeColumns = False
        Me.dgvCoursePromotion.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvCoursePromotion.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCoursePromotion.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCoursePromotion.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCoursePromotion.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCoursePromotion.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvCoursePromotion.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.dgvCoursePromotion.Location = New System.Drawing.Point(1, 116)
        Me.dgvCoursePromotion.Name = "dgvCoursePromotion"
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvCoursePromotion.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvCoursePromotion.Size = New System.Drawing.Size(519, 352)
        Me.dgvCoursePromotion.TabIndex = 17
        '
        'pnlCustom
        '
        Me.pnlCustom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlCustom.Controls.Add(Me.chkCustomSelectAll)
        Me.pnlCustom.Controls.Add(Me.btnCustomCancel)
        Me.pnlCustom.Controls.Add(Me.btnCustomOK)
        Me.pnlCustom.Controls.Add(Me.lstCustom)
        Me.pnlCustom.Location = New System.Drawing.Point(152, 149)
        Me.pnlCustom.Name = "pnlCustom"
        Me.pnlCustom.Size = New System.Drawing.Size(218, 217)
        Me.pnlCustom.TabIndex = 364
        '
        'chkCustomSelectAll
        '
        Me.chkCustomSelectAll.AutoSize = True
        Me.chkCustomSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCustomSelectAll.Location = New System.Drawing.Point(6, 160)
        Me.chkCustomSelectAll.Name = "chkCustomSelectAll"
        Me.chkCustomSelectAll.Size = New System.Drawing.Size(83, 20)
        Me.chkCustomSelectAll.TabIndex = 1
        Me.chkCustomSelectAll.Text = "&Select All"
        Me.chkCustomSelectAll.UseVisualStyleBackColor = True
        '
        'btnCustomCancel
        '
        Me.btnCustomCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomCancel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomCancel.Image = CType(resources.GetObject("btnCustomCancel.Image"), System.Drawing.Image)
        Me.btnCustomCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomCancel.Location = New System.Drawing.Point(109, 180)
        Me.btnCustomCancel.Name = "btnCustomCancel"
        Me.btnCustomCancel.Size = New System.Drawing.Size(77, 30)
        Me.btnCustomCancel.TabIndex = 3
        Me.btnCustomCancel.Text = "C&ancel"
        Me.btnCustomCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomCancel.UseVisualStyleBackColor = False
        '
        'btnCustomOK
        '
        Me.btnCustomOK.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomOK.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomOK.Image = CType(resources.GetObject("btnCustomOK.Image"), System.Drawing.Image)
        Me.btnCustomOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomOK.Location = New System.Drawing.Point(48, 180)
        Me.btnCustomOK.Name = "btnCustomOK"
        Me.btnCustomOK.Size = New System.Drawing.Size(59, 30)
        Me.btnCustomOK.TabIndex = 2
        Me.btnCustomOK.Text = "&OK"
        Me.btnCustomOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomOK.UseVisualStyleBackColor = False
        '
        'lstCustom
        '
        Me.lstCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCustom.Location = New System.Drawing.Point(-1, -3)
        Me.lstCustom.Name = "lstCustom"
        Me.lstCustom.Size = New System.Drawing.Size(219, 161)
        Me.lstCustom.TabIndex = 0
        Me.lstCustom.UseCompatibleStateImageBehavior = False
        '
        'frmCoursePromotionSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(522, 512)
        Me.Controls.Add(Me.pnlCustom)
        Me.Controls.Add(Me.grpSchool)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.dgvCoursePromotion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmCoursePromotionSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUCOURSEPROMOTIONSETTINGS"
        Me.Text = "Course Promotion Settings"
        Me.grpSchool.ResumeLayout(False)
        Me.grpSchool.PerformLayout()
        CType(Me.dgvCoursePromotion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCustom.ResumeLayout(False)
        Me.pnlCustom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSchool As System.Windows.Forms.GroupBox
    Friend WithEvents rdbOverAll As System.Windows.Forms.RadioButton
    Friend WithEvents rdbInternalAndTerminal As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents dgvCoursePromotion As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rdbInternalOrTerminal As System.Windows.Forms.RadioButton
    Friend WithEvents pnlCustom As System.Windows.Forms.Panel
    Friend WithEvents chkCustomSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnCustomCancel As System.Windows.Forms.Button
    Friend WithEvents btnCustomOK As System.Windows.Forms.Button
    Friend WithEvents lstCustom As System.Windows.Forms.ListView
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
End Class
