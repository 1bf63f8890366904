' Handles this report card form's custom multi-select of terms and the upload of generated report
' cards to eSS Online, plus a few option handlers. A "Select Custom" entry in a term combo fills
' lstCustom from that combo's items, ticks the ids already stored for it in dsCustom, and shows
' pnlCustom under the combo. customAdd stores a chosen id list back into dsCustom and the matching
' per-combo id field. For uploads, the button checks the network and settings, then either calls
' upload directly or shows the login form. saveReportCardDetails updates or inserts a row in
' USAUploadReportCardeSSOnline and sets strFileName. generate_Json_ReportCard writes the JSON list
' of PDF names whose file name uploadtoeSSOnline sends.
Imports System.Data.OleDb
Imports eSSOnline
Imports Microsoft.Reporting.WinForms
Imports System.IO

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form


#Region "FORM COMPONENTS"

#Region "ADD COURSES FROM FILTER ITEMS"
    ''' <summary>
    ''' Joins the first `index` entries of value into a comma list and appends a row to dsCustom's
    ''' first table. For example, value {3,7} with index 2 and Name "CourseId" gives Id "3,7" and
    ''' Condition "CourseId IN(3,7) ". The same list is copied into the id field that belongs to
    ''' ctrlName.
    ''' </summary>
    Private Sub customAdd(ByVal ctrlName As String, ByVal Name As String, ByVal value() As Integer)
        Dim strCondition As String
        Dim selCount As Integer
        dsCustom.AcceptChanges()

        For i As Integer = 0 To index - 1
            If i = 0 Then
                customCourseId = CStr(value(i))
            Else
                customCourseId = customCourseId & "," & CStr(value(i))
            End If

        Next
        strCondition = Name & " IN(" & customCourseId & ") "
        ' The row count taken before Rows.Add is the position of the row about to be added, so
        ' Rows(selCount) addresses the new row.
        selCount = dsCustom.Tables(0).Rows.Count()

        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(selCount)("CtrlName") = ctrlName
        dsCustom.Tables(0).Rows(selCount)("Name") = Name

        dsCustom.Tables(0).Rows(selCount)("Condition") = strCondition
        dsCustom.Tables(0).Rows(selCount)("Id") = customCourseId

        If ctrlName = "cboTerm" Then

            cboTermId = customCourseId

        ElseIf ctrlName = "cboTermGraph" Then
            cboTermGraphId = customCourseId

        ElseIf ctrlName = "cboTermRemark" Then
            cboTermRemarksId = customCourseId
        ElseIf ctrlName = "cbocoScholasticTerm" Then
            cboTermCoSchoId = customCourseId
        End If


    End Sub
#End Region

#Region "FILL LISTVIEW"
    ''' <summary>
    ''' Fills lstCustom from the combo's items and ticks those whose id appears in the stored
    ''' selection for this Name and combo. listLoad's column layout is assumed: subitem 1 holds the
    ''' id and subitem 2 the name.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)

        If Not IsNothing(arrayId) Then
            System.Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()

        If cbo.Name = cboCourse.Name Then
            ' Items start at index 2, so the combo's first two entries never appear in the list.
            For i As Integer = 2 To cbo.Items.Count - 1

                Dim lstItem As New ListViewItem()
                lstItem.SubItems.Add(cbo.Items(i).Item(0))
                lstItem.SubItems.Add(cbo.Items(i).Item(1))
                lstCustom.Items.Add(lstItem)

            Next
        Else
            For i As Integer = 2 To cbo.Items.Count - 1

                Dim lstItem As New ListViewItem()
                lstItem.SubItems.Add(cbo.Items(i).Item(0))
                lstItem.SubItems.Add(cbo.Items(i).Item(1))
                lstCustom.Items.Add(lstItem)

            Next
        End If

        ' When several dsCustom rows match, the last one wins, because each match overwrites
        ' arrayId.
        For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            'to get the id
            If (dsCustom.Tables(0).Rows(i)("Name") = Name And dsCustom.Tables(0).Rows(i)("CtrlName") = cbo.Name) Then
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next

        If Not IsNothing(arrayId) Then
            For c As Integer = 0 To arrayId.Length - 1
                For j As Integer = 0 To lstCustom.Items.Count - 1
                    ' Matching is by string, so stored ids must be in the same text form as the
                    ' combo's item values.
                    If arrayId(c) = lstCustom.Items(j).SubItems(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
#End Region

#Region "SHOW CUSTOM CTRL"
    Private Sub showSelectCustom(ByVal cbo As ComboBox)

        pnlCustom.Visible = True
        pnlCustom.Focus()
        ' The combo's coordinates are offset by grpCo_Scholastic's position, so the panel appears
        ' directly below the combo.
        pnlCustom.Location = New Point(cbo.Left + grpCo_Scholastic.Left, cbo.Top + cbo.Height + grpCo_Scholastic.Top)
        pnlCustom.BringToFront()
    End Sub
#End Region

#Region "LISTVIEW HEADERS,FONT GRDLINES.."
    ''' <summary>
    ''' Column 0 carries only the checkbox. "Id" has zero width, so it stays hidden but can still be
    ''' read through SubItems(1). Items are created with empty text, so the added subitems land in
    ''' the Id and Name columns.
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True

        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)

        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub

