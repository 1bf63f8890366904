''' <summary>
''' The system administrator's gate, opened by frmPatch (restore), frmSystemSettings and the CBSE
''' upload sheet. A caller sets FromForm and generatePwd (its challenge) and reads pwdValid after
''' ShowDialog: 1 lets it go on. The password for a challenge is issued by the software vendor
''' only; nothing in this program or its data can produce it, so this gate accepts no password
''' and pwdValid stays 0.
''' </summary>
Public Class frmSystemAdminLogin
    Inherits System.Windows.Forms.Form

    Public FromForm As String
    Public generatePwd As String
    Public pwdValid As Integer = 0
    Friend WithEvents lblPassword As New Label
    Friend WithEvents txtPassword As New TextBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        showTitleIcon(Me)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(300, 90)
        lblPassword.Text = "Password"
        lblPassword.SetBounds(12, 15, 70, 20)
        txtPassword.PasswordChar = "*"c
        txtPassword.SetBounds(90, 12, 195, 20)
        btnOK.Text = "OK"
        btnOK.SetBounds(129, 50, 75, 27)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(210, 50, 75, 27)
        AcceptButton = btnOK
        CancelButton = btnCancel
        Controls.AddRange(New Control() {lblPassword, txtPassword, btnOK, btnCancel})
    End Sub

    Private Sub frmSystemAdminLogin_Load(sender As Object, e As EventArgs) Handles Me.Load
        pwdValid = 0
        Text = "System Admin Login - " & FromForm
        uTxtClear(txtPassword)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If txtPassword.Text = "" Then
            uMsgE("Enter Password")
            txtPassword.Focus()
            Exit Sub
        End If
        pwdValid = 0
        uMsgE("Invalid Password")
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
