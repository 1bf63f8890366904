<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatewiseSubSubjectLocking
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
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.chkLstSubSubjects = New System.Windows.Forms.CheckedListBox()
        Me.dgvLocked = New System.Windows.Forms.DataGridView()
        Me.btnLock = New System.Windows.Forms.Button()
        Me.btnUnlock = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.dgvLocked, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(8, 14) : Me.Label1.Name = "Label1" : Me.Label1.Size = New System.Drawing.Size(70, 16) : Me.Label1.Text = "Lock Date"
        Me.dtpDate.CustomFormat = "dd/MM/yyyy" : Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom : Me.dtpDate.Location = New System.Drawing.Point(84, 10) : Me.dtpDate.Name = "dtpDate" : Me.dtpDate.Size = New System.Drawing.Size(120, 22) : Me.dtpDate.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(8, 42) : Me.Label2.Name = "Label2" : Me.Label2.Size = New System.Drawing.Size(70, 16) : Me.Label2.Text = "Course"
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboCourse.Location = New System.Drawing.Point(84, 38) : Me.cboCourse.Name = "cboCourse" : Me.cboCourse.Size = New System.Drawing.Size(200, 24) : Me.cboCourse.TabIndex = 1
        Me.Label3.Location = New System.Drawing.Point(8, 70) : Me.Label3.Name = "Label3" : Me.Label3.Size = New System.Drawing.Size(70, 16) : Me.Label3.Text = "Division"
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboDivision.Location = New System.Drawing.Point(84, 66) : Me.cboDivision.Name = "cboDivision" : Me.cboDivision.Size = New System.Drawing.Size(200, 24) : Me.cboDivision.TabIndex = 2
        Me.chkLstSubSubjects.CheckOnClick = True : Me.chkLstSubSubjects.Location = New System.Drawing.Point(8, 98) : Me.chkLstSubSubjects.Name = "chkLstSubSubjects" : Me.chkLstSubSubjects.Size = New System.Drawing.Size(276, 220) : Me.chkLstSubSubjects.TabIndex = 3
        Me.dgvLocked.AllowUserToAddRows = False : Me.dgvLocked.ReadOnly = True : Me.dgvLocked.RowHeadersVisible = False : Me.dgvLocked.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvLocked.BackgroundColor = System.Drawing.SystemColors.Window : Me.dgvLocked.Location = New System.Drawing.Point(292, 10) : Me.dgvLocked.Name = "dgvLocked" : Me.dgvLocked.Size = New System.Drawing.Size(300, 308) : Me.dgvLocked.TabStop = False
        Me.btnLock.Location = New System.Drawing.Point(340, 326) : Me.btnLock.Name = "btnLock" : Me.btnLock.Size = New System.Drawing.Size(80, 30) : Me.btnLock.TabIndex = 4 : Me.btnLock.Text = "&Lock"
        Me.btnUnlock.Location = New System.Drawing.Point(426, 326) : Me.btnUnlock.Name = "btnUnlock" : Me.btnUnlock.Size = New System.Drawing.Size(80, 30) : Me.btnUnlock.TabIndex = 5 : Me.btnUnlock.Text = "&Unlock"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel : Me.btnClose.Location = New System.Drawing.Point(512, 326) : Me.btnClose.Name = "btnClose" : Me.btnClose.Size = New System.Drawing.Size(80, 30) : Me.btnClose.TabIndex = 6 : Me.btnClose.Text = "&Close"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 364)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.dtpDate, Me.Label2, Me.cboCourse, Me.Label3, Me.cboDivision, Me.chkLstSubSubjects, Me.dgvLocked, Me.btnLock, Me.btnUnlock, Me.btnClose})
        Me.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmDatewiseSubSubjectLocking"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datewise Sub Subject Locking"
        CType(Me.dgvLocked, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents chkLstSubSubjects As System.Windows.Forms.CheckedListBox
    Friend WithEvents dgvLocked As System.Windows.Forms.DataGridView
    Friend WithEvents btnLock As System.Windows.Forms.Button
    Friend WithEvents btnUnlock As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
