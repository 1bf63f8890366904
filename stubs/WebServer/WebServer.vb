' Stand-in for the servers RALLEREL talks to, which can't be had here: the school website's
' /AdministrativeTools/*.php pages (mdlGeneral.toWeb), the eSS Online portal (eSSOnline.UploadData,
' frmUserLogin), the S3 bucket (AWS SDK with AWS_ENDPOINT_URL_S3), the SMS provider URLs of
' clsSMSPack and the internet check (http://www.google.com).
' It listens on 127.0.0.1:<port> (default 8765), and on 127.0.0.1:80 for those provider and check
' host names that the hosts file maps to 127.0.0.1. Everything it receives is kept in the store
' folder (default ./webstore) and every answer is made from what is kept there.
'   mono WebServer.exe [port] [storeFolder]
Imports System.IO
Imports System.Net
Imports System.Text

Module WebServer
    Dim store As String
    ReadOnly latin1 As Encoding = Encoding.GetEncoding(28591)
    ' Hosts whose fixed http:// addresses the program opens (clsSMSPack, isNetwork).
    ReadOnly port80Hosts As String() = {"www.google.com", "user.gjsms.net", "www.full2ads.com", "alerts.gjinfotech.net", "lm5.gjinfotech.net", "lm6.gjinfotech.net"}
    Const startCredits As Integer = 100

    Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8765)
        store = Path.GetFullPath(If(args.Length > 1, args(1), "webstore"))
        Directory.CreateDirectory(store)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        For Each h In port80Hosts
            ' Only names that resolve to this machine alone are served; others are left out.
            Try
                Dim addrs = Dns.GetHostAddresses(h)
                If addrs.Length > 0 AndAlso addrs.All(Function(a) IPAddress.IsLoopback(a)) Then listener.Prefixes.Add("http://" & h & ":80/")
            Catch
            End Try
        Next
        listener.Start()
        Console.WriteLine("WebServer listening: " & String.Join(" ", listener.Prefixes) & " store " & store)
        Do
            Dim ctx = listener.GetContext()
            Try
                Handle(ctx)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.ToString())
                Try
                    Reply(ctx, 500, ex.Message)
                Catch
                End Try
            End Try
        Loop
    End Sub

    Sub Handle(ctx As HttpListenerContext)
        Dim req = ctx.Request
        Dim host = req.Url.Host.ToLowerInvariant()
        Dim urlPath = Uri.UnescapeDataString(req.Url.AbsolutePath)
        Dim q = ParseQuery(req.Url.Query)
        Dim body As Byte()
        Using ms As New MemoryStream
            req.InputStream.CopyTo(ms)
            body = ms.ToArray()
        End Using
        Console.WriteLine(req.HttpMethod & " " & host & " " & req.RawUrl & " (" & body.Length & " bytes)")

        If host <> "127.0.0.1" AndAlso host <> "localhost" AndAlso host <> "www.google.com" Then
            Sms(ctx, host, urlPath, q)
        ElseIf req.HttpMethod = "PUT" OrElse (req.HttpMethod <> "POST" AndAlso urlPath.Length > 1 AndAlso Directory.Exists(Path.Combine(store, "s3", SafeName(urlPath.TrimStart("/"c).Split("/"c)(0))))) Then
            S3(ctx, urlPath.TrimStart("/"c), req, body)
        ElseIf urlPath.StartsWith("/AdministrativeTools/", StringComparison.OrdinalIgnoreCase) Then
            Website(ctx, urlPath.Substring(21).ToLowerInvariant(), q, req, body)
        ElseIf req.HttpMethod = "POST" AndAlso (urlPath.EndsWith("/login") OrElse urlPath.EndsWith("/upload")) Then
            Portal(ctx, urlPath.Substring(urlPath.LastIndexOf("/"c) + 1), q, req, body)
        ElseIf urlPath = "/" Then
            Reply(ctx, 200, "<html><body>ok</body></html>")
        Else
            Reply(ctx, 404, "Not found")
        End If
    End Sub

    ' ---- school website: /AdministrativeTools/*.php -------------------------------------------
    Sub Website(ctx As HttpListenerContext, page As String, q As Dictionary(Of String, String), req As HttpListenerRequest, body As Byte())
        Dim orgFolder = Path.Combine(store, "website", SafeName(Value(q, "ORGID")))
        Select Case page
            Case "uploadmarkentry.php", "uploadrallerelassessmententry.php"
                Dim sub1 = If(page = "uploadmarkentry.php", SafeName(Value(q, "EntryType")), "assessment")
                Dim fileName As String = Nothing
                Dim data = MultipartFile(req.ContentType, body, fileName)
                If data Is Nothing OrElse fileName = "" Then
                    Reply(ctx, 400, "No file received")
                    Return
                End If
                Dim folder = Path.Combine(orgFolder, sub1)
                Directory.CreateDirectory(folder)
                File.WriteAllBytes(Path.Combine(folder, fileName), data)
                If page = "uploadmarkentry.php" Then
                    File.AppendAllText(Path.Combine(folder, "uploads.log"), fileName & vbTab & String.Join("&", q.Select(Function(p) p.Key & "=" & p.Value)) & vbLf)
                    Reply(ctx, 200, fileName & " upload successfully")
                Else
                    Reply(ctx, 200, "File Uploaded Successfully")
                End If
            Case "downloadmarkentry.php"
                Dim f = Path.Combine(orgFolder, SafeName(Value(q, "EntryType")), SafeName(Value(q, "filename")))
                If File.Exists(f) Then
                    Reply(ctx, 200, File.ReadAllBytes(f), "application/octet-stream")
                Else
                    Reply(ctx, 200, New Byte() {}, "application/octet-stream")
                End If
            Case "deletemarkentry.php"
                Dim f = Path.Combine(orgFolder, SafeName(Value(q, "EntryType")), SafeName(Value(q, "filename")))
                If File.Exists(f) Then
                    File.Delete(f)
                    Reply(ctx, 200, "Deleted successfully")
                Else
                    Reply(ctx, 200, "File not found")
                End If
            Case Else
                Reply(ctx, 404, "Not found")
        End Select
    End Sub

    ' ---- eSS Online portal: POST <base>login, <base>upload --------------------------------------
    ' Accounts are lines "schoolId=password" in <store>/portal/accounts.txt; requests carry them
    ' as HTTP Basic authorization.
    Sub Portal(ctx As HttpListenerContext, page As String, q As Dictionary(Of String, String), req As HttpListenerRequest, body As Byte())
        Dim schoolId As String = Nothing
        If Not Authorized(req, schoolId) Then
            Json(ctx, 403, "403", "Invalid school id or password", "Unauthorized")
            Return
        End If
        Select Case page
            Case "login"
                Json(ctx, 200, "200", "Signed in", schoolId)
            Case "upload"
                Dim fileName As String = Nothing
                Dim data = MultipartFile(req.ContentType, body, fileName)
                If data Is Nothing OrElse fileName = "" Then
                    Json(ctx, 400, "400", "No file received", "BadRequest")
                    Return
                End If
                Dim action = Value(q, "fileActionKey")
                If action = "RALLEREL_REPORT_CARDS" Then
                    ' The listed report cards must already be in the bucket under schoolId/year/.
                    Dim text = Encoding.UTF8.GetString(data)
                    Dim s3Folder = Path.Combine(store, "s3", SafeName(Value(q, "bucketName")), SafeName(schoolId), SafeName(Value(q, "academicYear")))
                    For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(text, """([^""\\]*(?:\\.[^""\\]*)*\.pdf)""")
                        Dim pdf = System.Text.RegularExpressions.Regex.Unescape(m.Groups(1).Value)
                        If Not File.Exists(Path.Combine(s3Folder, SafeName(pdf))) Then
                            Json(ctx, 400, "400", "Report card " & pdf & " is not in the bucket", "BadRequest")
                            Return
                        End If
                    Next
                End If
                Dim portalFolder = Path.Combine(store, "portal")
                Dim batchFile = Path.Combine(portalFolder, "batches.txt")
                Dim batchId = If(File.Exists(batchFile), File.ReadAllLines(batchFile).Length, 0) + 1
                Dim folder = Path.Combine(portalFolder, SafeName(schoolId))
                Directory.CreateDirectory(folder)
                File.WriteAllBytes(Path.Combine(folder, batchId & "_" & fileName), data)
                File.AppendAllText(batchFile, batchId & vbTab & schoolId & vbTab & Value(q, "installationId") & vbTab & Value(q, "academicYear") & vbTab & action & vbTab & fileName & vbLf)
                Json(ctx, 200, "200", "File upload successfully", CStr(batchId))
            Case Else
                Json(ctx, 404, "404", "Not found", "NotFound")
        End Select
    End Sub

    Function Authorized(req As HttpListenerRequest, ByRef schoolId As String) As Boolean
        Dim auth = req.Headers("Authorization")
        If auth Is Nothing OrElse Not auth.StartsWith("Basic ") Then Return False
        Dim pair = Encoding.UTF8.GetString(Convert.FromBase64String(auth.Substring(6)))
        Dim i = pair.IndexOf(":"c)
        If i <= 0 Then Return False
        schoolId = pair.Substring(0, i)
        Dim accounts = Path.Combine(store, "portal", "accounts.txt")
        If Not File.Exists(accounts) Then Return False
        Return File.ReadAllLines(accounts).Contains(pair.Substring(0, i) & "=" & pair.Substring(i + 1))
    End Function

    ' ---- S3 bucket, path style: PUT/GET/HEAD /<bucket>/<key> ------------------------------------
    Sub S3(ctx As HttpListenerContext, bucketKey As String, req As HttpListenerRequest, body As Byte())
        ' Neither the Authorization header nor any request signature is checked, so every PUT and
        ' GET is accepted. S3 answers unsigned or wrongly signed requests with 403.
        Dim parts = bucketKey.Split(New Char() {"/"c}, 2)
        ' A path with only a bucket name is refused here. In S3, PUT /bucket creates the bucket
        ' and GET /bucket lists its objects.
        If parts.Length < 2 OrElse parts(1) = "" Then
            Reply(ctx, 400, "<Error><Code>InvalidRequest</Code></Error>", "application/xml")
            Return
        End If
        ' Each key segment passes through SafeName, so keys are not opaque as in S3. For example,
        ' "a//b" becomes "a/_/b" and so lands in the same file as "a/_/b" itself, and a segment
        ' containing "\" keeps only the text after it.
        Dim f = Path.Combine(store, "s3", SafeName(parts(0)), String.Join(Path.DirectorySeparatorChar, parts(1).Split("/"c).Select(Function(s) SafeName(s))))
        If req.HttpMethod = "PUT" Then
            Dim sha = req.Headers("x-amz-content-sha256")
            ' Chunk signatures are stripped by AwsChunkedDecode without being verified, whereas S3
            ' rejects a chunk whose signature does not match.
            If (sha IsNot Nothing AndAlso sha.StartsWith("STREAMING-")) OrElse ("" & req.Headers("Content-Encoding")).Contains("aws-chunked") Then body = AwsChunkedDecode(body)
            ' Folders for the bucket and for the key's prefixes are made on demand. A PUT
            ' therefore succeeds for a bucket that was never created, where S3 answers
            ' NoSuchBucket.
            Directory.CreateDirectory(Path.GetDirectoryName(f))
            File.WriteAllBytes(f, body)
            ctx.Response.Headers.Add("ETag", """" & BitConverter.ToString(System.Security.Cryptography.MD5.Create().ComputeHash(body)).Replace("-", "").ToLowerInvariant() & """")
            Reply(ctx, 200, New Byte() {}, "application/xml")
        ElseIf File.Exists(f) Then
            ' The object comes back as application/octet-stream whatever Content-Type it was
            ' uploaded with. S3 returns the stored type and metadata headers as well.
            Reply(ctx, 200, File.ReadAllBytes(f), "application/octet-stream")
        Else
            ' The error body holds only the Code element, without the Message, Key and RequestId
            ' that S3 includes.
            Reply(ctx, 404, "<Error><Code>NoSuchKey</Code></Error>", "application/xml")
        End If
    End Sub

    ' aws-chunked: "<hex size>[;chunk-signature=..]\r\n<data>\r\n" ... "0..\r\n" then trailers.
    Function AwsChunkedDecode(body As Byte()) As Byte()
        Dim outp As New MemoryStream
        Dim pos = 0
        Do While pos < body.Length
            Dim lineEnd = pos
            Do While lineEnd + 1 < body.Length AndAlso Not (body(lineEnd) = 13 AndAlso body(lineEnd + 1) = 10)
                lineEnd += 1
            Loop
            Dim header = Encoding.ASCII.GetString(body, pos, lineEnd - pos)
            Dim size = Convert.ToInt32(header.Split(";"c)(0).Trim(), 16)
            If size = 0 Then Exit Do
            outp.Write(body, lineEnd + 2, size)
            pos = lineEnd + 2 + size + 2
        Loop
        Return outp.ToArray()
    End Function

    ' ---- SMS providers (the fixed addresses in clsSMSPack) --------------------------------------
    ' Each message is a line in <store>/sms/messages.txt; <store>/sms/credits.txt holds what is
    ' left (100 at the start).
    Sub Sms(ctx As HttpListenerContext, host As String, urlPath As String, q As Dictionary(Of String, String))
        Dim lp = urlPath.ToLowerInvariant()
        Dim provider As String = Nothing, toNos As String = Nothing, msg As String = Nothing, sender As String = Nothing
        Dim isBalance = False
        Select Case host
            Case "user.gjsms.net"
                If lp = "/api/v1/sms/single.json" Then
                    provider = "MOB" : toNos = Value(q, "msisdn") : msg = Value(q, "text") : sender = Value(q, "sender_id")
                ElseIf lp.EndsWith("/balance.json") Then
                    isBalance = True
                End If
            Case "www.full2ads.com"
                If lp = "/app/smsapi/index.php" Then
                    provider = "LM3" : toNos = Value(q, "contacts") : msg = Value(q, "msg") : sender = Value(q, "senderid")
                ElseIf lp.Contains("/getbalance/") Then
                    isBalance = True
                End If
            Case "alerts.gjinfotech.net"
                If Value(q, "method") = "sms" Then
                    provider = "LM4" : toNos = Value(q, "to") : msg = Value(q, "message") : sender = Value(q, "sender")
                ElseIf Value(q, "method") = "account.credits" Then
                    isBalance = True
                End If
            Case "lm5.gjinfotech.net"
                If Value(q, "action") = "push_sms" Then
                    provider = "LM5" : toNos = Value(q, "number") : msg = Value(q, "message") : sender = Value(q, "sender")
                ElseIf Value(q, "action") = "get_balance" Then
                    isBalance = True
                End If
            Case "lm6.gjinfotech.net"
                If lp = "/sendsms" Then
                    provider = "LM6" : toNos = Value(q, "to") : msg = Value(q, "msg") : sender = Value(q, "senderid")
                ElseIf lp.StartsWith("/creditsleft/") Then
                    isBalance = True
                End If
        End Select
        Dim smsFolder = Path.Combine(store, "sms")
        Directory.CreateDirectory(smsFolder)
        Dim creditsFile = Path.Combine(smsFolder, "credits.txt")
        Dim credits = If(File.Exists(creditsFile), CInt(File.ReadAllText(creditsFile).Trim()), startCredits)
        Dim msgFile = Path.Combine(smsFolder, "messages.txt")
        Dim sent = If(File.Exists(msgFile), File.ReadAllLines(msgFile).Length, 0)

        If isBalance Then
            Select Case host
                Case "user.gjsms.net"
                    Reply(ctx, 200, "{""status"":""Success"",""data"":[{""route"":""TRANS"",""credits"":" & credits & ",""sent"":" & sent & "}]}")
                Case "www.full2ads.com"
                    Reply(ctx, 200, "[{""ROUTE_ID"":""1"",""BALANCE"":""" & credits & """}]")
                Case "alerts.gjinfotech.net"
                    Reply(ctx, 200, "{""status"":""OK"",""data"":{""credits"":""" & credits & """}}")
                Case Else
                    Reply(ctx, 200, CStr(credits))
            End Select
            Return
        End If
        If provider Is Nothing Then
            ' The provider's home page: what activeProvider opens to see the site is up.
            Reply(ctx, If(urlPath = "/", 200, 404), If(urlPath = "/", "<html><body>" & host & "</body></html>", "Not found"))
            Return
        End If
        Dim numbers = toNos.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        If numbers.Length = 0 OrElse msg = "" OrElse numbers.Length > credits Then
            Dim why = If(numbers.Length > credits, "Insufficient credits", "Invalid request")
            Select Case provider
                Case "MOB" : Reply(ctx, 200, "{""status"":""Error"",""message"":""" & why & """}")
                Case "LM4" : Reply(ctx, 200, "{""status"":""A401"",""message"":""" & why & """}")
                Case Else : Reply(ctx, 200, "ERROR: " & why)
            End Select
            Return
        End If
        Dim ids As New List(Of String)
        For Each n In numbers
            sent += 1
            ids.Add(CStr(sent))
            File.AppendAllText(msgFile, sent & vbTab & provider & vbTab & n & vbTab & sender & vbTab & msg.Replace("\", "\\").Replace(vbCr, "").Replace(vbLf, "\n") & vbLf)
        Next
        credits -= numbers.Length
        File.WriteAllText(creditsFile, CStr(credits))
        Select Case provider
            Case "MOB" : Reply(ctx, 200, "{""status"":""Success"",""data"":{""id"":""" & ids(0) & """,""credits_left"":" & credits & "}}")
            Case "LM3" : Reply(ctx, 200, "SMS-SHOOT-ID/" & String.Join(",", ids))
            Case "LM4" : Reply(ctx, 200, "{""status"":""OK"",""data"":[{""id"":""" & ids(0) & """}],""message"":""Campaign of " & numbers.Length & " numbers Submitted successfully.""}")
            Case "LM5" : Reply(ctx, 200, String.Join(",", numbers.Select(Function(n, i) ids(i) & ":91" & Right(n, 10))))
            Case Else : Reply(ctx, 200, ids(0))
        End Select
    End Sub

    ' ---- helpers ---------------------------------------------------------------------------------
    Function ParseQuery(query As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pair In query.TrimStart("?"c).Split("&"c)
            If pair = "" Then Continue For
            Dim i = pair.IndexOf("="c)
            Dim k = Unescape(If(i < 0, pair, pair.Substring(0, i)))
            d(k) = If(i < 0, "", Unescape(pair.Substring(i + 1)))
        Next
        Return d
    End Function

    Function Unescape(s As String) As String
        Try
            Return Uri.UnescapeDataString(s.Replace("+", " "))
        Catch
            Return s
        End Try
    End Function

    Function Value(q As Dictionary(Of String, String), key As String) As String
        Return If(q.ContainsKey(key), q(key), "")
    End Function

    ' A file or folder name without any folder part (a client may send a Windows path).
    Function SafeName(name As String) As String
        name = "" & name
        name = name.Substring(Math.Max(name.LastIndexOf("\"c), name.LastIndexOf("/"c)) + 1)
        If name = "" OrElse name = "." OrElse name = ".." Then name = "_"
        Return name
    End Function

    ' The first file part of a multipart/form-data body, and its file name.
    Function MultipartFile(contentType As String, body As Byte(), ByRef fileName As String) As Byte()
        If contentType Is Nothing OrElse Not contentType.Contains("boundary=") Then Return Nothing
        Dim boundary = "--" & contentType.Substring(contentType.IndexOf("boundary=") + 9).Trim(""""c)
        Dim text = latin1.GetString(body)
        For Each part In text.Split(New String() {boundary}, StringSplitOptions.None)
            Dim headEnd = part.IndexOf(vbCrLf & vbCrLf)
            If headEnd < 0 Then Continue For
            Dim head = part.Substring(0, headEnd)
            Dim m = System.Text.RegularExpressions.Regex.Match(head, "filename=""([^""]*)""")
            If Not m.Success Then Continue For
            fileName = SafeName(m.Groups(1).Value)
            Dim content = part.Substring(headEnd + 4)
            If content.EndsWith(vbCrLf) Then content = content.Substring(0, content.Length - 2)
            Return latin1.GetBytes(content)
        Next
        Return Nothing
    End Function

    Sub Json(ctx As HttpListenerContext, status As Integer, statusCode As String, description As String, content As String)
        Reply(ctx, status, "{""statusCode"":""" & statusCode & """,""description"":""" & description.Replace("""", "\""") & """,""content"":""" & content.Replace("""", "\""") & """}", "application/json")
    End Sub

    Sub Reply(ctx As HttpListenerContext, status As Integer, text As String, Optional contentType As String = "text/html")
        Reply(ctx, status, Encoding.UTF8.GetBytes(text), contentType)
    End Sub

    Sub Reply(ctx As HttpListenerContext, status As Integer, data As Byte(), contentType As String)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = data.Length
        ctx.Response.OutputStream.Write(data, 0, data.Length)
        ctx.Response.OutputStream.Close()
    End Sub
End Module
