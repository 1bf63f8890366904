Partial Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form

    Friend WithEvents gbTrialMarkEntry As System.Windows.Forms.GroupBox
    Friend WithEvents chkAvoidStudents As System.Windows.Forms.CheckBox
    Friend WithEvents lblMaxMark As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMaxMark As System.Windows.Forms.TextBox
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents cboOption As System.Windows.Forms.ComboBox
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cboPart As System.Windows.Forms.ComboBox
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblOptionMandatory As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dgvTrialMarkEntry As System.Windows.Forms.DataGridView
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cboTeacher As System.Windows.Forms.ComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnPopupTeacher As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents chkBlankRpt As System.Windows.Forms.CheckBox
    Friend WithEvents btnCheckedTeacher As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.btnView = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblOptionMandatory = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtMaxMark = New System.Windows.Forms.TextBox()
        Me.cboTrial = New System.Windows.Forms.ComboBox()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.btnPopupTeacher = New System.Windows.Forms.Button()
        Me.cboTeacher = New System.Windows.Forms.ComboBox()
        Me.cboAssessment = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cboOption = New System.Windows.Forms.ComboBox()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.cboPart = New System.Windows.Forms.ComboBox()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.chkAvoidStudents = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblMaxMark = New System.Windows.Forms.Label()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.dgvTrialMarkEntry = New System.Windows.Forms.DataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkBlankRpt = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.gbTrialMarkEntry = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnCheckedTeacher = New System.Windows.Forms.Button()
        Me.cboCheckedBy = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.dgvTrialMarkEntry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbTrialMarkEntry.SuspendLayout()
        Me.SuspendLayout()
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(103, 26)
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(102, 22)
        Me.ToolStripMenuItem1.Text = "Paste"
        Me.dtpDate.Checked = False
        Me.dtpDate.CustomFormat = "dd/MMM/yyyy"
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate.Location = New System.Drawing.Point(83, 523)
        Me.dtpDate.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(147, 22)
        Me.dtpDate.TabIndex = 26
        Me.btnView.Location = New System.Drawing.Point(894, 87)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(80, 30)
        Me.btnView.TabIndex = 10
        Me.btnView.Text = "&View"
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(688, 48)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(14, 17)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "*"
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(688, 21)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(14, 17)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "*"
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(308, 79)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(14, 17)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "*"
        Me.lblOptionMandatory.AutoSize = True
        Me.lblOptionMandatory.Location = New System.Drawing.Point(308, 51)
        Me.lblOptionMandatory.Name = "lblOptionMandatory"
        Me.lblOptionMandatory.Size = New System.Drawing.Size(14, 17)
        Me.lblOptionMandatory.TabIndex = 24
        Me.lblOptionMandatory.Text = "*"
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(308, 23)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(14, 17)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "*"
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(63, 77)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(14, 17)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "*"
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(63, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 17)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "*"
        Me.btnClose.Location = New System.Drawing.Point(901, 552)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 30)
        Me.btnClose.TabIndex = 37
        Me.btnClose.Text = "&Close"
        Me.btnRefresh.Location = New System.Drawing.Point(808, 552)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 30)
        Me.btnRefresh.TabIndex = 36
        Me.btnRefresh.Text = "&Refresh"
        Me.btnDelete.Location = New System.Drawing.Point(702, 552)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(102, 30)
        Me.btnDelete.TabIndex = 35
        Me.btnDelete.Text = "&Delete All"
        Me.btnSave.Location = New System.Drawing.Point(623, 552)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 30)
        Me.btnSave.TabIndex = 34
        Me.btnSave.Text = "&Save"
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(63, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(14, 17)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "*"
        Me.txtMaxMark.Location = New System.Drawing.Point(703, 73)
        Me.txtMaxMark.MaxLength = 3
        Me.txtMaxMark.Name = "txtMaxMark"
        Me.txtMaxMark.ReadOnly = True
        Me.txtMaxMark.Size = New System.Drawing.Size(61, 23)
        Me.txtMaxMark.TabIndex = 1000
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrial.Location = New System.Drawing.Point(703, 45)
        Me.cboTrial.Name = "cboTrial"
        Me.cboTrial.Size = New System.Drawing.Size(271, 24)
        Me.cboTrial.TabIndex = 8
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Location = New System.Drawing.Point(703, 17)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(161, 24)
        Me.cboTerm.TabIndex = 7
        Me.btnPopupTeacher.Location = New System.Drawing.Point(590, 523)
        Me.btnPopupTeacher.Name = "btnPopupTeacher"
        Me.btnPopupTeacher.Size = New System.Drawing.Size(30, 22)
        Me.btnPopupTeacher.TabIndex = 28
        Me.cboTeacher.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTeacher.Location = New System.Drawing.Point(377, 523)
        Me.cboTeacher.Name = "cboTeacher"
        Me.cboTeacher.Size = New System.Drawing.Size(210, 24)
        Me.cboTeacher.TabIndex = 27
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessment.Location = New System.Drawing.Point(324, 74)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(260, 24)
        Me.cboAssessment.TabIndex = 6
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(283, 525)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(78, 17)
        Me.Label20.TabIndex = 21
        Me.Label20.Text = "Entered By"
        Me.cboOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOption.Location = New System.Drawing.Point(324, 46)
        Me.cboOption.Name = "cboOption"
        Me.cboOption.Size = New System.Drawing.Size(260, 24)
        Me.cboOption.TabIndex = 5
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Location = New System.Drawing.Point(324, 18)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(260, 24)
        Me.cboSubject.TabIndex = 4
        Me.cboPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPart.Location = New System.Drawing.Point(77, 73)
        Me.cboPart.Name = "cboPart"
        Me.cboPart.Size = New System.Drawing.Size(120, 24)
        Me.cboPart.TabIndex = 3
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Location = New System.Drawing.Point(77, 45)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(120, 24)
        Me.cboDivision.TabIndex = 2
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Location = New System.Drawing.Point(77, 17)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 1
        Me.chkAvoidStudents.AutoSize = True
        Me.chkAvoidStudents.Location = New System.Drawing.Point(601, 98)
        Me.chkAvoidStudents.Name = "chkAvoidStudents"
        Me.chkAvoidStudents.Size = New System.Drawing.Size(198, 21)
        Me.chkAvoidStudents.TabIndex = 9
        Me.chkAvoidStudents.Text = "Avoid Terminated Students"
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(69, 526)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(14, 17)
        Me.Label21.TabIndex = 25
        Me.Label21.Text = "*"
        Me.lblMaxMark.AutoSize = True
        Me.lblMaxMark.Location = New System.Drawing.Point(598, 72)
        Me.lblMaxMark.Name = "lblMaxMark"
        Me.lblMaxMark.Size = New System.Drawing.Size(72, 17)
        Me.lblMaxMark.TabIndex = 0
        Me.lblMaxMark.Text = "Max. Mark"
        Me.btnImport.Location = New System.Drawing.Point(534, 552)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(85, 30)
        Me.btnImport.TabIndex = 33
        Me.btnImport.Text = "&Import"
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(598, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 17)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Term"
        Me.dgvTrialMarkEntry.AllowUserToAddRows = False
        Me.dgvTrialMarkEntry.AllowUserToDeleteRows = False
        Me.dgvTrialMarkEntry.AllowUserToResizeColumns = False
        Me.dgvTrialMarkEntry.AllowUserToResizeRows = False
        Me.dgvTrialMarkEntry.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTrialMarkEntry.Location = New System.Drawing.Point(1, 118)
        Me.dgvTrialMarkEntry.MultiSelect = False
        Me.dgvTrialMarkEntry.Name = "dgvTrialMarkEntry"
        Me.dgvTrialMarkEntry.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvTrialMarkEntry.Size = New System.Drawing.Size(981, 400)
        Me.dgvTrialMarkEntry.TabIndex = 22
        Me.dgvTrialMarkEntry.Tag = "MNUASSESSMENTMARKENTRY"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(212, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Subject"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Part"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Division"
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        Me.chkBlankRpt.AutoSize = True
        Me.chkBlankRpt.Location = New System.Drawing.Point(336, 558)
        Me.chkBlankRpt.Name = "chkBlankRpt"
        Me.chkBlankRpt.Size = New System.Drawing.Size(105, 20)
        Me.chkBlankRpt.TabIndex = 31
        Me.chkBlankRpt.Text = "Blank Report"
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(598, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 17)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Assessment"
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(212, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 34)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Assessment " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Type"
        Me.btnExport.Location = New System.Drawing.Point(445, 552)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(85, 30)
        Me.btnExport.TabIndex = 32
        Me.btnExport.Text = "&Export"
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(4, 525)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(38, 17)
        Me.Label19.TabIndex = 23
        Me.Label19.Text = "Date"
        Me.gbTrialMarkEntry.Controls.Add(Me.btnView)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label17)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label16)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label15)
        Me.gbTrialMarkEntry.Controls.Add(Me.lblOptionMandatory)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label13)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label12)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label11)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label7)
        Me.gbTrialMarkEntry.Controls.Add(Me.txtMaxMark)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboTrial)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboTerm)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboAssessment)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboOption)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboSubject)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboPart)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboDivision)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboCourse)
        Me.gbTrialMarkEntry.Controls.Add(Me.chkAvoidStudents)
        Me.gbTrialMarkEntry.Controls.Add(Me.lblMaxMark)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label10)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label8)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label6)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label5)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label4)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label3)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label2)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label1)
        Me.gbTrialMarkEntry.Location = New System.Drawing.Point(1, -5)
        Me.gbTrialMarkEntry.Name = "gbTrialMarkEntry"
        Me.gbTrialMarkEntry.Size = New System.Drawing.Size(981, 120)
        Me.gbTrialMarkEntry.TabIndex = 24
        Me.gbTrialMarkEntry.TabStop = False
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(212, 47)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 17)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Option"
        Me.btnCheckedTeacher.Location = New System.Drawing.Point(946, 525)
        Me.btnCheckedTeacher.Name = "btnCheckedTeacher"
        Me.btnCheckedTeacher.Size = New System.Drawing.Size(30, 22)
        Me.btnCheckedTeacher.TabIndex = 30
        Me.cboCheckedBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCheckedBy.Location = New System.Drawing.Point(733, 525)
        Me.cboCheckedBy.Name = "cboCheckedBy"
        Me.cboCheckedBy.Size = New System.Drawing.Size(210, 24)
        Me.cboCheckedBy.TabIndex = 29
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(639, 527)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 17)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = "Checked By"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(983, 586)
        Me.Controls.Add(Me.btnCheckedTeacher)
        Me.Controls.Add(Me.cboCheckedBy)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnPopupTeacher)
        Me.Controls.Add(Me.cboTeacher)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.dgvTrialMarkEntry)
        Me.Controls.Add(Me.chkBlankRpt)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.gbTrialMarkEntry)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmTrialMarkEntry"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUASSESSMENTMARKENTRY"
        Me.Text = "Assessment Mark Entry"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.dgvTrialMarkEntry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbTrialMarkEntry.ResumeLayout(False)
        Me.gbTrialMarkEntry.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
