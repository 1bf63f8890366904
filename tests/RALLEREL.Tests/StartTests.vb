Imports System.Reflection
Imports Xunit

''' <summary>
''' The start: fresh data from the setup command, frmLogin behind its licence check, the login of the
''' administrator and the patch that checkVersion runs on the first login.
''' </summary>
Public Class StartTests

    ''' <summary>frmLogin's own private steps, run as init runs them once the licence check has passed.</summary>
    Private Shared Sub RunLoginStep(ByVal login As frmLogin, ByVal name As String)
        GetType(frmLogin).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(login, Nothing)
    End Sub

    <Fact>
    Public Sub FreshData_LoginBehindLicenceCheck_FillsCombos_AndPatchRuns()
        StartBehindLicenceCheck()
        Dim login As New frmLogin
        RunLoginStep(login, "initForm")
        RunLoginStep(login, "refreshForm")

        Dim users As List(Of String) = login.cboUserName.Items.Cast(Of Object).Select(Function(i) login.cboUserName.GetItemText(i)).ToList()
        Dim years As List(Of String) = login.cboAcademicYr.Items.Cast(Of Object).Select(Function(i) login.cboAcademicYr.GetItemText(i)).ToList()
        Assert.Contains("admin", users)
        Assert.Contains("2019-2020", years)
        Assert.Equal("admin", login.cboUserName.Text)
        Assert.Equal("Model Public School Kochi", login.txtSchool.Text)

        login.txtPassword.Text = AdminPassword
        login.cboAcademicYr.SelectedIndex = years.IndexOf("2019-2020")
        RunLoginStep(login, "login")

        ' The seeded RALLEREL-VERSION is older than the program, so checkVersion runs the patch.
        Assert.Contains("Version mismatch. A Patch will execute automatically.This may take long time", Messages)
        Assert.Contains("Patch execution completed Successfully", Messages)
        Assert.Equal("2019-2020", gAcademicYearDesc)
        Assert.Equal(3, getDataTable("SELECT PartId FROM USAPartMaster", conSchool, Nothing).Rows.Count)
        Dim mainMenus As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) TypeOf f Is MainMenu).ToList()
        Assert.Single(mainMenus)
        mainMenus(0).Close()
    End Sub
End Class