#End Region

#End Region


#Region "SAVE ONLINE"

    ''' <summary>
    ''' Stops quietly when isNetwork fails and after a message when a setting is missing. Before
    ''' either path, it records this form's name on frmUserLogin. It uploads at once when the stored
    ''' registry flag equals the fixed value; otherwise it opens the login dialog modally.
    ''' </summary>
    Private Sub btnUploadToeSSOnline_Click(sender As Object, e As EventArgs) Handles btnUploadToeSSOnline.Click
        Try
            If isNetwork() = False Then Exit Sub
            If isValidUpload() = False Then
                Exit Sub
            End If


            Me.Cursor = Cursors.WaitCursor
            If getParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", conReg) = "z†‰‰|z‹" Then
                My.Forms.frmUserLogin.strFormName = Me.Name
                upload()
            Else
                My.Forms.frmUserLogin.strFormName = Me.Name
                My.Forms.frmUserLogin.BringToFront()
                My.Forms.frmUserLogin.ShowDialog()
            End If
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The S3 client is prepared before ExportOrPrint("eSSOnline") performs the export. Afterwards
    ''' the progress label, student count and progress bar are hidden.
    ''' </summary>
    Sub upload()
        Try

            Dim response As Boolean
            clsAmazonS3.getS3Client()

            ExportOrPrint("eSSOnline")

            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Checks the settings in a fixed order. Only the first empty one is reported before returning
    ''' False, so the user fixes them one at a time.
    ''' </summary>
    Private Function isValidUpload()
        If installationId = "" Then
            uMsgE("Set Installation Id")
            Return (False)
        ElseIf strSchoolId = "" Then
            uMsgE("Set eSS School Id")
            Return (False)
        ElseIf strBaseAddress = "" Then
            uMsgE("Set eSS Base Address ")
            Return (False)
        ElseIf strBucketName = "" Then
            uMsgE("Set eSS Bucket Name ")
            Return (False)

        End If
        Return (True)
    End Function
    ''' <summary>
    ''' Sends the upload through UploadData using the current school settings and strJsonFileName.
    ''' That file name must already have been set by generate_Json_ReportCard. A result of 0 maps to
    ''' False and any other value to True. The service's text reply is kept in strOnlineResponse.
    ''' </summary>
    Private Function uploadtoeSSOnline(ByVal fileActionKey As String) As Boolean
        Dim upload As New UploadData With {
           .schoolId = strSchoolId,
           .installationId = installationId,
           .academicYear = gAcademicYearDesc,
            .baseAddress = strBaseAddress,
            .bucketName = strBucketName,
            .fileActionKey = fileActionKey,
            .jsonFileName = strJsonFileName,
            .password = isAuthenticatedUser
            }

        Dim response As Integer = upload.UploadRALLERELReportCards
        strOnlineResponse = upload.onlineResponse
        upload = Nothing
        Return (IIf(response = 0, False, True))

    End Function
    ''' <summary>
    ''' Updates or inserts the upload record for one student and the term held in cboTerm.Tag.
    ''' Either path also sets strFileName. The function always returns Nothing.
    ''' </summary>
    Private Function saveReportCardDetails(ByVal admissionNo As Long)
        Dim strTerm As String = cboTerm.Tag
        Dim remarkId As Long = getRemarksId()
        Dim uploadId As Long
        uploadId = getUploadId(admissionNo, remarkId, strTerm)
        If uploadId > 0 Then
            UpdateUSAUploadReportCardeSSOnline(uploadId, admissionNo)
        Else
            saveUSAUploadReportCardeSSOnline(admissionNo, remarkId, strTerm)
        End If
        Return (Nothing)

    End Function

    ''' <summary>
    ''' Returns the CategoryId of the 'Term' category. With no row or a null value the untyped
    ''' result stays Nothing, which callers taking a Long see as 0.
    ''' </summary>
    Private Function getRemarksId()
        Dim str As String = "SELECT CategoryId FROM USARemarksCategory WHERE CategoryName='Term'"
        Dim cmd As New OleDbCommand(str, conSchool)
        Dim read As OleDbDataReader = cmd.ExecuteReader
        If read.Read() Then
            If Not IsDBNull(read.GetValue(0)) Then
                getRemarksId = read.GetValue(0)
            End If
        End If
        read.Close()

    End Function
    ''' <summary>
    ''' Returns the existing row's Id, or Nothing (0 as a Long) when there is none, which sends
    ''' saveReportCardDetails down the insert path.
    ''' </summary>
    Private Function getUploadId(ByVal admissionNo As Long, ByVal remarksId As Long, ByVal termId As String)
        Dim dt As New DataTable
        Dim cmd As New OleDbCommand
        Dim str As String = "SELECT Id FROM USAUploadReportCardeSSOnline WHERE AdmissionNo=" & admissionNo & " AND RemarksCategoryId=" & remarksId & " AND TermId =?"
        cmd = New OleDbCommand(str, conSchool)
        ' OleDb binds parameters by position to the "?" placeholder, so the name is only a label.
        ' A Nothing term is sent as an empty string.
        cmd.Parameters.AddWithValue("@TermId", If(termId, ""))
        Dim read As OleDbDataReader = cmd.ExecuteReader
        If read.Read() Then
            If Not IsDBNull(read.GetValue(0)) Then
                getUploadId = read.GetValue(0)
            End If
        End If
        read.Close()

    End Function
    Private Sub UpdateUSAUploadReportCardeSSOnline(ByVal uploadId As Long, ByVal admissionNo As Long)
        Dim cmd As New OleDbCommand
        Dim today As String = Date.Today
        Dim str As String
        ' ddMMyyyy gives, for example, 05032024 for 5 March 2024. This date part goes into
        ' strFileName.
        Dim strDate As String = Date.Now.ToString("ddMMyyyy")
        'Update the uploaded date in table if already exists
        If uploadId <> 0 Then
            'Update
            str = "UPDATE USAUploadReportCardeSSOnline SET UploadDate =" & sqlDate(Date.Today, True) & " WHERE Id =" & uploadId & ""

            cmd = New OleDbCommand(str, conSchool)

            cmd.ExecuteNonQuery()
            cmd.Dispose()
        End If


        ' With installationId 12, uploadId 5 and admissionNo 340 the name is
        ' "RALLEREL_125_12340_<ddMMyyyy>_TermReportCard-" followed by termString.
        strFileName = "RALLEREL_" & installationId & uploadId & "_" & installationId & admissionNo & "_" & strDate & "_" & "TermReportCard-" & termString

    End Sub
    ''' <summary>
    ''' Inserts a new upload row and builds strFileName from the new Id. The name has the same shape
    ''' as in the update path, but here it carries a leading backslash.
    ''' </summary>
    Private Sub saveUSAUploadReportCardeSSOnline(ByVal admissionNo As Long, ByVal remrksId As Long, ByVal termId As String)

        Dim colHash As New Hashtable
        Dim today As String = Date.Today
        Dim strDate As String = Date.Now.ToString("ddMMyyyy")

        ' The same newId is used as the row key and inside the file name, so the two stay tied
        ' together.
        Dim newId As Long = getNewId("Id", "USAUploadReportCardeSSOnline", conSchool)

        colHash.Add("Id", newId)
        colHash.Add("AdmissionNo", admissionNo)
        colHash.Add("UploadDate", strSQL(today))
        colHash.Add("RemarksCategoryId", remrksId)
        colHash.Add("TermId", strSQL(termId))

        saveRecords("USAUploadReportCardeSSOnline", colHash, "", conSchool)

        strFileName = "\RALLEREL_" & installationId & newId & "_" & installationId & admissionNo & "_" & strDate & "_" & "TermReportCard-" & termString


    End Sub

