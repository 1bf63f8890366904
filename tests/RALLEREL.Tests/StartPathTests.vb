Imports Xunit
Imports RALLEREL

' Start path: login, MainMenu and the patch, behind the licence check (TestData.BehindLicence).
Public Class StartPathTests

    ' A message box is answered by closing it, the way a user clicks OK; the count is kept.
    Friend Shared Function AnswerDialogs() As Func(Of Integer)
        Dim count As Integer = 0
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType.Name.Contains("MessageBox") Then f.Close() : count += 1
                               Next
                           End Sub
        t.Start()
        Return Function() count
    End Function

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
        TestData.BehindLicence()
        Dim dialogs = AnswerDialogs()
        loginForm(TestData.AdminPassword).btnLogin.PerformClick()
        Assert.True(MainMenu.Visible)
        Assert.Contains(gSchoolFirstName, MainMenu.Text)
        Assert.EndsWith(gLoginUserName, MainMenu.Text)
        Assert.Equal(gAcademicYearDesc, MainMenu.stripAcademicYr.Text)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        TestData.BehindLicence()
        Dim dialogs = AnswerDialogs()
        Dim f = loginForm("not the password")
        f.btnLogin.PerformClick()
        Assert.Equal(1, dialogs())
        Assert.False(MainMenu.Visible)
        Assert.Equal(f.txtPassword.Text.Length, f.txtPassword.SelectionLength)
    End Sub

    <Fact>
    Public Sub EmptyPasswordIsAskedFor()
        TestData.BehindLicence()
        Dim dialogs = AnswerDialogs()
        loginForm("").btnLogin.PerformClick()
        Assert.Equal(1, dialogs())
        Assert.False(MainMenu.Visible)
    End Sub

    <Fact>
    Public Sub MainMenuHidesMenusWithoutUserOptions()
        TestData.BehindLicence()
        gLoginUserPowerId = TestData.PowerWithoutOptions
        MainMenu.Show()
        Assert.False(MainMenu.mnuEntries.Enabled)
        Assert.False(MainMenu.mnuReports.Enabled)
    End Sub

    <Fact>
    Public Sub PatchCreatesUSATables()
        TestData.BehindLicence()
        Dim dialogs = AnswerDialogs()
        frmPatch.runPatch()
        Assert.True(getDataTable("SELECT * FROM USASubjectMaster", conSchool, Nothing).Rows.Count > 0)
        Assert.Equal(0, getDataTable("SELECT * FROM USATrialMarkEntry", conSchool, Nothing).Rows.Count)
    End Sub
End Class
