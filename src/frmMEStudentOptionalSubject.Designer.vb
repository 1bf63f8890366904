<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMEStudentOptionalSubject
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMEStudentOptionalSubject))
        Me.gbStudOptSub = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnPopupChangeOption = New System.Windows.Forms.Button()
        Me.cboChangeOption = New System.Windows.Forms.ComboBox()
        Me.btnPopupStudent = New System.Windows.Forms.Button()
        Me.txtStudent = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnPopupOption = New System.Windows.Forms.Button()
        Me.btnPopupOptSub = New System.Windows.Forms.Button()
        Me.cboOption = New System.Windows.Forms.ComboBox()
        Me.cboOptSub = New System.Windows.Forms.ComboBox()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.gbStudOptSub.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbStudOptSub
        '
        Me.gbStudOptSub.Controls.Add(Me.Label12)
        Me.gbStudOptSub.Controls.Add(Me.Label11)
        Me.gbStudOptSub.Controls.Add(Me.Label10)
        Me.gbStudOptSub.Controls.Add(Me.Label8)
        Me.gbStudOptSub.Controls.Add(Me.btnPopupChangeOption)
        Me.gbStudOptSub.Controls.Add(Me.cboChangeOption)
        Me.gbStudOptSub.Controls.Add(Me.btnPopupStudent)
        Me.gbStudOptSub.Controls.Add(Me.txtStudent)
        Me.gbStudOptSub.Controls.Add(Me.Label5)
        Me.gbStudOptSub.Controls.Add(Me.Label9)
        Me.gbStudOptSub.Controls.Add(Me.Label7)
        Me.gbStudOptSub.Controls.Add(Me.Label6)
        Me.gbStudOptSub.Controls.Add(Me.Label4)
        Me.gbStudOptSub.Controls.Add(Me.btnPopupOption)
        Me.gbStudOptSub.Controls.Add(Me.btnPopupOptSub)
        Me.gbStudOptSub.Controls.Add(Me.cboOption)
        Me.gbStudOptSub.Controls.Add(Me.cboOptSub)
        Me.gbStudOptSub.Controls.Add(Me.cboDivision)
        Me.gbStudOptSub.Controls.Add(Me.cboCourse)
        Me.gbStudOptSub.Controls.Add(Me.Label3)
        Me.gbStudOptSub.Controls.Add(Me.Label2)
        Me.gbStudOptSub.Controls.Add(Me.Label1)
        Me.gbStudOptSub.Location = New System.Drawing.Point(1, -5)
        Me.gbStudOptSub.Name = "gbStudOptSub"
        Me.gbStudOptSub.Size = New System.Drawing.Size(911, 101)
        Me.gbStudOptSub.TabIndex = 1
        Me.gbStudOptSub.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Red
        Me.Label12.Location = New System.Drawing.Point(122, 43)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(13, 17)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "*"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(442, 74)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(115, 16)
        Me.Label11.TabIndex = 63
        Me.Label11.Text = "To Option Subject"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(442, 19)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(129, 16)
        Me.Label10.TabIndex = 62
        Me.Label10.Text = "From Option Subject"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(620, 74)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(13, 17)
        Me.Label8.TabIndex = 61
        Me.Label8.Text = "*"
        '
        'btnPopupChangeOption
        '
        Me.btnPopupChangeOption.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPopupChangeOption.Image = CType(resources.GetObject("btnPopupChangeOption.Image"), System.Drawing.Image)
        Me.btnPopupChangeOption.Location = New System.Drawing.Point(874, 71)
        Me.btnPopupChangeOption.Name = "btnPopupChangeOption"
        Me.btnPopupChangeOption.Size = New System.Drawing.Size(30, 22)
        Me.btnPopupChangeOption.TabIndex = 0
        Me.btnPopupChangeOption.TabStop = False
        Me.btnPopupChangeOption.UseVisualStyleBackColor = False
        Me.btnPopupChangeOption.Visible = False
        '
        'cboChangeOption
        '
        Me.cboChangeOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChangeOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboChangeOption.FormattingEnabled = True
        Me.cboChangeOption.Location = New System.Drawing.Point(635, 70)
        Me.cboChangeOption.Name = "cboChangeOption"
        Me.cboChangeOption.Size = New System.Drawing.Size(233, 24)
        Me.cboChangeOption.TabIndex = 6
        '
        'btnPopupStudent
        '
        Me.btnPopupStudent.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPopupStudent.Image = CType(resources.GetObject("btnPopupStudent.Image"), System.Drawing.Image)
        Me.btnPopupStudent.Location = New System.Drawing.Point(874, 43)
        Me.btnPopupStudent.Name = "btnPopupStudent"
        Me.btnPopupStudent.Size = New System.Drawing.Size(30, 22)
        Me.btnPopupStudent.TabIndex = 5
        Me.btnPopupStudent.UseVisualStyleBackColor = False
        '
        'txtStudent
        '
        Me.txtStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.txtStudent.Location = New System.Drawing.Point(635, 43)
        Me.txtStudent.Name = "txtStudent"
        Me.txtStudent.ReadOnly = True
        Me.txtStudent.Size = New System.Drawing.Size(233, 23)
        Me.txtStudent.TabIndex = 56
        Me.txtStudent.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(619, 46)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(14, 17)
        Me.Label5.TabIndex = 55
        Me.Label5.Text = "*"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(442, 46)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 16)
        Me.Label9.TabIndex = 54
        Me.Label9.Text = "Student"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(620, 19)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(13, 17)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "*"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(122, 75)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(13, 17)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "*"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(122, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "*"
        '
        'btnPopupOption
        '
        Me.btnPopupOption.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPopupOption.Image = CType(resources.GetObject("btnPopupOption.Image"), System.Drawing.Image)
        Me.btnPopupOption.Location = New System.Drawing.Point(874, 16)
        Me.btnPopupOption.Name = "btnPopupOption"
        Me.btnPopupOption.Size = New System.Drawing.Size(30, 22)
        Me.btnPopupOption.TabIndex = 0
        Me.btnPopupOption.TabStop = False
        Me.btnPopupOption.UseVisualStyleBackColor = False
        Me.btnPopupOption.Visible = False
        '
        'btnPopupOptSub
        '
        Me.btnPopupOptSub.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPopupOptSub.Image = CType(resources.GetObject("btnPopupOptSub.Image"), System.Drawing.Image)
        Me.btnPopupOptSub.Location = New System.Drawing.Point(376, 72)
        Me.btnPopupOptSub.Name = "btnPopupOptSub"
        Me.btnPopupOptSub.Size = New System.Drawing.Size(30, 22)
        Me.btnPopupOptSub.TabIndex = 0
        Me.btnPopupOptSub.TabStop = False
        Me.btnPopupOptSub.UseVisualStyleBackColor = False
        Me.btnPopupOptSub.Visible = False
        '
        'cboOption
        '
        Me.cboOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboOption.FormattingEnabled = True
        Me.cboOption.Location = New System.Drawing.Point(635, 15)
        Me.cboOption.Name = "cboOption"
        Me.cboOption.Size = New System.Drawing.Size(233, 24)
        Me.cboOption.TabIndex = 4
        '
        'cboOptSub
        '
        Me.cboOptSub.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOptSub.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboOptSub.FormattingEnabled = True
        Me.cboOptSub.Location = New System.Drawing.Point(137, 71)
        Me.cboOptSub.Name = "cboOptSub"
        Me.cboOptSub.Size = New System.Drawing.Size(233, 24)
        Me.cboOptSub.TabIndex = 3
        '
        'cboDivision
        '
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDivision.FormattingEnabled = True
        Me.cboDivision.Location = New System.Drawing.Point(137, 43)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(121, 24)
        Me.cboDivision.TabIndex = 2
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(137, 15)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(121, 24)
        Me.cboCourse.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Optional Subject"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Division"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(505, 102)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(77, 30)
        Me.btnClose.TabIndex = 9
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
        Me.btnRefresh.Location = New System.Drawing.Point(409, 102)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(92, 30)
        Me.btnRefresh.TabIndex = 8
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSave.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSave.Location = New System.Drawing.Point(330, 102)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 30)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "&Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'frmMEStudentOptionalSubject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(913, 136)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gbStudOptSub)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMEStudentOptionalSubject"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Student Option Subject"
        Me.gbStudOptSub.ResumeLayout(False)
        Me.gbStudOptSub.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbStudOptSub As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboOption As System.Windows.Forms.ComboBox
    Friend WithEvents cboOptSub As System.Windows.Forms.ComboBox
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboChangeOption As System.Windows.Forms.ComboBox
    Friend WithEvents btnPopupStudent As System.Windows.Forms.Button
    Friend WithEvents txtStudent As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnPopupChangeOption As System.Windows.Forms.Button
    Friend WithEvents btnPopupOption As System.Windows.Forms.Button
    Friend WithEvents btnPopupOptSub As System.Windows.Forms.Button
End Class
