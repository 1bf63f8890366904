Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRankGeneration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every control field is Nothing until InitializeComponent runs, so no control may be touched
    ''' before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only when disposing is True, never on the finalizer
            ' path. The container stays Nothing if no designer component needed one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base form is disposed in Finally so its window handle is still released if
            ' disposing the components throws.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRankGeneration))
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CboDivison = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbnAssess = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rbnTerm = New System.Windows.Forms.RadioButton()
        Me.rbnPeriAssess = New System.Windows.Forms.RadioButton()
        Me.CboAssessType = New System.Windows.Forms.ComboBox()
        Me.lblAssess = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.gbConversion = New System.Windows.Forms.GroupBox()
        Me.lblStar = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.pgbRank = New System.Windows.Forms.ProgressBar()
        Me.GroupBox6.SuspendLayout()
        Me.gbConversion.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboTerm
        '
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTerm.FormattingEnabled = True
        Me.cboTerm.Location = New System.Drawing.Point(401, 75)
        Me.cboTerm.MaxDropDownItems = 20
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(159, 24)
        Me.cboTerm.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(217, 83)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 54
        Me.Label12.Text = "Term"
        '
        'CboDivison
        '
        Me.CboDivison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDivison.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboDivison.FormattingEnabled = True
        Me.CboDivison.Location = New System.Drawing.Point(401, 45)
        Me.CboDivison.Name = "CboDivison"
        Me.CboDivison.Size = New System.Drawing.Size(159, 24)
        Me.CboDivison.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(217, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Division"
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(401, 14)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(159, 24)
        Me.cboCourse.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(217, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Course"
        '
        'rbnAssess
        '
        Me.rbnAssess.AutoSize = True
        Me.rbnAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnAssess.Location = New System.Drawing.Point(14, 23)
        Me.rbnAssess.Name = "rbnAssess"
        Me.rbnAssess.Size = New System.Drawing.Size(100, 20)
        Me.rbnAssess.TabIndex = 1
        Me.rbnAssess.TabStop = True
        Me.rbnAssess.Text = "Assessment"
        Me.rbnAssess.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(6, -1)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(44, 16)
        Me.Label14.TabIndex = 48
        Me.Label14.Text = "Rank"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'rbnTerm
        '
        Me.rbnTerm.AutoSize = True
        Me.rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnTerm.Location = New System.Drawing.Point(14, 83)
        Me.rbnTerm.Name = "rbnTerm"
        Me.rbnTerm.Size = New System.Drawing.Size(58, 20)
        Me.rbnTerm.TabIndex = 1
        Me.rbnTerm.TabStop = True
        Me.rbnTerm.Text = "Term"
        Me.rbnTerm.UseVisualStyleBackColor = True
        '
        'rbnPeriAssess
        '
        Me.rbnPeriAssess.AutoSize = True
        Me.rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnPeriAssess.Location = New System.Drawing.Point(14, 54)
        Me.rbnPeriAssess.Name = "rbnPeriAssess"
        Me.rbnPeriAssess.Size = New System.Drawing.Size(153, 20)
        Me.rbnPeriAssess.TabIndex = 1
        Me.rbnPeriAssess.TabStop = True
        Me.rbnPeriAssess.Text = "Periodic Assessment"
        Me.rbnPeriAssess.UseVisualStyleBackColor = True
        '
        'CboAssessType
        '
        Me.CboAssessType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAssessType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboAssessType.FormattingEnabled = True
        Me.CboAssessType.Location = New System.Drawing.Point(401, 105)
        Me.CboAssessType.Name = "CboAssessType"
        Me.CboAssessType.Size = New System.Drawing.Size(246, 24)
        Me.CboAssessType.TabIndex = 5
        '
        'lblAssess
        '
        Me.lblAssess.AutoSize = True
        Me.lblAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssess.Location = New System.Drawing.Point(217, 112)
        Me.lblAssess.Name = "lblAssess"
        Me.lblAssess.Size = New System.Drawing.Size(175, 16)
        Me.lblAssess.TabIndex = 55
        Me.lblAssess.Text = "Periodic Assessment Group"
        Me.lblAssess.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbnAssess)
        Me.GroupBox6.Controls.Add(Me.rbnTerm)
        Me.GroupBox6.Controls.Add(Me.rbnPeriAssess)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(195, 116)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        '
        'gbConversion
        '
        Me.gbConversion.Controls.Add(Me.lblStar)
        Me.gbConversion.Controls.Add(Me.Label3)
        Me.gbConversion.Controls.Add(Me.Label9)
        Me.gbConversion.Controls.Add(Me.CboDivison)
        Me.gbConversion.Controls.Add(Me.cboTerm)
        Me.gbConversion.Controls.Add(Me.CboAssessType)
        Me.gbConversion.Controls.Add(Me.lblAssess)
        Me.gbConversion.Controls.Add(Me.GroupBox6)
        Me.gbConversion.Controls.Add(Me.Label12)
        Me.gbConversion.Controls.Add(Me.Label1)
        Me.gbConversion.Controls.Add(Me.cboCourse)
        Me.gbConversion.Controls.Add(Me.Label2)
        Me.gbConversion.Location = New System.Drawing.Point(12, -1)
        Me.gbConversion.Name = "gbConversion"
        Me.gbConversion.Size = New System.Drawing.Size(653, 137)
        Me.gbConversion.TabIndex = 0
        Me.gbConversion.TabStop = False
        '
        'lblStar
        '
        Me.lblStar.AutoSize = True
        Me.lblStar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStar.ForeColor = System.Drawing.Color.Red
        Me.lblStar.Location = New System.Drawing.Point(386, 112)
        Me.lblStar.Name = "lblStar"
        Me.lblStar.Size = New System.Drawing.Size(13, 17)
        Me.lblStar.TabIndex = 382
        Me.lblStar.Text = "*"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(386, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 17)
        Me.Label3.TabIndex = 382
        Me.Label3.Text = "*"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(386, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(13, 17)
        Me.Label9.TabIndex = 382
        Me.Label9.Text = "*"
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnDelete.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(406, 143)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(82, 30)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(588, 143)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "&Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnGenerate
        '
        Me.btnGenerate.BackColor = System.Drawing.Color.GhostWhite
        Me.btnGenerate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnGenerate.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGenerate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnGenerate.Image = CType(resources.GetObject("btnGenerate.Image"), System.Drawing.Image)
        Me.btnGenerate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGenerate.Location = New System.Drawing.Point(243, 144)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(157, 28)
        Me.btnGenerate.TabIndex = 6
        Me.btnGenerate.Text = "&Generate && Save"
        Me.btnGenerate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGenerate.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.GhostWhite
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.Location = New System.Drawing.Point(494, 144)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 28)
        Me.btnRefresh.TabIndex = 8
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'pgbRank
        '
        Me.pgbRank.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(43, Byte), Integer))
        Me.pgbRank.Location = New System.Drawing.Point(20, 146)
        Me.pgbRank.Name = "pgbRank"
        Me.pgbRank.Size = New System.Drawing.Size(195, 23)
        Me.pgbRank.TabIndex = 0
        '
        'frmRankGeneration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(671, 180)
        Me.Controls.Add(Me.pgbRank)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.gbConversion)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnGenerate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmRankGeneration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rank Generation"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.gbConversion.ResumeLayout(False)
        Me.gbConversion.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Handles clauses bind to these WithEvents fields by name, so renaming one in code alone
    ''' unhooks its event handlers.
    ''' </summary>
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CboDivison As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' rbnAssess, rbnPeriAssess and rbnTerm all sit in GroupBox6, so WinForms treats them as one
    ''' exclusive set: checking one unchecks the other two.
    ''' </summary>
    Friend WithEvents rbnAssess As System.Windows.Forms.RadioButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents rbnTerm As System.Windows.Forms.RadioButton
    Friend WithEvents rbnPeriAssess As System.Windows.Forms.RadioButton
    Friend WithEvents CboAssessType As System.Windows.Forms.ComboBox
    Friend WithEvents lblAssess As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' gbConversion contains GroupBox6 and every combo box and label above the buttons, so
    ''' disabling or hiding it affects all of them at once, while the four buttons and pgbRank sit
    ''' directly on the form and are left as they are.
    ''' </summary>
    Friend WithEvents gbConversion As System.Windows.Forms.GroupBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnGenerate As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents pgbRank As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' Label9, Label3 and lblStar are red asterisks at x 386 beside cboCourse, cboTerm and
    ''' CboAssessType respectively, matched by their y positions 17, 85 and 112 against the combos
    ''' at 14, 75 and 105; CboDivison has no asterisk.
    ''' </summary>
    Friend WithEvents Label9 As Label
    Friend WithEvents lblStar As Label
    Friend WithEvents Label3 As Label

    ''' <summary>
    ''' Dim at class level makes these Private fields of the form, shared by every method of the
    ''' partial class; each DataTable declared with New exists, empty, from construction.
    ''' </summary>
    Dim dtPromotionSetting As New DataTable
    Dim strPromotionSetting As String
    Dim promotionSettingId As Integer
    Dim dtRank As New DataTable
    Dim dtDivision As New DataTable
    Dim dtGrade As New DataTable
    Dim schoolMinPer As Integer
    ''' <summary>
    ''' Unlike the tables above, this one has no New, so it holds Nothing until assigned and must be
    ''' checked before use.
    ''' </summary>
    Dim dtGradeDetails_Scholastic As DataTable
    ''' <summary>
    ''' This text matches the form's Text set in InitializeComponent. Changing one does not update
    ''' the other.
    ''' </summary>
    Dim cnstFormCaption As String = "Rank Generation"
    ''' <summary>
    ''' These flags start False for every new form instance and keep whatever value a method last
    ''' gave them for the form's lifetime.
    ''' </summary>
    Dim newTabulation As Boolean = False
    Dim containsPT_NB_SE As Boolean = False
    Dim containsPPt_MA_PF_SE As Boolean = False
    Dim promotionMethodId As Integer
    Dim termRankListId As Long
    Dim AvoidAdmnNo As String = ""
    Dim dtSubject As New DataTable
End Class
