Partial Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.gbTrialMarkEntry = New System.Windows.Forms.GroupBox
        Me.txtMaxMark = New System.Windows.Forms.TextBox
        Me.lblMaxMark = New System.Windows.Forms.Label
        Me.btnView = New System.Windows.Forms.Button
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblOptionMandatory = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.cboTrial = New System.Windows.Forms.ComboBox
        Me.cboTerm = New System.Windows.Forms.ComboBox
        Me.cboAssessment = New System.Windows.Forms.ComboBox
        Me.cboOption = New System.Windows.Forms.ComboBox
        Me.cboSubject = New System.Windows.Forms.ComboBox
        Me.cboPart = New System.Windows.Forms.ComboBox
        Me.cboDivision = New System.Windows.Forms.ComboBox
        Me.cboCourse = New System.Windows.Forms.ComboBox
        Me.chkAvoidStudents = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnPopupTeacher = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.cboTeacher = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.dtpDate = New System.Windows.Forms.DateTimePicker
        Me.Label19 = New System.Windows.Forms.Label
        Me.dgvToolMarkEntry = New System.Windows.Forms.DataGridView
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.chkBlankRpt = New System.Windows.Forms.CheckBox
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnCheckedTeacher = New System.Windows.Forms.Button
        Me.cboCheckedBy = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.gbTrialMarkEntry.SuspendLayout()
        CType(Me.dgvToolMarkEntry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        Me.gbTrialMarkEntry.Controls.Add(Me.txtMaxMark)
        Me.gbTrialMarkEntry.Controls.Add(Me.lblMaxMark)
        Me.gbTrialMarkEntry.Controls.Add(Me.btnView)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label17)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label16)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label15)
        Me.gbTrialMarkEntry.Controls.Add(Me.lblOptionMandatory)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label13)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label12)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label11)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label7)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboTrial)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboTerm)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboAssessment)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboOption)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboSubject)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboPart)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboDivision)
        Me.gbTrialMarkEntry.Controls.Add(Me.cboCourse)
        Me.gbTrialMarkEntry.Controls.Add(Me.chkAvoidStudents)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label10)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label8)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label6)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label5)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label4)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label3)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label2)
        Me.gbTrialMarkEntry.Controls.Add(Me.Label1)
        Me.gbTrialMarkEntry.Location = New System.Drawing.Point(2, -3)
        Me.gbTrialMarkEntry.Name = "gbTrialMarkEntry"
        Me.gbTrialMarkEntry.Size = New System.Drawing.Size(981, 121)
        Me.gbTrialMarkEntry.TabIndex = 1
        Me.gbTrialMarkEntry.TabStop = False
        Me.txtMaxMark.Location = New System.Drawing.Point(703, 68)
        Me.txtMaxMark.MaxLength = 3
        Me.txtMaxMark.Name = "txtMaxMark"
        Me.txtMaxMark.ReadOnly = True
        Me.txtMaxMark.Size = New System.Drawing.Size(50, 23)
        Me.txtMaxMark.TabIndex = 9
        Me.txtMaxMark.TabStop = False
        Me.lblMaxMark.AutoSize = True
        Me.lblMaxMark.Location = New System.Drawing.Point(598, 67)
        Me.lblMaxMark.Name = "lblMaxMark"
        Me.lblMaxMark.Size = New System.Drawing.Size(72, 17)
        Me.lblMaxMark.TabIndex = 31
        Me.lblMaxMark.Text = "Max. Mark"
        Me.btnView.Location = New System.Drawing.Point(894, 82)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(80, 30)
        Me.btnView.TabIndex = 10
        Me.btnView.Text = "&View"
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(688, 43)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(14, 17)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "*"
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(688, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(14, 17)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "*"
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(308, 67)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(14, 17)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "*"
        Me.lblOptionMandatory.AutoSize = True
        Me.lblOptionMandatory.Location = New System.Drawing.Point(308, 40)
        Me.lblOptionMandatory.Name = "lblOptionMandatory"
        Me.lblOptionMandatory.Size = New System.Drawing.Size(14, 17)
        Me.lblOptionMandatory.TabIndex = 24
        Me.lblOptionMandatory.Text = "*"
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(308, 12)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(14, 17)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "*"
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(63, 67)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(14, 17)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "*"
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(63, 42)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 17)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "*"
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(63, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(14, 17)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "*"
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrial.Location = New System.Drawing.Point(703, 40)
        Me.cboTrial.Name = "cboTrial"
        Me.cboTrial.Size = New System.Drawing.Size(271, 24)
        Me.cboTrial.TabIndex = 8
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Location = New System.Drawing.Point(703, 12)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(161, 24)
        Me.cboTerm.TabIndex = 7
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessment.Location = New System.Drawing.Point(324, 64)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(260, 24)
        Me.cboAssessment.TabIndex = 6
        Me.cboOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOption.Location = New System.Drawing.Point(324, 36)
        Me.cboOption.Name = "cboOption"
        Me.cboOption.Size = New System.Drawing.Size(260, 24)
        Me.cboOption.TabIndex = 5
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Location = New System.Drawing.Point(324, 8)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(260, 24)
        Me.cboSubject.TabIndex = 4
        Me.cboPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPart.Location = New System.Drawing.Point(77, 68)
        Me.cboPart.Name = "cboPart"
        Me.cboPart.Size = New System.Drawing.Size(120, 24)
        Me.cboPart.TabIndex = 3
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Location = New System.Drawing.Point(77, 40)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(120, 24)
        Me.cboDivision.TabIndex = 2
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Location = New System.Drawing.Point(77, 12)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 1
        Me.chkAvoidStudents.AutoSize = True
        Me.chkAvoidStudents.Location = New System.Drawing.Point(601, 95)
        Me.chkAvoidStudents.Name = "chkAvoidStudents"
        Me.chkAvoidStudents.Size = New System.Drawing.Size(198, 21)
        Me.chkAvoidStudents.TabIndex = 9
        Me.chkAvoidStudents.Text = "Avoid Terminated Students"
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(598, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 17)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Term"
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(598, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 17)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Assessment"
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(212, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 34)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Assessment " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Type"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(212, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(50, 17)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Option"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(212, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Subject"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Part"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Division"
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        Me.btnRefresh.Location = New System.Drawing.Point(807, 552)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 30)
        Me.btnRefresh.TabIndex = 21
        Me.btnRefresh.Text = "&Refresh"
        Me.btnPopupTeacher.Location = New System.Drawing.Point(572, 525)
        Me.btnPopupTeacher.Name = "btnPopupTeacher"
        Me.btnPopupTeacher.Size = New System.Drawing.Size(30, 22)
        Me.btnPopupTeacher.TabIndex = 13
        Me.btnClose.Location = New System.Drawing.Point(904, 552)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 30)
        Me.btnClose.TabIndex = 22
        Me.btnClose.Text = "&Close"
        Me.btnDelete.Location = New System.Drawing.Point(697, 552)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(102, 30)
        Me.btnDelete.TabIndex = 20
        Me.btnDelete.Text = "&Delete All"
        Me.btnSave.Location = New System.Drawing.Point(614, 552)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 30)
        Me.btnSave.TabIndex = 19
        Me.btnSave.Text = "&Save"
        Me.cboTeacher.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTeacher.Location = New System.Drawing.Point(360, 525)
        Me.cboTeacher.Name = "cboTeacher"
        Me.cboTeacher.Size = New System.Drawing.Size(210, 24)
        Me.cboTeacher.TabIndex = 12
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(58, 528)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(14, 17)
        Me.Label21.TabIndex = 32
        Me.Label21.Text = "*"
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(268, 527)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(78, 17)
        Me.Label20.TabIndex = 30
        Me.Label20.Text = "Entered By"
        Me.dtpDate.Checked = False
        Me.dtpDate.CustomFormat = "dd/MMM/yyyy"
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate.Location = New System.Drawing.Point(72, 525)
        Me.dtpDate.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(147, 22)
        Me.dtpDate.TabIndex = 11
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(5, 527)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(38, 17)
        Me.Label19.TabIndex = 31
        Me.Label19.Text = "Date"
        Me.dgvToolMarkEntry.AllowUserToAddRows = False
        Me.dgvToolMarkEntry.AllowUserToDeleteRows = False
        Me.dgvToolMarkEntry.AllowUserToResizeColumns = False
        Me.dgvToolMarkEntry.AllowUserToResizeRows = False
        Me.dgvToolMarkEntry.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvToolMarkEntry.Location = New System.Drawing.Point(2, 121)
        Me.dgvToolMarkEntry.MultiSelect = False
        Me.dgvToolMarkEntry.Name = "dgvToolMarkEntry"
        Me.dgvToolMarkEntry.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvToolMarkEntry.Size = New System.Drawing.Size(981, 400)
        Me.dgvToolMarkEntry.TabIndex = 33
        Me.dgvToolMarkEntry.TabStop = False
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(103, 26)
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(102, 22)
        Me.ToolStripMenuItem1.Text = "Paste"
        Me.chkBlankRpt.AutoSize = True
        Me.chkBlankRpt.Location = New System.Drawing.Point(315, 557)
        Me.chkBlankRpt.Name = "chkBlankRpt"
        Me.chkBlankRpt.Size = New System.Drawing.Size(105, 20)
        Me.chkBlankRpt.TabIndex = 16
        Me.chkBlankRpt.Text = "Blank Report"
        Me.btnImport.Location = New System.Drawing.Point(521, 552)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(85, 30)
        Me.btnImport.TabIndex = 18
        Me.btnImport.Text = "&Import"
        Me.btnExport.Location = New System.Drawing.Point(428, 552)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(85, 30)
        Me.btnExport.TabIndex = 17
        Me.btnExport.Text = "&Export"
        Me.btnCheckedTeacher.Location = New System.Drawing.Point(948, 525)
        Me.btnCheckedTeacher.Name = "btnCheckedTeacher"
        Me.btnCheckedTeacher.Size = New System.Drawing.Size(30, 22)
        Me.btnCheckedTeacher.TabIndex = 15
        Me.cboCheckedBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCheckedBy.Location = New System.Drawing.Point(736, 525)
        Me.cboCheckedBy.Name = "cboCheckedBy"
        Me.cboCheckedBy.Size = New System.Drawing.Size(210, 24)
        Me.cboCheckedBy.TabIndex = 14
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(644, 527)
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
        Me.Controls.Add(Me.chkBlankRpt)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.dgvToolMarkEntry)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnPopupTeacher)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.cboTeacher)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.gbTrialMarkEntry)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmToolMarkEntry"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUTOOLMARKENTRY"
        Me.Text = "Tool Mark Entry"
        Me.gbTrialMarkEntry.ResumeLayout(False)
        Me.gbTrialMarkEntry.PerformLayout()
        CType(Me.dgvToolMarkEntry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