#End Region


#Region "generate_Json_ReportCard"
    ''' <summary>
    ''' Writes a JSON file that lists the names of every PDF in the installation's REPORTCARDS
    ''' folder. For example, a.pdf and b.pdf give {"ReportCards":["a.pdf","b.pdf"]}. Print adds no
    ''' line breaks, so the text is written on one line. The JSON folder is created if needed. The
    ''' REPORTCARDS folder must already exist, or GetFiles throws.
    ''' </summary>
    Private Sub generate_Json_ReportCard()

        Dim filePath As String
        Dim outputPath As String
        Dim rand As New Random
        filePath = "C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\JSON_REPORTCARDS\"
        outputPath = "C:\SCPRN\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\"
        My.Computer.FileSystem.CreateDirectory(filePath)


        ' Random.Next excludes the upper bound, so the number is nine digits from 100000000 to
        ' 999999998.
        strJsonFileName = "report_card_details_" & rand.Next(100000000, 999999999) & ".json"
        fileNum = FreeFile()

        FileOpen(fileNum, filePath & strJsonFileName, OpenMode.Output)
        Print(fileNum, "{")
        Print(fileNum, """ReportCards"":[")
        Dim counter As Long = 0
        Dim objDir As New DirectoryInfo(outputPath)
        Dim arrFiles() As FileInfo
        arrFiles = objDir.GetFiles("*.pdf")
        For Each file As FileInfo In arrFiles

            ' A comma goes before every entry except the first, so there is never a trailing
            ' comma.
            If counter > 0 Then
                Print(fileNum, ",")
            End If

            Dim currentFileName As String = file.Name
            Print(fileNum, """" & replaceJson(file.Name.ToString) & """")
            counter = counter + 1
        Next
        Print(fileNum, "]")
        Print(fileNum, "}")
        FileClose(fileNum)
    End Sub

    ''' <summary>
    ''' Escapes a string for a JSON literal and returns Nothing unchanged. Backslashes are doubled
    ''' first. If they were doubled later, the backslashes added for "/" and quotes would be doubled
    ''' too. For example, a"b becomes a\"b.
    ''' </summary>
    Private Function replaceJson(ByVal strInput As String) As String
        If strInput Is Nothing Then
        Else
            If strInput.Contains("\") Then strInput = Replace(strInput, "\", "\\")
            If strInput.Contains("/") Then strInput = Replace(strInput, "/", "\/")
            If strInput.Contains("""") Then strInput = Replace(strInput, """", "\""")

        End If


        Return strInput
    End Function


#End Region


    ''' <summary>
    ''' F8 shows pnlAdd on top and Escape hides it; other keys are ignored.
    ''' </summary>
    Private Sub frmTermReportCard_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F8 Then
            pnlAdd.Visible = True
            pnlAdd.Focus()
            pnlAdd.BringToFront()
            Exit Sub
        ElseIf e.KeyCode = Keys.Escape Then
            pnlAdd.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Landscape sets the scale to 60 and portrait to 83. The value is saved under TRACKBAR_VAL so
    ''' it is restored for this form, and the label shows the new percentage.
    ''' </summary>
    Private Sub chkLandScape_CheckedChanged(sender As Object, e As EventArgs) Handles chkLandScape.CheckedChanged
        If chkLandScape.Checked Then
            trackBar.Value = 60
            SaveFormSettings(Me.Name, "TRACKBAR_VAL", trackBar.Value, conReg)
            lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
        ElseIf chkLandScape.Checked = False Then
            trackBar.Value = 83
            SaveFormSettings(Me.Name, "TRACKBAR_VAL", trackBar.Value, conReg)
            lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
        End If
    End Sub


    ''' <summary>
    ''' Acts only when the combo itself is the active control, so selections set from code do
    ''' nothing. -9998 opens the custom picker and disables the other controls until the choice is
    ''' finished. Any other value clears the custom selection held in arrayId and removes the stored
    ''' dsCustom entry through contentDelete.
    ''' </summary>
    Private Sub cboTermRemark_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTermRemark.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTermRemark" Then
                    If cboTermRemark.SelectedValue <> Nothing Then
                        'value changed via combo click
                        'must use this
                        If cboTermRemark.SelectedValue <> -9998 And cboTermRemark.SelectedValue <> -99999 Then
                            chkCustomSelectAll.Checked = False
                        End If

                        ' ctrl and cmbString are shared with the custom panel's handlers, so they
                        ' must point at this combo before the panel is used.
                        ctrl = cboTermRemark
                        If cboTermRemark.SelectedValue = -9998 Then  ' Select Custom
                            listCheck(clscustomarray.TermRemarks, cboTermRemark)
                            showSelectCustom(cboTermRemark)
                            cmbString = clscustomarray.TermRemarks
                            uEnableControls(False, cboCourse, cboDivision, cboTerm, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
                            cboTermRemark.Focus()
                        Else

                            ''--Reset arrayId----''
                            If Not IsNothing(arrayId) Then
                                System.Array.Clear(arrayId, 0, arrayId.Length)
                            End If

                            pnlCustom.Visible = False
                            contentDelete(ctrl.Name, clscustomarray.TermRemarks)
                            chkCustomSelectAll.Checked = False
                            cboTermRemark.Focus()
                        End If
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            'unable to load
            errorTrap(Err.Description, "Item")
        End Try


    End Sub

    ''' <summary>
    ''' Works the same way as cboTermRemark_SelectedIndexChanged, but uses the GraphTerm key for its
    ''' custom selection.
    ''' </summary>
    Private Sub cboTermGraph_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTermGraph.SelectedIndexChanged

        Try
            Me.Cursor = Cursors.WaitCursor

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTermGraph" Then
                    If cboTermGraph.SelectedValue <> Nothing Then
                        'value changed via combo click
                        'must use this
                        If cboTermGraph.SelectedValue <> -9998 And cboTermGraph.SelectedValue <> -99999 Then
                            chkCustomSelectAll.Checked = False
                        End If
                        ctrl = cboTermGraph
                        If cboTermGraph.SelectedValue = -9998 Then  ' Select Custom
                            listCheck(clscustomarray.GraphTerm, cboTermGraph)
                            showSelectCustom(cboTermGraph)
                            cmbString = clscustomarray.GraphTerm
                            uEnableControls(False, cboCourse, cboDivision, cboTerm, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
                            cboTermGraph.Focus()
                        Else
                            ''--Reset arrayId----''
                            If Not IsNothing(arrayId) Then
                                System.Array.Clear(arrayId, 0, arrayId.Length)
                            End If

                            pnlCustom.Visible = False
                            contentDelete(ctrl.Name, clscustomarray.GraphTerm)
                            chkCustomSelectAll.Checked = False
                            cboTermGraph.Focus()
                        End If
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            'unable to load
            errorTrap(Err.Description, "Item")
        End Try

    End Sub
    Private Sub PopulateCboTermGraphFromCboTerm()
    End Sub

    Private Sub txtGraphWidth_Click(sender As Object, e As EventArgs) Handles txtGraphWidth.Click
        ' Marks the text as changed on a click alone, so a value the user did not retype still
        ' counts as modified.
        txtGraphWidth.Modified = True

    End Sub


    ''' <summary>
    ''' Only matters when chkShowMarkOnly is on. Turning the summary on then forces percentage and
    ''' grand total on and locks that box. Turning the summary off leaves that box checked but lets
    ''' the user change it again.
    ''' </summary>
    Private Sub chkShwSumry_CheckedChanged(sender As Object, e As EventArgs) Handles chkShwSumry.CheckedChanged
        If chkShwSumry.Checked Then
            If chkShowMarkOnly.Checked = True Then
                chkShwPercAndGrtot.Checked = True
                chkShwPercAndGrtot.Enabled = False

            End If
        Else
            If chkShowMarkOnly.Checked = True Then
                chkShwPercAndGrtot.Checked = True
                chkShwPercAndGrtot.Enabled = True
            End If

        End If

    End Sub

End Class
