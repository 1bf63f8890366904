' Records final report card uploads in the school database, builds a JSON list of the report card
' PDFs in the installation's upload folder, and passes that list to the eSSOnline upload.
' saveReportCardDetails finds the 'Final' remarks category, then either updates the date on the
' student's existing USAUploadReportCardeSSOnline row or inserts a new row. Both branches set the
' shared strFileName from that row's Id. generate_Json_ReportCard sets the shared strJsonFileName,
' which uploadtoeSSOnline then sends, so the JSON must be written before the upload runs.
' deleteDirectory empties and removes a folder tree.
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Copies the module-level school, installation, academic year and storage values onto an
    ''' eSSOnline.UploadData object, then runs the upload. jsonFileName comes from strJsonFileName,
    ''' which generate_Json_ReportCard sets.
    ''' </summary>
    Private Function uploadtoeSSOnline(ByVal fileActionKey As String) As Boolean

        Dim objUploadData As New eSSOnline.UploadData
        Dim result As Integer
        objUploadData.schoolId = strSchoolId
        objUploadData.installationId = installationId
        objUploadData.academicYear = gAcademicYearDesc
        objUploadData.baseAddress = strBaseAddress
        objUploadData.bucketName = strBucketName
        objUploadData.fileActionKey = fileActionKey
        objUploadData.jsonFileName = strJsonFileName
        objUploadData.password = isAuthenticatedUser

        result = objUploadData.UploadRALLERELReportCards
        strOnlineResponse = objUploadData.onlineResponse
        objUploadData = Nothing

        ' Any nonzero result from UploadRALLERELReportCards counts as success and zero as failure.
        ' strOnlineResponse holds the portal's reply either way.
        Return IIf(result = 0, False, True)
    End Function

    ''' <summary>
    ''' Directory.Delete without the recursive flag removes only an empty folder. So the files go
    ''' first, then each subfolder is emptied and removed by a recursive call, and the folder itself
    ''' last. A missing path does nothing. For an empty folder the array's UBound is -1, so the loop
    ''' body never runs.
    ''' </summary>
    Private Sub deleteDirectory(ByVal path As String)
        If Directory.Exists(path) Then
            Dim subDirectory As String
            Dim files() As String
            Dim Counter As Integer
            Dim Counter1 As Integer
            Dim Directories() As String

            Files = Directory.GetFiles(path)
            For Counter = LBound(Files) To UBound(Files)
                File.Delete(Files(Counter))
            Next

            Directories = Directory.GetDirectories(path)
            For Counter1 = LBound(Directories) To UBound(Directories)
                subDirectory = Directories(Counter1)
                deleteDirectory((subDirectory))
            Next
            Directory.Delete(path)
        End If
    End Sub

    Private Function saveReportCardDetails(ByVal admissionNo As Long)


        Dim termId = CLng(cboTerm.SelectedValue)
        Dim remarksId As Long = CLng(getRemarksId())
        ' getUploadId returns Nothing when the student has no row for this category, and CLng
        ' turns that into 0, which sends control to the insert branch.
        Dim uploadId As Long = CLng(getUploadId(admissionNo, remarksId))

        If uploadId > 0 Then
            UpdateUSAUploadReportCardeSSOnline(uploadId, admissionNo)

        Else
            saveUSAUploadReportCardeSSOnline(admissionNo, remarksId)
        End If

    End Function

    Private Function getRemarksId()

        ' The lookup is fixed to the category named 'Final'. With no such row or a null CategoryId
        ' the function returns Nothing, which the caller's CLng turns into 0.
        Dim strSQL As String = "SELECT CategoryId FROM USARemarksCategory WHERE CategoryName='Final'"
        Dim cmdSchool As New OleDbCommand(strSQL, conSchool)
        Dim rsSchool As OleDbDataReader = cmdSchool.ExecuteReader

        If rsSchool.Read Then
            If Not IsDBNull(rsSchool.GetValue(0)) Then
                getRemarksId = rsSchool.GetValue(0)
            End If
        End If
        rsSchool.Close()
    End Function

    Private Function getUploadId(ByVal admissionNo As Long, ByVal remarksId As Long)
        Dim rsSchool As OleDbDataReader
        Dim dtCount As DataTable = New DataTable
        ' Matches on both admission number and remarks category, and only the first row returned
        ' is read.
        Dim strActiveSql As String = "SELECT Id FROM USAUploadReportCardeSSOnline WHERE AdmissionNo=" & admissionNo & " AND RemarksCategoryId=" & remarksId & ""
        Dim cmdSchhol As OleDbCommand = New OleDbCommand(strActiveSql, conSchool)
        rsSchool = cmdSchhol.ExecuteReader
        If rsSchool.Read Then
            If Not IsDBNull(rsSchool.GetValue(0)) Then
                getUploadId = rsSchool.GetValue(0)
            End If
        End If
        rsSchool.Close()
    End Function

    Private Sub UpdateUSAUploadReportCardeSSOnline(ByVal uploadId As Long, ByVal admissionNo As Long)

        Dim strSQL As String
        Dim uploadNumber As Integer
        Dim strReportCardName As String
        Dim cmdSchool As New OleDbCommand
        Dim uploadDate As String = Date.Today
        Dim fileDate As String

        fileDate = DateTime.Now.ToString("ddMMyyyy")
        If uploadId > 0 Then
            ' Only the date changes; the row keeps its Id, AdmissionNo and RemarksCategoryId. The
            ' date text is formatted by sqlDate.
            strSQL = "UPDATE USAUploadReportCardeSSOnline SET UploadDate = " & sqlDate(Date.Today, True) & " WHERE Id =" & uploadId & ""
            cmdSchool = New OleDbCommand(strSQL, conSchool)
            cmdSchool.ExecuteNonQuery()
            cmdSchool.Dispose()
        End If
        ' The row Id keeps its old value, so the name reuses it. With installationId "7", Id 42
        ' and admission 1305 the name is RALLEREL_742_71305_ddMMyyyy_FinalReportCard, with no separator
        ' after installationId.
        strFileName = "RALLEREL_" & installationId & uploadId & "_" & installationId & admissionNo & "_" & fileDate & "_FinalReportCard"

    End Sub

    Private Sub saveUSAUploadReportCardeSSOnline(ByVal admissionNo As Long, ByVal remrksId As Long)

        Dim transSchool As OleDbTransaction
        Dim hshAttendanceFields = New Hashtable
        Dim intEmpAttendanceId As Long
        Dim strBoardRegNo = ""
        Dim strClassName = ""
        Dim uploadDate As String = Date.Today
        Dim strReportCardName As String
        Dim checkAdmNo As Long
        Dim length As Long
        Dim fileDate As String

        fileDate = DateTime.Now.ToString("ddMMyyyy")
        ' getNewId supplies the Id for the new row. The hashtable maps column names to values for
        ' saveRecords to insert into USAUploadReportCardeSSOnline.
        intEmpAttendanceId = getNewId("Id", "USAUploadReportCardeSSOnline", conSchool, Nothing)
        hshAttendanceFields.Add("Id", intEmpAttendanceId)
        hshAttendanceFields.Add("AdmissionNo", admissionNo)
        hshAttendanceFields.Add("UploadDate", strSQL(uploadDate))
        hshAttendanceFields.Add("RemarksCategoryId", remrksId)
        saveRecords("USAUploadReportCardeSSOnline", hshAttendanceFields, "", conSchool, transSchool)
        ' Same name pattern as UpdateUSAUploadReportCardeSSOnline, with the newly assigned Id in
        ' place of an existing one.
        strFileName = "RALLEREL_" & installationId & intEmpAttendanceId & "_" & installationId & admissionNo & "_" & fileDate & "_FinalReportCard"

    End Sub

    Private Sub generate_Json_ReportCard()
        Dim rs As OleDbDataReader
        Dim strPath As String
        Dim strPhotoPath As String
        Dim strJsonFile As String
        Dim newRandom = New Random()


        strPath = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\JSON_REPORTCARDS\"
        strPhotoPath = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
        ' CreateDirectory makes the JSON folder and any missing parents, and does nothing if it
        ' already exists. The PDF folder is not created here and is read as it stands.
        My.Computer.FileSystem.CreateDirectory(strPath) 'check if path exists

        ' Random.Next excludes its upper bound, so the name carries a nine-digit number from
        ' 100000000 to 999999998.
        strJsonFileName = "report_card_details_" & newRandom.Next(100000000, 999999999) & ".json"
        fileNum = FreeFile()
        FileOpen(fileNum, strPath & strJsonFileName, OpenMode.Output)
        Try

        ' Print adds no line breaks, so the file is one line such as
        ' {"ReportCards":["a.pdf","b.pdf"]}; with no PDFs it is {"ReportCards":[]}.
        Print(fileNum, "{")
        Print(fileNum, """ReportCards"":[")

        Dim i As Long
        i = 0

        Dim directoryInfo2 As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strPhotoPath)

        For Each FileInfo As System.IO.FileInfo In directoryInfo2.GetFiles("*.pdf")
            ' i counts the names already written, so a comma goes before every name except the
            ' first.
            If i > 0 Then
                Print(fileNum, ",")
            End If
            Dim strFilename = FileInfo.Name
            Print(fileNum, """" & replaceJson(FileInfo.Name.ToString) & """")
            i = i + 1

        Next

        Print(fileNum, "]")
        Print(fileNum, "}")
        Finally
            ' Closing in Finally frees the file number even if listing or writing fails.
            FileClose(fileNum)
        End Try


    End Sub

    Private Function replaceJson(ByVal strInput As String) As String
        Dim strResult As String

        strResult = strInput
        ' A Nothing input is returned unchanged.
        If strInput IsNot Nothing Then
            ' Backslashes are doubled before the other replacements, so the backslashes added for
            ' slashes and quotes are not doubled again. For example, a"b\c becomes a\"b\\c.
            ' Writing "/" as "\/" is valid JSON.
            If strInput.Contains("\") Then
                strResult = Replace(strResult, "\", "\\")
            End If
            If strInput.Contains("/") Then
                strResult = Replace(strResult, "/", "\/")
            End If
            If strInput.Contains(Chr(34)) Then
                strResult = Replace(strResult, Chr(34), "\" & Chr(34))
            End If
        End If

        Return strResult
    End Function

End Class
