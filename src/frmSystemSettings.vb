''' <summary>
''' Settings form with two tabs, each reading and writing rows of the Params table on conReg through
''' getParams and saveSystemSettings. One tab edits four address lines and three images: a school
''' logo, a CBSE logo and a signature. The images are kept as extension-less files under the Logos
''' folder of gDataPath. The other tab edits report and promotion options, storing each checkbox as
''' the string True or False. Image changes are held in the picture boxes, the Load flags and the
''' Clear paths until btnSave_Click runs saveImage, and loading the form or switching tab re-reads
''' the stored values over unsaved text.
''' </summary>
Public Class frmSystemSettings
    ''' <summary>
    ''' Paths of stored image files recorded by the Clear buttons. saveImage deletes the file at one
    ''' of these paths when the matching picture box is still empty at save time; saveImage does not
    ''' reset them.
    ''' </summary>
    Dim strSchoolpath, strCBSEpath, strSignaturepath As String
    ''' <summary>
    ''' Paths where loadImage found each stored image, or Nothing when that file was absent. When a
    ''' newly loaded picture replaces an existing file, saveImage deletes the file through these
    ''' paths.
    ''' </summary>
    Dim strloadSchoolpath, strloadCBSEpath, strloadSignaturepath As String
    ''' <summary>
    ''' Set True by the matching Load button and back to False by saveImage or a cancelled dialog.
    ''' While a stored file exists, saveImage rewrites it only when this flag is set; otherwise it
    ''' keeps the file even if the box shows another picture.
    ''' </summary>
    Dim flagSchoolLoad As Boolean = False
    Dim flagCBSELoad As Boolean = False
    Dim flagSignlLoad As Boolean = False
    ''' <summary>
    ''' Raw Params strings read by initUSASettings; only the exact text True ticks the matching
    ''' checkbox.
    ''' </summary>
    Dim showdate As String
    Dim dt As New DataTable

    ''' <summary>
    ''' Passed to frmSystemAdminLogin as FromForm when the programmer key combination opens it.
    ''' </summary>
    Dim cnstFormCaption As String = "System Settings"
    Dim showRemarks As String
    Dim terminatedStudents As String
    Dim studentwisePdf As String
    Dim showSingleTermFor9And10 As Boolean

    ''' <summary>
    ''' Fills the School tab with the address boxes from Params, then the three pictures from disk,
    ''' and leaves focus on the first address line. It runs at load, on every tab change, on a
    ''' SchoolTab click and after saving, so address text typed but not saved is overwritten by the
    ''' stored values.
    ''' </summary>
    Private Sub initForm()
        '###############################################################
        'MODULE   : INITFORM()
        'Purpose  : TO SHOW DATABASE CONATCT INFORMATION
        'Comments :
        '###############################################################
        showTitleIcon(Me) 'form icon

        ' The second assignment replaces the first, so the USA tab ends with the regular style.
        USATab.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
        USATab.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)

        'initialise database settings textboxes
        initSettings()
        'load logo texboxes
        loadImage()
        'focus
        txtAddress1.Focus()
    End Sub

    ''' <summary>
    ''' Each address line has its own Params key, USA_ADDRESS1 to USA_ADDRESS4, the same keys
    ''' saveAddress writes.
    ''' </summary>
    Private Sub initSettings()
        '###############################################################
        'MODULE   : INITSETTINGS()
        'Purpose  : get settings details and load texboxes
        'Comments :
        '###############################################################
        'load info related to school
        txtAddress1.Text = getParams("USA_ADDRESS1", conReg, Nothing)
        txtAddress2.Text = getParams("USA_ADDRESS2", conReg, Nothing)
        txtAddress3.Text = getParams("USA_ADDRESS3", conReg, Nothing)
        txtAddress4.Text = getParams("USA_ADDRESS4", conReg, Nothing)

    End Sub
    ''' <summary>
    ''' Writes the four address boxes back to the keys initSettings reads, passing each text through
    ''' strSQL before saveSystemSettings. btnSave_Click does not validate these boxes, so blank
    ''' lines are saved too.
    ''' </summary>
    Private Sub saveAddress()
        '###############################################################
        'MODULE   : SAVEADDRESS()
        'Purpose  : procodure to save school and data folder text
        'Comments : folder checking must be done before calling this function
        '###############################################################

        saveSystemSettings("USA_ADDRESS1", strSQL(txtAddress1.Text), conReg)
        saveSystemSettings("USA_ADDRESS2", strSQL(txtAddress2.Text), conReg)
        saveSystemSettings("USA_ADDRESS3", strSQL(txtAddress3.Text), conReg)
        saveSystemSettings("USA_ADDRESS4", strSQL(txtAddress4.Text), conReg)
    End Sub
    ''' <summary>
    ''' Updates one existing Params row whose SKey equals varnm. Because value is joined into the
    ''' SQL with no added quotes, callers must pass it already as a SQL literal, as the quoted True
    ''' and False strings in saveUSA show. If no row has that key the UPDATE changes zero rows and
    ''' raises no error, so the setting stays absent. When tranOb is given the command joins that
    ''' transaction; every call in this form omits it.
    ''' </summary>
    Private Sub saveSystemSettings(ByVal varnm As String, ByVal value As String, ByVal conVal As OleDb.OleDbConnection, Optional ByVal tranOb As Object = Nothing)
        '###############################################################
        'MODULE   : saveSystemSettings()
        'Purpose  : static module to save change to database
        'Comments : server side
        '###############################################################
        Dim strSQL As String
        Dim myCmd As OleDb.OleDbCommand

        ' For example, varnm SHOW_REMARKS with value 'True' builds UPDATE Params SET SValue='True'
        ' WHERE SKey='SHOW_REMARKS'.
        strSQL = "UPDATE Params SET SValue=" & value & " WHERE SKey='" & varnm & "'"
        myCmd = New OleDb.OleDbCommand(strSQL, conVal)
        If tranOb IsNot Nothing Then
            myCmd.Transaction = tranOb
        End If
        'execute
        myCmd.ExecuteNonQuery()
        myCmd.Dispose()
    End Sub
    ''' <summary>
    ''' For each of the three images, a fixed-name file in the Logos folder is shown in its picture
    ''' box and its path is kept in the matching strload field. A missing file sets that field to
    ''' Nothing and leaves the box unchanged. gDataPath is joined to Logos with no separator, the
    ''' same way saveImage builds the folder, so both reach the same place only if gDataPath ends
    ''' with a separator.
    ''' </summary>
    Private Sub loadImage()
        '###############################################################
        'MODULE   : LOADIMAGE()
        'Purpose  : change image from logo folder
        'Comments :
        '###############################################################
        Dim path As String = gDataPath & "Logos"
        If IO.File.Exists(path & "\" & "USALogo") Then
            strloadSchoolpath = path & "\" & "USALogo"
            Dim fs As New IO.FileStream(path & "\" & "USALogo", IO.FileMode.Open, IO.FileAccess.Read)
            ' Image.FromStream needs its stream for as long as the image lives, so the picture is
            ' copied into a new Bitmap and the decoded image is disposed. That lets fs be closed
            ' and leaves the stored file unlocked, so saveImage can delete or overwrite it.
            Using img As Image = Image.FromStream(fs)
                pbxSchoolLogo.Image = New Bitmap(img)
            End Using
            ' Zoom fits the image inside the box while keeping its aspect ratio.
            pbxSchoolLogo.SizeMode = PictureBoxSizeMode.Zoom
            fs.Close()

        Else
            ' Cleared so no path from an earlier load is reused once the file is gone.
            ' btnSave_Click reloads through initForm after each save, so a file that saveImage
            ' just created has its path recorded here before the next save.
            strloadSchoolpath = Nothing
        End If
        If IO.File.Exists(path & "\" & "USACBSELogo") Then
            strloadCBSEpath = path & "\" & "USACBSELogo"
            Dim fs As New IO.FileStream(path & "\" & "USACBSELogo", IO.FileMode.Open, IO.FileAccess.Read)
            Using img As Image = Image.FromStream(fs)
                pbxCBSELogo.Image = New Bitmap(img)
            End Using
            pbxCBSELogo.SizeMode = PictureBoxSizeMode.Zoom
            fs.Close()
        Else
            strloadCBSEpath = Nothing
        End If
        If IO.File.Exists(path & "\" & "Signature") Then
            strloadSignaturepath = path & "\" & "Signature"
            Dim fs As New IO.FileStream(path & "\" & "Signature", IO.FileMode.Open, IO.FileAccess.Read)
            Using img As Image = Image.FromStream(fs)
                pbxSignature.Image = New Bitmap(img)
            End Using
            pbxSignature.SizeMode = PictureBoxSizeMode.Zoom
            fs.Close()
        Else
            strloadSignaturepath = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Writes the picture boxes to the Logos folder, creating the folder first if needed. If a box
    ''' holds an image and no file exists, the picture is saved under its fixed name. If a file
    ''' exists and the Load flag is set, the remembered file is deleted and the picture saved again.
    ''' If the box is empty, the file recorded by the Clear button is deleted. A filled box with an
    ''' existing file and no flag writes nothing, and each flag is reset after its block.
    ''' </summary>
    Private Sub saveImage()
        '###############################################################
        'MODULE   : SAVEIMGAGE()
        ''PURPOSE  : CHECK LOG FILE FOLDER
        'COMMENTS :
        '###############################################################

        Dim path As String = gDataPath & "Logos"
        If System.IO.Directory.Exists(path) = False Then
            System.IO.Directory.CreateDirectory(path)
        End If

        'save logo in logo folder with given name if image saved as school bitmap 
        If pbxSchoolLogo.Image IsNot Nothing Then
            ' The file name has no extension; loadImage decodes the content through
            ' Image.FromStream, so none is needed.
            If System.IO.File.Exists(path & "\" & "USALogo") = False Then
                pbxSchoolLogo.Image.Save(path & "\" & "USALogo")
            ElseIf flagSchoolLoad = True Then
                ' strloadSchoolpath was set by loadImage to this same stored file. The box holds
                ' its own image from Image.FromFile on the chosen file, so deleting the stored
                ' file does not affect what is shown or saved next.
                System.IO.File.Delete(strloadSchoolpath)
                If System.IO.File.Exists(strloadSchoolpath) = False Then
                    pbxSchoolLogo.Image.Save(path & "\" & "USALogo")
                End If
            End If
        Else
            ' strSchoolpath is set only by btnSchoolClear_Click. If that button was never used the
            ' path is Nothing and File.Exists returns False, so nothing is deleted.
            If System.IO.File.Exists(strSchoolpath) Then
                System.IO.File.Delete(strSchoolpath)
            End If
        End If
        ' Reset so a later save with no new Load leaves the stored file alone.
        flagSchoolLoad = False
        'save logo in logo folder with given name if image saved as CBSE bitmap 
        If pbxCBSELogo.Image IsNot Nothing Then
            If System.IO.File.Exists(path & "\" & "USACBSELogo") = False Then
                pbxCBSELogo.Image.Save(path & "\" & "USACBSELogo")
            ElseIf flagCBSELoad = True Then
                System.IO.File.Delete(strloadCBSEpath)
                If System.IO.File.Exists(strloadCBSEpath) = False Then
                    pbxCBSELogo.Image.Save(path & "\" & "USACBSELogo")
                End If
            End If
        Else
            If System.IO.File.Exists(strCBSEpath) Then
                System.IO.File.Delete(strCBSEpath)
            End If
        End If
        flagCBSELoad = False

        'save signature in logo folder with given name
        If pbxSignature.Image IsNot Nothing Then
            If System.IO.File.Exists(path & "\" & "Signature") = False Then
                pbxSignature.Image.Save(path & "\" & "Signature")
            ElseIf flagSignlLoad = True Then
                System.IO.File.Delete(strloadSignaturepath)
                If System.IO.File.Exists(strloadSignaturepath) = False Then
                    pbxSignature.Image.Save(path & "\" & "Signature")
                End If
            End If
        Else
            If System.IO.File.Exists(strSignaturepath) Then
                System.IO.File.Delete(strSignaturepath)
            End If
        End If
        flagSignlLoad = False


    End Sub

    ''' <summary>
    ''' Fills the USA tab from Params and puts the caret in the absent character box. It runs at
    ''' load, on tab change, on a USATab click and after a successful USA save.
    ''' </summary>
    Private Sub initUSAForm()
        '###############################################################
        'MODULE   : INITUSAFORM()
        'Purpose  : TO SHOW DATABASE CONATCT INFORMATION
        'Comments :
        '###############################################################

        showTitleIcon(Me) 'form icon

        'initialise database settings textboxes
        initUSASettings()
        txtAbsentLetter.Select()
    End Sub

    ''' <summary>
    ''' Text settings go straight into their boxes. Each yes/no setting is compared exactly to True,
    ''' so False, true, an empty value or a missing key all leave the checkbox unticked. The PDF
    ''' option is shown only when gIsProgrammer is set, but its stored value is still loaded and
    ''' later written back for every user.
    ''' </summary>
    Private Sub initUSASettings()
        '###############################################################
        'MODULE   : INITUSASETTINGS()
        'Purpose  : get settings details and load textboxes
        'Comments :
        '###############################################################

        'load info related to Absent Character
        txtAbsentLetter.Text = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        'load info related to promotion minimum percentage
        txtminperInternal.Text = getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing)
        txtminperExternal.Text = getParams("USA_TERMINAL_PROMOTION_MINPER", conReg, Nothing)
        ' saveUSA writes this key with the same spelling; both must match the Params row.
        txtConvertTo.Text = getParams("UASASSESSMENTCONVERTIONMARK", conReg, Nothing)
        showdate = getParams("SHOW_DATE_REPORTCARD", conReg, Nothing)
        If showdate = "True" Then
            chkDateReportCard.Checked = True
        Else
            chkDateReportCard.Checked = False
        End If

        showRemarks = getParams("SHOW_REMARKS", conReg, Nothing)
        If showRemarks = "True" Then
            chkShowReamrksColum.Checked = True
        Else
            chkShowReamrksColum.Checked = False
        End If

        terminatedStudents = getParams("Avoid_Terminated_Students_without_MarkEntry", conReg, Nothing)
        If terminatedStudents = "True" Then
            chkTerminatedStudents.Checked = True
        Else
            chkTerminatedStudents.Checked = False
        End If

        studentwisePdf = getParams("STUDENTWISE_PDFFILE_REPORTCARDS", conReg, Nothing)
        If studentwisePdf = "True" Then
            chkPdf.Checked = True
        Else
            chkPdf.Checked = False
        End If

        ' Hidden for other users, so they cannot change it and saveUSA writes back the loaded
        ' value unchanged.
        If gIsProgrammer = True Then
            chkPdf.Visible = True
        Else
            chkPdf.Visible = False
        End If

        ' Compared directly rather than first kept in a field like the other options.
        If getParams("SHOW_SINGLE_TERM_9_AND_10", conReg, Nothing) = "True" Then
            chkShowSingleTermFor9And10.Checked = True
        Else
            chkShowSingleTermFor9And10.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Stops at the first empty required field, shows its message and focuses it. For example, with
    ''' both the absent character and the internal percentage blank, only the absent character
    ''' message appears. txtConvertTo and the checkboxes are not checked, and only emptiness is
    ''' tested, not the numeric range of the percentages.
    ''' </summary>
    Private Function isValidSave() As Boolean
        '###############################################################
        'MODULE   : ISVALIDSAVE()
        'Purpose  : runs several checks to ensure the data is valid
        'Comments : This MUST be run before saving any data
        '###############################################################
        If txtAbsentLetter.Text = "" Then
            uMsgE("Enter Character for 'Absent'") : txtAbsentLetter.Focus() : Return False
        ElseIf txtminperInternal.Text = "" Then
            uMsgE("Enter Minimum Percentage for Internal Assessment") : txtminperInternal.Focus() : Return False
        ElseIf txtminperExternal.Text = "" Then
            uMsgE("Enter Minimum Percentage for Terminal Assessment") : txtminperExternal.Focus() : Return False


        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes every USA tab setting. Text boxes pass through strSQL, and checkboxes become the
    ''' quoted literals True or False that initUSASettings compares against. Only btnUSASave_Click
    ''' calls it, after isValidSave passes.
    ''' </summary>
    Private Sub saveUSA()
        '###############################################################
        'MODULE   : SAVEUSA()
        'Purpose  : procedure to save modifications to settings information
        'Comments : folder checking must be done before calling this function
        '###############################################################

        saveSystemSettings("USA_ABSENT_CHARACTER", strSQL(txtAbsentLetter.Text), conReg)
        saveSystemSettings("USA_INTERNAL_PROMOTION_MINPER", strSQL(txtminperInternal.Text), conReg)
        saveSystemSettings("USA_TERMINAL_PROMOTION_MINPER", strSQL(txtminperExternal.Text), conReg)
        ' For example, a ticked box passes 'True', which saveSystemSettings stores as the text
        ' True, and initUSASettings later reads it back as ticked.
        saveSystemSettings("SHOW_DATE_REPORTCARD", IIf(chkDateReportCard.Checked = True, "'True'", "'False'"), conReg)
        saveSystemSettings("SHOW_REMARKS", IIf(chkShowReamrksColum.Checked = True, "'True'", "'False'"), conReg)
        saveSystemSettings("UASASSESSMENTCONVERTIONMARK", strSQL(txtConvertTo.Text), conReg)
        saveSystemSettings("Avoid_Terminated_Students_without_MarkEntry", IIf(chkTerminatedStudents.Checked = True, "'True'", "'False'"), conReg)
        saveSystemSettings("STUDENTWISE_PDFFILE_REPORTCARDS", IIf(chkPdf.Checked = True, "'True'", "'False'"), conReg)
        saveSystemSettings("SHOW_SINGLE_TERM_9_AND_10", IIf(chkShowSingleTermFor9And10.Checked = True, "'True'", "'False'"), conReg)
    End Sub

    ''' <summary>
    ''' Fills both tabs. initForm runs second, so focus ends in txtAddress1 even though initUSAForm
    ''' selected txtAbsentLetter first. Any exception resets the cursor and goes to errorTrap.
    ''' </summary>
    Private Sub frmSystemSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            'initialise form
            initUSAForm()
            initForm()

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads both tabs from storage whenever the selected tab changes, so unsaved text on either
    ''' tab is replaced by stored values. Pictures are refreshed only where a stored file exists,
    ''' and the Load flags keep their values.
    ''' </summary>
    Private Sub TabSettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabSettings.SelectedIndexChanged
        Try
            Cursor = Cursors.WaitCursor

            'initialise form
            initUSAForm()
            initForm()

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the chosen image in the school logo box and sets flagSchoolLoad so saveImage replaces
    ''' the stored file; nothing reaches disk until Save is clicked. Cancelling the dialog clears
    ''' the flag.
    ''' </summary>
    Private Sub btnSchoolLoad_Click(sender As Object, e As EventArgs) Handles btnSchoolLoad.Click
        Try

            Using ofd As New OpenFileDialog()
                With ofd
                    .CheckFileExists = True
                    .ShowReadOnly = False
                    ' Filter entries alternate description and pattern, separated by |;
                    ' FilterIndex is one-based, so 2 makes the bitmap patterns the default.
                    .Filter = "All Files |*.*| bitmap Files(*)| *.bmp;*.gif;*.jpg"
                    .FilterIndex = 2

                    If (.ShowDialog() = DialogResult.OK) Then
                        flagSchoolLoad = True
                        ' Image.FromFile keeps the chosen file open while this image is in use.
                        pbxSchoolLogo.Image = Image.FromFile(.FileName)
                        pbxSchoolLogo.SizeMode = PictureBoxSizeMode.Zoom

                    Else
                        flagSchoolLoad = False
                    End If
                End With
            End Using
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as btnSchoolLoad_Click, for the CBSE logo box and flagCBSELoad.
    ''' </summary>
    Private Sub btnCBSELoad_Click(sender As Object, e As EventArgs) Handles btnCBSELoad.Click
        Try

            Using ofd As New OpenFileDialog()
                With ofd
                    .CheckFileExists = True
                    .ShowReadOnly = False
                    .Filter = "All Files |*.*| bitmap Files(*)| *.bmp;*.gif;*.jpg"
                    .FilterIndex = 2

                    If (.ShowDialog() = DialogResult.OK) Then
                        flagCBSELoad = True
                        pbxCBSELogo.Image = Image.FromFile(.FileName)
                        pbxCBSELogo.SizeMode = PictureBoxSizeMode.Zoom
                    Else
                        flagCBSELoad = False
                    End If
                End With
            End Using
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as btnSchoolLoad_Click, for the signature box and flagSignlLoad.
    ''' </summary>
    Private Sub btnSignLoad_Click(sender As Object, e As EventArgs) Handles btnSignLoad.Click
        Try

            Using ofd As New OpenFileDialog()
                With ofd
                    .CheckFileExists = True
                    .ShowReadOnly = False
                    .Filter = "All Files |*.*| bitmap Files(*)| *.bmp;*.gif;*.jpg"
                    .FilterIndex = 2

                    If (.ShowDialog() = DialogResult.OK) Then
                        flagSignlLoad = True
                        pbxSignature.Image = Image.FromFile(.FileName)
                        pbxSignature.SizeMode = PictureBoxSizeMode.Zoom
                    Else
                        flagSignlLoad = False
                    End If
                End With
            End Using
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Empties the box and, if a stored school logo exists, records its path in strSchoolpath. The
    ''' file itself is deleted only by saveImage, when Save is clicked while the box is still empty.
    ''' </summary>
    Private Sub btnSchoolClear_Click(sender As Object, e As EventArgs) Handles btnSchoolClear.Click
        Try
            pbxSchoolLogo.Image = Nothing
            Cursor = Cursors.WaitCursor

            Dim path As String = gDataPath & "\" & "Logos"
            If System.IO.File.Exists(path & "\" & "USALogo") Then

                strSchoolpath = path & "\" & "USALogo"
            End If

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnSchoolClear_Click, for the CBSE logo and strCBSEpath.
    ''' </summary>
    Private Sub btnCBSEClear_Click(sender As Object, e As EventArgs) Handles btnCBSEClear.Click
        Try
            pbxCBSELogo.Image = Nothing
            Cursor = Cursors.WaitCursor
            Dim path As String = gDataPath & "\" & "Logos"
            If System.IO.File.Exists(path & "\" & "USACBSELogo") Then
                strCBSEpath = path & "\" & "USACBSELogo"
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same as btnSchoolClear_Click, for the signature and strSignaturepath.
    ''' </summary>
    Private Sub btnSignClear_Click(sender As Object, e As EventArgs) Handles btnSignClear.Click
        Try
            pbxSignature.Image = Nothing
            Cursor = Cursors.WaitCursor
            Dim path As String = gDataPath & "\" & "Logos"
            If System.IO.File.Exists(path & "\" & "Signature") Then
                strSignaturepath = path & "\" & "Signature"
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Saves the addresses and then the images with no validation, confirms, and reloads the School
    ''' tab. If saveImage throws, errorTrap reports it and the addresses already written stay saved.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Cursor = Cursors.WaitCursor
            'save items along with image
            saveAddress()
            saveImage()
            uMsgI("Settings Saved")

            ' Reloading refreshes the strload paths, so a file created by this save gets its path
            ' recorded for the replace branch of the next save.
            initForm()
            txtAddress1.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Reloads only the USA tab from Params, replacing unsaved entries there.
    ''' </summary>
    Private Sub USATab_Click(sender As Object, e As EventArgs) Handles USATab.Click
        Try
            Cursor = Cursors.WaitCursor

            initUSAForm()

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Reloads only the School tab, replacing unsaved address text and refreshing pictures whose
    ''' files exist.
    ''' </summary>
    Private Sub SchoolTab_Click(sender As Object, e As EventArgs) Handles SchoolTab.Click
        Try
            Cursor = Cursors.WaitCursor

            initForm()

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Saves only after isValidSave passes; on failure isValidSave has already shown a message and
    ''' set focus, so nothing more happens here. After saving, initUSAForm reloads the boxes from
    ''' Params so they show what was stored.
    ''' </summary>
    Private Sub btnUSASave_Click(sender As Object, e As EventArgs) Handles btnUSASave.Click
        '###############################################################
        'MODULE   : BTNUSASave()
        'Purpose  : save system settings
        'Comments :
        '###############################################################
        Try
            Cursor = Cursors.WaitCursor

            If isValidSave() = True Then
                'save
                saveUSA()
                'confirm to user
                uMsgI("Settings Saved")
                'reload table / form
                txtAbsentLetter.Focus()
                initUSAForm()
            End If

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnUSAClose_Click(sender As Object, e As EventArgs) Handles btnUSAClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves through the School tab in this order: the four address lines, the school, CBSE
    ''' and signature Load and Clear buttons, then Save and Close.
    ''' </summary>
    Private Sub txtAddress1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAddress1.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtAddress2.Focus()
        End If
    End Sub

    Private Sub txtAddress2_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAddress2.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtAddress3.Focus()
        End If
    End Sub

    Private Sub txtAddress3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAddress3.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtAddress4.Focus()
        End If
    End Sub

    Private Sub txtAddress4_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAddress4.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSchoolLoad.Focus()
        End If
    End Sub

    Private Sub btnSchoolLoad_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSchoolLoad.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSchoolClear.Focus()
        End If
    End Sub

    Private Sub btnSchoolClear_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSchoolClear.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnCBSELoad.Focus()
        End If
    End Sub

    Private Sub btnCBSELoad_KeyDown(sender As Object, e As KeyEventArgs) Handles btnCBSELoad.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnCBSEClear.Focus()
        End If
    End Sub

    Private Sub btnCBSEClear_KeyDown(sender As Object, e As KeyEventArgs) Handles btnCBSEClear.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSignLoad.Focus()
        End If
    End Sub

    Private Sub btnSignLoad_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSignLoad.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSignClear.Focus()
        End If
    End Sub

    Private Sub btnSignClear_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSignClear.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSave.Focus()
        End If
    End Sub

    Private Sub btnSave_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSave.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnClose.Focus()
        End If
    End Sub


#Region "RALLEREL"
    ''' <summary>
    ''' On the USA tab, Enter goes from the absent character box to the internal and terminal
    ''' percentages, the date checkbox, then Save and Close. A second chain runs from the remarks
    ''' checkbox to the conversion mark, the terminated students checkbox, the PDF checkbox and then
    ''' Save.
    ''' </summary>
    Private Sub txtAbsentLetter_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAbsentLetter.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtminperInternal.Focus()
        End If
    End Sub

    Private Sub txtminperInternal_KeyDown(sender As Object, e As KeyEventArgs) Handles txtminperInternal.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtminperExternal.Focus()
        End If
    End Sub

    Private Sub txtminperExternal_KeyDown(sender As Object, e As KeyEventArgs) Handles txtminperExternal.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkDateReportCard.Focus()
        End If
    End Sub
    Private Sub btnUSASave_KeyDown(sender As Object, e As KeyEventArgs) Handles btnUSASave.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnUSAClose.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Every key press is passed to decimalTextBox with the same arguments used for
    ''' txtminperExternal and txtConvertTo; that call decides what the box accepts.
    ''' </summary>
    Private Sub txtminperInternal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtminperInternal.KeyPress
        '###############################################################
        'MODULE   : txtminperInternal_KeyPress()
        'PURPOSE  : DividedMark to Two Decimal
        'COMMENTS :
        '###############################################################
        Try
            decimalTextBox(txtminperInternal, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtminperExternal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtminperExternal.KeyPress
        '###############################################################
        'MODULE   : txtminperExternal_KeyPress()
        'PURPOSE  : DividedMark to Two Decimal
        'COMMENTS :
        '###############################################################
        Try
            decimalTextBox(txtminperExternal, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' From the date checkbox Enter jumps straight to Save, so the remarks checkbox and the chain
    ''' after it are reached only by mouse or Tab.
    ''' </summary>
    Private Sub chkDateReportCard_KeyDown(sender As Object, e As KeyEventArgs) Handles chkDateReportCard.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnUSASave.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when gIsProgrammer is set. Escape closes frmSystemAdminLogin. Ctrl+Shift+F5 sets
    ''' its FromForm to this form's caption and its generatePwd to a fixed value, then shows it
    ''' modally. All other keys are ignored.
    ''' </summary>
    Private Sub frmSystemSettings_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If gIsProgrammer = True Then

                Select Case e.KeyData
                    Case Keys.Escape
                        frmSystemAdminLogin.Close()

                    ' Keys values are bit flags, so Or builds the single KeyData value seen when
                    ' all three are held. F5 alone, or with only one modifier, does not match.
                    Case (Keys.F5 Or Keys.Shift Or Keys.Control)
                        frmSystemAdminLogin.FromForm = cnstFormCaption
                        frmSystemAdminLogin.generatePwd = "OOPS"
                        frmSystemAdminLogin.BringToFront()
                        frmSystemAdminLogin.ShowDialog()
                End Select
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtConvertTo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConvertTo.KeyPress
        '###############################################################
        'MODULE   : txtConvertTo_KeyPress()
        'PURPOSE  : DividedMark to Two Decimal
        'COMMENTS :
        '###############################################################
        Try
            decimalTextBox(txtConvertTo, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

    Private Sub txtConvertTo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtConvertTo.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkTerminatedStudents.Focus()
        End If
    End Sub

    ''' <summary>
    ''' chkPdf is hidden for non-programmers, and a hidden control cannot take focus, so for them
    ''' Enter here leaves focus where it is.
    ''' </summary>
    Private Sub chkTerminatedStudents_KeyDown(sender As Object, e As KeyEventArgs) Handles chkTerminatedStudents.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkPdf.Focus()
        End If
    End Sub

    Private Sub chkShowReamrksColum_KeyDown(sender As Object, e As KeyEventArgs) Handles chkShowReamrksColum.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtConvertTo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Ends the second USA chain at Save.
    ''' </summary>
    Private Sub chkPdf_KeyDown(sender As Object, e As KeyEventArgs) Handles chkPdf.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnUSASave.Focus()
        End If
    End Sub
End Class
