' The view of frmMarkEntryMissingRpt: the layout of the controls its pieces declare, with
' btnRefresh and btnClose that its handlers name.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cboPart = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cboAssessment = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboTrial = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboUser = New System.Windows.Forms.ComboBox()
        Me.chkbxStudWise = New System.Windows.Forms.CheckBox()
        Me.btnView = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.ReportViewer1 = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(64, 18)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(14, 17)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "*"
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Location = New System.Drawing.Point(110, 14)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(150, 24)
        Me.cboCourse.TabIndex = 2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Division"
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Location = New System.Drawing.Point(110, 44)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(150, 24)
        Me.cboDivision.TabIndex = 4
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Part"
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(64, 78)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(14, 17)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "*"
        Me.cboPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPart.Location = New System.Drawing.Point(110, 74)
        Me.cboPart.Name = "cboPart"
        Me.cboPart.Size = New System.Drawing.Size(150, 24)
        Me.cboPart.TabIndex = 7
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(280, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Subject"
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Location = New System.Drawing.Point(400, 14)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(220, 24)
        Me.cboSubject.TabIndex = 9
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(280, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(117, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Assessment Type"
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(382, 48)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(14, 17)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "*"
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessment.Location = New System.Drawing.Point(400, 44)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(220, 24)
        Me.cboAssessment.TabIndex = 12
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(280, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 16)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Term"
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Location = New System.Drawing.Point(400, 74)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(220, 24)
        Me.cboTerm.TabIndex = 14
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(640, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(82, 16)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Assessment"
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrial.Location = New System.Drawing.Point(730, 14)
        Me.cboTrial.Name = "cboTrial"
        Me.cboTrial.Size = New System.Drawing.Size(210, 24)
        Me.cboTrial.TabIndex = 16
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(640, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 16)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "User"
        Me.cboUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUser.Location = New System.Drawing.Point(730, 44)
        Me.cboUser.Name = "cboUser"
        Me.cboUser.Size = New System.Drawing.Size(210, 24)
        Me.cboUser.TabIndex = 18
        Me.chkbxStudWise.Location = New System.Drawing.Point(640, 78)
        Me.chkbxStudWise.Name = "chkbxStudWise"
        Me.chkbxStudWise.Size = New System.Drawing.Size(130, 20)
        Me.chkbxStudWise.TabIndex = 19
        Me.chkbxStudWise.Text = "Student wise"
        Me.btnView.Location = New System.Drawing.Point(780, 104)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(75, 30)
        Me.btnView.TabIndex = 20
        Me.btnView.Text = "&View"
        Me.btnRefresh.Location = New System.Drawing.Point(858, 104)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(82, 30)
        Me.btnRefresh.TabIndex = 21
        Me.btnRefresh.Text = "&Refresh"
        Me.ReportViewer1.Location = New System.Drawing.Point(0, 140)
        Me.ReportViewer1.Name = "ReportViewer1"
        Me.ReportViewer1.Size = New System.Drawing.Size(960, 410)
        Me.ReportViewer1.TabIndex = 22
        Me.btnClose.Location = New System.Drawing.Point(865, 556)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 30)
        Me.btnClose.TabIndex = 23
        Me.btnClose.Text = "&Close"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(960, 592)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.cboCourse)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboDivision)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.cboPart)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboSubject)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.cboAssessment)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cboTerm)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cboTrial)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cboUser)
        Me.Controls.Add(Me.chkbxStudWise)
        Me.Controls.Add(Me.btnView)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.ReportViewer1)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMarkEntryMissingRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUMARKENTRYMISSINGREPORT"
        Me.Text = "Mark Entry Missing Report"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
