Partial Class frmUploadToWeb
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUploadToWeb))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlCustom = New System.Windows.Forms.Panel()
        Me.chkCustomSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnCustomCancel = New System.Windows.Forms.Button()
        Me.btnCustomOK = New System.Windows.Forms.Button()
        Me.lstCustom = New System.Windows.Forms.ListView()
        Me.tbpUpload = New System.Windows.Forms.TabControl()
        Me.Upload = New System.Windows.Forms.TabPage()
        Me.gpbUpload = New System.Windows.Forms.GroupBox()
        Me.cboTrial = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboAssessment = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnUploadCancel = New System.Windows.Forms.Button()
        Me.btnUpload = New System.Windows.Forms.Button()
        Me.dgvUploadToWeb = New System.Windows.Forms.DataGridView()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnAssessment = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnView = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboSection = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlCustom.SuspendLayout()
        Me.tbpUpload.SuspendLayout()
        Me.Upload.SuspendLayout()
        Me.gpbUpload.SuspendLayout()
        CType(Me.dgvUploadToWeb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCustom
        '
        Me.pnlCustom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.pnlCustom.Controls.Add(Me.chkCustomSelectAll)
        Me.pnlCustom.Controls.Add(Me.btnCustomCancel)
        Me.pnlCustom.Controls.Add(Me.btnCustomOK)
        Me.pnlCustom.Controls.Add(Me.lstCustom)
        Me.pnlCustom.Location = New System.Drawing.Point(521, 254)
        Me.pnlCustom.Name = "pnlCustom"
        Me.pnlCustom.Size = New System.Drawing.Size(141, 207)
        Me.pnlCustom.TabIndex = 422
        '
        'chkCustomSelectAll
        '
        Me.chkCustomSelectAll.AutoSize = True
        Me.chkCustomSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCustomSelectAll.Location = New System.Drawing.Point(6, 157)
        Me.chkCustomSelectAll.Name = "chkCustomSelectAll"
        Me.chkCustomSelectAll.Size = New System.Drawing.Size(83, 20)
        Me.chkCustomSelectAll.TabIndex = 1
        Me.chkCustomSelectAll.Text = "Selec&t All"
        Me.chkCustomSelectAll.UseVisualStyleBackColor = True
        '
        'btnCustomCancel
        '
        Me.btnCustomCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomCancel.Image = CType(resources.GetObject("btnCustomCancel.Image"), System.Drawing.Image)
        Me.btnCustomCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomCancel.Location = New System.Drawing.Point(64, 180)
        Me.btnCustomCancel.Name = "btnCustomCancel"
        Me.btnCustomCancel.Size = New System.Drawing.Size(70, 25)
        Me.btnCustomCancel.TabIndex = 3
        Me.btnCustomCancel.Text = "Ca&ncel"
        Me.btnCustomCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomCancel.UseVisualStyleBackColor = False
        '
        'btnCustomOK
        '
        Me.btnCustomOK.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomOK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomOK.Image = CType(resources.GetObject("btnCustomOK.Image"), System.Drawing.Image)
        Me.btnCustomOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomOK.Location = New System.Drawing.Point(7, 180)
        Me.btnCustomOK.Name = "btnCustomOK"
        Me.btnCustomOK.Size = New System.Drawing.Size(55, 25)
        Me.btnCustomOK.TabIndex = 2
        Me.btnCustomOK.Text = "&OK"
        Me.btnCustomOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCustomOK.UseVisualStyleBackColor = False
        '
        'lstCustom
        '
        Me.lstCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCustom.HideSelection = False
        Me.lstCustom.Location = New System.Drawing.Point(-1, -2)
        Me.lstCustom.Name = "lstCustom"
        Me.lstCustom.Size = New System.Drawing.Size(140, 157)
        Me.lstCustom.TabIndex = 0
        Me.lstCustom.UseCompatibleStateImageBehavior = False
        '
        'tbpUpload
        '
        Me.tbpUpload.Controls.Add(Me.Upload)
        Me.tbpUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbpUpload.Location = New System.Drawing.Point(118, 103)
        Me.tbpUpload.Name = "tbpUpload"
        Me.tbpUpload.SelectedIndex = 0
        Me.tbpUpload.Size = New System.Drawing.Size(558, 149)
        Me.tbpUpload.TabIndex = 421
        Me.tbpUpload.TabStop = False
        '
        'Upload
        '
        Me.Upload.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Upload.Controls.Add(Me.gpbUpload)
        Me.Upload.Controls.Add(Me.btnUploadCancel)
        Me.Upload.Controls.Add(Me.btnUpload)
        Me.Upload.ForeColor = System.Drawing.Color.Black
        Me.Upload.Location = New System.Drawing.Point(4, 25)
        Me.Upload.Name = "Upload"
        Me.Upload.Padding = New System.Windows.Forms.Padding(3)
        Me.Upload.Size = New System.Drawing.Size(550, 120)
        Me.Upload.TabIndex = 0
        Me.Upload.Text = "Assessment"
        '
        'gpbUpload
        '
        Me.gpbUpload.Controls.Add(Me.cboTrial)
        Me.gpbUpload.Controls.Add(Me.Label4)
        Me.gpbUpload.Controls.Add(Me.cboAssessment)
        Me.gpbUpload.Controls.Add(Me.Label5)
        Me.gpbUpload.Controls.Add(Me.Label11)
        Me.gpbUpload.Controls.Add(Me.cboTerm)
        Me.gpbUpload.Controls.Add(Me.Label12)
        Me.gpbUpload.Location = New System.Drawing.Point(3, 1)
        Me.gpbUpload.Name = "gpbUpload"
        Me.gpbUpload.Size = New System.Drawing.Size(547, 77)
        Me.gpbUpload.TabIndex = 46
        Me.gpbUpload.TabStop = False
        '
        'cboTrial
        '
        Me.cboTrial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrial.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTrial.FormattingEnabled = True
        Me.cboTrial.Location = New System.Drawing.Point(396, 15)
        Me.cboTrial.Name = "cboTrial"
        Me.cboTrial.Size = New System.Drawing.Size(141, 24)
        Me.cboTrial.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(306, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 17)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Assessment"
        '
        'cboAssessment
        '
        Me.cboAssessment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAssessment.FormattingEnabled = True
        Me.cboAssessment.ItemHeight = 16
        Me.cboAssessment.Location = New System.Drawing.Point(150, 15)
        Me.cboAssessment.Name = "cboAssessment"
        Me.cboAssessment.Size = New System.Drawing.Size(140, 24)
        Me.cboAssessment.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 17)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = "Assessment Type"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(135, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(14, 17)
        Me.Label11.TabIndex = 46
        Me.Label11.Text = "*"
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(149, 45)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(141, 24)
        Me.cboTerm.TabIndex = 10
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 49)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 45
        Me.Label12.Text = "Term"
        '
        'btnUploadCancel
        '
        Me.btnUploadCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnUploadCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUploadCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnUploadCancel.Image = CType(resources.GetObject("btnUploadCancel.Image"), System.Drawing.Image)
        Me.btnUploadCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUploadCancel.Location = New System.Drawing.Point(292, 82)
        Me.btnUploadCancel.Name = "btnUploadCancel"
        Me.btnUploadCancel.Size = New System.Drawing.Size(73, 30)
        Me.btnUploadCancel.TabIndex = 13
        Me.btnUploadCancel.Text = "  &Close"
        Me.btnUploadCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUploadCancel.UseVisualStyleBackColor = False
        '
        'btnUpload
        '
        Me.btnUpload.BackColor = System.Drawing.Color.GhostWhite
        Me.btnUpload.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpload.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnUpload.Image = CType(resources.GetObject("btnUpload.Image"), System.Drawing.Image)
        Me.btnUpload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpload.Location = New System.Drawing.Point(197, 83)
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Size = New System.Drawing.Size(89, 30)
        Me.btnUpload.TabIndex = 12
        Me.btnUpload.Text = "&Upload"
        Me.btnUpload.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUpload.UseVisualStyleBackColor = False
        '
        'dgvUploadToWeb
        '
        Me.dgvUploadToWeb.AllowUserToAddRows = False
        Me.dgvUploadToWeb.AllowUserToDeleteRows = False
        Me.dgvUploadToWeb.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.dgvUploadToWeb.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvUploadToWeb.BackgroundColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvUploadToWeb.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvUploadToWeb.ColumnHeadersHeight = 25
        Me.dgvUploadToWeb.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvUploadToWeb.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvUploadToWeb.GridColor = System.Drawing.SystemColors.ButtonFace
        Me.dgvUploadToWeb.Location = New System.Drawing.Point(0, 59)
        Me.dgvUploadToWeb.Name = "dgvUploadToWeb"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvUploadToWeb.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvUploadToWeb.RowHeadersVisible = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvUploadToWeb.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvUploadToWeb.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvUploadToWeb.Size = New System.Drawing.Size(796, 401)
        Me.dgvUploadToWeb.TabIndex = 420
        Me.dgvUploadToWeb.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkSelectAll)
        Me.GroupBox2.Controls.Add(Me.btnAssessment)
        Me.GroupBox2.Controls.Add(Me.btnClose)
        Me.GroupBox2.Controls.Add(Me.btnRefresh)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 458)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(797, 56)
        Me.GroupBox2.TabIndex = 419
        Me.GroupBox2.TabStop = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.chkSelectAll.Location = New System.Drawing.Point(11, 21)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(93, 20)
        Me.chkSelectAll.TabIndex = 5
        Me.chkSelectAll.Text = "&Select All"
        Me.chkSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'btnAssessment
        '
        Me.btnAssessment.BackColor = System.Drawing.Color.GhostWhite
        Me.btnAssessment.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnAssessment.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAssessment.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnAssessment.Image = CType(resources.GetObject("btnAssessment.Image"), System.Drawing.Image)
        Me.btnAssessment.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAssessment.Location = New System.Drawing.Point(255, 16)
        Me.btnAssessment.Name = "btnAssessment"
        Me.btnAssessment.Size = New System.Drawing.Size(113, 30)
        Me.btnAssessment.TabIndex = 6
        Me.btnAssessment.Text = "&Mark Entry"
        Me.btnAssessment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAssessment.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(467, 16)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 30)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(374, 16)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 30)
        Me.btnRefresh.TabIndex = 7
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnView)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.cboSection)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cboDivision)
        Me.GroupBox1.Controls.Add(Me.cboCourse)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(0, -2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(797, 59)
        Me.GroupBox1.TabIndex = 418
        Me.GroupBox1.TabStop = False
        '
        'btnView
        '
        Me.btnView.BackColor = System.Drawing.Color.GhostWhite
        Me.btnView.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnView.Image = CType(resources.GetObject("btnView.Image"), System.Drawing.Image)
        Me.btnView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnView.Location = New System.Drawing.Point(688, 15)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(80, 30)
        Me.btnView.TabIndex = 4
        Me.btnView.Text = "&View"
        Me.btnView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnView.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(64, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 17)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "*"
        '
        'cboSection
        '
        Me.cboSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSection.FormattingEnabled = True
        Me.cboSection.Location = New System.Drawing.Point(81, 17)
        Me.cboSection.Name = "cboSection"
        Me.cboSection.Size = New System.Drawing.Size(120, 24)
        Me.cboSection.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 17)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Section"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(287, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(14, 17)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "*"
        '
        'cboDivision
        '
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDivision.FormattingEnabled = True
        Me.cboDivision.Location = New System.Drawing.Point(527, 17)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(120, 24)
        Me.cboDivision.TabIndex = 3
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(301, 17)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(454, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Division"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(228, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 17)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Course"
        '
        'frmUploadToWeb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(797, 514)
        Me.Controls.Add(Me.pnlCustom)
        Me.Controls.Add(Me.tbpUpload)
        Me.Controls.Add(Me.dgvUploadToWeb)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmUploadToWeb"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mark Sheet Upload to eSS"
        Me.pnlCustom.ResumeLayout(False)
        Me.pnlCustom.PerformLayout()
        Me.tbpUpload.ResumeLayout(False)
        Me.Upload.ResumeLayout(False)
        Me.gpbUpload.ResumeLayout(False)
        Me.gpbUpload.PerformLayout()
        CType(Me.dgvUploadToWeb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlCustom As System.Windows.Forms.Panel
    Friend WithEvents chkCustomSelectAll As System.Windows.Forms.CheckBox
End Class
