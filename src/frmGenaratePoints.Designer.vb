<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenaratePoints
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.dgvPoints = New System.Windows.Forms.DataGridView()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.dgvPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 14) : Me.Label1.Name = "Label1" : Me.Label1.Size = New System.Drawing.Size(70, 16) : Me.Label1.Text = "Course"
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboCourse.Location = New System.Drawing.Point(84, 10) : Me.cboCourse.Name = "cboCourse" : Me.cboCourse.Size = New System.Drawing.Size(200, 24) : Me.cboCourse.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(8, 42) : Me.Label2.Name = "Label2" : Me.Label2.Size = New System.Drawing.Size(70, 16) : Me.Label2.Text = "Term"
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboTerm.Location = New System.Drawing.Point(84, 38) : Me.cboTerm.Name = "cboTerm" : Me.cboTerm.Size = New System.Drawing.Size(200, 24) : Me.cboTerm.TabIndex = 1
        Me.dgvPoints.AllowUserToAddRows = False : Me.dgvPoints.ReadOnly = True : Me.dgvPoints.RowHeadersVisible = False : Me.dgvPoints.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvPoints.BackgroundColor = System.Drawing.SystemColors.Window : Me.dgvPoints.Location = New System.Drawing.Point(8, 70) : Me.dgvPoints.Name = "dgvPoints" : Me.dgvPoints.Size = New System.Drawing.Size(584, 248) : Me.dgvPoints.TabStop = False
        Me.btnGenerate.Location = New System.Drawing.Point(340, 326) : Me.btnGenerate.Name = "btnGenerate" : Me.btnGenerate.Size = New System.Drawing.Size(80, 30) : Me.btnGenerate.TabIndex = 4 : Me.btnGenerate.Text = "&Generate"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel : Me.btnClose.Location = New System.Drawing.Point(512, 326) : Me.btnClose.Name = "btnClose" : Me.btnClose.Size = New System.Drawing.Size(80, 30) : Me.btnClose.TabIndex = 6 : Me.btnClose.Text = "&Close"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 364)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.cboCourse, Me.Label2, Me.cboTerm, Me.dgvPoints, Me.btnGenerate, Me.btnClose})
        Me.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmGenaratePoints"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Generate Points To Set Division"
        CType(Me.dgvPoints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents dgvPoints As System.Windows.Forms.DataGridView
    Friend WithEvents btnGenerate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
