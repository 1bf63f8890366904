' Uploads term report cards to the online portal and drives a checklist panel for picking custom
' items. The upload button checks the network and four settings, then either calls upload directly
' or opens the login dialog with this form's name. saveReportCardDetails records each student's
' upload row and sets strFileName. generate_Json_ReportCard writes a JSON index of the report card
' PDFs and sets strJsonFileName, which uploadtoeSSOnline sends, so the index must be written
' before the upload call. listLoad must run before listCheck, which fills the columns it defines
' and checks the saved selections.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms
Imports System.IO
Imports eSSOnline

Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds lstCustom from cbo's items from index 2 on, so the first two entries are skipped.
    ''' The row in dsCustom whose Name matches has a comma-separated Id list; the last matching row
    ''' wins. For example, Id "3,5" checks the rows whose hidden Id column reads 3 and 5.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        Dim item As ListViewItem
        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            For k = 2 To cbo.Items.Count - 1
                ' A new item's own text fills the "Select" column, so column 0 of the combo row
                ' goes to the hidden Id column and column 1 goes to Name.
                item = New ListViewItem()
                item.SubItems.Add(cbo.Items(k)(0))
                item.SubItems.Add(cbo.Items(k)(1))
                lstCustom.Items.Add(item)
            Next
        Else
            For k = 2 To cbo.Items.Count - 1
                item = New ListViewItem()
                item.SubItems.Add(cbo.Items(k)(0))
                item.SubItems.Add(cbo.Items(k)(1))
                lstCustom.Items.Add(item)
            Next
        End If
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
        Next
        If Not IsNothing(arrayId) Then
            For i = 0 To arrayId.Length - 1
                For j = 0 To lstCustom.Items.Count - 1
                    ' SubItems(1) is the zero-width Id column set up in listLoad.
                    If arrayId(i) = lstCustom.Items(j).SubItems(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Places the panel just below the combo. The combo's position is relative to grpCo_Scholastic,
    ''' so the group's offset is added to turn it into form coordinates.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        pnlCustom.Focus()
        pnlCustom.Location = New Point(cbo.Left + grpCo_Scholastic.Left, cbo.Top + cbo.Height + grpCo_Scholastic.Top)
        pnlCustom.BringToFront()
    End Sub

    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        ' Width 0 hides the Id column but keeps its text, which listCheck uses to match the saved
        ' ids.
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub

    ''' <summary>
    ''' Stops at the first failed check, network first and settings second. If the stored parameter
    ''' equals the fixed value, the upload runs at once. Otherwise the login dialog opens modally,
    ''' with strFormName telling it which form called it.
    ''' </summary>
    Private Sub btnUploadToeSSOnline_Click(sender As Object, e As EventArgs) Handles btnUploadToeSSOnline.Click
        Try
            If isNetwork() = False Then
                Exit Sub
            End If

            If Not isValidUpload() Then
                Exit Sub
            End If

            If getParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", conReg, Nothing) = "z†‰‰|z‹" Then
                frmUserLogin.strFormName = Me.Name
                upload()
            Else
                frmUserLogin.strFormName = Me.Name
                frmUserLogin.BringToFront()
                frmUserLogin.ShowDialog()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The export does the per-student work. The progress controls are hidden and the cursor reset
    ''' only after it returns, and the catch also resets the cursor so a failure does not leave the
    ''' wait cursor showing.
    ''' </summary>
    Public Sub upload()
        Try
            Me.Cursor = Cursors.WaitCursor
            clsAmazonS3.getS3Client()

            ExportOrPrint("eSSOnline")

            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reports only the first missing setting, in order: installation id, school id, base address,
    ''' bucket name. It returns True only when all four are non-empty.
    ''' </summary>
    Private Function isValidUpload()
        If installationId = "" Then
            uMsgE("Set Installation Id")
            isValidUpload = False
        ElseIf strSchoolId = "" Then
            uMsgE("Set eSS School Id")
            isValidUpload = False
        ElseIf strBaseAddress = "" Then
            uMsgE("Set eSS Base Address ")
            isValidUpload = False
        ElseIf strBucketName = "" Then
            uMsgE("Set eSS Bucket Name ")
            isValidUpload = False
        Else
            Return True
        End If
    End Function

    Private Function uploadtoeSSOnline(ByVal fileActionKey As String) As Boolean
        Dim obj As New eSSOnline.UploadData
        Dim strTemp As Integer
        obj.schoolId = strSchoolId
        obj.installationId = installationId
        obj.academicYear = gAcademicYearDesc
        obj.baseAddress = strBaseAddress
        obj.bucketName = strBucketName
        obj.fileActionKey = fileActionKey
        obj.jsonFileName = strJsonFileName
        ' The password field is filled from isAuthenticatedUser.
        obj.password = isAuthenticatedUser
        strTemp = obj.UploadRALLERELReportCards()
        strOnlineResponse = obj.onlineResponse
        obj = Nothing
        ' Any nonzero result from UploadRALLERELReportCards counts as success. The portal's reply stays
        ' in strOnlineResponse.
        uploadtoeSSOnline = IIf(strTemp = 0, False, True)
    End Function

    ''' <summary>
    ''' Updates the row if one exists for this student, the Term category and the selected term;
    ''' otherwise it inserts one. Either way strFileName is set for the student's file.
    ''' </summary>
    Private Function saveReportCardDetails(ByVal admissionNo As Long)
        Dim remarksId, uploadId, termId As Long
        termId = cboTerm.SelectedValue
        remarksId = getRemarksId()
        uploadId = getUploadId(admissionNo, remarksId, termId)

        ' getUploadId returns Nothing when no row exists, and that becomes 0 in the Long, so this
        ' branch is taken only for an existing row.
        If uploadId > 0 Then
            UpdateUSAUploadReportCardeSSOnline(uploadId, admissionNo)
        Else
            saveUSAUploadReportCardeSSOnline(admissionNo, remarksId, termId)
        End If
    End Function

    ''' <summary>
    ''' Returns the first CategoryId named 'Term'. When there is none it returns Nothing, which
    ''' becomes 0 when the caller stores it in a Long.
    ''' </summary>
    Private Function getRemarksId()
        Dim strQuery As String
        strQuery = "SELECT CategoryId FROM USARemarksCategory WHERE CategoryName='Term'"
        Dim dbCmd As New OleDbCommand(strQuery, conSchool)
        Dim Reader As OleDbDataReader = dbCmd.ExecuteReader()
        If Reader.Read Then
            If Not IsDBNull(Reader.GetValue(0)) Then
                getRemarksId = Reader.GetValue(0)
            End If
        End If
        Reader.Close()
    End Function

    Private Function getUploadId(ByVal admissionNo As Long, ByVal remarksId As Long, ByVal termId As Long)
        Dim dt As New DataTable
        Dim dtr As OleDbDataReader
        Dim strSql As String
        Dim dbCmd As New OleDbCommand
        strSql = "SELECT Id FROM USAUploadReportCardeSSOnline WHERE AdmissionNo=" & admissionNo & " AND RemarksCategoryId=" & remarksId & " AND TermId=" & termId & ""
        dbCmd = New OleDbCommand(strSql, conSchool)
        dtr = dbCmd.ExecuteReader()
        If dtr.Read Then
            If Not IsDBNull(dtr.GetValue(0)) Then
                getUploadId = dtr.GetValue(0)
            End If
        End If
        dtr.Close()
    End Function

    ''' <summary>
    ''' Only the upload date of the existing row changes. The file name is rebuilt from that row's
    ''' id, so the same id is kept across uploads.
    ''' </summary>
    Private Sub UpdateUSAUploadReportCardeSSOnline(ByVal uploadId As Long, ByVal admissionNo As Long)
        Dim strSql As String
        Dim dbCmd As New OleDbCommand
        Dim rcDate As String = DateTime.Now.ToString("ddMMyyyy")
        If uploadId <> 0 Then
            strSql = "UPDATE USAUploadReportCardeSSOnline SET UploadDate =" & sqlDate(Date.Today, True) & " WHERE Id =" & uploadId & ""
            dbCmd = New OleDbCommand(strSql, conSchool)
            dbCmd.ExecuteNonQuery()
            dbCmd.Dispose()
        End If
        ' Installation id and record id are joined with no separator. For example, installation 7,
        ' id 42, admission 1005 and term "T1" give "RALLEREL_742_71005_<ddMMyyyy>_TermReportCard-T1".
        strFileName = "RALLEREL_" & installationId & uploadId & "_" & installationId & admissionNo & "_" & rcDate & "_TermReportCard-" & cboTerm.Text
    End Sub

    ''' <summary>
    ''' The new Id comes from getNewId before the insert, and the same id goes into strFileName. The
    ''' date is today's date converted to text and passed through strSQL.
    ''' </summary>
    Private Sub saveUSAUploadReportCardeSSOnline(ByVal admissionNo As Long, ByVal remrksId As Long, ByVal termId As Long)
        Dim reportCardDate, rcDate As String
        Dim htblUSAUploadReportCardeSSOnline As New Hashtable
        Dim newId As Long
        reportCardDate = Date.Today
        rcDate = DateTime.Now.ToString("ddMMyyyy")
        newId = getNewId("Id", "USAUploadReportCardeSSOnline", conSchool, Nothing)
        htblUSAUploadReportCardeSSOnline.Add("Id", newId)
        htblUSAUploadReportCardeSSOnline.Add("AdmissionNo", admissionNo)
        htblUSAUploadReportCardeSSOnline.Add("UploadDate", strSQL(reportCardDate))
        htblUSAUploadReportCardeSSOnline.Add("RemarksCategoryId", remrksId)
        htblUSAUploadReportCardeSSOnline.Add("TermId", termId)
        saveRecords("USAUploadReportCardeSSOnline", htblUSAUploadReportCardeSSOnline, "", conSchool, Nothing)
        strFileName = "RALLEREL_" & installationId & newId & "_" & installationId & admissionNo & "_" & rcDate & "_TermReportCard-" & cboTerm.Text
    End Sub

    ''' <summary>
    ''' Builds a single-line JSON file because Print adds no line breaks. For example, a.pdf and
    ''' b.pdf give {"ReportCards":["a.pdf","b.pdf"]}. Only the JSON folder is created here, so the
    ''' REPORTCARDS folder must already exist for GetFiles to read it.
    ''' </summary>
    Private Sub generate_Json_ReportCard()
        Dim ReportCardDirectory, strReportCardFolder As String

        Dim r As New Random

        strReportCardFolder = "C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\JSON_REPORTCARDS\"
        ReportCardDirectory = "C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
        My.Computer.FileSystem.CreateDirectory(strReportCardFolder)

        ' Random.Next excludes its upper bound, so the number is one of the 9-digit values from
        ' 100000000 to 999999998.
        strJsonFileName = "report_card_details_" & r.Next(100000000, 999999999).ToString() & ".json"

        fileNum = FreeFile()
        FileOpen(fileNum, strReportCardFolder & strJsonFileName, OpenMode.Output)

        Print(fileNum, "{")
        Print(fileNum, """" & "ReportCards" & """" & ":[")

        Dim itemNum As Long
        itemNum = 0

        Dim directory As DirectoryInfo = _
        New DirectoryInfo(ReportCardDirectory)
        Dim files As FileInfo() = directory.GetFiles("*.pdf")
        Dim file As FileInfo
        For Each file In files
            ' A comma goes before every name except the first, so the array has no trailing comma.
            If itemNum > 0 Then Print(fileNum, ",")

            Print(fileNum, """" & replaceJson(file.Name.ToString) & """")
            itemNum += 1
        Next

        Print(fileNum, "]")
        Print(fileNum, "}")

        FileClose(fileNum)

    End Sub
    ''' <summary>
    ''' Escapes backslash, slash and double quote for a JSON string; Nothing passes through
    ''' unchanged. Backslashes must be doubled first, or the backslashes added for slashes and
    ''' quotes would be doubled too. For example, a"b becomes a\"b.
    ''' </summary>
    Private Function replaceJson(ByVal strInput As String) As String
        If (strInput IsNot Nothing) Then
            If (strInput.Contains("\")) Then
                strInput = Replace(strInput, "\", "\\")
            End If

            If (strInput.Contains("/")) Then
                strInput = Replace(strInput, "/", "\/")
            End If

            If (strInput.Contains("""")) Then
                strInput = Replace(strInput, """", "\""")
            End If
        End If

        replaceJson = strInput
    End Function

End Class
