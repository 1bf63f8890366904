<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCustomFormat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCustomFormat))
        Me.chkSelectedContents = New System.Windows.Forms.CheckedListBox()
        Me.chkContents = New System.Windows.Forms.CheckedListBox()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnAddContents = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblOffPhNo = New System.Windows.Forms.Label()
        Me.txtFormat8 = New System.Windows.Forms.TextBox()
        Me.txtFormat7 = New System.Windows.Forms.TextBox()
        Me.txtFormat6 = New System.Windows.Forms.TextBox()
        Me.txtFormat5 = New System.Windows.Forms.TextBox()
        Me.txtFormat4 = New System.Windows.Forms.TextBox()
        Me.txtFormat3 = New System.Windows.Forms.TextBox()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnRemoveContents = New System.Windows.Forms.Button()
        Me.txtFormat2 = New System.Windows.Forms.TextBox()
        Me.txtFormat1 = New System.Windows.Forms.TextBox()
        Me.btnSavFormat = New System.Windows.Forms.Button()
        Me.btnDeleteFormat1 = New System.Windows.Forms.Button()
        Me.cboFormat = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.tbSaveSMSFormat = New System.Windows.Forms.TabControl()
        Me.tbSaveSMS = New System.Windows.Forms.TabPage()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtFormatName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.tbSaveSMSFormat.SuspendLayout()
        Me.tbSaveSMS.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkSelectedContents
        '
        Me.chkSelectedContents.CheckOnClick = True
        Me.chkSelectedContents.Enabled = False
        Me.chkSelectedContents.FormattingEnabled = True
        Me.chkSelectedContents.Location = New System.Drawing.Point(309, 313)
        Me.chkSelectedContents.Name = "chkSelectedContents"
        Me.chkSelectedContents.Size = New System.Drawing.Size(190, 184)
        Me.chkSelectedContents.TabIndex = 14
        '
        'chkContents
        '
        Me.chkContents.CheckOnClick = True
        Me.chkContents.Enabled = False
        Me.chkContents.FormattingEnabled = True
        Me.chkContents.Location = New System.Drawing.Point(65, 313)
        Me.chkContents.Name = "chkContents"
        Me.chkContents.Size = New System.Drawing.Size(190, 184)
        Me.chkContents.TabIndex = 11
        '
        'btnUp
        '
        Me.btnUp.BackColor = System.Drawing.Color.GhostWhite
        Me.btnUp.Enabled = False
        Me.btnUp.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUp.Location = New System.Drawing.Point(502, 369)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(30, 28)
        Me.btnUp.TabIndex = 15
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUp.UseVisualStyleBackColor = False
        '
        'btnAddContents
        '
        Me.btnAddContents.BackColor = System.Drawing.Color.GhostWhite
        Me.btnAddContents.Enabled = False
        Me.btnAddContents.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddContents.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnAddContents.Image = CType(resources.GetObject("btnAddContents.Image"), System.Drawing.Image)
        Me.btnAddContents.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddContents.Location = New System.Drawing.Point(266, 369)
        Me.btnAddContents.Name = "btnAddContents"
        Me.btnAddContents.Size = New System.Drawing.Size(30, 28)
        Me.btnAddContents.TabIndex = 12
        Me.btnAddContents.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddContents.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(308, 293)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(134, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Selected Contents"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(65, 294)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(138, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Available Contents"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(12, 273)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(44, 16)
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "Text 7"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 250)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(44, 16)
        Me.Label16.TabIndex = 12
        Me.Label16.Text = "Text 6"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 227)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(44, 16)
        Me.Label15.TabIndex = 10
        Me.Label15.Text = "Text 5"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(12, 205)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(44, 16)
        Me.Label14.TabIndex = 8
        Me.Label14.Text = "Text 4"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 184)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(44, 16)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Text 3"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 161)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 16)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Text 2"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 90)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 16)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Content"
        '
        'lblOffPhNo
        '
        Me.lblOffPhNo.AutoSize = True
        Me.lblOffPhNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOffPhNo.Location = New System.Drawing.Point(12, 68)
        Me.lblOffPhNo.Name = "lblOffPhNo"
        Me.lblOffPhNo.Size = New System.Drawing.Size(44, 16)
        Me.lblOffPhNo.TabIndex = 0
        Me.lblOffPhNo.Text = "Text 1"
        '
        'txtFormat8
        '
        Me.txtFormat8.Location = New System.Drawing.Point(82, 270)
        Me.txtFormat8.MaxLength = 100
        Me.txtFormat8.Name = "txtFormat8"
        Me.txtFormat8.Size = New System.Drawing.Size(467, 20)
        Me.txtFormat8.TabIndex = 10
        '
        'txtFormat7
        '
        Me.txtFormat7.Location = New System.Drawing.Point(82, 248)
        Me.txtFormat7.MaxLength = 100
        Me.txtFormat7.Name = "txtFormat7"
        Me.txtFormat7.Size = New System.Drawing.Size(467, 20)
        Me.txtFormat7.TabIndex = 9
        '
        'txtFormat6
        '
        Me.txtFormat6.Location = New System.Drawing.Point(82, 226)
        Me.txtFormat6.MaxLength = 100
        Me.txtFormat6.Name = "txtFormat6"
        Me.txtFormat6.Size = New System.Drawing.Size(467, 20)
        Me.txtFormat6.TabIndex = 8
        '
        'txtFormat5
        '
        Me.txtFormat5.Location = New System.Drawing.Point(82, 204)
        Me.txtFormat5.MaxLength = 100
        Me.txtFormat5.Name = "txtFormat5"
        Me.txtFormat5.Size = New System.Drawing.Size(467, 20)
        Me.txtFormat5.TabIndex = 7
        '
        'txtFormat4
        '
        Me.txtFormat4.Location = New System.Drawing.Point(82, 182)
        Me.txtFormat4.MaxLength = 100
        Me.txtFormat4.Name = "txtFormat4"
        Me.txtFormat4.Size = New System.Drawing.Size(467, 20)
        Me.txtFormat4.TabIndex = 6
        '
        'txtFormat3
        '
        Me.txtFormat3.Location = New System.Drawing.Point(82, 160)
        Me.txtFormat3.MaxLength = 100
        Me.txtFormat3.Name = "txtFormat3"
        Me.txtFormat3.Size = New System.Drawing.Size(467, 20)
        Me.txtFormat3.TabIndex = 5
        '
        'btnDown
        '
        Me.btnDown.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDown.Enabled = False
        Me.btnDown.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDown.Location = New System.Drawing.Point(502, 403)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(30, 28)
        Me.btnDown.TabIndex = 16
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDown.UseVisualStyleBackColor = False
        '
        'btnRemoveContents
        '
        Me.btnRemoveContents.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRemoveContents.Enabled = False
        Me.btnRemoveContents.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveContents.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRemoveContents.Image = CType(resources.GetObject("btnRemoveContents.Image"), System.Drawing.Image)
        Me.btnRemoveContents.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRemoveContents.Location = New System.Drawing.Point(266, 403)
        Me.btnRemoveContents.Name = "btnRemoveContents"
        Me.btnRemoveContents.Size = New System.Drawing.Size(30, 28)
        Me.btnRemoveContents.TabIndex = 13
        Me.btnRemoveContents.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRemoveContents.UseVisualStyleBackColor = False
        '
        'txtFormat2
        '
        Me.txtFormat2.Location = New System.Drawing.Point(82, 88)
        Me.txtFormat2.MaxLength = 100
        Me.txtFormat2.Multiline = True
        Me.txtFormat2.Name = "txtFormat2"
        Me.txtFormat2.Size = New System.Drawing.Size(467, 70)
        Me.txtFormat2.TabIndex = 4
        '
        'txtFormat1
        '
        Me.txtFormat1.Location = New System.Drawing.Point(82, 66)
        Me.txtFormat1.MaxLength = 100
        Me.txtFormat1.Name = "txtFormat1"
        Me.txtFormat1.Size = New System.Drawing.Size(467, 20)
        Me.txtFormat1.TabIndex = 3
        '
        'btnSavFormat
        '
        Me.btnSavFormat.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSavFormat.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSavFormat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSavFormat.Image = CType(resources.GetObject("btnSavFormat.Image"), System.Drawing.Image)
        Me.btnSavFormat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSavFormat.Location = New System.Drawing.Point(164, 516)
        Me.btnSavFormat.Name = "btnSavFormat"
        Me.btnSavFormat.Size = New System.Drawing.Size(73, 35)
        Me.btnSavFormat.TabIndex = 17
        Me.btnSavFormat.Text = "&Save"
        Me.btnSavFormat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSavFormat.UseVisualStyleBackColor = False
        '
        'btnDeleteFormat1
        '
        Me.btnDeleteFormat1.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDeleteFormat1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteFormat1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDeleteFormat1.Image = CType(resources.GetObject("btnDeleteFormat1.Image"), System.Drawing.Image)
        Me.btnDeleteFormat1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteFormat1.Location = New System.Drawing.Point(466, 516)
        Me.btnDeleteFormat1.Name = "btnDeleteFormat1"
        Me.btnDeleteFormat1.Size = New System.Drawing.Size(83, 35)
        Me.btnDeleteFormat1.TabIndex = 18
        Me.btnDeleteFormat1.Text = "&Delete"
        Me.btnDeleteFormat1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDeleteFormat1.UseVisualStyleBackColor = False
        Me.btnDeleteFormat1.Visible = False
        '
        'cboFormat
        '
        Me.cboFormat.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboFormat.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFormat.FormattingEnabled = True
        Me.cboFormat.Location = New System.Drawing.Point(97, 16)
        Me.cboFormat.MaxLength = 100
        Me.cboFormat.Name = "cboFormat"
        Me.cboFormat.Size = New System.Drawing.Size(316, 21)
        Me.cboFormat.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(90, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Format Name"
        '
        'btnPrev
        '
        Me.btnPrev.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPrev.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrev.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnPrev.Image = CType(resources.GetObject("btnPrev.Image"), System.Drawing.Image)
        Me.btnPrev.Location = New System.Drawing.Point(416, 14)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(30, 25)
        Me.btnPrev.TabIndex = 1
        Me.btnPrev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnPrev.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.GhostWhite
        Me.btnNext.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(446, 14)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(30, 25)
        Me.btnNext.TabIndex = 2
        Me.btnNext.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(237, 516)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 35)
        Me.btnRefresh.TabIndex = 19
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(327, 516)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 35)
        Me.btnClose.TabIndex = 20
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'tbSaveSMSFormat
        '
        Me.tbSaveSMSFormat.Controls.Add(Me.tbSaveSMS)
        Me.tbSaveSMSFormat.Location = New System.Drawing.Point(131, 120)
        Me.tbSaveSMSFormat.Name = "tbSaveSMSFormat"
        Me.tbSaveSMSFormat.SelectedIndex = 0
        Me.tbSaveSMSFormat.Size = New System.Drawing.Size(311, 144)
        Me.tbSaveSMSFormat.TabIndex = 21
        '
        'tbSaveSMS
        '
        Me.tbSaveSMS.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.tbSaveSMS.Controls.Add(Me.btnOK)
        Me.tbSaveSMS.Controls.Add(Me.btnCancel)
        Me.tbSaveSMS.Controls.Add(Me.txtFormatName)
        Me.tbSaveSMS.Controls.Add(Me.Label3)
        Me.tbSaveSMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbSaveSMS.Location = New System.Drawing.Point(4, 22)
        Me.tbSaveSMS.Name = "tbSaveSMS"
        Me.tbSaveSMS.Padding = New System.Windows.Forms.Padding(3)
        Me.tbSaveSMS.Size = New System.Drawing.Size(303, 118)
        Me.tbSaveSMS.TabIndex = 0
        Me.tbSaveSMS.Text = "Save SMS Format"
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.GhostWhite
        Me.btnOK.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(146, 81)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(59, 25)
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "&OK"
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(207, 81)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 25)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'txtFormatName
        '
        Me.txtFormatName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFormatName.Location = New System.Drawing.Point(15, 42)
        Me.txtFormatName.Name = "txtFormatName"
        Me.txtFormatName.Size = New System.Drawing.Size(276, 20)
        Me.txtFormatName.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(156, 16)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Enter SMS Format Name"
        '
        'btnNew
        '
        Me.btnNew.BackColor = System.Drawing.Color.White
        Me.btnNew.Enabled = False
        Me.btnNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNew.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnNew.Image = CType(resources.GetObject("btnNew.Image"), System.Drawing.Image)
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.Location = New System.Drawing.Point(480, 16)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(69, 23)
        Me.btnNew.TabIndex = 22
        Me.btnNew.Text = "&New"
        Me.btnNew.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnNew.UseVisualStyleBackColor = False
        '
        'FrmCustomFormat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(567, 563)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.tbSaveSMSFormat)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.chkSelectedContents)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.chkContents)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnSavFormat)
        Me.Controls.Add(Me.btnAddContents)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnDeleteFormat1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboFormat)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.lblOffPhNo)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtFormat1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtFormat2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.btnRemoveContents)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.txtFormat3)
        Me.Controls.Add(Me.txtFormat8)
        Me.Controls.Add(Me.txtFormat4)
        Me.Controls.Add(Me.txtFormat7)
        Me.Controls.Add(Me.txtFormat5)
        Me.Controls.Add(Me.txtFormat6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "FrmCustomFormat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Format Settings"
        Me.tbSaveSMSFormat.ResumeLayout(False)
        Me.tbSaveSMS.ResumeLayout(False)
        Me.tbSaveSMS.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkSelectedContents As CheckedListBox
    Friend WithEvents chkContents As CheckedListBox
    Friend WithEvents btnSavFormat As Button
    Friend WithEvents btnDeleteFormat1 As Button
    Friend WithEvents btnUp As Button
    Friend WithEvents btnAddContents As Button
    Friend WithEvents Label17 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents lblOffPhNo As Label
    Friend WithEvents txtFormat8 As TextBox
    Friend WithEvents txtFormat7 As TextBox
    Friend WithEvents txtFormat6 As TextBox
    Friend WithEvents txtFormat5 As TextBox
    Friend WithEvents txtFormat4 As TextBox
    Friend WithEvents txtFormat3 As TextBox
    Friend WithEvents btnDown As Button
    Friend WithEvents btnRemoveContents As Button
    Friend WithEvents txtFormat2 As TextBox
    Friend WithEvents txtFormat1 As TextBox
    Friend WithEvents cboFormat As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents btnPrev As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents tbSaveSMSFormat As TabControl
    Friend WithEvents tbSaveSMS As TabPage
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents txtFormatName As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents btnNew As Button
End Class
