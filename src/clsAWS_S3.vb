' Uploads a local file to a fixed Amazon S3 bucket under a key built from the academic year,
' website and installation identifiers. getS3Client must run first: it reads both identifiers
' through mdlDatabase.getParams, builds the client for the APSouth1 region and resets the status.
' uploadFilestoAmazonS3 then relies on all three fields that getS3Client set.
Imports System.Web
Imports System.Data.DataSet
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Model

Public Class clsAWS_S3
    Private s3Client As IAmazonS3
    Private bucketName As String = "uasreportcards"
    Private webSiteId As String
    Private installationId As String
    Private uploadStatus As String = 0

    Public Function getS3Client()
        uploadStatus = 0
        webSiteId = mdlDatabase.getParams("WEBSITE-ID", conReg, Nothing)
        installationId = mdlDatabase.getParams("INSTALLATION-ID", conReg, Nothing)
        s3Client = New AmazonS3Client("YOUR_AWS_ACCESS_KEY_ID", "YOUR_AWS_SECRET_ACCESS_KEY", RegionEndpoint.APSouth1)

        Return s3Client
    End Function

    ''myfile = filename including path
    ''filekey = which file in the specific list (e.g. course.xml, product.xml)
    Public Function uploadFilestoAmazonS3(strWebService As String, myFile As String, fileKey As String)
        Dim putRequest1 As New PutObjectRequest
        putRequest1.BucketName = Me.bucketName
        putRequest1.StorageClass = S3StorageClass.Standard
        putRequest1.ServerSideEncryptionMethod = ServerSideEncryptionMethod.None
        ' For example, year description AY, website W1, installation I7 and fileKey course.xml
        ' give the key AY_W1_I7_course.xml, so uploads from different installations or years get
        ' separate keys.
        putRequest1.Key = gAcademicYearDesc + "_" + Me.webSiteId + "_" + Me.installationId + "_" + fileKey
        putRequest1.ContentBody = String.Empty
        putRequest1.FilePath = myFile
        ' PutObject runs synchronously; if it throws, the exception leaves this method before
        ' checkUploadStatus sets the status.
        Me.s3Client.PutObject(putRequest1)

        Return checkUploadStatus()
    End Function

    Public Function checkUploadStatus()
        uploadStatus = 1
        Return uploadStatus
    End Function

End Class
