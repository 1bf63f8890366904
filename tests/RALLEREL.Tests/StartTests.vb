Imports System.Reflection
Imports Xunit

''' <summary>
''' The start: fresh data from the setup command, frmLogin behind its licence check, the login of the
''' administrator and the patch that checkVersion runs on the first login, a wrong or empty password,
''' and MainMenu's menus by user power.
''' </summary>
Public Class StartTests

    ''' <summary>frmLogin's own private steps, run as init runs them once the licence check has passed.</summary>
    Private Shared Sub RunLoginStep(ByVal login As frmLogin, ByVal name As String)
        GetType(frmLogin).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(login, If(name.EndsWith("_Click"), New Object() {login.btnLogin, EventArgs.Empty}, Nothing))
    End Sub

    ''' <summary>frmLogin filled as init leaves it behind the check, with the password typed.</summary>
    Private Shared Function LoginForm(ByVal password As String) As frmLogin
        StartBehindLicenceCheck()
        Dim login As New frmLogin
        RunLoginStep(login, "initForm")
        RunLoginStep(login, "refreshForm")
        login.txtPassword.Text = password
        Return login
    End Function

    <Fact>
    Public Sub FreshData_LoginBehindLicenceCheck_FillsCombos_AndPatchRuns()
        Dim login As frmLogin = LoginForm(AdminPassword)
        Dim users As List(Of String) = login.cboUserName.Items.Cast(Of Object).Select(Function(i) login.cboUserName.GetItemText(i)).ToList()
        Dim years As List(Of String) = login.cboAcademicYr.Items.Cast(Of Object).Select(Function(i) login.cboAcademicYr.GetItemText(i)).ToList()
        Assert.Contains("admin", users)
        Assert.Contains("2019-2020", years)
        Assert.Equal("admin", login.cboUserName.Text)
        Assert.Equal("Model Public School Kochi", login.txtSchool.Text)

        login.cboAcademicYr.SelectedIndex = years.IndexOf("2019-2020")
        RunLoginStep(login, "btnLogin_Click")

        ' The seeded RALLEREL-VERSION is older than the program, so checkVersion runs the patch.
        Assert.Contains("Version mismatch. A Patch will execute automatically.This may take long time", Messages)
        Assert.Contains("Patch execution completed Successfully", Messages)
        Assert.Equal("2019-2020", gAcademicYearDesc)
        Assert.Equal(3, getDataTable("SELECT PartId FROM USAPartMaster", conSchool, Nothing).Rows.Count)
        Dim menu As MainMenu = Application.OpenForms.OfType(Of MainMenu).Single()
        Assert.Contains(gSchoolFirstName, menu.Text)
        Assert.EndsWith(gLoginUserName, menu.Text)
        Assert.Equal(gAcademicYearDesc, menu.stripAcademicYr.Text)
        menu.Close()
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused_EmptyPasswordIsAskedFor()
        Dim login As frmLogin = LoginForm("not the password")
        RunLoginStep(login, "btnLogin_Click")
        Assert.Equal({"Invalid Password"}, Messages)
        Assert.Equal(login.txtPassword.Text.Length, login.txtPassword.SelectionLength)
        login.txtPassword.Text = ""
        RunLoginStep(login, "btnLogin_Click")
        Assert.Equal("Enter Password", Messages.Last())
        Assert.Empty(Application.OpenForms.OfType(Of MainMenu))
    End Sub

    <Fact>
    Public Sub WrongPasswordLeavesTheDefaultUser()
        Dim login As frmLogin = LoginForm("not the password")
        Dim cmd = conReg.CreateCommand()
        cmd.CommandText = "INSERT INTO Users (UserID, Name, UPassword, UserPowerID, StDefault) VALUES (2, 'teacher', 'x', 2, 0)"
        cmd.ExecuteNonQuery()
        RunLoginStep(login, "refreshForm")
        login.txtPassword.Text = "not the password"
        login.cboUserName.SelectedValue = 2
        RunLoginStep(login, "btnLogin_Click")
        Assert.Equal({"Invalid Password"}, Messages)
        Assert.Equal("admin", CStr(getDataTable("SELECT Name FROM Users WHERE StDefault<>0", conReg, Nothing).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub MainMenuHidesMenusWithoutUserOptions()
        StartPatched()
        gLoginUserPowerId = 2   ' Teacher: no UserOption rows in the seed
        Dim menu As New MainMenu
        menu.Show()
        Assert.False(menu.mnuEntries.Visible)
        Assert.False(menu.mnuReports.Visible)
        menu.Close()
    End Sub

    <Fact>
    Public Sub MainMenuHidesReportGroupsAndItemsNotGrantedToTheRole()
        StartPatched()
        gLoginUserPowerId = 2
        Dim cmd = conReg.CreateCommand()
        cmd.CommandText = "INSERT INTO UserOption (UserPowerID, ObjectId, ActionId) VALUES (2, 50018, NULL)"
        cmd.ExecuteNonQuery()
        Dim menu As New MainMenu
        menu.Show()
        Assert.True(menu.mnuMarkEntryReports.Available)
        Assert.False(menu.mnuGraphs.Available)
        Assert.False(menu.mnuPromotionList.Available)
        menu.Close()
    End Sub
End Class
