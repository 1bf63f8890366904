Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The stand-in server (stubs/WebServer, built with RALLEREL.sln) as a child process for one test
''' class: a free port on 127.0.0.1 (and port 80 for the names the hosts file maps to 127.0.0.1),
''' a fresh store folder, and AWS_ENDPOINT_URL_S3 pointing the AWS SDK at it. Stopped at the end.
''' </summary>
Public Class WebServerFixture
    Implements IDisposable
    ''' <summary>
    ''' Port the child server listens on, fixed once in the constructor and reused in every URL the
    ''' tests, the Params and the S3 endpoint variable point at.
    ''' </summary>
    Public ReadOnly Port As Integer
    ''' <summary>
    ''' Per-fixture folder the server writes into; the tests read uploaded files back from its
    ''' portal and website subfolders.
    ''' </summary>
    Public ReadOnly Store As String
    ''' <summary>
    ''' Child process owned by the fixture; Dispose kills it if still running, then releases the
    ''' handle.
    ''' </summary>
    Private ReadOnly server As Process

    Public Sub New()
        ' Binding to port 0 makes the operating system pick an unused port; its number is read
        ' from LocalEndpoint after Start, and Stop releases it so the child server can bind it.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        ' The "N" format gives 32 hex digits with no hyphens, so each fixture gets its own folder
        ' under the temp path and never sees files from an earlier run.
        Store = Path.Combine(Path.GetTempPath(), "rallerel-webstore-" & Guid.NewGuid().ToString("N"))
        ' Resolved from the test assembly's own folder, five levels up and then into the server's
        ' build output, so the path does not depend on the current directory.
        Dim exe As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(WebServerFixture).Assembly.Location), "..", "..", "..", "..", "..", "stubs", "WebServer", "bin", "Debug", "net48", "WebServer.exe"))
        ' Port and store go to the server as arguments, with the exe path and the store path in
        ' quotes so spaces in them survive; UseShellExecute must be False for
        ' RedirectStandardOutput.
        server = New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ " & Port & " """ & Store & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        server.Start()
        ' Reads the redirected output asynchronously, so the child's output pipe keeps draining
        ' while the tests run.
        server.BeginOutputReadLine()
        ' The variable is process-wide, so every S3 client created later in this test process goes
        ' to this server until Dispose clears it.
        Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", "http://127.0.0.1:" & Port)
        ' Readiness wait of up to 100 attempts, 100 ms apart (about 10 seconds). A refused
        ' connection or an error status on "/" both raise WebException and count as not ready. If
        ' the server never answers, the loop simply ends and the constructor returns without
        ' error.
        For i As Integer = 1 To 100
            Try
                Using c As New Net.WebClient
                    c.DownloadString("http://127.0.0.1:" & Port & "/")
                End Using
                ' The first successful answer ends the wait.
                Exit For
            Catch ex As Net.WebException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>Points the program's website and portal Params (fresh with each test's data) at the server.</summary>
    Public Sub PointParams()
        ' Written into conReg, so it must run after the test's data has been set up; Start calls
        ' StartPatched first for that reason. The host value has no scheme.
        setParams("WEBSITE-HOST", "127.0.0.1:" & Port, conReg, Nothing)
        ' Unlike the host value, the portal base address carries the scheme and a trailing slash.
        setParams("ESS_ONLINE_BASEADDRESS", "http://127.0.0.1:" & Port & "/", conReg, Nothing)
    End Sub

    ''' <summary>The portal account the server accepts (schoolId=password).</summary>
    Public Sub AddPortalAccount(ByVal schoolId As String, ByVal password As String)
        ' Has no effect when the folder already exists, so repeated calls across tests are
        ' harmless.
        Directory.CreateDirectory(Path.Combine(Store, "portal"))
        ' WriteAllText replaces the whole file, so the server knows only the account from the last
        ' call: one "id=password" line ended by a line feed.
        File.WriteAllText(Path.Combine(Store, "portal", "accounts.txt"), schoolId & "=" & password & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Cleared before the server stops, so S3 clients created afterwards in the process no
        ' longer point at a port that is closing.
        Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", Nothing)
        ' Kill is skipped when the process has already ended on its own.
        If Not server.HasExited Then server.Kill()
        ' Waits up to 5 seconds for the process to exit before its handle is released.
        server.WaitForExit(5000)
        server.Dispose()
    End Sub
End Class

''' <summary>
''' Web jobs: Upload to Web with the portal sign-in and the website's mark entry exchange
''' (toWeb), against the stand-in server (the report card uploads are tested with their cards). Each test
''' starts behind the licence check with the patch; the web connectivity option is set by the test.
''' </summary>
Public Class WebTests
    Implements IClassFixture(Of WebServerFixture), IDisposable
    ''' <summary>
    ''' Shared through IClassFixture, so every test in this class uses one server, one port and one
    ''' store folder.
    ''' </summary>
    Private ReadOnly web As WebServerFixture
    ''' <summary>
    ''' Declared WithEvents so that assigning a new Timer wires the Handles clause on
    ''' loginTimer_Tick. Tick runs on the UI message loop, so it fires while a modal sign-in form is
    ''' waiting.
    ''' </summary>
    Private WithEvents loginTimer As Timer
    ''' <summary>
    ''' Passwords are typed in queue order, one per visible sign-in form; "wrong" then "secret"
    ''' produces one refused attempt followed by one success.
    ''' </summary>
    Private ReadOnly loginPasswords As New Queue(Of String)
    ''' <summary>
    ''' Set while btnLogin's click runs. If that click pumps messages, a Tick can fire inside it,
    ''' and this flag makes that Tick return instead of typing into the same form again.
    ''' </summary>
    Private loginBusy As Boolean
    ''' <summary>
    ''' Fixed keys shared by AddMarks, the Open helpers and the assertions, so a test can refer to
    ''' the rows it inserted without reading them back.
    ''' </summary>
    Const CourseId As Integer = 701, DivisionId As Integer = 701, CoursePartId As Integer = 701, SubjectId As Integer = 701
    Const CourseSubjectId As Integer = 701, CourseSubjectAssessmentId As Integer = 701, AssessmentId As Integer = 701
    Const TermId As Integer = 701, TrialId As Integer = 701, CourseSubjectTrialId As Integer = 701

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test and passes it the one shared
    ''' fixture.
    ''' </summary>
    Public Sub New(ByVal fixture As WebServerFixture)
        web = fixture
    End Sub

    ''' <summary>
    ''' Each test that needs a timer creates its own; it is disposed here when that test's instance
    ''' is torn down.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If loginTimer IsNot Nothing Then loginTimer.Dispose()
    End Sub

    ''' <summary>
    ''' Order matters: StartPatched sets up the test's data, then web connectivity is switched on,
    ''' then the Params are written into that data.
    ''' </summary>
    Private Sub Start()
        StartPatched()
        gISWebConnectivity = True
        web.PointParams()
    End Sub

    ''' <summary>Types the next queued password into the portal sign-in (frmUserLogin) when it shows, and signs in.</summary>
    Private Sub loginTimer_Tick(sender As Object, e As EventArgs) Handles loginTimer.Tick
        ' Returns while a click is in progress or once the queue is empty, so sign-in forms shown
        ' after the last password are left alone.
        If loginBusy OrElse loginPasswords.Count = 0 Then Return
        ' Only a visible sign-in form is used; a default instance can exist while hidden.
        Dim login As frmUserLogin = Application.OpenForms.OfType(Of frmUserLogin).FirstOrDefault(Function(f) f.Visible)
        If login Is Nothing Then Return
        loginBusy = True
        ' Dequeued before the click, so a refused password is not typed a second time.
        login.txtPassword.Text = loginPasswords.Dequeue()
        login.btnLogin.PerformClick()
        loginBusy = False
    End Sub

    ''' <summary>
    ''' One course in a section, division A, two students on eSS Online, one Part-1 subject with one
    ''' assessment (maximum 25) and the marks 18 and 20.5 entered for it.
    ''' </summary>
    Private Shared Sub AddMarks()
        ' The section, course and division rows come first because the student and part rows below
        ' refer to their IDs.
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (?,?,?)", 701, "High School", 1)
        Exec("INSERT INTO Courses (CourseID, Description, CourseOrder, SectionID) VALUES (?,?,?,?)", CourseId, "Class X", 1, 701)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (?,?,?,?)", DivisionId, CourseId, "A", 1)
        ' Both students have TerminationStatus False and IsInsertedESSOnline True.
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus, IsInsertedESSOnline) VALUES (?,?,?,?,?,?,?,?)", 7001, "7001", "Anu", 1, CourseId, DivisionId, False, True)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus, IsInsertedESSOnline) VALUES (?,?,?,?,?,?,?,?)", 7002, "7002", "Biju", 2, CourseId, DivisionId, False, True)
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 701, "Scale")
        ' Grade A covers 75 to 100 percent and B covers 0 to 74.99 percent; the GradeIds in the
        ' mark rows below follow these bands.
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 7011, 1, "A", 701, 2, 75, 100)
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 7012, 2, "B", 701, 1, 0, 74.99)
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", CoursePartId, CourseId, CInt(gcnstPart1Id), 701, "M")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", SubjectId, "Maths", "MAT", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", CourseSubjectId, CoursePartId, SubjectId, 1, "Y")
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?,?,?,?)", AssessmentId, "Periodic Test", "PT", "I")
        ' With a Weightage of 100, this single assessment carries the subject's full weight.
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, 100, 1, "Y")
        Exec("INSERT INTO USATermMaster (TermId, TermName, TermOrder) VALUES (?,?,?)", TermId, "Term 1", 1)
        Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?,?,?)", TrialId, "PT 1", AssessmentId)
        ' MaxMark 25 is the denominator for the percentages below.
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, 1, 25)
        ' The entry header ties the trial, subject and term together; the entry-by row and the
        ' detail rows below refer to its TrialEntryId 701.
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 701, CourseSubjectTrialId, CourseSubjectId, TermId)
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate, SubjectId) VALUES (?,?,?,?,?,?)", 701, 701, DivisionId, 1, Date.Today, SubjectId)
        ' 18 of 25 is 72 percent, which falls in band B (0 to 74.99), so the GradeId is 7012.
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 7001, 701, 7001, 18, 72, 7012, "P")
        ' 20.5 of 25 is 82 percent, which falls in band A (75 to 100), so the GradeId is 7011.
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 7002, 701, 7002, 20.5, 82, 7011, "P")
    End Sub

    ''' <summary>
    ''' Gives the combo focus before changing its value, as a user picking from it would. Setting
    ''' SelectedValue selects the item whose value member equals value and raises the change events
    ''' the form handles.
    ''' </summary>
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        frm.ActiveControl = cbo
        cbo.SelectedValue = value
    End Sub

    ''' <summary>Opens Upload to Web as mnuUploadToWeb does, views division A, ticks both students and picks the assessment.</summary>
    Private Shared Function OpenUploadToWeb() As frmUploadToWeb
        ' The menu is shown first because Upload to Web is opened as its MDI child.
        Dim menu = Global.RALLEREL.My.MyProject.Forms.MainMenu
        If Not menu.Visible Then menu.Show()
        Dim frm = Global.RALLEREL.My.MyProject.Forms.frmUploadToWeb
        frm.MdiParent = menu
        frm.Show()
        ' Picked in the order a user would, section, course, then division, before View loads the
        ' students.
        Choose(frm, frm.cboSection, 701)
        Choose(frm, frm.cboCourse, CourseId)
        Choose(frm, frm.cboDivision, DivisionId)
        frm.btnView.PerformClick()
        ' The select-all box gets focus before it is ticked, for the same reason as in Choose.
        frm.ActiveControl = frm.chkSelectAll
        frm.chkSelectAll.Checked = True
        ' The assessment, term and trial are picked only after btnAssessment has been clicked.
        frm.btnAssessment.PerformClick()
        Choose(frm, frm.cboAssessment, AssessmentId)
        Choose(frm, frm.cboTerm, TermId)
        Choose(frm, frm.cboTrial, TrialId)
        Return frm
    End Function

    ''' <summary>
    ''' Fails the first sign-in and passes the second, then checks the sheet the server stored, its
    ''' batch record and the signed-in state.
    ''' </summary>
    <Fact>
    Public Sub UploadToWeb_SignsInToThePortalAndUploadsTheMarkSheet()
        Start()
        AddMarks()
        web.AddPortalAccount("1", "secret")
        Dim frm = OpenUploadToWeb()
        loginPasswords.Enqueue("wrong")
        loginPasswords.Enqueue("secret")
        ' The timer must be running before the click, because btnUpload does not return until the
        ' upload finishes; the sign-in form it shows can only be answered from Tick events.
        loginTimer = New Timer With {.Interval = 100}
        loginTimer.Start()

        frm.btnUpload.PerformClick()

        ' The refusal from the first, wrong password.
        Assert.Contains(Messages, Function(m) m.StartsWith("Sign in failed.") AndAlso m.Contains("Unauthorized"))
        ' The success message comes last, and its final space-separated word is the batch ID.
        Dim done As String = Messages.Last()
        Assert.StartsWith("Mark Sheet Uploaded Successfully, Batch Id ", done)
        Dim batchId As String = done.Substring(done.LastIndexOf(" "c) + 1)
        ' The server keeps the sheet under portal/<school id>/ with the batch ID as its name
        ' prefix; Single also checks that exactly one such file exists.
        Dim sent As String = File.ReadAllText(Directory.GetFiles(Path.Combine(web.Store, "portal", "1"), batchId & "_*").Single())
        ' Admission numbers 7001 and 7002 are expected to appear as offline IDs 17001 and 17002.
        Assert.Contains("""StudentOfflineId"":17001", sent)
        Assert.Contains("""StudentOfflineId"":17002", sent)
        ' One tab-separated line per batch: batch ID, 1, 1, academic year, then the job kind.
        Assert.Contains(batchId & vbTab & "1" & vbTab & "1" & vbTab & gAcademicYearDesc & vbTab & "MARKSHEET_UPLOAD" & vbTab, File.ReadAllText(Path.Combine(web.Store, "portal", "batches.txt")))
        ' Signed in: the state the callers compare, the password for the uploads, the 10-hour timer, the menu usable again.
        Assert.Equal("z†‰‰|z‹", getParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", conReg))
        ' The password that succeeded is kept in plain form for later uploads.
        Assert.Equal("secret", isAuthenticatedUser)
        Assert.True(Global.RALLEREL.My.MyProject.Forms.MainMenu.Enabled)
        Assert.True(Global.RALLEREL.My.MyProject.Forms.frmUserLogin.Timer1.Enabled)
        ' 36,000,000 ms is 10 hours (36,000 s divided by 3,600).
        Assert.Equal(36000000, Global.RALLEREL.My.MyProject.Forms.frmUserLogin.Timer1.Interval)
        stopTimer()
        ' Disposing the default instance makes My.Forms build a new sign-in form the next time it
        ' is used.
        Global.RALLEREL.My.MyProject.Forms.frmUserLogin.Dispose()
        frm.Close()
    End Sub

    ''' <summary>
    ''' With the maximum raised to 30, 20.5 is still the higher mark, so student 17002 must get rank
    ''' 1.
    ''' </summary>
    <Fact>
    Public Sub UploadToWeb_RanksTheTopStudentFirstWhenThePercentagesRepeat()
        Start()
        AddMarks()
        ' With MaxMark 30, the marks become 60 percent (18/30) and 68.33 percent (20.5/30), while
        ' the stored MarkInPer values stay 72 and 82.
        Exec("UPDATE USACourseSubjectTrial SET MaxMark=? WHERE CourseSubjectTrialId=?", 30, CourseSubjectTrialId)
        web.AddPortalAccount("1", "secret")
        Dim frm = OpenUploadToWeb()
        loginPasswords.Enqueue("secret")
        loginTimer = New Timer With {.Interval = 100}
        loginTimer.Start()

        frm.btnUpload.PerformClick()

        ' The result is captured and the timer and forms are cleaned up before any assertion, so a
        ' failing assertion still leaves them disposed.
        Dim done As String = Messages.Last()
        stopTimer()
        Global.RALLEREL.My.MyProject.Forms.frmUserLogin.Dispose()
        frm.Close()
        Assert.StartsWith("Mark Sheet Uploaded Successfully, Batch Id ", done)
        Dim batchId As String = done.Substring(done.LastIndexOf(" "c) + 1)
        Dim sent As String = File.ReadAllText(Directory.GetFiles(Path.Combine(web.Store, "portal", "1"), batchId & "_*").Single())
        ' 20.5 of 30 (68.33...%) is the top mark of the division and of the subject.
        Dim top As String = sent.Substring(sent.IndexOf("""StudentOfflineId"":17002"))
        ' Cuts the record from 17002 up to the next StudentOfflineId key, or to the end of the
        ' text if 17002 is last; searching from index 1 skips the match at the start.
        top = top.Substring(0, If(top.IndexOf("""StudentOfflineId""", 1) > 0, top.IndexOf("""StudentOfflineId""", 1), top.Length))
        ' The trailing comma and the closing brace stop the rank 1 from matching a prefix such as
        ' 10.
        Assert.Contains("""ExamRank"":1,", top)
        Assert.Contains("""SubjectRank"":1}", top)
    End Sub

    ''' <summary>
    ''' Shows the sign-in form directly, with no upload, so only the sign-in path is exercised.
    ''' </summary>
    <Fact>
    Public Sub PortalSignIn_RefusesAWrongPasswordAndKeepsTheSignInForTenHours()
        Start()
        web.AddPortalAccount("1", "secret")
        loginPasswords.Enqueue("wrong")
        loginPasswords.Enqueue("secret")
        loginTimer = New Timer With {.Interval = 100}
        loginTimer.Start()
        Dim login = Global.RALLEREL.My.MyProject.Forms.frmUserLogin

        ' ShowDialog blocks until the form closes; the queued passwords are typed by Tick events
        ' inside its modal loop.
        login.ShowDialog()

        Assert.Contains(Messages, Function(m) m.StartsWith("Sign in failed.") AndAlso m.Contains("Unauthorized"))
        Assert.Equal("z†‰‰|z‹", getParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", conReg))
        Assert.Equal("secret", isAuthenticatedUser)
        Assert.True(login.Timer1.Enabled)
        Assert.Equal(36000000, login.Timer1.Interval)
        stopTimer()
        login.Dispose()
    End Sub

    <Fact>
    Public Sub MarkEntryExchange_UploadsImportsAndCancelsOnTheWebsite()
        Start()
        ' toWeb is given full paths in this folder; the workbook text is plain content that the
        ' server stores as bytes.
        Dim folder As String = "C:\LORRATRA\TOWEB\RALLEREL\markUpload"
        File.WriteAllText(folder & "\A_Maths_Term 1_PT_Tool.xlsx", "workbook of marks")
        Dim upload As frmMarkEntryUpload = Global.RALLEREL.My.MyProject.Forms.frmMarkEntryUpload
        Dim import As frmMarkEntryImport = Global.RALLEREL.My.MyProject.Forms.frmMarkEntryImport
        ' The field is non-public, so it is reached by reflection; it is reset to 0 so that
        ' reading 1 afterwards shows toWeb set it.
        Dim uploadStatus As FieldInfo = GetType(frmMarkEntryUpload).GetField("uploadStatus", BindingFlags.NonPublic Or BindingFlags.Instance)
        uploadStatus.SetValue(upload, 0)

        ' The third argument is a query-string fragment. EntryType=2 matches the "2" folder the
        ' file lands in, the folder where the tool sheet also goes, while assessment sheets go to
        ' "1".
        toWeb("Mark Entry Upload", folder & "\A_Maths_Term 1_PT_Tool.xlsx", "&EntryType=2&UserId=1&UserName=admin&DivisionName=A")
        Assert.Equal(1, CInt(uploadStatus.GetValue(upload)))
        Dim stored As String = Path.Combine(web.Store, "website", "1", "2", "A_Maths_Term 1_PT_Tool.xlsx")
        Assert.Equal("workbook of marks", File.ReadAllText(stored))

        Dim importedFile As String = Path.Combine(RunFolder, "imported.xlsx")
        ' Redirects where the import writes the downloaded workbook, so the test can read it back
        ' from RunFolder.
        GetType(frmMarkEntryImport).GetField("markImportExcelDir", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(import, importedFile)
        toWeb("Mark Entry Import", "&EntryType=2&UserId=1&UserName=admin&filename=A_Maths_Term 1_PT_Tool.xlsx&rand=55")
        Assert.Equal("workbook of marks", File.ReadAllText(importedFile))

        ' Reset so that reading 1 afterwards shows the cancel call set it.
        upload.CancelStatus = 0
        toWeb("Mark Entry Upload Cancel", "&EntryType=2&UserId=1&UserName=admin&filename=A_Maths_Term 1_PT_Tool.xlsx")
        Assert.Equal(1, upload.CancelStatus)
        ' Cancelling removes the stored copy from the server.
        Assert.False(File.Exists(stored))
        ' No message box is raised anywhere in the upload, import and cancel exchange.
        Assert.Empty(Messages)
    End Sub
    ''' <summary>A teacher (user 702, password "t" unless given) allotted the subject in division A.</summary>
    Private Shared Sub AllotToTeacher(Optional ByVal password As String = "t")
        ' Built as a command rather than through Exec so the encrypted password can go in as the
        ' single ? parameter; the other values are literals.
        Dim cmd = conReg.CreateCommand()
        cmd.CommandText = "INSERT INTO Users (UserID, Name, UPassword, UserPowerID, StDefault) VALUES (702, 'teacher', ?, 2, 0)"
        cmd.Parameters.AddWithValue("@UPassword", Encrypt(password))
        cmd.ExecuteNonQuery()
        ' This allotment links teacher 702 to the course subject and division 701, which lets the
        ' user picker offer the teacher.
        Exec("INSERT INTO USAUserPower (PowerId, UserId, CourseSubjectId, DivisionId) VALUES (?,?,?,?)", 701, 702, CourseSubjectId, DivisionId)
    End Sub

    ''' <summary>Opens Mark Entry Upload as its menu does and picks the teacher, course, part, assessment type, term and assessment.</summary>
    Private Shared Function OpenMarkEntryUpload() As frmMarkEntryUpload
        ' User 702 is the teacher added by AllotToTeacher, so that helper must run first.
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmMarkEntryUpload)
        Choose(frm, frm.cboUser, 702)
        Choose(frm, frm.cboCourse, CourseId)
        Choose(frm, frm.cboPart, CInt(gcnstPart1Id))
        Choose(frm, frm.cboAssessment, AssessmentId)
        Choose(frm, frm.cboTerm, TermId)
        Choose(frm, frm.cboTrial, TrialId)
        Return frm
    End Function

    <Fact>
    Public Sub MarkEntryUpload_SendsTheTeachersSheetToTheWebsiteAndCancelTakesItBack()
        Start()
        AddMarks()
        AllotToTeacher()
        Dim frm = OpenMarkEntryUpload()

        frm.btnUpload.PerformClick()

        ' The assessment sheet is stored in folder 1/1; the tool sheet in the tool test lands in
        ' 1/2.
        Dim folder As String = Path.Combine(web.Store, "website", "1", "1")
        Dim sent As String = Directory.GetFiles(folder, "*.xlsx").Single()
        Assert.Equal("A_Maths_Term 1_PT 1_Assessment.xlsx", Path.GetFileName(sent))
        ' Reading the sheet goes through Excel interop, so Excel must be installed where the tests
        ' run.
        Dim book = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(sent)
        Dim admissions = CType(book.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet), entries = CType(book.Worksheets(2), Microsoft.Office.Interop.Excel.Worksheet)
        ' The first worksheet lists admission numbers from row 5 down, one row per student in
        ' class-number order.
        Assert.Equal({"7001", "7002"}, {"A5", "A6"}.Select(Function(c) CStr(admissions.Range(c).Value)))
        ' The second worksheet holds class number, name, attendance and mark in columns A to D,
        ' starting at row 5.
        Assert.Equal({"1", "Anu", "P", "18", "2", "Biju", "P", "20.5"}, {"A5", "B5", "C5", "D5", "A6", "B6", "C6", "D6"}.Select(Function(c) CStr(entries.Range(c).Value)))
        ' The server logs each upload request's query, which must name the teacher's user ID.
        Assert.Contains("UserId=702", File.ReadAllText(Path.Combine(folder, "uploads.log")))
        Assert.Equal(1, CInt(Exec("SELECT COUNT(*) FROM USAUploadMark WHERE UserId=702 AND CourseSubjectId=? AND DivisionId=? AND TrialId=? AND UploadStatus='Y'", CourseSubjectId, DivisionId, TrialId)))

        ' Reopened with the same picks so that btnCancel targets the upload just made.
        frm = OpenMarkEntryUpload()
        frm.btnCancel.PerformClick()
        frm.Close()
        ' The three messages come in order: upload success, the delete confirmation, then the
        ' deletion result, which shows the confirmation was answered so the delete went ahead.
        Assert.Equal({"Uploaded successfully", "Uploaded details and Online Mark entries of specified Criteria will be deleted!" & vbCrLf & "Do you want to continue ?", "Uploaded details deleted successfully"}, Messages.ToArray())

        Assert.Empty(Directory.GetFiles(folder, "*.xlsx"))
        ' After the cancel, no upload row is left with status Y.
        Assert.Equal(0, CInt(Exec("SELECT COUNT(*) FROM USAUploadMark WHERE UploadStatus='Y'")))
    End Sub
    <Fact>
    Public Sub MarkEntryImport_BringsTheTeachersMarksBackFromTheWebsite()
        Start()
        AddMarks()
        AllotToTeacher()
        Dim upload = OpenMarkEntryUpload()
        upload.btnUpload.PerformClick()
        upload.Close()
        ' The teacher enters 21 for Anu and marks Biju absent on the website's copy of the sheet.
        Dim sheet As String = Path.Combine(web.Store, "website", "1", "1", "A_Maths_Term 1_PT 1_Assessment.xlsx")
        Dim book = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(sheet)
        Dim entries = CType(book.Worksheets(2), Microsoft.Office.Interop.Excel.Worksheet)
        ' D5 is Anu's mark cell and C6 is Biju's attendance cell, per the layout checked in the
        ' upload test.
        entries.Range("D5").Value = "21"
        entries.Range("C6").Value = "A"
        ' Saved over the same path, so the server serves the edited copy on import.
        book.SaveAs(sheet)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmMarkEntryImport)
        Choose(frm, frm.cboUser, 702)
        Choose(frm, frm.cboCourse, CourseId)
        Choose(frm, frm.cboPart, CInt(gcnstPart1Id))
        Choose(frm, frm.cboAssessment, AssessmentId)
        Choose(frm, frm.cboTerm, TermId)
        Choose(frm, frm.cboTrial, TrialId)
        ' With chkRplceMrkEntry ticked, the rows for 7001 and 7002 are expected to end as 21/P and
        ' no mark/A.
        frm.chkRplceMrkEntry.Checked = True

        frm.btnImport.PerformClick()
        frm.Close()

        Assert.Equal({"Uploaded successfully", "Imported successfully"}, Messages.ToArray())
        ' The marks are read through conSchool, not conReg.
        Dim dt = getDataTable("SELECT AdmissionNo, Mark, Attendance FROM USATrialMarkEntryDet ORDER BY AdmissionNo", conSchool)
        ' CDec drops trailing zeros (21.00 becomes "21"), and a null mark becomes an empty field,
        ' so Biju's row reads "7002::A".
        Assert.Equal({"7001:21:P", "7002::A"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("AdmissionNo") & ":" & If(IsDBNull(r("Mark")), "", CStr(CDec(r("Mark")))) & ":" & r("Attendance")))
    End Sub

    ''' <summary>The teacher's password has characters that a query string reserves; the website gets it whole and the file names after it.</summary>
    <Fact>
    Public Sub MarkEntryUploadCancelAndImport_SendTheTeachersPasswordWhole()
        Start()
        AddMarks()
        ' The password holds &, #, +, a space and %, each of which a query string reserves or
        ' treats specially.
        AllotToTeacher("t&1#+ %")
        Dim folder As String = Path.Combine(web.Store, "website", "1", "1")
        Dim upload = OpenMarkEntryUpload()
        upload.btnUpload.PerformClick()
        upload.Close()
        ' The log must show the password unescaped, followed directly by the DivisionName and
        ' SubjectName pairs.
        Assert.Contains("Password=t&1#+ %&DivisionName=A&SubjectName=Maths", File.ReadAllText(Path.Combine(folder, "uploads.log")))
        upload = OpenMarkEntryUpload()
        upload.btnCancel.PerformClick()
        upload.Close()
        ' The cancel, sent with the same password, removed the sheet.
        Assert.Empty(Directory.GetFiles(folder, "*.xlsx"))
        ' Uploaded again so the import that follows has a sheet to fetch.
        upload = OpenMarkEntryUpload()
        upload.btnUpload.PerformClick()
        upload.Close()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmMarkEntryImport)
        Choose(frm, frm.cboUser, 702)
        Choose(frm, frm.cboCourse, CourseId)
        Choose(frm, frm.cboPart, CInt(gcnstPart1Id))
        Choose(frm, frm.cboAssessment, AssessmentId)
        Choose(frm, frm.cboTerm, TermId)
        Choose(frm, frm.cboTrial, TrialId)
        frm.btnImport.PerformClick()
        frm.Close()

        ' Five messages in order: upload, delete confirmation, deletion, the second upload, then
        ' the import.
        Assert.Equal({"Uploaded successfully", "Uploaded details and Online Mark entries of specified Criteria will be deleted!" & vbCrLf & "Do you want to continue ?", "Uploaded details deleted successfully", "Uploaded successfully", "Imported successfully"}, Messages.ToArray())
    End Sub

    ''' <summary>After the upload the teacher is also allotted a tool of an optional subject, in an allotment row of its own.</summary>
    <Fact>
    Public Sub MarkEntryUploadCancel_TakesTheSheetBackBesideAnOptionalSubjectsTool()
        ' Checks that the extra allotment row for the optional subject's tool does not stop the
        ' cancel.
        Start()
        AddMarks()
        AllotToTeacher()
        Dim frm = OpenMarkEntryUpload()
        frm.btnUpload.PerformClick()
        frm.Close()
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 703, "Statistics", "STA", "N")
        ' Added only after the upload, as a second USAUserPower row for the same teacher, course
        ' subject and division, carrying SubjectId 703 and ToolId 101.
        Exec("INSERT INTO USAUserPower (PowerId, UserId, CourseSubjectId, DivisionId, SubjectId, ToolId) VALUES (?,?,?,?,?,?)", 702, 702, CourseSubjectId, DivisionId, 703, 101)

        frm = OpenMarkEntryUpload()
        frm.btnCancel.PerformClick()
        frm.Close()

        Assert.Equal({"Uploaded successfully", "Uploaded details and Online Mark entries of specified Criteria will be deleted!" & vbCrLf & "Do you want to continue ?", "Uploaded details deleted successfully"}, Messages.ToArray())
        ' The cancel still clears the Y status despite the second allotment row.
        Assert.Equal(0, CInt(Exec("SELECT COUNT(*) FROM USAUploadMark WHERE UploadStatus='Y'")))
    End Sub

    ''' <summary>The teacher also has a sub-subject; the subject's datewise lock is dated next month and the sub-subject's lock row is not finalised and has no date.</summary>
    <Fact>
    Public Sub MarkEntryUploadAndImport_PassASubSubjectLockRowWithoutADate()
        ' Checks that upload and import both go through with a sub-subject lock row that has no
        ' date.
        Start()
        AddMarks()
        AllotToTeacher()
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 702, "Algebra", "ALG", "N")
        Exec("INSERT INTO USAUserPowerSubSubject (UserPowerSubSubjectId, UserId, CourseSubjectId, DivisionId, SubjectId) VALUES (?,?,?,?,?)", 701, 702, CourseSubjectId, DivisionId, 702)
        ' The subject's lock row is not finalised, and its LockDate lies one month ahead.
        Exec("INSERT INTO USAUserPowerFinal (FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate) VALUES (?,?,?,?,?,?)", 701, CourseSubjectId, DivisionId, CourseSubjectTrialId, "N", Date.Today.AddMonths(1))
        ' The sub-subject's lock row is also not finalised, with a null LockDate.
        Exec("INSERT INTO USAUserPowerFinalSubSubject (FinalSubSubjectId, FinalId, SubSubjectId, Finalised, LockDate) VALUES (?,?,?,?,?)", 701, 701, 702, "N", DBNull.Value)
        Dim upload = OpenMarkEntryUpload()
        upload.btnUpload.PerformClick()
        upload.Close()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmMarkEntryImport)
        Choose(frm, frm.cboUser, 702)
        Choose(frm, frm.cboCourse, CourseId)
        Choose(frm, frm.cboPart, CInt(gcnstPart1Id))
        Choose(frm, frm.cboAssessment, AssessmentId)
        Choose(frm, frm.cboTerm, TermId)
        Choose(frm, frm.cboTrial, TrialId)
        frm.btnImport.PerformClick()
        frm.Close()

        Assert.Equal({"Uploaded successfully", "Imported successfully"}, Messages.ToArray())
    End Sub

    ''' <summary>The trial has two tools (Oral, max 10, and Written, max 15) whose marks were entered; the teacher's tool sheet goes to the website beside the trial's.</summary>
    <Fact>
    Public Sub MarkEntryUpload_SendsTheToolMarksSheet()
        ' Checks that tool marks are sent in their own tool sheet.
        Start()
        AddMarks()
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 701, "Oral")
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 702, "Written")
        ' The tool maxima, 10 and 15, add up to the trial's MaxMark of 25.
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder) VALUES (?,?,?,?,?)", 701, CourseSubjectTrialId, 701, 10, 1)
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder) VALUES (?,?,?,?,?)", 702, CourseSubjectTrialId, 702, 15, 2)
        ' Anu's tool marks, 8 and 10, add up to her trial mark of 18; Biju's, 9 and 11.5, add up
        ' to 20.5.
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark) VALUES (?,?,?,?)", 7011, 7001, 701, 8)
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark) VALUES (?,?,?,?)", 7012, 7001, 702, 10)
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark) VALUES (?,?,?,?)", 7021, 7002, 701, 9)
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark) VALUES (?,?,?,?)", 7022, 7002, 702, 11.5)
        AllotToTeacher()
        Dim frm = OpenMarkEntryUpload()

        frm.btnUpload.PerformClick()
        frm.Close()

        Assert.Equal({"Uploaded successfully"}, Messages.ToArray())
        ' The tool sheet lands in folder 1/2 and is named with a _Tool suffix.
        Dim sent As String = Directory.GetFiles(Path.Combine(web.Store, "website", "1", "2"), "*.xlsx").Single()
        Assert.Equal("A_Maths_Term 1_PT 1_Tool.xlsx", Path.GetFileName(sent))
        Dim entries = CType(New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(sent).Worksheets(2), Microsoft.Office.Interop.Excel.Worksheet)
        ' Row 4 holds the tool names and row 5 their maxima in columns D and E; student rows start
        ' at row 6, with one tool mark per column.
        Assert.Equal({"Oral", "10", "Written", "15", "1", "Anu", "P", "8", "10", "2", "Biju", "P", "9", "11.5"}, {"D4", "D5", "E4", "E5", "A6", "B6", "C6", "D6", "E6", "A7", "B7", "C7", "D7", "E7"}.Select(Function(c) CStr(entries.Range(c).Value)))
    End Sub
End Class
