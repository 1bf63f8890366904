<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmStudentOptionalSubject
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStudentOptionalSubject))
        Me.gbStudOptSub = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnPopupOption = New System.Windows.Forms.Button()
        Me.btnPopupOptSub = New System.Windows.Forms.Button()
        Me.cboOption = New System.Windows.Forms.ComboBox()
        Me.cboOptSub = New System.Windows.Forms.ComboBox()
        Me.cboDivision = New System.Windows.Forms.ComboBox()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.lblOptionSubject = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnSaveAll = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnDeleteAll = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.lvStudNotSetOption = New System.Windows.Forms.ListView()
        Me.lvStudSetOption = New System.Windows.Forms.ListView()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnChange = New System.Windows.Forms.Button()
        Me.gbStudOptSub.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbStudOptSub
        '
        Me.gbStudOptSub.Controls.Add(Me.Label7)
        Me.gbStudOptSub.Controls.Add(Me.Label6)
        Me.gbStudOptSub.Controls.Add(Me.Label4)
        Me.gbStudOptSub.Controls.Add(Me.btnPopupOption)
        Me.gbStudOptSub.Controls.Add(Me.btnPopupOptSub)
        Me.gbStudOptSub.Controls.Add(Me.cboOption)
        Me.gbStudOptSub.Controls.Add(Me.cboOptSub)
        Me.gbStudOptSub.Controls.Add(Me.cboDivision)
        Me.gbStudOptSub.Controls.Add(Me.cboCourse)
        Me.gbStudOptSub.Controls.Add(Me.lblOptionSubject)
        Me.gbStudOptSub.Controls.Add(Me.Label3)
        Me.gbStudOptSub.Controls.Add(Me.Label2)
        Me.gbStudOptSub.Controls.Add(Me.Label1)
        Me.gbStudOptSub.Location = New System.Drawing.Point(1, -5)
        Me.gbStudOptSub.Name = "gbStudOptSub"
        Me.gbStudOptSub.Size = New System.Drawing.Size(671, 69)
        Me.gbStudOptSub.TabIndex = 0
        Me.gbStudOptSub.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(374, 43)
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
        Me.Label6.Location = New System.Drawing.Point(374, 14)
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
        Me.Label4.Location = New System.Drawing.Point(59, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "*"
        '
        'btnPopupOption
        '
        Me.btnPopupOption.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPopupOption.Image = CType(resources.GetObject("btnPopupOption.Image"), System.Drawing.Image)
        Me.btnPopupOption.Location = New System.Drawing.Point(628, 40)
        Me.btnPopupOption.Name = "btnPopupOption"
        Me.btnPopupOption.Size = New System.Drawing.Size(30, 22)
        Me.btnPopupOption.TabIndex = 6
        Me.btnPopupOption.UseVisualStyleBackColor = False
        '
        'btnPopupOptSub
        '
        Me.btnPopupOptSub.BackColor = System.Drawing.Color.GhostWhite
        Me.btnPopupOptSub.Image = CType(resources.GetObject("btnPopupOptSub.Image"), System.Drawing.Image)
        Me.btnPopupOptSub.Location = New System.Drawing.Point(628, 10)
        Me.btnPopupOptSub.Name = "btnPopupOptSub"
        Me.btnPopupOptSub.Size = New System.Drawing.Size(30, 22)
        Me.btnPopupOptSub.TabIndex = 4
        Me.btnPopupOptSub.UseVisualStyleBackColor = False
        '
        'cboOption
        '
        Me.cboOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboOption.FormattingEnabled = True
        Me.cboOption.Location = New System.Drawing.Point(389, 39)
        Me.cboOption.Name = "cboOption"
        Me.cboOption.Size = New System.Drawing.Size(233, 24)
        Me.cboOption.TabIndex = 5
        '
        'cboOptSub
        '
        Me.cboOptSub.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOptSub.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboOptSub.FormattingEnabled = True
        Me.cboOptSub.Location = New System.Drawing.Point(389, 10)
        Me.cboOptSub.Name = "cboOptSub"
        Me.cboOptSub.Size = New System.Drawing.Size(233, 24)
        Me.cboOptSub.TabIndex = 3
        '
        'cboDivision
        '
        Me.cboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDivision.FormattingEnabled = True
        Me.cboDivision.Location = New System.Drawing.Point(74, 39)
        Me.cboDivision.Name = "cboDivision"
        Me.cboDivision.Size = New System.Drawing.Size(121, 24)
        Me.cboDivision.TabIndex = 2
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourse.FormattingEnabled = True
        Me.cboCourse.Location = New System.Drawing.Point(74, 11)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(121, 24)
        Me.cboCourse.TabIndex = 1
        '
        'lblOptionSubject
        '
        Me.lblOptionSubject.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptionSubject.Location = New System.Drawing.Point(199, 37)
        Me.lblOptionSubject.Name = "lblOptionSubject"
        Me.lblOptionSubject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOptionSubject.Size = New System.Drawing.Size(173, 22)
        Me.lblOptionSubject.TabIndex = 3
        Me.lblOptionSubject.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(266, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Optional Subject"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Division"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Course"
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSave.Location = New System.Drawing.Point(317, 194)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(41, 23)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = ">"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnSaveAll
        '
        Me.btnSaveAll.BackColor = System.Drawing.Color.GhostWhite
        Me.btnSaveAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnSaveAll.Location = New System.Drawing.Point(317, 223)
        Me.btnSaveAll.Name = "btnSaveAll"
        Me.btnSaveAll.Size = New System.Drawing.Size(41, 23)
        Me.btnSaveAll.TabIndex = 8
        Me.btnSaveAll.Text = ">>"
        Me.btnSaveAll.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDelete.Location = New System.Drawing.Point(317, 252)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(41, 23)
        Me.btnDelete.TabIndex = 9
        Me.btnDelete.Text = "<"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnDeleteAll
        '
        Me.btnDeleteAll.BackColor = System.Drawing.Color.GhostWhite
        Me.btnDeleteAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnDeleteAll.Location = New System.Drawing.Point(317, 281)
        Me.btnDeleteAll.Name = "btnDeleteAll"
        Me.btnDeleteAll.Size = New System.Drawing.Size(41, 23)
        Me.btnDeleteAll.TabIndex = 10
        Me.btnDeleteAll.Text = "<<"
        Me.btnDeleteAll.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.GhostWhite
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClose.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClose.Location = New System.Drawing.Point(347, 470)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.TabIndex = 12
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
        Me.btnRefresh.Location = New System.Drawing.Point(253, 470)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(89, 28)
        Me.btnRefresh.TabIndex = 11
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'lvStudNotSetOption
        '
        Me.lvStudNotSetOption.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvStudNotSetOption.CheckBoxes = True
        Me.lvStudNotSetOption.FullRowSelect = True
        Me.lvStudNotSetOption.GridLines = True
        Me.lvStudNotSetOption.Location = New System.Drawing.Point(4, 85)
        Me.lvStudNotSetOption.Name = "lvStudNotSetOption"
        Me.lvStudNotSetOption.OwnerDraw = True
        Me.lvStudNotSetOption.Size = New System.Drawing.Size(308, 379)
        Me.lvStudNotSetOption.TabIndex = 0
        Me.lvStudNotSetOption.UseCompatibleStateImageBehavior = False
        '
        'lvStudSetOption
        '
        Me.lvStudSetOption.CheckBoxes = True
        Me.lvStudSetOption.FullRowSelect = True
        Me.lvStudSetOption.GridLines = True
        Me.lvStudSetOption.Location = New System.Drawing.Point(363, 85)
        Me.lvStudSetOption.Name = "lvStudSetOption"
        Me.lvStudSetOption.OwnerDraw = True
        Me.lvStudSetOption.Size = New System.Drawing.Size(308, 379)
        Me.lvStudSetOption.TabIndex = 0
        Me.lvStudSetOption.UseCompatibleStateImageBehavior = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(5, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(142, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Students Not Opted"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(364, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(114, 16)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Students Opted"
        '
        'btnChange
        '
        Me.btnChange.BackColor = System.Drawing.Color.GhostWhite
        Me.btnChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChange.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.btnChange.Location = New System.Drawing.Point(428, 468)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(77, 30)
        Me.btnChange.TabIndex = 13
        Me.btnChange.Text = "C&hange"
        Me.btnChange.UseVisualStyleBackColor = False
        '
        'frmStudentOptionalSubject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(674, 505)
        Me.Controls.Add(Me.btnChange)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lvStudSetOption)
        Me.Controls.Add(Me.lvStudNotSetOption)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnDeleteAll)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSaveAll)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gbStudOptSub)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmStudentOptionalSubject"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "MNUSTUDENTOPTIONALSUBJECT"
        Me.Text = "Set Student Optional"
        Me.gbStudOptSub.ResumeLayout(False)
        Me.gbStudOptSub.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbStudOptSub As System.Windows.Forms.GroupBox
    Friend WithEvents cboOption As System.Windows.Forms.ComboBox
    Friend WithEvents cboOptSub As System.Windows.Forms.ComboBox
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents lblOptionSubject As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPopupOption As System.Windows.Forms.Button
    Friend WithEvents btnPopupOptSub As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnSaveAll As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnDeleteAll As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents lvStudNotSetOption As System.Windows.Forms.ListView
    Friend WithEvents lvStudSetOption As System.Windows.Forms.ListView
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnChange As Button
End Class
