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
    Public ReadOnly Port As Integer
    Public ReadOnly Store As String
    Private ReadOnly server As Process

    Public Sub New()
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Store = Path.Combine(Path.GetTempPath(), "rallerel-webstore-" & Guid.NewGuid().ToString("N"))
        Dim exe As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(WebServerFixture).Assembly.Location), "..", "..", "..", "..", "..", "stubs", "WebServer", "bin", "Debug", "net48", "WebServer.exe"))
        server = New Process With {.StartInfo = New ProcessStartInfo("mono", """" & exe & """ " & Port & " """ & Store & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        server.Start()
        server.BeginOutputReadLine()
        Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", "http://127.0.0.1:" & Port)
        For i As Integer = 1 To 100
            Try
                Using c As New Net.WebClient
                    c.DownloadString("http://127.0.0.1:" & Port & "/")
                End Using
                Exit For
            Catch ex As Net.WebException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>Points the program's website and portal Params (fresh with each test's data) at the server.</summary>
    Public Sub PointParams()
        setParams("WEBSITE-HOST", "127.0.0.1:" & Port, conReg, Nothing)
        setParams("ESS_ONLINE_BASEADDRESS", "http://127.0.0.1:" & Port & "/", conReg, Nothing)
    End Sub

    ''' <summary>The portal account the server accepts (schoolId=password).</summary>
    Public Sub AddPortalAccount(ByVal schoolId As String, ByVal password As String)
        Directory.CreateDirectory(Path.Combine(Store, "portal"))
        File.WriteAllText(Path.Combine(Store, "portal", "accounts.txt"), schoolId & "=" & password & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", Nothing)
        If Not server.HasExited Then server.Kill()
        server.WaitForExit(5000)
        server.Dispose()
    End Sub
End Class

''' <summary>
''' Web jobs (issue 9): Upload to Web with the portal sign-in, the report card upload into the S3
''' bucket and the website's mark entry exchange (toWeb), against the stand-in server. Each test
''' starts behind the licence check with the patch; the web connectivity option is set by the test.
''' </summary>
Public Class WebTests
    Implements IClassFixture(Of WebServerFixture)
    Private ReadOnly web As WebServerFixture

    Public Sub New(ByVal fixture As WebServerFixture)
        web = fixture
    End Sub

    Private Sub Start()
        StartPatched()
        gISWebConnectivity = True
        web.PointParams()
    End Sub

    <Fact>
    Public Sub ReportCardUpload_PutsTheCardsInTheBucketAndSendsTheList()
        Start()
        web.AddPortalAccount("1", "secret")
        Dim folder As String = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\1\RALLEREL\"
        FileIO.FileSystem.CreateDirectory(folder & "REPORTCARDS")
        FileIO.FileSystem.CreateDirectory(folder & "JSON_REPORTCARDS")
        File.WriteAllText(folder & "REPORTCARDS\8001_Term1.pdf", "%PDF-1.4 card of 8001")
        File.WriteAllText(folder & "REPORTCARDS\8002_Term1.pdf", "%PDF-1.4 card of 8002")
        File.WriteAllText(folder & "JSON_REPORTCARDS\cards.json", "{""ReportCards"":[""8001_Term1.pdf"",""8002_Term1.pdf""]}")
        Dim upload As New eSSOnline.UploadData With {.schoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg), .installationId = getParams("INSTALLATION-ID", conReg),
            .academicYear = gAcademicYearDesc, .baseAddress = getParams("ESS_ONLINE_BASEADDRESS", conReg), .bucketName = getParams("ESS_ONLINE_S3PATH", conReg),
            .fileActionKey = "RALLEREL_REPORT_CARDS", .jsonFileName = "cards.json", .password = "secret"}

        Dim batchId As Integer = upload.UploadRALLERELReportCards()

        Assert.True(batchId > 0, upload.onlineResponse)
        Dim bucket As String = Path.Combine(web.Store, "s3", "uasreportcards", "1", gAcademicYearDesc)
        Assert.Equal("%PDF-1.4 card of 8001", File.ReadAllText(Path.Combine(bucket, "8001_Term1.pdf")))
        Assert.Equal("%PDF-1.4 card of 8002", File.ReadAllText(Path.Combine(bucket, "8002_Term1.pdf")))
        Assert.Contains(batchId & vbTab & "1" & vbTab & "1" & vbTab & gAcademicYearDesc & vbTab & "RALLEREL_REPORT_CARDS" & vbTab & "cards.json", File.ReadAllText(Path.Combine(web.Store, "portal", "batches.txt")))
    End Sub

    <Fact>
    Public Sub MarkEntryExchange_UploadsImportsAndCancelsOnTheWebsite()
        Start()
        Dim folder As String = "C:\LORRATRA\TOWEB\RALLEREL\markUpload"
        FileIO.FileSystem.CreateDirectory(folder)
        File.WriteAllText(folder & "\A_Maths_Term 1_PT_Tool.xlsx", "workbook of marks")
        Dim upload As frmMarkEntryUpload = Global.RALLEREL.My.MyProject.Forms.frmMarkEntryUpload
        Dim import As frmMarkEntryImport = Global.RALLEREL.My.MyProject.Forms.frmMarkEntryImport
        Dim uploadStatus As FieldInfo = GetType(frmMarkEntryUpload).GetField("uploadStatus", BindingFlags.NonPublic Or BindingFlags.Instance)
        uploadStatus.SetValue(upload, 0)

        toWeb("Mark Entry Upload", folder & "\A_Maths_Term 1_PT_Tool.xlsx", "&EntryType=2&UserId=1&UserName=admin&DivisionName=A")
        Assert.Equal(1, CInt(uploadStatus.GetValue(upload)))
        Dim stored As String = Path.Combine(web.Store, "website", "1", "2", "A_Maths_Term 1_PT_Tool.xlsx")
        Assert.Equal("workbook of marks", File.ReadAllText(stored))

        Dim importedFile As String = Path.Combine(RunFolder, "imported.xlsx")
        GetType(frmMarkEntryImport).GetField("markImportExcelDir", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(import, importedFile)
        toWeb("Mark Entry Import", "&EntryType=2&UserId=1&UserName=admin&filename=A_Maths_Term 1_PT_Tool.xlsx&rand=55")
        Assert.Equal("workbook of marks", File.ReadAllText(importedFile))

        upload.CancelStatus = 0
        toWeb("Mark Entry Upload Cancel", "&EntryType=2&UserId=1&UserName=admin&filename=A_Maths_Term 1_PT_Tool.xlsx")
        Assert.Equal(1, upload.CancelStatus)
        Assert.False(File.Exists(stored))
        Assert.Empty(Messages)
    End Sub
End Class
