' Shared test helper: fresh data made by the setup command (src/Data/SetupData) and the
' start behind the licence check, set the way frmLogin sets it after its check. Message boxes the
' program shows during a test are recorded in Messages and answered Yes (OK), so a test runs without a person.
Imports System.IO
Imports System.Reflection

Public Module TestData
    ''' <summary>The administrator's password in the seed data (Users, UserID 1).</summary>
    Public Const AdminPassword As String = "admin"
    ''' <summary>The run folder of the current test: RALLEREL/DATA under it holds the year files.</summary>
    Public RunFolder As String
    ''' <summary>The text of every message box shown since the last FreshData.</summary>
    Public ReadOnly Messages As New List(Of String)

    Private WithEvents msgTimer As Timer

    ''' <summary>
    ''' Makes fresh data: DEFAULTS\winServer in the program folder as getPath finds it
    ''' (Application.StartupPath) and Register.mdb plus the year files in a new run folder, which
    ''' becomes the current folder (the Jet replacement maps C:\RALLEREL\DATA\ there).
    ''' </summary>
    Public Sub FreshData()
        RunFolder = Path.Combine(Path.GetTempPath(), "rallerel-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(RunFolder)
        Global.SetupData.SetupData.Run(Application.StartupPath, RunFolder,
                                       Path.Combine(Path.GetDirectoryName(GetType(TestData).Assembly.Location), "sql"))
        Environment.CurrentDirectory = RunFolder
        CloseMessageBoxes()
        ' Each test starts with no screen of an earlier one open; a question on closing is answered Yes.
        For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            f.Close()
        Next
        Messages.Clear()
    End Sub

    ''' <summary>
    ''' Fresh data, then what frmLogin does once its licence check has passed: the data path, the
    ''' Register connection, the web connectivity option, the school, and a login of the
    ''' administrator into the given year (ConnectFinancialYear: the year's database on conSchool).
    ''' </summary>
    Public Sub StartBehindLicenceCheck(Optional ByVal yearDesc As String = "2019-2020")
        FreshData()
        gDataPath = getPath()
        gIsIndependentLogin = True
        If conReg.State = ConnectionState.Open Then conReg.Close()
        conReg.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "Register.mdb;Persist Security Info=False"
        conReg.Open()
        Dim login As New frmLogin
        login.webConnectivityDet()
        login.schoolDet()

        Dim dt As DataTable = getDataTable("SELECT * FROM Users WHERE UserID=1", conReg, Nothing)
        gLoginUserId = dt.Rows(0).Item("UserID")
        gLoginUserPowerId = dt.Rows(0).Item("UserPowerID")
        gLoginUserName = dt.Rows(0).Item("Name")
        gIsProgrammer = False
        dt = getDataTable("SELECT AcademicYearID, Description FROM AcademicYear WHERE Description=" & strSQL(yearDesc), conReg, Nothing)
        gAcademicYearID = dt.Rows(0).Item("AcademicYearID")
        gAcademicYearDesc = dt.Rows(0).Item("Description")
        gTranDate = CStr(Date.Today)
        If conSchool.State = ConnectionState.Open Then conSchool.Close()
        conSchool.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "School" & getConShort(gAcademicYearDesc) & ".mdb;Persist Security Info=False"
        conSchool.Open()
        glsNewTabulationMethod = (gAcademicYearDesc >= gls2019TabulationMethd)
    End Sub

    ''' <summary>
    ''' StartBehindLicenceCheck, then the patch (mnuPatch), so the USA* tables and their predefined
    ''' rows exist as they do after the first login.
    ''' </summary>
    Public Sub StartPatched(Optional ByVal yearDesc As String = "2019-2020")
        StartBehindLicenceCheck(yearDesc)
        Global.RALLEREL.My.MyProject.Forms.frmPatch.runPatch()
        Messages.Clear()
    End Sub

    ''' <summary>Opens a screen as its MainMenu handler does: inside the shown MainMenu.</summary>
    Public Function Open(Of T As Form)(ByVal f As T) As T
        Dim menu As Form = Global.RALLEREL.My.MyProject.Forms.MainMenu
        If Not menu.Visible Then menu.Show()
        f.MdiParent = menu
        f.Show()
        f.BringToFront()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Runs one statement of a test's own input on the year's database, values bound to its ? marks
    ''' in order, and returns its first value (ExecuteScalar).
    ''' </summary>
    Public Function Exec(ByVal sql As String, ParamArray values() As Object) As Object
        Dim cmd As Common.DbCommand = conSchool.CreateCommand()
        cmd.CommandText = sql
        For Each v As Object In values
            Dim p As Common.DbParameter = cmd.CreateParameter()
            p.Value = v
            cmd.Parameters.Add(p)
        Next
        Return cmd.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Answers message boxes (Yes, or OK) as they open (a timer on the test's thread ticks inside their modal
    ''' loop) and records their text in Messages.
    ''' </summary>
    Public Sub CloseMessageBoxes()
        If msgTimer IsNot Nothing Then msgTimer.Dispose()
        msgTimer = New Timer With {.Interval = 50}
        msgTimer.Start()
    End Sub

    Private Sub msgTimer_Tick(sender As Object, e As EventArgs) Handles msgTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim textField As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(If(textField Is Nothing, f.Text, CStr(textField.GetValue(f))))
                f.DialogResult = DialogResult.Yes
            End If
        Next
    End Sub
End Module
