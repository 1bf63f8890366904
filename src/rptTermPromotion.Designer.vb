<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rptTermPromotion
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
        Me.rvTermPromotion = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rvTermPromotion
        '
        Me.rvTermPromotion.BackColor = System.Drawing.Color.Gainsboro
        Me.rvTermPromotion.Location = New System.Drawing.Point(1, 1)
        Me.rvTermPromotion.Name = "rvTermPromotion"
        Me.rvTermPromotion.Size = New System.Drawing.Size(890, 539)
        Me.rvTermPromotion.TabIndex = 1
        '
        'rptTermPromotion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(891, 541)
        Me.Controls.Add(Me.rvTermPromotion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "rptTermPromotion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Term Report - Promotion Based"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rvTermPromotion As Microsoft.Reporting.WinForms.ReportViewer
End Class
