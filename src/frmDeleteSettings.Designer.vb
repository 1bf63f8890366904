<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeleteSettings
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDeleteSettings))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.chkbxMarkEntryDelete = New System.Windows.Forms.CheckBox()
		Me.cboPart = New System.Windows.Forms.ComboBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.cboSubject = New System.Windows.Forms.ComboBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.cboCourse = New System.Windows.Forms.ComboBox()
		Me.btnDelete = New System.Windows.Forms.Button()
		Me.btnClose = New System.Windows.Forms.Button()
		Me.btnRefresh = New System.Windows.Forms.Button()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Controls.Add(Me.chkbxMarkEntryDelete)
		Me.GroupBox1.Controls.Add(Me.cboPart)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Controls.Add(Me.cboSubject)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.cboCourse)
		Me.GroupBox1.Location = New System.Drawing.Point(3, -2)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(337, 135)
		Me.GroupBox1.TabIndex = 380
		Me.GroupBox1.TabStop = False
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
		Me.Label3.ForeColor = System.Drawing.Color.Red
		Me.Label3.Location = New System.Drawing.Point(62, 43)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(14, 17)
		Me.Label3.TabIndex = 42
		Me.Label3.Text = "*"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
		Me.Label1.ForeColor = System.Drawing.Color.Red
		Me.Label1.Location = New System.Drawing.Point(62, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(14, 17)
		Me.Label1.TabIndex = 41
		Me.Label1.Text = "*"
		'
		'chkbxMarkEntryDelete
		'
		Me.chkbxMarkEntryDelete.AutoSize = True
		Me.chkbxMarkEntryDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkbxMarkEntryDelete.Location = New System.Drawing.Point(77, 100)
		Me.chkbxMarkEntryDelete.Name = "chkbxMarkEntryDelete"
		Me.chkbxMarkEntryDelete.Size = New System.Drawing.Size(175, 20)
		Me.chkbxMarkEntryDelete.TabIndex = 4
		Me.chkbxMarkEntryDelete.Text = "Delete Mark entry details"
		Me.chkbxMarkEntryDelete.UseVisualStyleBackColor = True
		'
		'cboPart
		'
		Me.cboPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboPart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboPart.FormattingEnabled = True
		Me.cboPart.Location = New System.Drawing.Point(77, 40)
		Me.cboPart.Name = "cboPart"
		Me.cboPart.Size = New System.Drawing.Size(120, 24)
		Me.cboPart.TabIndex = 2
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.Location = New System.Drawing.Point(6, 43)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(32, 16)
		Me.Label5.TabIndex = 30
		Me.Label5.Text = "Part"
		'
		'cboSubject
		'
		Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboSubject.FormattingEnabled = True
		Me.cboSubject.Location = New System.Drawing.Point(77, 69)
		Me.cboSubject.Name = "cboSubject"
		Me.cboSubject.Size = New System.Drawing.Size(250, 24)
		Me.cboSubject.TabIndex = 3
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(6, 72)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(53, 16)
		Me.Label4.TabIndex = 29
		Me.Label4.Text = "Subject"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.Location = New System.Drawing.Point(6, 15)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(53, 17)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = "Course"
		'
		'cboCourse
		'
		Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboCourse.FormattingEnabled = True
		Me.cboCourse.Location = New System.Drawing.Point(77, 12)
		Me.cboCourse.Name = "cboCourse"
		Me.cboCourse.Size = New System.Drawing.Size(120, 24)
		Me.cboCourse.TabIndex = 1
		'
		'btnDelete
		'
		Me.btnDelete.BackColor = System.Drawing.Color.GhostWhite
		Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.btnDelete.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
		Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
		Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnDelete.Location = New System.Drawing.Point(80, 139)
		Me.btnDelete.Name = "btnDelete"
		Me.btnDelete.Size = New System.Drawing.Size(82, 28)
		Me.btnDelete.TabIndex = 5
		Me.btnDelete.Text = "&Delete"
		Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.btnDelete.UseVisualStyleBackColor = False
		'
		'btnClose
		'
		Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
		Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
		Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
		Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnClose.Location = New System.Drawing.Point(263, 139)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.Size = New System.Drawing.Size(77, 28)
		Me.btnClose.TabIndex = 7
		Me.btnClose.Text = "&Close"
		Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.btnClose.UseVisualStyleBackColor = False
		'
		'btnRefresh
		'
		Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
		Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
		Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
		Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.btnRefresh.Location = New System.Drawing.Point(168, 139)
		Me.btnRefresh.Name = "btnRefresh"
		Me.btnRefresh.Size = New System.Drawing.Size(89, 28)
		Me.btnRefresh.TabIndex = 6
		Me.btnRefresh.Text = "&Refresh"
		Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.btnRefresh.UseVisualStyleBackColor = False
		'
		'frmDeleteSettings
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(341, 171)
		Me.Controls.Add(Me.btnClose)
		Me.Controls.Add(Me.btnRefresh)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.btnDelete)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.Name = "frmDeleteSettings"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Delete Settings"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
	Friend WithEvents btnDelete As System.Windows.Forms.Button
	Friend WithEvents chkbxMarkEntryDelete As System.Windows.Forms.CheckBox
	Friend WithEvents cboPart As System.Windows.Forms.ComboBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents btnClose As System.Windows.Forms.Button
	Friend WithEvents btnRefresh As System.Windows.Forms.Button
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
