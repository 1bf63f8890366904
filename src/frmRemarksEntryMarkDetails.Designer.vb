<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemarksEntryMarkDetails
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboTerm = New System.Windows.Forms.ComboBox()
        Me.dgvRemarksMarkDetails = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.dgvRemarksMarkDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cboTerm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTerm.Location = New System.Drawing.Point(12, 12)
        Me.cboTerm.Name = "cboTerm"
        Me.cboTerm.Size = New System.Drawing.Size(200, 24)
        Me.cboTerm.TabIndex = 0
        Me.dgvRemarksMarkDetails.AllowUserToAddRows = False
        Me.dgvRemarksMarkDetails.AllowUserToDeleteRows = False
        Me.dgvRemarksMarkDetails.Location = New System.Drawing.Point(12, 42)
        Me.dgvRemarksMarkDetails.Name = "dgvRemarksMarkDetails"
        Me.dgvRemarksMarkDetails.ReadOnly = True
        Me.dgvRemarksMarkDetails.Size = New System.Drawing.Size(760, 400)
        Me.dgvRemarksMarkDetails.TabIndex = 1
        Me.btnClose.Location = New System.Drawing.Point(692, 450)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 30)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "&Close"
        Me.ClientSize = New System.Drawing.Size(784, 492)
        Me.Controls.Add(Me.cboTerm)
        Me.Controls.Add(Me.dgvRemarksMarkDetails)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmRemarksEntryMarkDetails"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mark Details"
        CType(Me.dgvRemarksMarkDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
