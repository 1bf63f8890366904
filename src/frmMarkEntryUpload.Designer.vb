<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    'The file-name parts (as the cancel and frmMarkEntryImport name the files), the column counter
    'and the cancel flag toWeb sets.
    Dim tool As String = "Tool"
    Dim criteria As String = "Criteria"
    Dim xCol As Integer
    Public CancelStatus As Integer

    Private Sub Alphabets()
        Alphabet = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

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

    'The view of the fields the form's pieces declare.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboUser = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.cboPart = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboAssessment = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboTrial = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkAvoidStudents = New System.Windows.Forms.CheckBox()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lblPer = New System.Windows.Forms.Label()
        Me.pgbUpldMrk = New System.Windows.Forms.ProgressBar()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.cboUser, Me.Label2, Me.cboCourse, Me.label3, Me.cboPart, Me.Label10, Me.Label5, Me.cboAssessment, Me.Label13, Me.Label6, Me.cboTerm, Me.Label14, Me.Label7, Me.cboTrial, Me.Label15, Me.chkAvoidStudents})
        Me.GroupBox1.Location = New System.Drawing.Point(1, -5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(604, 126)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Labels and lists: user, course and part on the left; assessment type, term and assessment on the right
        '
        Me.Label4.AutoSize = True : Me.Label4.Location = New System.Drawing.Point(8, 15) : Me.Label4.Name = "Label4" : Me.Label4.Text = "User"
        Me.cboUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboUser.Location = New System.Drawing.Point(75, 11) : Me.cboUser.Name = "cboUser" : Me.cboUser.Size = New System.Drawing.Size(120, 24) : Me.cboUser.TabIndex = 1
        Me.Label2.AutoSize = True : Me.Label2.Location = New System.Drawing.Point(8, 43) : Me.Label2.Name = "Label2" : Me.Label2.Text = "Course"
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboCourse.Location = New System.Drawing.Point(75, 39) : Me.cboCourse.Name = "cboCourse" : Me.cboCourse.Size = New System.Drawing.Size(120, 24) : Me.cboCourse.TabIndex = 2
        Me.label3.AutoSize = True : Me.label3.Location = New System.Drawing.Point(8, 71) : Me.label3.Name = "label3" : Me.label3.Text = "Part"
        Me.cboPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboPart.Location = New System.Drawing.Point(75, 67) : Me.cboPart.Name = "cboPart" : Me.cboPart.Size = New System.Drawing.Size(120, 24) : Me.cboPart.TabIndex = 3
        Me.Label10.AutoSize = True : Me.Label10.ForeColor = System.Drawing.Color.Red : Me.Label10.Location = New System.Drawing.Point(59, 73) : Me.Label10.Name = "Label10" : Me.Label10.Text = "*"
        Me.Label5.AutoSize = True : Me.Label5.Location = New System.Drawing.Point(215, 15) : Me.Label5.Name = "Label5" : Me.Label5.Text = "Assessment Type"
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboAssessment.Location = New System.Drawing.Point(349, 11) : Me.cboAssessment.Name = "cboAssessment" : Me.cboAssessment.Size = New System.Drawing.Size(174, 24) : Me.cboAssessment.TabIndex = 4
        Me.Label13.AutoSize = True : Me.Label13.ForeColor = System.Drawing.Color.Red : Me.Label13.Location = New System.Drawing.Point(334, 17) : Me.Label13.Name = "Label13" : Me.Label13.Text = "*"
        Me.Label6.AutoSize = True : Me.Label6.Location = New System.Drawing.Point(215, 43) : Me.Label6.Name = "Label6" : Me.Label6.Text = "Term"
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboTerm.Location = New System.Drawing.Point(349, 39) : Me.cboTerm.Name = "cboTerm" : Me.cboTerm.Size = New System.Drawing.Size(174, 24) : Me.cboTerm.TabIndex = 5
        Me.Label14.AutoSize = True : Me.Label14.ForeColor = System.Drawing.Color.Red : Me.Label14.Location = New System.Drawing.Point(334, 45) : Me.Label14.Name = "Label14" : Me.Label14.Text = "*"
        Me.Label7.AutoSize = True : Me.Label7.Location = New System.Drawing.Point(217, 71) : Me.Label7.Name = "Label7" : Me.Label7.Text = "Assessment"
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboTrial.Location = New System.Drawing.Point(349, 67) : Me.cboTrial.Name = "cboTrial" : Me.cboTrial.Size = New System.Drawing.Size(174, 24) : Me.cboTrial.TabIndex = 6
        Me.Label15.AutoSize = True : Me.Label15.ForeColor = System.Drawing.Color.Red : Me.Label15.Location = New System.Drawing.Point(334, 73) : Me.Label15.Name = "Label15" : Me.Label15.Text = "*"
        Me.chkAvoidStudents.AutoSize = True : Me.chkAvoidStudents.Location = New System.Drawing.Point(349, 97) : Me.chkAvoidStudents.Name = "chkAvoidStudents" : Me.chkAvoidStudents.Text = "Avoid Terminated Students" : Me.chkAvoidStudents.TabIndex = 7
        '
        'Progress, labels and buttons
        '
        Me.lblUser.AutoSize = True : Me.lblUser.ForeColor = System.Drawing.Color.FromArgb(192, 64, 0) : Me.lblUser.Location = New System.Drawing.Point(20, 122) : Me.lblUser.Name = "lblUser" : Me.lblUser.Text = "." : Me.lblUser.Visible = False
        Me.lblPer.AutoSize = True : Me.lblPer.ForeColor = System.Drawing.Color.FromArgb(192, 64, 0) : Me.lblPer.Location = New System.Drawing.Point(20, 148) : Me.lblPer.Name = "lblPer" : Me.lblPer.Text = "." : Me.lblPer.Visible = False
        Me.pgbUpldMrk.Location = New System.Drawing.Point(13, 136) : Me.pgbUpldMrk.Name = "pgbUpldMrk" : Me.pgbUpldMrk.Size = New System.Drawing.Size(183, 11) : Me.pgbUpldMrk.Style = System.Windows.Forms.ProgressBarStyle.Continuous : Me.pgbUpldMrk.Visible = False
        Me.btnUpload.Location = New System.Drawing.Point(254, 127) : Me.btnUpload.Name = "btnUpload" : Me.btnUpload.Size = New System.Drawing.Size(85, 30) : Me.btnUpload.TabIndex = 8 : Me.btnUpload.Text = "&Upload"
        Me.btnCancel.Location = New System.Drawing.Point(342, 127) : Me.btnCancel.Name = "btnCancel" : Me.btnCancel.Size = New System.Drawing.Size(92, 30) : Me.btnCancel.TabIndex = 9 : Me.btnCancel.Text = "Ca&ncel Upload"
        Me.btnRefresh.Location = New System.Drawing.Point(437, 127) : Me.btnRefresh.Name = "btnRefresh" : Me.btnRefresh.Size = New System.Drawing.Size(90, 30) : Me.btnRefresh.TabIndex = 10 : Me.btnRefresh.Text = "&Refresh"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel : Me.btnClose.Location = New System.Drawing.Point(530, 127) : Me.btnClose.Name = "btnClose" : Me.btnClose.Size = New System.Drawing.Size(75, 30) : Me.btnClose.TabIndex = 11 : Me.btnClose.Text = "&Close"
        '
        'frmMarkEntryUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 162)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.lblUser, Me.lblPer, Me.pgbUpldMrk, Me.btnUpload, Me.btnCancel, Me.btnRefresh, Me.btnClose})
        Me.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMarkEntryUpload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Online Mark Entry Upload"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
