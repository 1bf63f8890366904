<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRALLERELProgrammerMenu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRALLERELProgrammerMenu))
        Me.btnDeleteTables = New System.Windows.Forms.Button()
        Me.btnDeleteTrasaction = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnDeleteSubjects = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnMarkEntry = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDeleteTables
        '
        Me.btnDeleteTables.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDeleteTables.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnDeleteTables.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteTables.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDeleteTables.Image = CType(resources.GetObject("btnDeleteTables.Image"), System.Drawing.Image)
        Me.btnDeleteTables.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteTables.Location = New System.Drawing.Point(32, 192)
        Me.btnDeleteTables.Name = "btnDeleteTables"
        Me.btnDeleteTables.Size = New System.Drawing.Size(197, 35)
        Me.btnDeleteTables.TabIndex = 5
        Me.btnDeleteTables.Text = "Delete Tables"
        Me.btnDeleteTables.UseVisualStyleBackColor = False
        '
        'btnDeleteTrasaction
        '
        Me.btnDeleteTrasaction.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDeleteTrasaction.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnDeleteTrasaction.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteTrasaction.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDeleteTrasaction.Image = CType(resources.GetObject("btnDeleteTrasaction.Image"), System.Drawing.Image)
        Me.btnDeleteTrasaction.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteTrasaction.Location = New System.Drawing.Point(32, 60)
        Me.btnDeleteTrasaction.Name = "btnDeleteTrasaction"
        Me.btnDeleteTrasaction.Size = New System.Drawing.Size(197, 44)
        Me.btnDeleteTrasaction.TabIndex = 2
        Me.btnDeleteTrasaction.Text = "Delete Settings And Transactions"
        Me.btnDeleteTrasaction.UseVisualStyleBackColor = False
        '
        'btnSettings
        '
        Me.btnSettings.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSettings.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSettings.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSettings.Image = CType(resources.GetObject("btnSettings.Image"), System.Drawing.Image)
        Me.btnSettings.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSettings.Location = New System.Drawing.Point(32, 110)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(197, 35)
        Me.btnSettings.TabIndex = 3
        Me.btnSettings.Text = "Delete Settings"
        Me.btnSettings.UseVisualStyleBackColor = False
        '
        'btnDeleteSubjects
        '
        Me.btnDeleteSubjects.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDeleteSubjects.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnDeleteSubjects.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteSubjects.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDeleteSubjects.Image = CType(resources.GetObject("btnDeleteSubjects.Image"), System.Drawing.Image)
        Me.btnDeleteSubjects.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteSubjects.Location = New System.Drawing.Point(32, 151)
        Me.btnDeleteSubjects.Name = "btnDeleteSubjects"
        Me.btnDeleteSubjects.Size = New System.Drawing.Size(197, 35)
        Me.btnDeleteSubjects.TabIndex = 4
        Me.btnDeleteSubjects.Text = "Delete Subject"
        Me.btnDeleteSubjects.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnMarkEntry)
        Me.GroupBox1.Controls.Add(Me.btnDeleteTrasaction)
        Me.GroupBox1.Controls.Add(Me.btnDeleteSubjects)
        Me.GroupBox1.Controls.Add(Me.btnDeleteTables)
        Me.GroupBox1.Controls.Add(Me.btnSettings)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(261, 240)
        Me.GroupBox1.TabIndex = 379
        Me.GroupBox1.TabStop = False
        '
        'btnMarkEntry
        '
        Me.btnMarkEntry.BackColor = System.Drawing.Color.GhostWhite
        Me.btnMarkEntry.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnMarkEntry.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMarkEntry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnMarkEntry.Image = CType(resources.GetObject("btnMarkEntry.Image"), System.Drawing.Image)
        Me.btnMarkEntry.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMarkEntry.Location = New System.Drawing.Point(32, 19)
        Me.btnMarkEntry.Name = "btnMarkEntry"
        Me.btnMarkEntry.Size = New System.Drawing.Size(197, 35)
        Me.btnMarkEntry.TabIndex = 1
        Me.btnMarkEntry.Text = "Delete Mark Entry"
        Me.btnMarkEntry.UseVisualStyleBackColor = False
        '
        'frmRALLERELProgrammerMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(264, 252)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRALLERELProgrammerMenu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RALLEREL Programmer Menu"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDeleteTables As System.Windows.Forms.Button
    Friend WithEvents btnDeleteTrasaction As System.Windows.Forms.Button
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents btnDeleteSubjects As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnMarkEntry As System.Windows.Forms.Button
End Class
