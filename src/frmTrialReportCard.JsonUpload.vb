' Records each report card upload in USAUploadReportCardeSSOnline and builds that card's file name
' into strFileName, using class fields such as installationId, cboTerm and strSelAssessmentNames.
' It also writes a JSON list of the PDF names in the installation's REPORTCARDS folder, escaping
' each name through replaceJson.
Imports Microsoft.Reporting.WinForms
Imports System.Data.Common
Imports System.IO

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    Private Sub saveUSAUploadReportCardeSSOnline(ByVal admissionNo As Long, ByVal remrksId As Long,
                                                 ByVal termId As Long, ByVal assessment As String)
        'save the transaction as complete - USAUploadReportCardeSSOnline so that it is not selected again
        Dim tmTrans As OleDb.OleDbTransaction
        Dim colData As New Hashtable
        Dim uploadDate As String
        Dim uploadTime As String
        Dim uploadsId As Long


        uploadDate = Date.Today

        uploadTime = DateTime.Now.ToString("ddMMyyyy")

        ' The Id is fetched before the row is saved so the same number can go into the file name
        ' built below.
        uploadsId = getNewId("Id", "USAUploadReportCardeSSOnline", conSchool, Nothing)
        colData.Add("Id", uploadsId)
        colData.Add("AdmissionNo", admissionNo)
        ' Only the text values, UploadDate and TrialId, pass through strSQL; the numeric ids go in
        ' as they are.
        colData.Add("UploadDate", strSQL(uploadDate))
        colData.Add("RemarksCategoryId", remrksId)
        colData.Add("TermId", termId)
        colData.Add("TrialId", strSQL(assessment))
        saveRecords("USAUploadReportCardeSSOnline", colData, "", conSchool, tmTrans)

        ' installationId and the Id are joined with no separator. For example, "12" and 7 give
        ' "RALLEREL_127".
        strFileName = "RALLEREL_" & installationId & Convert.ToString(uploadsId) &
                      "_" & installationId &
                      admissionNo & "_" & uploadTime & "_" & "AssessmentReportCard - " & cboTerm.Text & " - " & strSelAssessmentNames

    End Sub

    Private Sub generate_Json_ReportCard()
        Dim strDirectory As String
        Dim strDirectory2 As String
        Dim rndFileNo As New Random()

        ' Only the JSON folder is created here, so the REPORTCARDS folder must already exist, or
        ' GetFiles throws DirectoryNotFoundException.
        strDirectory = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\" & "RALLEREL\JSON_REPORTCARDS\"
        strDirectory2 = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\" & "RALLEREL\REPORTCARDS\"

        My.Computer.FileSystem.CreateDirectory(strDirectory)

        'JSON
        '{
        '"ReportCards":["filename1", "filename2", "filename3"]
        '}

        strJsonFileName = "report_card_details_" & rndFileNo.Next(100000000, 999999999) & ".json"
        fileNum = FreeFile()

        ' OpenMode.Output creates the file, or empties one that already has this name.
        FileOpen(fileNum, strDirectory & strJsonFileName, OpenMode.Output)
        ' Print writes no line breaks, so two PDFs give {"ReportCards":["a.pdf","b.pdf"]} on one
        ' line.
        Print(fileNum, "{")

        Print(fileNum, """ReportCards""" & ":" & "[")

        Dim fileCount As Long = 0
        Dim currentDirectory As DirectoryInfo = New DirectoryInfo(strDirectory2)
        Dim foundFiles() As IO.FileInfo = currentDirectory.GetFiles("*.pdf")

        For Each foundFile As IO.FileInfo In foundFiles

            ' The comma goes before every name except the first, so the list never ends with a
            ' trailing comma.
            If fileCount > 0 Then
                Print(fileNum, ",")
            End If
            Dim extension As String = foundFile.Name

            Print(fileNum, """" & replaceJson(foundFile.Name.ToString()) & """")
            fileCount = fileCount + 1
        Next


        Print(fileNum, "]")
        Print(fileNum, "}")


        ' FileClose flushes the text and frees fileNum.
        FileClose(fileNum)

    End Sub

    ''' <summary>
    ''' Backslashes are doubled first, so the backslashes added for / and " are not doubled again.
    ''' For example, a"b/c becomes a\"b\/c. A Nothing input is returned unchanged.
    ''' </summary>
    Private Function replaceJson(ByVal strInput As String) As String
        'escape backslash (\), slash (/) and double quote (")

        If strInput IsNot Nothing Then
            If strInput.Contains("\") Then
                strInput = Replace(strInput, "\", "\\")
            End If
            If strInput.Contains("/") Then
                strInput = Replace(strInput, "/", "\/")
            End If
            If strInput.Contains("""") Then
                strInput = Replace(strInput, """", "\""")
            End If

        End If
        Return strInput
    End Function


End Class
