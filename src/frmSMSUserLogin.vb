Imports System.Data.OleDb

''' <summary>
''' Asks for the password of the active SMS pack before a report sends SMS. pwdValid is 1 when
''' it matches (compared the way frmLogin compares passwords: Encrypt of the text against the
''' stored value), else 0.
''' </summary>
Public Class frmSMSUserLogin
    Public pwdValid As Integer

    Private Sub frmSMSUserLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        showTitleIcon(Me)
    End Sub

    Private Sub frmSMSUserLogin_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            pwdValid = 0
            txtPassword.Text = ""
            Dim dt As DataTable = getSMSPack()
            If dt.Rows.Count > 0 Then txtUserName.Text = dt.Rows(0).Item("SMSLoginUserName") Else txtUserName.Text = ""
        End If
    End Sub

    Private Function getSMSPack() As DataTable
        Dim cmd As New OleDbCommand("SELECT SMSLoginUserName, SMSLoginPassword FROM SMSPackUserDetails WHERE IsActive=?", conReg)
        cmd.Parameters.AddWithValue("@IsActive", True)
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim dt As DataTable = getSMSPack()
        If dt.Rows.Count = 0 Then
            uMsgI("No. Default SMS Pack Found.")
            Me.Close()
        ElseIf txtPassword.Text = "" Then
            uMsgE("Enter Password")
            txtPassword.Focus()
        ElseIf dt.Rows(0).Item("SMSLoginPassword") = Encrypt(txtPassword.Text) Then
            pwdValid = 1
            Me.Close()
        Else
            uMsgE("Invalid Password")
            txtPassword.Focus()
            textBoxSelectAll(txtPassword)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        pwdValid = 0
        Me.Close()
    End Sub
End Class
