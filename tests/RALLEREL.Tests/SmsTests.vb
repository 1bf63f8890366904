Imports System.IO
Imports Xunit

''' <summary>
''' SMS jobs (issue 10) against the stand-in SMS provider (stubs/WebServer on port 80 for the
''' provider names that test.sh maps to 127.0.0.1). Each test starts behind the licence check with
''' the patch and sets the SMS option itself; the seeded active SMS pack is provider MOB
''' (user.gjsms.net) with the password 2468.
''' </summary>
Public Class SmsTests
    Implements IClassFixture(Of WebServerFixture), IDisposable
    Private ReadOnly web As WebServerFixture
    Private WithEvents loginTimer As Timer
    Private ReadOnly loginPasswords As New Queue(Of String)
    Private loginBusy As Boolean

    Public Sub New(ByVal fixture As WebServerFixture)
        web = fixture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If loginTimer IsNot Nothing Then loginTimer.Dispose()
    End Sub

    Private Sub Start()
        StartPatched()
        gISSMSOption = True
        web.PointParams()
    End Sub

    ''' <summary>Types the next queued password into the SMS sign-in (frmSMSUserLogin) when it shows, and presses OK.</summary>
    Private Sub loginTimer_Tick(sender As Object, e As EventArgs) Handles loginTimer.Tick
        If loginBusy OrElse loginPasswords.Count = 0 Then Return
        Dim login As frmSMSUserLogin = Application.OpenForms.OfType(Of frmSMSUserLogin).FirstOrDefault(Function(f) f.Visible)
        If login Is Nothing Then Return
        loginBusy = True
        login.txtPassword.Text = loginPasswords.Dequeue()
        login.btnOK.PerformClick()
        loginBusy = False
    End Sub

    Private Function CreditsLeft() As Integer
        Dim f As String = Path.Combine(web.Store, "sms", "credits.txt")
        Return If(File.Exists(f), CInt(File.ReadAllText(f).Trim()), 100)
    End Function

    <Fact>
    Public Sub SmsLogin_AcceptsOnlyTheStoredPasswordOfTheActivePack()
        Start()
        loginPasswords.Enqueue("1357")
        loginPasswords.Enqueue("2468")
        loginTimer = New Timer With {.Interval = 100}
        loginTimer.Start()
        Dim login = Global.RALLEREL.My.MyProject.Forms.frmSMSUserLogin

        login.ShowDialog()

        Assert.Contains("Invalid Password", Messages)
        Assert.Equal("school", login.txtUserName.Text)
        Assert.Equal(1, login.pwdValid)
        login.Dispose()
    End Sub

    <Fact>
    Public Sub SmsBalance_ShowsWhatTheProviderHasLeft()
        Start()
        Dim balance = Global.RALLEREL.My.MyProject.Forms.frmShowSMSBalance
        balance.Show()
        Assert.Equal(CStr(CreditsLeft()), balance.lblBalance.Text)
        balance.Close()
    End Sub

    <Fact>
    Public Sub SmsPack_SendsOneMessagePerNumberAndTheBalanceDrops()
        Start()
        Dim sms As New clsSMSPack
        Assert.True(sms.showSMSBalance())
        Dim before As Long = sms.smsBal
        Assert.False(checkMobileValid("98765 43210"))
        Assert.True(checkMobileValid("9876543210"))

        Assert.True(sms.sendSMSGeneral("9876543210", "Dear parent, Anu scored 18/25 in PT 1"))
        Assert.True(sms.sendSMSGeneral("919876543211", "Dear parent, Biju scored 20.5/25 in PT 1"))

        Dim lines = File.ReadAllLines(Path.Combine(web.Store, "sms", "messages.txt"))
        Assert.Contains(lines, Function(l) l.EndsWith(vbTab & "MOB" & vbTab & "9876543210" & vbTab & "SCHOOL" & vbTab & "Dear parent, Anu scored 18/25 in PT 1"))
        Assert.Contains(lines, Function(l) l.EndsWith(vbTab & "919876543211" & vbTab & "SCHOOL" & vbTab & "Dear parent, Biju scored 20.5/25 in PT 1"))
        Assert.True(sms.showSMSBalance())
        Assert.Equal(before - 2, sms.smsBal)
    End Sub
End Class
