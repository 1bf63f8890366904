<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMarkEntryControlSystem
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnUserwiseSubSubjectAllotment = New System.Windows.Forms.Button()
        Me.btnUserWiseAllotment = New System.Windows.Forms.Button()
        Me.chkUserwiseMrkEntryAlotment = New System.Windows.Forms.CheckBox()
        Me.btnMarkEntryLocking = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkDatewiseLocking = New System.Windows.Forms.CheckBox()
        Me.btnDatewiseSubSubjectLocking = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnUserwiseSubSubjectAllotment)
        Me.GroupBox1.Controls.Add(Me.btnUserWiseAllotment)
        Me.GroupBox1.Controls.Add(Me.chkUserwiseMrkEntryAlotment)
        Me.GroupBox1.Location = New System.Drawing.Point(44, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(273, 117)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'btnUserwiseSubSubjectAllotment
        '
        Me.btnUserwiseSubSubjectAllotment.BackColor = System.Drawing.Color.GhostWhite
        Me.btnUserwiseSubSubjectAllotment.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUserwiseSubSubjectAllotment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnUserwiseSubSubjectAllotment.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUserwiseSubSubjectAllotment.Location = New System.Drawing.Point(11, 78)
        Me.btnUserwiseSubSubjectAllotment.Name = "btnUserwiseSubSubjectAllotment"
        Me.btnUserwiseSubSubjectAllotment.Size = New System.Drawing.Size(245, 30)
        Me.btnUserwiseSubSubjectAllotment.TabIndex = 13
        Me.btnUserwiseSubSubjectAllotment.Text = "Userwise &Sub Subject Allotment"
        Me.btnUserwiseSubSubjectAllotment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUserwiseSubSubjectAllotment.UseVisualStyleBackColor = False
        '
        'btnUserWiseAllotment
        '
        Me.btnUserWiseAllotment.BackColor = System.Drawing.Color.GhostWhite
        Me.btnUserWiseAllotment.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUserWiseAllotment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnUserWiseAllotment.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUserWiseAllotment.Location = New System.Drawing.Point(11, 42)
        Me.btnUserWiseAllotment.Name = "btnUserWiseAllotment"
        Me.btnUserWiseAllotment.Size = New System.Drawing.Size(157, 30)
        Me.btnUserWiseAllotment.TabIndex = 12
        Me.btnUserWiseAllotment.Text = "&Userwise Allotment"
        Me.btnUserWiseAllotment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUserWiseAllotment.UseVisualStyleBackColor = False
        '
        'chkUserwiseMrkEntryAlotment
        '
        Me.chkUserwiseMrkEntryAlotment.AutoSize = True
        Me.chkUserwiseMrkEntryAlotment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUserwiseMrkEntryAlotment.Location = New System.Drawing.Point(10, 15)
        Me.chkUserwiseMrkEntryAlotment.Name = "chkUserwiseMrkEntryAlotment"
        Me.chkUserwiseMrkEntryAlotment.Size = New System.Drawing.Size(207, 20)
        Me.chkUserwiseMrkEntryAlotment.TabIndex = 0
        Me.chkUserwiseMrkEntryAlotment.Text = "Userwise Mark Entry Allotment"
        Me.chkUserwiseMrkEntryAlotment.UseVisualStyleBackColor = True
        '
        'btnMarkEntryLocking
        '
        Me.btnMarkEntryLocking.BackColor = System.Drawing.Color.GhostWhite
        Me.btnMarkEntryLocking.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMarkEntryLocking.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnMarkEntryLocking.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMarkEntryLocking.Location = New System.Drawing.Point(11, 44)
        Me.btnMarkEntryLocking.Name = "btnMarkEntryLocking"
        Me.btnMarkEntryLocking.Size = New System.Drawing.Size(157, 30)
        Me.btnMarkEntryLocking.TabIndex = 13
        Me.btnMarkEntryLocking.Text = "&Mark Entry Locking"
        Me.btnMarkEntryLocking.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnMarkEntryLocking.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnDatewiseSubSubjectLocking)
        Me.GroupBox2.Controls.Add(Me.chkDatewiseLocking)
        Me.GroupBox2.Controls.Add(Me.btnMarkEntryLocking)
        Me.GroupBox2.Location = New System.Drawing.Point(44, 131)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(273, 120)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        '
        'chkDatewiseLocking
        '
        Me.chkDatewiseLocking.AutoSize = True
        Me.chkDatewiseLocking.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDatewiseLocking.Location = New System.Drawing.Point(10, 17)
        Me.chkDatewiseLocking.Name = "chkDatewiseLocking"
        Me.chkDatewiseLocking.Size = New System.Drawing.Size(133, 20)
        Me.chkDatewiseLocking.TabIndex = 0
        Me.chkDatewiseLocking.Text = "Datewise Locking"
        Me.chkDatewiseLocking.UseVisualStyleBackColor = True
        '
        'btnDatewiseSubSubjectLocking
        '
        Me.btnDatewiseSubSubjectLocking.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDatewiseSubSubjectLocking.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDatewiseSubSubjectLocking.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDatewiseSubSubjectLocking.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDatewiseSubSubjectLocking.Location = New System.Drawing.Point(11, 80)
        Me.btnDatewiseSubSubjectLocking.Name = "btnDatewiseSubSubjectLocking"
        Me.btnDatewiseSubSubjectLocking.Size = New System.Drawing.Size(245, 30)
        Me.btnDatewiseSubSubjectLocking.TabIndex = 14
        Me.btnDatewiseSubSubjectLocking.Text = "Datewise S&ub Subject Locking"
        Me.btnDatewiseSubSubjectLocking.UseVisualStyleBackColor = False
        '
        'frmMarkEntryControlSystem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(356, 257)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMarkEntryControlSystem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mark Entry Control System"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkUserwiseMrkEntryAlotment As CheckBox
    Friend WithEvents btnUserWiseAllotment As Button
    Friend WithEvents btnMarkEntryLocking As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkDatewiseLocking As CheckBox
    Friend WithEvents btnUserwiseSubSubjectAllotment As Button
    Friend WithEvents btnDatewiseSubSubjectLocking As Button
End Class
