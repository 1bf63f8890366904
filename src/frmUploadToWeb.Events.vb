' Runs a form that lists students filtered by section, course and division, lets the user tick
' rows, and then opens an upload panel where assessment, term and trial are chosen before a mark
' sheet is generated as JSON and sent through the eSSOnline UploadData class. The Assessment and
' Trial combos have a special entry that opens a checkbox list (lstCustom). The Ids ticked there
' are kept as rows in dsCustom, keyed by name, with a ready-made IN condition. Form fields carry
' state between handlers: ctrl records which combo opened the list, index and strarray hold the
' ticked Ids, arrayId holds the Ids to re-tick, and uploadStatus and batchId hold the upload
' outcome. The custom helpers expect the dsCustom table built by customok and the list columns
' built by listLoad.
Imports eSSOnline

Partial Public Class frmUploadToWeb
    Inherits System.Windows.Forms.Form

    Public Function replaceWaste(ByVal strInput As String) As String
        Dim strTemp As String = strInput
        ' "&" is escaped first so the entities added afterwards are not escaped again. Example:
        ' "a<b & 'c'" becomes "a&lt;b &amp; &apos;c&apos;".
        strTemp = Replace(strTemp, "&", "&amp;")
        strTemp = Replace(strTemp, "'", "&apos;")
        strTemp = Replace(strTemp, "<", "&lt;")
        strTemp = Replace(strTemp, ">", "&gt;")
        replaceWaste = strTemp
    End Function
    Public Sub uploaded()
        uploadStatus = 1
    End Sub
    ''' <summary>
    ''' Int rounds toward negative infinity, so fig1 - Int(fig1) is the fractional part, from 0 up
    ''' to just under 1. For example, 2.75 gives 0.75 and -2.5 gives -2.5 - (-3) = 0.5.
    ''' </summary>
    Private Function twoDecimal(ByVal fig As Decimal) As Decimal
        Dim fig1 As Double = CDbl(fig)
        If fig1 - Int(fig1) >= 0 Then
            twoDecimal = CDec(formatToCurrency(fig1))
        Else
            twoDecimal = CDec(fig1)
        End If
    End Function
    ''' <summary>
    ''' Packs the Ids of the ticked list items at the front of strarray, and index ends as the count
    ''' of valid entries that customAdd later reads. For example, if items with Ids 4, 5 and 7 have
    ''' 4 and 7 ticked, strarray starts {4, 7} and index = 2.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        ' The array is only ever grown, so after a shorter list it can hold more slots than index;
        ' entries past index are zeros left by Array.Clear.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then
                ' SubItems(1) is the hidden Id column set up by listLoad and filled by listCheck,
                ' so its text must convert to an integer.
                strarray(index) = CInt(lstCustom.Items(i).SubItems(1).Text)
                index = index + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears any existing rows and adds a table whose Name, Condition and Id columns the other
    ''' custom helpers address as Tables(0).
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    ''' <summary>
    ''' Drops every stored custom selection whose Name matches, so a later listCheck for that name
    ''' ticks nothing. AcceptChanges after the loop commits the deletions.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then

                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next
            dsCustom.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' Builds a comma list from the first index entries of value and stores it with a SQL-style
    ''' condition. For example, Name "TrialId", value {4, 7} and index 2 give Id "4,7" and Condition
    ''' "TrialId IN(4,7) ".
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        dsCustom.AcceptChanges()
        Dim condition As String
        Dim dsRowId As Integer
        For i As Integer = 0 To index - 1
            If i = 0 Then
                customCourseId = value(i)
            Else
                customCourseId = customCourseId & "," & value(i)
            End If
        Next
        condition = Name & " IN(" & customCourseId & ") "
        ' The row count taken before Rows.Add is the index of the row about to be added, so the
        ' three assignments below fill the new row.
        dsRowId = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(dsRowId).Item("Name") = Name
        dsCustom.Tables(0).Rows(dsRowId).Item("Condition") = condition
        dsCustom.Tables(0).Rows(dsRowId).Item("Id") = customCourseId
    End Sub

    ''' <summary>
    ''' Refills lstCustom from the combo and then re-ticks the items whose Ids were saved for this
    ''' Name by customAdd. If several stored rows share the Name, the last one's Ids are used.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        If cbo.Name = cboAssessment.Name Then
            ' The loop starts at index 2, so the combo's first two entries never appear in the
            ' list. Column (0) of each entry goes into the hidden Id sub-item and column (1) into
            ' the Name sub-item.
            For i As Int32 = 2 To cbo.Items.Count - 1
                Dim l As New ListViewItem()
                l.SubItems.Add(cbo.Items(i)(0))
                l.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(l)

            Next
        Else
            For i As Int32 = 2 To cbo.Items.Count - 1
                Dim l As ListViewItem = New ListViewItem()
                l.SubItems.Add(cbo.Items(i)(0))
                l.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(l)

            Next
        End If
        For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                ' The stored Id text such as "4,7" splits into {"4", "7"}, which is compared as
                ' text against each item's Id sub-item below.
                arrayId = Split(CStr(dsCustom.Tables(0).Rows(i).Item("Id")), ",", , CompareMethod.Binary)

            End If
        Next

        If Not IsNothing(arrayId) Then

            For k As Integer = 0 To arrayId.Length - 1
                For kk As Integer = 0 To lstCustom.Items.Count - 1
                    If arrayId(k) = lstCustom.Items(kk).SubItems(1).Text Then
                        lstCustom.Items(kk).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Positions and shows the custom panel according to the form field ctrl rather than the cbo
    ''' argument. Callers therefore set ctrl before calling, as the Assessment and Trial handlers
    ''' do.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        If ctrl.Name = "cboAssessment" Then
            ' While the panel is open, the upload combos and buttons are disabled. The Trial
            ' handler re-enables them when a normal trial value is chosen.
            uEnableControls(False, cboAssessment, cboTerm, cboTrial, btnUpload, btnUploadCancel)
        ElseIf ctrl.Name = "cboTrial" Then
            uEnableControls(False, cboAssessment, cboTerm, cboTrial, btnUpload, btnUploadCancel)

        End If
        pnlCustom.Focus()
        If ctrl.Name = "cboAssessment" Then
            pnlCustom.Location = New Point(277, 165)
        ElseIf ctrl.Name = "cboTrial" Then
            pnlCustom.Location = New Point(523, 165)
        End If
        pnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' The Id column has width 0, so each item's Id sits in SubItems(1) without being shown, while
    ''' the user sees only the checkbox and the name.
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
    Private Sub frmUploadToWeb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Call init()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        ' Each cascade handler acts only when its own combo is the active control, so selection
        ' changes made while focus is elsewhere, such as when code refills the list, do not start
        ' a reload.
        Try
            'ComboBox loading
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSection" Then
                    If cboSection.SelectedValue <> Nothing Then
                        ' Changing the section reloads courses and resets the grid. The course
                        ' handler in turn reloads divisions, so the filters stay consistent from
                        ' top to bottom.
                        Call fillCourse()
                        Call initGrid()
                        cboSection.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            'ComboBox loading
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        Call fillDivision()
                        Call initGrid()
                        cboCourse.Focus()
                    End If
                End If
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    If cboDivision.SelectedValue <> Nothing Then
                        Call initGrid()
                        cboDivision.Focus()
                    End If
                End If
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")

        End Try
    End Sub
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                Call viewReport()
            End If
            ' This runs while chkSelectAll is not the active control, so its CheckedChanged
            ' handler does nothing. The box is cleared without touching the freshly loaded grid
            ' rows.
            chkSelectAll.Checked = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            'Refresh Form
            Me.Cursor = Cursors.WaitCursor
            ' The cursor is reset on both the normal and the error path, so a failed refresh does
            ' not leave the wait cursor showing.
            Call refreshForm()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            'Close the Form
            Call Me.Close()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "chkSelectAll" Then
                    ' Column 0 of the grid is the tick column. Unticking also clears row
                    ' selection, but ticking does not select rows.
                    If dgvUploadToWeb.Rows.Count <> 0 Then
                        If chkSelectAll.Checked = True Then
                            For i As Integer = 0 To dgvUploadToWeb.Rows.Count - 1
                                dgvUploadToWeb.Item(0, i).Value = True
                            Next
                        Else
                            For i As Integer = 0 To dgvUploadToWeb.Rows.Count - 1
                                dgvUploadToWeb.Item(0, i).Value = False
                                dgvUploadToWeb.Rows(i).Selected = False
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' Enter moves focus along the filter chain: Section, then Course, then Division, then the View
    ''' button.
    ''' </summary>
    Private Sub cboSection_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
        ' On Enter
        If e.KeyValue = Keys.Enter Then
            cboCourse.Focus()
        End If
    End Sub
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        ' On Enter
        If e.KeyValue = Keys.Enter Then
            cboDivision.Focus()
        End If
    End Sub
    Private Sub cboDivision_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        ' On Enter
        If e.KeyValue = Keys.Enter Then ' On Enter
            btnView.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Locks the filter area, opens the upload panel and copies every ticked grid row into
    ''' dtUpload. It also builds studAdmnNo as a comma list of the grid's column 6 values, for
    ''' example "A12,A15" for two ticked rows.
    ''' </summary>
    Private Sub btnAssessment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssessment.Click
        Try
            studAdmnNo = ""
            Dim admNo As String = String.Empty
            If isValidUploadStud() Then
                uEnableControls(False, cboSection, cboCourse, cboDivision, btnView, dgvUploadToWeb, chkSelectAll, btnAssessment, btnRefresh, btnClose)

                tbpUpload.Visible = True
                tbpUpload.BringToFront()
                cboAssessment.Focus()
                Call fillUploadCombo()
                ' dtUpload is emptied first so that p, which counts rows copied so far, is also
                ' the index of the row just added.
                dtUpload.Rows.Clear()
                Dim p As Integer = 0
                For x As Integer = 0 To dgvUploadToWeb.Rows.Count - 1
                    If dgvUploadToWeb.Item(0, x).Value = True Then
                        dtUpload.Rows.Add()
                        ' Grid column 2 goes to AdmissionNoActual and column 6 to AdmissionNo.
                        ' These columns are taken by position, so reordering grid columns changes
                        ' what is uploaded.
                        dtUpload.Rows(p).Item("AdmissionNoActual") = dgvUploadToWeb.Item(2, x).Value
                        dtUpload.Rows(p).Item("AdmissionNo") = dgvUploadToWeb.Item(6, x).Value
                        dtUpload.Rows(p).Item("ClNo") = dgvUploadToWeb.Item(3, x).Value
                        dtUpload.Rows(p).Item("Name") = dgvUploadToWeb.Item(4, x).Value
                        dtUpload.Rows(p).Item("Division") = dgvUploadToWeb.Item(5, x).Value
                        If studAdmnNo = String.Empty Then
                            studAdmnNo = dgvUploadToWeb.Item(6, x).Value
                        Else
                            studAdmnNo += ("," & dgvUploadToWeb.Item(6, x).Value)
                        End If
                        p += 1
                        If admNo = String.Empty Then

                            admNo = dgvUploadToWeb.Item(2, x).Value

                        Else
                            admNo += ("," & dgvUploadToWeb.Item(2, x).Value)

                        End If
                    End If

                Next
            End If


        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            'ComboBox loading
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        ctrl = cboAssessment
                        ' The value -9998 opens the custom checkbox list instead of loading terms.
                        ' Any other value discards the stored custom assessment selection and
                        ' reloads Term and Trial.
                        If cboAssessment.SelectedValue = -9998 Then
                            listCheck(clscustomarray.Assessment, cboAssessment)
                            showSelectCustom(cboAssessment)
                            cmbString = clscustomarray.Assessment
                            cboAssessment.Focus()
                        Else
                            cboAssessment.Focus()
                            contentDelete(clscustomarray.Assessment)
                            Call fillTerm()
                            Call fillTrial()
                        End If
                    End If
                End If
            End If
            ' This sits outside the guards, so every assessment selection change, including one
            ' made by code, discards the stored custom trial selection.
            contentDelete(clscustomarray.Trial)

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            'ComboBox loading
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        Call fillTrial()
                        cboTerm.Focus()
                    End If
                End If
            End If
            ' As in the Assessment handler, any term change discards the stored custom trial
            ' selection.
            contentDelete(clscustomarray.Trial)
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    ' Selections of -99999 or Nothing are ignored, and -9998 opens the custom
                    ' list. Any other trial value closes the panel, re-enables the upload controls
                    ' and discards both the saved Ids and the custom trial selection.
                    If cboTrial.SelectedValue <> -99999 And cboTrial.SelectedValue <> Nothing Then
                        ctrl = cboTrial
                        If cboTrial.SelectedValue = -9998 Then
                            listCheck(clscustomarray.Trial, cboTrial)
                            showSelectCustom(cboTrial)
                            cmbString = clscustomarray.Trial
                            cboTrial.Focus()
                        Else
                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If
                            pnlCustom.Visible = False
                            uEnableControls(True, cboAssessment, cboTerm, cboTrial, btnUpload, btnUploadCancel)
                            contentDelete(clscustomarray.Trial)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        Try
            ' Uploading needs the network check and the upload validation to pass. The saved
            ' authentication parameter is then compared with a fixed marker string.
            If isNetwork() Then
                If isValidUpload() Then
                    Me.Cursor = Cursors.WaitCursor

                    ' On a match the upload runs at once. Otherwise the login dialog is shown
                    ' modally, with this form's Name in strFormName so the login form knows which
                    ' form asked.
                    If getParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", conReg, Nothing) = "z†‰‰|z‹" Then
                        frmUserLogin.strFormName = Name
                        Call uploadMarkSheet()
                    Else
                        frmUserLogin.strFormName = Name
                        frmUserLogin.BringToFront()
                        frmUserLogin.ShowDialog()

                    End If
                    Me.Cursor = Cursors.Default
                End If
                cboAssessment.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' The steps run in order: check the connection settings, generate the JSON, and upload only
    ''' when IsjsonGenerated is positive. On success the marker is saved through UpdateParams and a
    ''' timer is started.
    ''' </summary>
    Sub uploadMarkSheet()
        Try
            If isValidUploadtoEss() Then
                Call generateJsonMrkSheet()
                Dim fileAction As String
                fileAction = "MARKSHEET_UPLOAD"
                If IsjsonGenerated > 0 Then
                    blnSuccessUpload = uploadtoeSSOnline(fileAction)
                    If blnSuccessUpload Then
                        uploadStatus = 1
                    End If
                    ' This branch keys on the shared uploadStatus field, which the public uploaded
                    ' method also sets to 1, not only on the result of this upload.
                    If uploadStatus > 0 Then
                        Call UpdateParams("z†‰‰|z‹")
                        Call startTimer()
                        uMsgI("Mark Sheet Uploaded Successfully, Batch Id " & batchId)
                    Else
                        Call showFailedMessage(strOnlineResponse)
                    End If
                Else
                    uMsgI("Mark Entry Not Found")
                End If
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Fills an UploadData object from the form's settings and the generated file name, then runs
    ''' UploadSchoolData. A returned batch Id of 0 is treated as failure, and the service response
    ''' text is kept for showFailedMessage.
    ''' </summary>
    Private Function uploadtoeSSOnline(ByVal fileActionKey As String) As Boolean
        Dim _uploadData As New UploadData
        _uploadData.schoolId = strSchoolId
        _uploadData.installationId = CInt(installationId)
        _uploadData.academicYear = gAcademicYearDesc
        _uploadData.baseAddress = strBaseAddress
        _uploadData.bucketName = strBucketName
        _uploadData.fileActionKey = fileActionKey
        _uploadData.fileName = strJsonFileName
        _uploadData.password = isAuthenticatedUser

        batchId = _uploadData.UploadSchoolData()
        strOnlineResponse = _uploadData.onlineResponse
        _uploadData = Nothing
        uploadtoeSSOnline = IIf(batchId = 0, False, True)
    End Function
    ''' <summary>
    ''' The settings are checked in a fixed order, and only the first empty one is reported before
    ''' returning False.
    ''' </summary>
    Private Function isValidUploadtoEss()
        isValidUploadtoEss = True
        If installationId = "" Then
            isValidUploadtoEss = False
            uMsgE("Set Installation Id")
            Exit Function
        End If
        If strSchoolId = "" Then
            isValidUploadtoEss = False
            uMsgE("Set eSS School Id")
            Exit Function
        End If
        If strBaseAddress = "" Then
            isValidUploadtoEss = False
            uMsgE("Set eSS Base Address ")
            Exit Function
        End If
        If strBucketName = "" Then
            isValidUploadtoEss = False
            uMsgE("Set eSS Bucket Name ")
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Reverses btnAssessment: it hides the upload panel and re-enables the filter controls, grid
    ''' and buttons.
    ''' </summary>
    Private Sub btnUploadCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUploadCancel.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            tbpUpload.Visible = False
            uEnableControls(True, cboSection, cboCourse, cboDivision, btnView, dgvUploadToWeb, chkSelectAll, btnAssessment, btnRefresh, btnClose)
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves focus along the upload chain: Assessment, then Term, then Trial, then the Upload
    ''' button.
    ''' </summary>
    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        ' On Enter
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub
    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        ' On Enter
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub
    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        ' On Enter
        If e.KeyValue = Keys.Enter Then
            btnUpload.Focus()
        End If
    End Sub
    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so the item being changed is judged by
    ''' e.NewValue and the others by their current Checked. The select-all box ends ticked only if
    ''' every item will be ticked. For example, with three items where 0 and 2 are ticked, ticking
    ''' item 1 ticks the select-all box.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For i As Integer = 0 To lstCustom.Items.Count - 1


                If i = e.Index Then
                    If e.NewValue = CheckState.Unchecked Then
                        ' chkLod is 1 while the select-all box is being cleared, so anything
                        ' reading chkLod during the resulting CheckedChanged sees 1. It is reset
                        ' to 0 before returning.
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else

                    If lstCustom.Items(i).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If

            Next
            ' This is reached only when no item will be unticked, which includes an empty list.
            ' Here the select-all box is ticked while chkLod is 0.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
