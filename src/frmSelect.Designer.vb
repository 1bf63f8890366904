<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelect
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtName1 = New System.Windows.Forms.TextBox()
        Me.txtName2 = New System.Windows.Forms.TextBox()
        Me.txtName3 = New System.Windows.Forms.TextBox()
        Me.txtName4 = New System.Windows.Forms.TextBox()
        Me.txtName5 = New System.Windows.Forms.TextBox()
        Me.txtName6 = New System.Windows.Forms.TextBox()
        Me.txtName7 = New System.Windows.Forms.TextBox()
        Me.txtName8 = New System.Windows.Forms.TextBox()
        Me.txtName9 = New System.Windows.Forms.TextBox()
        Me.txtName10 = New System.Windows.Forms.TextBox()
        Me.dgdSelect = New System.Windows.Forms.DataGridView()
        CType(Me.dgdSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'txtName1
        Me.txtName1.Location = New System.Drawing.Point(5, 4)
        Me.txtName1.Name = "txtName1"
        Me.txtName1.Size = New System.Drawing.Size(31, 20)
        Me.txtName1.TabIndex = 0
        Me.txtName1.Visible = False
        'txtName2
        Me.txtName2.Location = New System.Drawing.Point(44, 4)
        Me.txtName2.Name = "txtName2"
        Me.txtName2.Size = New System.Drawing.Size(31, 20)
        Me.txtName2.TabIndex = 1
        Me.txtName2.Visible = False
        'txtName3
        Me.txtName3.Location = New System.Drawing.Point(83, 4)
        Me.txtName3.Name = "txtName3"
        Me.txtName3.Size = New System.Drawing.Size(31, 20)
        Me.txtName3.TabIndex = 2
        Me.txtName3.Visible = False
        'txtName4
        Me.txtName4.Location = New System.Drawing.Point(122, 4)
        Me.txtName4.Name = "txtName4"
        Me.txtName4.Size = New System.Drawing.Size(31, 20)
        Me.txtName4.TabIndex = 3
        Me.txtName4.Visible = False
        'txtName5
        Me.txtName5.Location = New System.Drawing.Point(161, 4)
        Me.txtName5.Name = "txtName5"
        Me.txtName5.Size = New System.Drawing.Size(31, 20)
        Me.txtName5.TabIndex = 4
        Me.txtName5.Visible = False
        'txtName6
        Me.txtName6.Location = New System.Drawing.Point(200, 4)
        Me.txtName6.Name = "txtName6"
        Me.txtName6.Size = New System.Drawing.Size(31, 20)
        Me.txtName6.TabIndex = 5
        Me.txtName6.Visible = False
        'txtName7
        Me.txtName7.Location = New System.Drawing.Point(239, 4)
        Me.txtName7.Name = "txtName7"
        Me.txtName7.Size = New System.Drawing.Size(31, 20)
        Me.txtName7.TabIndex = 6
        Me.txtName7.Visible = False
        'txtName8
        Me.txtName8.Location = New System.Drawing.Point(278, 4)
        Me.txtName8.Name = "txtName8"
        Me.txtName8.Size = New System.Drawing.Size(31, 20)
        Me.txtName8.TabIndex = 7
        Me.txtName8.Visible = False
        'txtName9
        Me.txtName9.Location = New System.Drawing.Point(317, 4)
        Me.txtName9.Name = "txtName9"
        Me.txtName9.Size = New System.Drawing.Size(31, 20)
        Me.txtName9.TabIndex = 8
        Me.txtName9.Visible = False
        'txtName10
        Me.txtName10.Location = New System.Drawing.Point(356, 4)
        Me.txtName10.Name = "txtName10"
        Me.txtName10.Size = New System.Drawing.Size(31, 20)
        Me.txtName10.TabIndex = 9
        Me.txtName10.Visible = False
        'dgdSelect
        Me.dgdSelect.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.dgdSelect.AllowUserToAddRows = False
        Me.dgdSelect.AllowUserToDeleteRows = False
        Me.dgdSelect.AllowUserToResizeColumns = False
        Me.dgdSelect.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.dgdSelect.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgdSelect.BackgroundColor = System.Drawing.Color.AliceBlue
        Me.dgdSelect.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.LightSteelBlue
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgdSelect.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgdSelect.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.DarkBlue
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgdSelect.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgdSelect.GridColor = System.Drawing.Color.LightSteelBlue
        Me.dgdSelect.Location = New System.Drawing.Point(1, 29)
        Me.dgdSelect.MultiSelect = False
        Me.dgdSelect.Name = "dgdSelect"
        Me.dgdSelect.ReadOnly = True
        Me.dgdSelect.RowHeadersVisible = False
        Me.dgdSelect.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgdSelect.RowTemplate.Height = 17
        Me.dgdSelect.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgdSelect.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgdSelect.ShowCellErrors = False
        Me.dgdSelect.ShowCellToolTips = False
        Me.dgdSelect.ShowEditingIcon = False
        Me.dgdSelect.ShowRowErrors = False
        Me.dgdSelect.Size = New System.Drawing.Size(502, 296)
        Me.dgdSelect.TabIndex = 10
        'frmSelect
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(504, 326)
        Me.ControlBox = False
        Me.Controls.Add(Me.dgdSelect)
        Me.Controls.Add(Me.txtName10)
        Me.Controls.Add(Me.txtName9)
        Me.Controls.Add(Me.txtName8)
        Me.Controls.Add(Me.txtName7)
        Me.Controls.Add(Me.txtName6)
        Me.Controls.Add(Me.txtName5)
        Me.Controls.Add(Me.txtName4)
        Me.Controls.Add(Me.txtName3)
        Me.Controls.Add(Me.txtName2)
        Me.Controls.Add(Me.txtName1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelect"
        CType(Me.dgdSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtName1 As System.Windows.Forms.TextBox
    Friend WithEvents txtName2 As System.Windows.Forms.TextBox
    Friend WithEvents txtName3 As System.Windows.Forms.TextBox
    Friend WithEvents txtName4 As System.Windows.Forms.TextBox
    Friend WithEvents txtName5 As System.Windows.Forms.TextBox
    Friend WithEvents txtName6 As System.Windows.Forms.TextBox
    Friend WithEvents txtName7 As System.Windows.Forms.TextBox
    Friend WithEvents txtName8 As System.Windows.Forms.TextBox
    Friend WithEvents txtName9 As System.Windows.Forms.TextBox
    Friend WithEvents txtName10 As System.Windows.Forms.TextBox
    Friend WithEvents dgdSelect As System.Windows.Forms.DataGridView
End Class
