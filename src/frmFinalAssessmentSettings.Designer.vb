<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFinalAssessmentSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFinalAssessmentSettings))
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cboAssessmentType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCourse = New System.Windows.Forms.Label()
        Me.lblTerm = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboSubject = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpbxAssessment = New System.Windows.Forms.GroupBox()
        Me.chklistAssessments = New System.Windows.Forms.CheckedListBox()
        Me.gbxConvertFunction = New System.Windows.Forms.GroupBox()
        Me.grpDirectSumOrNot = New System.Windows.Forms.GroupBox()
        Me.rdbDirectSum = New System.Windows.Forms.RadioButton()
        Me.rdbSumAfterConvertMaxScore = New System.Windows.Forms.RadioButton()
        Me.txtAvgBest = New System.Windows.Forms.TextBox()
        Me.lblAvgBest = New System.Windows.Forms.Label()
        Me.rbtAvgofBest = New System.Windows.Forms.RadioButton()
        Me.rbtSumofBest = New System.Windows.Forms.RadioButton()
        Me.rbtSum = New System.Windows.Forms.RadioButton()
        Me.rbtBest = New System.Windows.Forms.RadioButton()
        Me.rbtAvg = New System.Windows.Forms.RadioButton()
        Me.txtSumofBEst = New System.Windows.Forms.TextBox()
        Me.lblSumBest = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PnlCustom = New System.Windows.Forms.Panel()
        Me.chkCustomSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnCustomCancel = New System.Windows.Forms.Button()
        Me.btnCustomOK = New System.Windows.Forms.Button()
        Me.lstCustom = New System.Windows.Forms.ListView()
        Me.LnklblFinalAssessment = New System.Windows.Forms.LinkLabel()
        Me.grpbxAssessment.SuspendLayout()
        Me.gbxConvertFunction.SuspendLayout()
        Me.grpDirectSumOrNot.SuspendLayout()
        Me.PnlCustom.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(261, 242)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(81, 30)
        Me.btnDelete.TabIndex = 14
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(182, 242)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 30)
        Me.btnSave.TabIndex = 13
        Me.btnSave.Text = "&Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(346, 242)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 30)
        Me.btnRefresh.TabIndex = 15
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(439, 242)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 30)
        Me.btnClose.TabIndex = 16
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Red
        Me.Label13.Location = New System.Drawing.Point(411, 44)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(14, 17)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "*"
        '
        'cboAssessmentType
        '
        Me.cboAssessmentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAssessmentType.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAssessmentType.FormattingEnabled = True
        Me.cboAssessmentType.Location = New System.Drawing.Point(451, 38)
        Me.cboAssessmentType.Name = "cboAssessmentType"
        Me.cboAssessmentType.Size = New System.Drawing.Size(221, 24)
        Me.cboAssessmentType.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(318, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 17)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Assessment Type"
        '
        'lblCourse
        '
        Me.lblCourse.AutoSize = True
        Me.lblCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourse.Location = New System.Drawing.Point(7, 13)
        Me.lblCourse.Name = "lblCourse"
        Me.lblCourse.Size = New System.Drawing.Size(53, 17)
        Me.lblCourse.TabIndex = 369
        Me.lblCourse.Text = "Course"
        '
        'lblTerm
        '
        Me.lblTerm.AutoSize = True
        Me.lblTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTerm.Location = New System.Drawing.Point(7, 42)
        Me.lblTerm.Name = "lblTerm"
        Me.lblTerm.Size = New System.Drawing.Size(41, 17)
        Me.lblTerm.TabIndex = 368
        Me.lblTerm.Text = "Term"
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(94, 9)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(120, 24)
        Me.cboCourse.TabIndex = 1
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(93, 38)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(120, 24)
        Me.cboTerm.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(80, 13)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 17)
        Me.Label10.TabIndex = 366
        Me.Label10.Text = "*"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(79, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 17)
        Me.Label1.TabIndex = 371
        Me.Label1.Text = "*"
        '
        'cboSubject
        '
        Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubject.FormattingEnabled = True
        Me.cboSubject.Location = New System.Drawing.Point(451, 9)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(221, 24)
        Me.cboSubject.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(318, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 17)
        Me.Label2.TabIndex = 373
        Me.Label2.Text = "Subject"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(436, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(14, 17)
        Me.Label4.TabIndex = 377
        Me.Label4.Text = "*"
        '
        'grpbxAssessment
        '
        Me.grpbxAssessment.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.grpbxAssessment.Controls.Add(Me.chklistAssessments)
        Me.grpbxAssessment.Controls.Add(Me.gbxConvertFunction)
        Me.grpbxAssessment.Controls.Add(Me.Label7)
        Me.grpbxAssessment.Controls.Add(Me.Label5)
        Me.grpbxAssessment.Controls.Add(Me.PnlCustom)
        Me.grpbxAssessment.Controls.Add(Me.Label4)
        Me.grpbxAssessment.Controls.Add(Me.Label2)
        Me.grpbxAssessment.Controls.Add(Me.cboSubject)
        Me.grpbxAssessment.Controls.Add(Me.Label1)
        Me.grpbxAssessment.Controls.Add(Me.Label10)
        Me.grpbxAssessment.Controls.Add(Me.cboTerm)
        Me.grpbxAssessment.Controls.Add(Me.cboCourse)
        Me.grpbxAssessment.Controls.Add(Me.lblTerm)
        Me.grpbxAssessment.Controls.Add(Me.lblCourse)
        Me.grpbxAssessment.Controls.Add(Me.Label3)
        Me.grpbxAssessment.Controls.Add(Me.cboAssessmentType)
        Me.grpbxAssessment.Controls.Add(Me.Label13)
        Me.grpbxAssessment.Location = New System.Drawing.Point(1, -2)
        Me.grpbxAssessment.Name = "grpbxAssessment"
        Me.grpbxAssessment.Size = New System.Drawing.Size(674, 240)
        Me.grpbxAssessment.TabIndex = 372
        Me.grpbxAssessment.TabStop = False
        '
        'chklistAssessments
        '
        Me.chklistAssessments.CheckOnClick = True
        Me.chklistAssessments.FormattingEnabled = True
        Me.chklistAssessments.Location = New System.Drawing.Point(94, 81)
        Me.chklistAssessments.Name = "chklistAssessments"
        Me.chklistAssessments.Size = New System.Drawing.Size(221, 154)
        Me.chklistAssessments.TabIndex = 5
        '
        'gbxConvertFunction
        '
        Me.gbxConvertFunction.Controls.Add(Me.grpDirectSumOrNot)
        Me.gbxConvertFunction.Controls.Add(Me.txtAvgBest)
        Me.gbxConvertFunction.Controls.Add(Me.lblAvgBest)
        Me.gbxConvertFunction.Controls.Add(Me.rbtAvgofBest)
        Me.gbxConvertFunction.Controls.Add(Me.rbtSumofBest)
        Me.gbxConvertFunction.Controls.Add(Me.rbtSum)
        Me.gbxConvertFunction.Controls.Add(Me.rbtBest)
        Me.gbxConvertFunction.Controls.Add(Me.rbtAvg)
        Me.gbxConvertFunction.Controls.Add(Me.txtSumofBEst)
        Me.gbxConvertFunction.Controls.Add(Me.lblSumBest)
        Me.gbxConvertFunction.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxConvertFunction.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.gbxConvertFunction.Location = New System.Drawing.Point(322, 75)
        Me.gbxConvertFunction.Name = "gbxConvertFunction"
        Me.gbxConvertFunction.Size = New System.Drawing.Size(343, 156)
        Me.gbxConvertFunction.TabIndex = 6
        Me.gbxConvertFunction.TabStop = False
        Me.gbxConvertFunction.Text = "Convert"
        '
        'grpDirectSumOrNot
        '
        Me.grpDirectSumOrNot.Controls.Add(Me.rdbDirectSum)
        Me.grpDirectSumOrNot.Controls.Add(Me.rdbSumAfterConvertMaxScore)
        Me.grpDirectSumOrNot.Location = New System.Drawing.Point(129, 10)
        Me.grpDirectSumOrNot.Name = "grpDirectSumOrNot"
        Me.grpDirectSumOrNot.Size = New System.Drawing.Size(208, 79)
        Me.grpDirectSumOrNot.TabIndex = 16
        Me.grpDirectSumOrNot.TabStop = False
        '
        'rdbDirectSum
        '
        Me.rdbDirectSum.AutoSize = True
        Me.rdbDirectSum.ForeColor = System.Drawing.Color.Black
        Me.rdbDirectSum.Location = New System.Drawing.Point(8, 54)
        Me.rdbDirectSum.Name = "rdbDirectSum"
        Me.rdbDirectSum.Size = New System.Drawing.Size(95, 21)
        Me.rdbDirectSum.TabIndex = 17
        Me.rdbDirectSum.TabStop = True
        Me.rdbDirectSum.Text = "Direct Sum"
        Me.rdbDirectSum.UseVisualStyleBackColor = True
        '
        'rdbSumAfterConvertMaxScore
        '
        Me.rdbSumAfterConvertMaxScore.AutoSize = True
        Me.rdbSumAfterConvertMaxScore.ForeColor = System.Drawing.Color.Black
        Me.rdbSumAfterConvertMaxScore.Location = New System.Drawing.Point(7, 12)
        Me.rdbSumAfterConvertMaxScore.Name = "rdbSumAfterConvertMaxScore"
        Me.rdbSumAfterConvertMaxScore.Size = New System.Drawing.Size(172, 38)
        Me.rdbSumAfterConvertMaxScore.TabIndex = 16
        Me.rdbSumAfterConvertMaxScore.TabStop = True
        Me.rdbSumAfterConvertMaxScore.Text = "Sum after converting " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to the same max. score"
        Me.rdbSumAfterConvertMaxScore.UseVisualStyleBackColor = True
        '
        'txtAvgBest
        '
        Me.txtAvgBest.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAvgBest.Location = New System.Drawing.Point(130, 128)
        Me.txtAvgBest.MaxLength = 2
        Me.txtAvgBest.Name = "txtAvgBest"
        Me.txtAvgBest.Size = New System.Drawing.Size(50, 23)
        Me.txtAvgBest.TabIndex = 12
        Me.txtAvgBest.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblAvgBest
        '
        Me.lblAvgBest.AutoSize = True
        Me.lblAvgBest.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAvgBest.ForeColor = System.Drawing.Color.Red
        Me.lblAvgBest.Location = New System.Drawing.Point(115, 131)
        Me.lblAvgBest.Name = "lblAvgBest"
        Me.lblAvgBest.Size = New System.Drawing.Size(14, 17)
        Me.lblAvgBest.TabIndex = 13
        Me.lblAvgBest.Text = "*"
        '
        'rbtAvgofBest
        '
        Me.rbtAvgofBest.AutoSize = True
        Me.rbtAvgofBest.ForeColor = System.Drawing.Color.Black
        Me.rbtAvgofBest.Location = New System.Drawing.Point(6, 127)
        Me.rbtAvgofBest.Name = "rbtAvgofBest"
        Me.rbtAvgofBest.Size = New System.Drawing.Size(98, 21)
        Me.rbtAvgofBest.TabIndex = 11
        Me.rbtAvgofBest.TabStop = True
        Me.rbtAvgofBest.Text = "Avg of Best"
        Me.rbtAvgofBest.UseVisualStyleBackColor = True
        '
        'rbtSumofBest
        '
        Me.rbtSumofBest.AutoSize = True
        Me.rbtSumofBest.ForeColor = System.Drawing.Color.Black
        Me.rbtSumofBest.Location = New System.Drawing.Point(6, 100)
        Me.rbtSumofBest.Name = "rbtSumofBest"
        Me.rbtSumofBest.Size = New System.Drawing.Size(102, 21)
        Me.rbtSumofBest.TabIndex = 9
        Me.rbtSumofBest.TabStop = True
        Me.rbtSumofBest.Text = "Sum of Best"
        Me.rbtSumofBest.UseVisualStyleBackColor = True
        '
        'rbtSum
        '
        Me.rbtSum.AutoSize = True
        Me.rbtSum.ForeColor = System.Drawing.Color.Black
        Me.rbtSum.Location = New System.Drawing.Point(6, 73)
        Me.rbtSum.Name = "rbtSum"
        Me.rbtSum.Size = New System.Drawing.Size(54, 21)
        Me.rbtSum.TabIndex = 8
        Me.rbtSum.TabStop = True
        Me.rbtSum.Text = "Sum"
        Me.rbtSum.UseVisualStyleBackColor = True
        '
        'rbtBest
        '
        Me.rbtBest.AutoSize = True
        Me.rbtBest.ForeColor = System.Drawing.Color.Black
        Me.rbtBest.Location = New System.Drawing.Point(6, 22)
        Me.rbtBest.Name = "rbtBest"
        Me.rbtBest.Size = New System.Drawing.Size(54, 21)
        Me.rbtBest.TabIndex = 6
        Me.rbtBest.TabStop = True
        Me.rbtBest.Text = "Best"
        Me.rbtBest.UseVisualStyleBackColor = True
        '
        'rbtAvg
        '
        Me.rbtAvg.AutoSize = True
        Me.rbtAvg.ForeColor = System.Drawing.Color.Black
        Me.rbtAvg.Location = New System.Drawing.Point(6, 46)
        Me.rbtAvg.Name = "rbtAvg"
        Me.rbtAvg.Size = New System.Drawing.Size(79, 21)
        Me.rbtAvg.TabIndex = 7
        Me.rbtAvg.TabStop = True
        Me.rbtAvg.Text = "Average"
        Me.rbtAvg.UseVisualStyleBackColor = True
        '
        'txtSumofBEst
        '
        Me.txtSumofBEst.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSumofBEst.Location = New System.Drawing.Point(130, 103)
        Me.txtSumofBEst.MaxLength = 2
        Me.txtSumofBEst.Name = "txtSumofBEst"
        Me.txtSumofBEst.Size = New System.Drawing.Size(50, 23)
        Me.txtSumofBEst.TabIndex = 10
        Me.txtSumofBEst.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSumBest
        '
        Me.lblSumBest.AutoSize = True
        Me.lblSumBest.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSumBest.ForeColor = System.Drawing.Color.Red
        Me.lblSumBest.Location = New System.Drawing.Point(115, 104)
        Me.lblSumBest.Name = "lblSumBest"
        Me.lblSumBest.Size = New System.Drawing.Size(14, 17)
        Me.lblSumBest.TabIndex = 0
        Me.lblSumBest.Text = "*"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 17)
        Me.Label7.TabIndex = 380
        Me.Label7.Text = "Assessment"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(658, 13)
        Me.Label5.TabIndex = 379
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'PnlCustom
        '
        Me.PnlCustom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.PnlCustom.Controls.Add(Me.chkCustomSelectAll)
        Me.PnlCustom.Controls.Add(Me.btnCustomCancel)
        Me.PnlCustom.Controls.Add(Me.btnCustomOK)
        Me.PnlCustom.Controls.Add(Me.lstCustom)
        Me.PnlCustom.Location = New System.Drawing.Point(454, 9)
        Me.PnlCustom.Name = "PnlCustom"
        Me.PnlCustom.Size = New System.Drawing.Size(216, 190)
        Me.PnlCustom.TabIndex = 378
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
        'btnCustomCancel
        '
        Me.btnCustomCancel.BackColor = System.Drawing.Color.GhostWhite
        Me.btnCustomCancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustomCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnCustomCancel.Image = CType(resources.GetObject("btnCustomCancel.Image"), System.Drawing.Image)
        Me.btnCustomCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCustomCancel.Location = New System.Drawing.Point(139, 159)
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
        Me.btnCustomOK.Location = New System.Drawing.Point(82, 159)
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
        Me.lstCustom.Location = New System.Drawing.Point(3, 4)
        Me.lstCustom.Name = "lstCustom"
        Me.lstCustom.Size = New System.Drawing.Size(210, 136)
        Me.lstCustom.TabIndex = 0
        Me.lstCustom.UseCompatibleStateImageBehavior = False
        '
        'LnklblFinalAssessment
        '
        Me.LnklblFinalAssessment.AutoSize = True
        Me.LnklblFinalAssessment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LnklblFinalAssessment.Location = New System.Drawing.Point(560, 256)
        Me.LnklblFinalAssessment.Name = "LnklblFinalAssessment"
        Me.LnklblFinalAssessment.Size = New System.Drawing.Size(82, 16)
        Me.LnklblFinalAssessment.TabIndex = 17
        Me.LnklblFinalAssessment.TabStop = True
        Me.LnklblFinalAssessment.Text = "View Details"
        '
        'frmFinalAssessmentSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(676, 276)
        Me.Controls.Add(Me.LnklblFinalAssessment)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpbxAssessment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmFinalAssessmentSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUTERMLYCONVERSIONSETTINGS"
        Me.Text = "Termly Conversion Settings"
        Me.grpbxAssessment.ResumeLayout(False)
        Me.grpbxAssessment.PerformLayout()
        Me.gbxConvertFunction.ResumeLayout(False)
        Me.gbxConvertFunction.PerformLayout()
        Me.grpDirectSumOrNot.ResumeLayout(False)
        Me.grpDirectSumOrNot.PerformLayout()
        Me.PnlCustom.ResumeLayout(False)
        Me.PnlCustom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label13 As Label
    Friend WithEvents cboAssessmentType As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents lblCourse As Label
    Friend WithEvents lblTerm As Label
    Friend WithEvents cboCourse As ComboBox
    Friend WithEvents cboTerm As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents grpbxAssessment As GroupBox
    Friend WithEvents PnlCustom As Panel
    Friend WithEvents chkCustomSelectAll As CheckBox
    Friend WithEvents btnCustomCancel As Button
    Friend WithEvents btnCustomOK As Button
    Friend WithEvents lstCustom As ListView
    Friend WithEvents Label5 As Label
    Friend WithEvents chklistAssessments As CheckedListBox
    Friend WithEvents gbxConvertFunction As GroupBox
    Friend WithEvents lblAvgBest As Label
    Friend WithEvents rbtAvgofBest As RadioButton
    Friend WithEvents rbtSumofBest As RadioButton
    Friend WithEvents rbtSum As RadioButton
    Friend WithEvents rbtBest As RadioButton
    Friend WithEvents rbtAvg As RadioButton
    Friend WithEvents txtSumofBEst As TextBox
    Friend WithEvents lblSumBest As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents LnklblFinalAssessment As LinkLabel
    Friend WithEvents txtAvgBest As TextBox
    Friend WithEvents grpDirectSumOrNot As GroupBox
    Friend WithEvents rdbDirectSum As RadioButton
    Friend WithEvents rdbSumAfterConvertMaxScore As RadioButton
End Class
