Imports System.IO
Imports System.Net
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Newtonsoft.Json.Linq

Namespace Global.eSSOnline
    ''' <summary>
    ''' The eSS Online portal client: sends a file the program wrote under TOWEB\ESSONLINE\UPLOADS
    ''' to the portal at baseAddress, signed in as schoolId with password, and keeps the portal's
    ''' JSON reply (statusCode, description, content) in onlineResponse. Returns 0 on failure.
    ''' </summary>
    Public Class UploadData
        Public schoolId As String
        Public installationId As String
        Public academicYear As String
        Public baseAddress As String
        Public bucketName As String
        Public fileActionKey As String
        Public jsonFileName As String
        Public fileName As String
        Public password As String
        Public onlineResponse As String = ""

        ''' <summary>
        ''' The mark sheet JSON (fileName) written by frmUploadToWeb; returns the portal's batch id.
        ''' </summary>
        Public Function UploadSchoolData() As Integer
            Return send("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\" & fileName)
        End Function

        ''' <summary>
        ''' Puts every PDF named in the report card list (jsonFileName) into the S3 bucket under
        ''' schoolId/academicYear/, then sends the list to the portal.
        ''' </summary>
        Public Function UploadRALLERELReportCards() As Integer
            Dim folder As String = ""
            ' frmTrialReportCard and frmFinalReportCard write under C:\LORRATRA, frmTermReportCard and
            ' frmTermReportCardAdvanced under C:\SCPRN.
            For Each root As String In New String() {"C:\LORRATRA", "C:\SCPRN"}
                ' The check sees the file where opening it finds it (Mono reads "\" as a separator only when opening).
                If File.Exists((root & "\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\JSON_REPORTCARDS\" & jsonFileName).Replace("\"c, Path.DirectorySeparatorChar)) Then
                    folder = root & "\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\"
                    Exit For
                End If
            Next
            If folder = "" Then
                onlineResponse = "Report card list " & jsonFileName & " not found"
                Return 0
            End If
            Try
                Dim cards As JObject = JObject.Parse(File.ReadAllText(folder & "JSON_REPORTCARDS\" & jsonFileName))
                Using s3 As New AmazonS3Client(New Amazon.Runtime.AnonymousAWSCredentials(), RegionEndpoint.APSouth1)
                    For Each card As JToken In cards("ReportCards")
                        Dim put As New PutObjectRequest
                        put.BucketName = bucketName
                        put.Key = schoolId & "/" & academicYear & "/" & card.ToString()
                        put.FilePath = folder & "REPORTCARDS\" & card.ToString()
                        s3.PutObject(put)
                    Next
                End Using
            Catch ex As Exception
                onlineResponse = ex.Message
                Return 0
            End Try
            Return send(folder & "JSON_REPORTCARDS\" & jsonFileName)
        End Function

        Private Function send(ByVal filePath As String) As Integer
            Dim client As New WebClient
            Dim address As String = baseAddress
            If Not address.EndsWith("/") Then address = address & "/"
            client.Headers(HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(schoolId & ":" & password))
            client.QueryString.Add("installationId", installationId)
            client.QueryString.Add("academicYear", academicYear)
            client.QueryString.Add("fileActionKey", fileActionKey)
            client.QueryString.Add("bucketName", bucketName)
            Try
                onlineResponse = System.Text.Encoding.UTF8.GetString(client.UploadFile(address & "upload", "POST", filePath))
                Dim reply As JObject = JObject.Parse(onlineResponse)
                If reply("statusCode").ToString() <> "200" Then Return 0
                Return CInt(reply("content").ToString())
            Catch ex As WebException When ex.Response IsNot Nothing
                Using reader As New StreamReader(ex.Response.GetResponseStream())
                    onlineResponse = reader.ReadToEnd()
                End Using
                Return 0
            Catch ex As Exception
                onlineResponse = ex.Message
                Return 0
            Finally
                client.Dispose()
            End Try
        End Function
    End Class
End Namespace
