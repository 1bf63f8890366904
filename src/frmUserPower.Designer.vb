<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserPower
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
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cboLevel = New System.Windows.Forms.ComboBox
        Me.cboUserGroup = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.course = New System.Windows.Forms.Label
        Me.grpCo_Scholastic = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.cboApplication = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chklistAvoided = New System.Windows.Forms.CheckedListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnDeleteAll = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSaveAll = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.cboActions = New System.Windows.Forms.ComboBox
        Me.tvAllowStructure = New System.Windows.Forms.TreeView
        Me.tvAvoidStructure = New System.Windows.Forms.TreeView
        Me.dgvAllowedOptions = New System.Windows.Forms.DataGridView
        Me.dgvAvoidedOption = New System.Windows.Forms.DataGridView
        Me.grpCo_Scholastic.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvAllowedOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvAvoidedOption, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(599, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(14, 17)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "*"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(366, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(14, 17)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "*"
        '
        'cboLevel
        '
        Me.cboLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cboLevel.FormattingEnabled = True
        Me.cboLevel.Location = New System.Drawing.Point(619, 13)
        Me.cboLevel.Name = "cboLevel"
        Me.cboLevel.Size = New System.Drawing.Size(149, 24)
        Me.cboLevel.TabIndex = 3
        Me.cboLevel.Tag = ""
        '
        'cboUserGroup
        '
        Me.cboUserGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cboUserGroup.FormattingEnabled = True
        Me.cboUserGroup.Location = New System.Drawing.Point(379, 13)
        Me.cboUserGroup.Name = "cboUserGroup"
        Me.cboUserGroup.Size = New System.Drawing.Size(171, 24)
        Me.cboUserGroup.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(552, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 16)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "Level"
        '
        'course
        '
        Me.course.AutoSize = True
        Me.course.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.course.Location = New System.Drawing.Point(293, 15)
        Me.course.Name = "course"
        Me.course.Size = New System.Drawing.Size(77, 16)
        Me.course.TabIndex = 46
        Me.course.Text = "User Group"
        '
        'grpCo_Scholastic
        '
        Me.grpCo_Scholastic.Controls.Add(Me.Label17)
        Me.grpCo_Scholastic.Controls.Add(Me.Label3)
        Me.grpCo_Scholastic.Controls.Add(Me.Label16)
        Me.grpCo_Scholastic.Controls.Add(Me.Label6)
        Me.grpCo_Scholastic.Controls.Add(Me.cboApplication)
        Me.grpCo_Scholastic.Controls.Add(Me.cboLevel)
        Me.grpCo_Scholastic.Controls.Add(Me.cboUserGroup)
        Me.grpCo_Scholastic.Controls.Add(Me.course)
        Me.grpCo_Scholastic.Controls.Add(Me.Label2)
        Me.grpCo_Scholastic.Location = New System.Drawing.Point(1, 2)
        Me.grpCo_Scholastic.Name = "grpCo_Scholastic"
        Me.grpCo_Scholastic.Size = New System.Drawing.Size(773, 45)
        Me.grpCo_Scholastic.TabIndex = 81
        Me.grpCo_Scholastic.TabStop = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label17.ForeColor = System.Drawing.Color.Red
        Me.Label17.Location = New System.Drawing.Point(85, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(14, 17)
        Me.Label17.TabIndex = 79
        Me.Label17.Text = "*"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label16.Location = New System.Drawing.Point(6, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(77, 17)
        Me.Label16.TabIndex = 71
        Me.Label16.Text = "Application"
        '
        'cboApplication
        '
        Me.cboApplication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboApplication.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cboApplication.FormattingEnabled = True
        Me.cboApplication.Location = New System.Drawing.Point(100, 12)
        Me.cboApplication.Name = "cboApplication"
        Me.cboApplication.Size = New System.Drawing.Size(187, 24)
        Me.cboApplication.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chklistAvoided)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnDeleteAll)
        Me.GroupBox1.Controls.Add(Me.btnDelete)
        Me.GroupBox1.Controls.Add(Me.btnSaveAll)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        Me.GroupBox1.Controls.Add(Me.cboActions)
        Me.GroupBox1.Controls.Add(Me.tvAllowStructure)
        Me.GroupBox1.Controls.Add(Me.tvAvoidStructure)
        Me.GroupBox1.Controls.Add(Me.dgvAllowedOptions)
        Me.GroupBox1.Controls.Add(Me.dgvAvoidedOption)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 49)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(773, 456)
        Me.GroupBox1.TabIndex = 82
        Me.GroupBox1.TabStop = False
        '
        'chklistAvoided
        '
        Me.chklistAvoided.CheckOnClick = True
        Me.chklistAvoided.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklistAvoided.FormattingEnabled = True
        Me.chklistAvoided.Location = New System.Drawing.Point(6, 35)
        Me.chklistAvoided.Name = "chklistAvoided"
        Me.chklistAvoided.Size = New System.Drawing.Size(323, 412)
        Me.chklistAvoided.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Green
        Me.Label4.Location = New System.Drawing.Point(441, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Allowed Options"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(5, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 16)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Avoided Options"
        '
        'btnDeleteAll
        '
        Me.btnDeleteAll.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDeleteAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDeleteAll.Location = New System.Drawing.Point(366, 246)
        Me.btnDeleteAll.Name = "btnDeleteAll"
        Me.btnDeleteAll.Size = New System.Drawing.Size(41, 23)
        Me.btnDeleteAll.TabIndex = 9
        Me.btnDeleteAll.Text = "<<"
        Me.btnDeleteAll.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDelete.Location = New System.Drawing.Point(366, 217)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(41, 23)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "<"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnSaveAll
        '
        Me.btnSaveAll.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSaveAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSaveAll.Location = New System.Drawing.Point(366, 188)
        Me.btnSaveAll.Name = "btnSaveAll"
        Me.btnSaveAll.Size = New System.Drawing.Size(41, 23)
        Me.btnSaveAll.TabIndex = 7
        Me.btnSaveAll.Text = ">>"
        Me.btnSaveAll.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSave.Location = New System.Drawing.Point(366, 159)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(41, 23)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = ">"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'cboActions
        '
        Me.cboActions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.cboActions.FormattingEnabled = True
        Me.cboActions.Location = New System.Drawing.Point(340, 129)
        Me.cboActions.Name = "cboActions"
        Me.cboActions.Size = New System.Drawing.Size(98, 24)
        Me.cboActions.TabIndex = 5
        '
        'tvAllowStructure
        '
        Me.tvAllowStructure.CheckBoxes = True
        Me.tvAllowStructure.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvAllowStructure.Location = New System.Drawing.Point(444, 35)
        Me.tvAllowStructure.Name = "tvAllowStructure"
        Me.tvAllowStructure.Size = New System.Drawing.Size(323, 412)
        Me.tvAllowStructure.TabIndex = 10
        '
        'tvAvoidStructure
        '
        Me.tvAvoidStructure.CheckBoxes = True
        Me.tvAvoidStructure.Location = New System.Drawing.Point(6, 35)
        Me.tvAvoidStructure.Name = "tvAvoidStructure"
        Me.tvAvoidStructure.Size = New System.Drawing.Size(323, 411)
        Me.tvAvoidStructure.TabIndex = 2
        '
        'dgvAllowedOptions
        '
        Me.dgvAllowedOptions.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvAllowedOptions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAllowedOptions.Location = New System.Drawing.Point(444, 35)
        Me.dgvAllowedOptions.Name = "dgvAllowedOptions"
        Me.dgvAllowedOptions.Size = New System.Drawing.Size(323, 412)
        Me.dgvAllowedOptions.TabIndex = 1
        '
        'dgvAvoidedOption
        '
        Me.dgvAvoidedOption.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvAvoidedOption.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAvoidedOption.Location = New System.Drawing.Point(6, 35)
        Me.dgvAvoidedOption.Name = "dgvAvoidedOption"
        Me.dgvAvoidedOption.Size = New System.Drawing.Size(323, 412)
        Me.dgvAvoidedOption.TabIndex = 0
        '
        'frmUserPower
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(776, 507)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpCo_Scholastic)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmUserPower"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Power"
        Me.grpCo_Scholastic.ResumeLayout(False)
        Me.grpCo_Scholastic.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvAllowedOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvAvoidedOption, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboLevel As System.Windows.Forms.ComboBox
    Friend WithEvents cboUserGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents course As System.Windows.Forms.Label
    Friend WithEvents grpCo_Scholastic As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cboApplication As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tvAllowStructure As System.Windows.Forms.TreeView
    Friend WithEvents tvAvoidStructure As System.Windows.Forms.TreeView
    Friend WithEvents dgvAllowedOptions As System.Windows.Forms.DataGridView
    Friend WithEvents dgvAvoidedOption As System.Windows.Forms.DataGridView
    Friend WithEvents cboActions As System.Windows.Forms.ComboBox
    Friend WithEvents btnDeleteAll As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSaveAll As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chklistAvoided As System.Windows.Forms.CheckedListBox
End Class
