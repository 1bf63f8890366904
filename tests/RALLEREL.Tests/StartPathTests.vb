Imports Xunit
Imports RALLEREL

' Start path: login, MainMenu and the patch, behind the licence check (TestData.StartBehindLicenceCheck).
Public Class StartPathTests

    Private Function loginForm(password As String) As frmLogin
        Dim f As New frmLogin
        ucboFillBySort("UserID", "Name", "Users", f.cboUserName, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
        ucboFillBySort("AcademicYearID", "Description", "AcademicYear", f.cboAcademicYr, conReg, False, False, False, False, False, "1", "DESC", "", Nothing)
        f.schoolDet()
        f.cboUserName.SelectedValue = gLoginUserId
        f.cboAcademicYr.SelectedValue = gAcademicYearID
        f.txtPassword.Text = password
        Return f
    End Function

    <Fact>
    Public Sub RightPasswordOpensMainMenu()
        StartBehindLicenceCheck()
        loginForm(AdminPassword).btnLogin.PerformClick()
        Assert.True(MainMenu.Visible)
        Assert.Contains(gSchoolFirstName, MainMenu.Text)
        Assert.EndsWith(gLoginUserName, MainMenu.Text)
        Assert.Equal(gAcademicYearDesc, MainMenu.stripAcademicYr.Text)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        StartBehindLicenceCheck()
        Dim f = loginForm("not the password")
        f.btnLogin.PerformClick()
        Assert.Equal(1, Messages.Count)
        Assert.False(MainMenu.Visible)
        Assert.Equal(f.txtPassword.Text.Length, f.txtPassword.SelectionLength)
    End Sub

    <Fact>
    Public Sub EmptyPasswordIsAskedFor()
        StartBehindLicenceCheck()
        loginForm("").btnLogin.PerformClick()
        Assert.Equal(1, Messages.Count)
        Assert.False(MainMenu.Visible)
    End Sub

    <Fact>
    Public Sub MainMenuHidesMenusWithoutUserOptions()
        StartBehindLicenceCheck()
        gLoginUserPowerId = 2   ' Teacher: no UserOption rows in the seed
        MainMenu.Show()
        Assert.False(MainMenu.mnuEntries.Enabled)
        Assert.False(MainMenu.mnuReports.Enabled)
    End Sub

End Class
