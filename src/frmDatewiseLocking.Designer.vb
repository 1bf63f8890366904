Partial Public Class frmDatewiseLocking

    'Creates and lays out the controls whose fields frmDatewiseLocking.vb declares.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboUser = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboAssessment = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboTrial = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.linklblLocking = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tvAvoidStructure = New System.Windows.Forms.TreeView()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.dgvUserPower = New System.Windows.Forms.DataGridView()
        Me.btnLock = New System.Windows.Forms.Button()
        Me.btnUnlock = New System.Windows.Forms.Button()
        Me.btnTemp = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlCustom = New System.Windows.Forms.Panel()
        Me.chkCustomSelectAll = New System.Windows.Forms.CheckBox()
        Me.lstCustom = New System.Windows.Forms.ListView()
        Me.btnCustomOK = New System.Windows.Forms.Button()
        Me.btnCustomCancel = New System.Windows.Forms.Button()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlCustom.SuspendLayout()
        CType(Me.dgvUserPower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox3: user, course, division and lock date on the left; assessment type, term and assessment on the right
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label8, Me.Label9, Me.cboUser, Me.Label15, Me.Label12, Me.cboCourse, Me.Label16, Me.cboDivision, Me.Label1, Me.Label4, Me.cboAssessment, Me.Label6, Me.Label5, Me.cboTerm, Me.Label3, Me.Label10, Me.cboTrial, Me.Label7, Me.dtpDate, Me.linklblLocking})
        Me.GroupBox3.Location = New System.Drawing.Point(1, -5) : Me.GroupBox3.Name = "GroupBox3" : Me.GroupBox3.Size = New System.Drawing.Size(800, 146) : Me.GroupBox3.TabStop = False
        Me.Label8.Location = New System.Drawing.Point(6, 15) : Me.Label8.Name = "Label8" : Me.Label8.Size = New System.Drawing.Size(60, 16) : Me.Label8.Text = "User"
        Me.Label9.ForeColor = System.Drawing.Color.Red : Me.Label9.Location = New System.Drawing.Point(124, 15) : Me.Label9.Name = "Label9" : Me.Label9.Size = New System.Drawing.Size(14, 17) : Me.Label9.Text = "*"
        Me.cboUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboUser.Location = New System.Drawing.Point(139, 11) : Me.cboUser.Name = "cboUser" : Me.cboUser.Size = New System.Drawing.Size(200, 24) : Me.cboUser.TabIndex = 0
        Me.Label15.Location = New System.Drawing.Point(6, 43) : Me.Label15.Name = "Label15" : Me.Label15.Size = New System.Drawing.Size(60, 16) : Me.Label15.Text = "Course"
        Me.Label12.ForeColor = System.Drawing.Color.Red : Me.Label12.Location = New System.Drawing.Point(124, 43) : Me.Label12.Name = "Label12" : Me.Label12.Size = New System.Drawing.Size(14, 17) : Me.Label12.Text = "*"
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboCourse.Location = New System.Drawing.Point(139, 39) : Me.cboCourse.Name = "cboCourse" : Me.cboCourse.Size = New System.Drawing.Size(200, 24) : Me.cboCourse.TabIndex = 1
        Me.Label16.Location = New System.Drawing.Point(6, 71) : Me.Label16.Name = "Label16" : Me.Label16.Size = New System.Drawing.Size(60, 16) : Me.Label16.Text = "Division"
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboDivision.Location = New System.Drawing.Point(139, 67) : Me.cboDivision.Name = "cboDivision" : Me.cboDivision.Size = New System.Drawing.Size(200, 24) : Me.cboDivision.TabIndex = 2
        Me.Label7.Location = New System.Drawing.Point(6, 99) : Me.Label7.Name = "Label7" : Me.Label7.Size = New System.Drawing.Size(80, 16) : Me.Label7.Text = "Lock Date"
        Me.dtpDate.CustomFormat = "dd/MM/yyyy" : Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom : Me.dtpDate.Location = New System.Drawing.Point(139, 95) : Me.dtpDate.Name = "dtpDate" : Me.dtpDate.Size = New System.Drawing.Size(120, 22) : Me.dtpDate.TabIndex = 3
        Me.Label1.Location = New System.Drawing.Point(420, 15) : Me.Label1.Name = "Label1" : Me.Label1.Size = New System.Drawing.Size(117, 16) : Me.Label1.Text = "Assessment Type"
        Me.Label4.ForeColor = System.Drawing.Color.Red : Me.Label4.Location = New System.Drawing.Point(538, 15) : Me.Label4.Name = "Label4" : Me.Label4.Size = New System.Drawing.Size(14, 17) : Me.Label4.Text = "*"
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboAssessment.Location = New System.Drawing.Point(553, 11) : Me.cboAssessment.Name = "cboAssessment" : Me.cboAssessment.Size = New System.Drawing.Size(240, 24) : Me.cboAssessment.TabIndex = 4
        Me.Label6.Location = New System.Drawing.Point(420, 43) : Me.Label6.Name = "Label6" : Me.Label6.Size = New System.Drawing.Size(60, 16) : Me.Label6.Text = "Term"
        Me.Label5.ForeColor = System.Drawing.Color.Red : Me.Label5.Location = New System.Drawing.Point(538, 43) : Me.Label5.Name = "Label5" : Me.Label5.Size = New System.Drawing.Size(14, 17) : Me.Label5.Text = "*"
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboTerm.Location = New System.Drawing.Point(553, 39) : Me.cboTerm.Name = "cboTerm" : Me.cboTerm.Size = New System.Drawing.Size(240, 24) : Me.cboTerm.TabIndex = 5
        Me.Label3.Location = New System.Drawing.Point(420, 71) : Me.Label3.Name = "Label3" : Me.Label3.Size = New System.Drawing.Size(84, 16) : Me.Label3.Text = "Assessment"
        Me.Label10.ForeColor = System.Drawing.Color.Red : Me.Label10.Location = New System.Drawing.Point(538, 71) : Me.Label10.Name = "Label10" : Me.Label10.Size = New System.Drawing.Size(14, 17) : Me.Label10.Text = "*"
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cboTrial.Location = New System.Drawing.Point(553, 67) : Me.cboTrial.Name = "cboTrial" : Me.cboTrial.Size = New System.Drawing.Size(240, 24) : Me.cboTrial.TabIndex = 6
        Me.linklblLocking.Location = New System.Drawing.Point(553, 120) : Me.linklblLocking.Name = "linklblLocking" : Me.linklblLocking.Size = New System.Drawing.Size(180, 16) : Me.linklblLocking.TabStop = True : Me.linklblLocking.Text = "Multiple Course Locking"
        '
        'GroupBox1: the structure to leave out (tree) and the locks of the user (grid)
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.tvAvoidStructure, Me.Label11, Me.dgvUserPower})
        Me.GroupBox1.Location = New System.Drawing.Point(1, 141) : Me.GroupBox1.Name = "GroupBox1" : Me.GroupBox1.Size = New System.Drawing.Size(800, 330) : Me.GroupBox1.TabStop = False
        Me.Label2.Location = New System.Drawing.Point(6, 14) : Me.Label2.Name = "Label2" : Me.Label2.Size = New System.Drawing.Size(240, 16) : Me.Label2.Text = "Avoid Subjects / Options / Tools"
        Me.tvAvoidStructure.CheckBoxes = True : Me.tvAvoidStructure.Location = New System.Drawing.Point(6, 33) : Me.tvAvoidStructure.Name = "tvAvoidStructure" : Me.tvAvoidStructure.Size = New System.Drawing.Size(250, 290) : Me.tvAvoidStructure.TabIndex = 7
        Me.Label11.Location = New System.Drawing.Point(262, 14) : Me.Label11.Name = "Label11" : Me.Label11.Size = New System.Drawing.Size(240, 16) : Me.Label11.Text = "Locked Details"
        Me.dgvUserPower.BackgroundColor = System.Drawing.SystemColors.Window : Me.dgvUserPower.Location = New System.Drawing.Point(262, 33) : Me.dgvUserPower.Name = "dgvUserPower" : Me.dgvUserPower.Size = New System.Drawing.Size(532, 290) : Me.dgvUserPower.TabIndex = 8
        '
        'pnlCustom: the list of divisions to pick from
        '
        Me.pnlCustom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCustom.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkCustomSelectAll, Me.lstCustom, Me.btnCustomOK, Me.btnCustomCancel})
        Me.pnlCustom.Location = New System.Drawing.Point(76, 86) : Me.pnlCustom.Name = "pnlCustom" : Me.pnlCustom.Size = New System.Drawing.Size(220, 230) : Me.pnlCustom.Visible = False
        Me.chkCustomSelectAll.Location = New System.Drawing.Point(4, 4) : Me.chkCustomSelectAll.Name = "chkCustomSelectAll" : Me.chkCustomSelectAll.Size = New System.Drawing.Size(120, 20) : Me.chkCustomSelectAll.Text = "Select All"
        Me.lstCustom.Location = New System.Drawing.Point(4, 26) : Me.lstCustom.Name = "lstCustom" : Me.lstCustom.Size = New System.Drawing.Size(210, 164)
        Me.btnCustomOK.Location = New System.Drawing.Point(60, 194) : Me.btnCustomOK.Name = "btnCustomOK" : Me.btnCustomOK.Size = New System.Drawing.Size(70, 28) : Me.btnCustomOK.Text = "&OK"
        Me.btnCustomCancel.Location = New System.Drawing.Point(136, 194) : Me.btnCustomCancel.Name = "btnCustomCancel" : Me.btnCustomCancel.Size = New System.Drawing.Size(78, 28) : Me.btnCustomCancel.Text = "C&ancel"
        '
        'Buttons
        '
        Me.btnLock.Location = New System.Drawing.Point(280, 477) : Me.btnLock.Name = "btnLock" : Me.btnLock.Size = New System.Drawing.Size(60, 30) : Me.btnLock.TabIndex = 9 : Me.btnLock.Text = "&Lock"
        Me.btnUnlock.Location = New System.Drawing.Point(346, 477) : Me.btnUnlock.Name = "btnUnlock" : Me.btnUnlock.Size = New System.Drawing.Size(70, 30) : Me.btnUnlock.TabIndex = 10 : Me.btnUnlock.Text = "&Unlock"
        Me.btnTemp.Location = New System.Drawing.Point(422, 477) : Me.btnTemp.Name = "btnTemp" : Me.btnTemp.Size = New System.Drawing.Size(149, 30) : Me.btnTemp.TabIndex = 11 : Me.btnTemp.Text = "Unlock &Temporarily"
        Me.btnRefresh.Location = New System.Drawing.Point(626, 477) : Me.btnRefresh.Name = "btnRefresh" : Me.btnRefresh.Size = New System.Drawing.Size(90, 30) : Me.btnRefresh.TabIndex = 12 : Me.btnRefresh.Text = "&Refresh"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel : Me.btnClose.Location = New System.Drawing.Point(722, 477) : Me.btnClose.Name = "btnClose" : Me.btnClose.Size = New System.Drawing.Size(75, 30) : Me.btnClose.TabIndex = 13 : Me.btnClose.Text = "&Close"
        '
        'frmDatewiseLocking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(804, 512)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlCustom, Me.GroupBox3, Me.GroupBox1, Me.btnLock, Me.btnUnlock, Me.btnTemp, Me.btnRefresh, Me.btnClose})
        Me.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmDatewiseLocking"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datewise Locking"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlCustom.ResumeLayout(False)
        CType(Me.dgvUserPower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class
