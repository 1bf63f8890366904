Imports System.Net

''' <summary>
''' eSS Online sign-in. A good sign-in keeps the password for the uploads (isAuthenticatedUser),
''' stores the signed-in state in RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER, starts the 10-hour
''' Timer1 and runs the upload of the form named in strFormName.
''' </summary>
Public Class frmUserLogin
    Public strFormName As String = ""

    Private Sub frmUserLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        showTitleIcon(Me)
    End Sub

    Private Sub frmUserLogin_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then txtPassword.Text = ""
    End Sub

    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        If txtPassword.Text = "" Then
            uMsgE("Enter Password")
            txtPassword.Focus()
            Exit Sub
        End If
        Dim baseAddress As String = "" & getParams("ESS_ONLINE_BASEADDRESS", conReg, Nothing)
        If Not baseAddress.EndsWith("/") Then baseAddress = baseAddress & "/"
        Dim client As New WebClient
        client.Headers(HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(getParams("ESS_ONLINE_SCHOOL_ID", conReg, Nothing) & ":" & txtPassword.Text))
        Try
            Me.Cursor = Cursors.WaitCursor
            client.UploadString(baseAddress & "login", "POST", "")
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Dim reply As String = ex.Message
            If TypeOf ex Is WebException AndAlso CType(ex, WebException).Response IsNot Nothing Then reply = New IO.StreamReader(CType(ex, WebException).Response.GetResponseStream()).ReadToEnd()
            uMsgE("Sign in failed." & vbCrLf & reply)
            txtPassword.Focus()
            Exit Sub
        Finally
            client.Dispose()
        End Try
        Me.Cursor = Cursors.Default
        isAuthenticatedUser = txtPassword.Text
        UpdateParams("z†‰‰|z‹")
        Dim formName As String = strFormName
        Me.Hide()
        startTimer()
        Dim frm As Object = Application.OpenForms(formName)
        If frm IsNot Nothing Then
            If formName = "frmUploadToWeb" Then
                frm.uploadMarkSheet()
            Else
                frm.upload()
            End If
        End If
        ' Ends the dialog the Hide began, as .NET does; Mono re-enables the forms ShowDialog disabled only on a DialogResult.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The sign-in lasts 10 hours; after that the next upload asks again.
        isAuthenticatedUser = ""
        UpdateParams("Ž‰†…~")
        stopTimer()
    End Sub
End Class
