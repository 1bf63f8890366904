<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rptToolMarkEntry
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
        Me.rvToolRpt = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rvToolRpt
        '
        Me.rvToolRpt.BackColor = System.Drawing.Color.Gainsboro
        Me.rvToolRpt.Location = New System.Drawing.Point(3, 2)
        Me.rvToolRpt.Name = "rvToolRpt"
        Me.rvToolRpt.Size = New System.Drawing.Size(938, 514)
        Me.rvToolRpt.TabIndex = 4
        '
        'rptToolMarkEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(941, 516)
        Me.Controls.Add(Me.rvToolRpt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "rptToolMarkEntry"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tool Mark Entry Report"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rvToolRpt As Microsoft.Reporting.WinForms.ReportViewer
End Class
