<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSystemSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSystemSettings))
        Me.TabSettings = New System.Windows.Forms.TabControl()
        Me.USATab = New System.Windows.Forms.TabPage()
        Me.chkPdf = New System.Windows.Forms.CheckBox()
        Me.chkTerminatedStudents = New System.Windows.Forms.CheckBox()
        Me.txtConvertTo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkShowReamrksColum = New System.Windows.Forms.CheckBox()
        Me.chkDateReportCard = New System.Windows.Forms.CheckBox()
        Me.gpbxpromotion = New System.Windows.Forms.GroupBox()
        Me.txtminperExternal = New System.Windows.Forms.TextBox()
        Me.txtminperInternal = New System.Windows.Forms.TextBox()
        Me.lblminperExternal = New System.Windows.Forms.Label()
        Me.lblminperInternal = New System.Windows.Forms.Label()
        Me.btnUSAClose = New System.Windows.Forms.Button()
        Me.btnUSASave = New System.Windows.Forms.Button()
        Me.lblAbsent = New System.Windows.Forms.Label()
        Me.txtAbsentLetter = New System.Windows.Forms.TextBox()
        Me.SchoolTab = New System.Windows.Forms.TabPage()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.pbxSignature = New System.Windows.Forms.PictureBox()
        Me.btnSignClear = New System.Windows.Forms.Button()
        Me.btnSignLoad = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pbxCBSELogo = New System.Windows.Forms.PictureBox()
        Me.btnCBSEClear = New System.Windows.Forms.Button()
        Me.btnCBSELoad = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pbxSchoolLogo = New System.Windows.Forms.PictureBox()
        Me.btnSchoolClear = New System.Windows.Forms.Button()
        Me.btnSchoolLoad = New System.Windows.Forms.Button()
        Me.gpSchoolAdress = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtAddress4 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAddress3 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAddress2 = New System.Windows.Forms.TextBox()
        Me.lblToolName = New System.Windows.Forms.Label()
        Me.txtAddress1 = New System.Windows.Forms.TextBox()
        Me.chkShowSingleTermFor9And10 = New System.Windows.Forms.CheckBox()
        Me.TabSettings.SuspendLayout()
        Me.USATab.SuspendLayout()
        Me.gpbxpromotion.SuspendLayout()
        Me.SchoolTab.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.pbxSignature, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.pbxCBSELogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.pbxSchoolLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpSchoolAdress.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabSettings
        '
        Me.TabSettings.Controls.Add(Me.USATab)
        Me.TabSettings.Controls.Add(Me.SchoolTab)
        Me.TabSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabSettings.Location = New System.Drawing.Point(0, 0)
        Me.TabSettings.Name = "TabSettings"
        Me.TabSettings.SelectedIndex = 0
        Me.TabSettings.Size = New System.Drawing.Size(546, 584)
        Me.TabSettings.TabIndex = 0
        '
        'USATab
        '
        Me.USATab.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.USATab.Controls.Add(Me.chkShowSingleTermFor9And10)
        Me.USATab.Controls.Add(Me.chkPdf)
        Me.USATab.Controls.Add(Me.chkTerminatedStudents)
        Me.USATab.Controls.Add(Me.txtConvertTo)
        Me.USATab.Controls.Add(Me.Label4)
        Me.USATab.Controls.Add(Me.chkShowReamrksColum)
        Me.USATab.Controls.Add(Me.chkDateReportCard)
        Me.USATab.Controls.Add(Me.gpbxpromotion)
        Me.USATab.Controls.Add(Me.btnUSAClose)
        Me.USATab.Controls.Add(Me.btnUSASave)
        Me.USATab.Controls.Add(Me.lblAbsent)
        Me.USATab.Controls.Add(Me.txtAbsentLetter)
        Me.USATab.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.USATab.Location = New System.Drawing.Point(4, 24)
        Me.USATab.Name = "USATab"
        Me.USATab.Padding = New System.Windows.Forms.Padding(3)
        Me.USATab.Size = New System.Drawing.Size(538, 556)
        Me.USATab.TabIndex = 0
        Me.USATab.Text = "          RALLEREL              "
        '
        'chkPdf
        '
        Me.chkPdf.AutoSize = True
        Me.chkPdf.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPdf.Location = New System.Drawing.Point(13, 242)
        Me.chkPdf.Name = "chkPdf"
        Me.chkPdf.Size = New System.Drawing.Size(253, 21)
        Me.chkPdf.TabIndex = 7
        Me.chkPdf.Text = "Studentwise Pdf file in Report Cards"
        Me.chkPdf.UseVisualStyleBackColor = True
        '
        'chkTerminatedStudents
        '
        Me.chkTerminatedStudents.AutoSize = True
        Me.chkTerminatedStudents.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTerminatedStudents.Location = New System.Drawing.Point(13, 218)
        Me.chkTerminatedStudents.Name = "chkTerminatedStudents"
        Me.chkTerminatedStudents.Size = New System.Drawing.Size(422, 21)
        Me.chkTerminatedStudents.TabIndex = 6
        Me.chkTerminatedStudents.Text = "Avoid Terminated Students without Mark Entry for Rank Option"
        Me.chkTerminatedStudents.UseVisualStyleBackColor = True
        '
        'txtConvertTo
        '
        Me.txtConvertTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConvertTo.Location = New System.Drawing.Point(265, 191)
        Me.txtConvertTo.Margin = New System.Windows.Forms.Padding(2)
        Me.txtConvertTo.MaxLength = 3
        Me.txtConvertTo.Name = "txtConvertTo"
        Me.txtConvertTo.Size = New System.Drawing.Size(46, 23)
        Me.txtConvertTo.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 193)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(248, 17)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Max. Mark for Assessment Conversion"
        '
        'chkShowReamrksColum
        '
        Me.chkShowReamrksColum.AutoSize = True
        Me.chkShowReamrksColum.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowReamrksColum.Location = New System.Drawing.Point(16, 165)
        Me.chkShowReamrksColum.Name = "chkShowReamrksColum"
        Me.chkShowReamrksColum.Size = New System.Drawing.Size(268, 21)
        Me.chkShowReamrksColum.TabIndex = 4
        Me.chkShowReamrksColum.Text = "Show Remarks Column in Report Card"
        Me.chkShowReamrksColum.UseVisualStyleBackColor = True
        '
        'chkDateReportCard
        '
        Me.chkDateReportCard.AutoSize = True
        Me.chkDateReportCard.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDateReportCard.Location = New System.Drawing.Point(16, 138)
        Me.chkDateReportCard.Name = "chkDateReportCard"
        Me.chkDateReportCard.Size = New System.Drawing.Size(191, 21)
        Me.chkDateReportCard.TabIndex = 3
        Me.chkDateReportCard.Text = "Show Date in Report Card"
        Me.chkDateReportCard.UseVisualStyleBackColor = True
        '
        'gpbxpromotion
        '
        Me.gpbxpromotion.Controls.Add(Me.txtminperExternal)
        Me.gpbxpromotion.Controls.Add(Me.txtminperInternal)
        Me.gpbxpromotion.Controls.Add(Me.lblminperExternal)
        Me.gpbxpromotion.Controls.Add(Me.lblminperInternal)
        Me.gpbxpromotion.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpbxpromotion.Location = New System.Drawing.Point(5, 37)
        Me.gpbxpromotion.Name = "gpbxpromotion"
        Me.gpbxpromotion.Size = New System.Drawing.Size(408, 96)
        Me.gpbxpromotion.TabIndex = 1
        Me.gpbxpromotion.TabStop = False
        Me.gpbxpromotion.Text = "Promotion Percentage"
        '
        'txtminperExternal
        '
        Me.txtminperExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtminperExternal.Location = New System.Drawing.Point(349, 55)
        Me.txtminperExternal.Margin = New System.Windows.Forms.Padding(2)
        Me.txtminperExternal.MaxLength = 3
        Me.txtminperExternal.Name = "txtminperExternal"
        Me.txtminperExternal.Size = New System.Drawing.Size(46, 23)
        Me.txtminperExternal.TabIndex = 2
        '
        'txtminperInternal
        '
        Me.txtminperInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtminperInternal.Location = New System.Drawing.Point(349, 26)
        Me.txtminperInternal.Margin = New System.Windows.Forms.Padding(2)
        Me.txtminperInternal.MaxLength = 3
        Me.txtminperInternal.Name = "txtminperInternal"
        Me.txtminperInternal.Size = New System.Drawing.Size(46, 23)
        Me.txtminperInternal.TabIndex = 1
        '
        'lblminperExternal
        '
        Me.lblminperExternal.AutoSize = True
        Me.lblminperExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblminperExternal.Location = New System.Drawing.Point(8, 55)
        Me.lblminperExternal.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblminperExternal.Name = "lblminperExternal"
        Me.lblminperExternal.Size = New System.Drawing.Size(336, 17)
        Me.lblminperExternal.TabIndex = 25
        Me.lblminperExternal.Text = "Minimum Percentage for Terminal Assessment Type"
        '
        'lblminperInternal
        '
        Me.lblminperInternal.AutoSize = True
        Me.lblminperInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblminperInternal.Location = New System.Drawing.Point(8, 29)
        Me.lblminperInternal.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblminperInternal.Name = "lblminperInternal"
        Me.lblminperInternal.Size = New System.Drawing.Size(328, 17)
        Me.lblminperInternal.TabIndex = 24
        Me.lblminperInternal.Text = "Minimum Percentage for Internal Assessment Type"
        '
        'btnUSAClose
        '
        Me.btnUSAClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnUSAClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnUSAClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUSAClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnUSAClose.Image = CType(resources.GetObject("btnUSAClose.Image"), System.Drawing.Image)
        Me.btnUSAClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUSAClose.Location = New System.Drawing.Point(255, 507)
        Me.btnUSAClose.Name = "btnUSAClose"
        Me.btnUSAClose.Size = New System.Drawing.Size(77, 30)
        Me.btnUSAClose.TabIndex = 9
        Me.btnUSAClose.Text = "&Close"
        Me.btnUSAClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUSAClose.UseVisualStyleBackColor = False
        '
        'btnUSASave
        '
        Me.btnUSASave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnUSASave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUSASave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnUSASave.Image = CType(resources.GetObject("btnUSASave.Image"), System.Drawing.Image)
        Me.btnUSASave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUSASave.Location = New System.Drawing.Point(174, 507)
        Me.btnUSASave.Name = "btnUSASave"
        Me.btnUSASave.Size = New System.Drawing.Size(75, 30)
        Me.btnUSASave.TabIndex = 8
        Me.btnUSASave.Text = "&Save"
        Me.btnUSASave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUSASave.UseVisualStyleBackColor = False
        '
        'lblAbsent
        '
        Me.lblAbsent.AutoSize = True
        Me.lblAbsent.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAbsent.Location = New System.Drawing.Point(13, 9)
        Me.lblAbsent.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAbsent.Name = "lblAbsent"
        Me.lblAbsent.Size = New System.Drawing.Size(145, 17)
        Me.lblAbsent.TabIndex = 23
        Me.lblAbsent.Text = "Character for 'Absent'"
        '
        'txtAbsentLetter
        '
        Me.txtAbsentLetter.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAbsentLetter.Location = New System.Drawing.Point(190, 6)
        Me.txtAbsentLetter.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAbsentLetter.MaxLength = 3
        Me.txtAbsentLetter.Name = "txtAbsentLetter"
        Me.txtAbsentLetter.Size = New System.Drawing.Size(50, 23)
        Me.txtAbsentLetter.TabIndex = 0
        '
        'SchoolTab
        '
        Me.SchoolTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SchoolTab.Controls.Add(Me.btnClose)
        Me.SchoolTab.Controls.Add(Me.btnSave)
        Me.SchoolTab.Controls.Add(Me.GroupBox3)
        Me.SchoolTab.Controls.Add(Me.GroupBox2)
        Me.SchoolTab.Controls.Add(Me.GroupBox1)
        Me.SchoolTab.Controls.Add(Me.gpSchoolAdress)
        Me.SchoolTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchoolTab.Location = New System.Drawing.Point(4, 24)
        Me.SchoolTab.Name = "SchoolTab"
        Me.SchoolTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SchoolTab.Size = New System.Drawing.Size(538, 556)
        Me.SchoolTab.TabIndex = 1
        Me.SchoolTab.Text = "          School                  "
        Me.SchoolTab.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(270, 507)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(77, 30)
        Me.btnClose.TabIndex = 34
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(189, 507)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 30)
        Me.btnSave.TabIndex = 30
        Me.btnSave.Text = "&Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.pbxSignature)
        Me.GroupBox3.Controls.Add(Me.btnSignClear)
        Me.GroupBox3.Controls.Add(Me.btnSignLoad)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(3, 424)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(532, 77)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Signature of Head"
        '
        'pbxSignature
        '
        Me.pbxSignature.Location = New System.Drawing.Point(33, 20)
        Me.pbxSignature.Name = "pbxSignature"
        Me.pbxSignature.Size = New System.Drawing.Size(174, 51)
        Me.pbxSignature.TabIndex = 2
        Me.pbxSignature.TabStop = False
        '
        'btnSignClear
        '
        Me.btnSignClear.Location = New System.Drawing.Point(451, 48)
        Me.btnSignClear.Name = "btnSignClear"
        Me.btnSignClear.Size = New System.Drawing.Size(75, 23)
        Me.btnSignClear.TabIndex = 9
        Me.btnSignClear.Text = "Clea&r"
        Me.btnSignClear.UseVisualStyleBackColor = True
        '
        'btnSignLoad
        '
        Me.btnSignLoad.Location = New System.Drawing.Point(370, 48)
        Me.btnSignLoad.Name = "btnSignLoad"
        Me.btnSignLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnSignLoad.TabIndex = 8
        Me.btnSignLoad.Text = "Lo&ad"
        Me.btnSignLoad.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.pbxCBSELogo)
        Me.GroupBox2.Controls.Add(Me.btnCBSEClear)
        Me.GroupBox2.Controls.Add(Me.btnCBSELoad)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(3, 285)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(532, 139)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "CBSE Logo"
        '
        'pbxCBSELogo
        '
        Me.pbxCBSELogo.Location = New System.Drawing.Point(32, 20)
        Me.pbxCBSELogo.Name = "pbxCBSELogo"
        Me.pbxCBSELogo.Size = New System.Drawing.Size(174, 113)
        Me.pbxCBSELogo.TabIndex = 2
        Me.pbxCBSELogo.TabStop = False
        '
        'btnCBSEClear
        '
        Me.btnCBSEClear.Location = New System.Drawing.Point(451, 110)
        Me.btnCBSEClear.Name = "btnCBSEClear"
        Me.btnCBSEClear.Size = New System.Drawing.Size(75, 23)
        Me.btnCBSEClear.TabIndex = 7
        Me.btnCBSEClear.Text = "Clea&r"
        Me.btnCBSEClear.UseVisualStyleBackColor = True
        '
        'btnCBSELoad
        '
        Me.btnCBSELoad.Location = New System.Drawing.Point(370, 110)
        Me.btnCBSELoad.Name = "btnCBSELoad"
        Me.btnCBSELoad.Size = New System.Drawing.Size(75, 23)
        Me.btnCBSELoad.TabIndex = 6
        Me.btnCBSELoad.Text = "L&oad"
        Me.btnCBSELoad.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.pbxSchoolLogo)
        Me.GroupBox1.Controls.Add(Me.btnSchoolClear)
        Me.GroupBox1.Controls.Add(Me.btnSchoolLoad)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(3, 135)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(532, 149)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "School Logo"
        '
        'pbxSchoolLogo
        '
        Me.pbxSchoolLogo.Location = New System.Drawing.Point(9, 20)
        Me.pbxSchoolLogo.Name = "pbxSchoolLogo"
        Me.pbxSchoolLogo.Size = New System.Drawing.Size(220, 123)
        Me.pbxSchoolLogo.TabIndex = 2
        Me.pbxSchoolLogo.TabStop = False
        '
        'btnSchoolClear
        '
        Me.btnSchoolClear.Location = New System.Drawing.Point(451, 121)
        Me.btnSchoolClear.Name = "btnSchoolClear"
        Me.btnSchoolClear.Size = New System.Drawing.Size(75, 23)
        Me.btnSchoolClear.TabIndex = 5
        Me.btnSchoolClear.Text = "Clea&r"
        Me.btnSchoolClear.UseVisualStyleBackColor = True
        '
        'btnSchoolLoad
        '
        Me.btnSchoolLoad.Location = New System.Drawing.Point(370, 121)
        Me.btnSchoolLoad.Name = "btnSchoolLoad"
        Me.btnSchoolLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnSchoolLoad.TabIndex = 4
        Me.btnSchoolLoad.Text = "&Load"
        Me.btnSchoolLoad.UseVisualStyleBackColor = True
        '
        'gpSchoolAdress
        '
        Me.gpSchoolAdress.Controls.Add(Me.Label3)
        Me.gpSchoolAdress.Controls.Add(Me.txtAddress4)
        Me.gpSchoolAdress.Controls.Add(Me.Label2)
        Me.gpSchoolAdress.Controls.Add(Me.txtAddress3)
        Me.gpSchoolAdress.Controls.Add(Me.Label1)
        Me.gpSchoolAdress.Controls.Add(Me.txtAddress2)
        Me.gpSchoolAdress.Controls.Add(Me.lblToolName)
        Me.gpSchoolAdress.Controls.Add(Me.txtAddress1)
        Me.gpSchoolAdress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpSchoolAdress.Location = New System.Drawing.Point(3, 3)
        Me.gpSchoolAdress.Name = "gpSchoolAdress"
        Me.gpSchoolAdress.Size = New System.Drawing.Size(532, 132)
        Me.gpSchoolAdress.TabIndex = 26
        Me.gpSchoolAdress.TabStop = False
        Me.gpSchoolAdress.Text = "School Address"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 103)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 17)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Address 4"
        '
        'txtAddress4
        '
        Me.txtAddress4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress4.Location = New System.Drawing.Point(83, 100)
        Me.txtAddress4.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddress4.MaxLength = 100
        Me.txtAddress4.Name = "txtAddress4"
        Me.txtAddress4.Size = New System.Drawing.Size(443, 23)
        Me.txtAddress4.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 76)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 17)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Address 3"
        '
        'txtAddress3
        '
        Me.txtAddress3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress3.Location = New System.Drawing.Point(83, 73)
        Me.txtAddress3.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddress3.MaxLength = 100
        Me.txtAddress3.Name = "txtAddress3"
        Me.txtAddress3.Size = New System.Drawing.Size(443, 23)
        Me.txtAddress3.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 49)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 17)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Address 2"
        '
        'txtAddress2
        '
        Me.txtAddress2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress2.Location = New System.Drawing.Point(83, 46)
        Me.txtAddress2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddress2.MaxLength = 100
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(443, 23)
        Me.txtAddress2.TabIndex = 1
        '
        'lblToolName
        '
        Me.lblToolName.AutoSize = True
        Me.lblToolName.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolName.Location = New System.Drawing.Point(9, 22)
        Me.lblToolName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblToolName.Name = "lblToolName"
        Me.lblToolName.Size = New System.Drawing.Size(72, 17)
        Me.lblToolName.TabIndex = 23
        Me.lblToolName.Text = "Address 1"
        '
        'txtAddress1
        '
        Me.txtAddress1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAddress1.Location = New System.Drawing.Point(83, 19)
        Me.txtAddress1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAddress1.MaxLength = 100
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(443, 23)
        Me.txtAddress1.TabIndex = 0
        '
        'chkShowSingleTermFor9And10
        '
        Me.chkShowSingleTermFor9And10.AutoSize = True
        Me.chkShowSingleTermFor9And10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowSingleTermFor9And10.Location = New System.Drawing.Point(13, 266)
        Me.chkShowSingleTermFor9And10.Name = "chkShowSingleTermFor9And10"
        Me.chkShowSingleTermFor9And10.Size = New System.Drawing.Size(223, 21)
        Me.chkShowSingleTermFor9And10.TabIndex = 30
        Me.chkShowSingleTermFor9And10.Text = "Show Single Term for 9 And 10"
        Me.chkShowSingleTermFor9And10.UseVisualStyleBackColor = True
        '
        'frmSystemSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(547, 565)
        Me.Controls.Add(Me.TabSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmSystemSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Settings"
        Me.TabSettings.ResumeLayout(False)
        Me.USATab.ResumeLayout(False)
        Me.USATab.PerformLayout()
        Me.gpbxpromotion.ResumeLayout(False)
        Me.gpbxpromotion.PerformLayout()
        Me.SchoolTab.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.pbxSignature, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.pbxCBSELogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.pbxSchoolLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpSchoolAdress.ResumeLayout(False)
        Me.gpSchoolAdress.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabSettings As System.Windows.Forms.TabControl
    Friend WithEvents USATab As System.Windows.Forms.TabPage
    Friend WithEvents SchoolTab As System.Windows.Forms.TabPage
    Friend WithEvents lblAbsent As System.Windows.Forms.Label
    Friend WithEvents txtAbsentLetter As System.Windows.Forms.TextBox
    Friend WithEvents gpSchoolAdress As System.Windows.Forms.GroupBox
    Friend WithEvents lblToolName As System.Windows.Forms.Label
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSignClear As System.Windows.Forms.Button
    Friend WithEvents btnSignLoad As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCBSEClear As System.Windows.Forms.Button
    Friend WithEvents btnCBSELoad As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSchoolClear As System.Windows.Forms.Button
    Friend WithEvents btnSchoolLoad As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAddress4 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAddress3 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents pbxSignature As System.Windows.Forms.PictureBox
    Friend WithEvents pbxCBSELogo As System.Windows.Forms.PictureBox
    Friend WithEvents pbxSchoolLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btnUSAClose As System.Windows.Forms.Button
    Friend WithEvents btnUSASave As System.Windows.Forms.Button
    Friend WithEvents gpbxpromotion As System.Windows.Forms.GroupBox
    Friend WithEvents txtminperExternal As System.Windows.Forms.TextBox
    Friend WithEvents txtminperInternal As System.Windows.Forms.TextBox
    Friend WithEvents lblminperExternal As System.Windows.Forms.Label
    Friend WithEvents lblminperInternal As System.Windows.Forms.Label
    Friend WithEvents chkDateReportCard As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowReamrksColum As System.Windows.Forms.CheckBox
    Friend WithEvents txtConvertTo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkTerminatedStudents As System.Windows.Forms.CheckBox
    Friend WithEvents chkPdf As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowSingleTermFor9And10 As System.Windows.Forms.CheckBox
End Class
