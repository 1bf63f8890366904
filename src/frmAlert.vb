''' <summary>
''' Shown by frmLogin after the version check when frmPatch.VersionStatus is 1: the program was
''' patched to the new version, but the 2018-2019 settings patch was held back because mark or
''' remarks entries exist, or it failed and was rolled back.
''' </summary>
Public Class frmAlert
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMessage As New Label
    Friend WithEvents btnOK As New Button

    Public Sub New()
        showTitleIcon(Me)
        Text = "Alert"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(420, 130)
        lblMessage.SetBounds(12, 12, 396, 70)
        lblMessage.Text = "RALLEREL has been updated to version " & My.Application.Info.Version.ToString & "." & vbCrLf & _
                          "The settings of 2018-2019 were not reset for the new version: Mark/Remarks Entry exists." & vbCrLf & _
                          "Contact Software Vendor."
        btnOK.Text = "OK"
        btnOK.SetBounds(172, 92, 75, 27)
        btnOK.DialogResult = DialogResult.OK
        AcceptButton = btnOK
        Controls.AddRange(New Control() {lblMessage, btnOK})
    End Sub
End Class
