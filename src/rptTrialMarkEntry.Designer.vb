Imports Microsoft.Reporting.WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rptTrialMarkEntry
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
        Me.rvTrialMarkEntry = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'rvTrialMarkEntry
        '
        Me.rvTrialMarkEntry.BackColor = System.Drawing.Color.Gainsboro
        Me.rvTrialMarkEntry.Location = New System.Drawing.Point(2, 0)
        Me.rvTrialMarkEntry.Name = "rvTrialMarkEntry"
        Me.rvTrialMarkEntry.Size = New System.Drawing.Size(958, 554)
        Me.rvTrialMarkEntry.TabIndex = 0
        '
        'rptTrialMarkEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(960, 555)
        Me.Controls.Add(Me.rvTrialMarkEntry)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "rptTrialMarkEntry"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trial Report"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rvTrialMarkEntry As Microsoft.Reporting.WinForms.ReportViewer
End Class
