<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserwiseMarkEntryControlSystem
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
        Me.cboUser = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.chkLstSubjects = New System.Windows.Forms.CheckedListBox()
        Me.dgvAllotted = New System.Windows.Forms.DataGridView()
        Me.btnAllot = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.dgvAllotted, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 14) : Me.Label1.Name = "Label1" : Me.Label1.Size = New System.Drawing.Size(70, 16) : Me.Label1.Text = "User"
        Me.cboUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboUser.Location = New System.Drawing.Point(84, 10) : Me.cboUser.Name = "cboUser" : Me.cboUser.Size = New System.Drawing.Size(200, 24) : Me.cboUser.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(8, 42) : Me.Label2.Name = "Label2" : Me.Label2.Size = New System.Drawing.Size(70, 16) : Me.Label2.Text = "Course"
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboCourse.Location = New System.Drawing.Point(84, 38) : Me.cboCourse.Name = "cboCourse" : Me.cboCourse.Size = New System.Drawing.Size(200, 24) : Me.cboCourse.TabIndex = 1
        Me.Label3.Location = New System.Drawing.Point(8, 70) : Me.Label3.Name = "Label3" : Me.Label3.Size = New System.Drawing.Size(70, 16) : Me.Label3.Text = "Division"
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboDivision.Location = New System.Drawing.Point(84, 66) : Me.cboDivision.Name = "cboDivision" : Me.cboDivision.Size = New System.Drawing.Size(200, 24) : Me.cboDivision.TabIndex = 2
        Me.chkLstSubjects.CheckOnClick = True : Me.chkLstSubjects.Location = New System.Drawing.Point(8, 98) : Me.chkLstSubjects.Name = "chkLstSubjects" : Me.chkLstSubjects.Size = New System.Drawing.Size(276, 220) : Me.chkLstSubjects.TabIndex = 3
        Me.dgvAllotted.AllowUserToAddRows = False : Me.dgvAllotted.ReadOnly = True : Me.dgvAllotted.RowHeadersVisible = False : Me.dgvAllotted.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvAllotted.BackgroundColor = System.Drawing.SystemColors.Window : Me.dgvAllotted.Location = New System.Drawing.Point(292, 10) : Me.dgvAllotted.Name = "dgvAllotted" : Me.dgvAllotted.Size = New System.Drawing.Size(300, 308) : Me.dgvAllotted.TabStop = False
        Me.btnAllot.Location = New System.Drawing.Point(340, 326) : Me.btnAllot.Name = "btnAllot" : Me.btnAllot.Size = New System.Drawing.Size(80, 30) : Me.btnAllot.TabIndex = 4 : Me.btnAllot.Text = "&Allot"
        Me.btnDelete.Location = New System.Drawing.Point(426, 326) : Me.btnDelete.Name = "btnDelete" : Me.btnDelete.Size = New System.Drawing.Size(80, 30) : Me.btnDelete.TabIndex = 5 : Me.btnDelete.Text = "&Delete"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel : Me.btnClose.Location = New System.Drawing.Point(512, 326) : Me.btnClose.Name = "btnClose" : Me.btnClose.Size = New System.Drawing.Size(80, 30) : Me.btnClose.TabIndex = 6 : Me.btnClose.Text = "&Close"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 364)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.cboUser, Me.Label2, Me.cboCourse, Me.Label3, Me.cboDivision, Me.chkLstSubjects, Me.dgvAllotted, Me.btnAllot, Me.btnDelete, Me.btnClose})
        Me.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmUserwiseMarkEntryControlSystem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Userwise Mark Entry Allotment"
        CType(Me.dgvAllotted, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboUser As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents chkLstSubjects As System.Windows.Forms.CheckedListBox
    Friend WithEvents dgvAllotted As System.Windows.Forms.DataGridView
    Friend WithEvents btnAllot As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
