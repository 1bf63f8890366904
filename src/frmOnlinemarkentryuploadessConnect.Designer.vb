<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOnlinemarkentryuploadessConnect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOnlinemarkentryuploadessConnect))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboDownloadStatus = New System.Windows.Forms.ComboBox()
        Me.cboUploadStatus = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblUploadStatus = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboTrial = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cboUser = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnView = New System.Windows.Forms.Button()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rvUploadRpt = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.btnCustomCancel = New System.Windows.Forms.Button()
        Me.PnlCustom = New System.Windows.Forms.Panel()
        Me.chkCustomSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnCustomOK = New System.Windows.Forms.Button()
        Me.lstCustom = New System.Windows.Forms.ListView()
        Me.GroupBox1.SuspendLayout()
        Me.PnlCustom.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.GroupBox1.Controls.Add(Me.cboDownloadStatus)
        Me.GroupBox1.Controls.Add(Me.cboUploadStatus)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblUploadStatus)
        Me.GroupBox1.Controls.Add(Me.cboTerm)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.cboTrial)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.cboUser)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cboSubject)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.btnClose)
        Me.GroupBox1.Controls.Add(Me.btnRefresh)
        Me.GroupBox1.Controls.Add(Me.btnView)
        Me.GroupBox1.Controls.Add(Me.cboDivision)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboCourse)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(0, -2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(901, 110)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'cboDownloadStatus
        '
        Me.cboDownloadStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDownloadStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDownloadStatus.FormattingEnabled = True
        Me.cboDownloadStatus.Location = New System.Drawing.Point(703, 40)
        Me.cboDownloadStatus.Name = "cboDownloadStatus"
        Me.cboDownloadStatus.Size = New System.Drawing.Size(166, 24)
        Me.cboDownloadStatus.TabIndex = 8
        '
        'cboUploadStatus
        '
        Me.cboUploadStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUploadStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUploadStatus.FormattingEnabled = True
        Me.cboUploadStatus.Location = New System.Drawing.Point(703, 12)
        Me.cboUploadStatus.Name = "cboUploadStatus"
        Me.cboUploadStatus.Size = New System.Drawing.Size(166, 24)
        Me.cboUploadStatus.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(585, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 16)
        Me.Label3.TabIndex = 119
        Me.Label3.Text = "Download Status"
        '
        'lblUploadStatus
        '
        Me.lblUploadStatus.AutoSize = True
        Me.lblUploadStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUploadStatus.Location = New System.Drawing.Point(585, 16)
        Me.lblUploadStatus.Name = "lblUploadStatus"
        Me.lblUploadStatus.Size = New System.Drawing.Size(93, 16)
        Me.lblUploadStatus.TabIndex = 118
        Me.lblUploadStatus.Text = "Upload Status"
        Me.lblUploadStatus.UseMnemonic = False
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(81, 69)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(159, 24)
        Me.cboTerm.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 113
        Me.Label12.Text = "Term"
        '
        'cboTrial
        '
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrial.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTrial.FormattingEnabled = True
        Me.cboTrial.Location = New System.Drawing.Point(365, 40)
        Me.cboTrial.Name = "cboTrial"
        Me.cboTrial.Size = New System.Drawing.Size(166, 24)
        Me.cboTrial.TabIndex = 5
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(273, 43)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(82, 16)
        Me.Label14.TabIndex = 111
        Me.Label14.Text = "Assessment"
        '
        'cboUser
        '
        Me.cboUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUser.FormattingEnabled = True
        Me.cboUser.Location = New System.Drawing.Point(365, 69)
        Me.cboUser.Name = "cboUser"
        Me.cboUser.Size = New System.Drawing.Size(166, 24)
        Me.cboUser.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(273, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 16)
        Me.Label6.TabIndex = 109
        Me.Label6.Text = "User"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(365, 12)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(166, 24)
        Me.cboSubject.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(273, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 16)
        Me.Label7.TabIndex = 108
        Me.Label7.Text = "Subject"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(796, 72)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(73, 30)
        Me.btnClose.TabIndex = 11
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
        Me.btnRefresh.Location = New System.Drawing.Point(687, 72)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(88, 30)
        Me.btnRefresh.TabIndex = 10
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(588, 72)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(74, 30)
        Me.btnView.TabIndex = 9
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'cboDivision
        '
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDivision.FormattingEnabled = True
        Me.cboDivision.Location = New System.Drawing.Point(81, 40)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(159, 24)
        Me.cboDivision.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 101
        Me.Label2.Text = "Division"
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(81, 12)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(159, 24)
        Me.cboCourse.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 97
        Me.Label1.Text = "Course"
        '
        'rvUploadRpt
        '
        Me.rvUploadRpt.BackColor = System.Drawing.Color.Gainsboro
        Me.rvUploadRpt.Location = New System.Drawing.Point(0, 114)
        Me.rvUploadRpt.Name = "rvUploadRpt"
        Me.rvUploadRpt.ServerReport.BearerToken = Nothing
        Me.rvUploadRpt.Size = New System.Drawing.Size(901, 441)
        Me.rvUploadRpt.TabIndex = 5
        '
        'btnCustomCancel
        '
        Me.btnCustomCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomCancel.Image = CType(resources.GetObject("btnCustomCancel.Image"), System.Drawing.Image)
        Me.btnCustomCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomCancel.Location = New System.Drawing.Point(116, 180)
        Me.btnCustomCancel.Name = "btnCustomCancel"
        Me.btnCustomCancel.Size = New System.Drawing.Size(70, 25)
        Me.btnCustomCancel.TabIndex = 3
        Me.btnCustomCancel.Text = "Ca&ncel"
        Me.btnCustomCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomCancel.UseVisualStyleBackColor = False
        '
        'PnlCustom
        '
        Me.PnlCustom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.PnlCustom.Controls.Add(Me.chkCustomSelectAll)
        Me.PnlCustom.Controls.Add(Me.btnCustomCancel)
        Me.PnlCustom.Controls.Add(Me.btnCustomOK)
        Me.PnlCustom.Controls.Add(Me.lstCustom)
        Me.PnlCustom.Location = New System.Drawing.Point(318, 166)
        Me.PnlCustom.Name = "PnlCustom"
        Me.PnlCustom.Size = New System.Drawing.Size(193, 211)
        Me.PnlCustom.TabIndex = 364
        '
        'chkCustomSelectAll
        '
        Me.chkCustomSelectAll.AutoSize = True
        Me.chkCustomSelectAll.Location = New System.Drawing.Point(6, 157)
        Me.chkCustomSelectAll.Name = "chkCustomSelectAll"
        Me.chkCustomSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkCustomSelectAll.TabIndex = 1
        Me.chkCustomSelectAll.Text = "Selec&t All"
        Me.chkCustomSelectAll.UseVisualStyleBackColor = True
        '
        'btnCustomOK
        '
        Me.btnCustomOK.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomOK.Image = CType(resources.GetObject("btnCustomOK.Image"), System.Drawing.Image)
        Me.btnCustomOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomOK.Location = New System.Drawing.Point(59, 180)
        Me.btnCustomOK.Name = "btnCustomOK"
        Me.btnCustomOK.Size = New System.Drawing.Size(55, 25)
        Me.btnCustomOK.TabIndex = 2
        Me.btnCustomOK.Text = "&OK"
        Me.btnCustomOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomOK.UseVisualStyleBackColor = False
        '
        'lstCustom
        '
        Me.lstCustom.HideSelection = False
        Me.lstCustom.Location = New System.Drawing.Point(-1, -1)
        Me.lstCustom.Name = "lstCustom"
        Me.lstCustom.Size = New System.Drawing.Size(194, 157)
        Me.lstCustom.TabIndex = 0
        Me.lstCustom.UseCompatibleStateImageBehavior = False
        '
        'frmOnlinemarkentryuploadessConnect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(905, 557)
        Me.Controls.Add(Me.PnlCustom)
        Me.Controls.Add(Me.rvUploadRpt)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmOnlinemarkentryuploadessConnect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Online Mark Entry Upload - Report (eSS Connect)"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PnlCustom.ResumeLayout(False)
        Me.PnlCustom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cboTerm As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents cboTrial As ComboBox
    Friend WithEvents Label14 As Label
    Friend WithEvents cboUser As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents btnClose As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnView As Button
    Friend WithEvents cboDivision As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cboCourse As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents rvUploadRpt As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents btnCustomCancel As Button
    Friend WithEvents PnlCustom As Panel
    Friend WithEvents chkCustomSelectAll As CheckBox
    Friend WithEvents btnCustomOK As Button
    Friend WithEvents lstCustom As ListView
    Friend WithEvents cboDownloadStatus As ComboBox
    Friend WithEvents cboUploadStatus As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents lblUploadStatus As Label
End Class
