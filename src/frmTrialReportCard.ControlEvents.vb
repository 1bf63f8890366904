' Handles the report card form's control events: choosing assessments, layout options for the
' school logo, CBSE logo, graph and student photo, the Enter-key focus chain, and print, export,
' PDF and online upload. Option toggles enable or show their dependent boxes, and several of them
' reload values by calling getGraphSavedAndDefaultValues, getStudentPhotoSavedAndDefaultValues and
' getSchoolLogoSavedAndDefaultValues in that order. Print, export, PDF and upload all go through
' ExportOrPrint with a mode string. Upload first checks the network and the eSS settings, then
' either uploads at once or opens the login form. uploadToeSS picks an export layout from
' assessmentCount, and saveReportCardDetails either updates the student's existing upload row or
' calls saveUSAUploadReportCardeSSOnline.
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports eSSOnline
Imports Newtonsoft.Json

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the selection panel and lists the assessments, then reloads them only if
    ''' gSelectStringId differs from the stored strSelAssessment, so reopening the panel without
    ''' changing the choice skips loadAssessments.
    ''' </summary>
    Private Sub btnSelAssessment_Click(sender As Object, e As EventArgs) Handles btnSelAssessment.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Bring the panel forward and show pnlSms before showAssessments runs; the selection
            ' is read from gSelectStringId after that call returns.
            My.Forms.frmSelectPanel1.BringToFront()
            My.Forms.frmSelectPanel1.pnlSms.Visible = True
            showAssessments()
            If strSelAssessment <> gSelectStringId Then
                strSelAssessment = gSelectStringId
                loadAssessments(strSelAssessment)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The cursor is reset on both paths so a failure in showAssessments or loadAssessments
            ' does not leave it as a wait cursor.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The four logo position and size boxes are editable only while the logo checkbox is ticked;
    ''' their values are kept when they are disabled.
    ''' </summary>
    Private Sub chkLogo_CheckedChanged(sender As Object, e As EventArgs) Handles chkLogo.CheckedChanged
        If chkLogo.Checked = True Then
            txtLogoHeight.Enabled = True
            txtLogoWidth.Enabled = True
            txtLogoLeft.Enabled = True
            txtLogoTop.Enabled = True
        Else
            txtLogoHeight.Enabled = False
            txtLogoWidth.Enabled = False
            txtLogoLeft.Enabled = False
            txtLogoTop.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Besides toggling the four graph boxes, this reloads graph, photo and logo values in the same
    ''' order used by the mark-mode radio buttons and chkShowOnlyGrade.
    ''' </summary>
    Private Sub chkGraph_CheckedChanged(sender As Object, e As EventArgs) Handles chkGraph.CheckedChanged
        If chkGraph.Checked = True Then
            txtGraphLeft.Enabled = True
            txtGraphHeight.Enabled = True
            txtGraphWidth.Enabled = True
            txtGraphHeightPholder.Enabled = True
        Else
            txtGraphLeft.Enabled = False
            txtGraphHeight.Enabled = False
            txtGraphWidth.Enabled = False
            txtGraphHeightPholder.Enabled = False
        End If
        ' Runs on both check and uncheck, so the reload happens whichever way the box changes.
        getGraphSavedAndDefaultValues()
        getStudentPhotoSavedAndDefaultValues()
        getSchoolLogoSavedAndDefaultValues()
    End Sub

    ''' <summary>
    ''' Ticking the photo box enables its position boxes, both sizing modes, both proportion choices
    ''' and all three size boxes; visibility among them is handled separately by rdbManualHW and
    ''' rdbAsPerProportion.
    ''' </summary>
    Private Sub chkStudentPhoto_CheckedChanged(sender As Object, e As EventArgs) Handles chkStudentPhoto.CheckedChanged
        If chkStudentPhoto.Checked = True Then
            txtPhotoTop.Enabled = True
            txtPhotoLeft.Enabled = True
            rdbManualHW.Enabled = True
            rdbAsPerProportion.Enabled = True
            rdbStudentPhotoHeight.Enabled = True
            rdbStudentPhotoWidth.Enabled = True
            txtPhotoHeight.Enabled = True
            txtPhotoWidth.Enabled = True
            txtPhotoHeightWidth.Enabled = True
        Else
            txtPhotoTop.Enabled = False
            txtPhotoLeft.Enabled = False
            rdbManualHW.Enabled = False
            rdbAsPerProportion.Enabled = False
            rdbStudentPhotoHeight.Enabled = False
            rdbStudentPhotoWidth.Enabled = False
            txtPhotoHeight.Enabled = False
            txtPhotoWidth.Enabled = False
            txtPhotoHeightWidth.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Manual mode shows separate height and width boxes; otherwise the single proportional size
    ''' box and its height/width choice are shown. When one mode is checked and the other cleared,
    ''' this handler and rdbAsPerProportion's agree on which text boxes end up visible, whichever
    ''' fires first.
    ''' </summary>
    Private Sub rdbManualHW_CheckedChanged(sender As Object, e As EventArgs) Handles rdbManualHW.CheckedChanged
        If rdbManualHW.Checked = True Then
            lblManuaelWidth.Visible = True
            lblManualHeight.Visible = True
            txtPhotoHeight.Visible = True
            txtPhotoWidth.Visible = True
            rdbStudentPhotoHeight.Visible = False
            rdbStudentPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = False
        Else
            lblManuaelWidth.Visible = False
            lblManualHeight.Visible = False
            txtPhotoHeight.Visible = False
            txtPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = True
            rdbStudentPhotoHeight.Visible = True
            rdbStudentPhotoWidth.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only the text boxes are toggled here; the labels and the height/width radio buttons follow
    ''' rdbManualHW alone.
    ''' </summary>
    Private Sub rdbAsPerProportion_CheckedChanged(sender As Object, e As EventArgs) Handles rdbAsPerProportion.CheckedChanged
        If rdbAsPerProportion.Checked = True Then
            txtPhotoHeight.Visible = False
            txtPhotoWidth.Visible = False
            txtPhotoHeightWidth.Visible = True
        Else
            txtPhotoHeight.Visible = True
            txtPhotoWidth.Visible = True
            txtPhotoHeightWidth.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The Delete key empties the student selection through clearStdents; other keys are left to
    ''' the text box.
    ''' </summary>
    Private Sub txtStudent_KeyDown(sender As Object, e As KeyEventArgs) Handles txtStudent.KeyDown
        If e.KeyValue = Keys.Delete Then
            clearStdents()
        End If
    End Sub

    ''' <summary>
    ''' Same enable pattern as the school logo, for the four CBSE logo boxes.
    ''' </summary>
    Private Sub chkCBSELogo_CheckedChanged(sender As Object, e As EventArgs) Handles chkCBSELogo.CheckedChanged
        Try
            If chkCBSELogo.Checked = True Then
                txtCbseLogoHeight.Enabled = True
                txtCbseLogoLeft.Enabled = True
                txtCbseLogoTop.Enabled = True
                txtCbseLogoWidth.Enabled = True
            Else
                txtCbseLogoHeight.Enabled = False
                txtCbseLogoLeft.Enabled = False
                txtCbseLogoTop.Enabled = False
                txtCbseLogoWidth.Enabled = False
            End If
        Catch ex As Exception
            ' Err.Description holds the message of the exception just caught, so this reports the
            ' same text as ex.Message would.
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Each of the three mark-mode choices (actual, converted, both) triggers the same reload of
    ''' graph, photo and logo values.
    ''' </summary>
    Private Sub rdbActualMark_CheckedChanged(sender As Object, e As EventArgs) Handles rdbActualMark.CheckedChanged
        getGraphSavedAndDefaultValues()
        getStudentPhotoSavedAndDefaultValues()
        getSchoolLogoSavedAndDefaultValues()
    End Sub

    Private Sub rdbConvertedTo_CheckedChanged(sender As Object, e As EventArgs) Handles rdbConvertedTo.CheckedChanged
        getGraphSavedAndDefaultValues()
        getStudentPhotoSavedAndDefaultValues()
        getSchoolLogoSavedAndDefaultValues()
    End Sub

    Private Sub rdbBothActualAnConverted_CheckedChanged(sender As Object, e As EventArgs) Handles rdbBothActualAnConverted.CheckedChanged
        getGraphSavedAndDefaultValues()
        getStudentPhotoSavedAndDefaultValues()
        getSchoolLogoSavedAndDefaultValues()
    End Sub

    ''' <summary>
    ''' The CBSE logo top and left boxes pass True as the last argument to decimalTextBox; every
    ''' other box in this file passes False. All pass False and 2 for the second and fourth
    ''' arguments.
    ''' </summary>
    Private Sub txtCbseLogoTop_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCbseLogoTop.KeyPress
        decimalTextBox(txtCbseLogoTop, False, e, 2, True)
    End Sub

    Private Sub txtCbseLogoLeft_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCbseLogoLeft.KeyPress
        decimalTextBox(txtCbseLogoLeft, False, e, 2, True)
    End Sub

    Private Sub txtCbseLogoHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCbseLogoHeight.KeyPress
        decimalTextBox(txtCbseLogoHeight, False, e, 2, False)
    End Sub

    Private Sub txtCbseLogoWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCbseLogoWidth.KeyPress
        decimalTextBox(txtCbseLogoWidth, False, e, 2, False)
    End Sub

    Private Sub txtLogoTop_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoTop.KeyPress
        decimalTextBox(txtLogoTop, False, e, 2, False)
    End Sub

    Private Sub txtLogoLeft_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoLeft.KeyPress
        decimalTextBox(txtLogoLeft, False, e, 2, False)
    End Sub

    Private Sub txtLogoHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoHeight.KeyPress
        decimalTextBox(txtLogoHeight, False, e, 2, False)
    End Sub

    Private Sub txtLogoWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLogoWidth.KeyPress
        decimalTextBox(txtLogoWidth, False, e, 2, False)
    End Sub

    Private Sub txtGraphLeft_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtGraphLeft.KeyPress
        decimalTextBox(txtGraphLeft, False, e, 2, False)
    End Sub

    Private Sub txtGraphWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtGraphWidth.KeyPress
        decimalTextBox(txtGraphWidth, False, e, 2, False)
    End Sub

    Private Sub txtGraphHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtGraphHeight.KeyPress
        decimalTextBox(txtGraphHeight, False, e, 2, False)
    End Sub

    Private Sub txtGraphHeightPholder_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtGraphHeightPholder.KeyPress
        decimalTextBox(txtGraphHeightPholder, False, e, 2, False)
    End Sub

    Private Sub txtPhotoTop_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPhotoTop.KeyPress
        decimalTextBox(txtPhotoTop, False, e, 2, False)
    End Sub

    Private Sub txtPhotoLeft_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPhotoLeft.KeyPress
        decimalTextBox(txtPhotoLeft, False, e, 2, False)
    End Sub

    Private Sub txtPhotoHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPhotoHeight.KeyPress
        decimalTextBox(txtPhotoHeight, False, e, 2, False)
    End Sub

    Private Sub txtPhotoHeightWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPhotoHeightWidth.KeyPress
        decimalTextBox(txtPhotoHeightWidth, False, e, 2, False)
    End Sub

    Private Sub txtPhotoWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPhotoWidth.KeyPress
        decimalTextBox(txtPhotoWidth, False, e, 2, False)
    End Sub

    ''' <summary>
    ''' Print, export and PDF share one pattern: wait cursor, ExportOrPrint with "P", "E" or "Pdf",
    ''' and the cursor reset on both success and failure.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ExportOrPrint("P")
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ExportOrPrint("E")
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enter moves focus along a fixed chain: course, division, term, then the assessment button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboDivision.Focus()
        End If
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSelAssessment.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyValue = Keys.Enter Then
            btnSelStudents.Focus()
        End If
    End Sub

    ''' <summary>
    ''' From the students button the chain continues into the print options, starting at the school
    ''' name checkbox.
    ''' </summary>
    Private Sub btnSelStudents_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSelStudents.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkSchoolName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The school name and address checkboxes share this handler and both jump to the principal
    ''' signature box.
    ''' </summary>
    Private Sub chkSchoolName_KeyDown(sender As Object, e As KeyEventArgs) Handles chkSchoolName.KeyDown, chkAddress.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkPrinciSignature.Focus()
        End If
    End Sub

    Private Sub chkRemarks_KeyDown(sender As Object, e As KeyEventArgs) Handles chkRemarks.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtLogoPlaceHolder.Focus()
        End If
    End Sub

    ''' <summary>
    ''' After the logo placeholder, the chain runs through the CBSE logo box and its top, left,
    ''' height and width, then the school logo and its four boxes.
    ''' </summary>
    Private Sub txtLogoPlaceHolder_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLogoPlaceHolder.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkCBSELogo.Focus()
        End If
    End Sub

    Private Sub chkCBSELogo_KeyDown(sender As Object, e As KeyEventArgs) Handles chkCBSELogo.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtCbseLogoTop.Focus()
        End If
    End Sub

    Private Sub txtCbseLogoTop_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCbseLogoTop.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtCbseLogoLeft.Focus()
        End If
    End Sub

    Private Sub txtCbseLogoLeft_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCbseLogoLeft.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtCbseLogoHeight.Focus()
        End If
    End Sub

    Private Sub txtCbseLogoHeight_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCbseLogoHeight.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtCbseLogoWidth.Focus()
        End If
    End Sub

    Private Sub txtCbseLogoWidth_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCbseLogoWidth.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkLogo.Focus()
        End If
    End Sub

    Private Sub chkLogo_KeyDown(sender As Object, e As KeyEventArgs) Handles chkLogo.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtLogoTop.Focus()
        End If
    End Sub

    Private Sub txtLogoTop_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLogoTop.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtLogoLeft.Focus()
        End If
    End Sub

    Private Sub txtLogoLeft_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLogoLeft.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtLogoHeight.Focus()
        End If
    End Sub

    Private Sub txtLogoHeight_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLogoHeight.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtLogoWidth.Focus()
        End If
    End Sub

    ''' <summary>
    ''' From the last logo box the chain moves into the graph boxes: left, width, height,
    ''' placeholder height.
    ''' </summary>
    Private Sub txtLogoWidth_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLogoWidth.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtGraphLeft.Focus()
        End If
    End Sub

    Private Sub txtGraphLeft_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGraphLeft.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtGraphWidth.Focus()
        End If
    End Sub

    Private Sub txtGraphWidth_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGraphWidth.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtGraphHeight.Focus()
        End If
    End Sub

    Private Sub txtGraphHeight_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGraphHeight.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtGraphHeightPholder.Focus()
        End If
    End Sub

    ''' <summary>
    ''' After the graph boxes the chain goes to the pattern and colour choices, then the actual and
    ''' converted mark choices.
    ''' </summary>
    Private Sub txtGraphHeightPholder_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGraphHeightPholder.KeyDown
        If e.KeyValue = Keys.Enter Then
            rdbPattern.Focus()
        End If
    End Sub

    Private Sub rdbPattern_KeyDown(sender As Object, e As KeyEventArgs) Handles rdbPattern.KeyDown
        If e.KeyValue = Keys.Enter Then
            rdbColor.Focus()
        End If
    End Sub

    Private Sub rdbColor_KeyDown(sender As Object, e As KeyEventArgs) Handles rdbColor.KeyDown
        If e.KeyValue = Keys.Enter Then
            rdbActualMark.Focus()
        End If
    End Sub

    Private Sub rdbActualMark_KeyDown(sender As Object, e As KeyEventArgs) Handles rdbActualMark.KeyDown
        If e.KeyValue = Keys.Enter Then
            rdbConvertedTo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The photo chain runs top, left, manual mode, proportional mode, then the proportional height
    ''' choice.
    ''' </summary>
    Private Sub chkStudentPhoto_KeyDown(sender As Object, e As KeyEventArgs) Handles chkStudentPhoto.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtPhotoTop.Focus()
        End If
    End Sub


    Private Sub txtPhotoTop_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPhotoTop.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtPhotoLeft.Focus()
        End If
    End Sub

    Private Sub txtPhotoLeft_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPhotoLeft.KeyDown
        If e.KeyValue = Keys.Enter Then
            rdbManualHW.Focus()
        End If
    End Sub

    Private Sub rdbManualHW_KeyDown(sender As Object, e As KeyEventArgs) Handles rdbManualHW.KeyDown
        If e.KeyValue = Keys.Enter Then
            rdbAsPerProportion.Focus()
        End If
    End Sub

    Private Sub rdbAsPerProportion_KeyDown(sender As Object, e As KeyEventArgs) Handles rdbAsPerProportion.KeyDown
        If e.KeyValue = Keys.Enter Then
            rdbStudentPhotoHeight.Focus()
        End If
    End Sub
   
    ''' <summary>
    ''' Restores the layout fields through loadDefaultValues, with no confirmation and no error trap
    ''' here.
    ''' </summary>
    Private Sub btnDefaultValues_Click(sender As Object, e As EventArgs) Handles btnDefaultValues.Click
        loadDefaultValues()
    End Sub


    ''' <summary>
    ''' Showing grades only and showing marks only exclude each other: ticking either disables the
    ''' other, so at most one can be turned on from the form.
    ''' </summary>
    Private Sub chkShowOnlyGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowOnlyGrade.CheckedChanged
        getGraphSavedAndDefaultValues()
        getStudentPhotoSavedAndDefaultValues()
        getSchoolLogoSavedAndDefaultValues()
        If chkShowOnlyGrade.Checked = True Then
            chkShowMarkOnly.Enabled = False
        Else
            chkShowMarkOnly.Enabled = True
        End If
    End Sub

    Private Sub chkShowMarkOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowMarkOnly.CheckedChanged
        If chkShowMarkOnly.Checked = True Then
            chkShowOnlyGrade.Enabled = False
        Else
            chkShowOnlyGrade.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The label tracks the slider live; a value of 80 reads "Reduced to 80% of normal size".
    ''' </summary>
    Private Sub trackBar_Scroll(sender As Object, e As EventArgs) Handles trackBar.Scroll
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
    End Sub

    ''' <summary>
    ''' The course-wise and division-wise rank choices serve both the percentile and the plain rank
    ''' boxes. Ticking either box enables them and defaults to division-wise if neither is chosen;
    ''' they are disabled and cleared only when both boxes are off.
    ''' </summary>
    Private Sub chkPercentileRank_CheckedChanged(sender As Object, e As EventArgs) Handles chkPercentileRank.CheckedChanged
        If chkPercentileRank.Checked = True Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            ' Leave the rank choices alone while chkShowRank still needs them.
            If chkShowRank.Checked = False Then
                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False
            End If
        End If
    End Sub

    Private Sub txtRemarksHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtRemarksHeight.KeyPress
        decimalTextBox(txtRemarksHeight, False, e, 2, False)
    End Sub

    Private Sub btnPdf_Click(sender As Object, e As EventArgs) Handles btnPdf.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ExportOrPrint("Pdf")
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of chkPercentileRank_CheckedChanged with the two checkboxes swapped.
    ''' </summary>
    Private Sub chkShowRank_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowRank.CheckedChanged
        If chkShowRank.Checked = True Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            If chkPercentileRank.Checked = False Then
                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both this handler and rdbStudentPhotoHeight's test rdbStudentPhotoHeight, so whichever fires
    ''' last, the box ends with the saved height when height is chosen and the saved width
    ''' otherwise.
    ''' </summary>
    Private Sub rdbStudentPhotoWidth_CheckedChanged(sender As Object, e As EventArgs) Handles rdbStudentPhotoWidth.CheckedChanged
        If rdbStudentPhotoHeight.Checked = True Then
            ' Appending "" turns a missing setting into an empty string, and an empty result falls
            ' back to 3 for height or 2.5 for width.
            txtPhotoHeightWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT", conReg, Nothing) & ""
            If txtPhotoHeightWidth.Text = "" Then txtPhotoHeightWidth.Text = 3
        Else
            txtPhotoHeightWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH", conReg, Nothing) & ""
            If txtPhotoHeightWidth.Text = "" Then txtPhotoHeightWidth.Text = 2.5
        End If
    End Sub

    Private Sub rdbStudentPhotoHeight_CheckedChanged(sender As Object, e As EventArgs) Handles rdbStudentPhotoHeight.CheckedChanged
        If rdbStudentPhotoHeight.Checked = True Then
            txtPhotoHeightWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT", conReg, Nothing) & ""
            If txtPhotoHeightWidth.Text = "" Then txtPhotoHeightWidth.Text = 3
        Else
            txtPhotoHeightWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH", conReg, Nothing) & ""
            If txtPhotoHeightWidth.Text = "" Then txtPhotoHeightWidth.Text = 2.5
        End If
    End Sub

    Private Sub txtPhotoHeight_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPhotoHeight.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtPhotoWidth.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The principal signature box passes focus to remarks, which then leads on to the logo
    ''' placeholder.
    ''' </summary>
    Private Sub chkPrinciSignature_KeyDown(sender As Object, e As KeyEventArgs) Handles chkPrinciSignature.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkRemarks.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Public, so it can run from outside this form. It calls clsAmazonS3.getS3Client before
    ''' ExportOrPrint("eSSOnline"), then hides the student count, progress bar and percentage label.
    ''' If anything throws, those progress controls stay as they were and only the cursor is reset.
    ''' </summary>
    Public Sub upload()

        Try
            Me.Cursor = Cursors.WaitCursor

            clsAmazonS3.getS3Client()

            ExportOrPrint("eSSOnline")

            lblStudCount.Visible = False
            pgBarAssessment.Visible = False
            lblStudPer.Visible = False
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Stops silently when isNetwork is False, and with a message from isValidUpload when a setting
    ''' is missing. strFormName is set to this form's name on both paths.
    ''' </summary>
    Private Sub btnUploadToeSSOnline_Click(sender As Object, e As EventArgs) Handles btnUploadToeSSOnline.Click
        Try
            If isNetwork() = False Then
                Exit Sub
            End If
            If isValidUpload() = False Then
                Exit Sub
            End If
            ' When the stored flag equals this fixed value the upload runs at once; otherwise the
            ' login form opens modally and upload is not called from here.
            If getParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", conReg, Nothing) = "z†‰‰|z‹" Then
                My.Forms.frmUserLogin.strFormName = Me.Name
                upload()
            Else
                My.Forms.frmUserLogin.strFormName = Me.Name
                My.Forms.frmUserLogin.BringToFront()
                My.Forms.frmUserLogin.ShowDialog()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Checks the settings in a fixed order and reports only the first one missing. With no
    ''' installation id and no school id, only "Set Installation Id" is shown.
    ''' </summary>
    Private Function isValidUpload()
        If installationId = "" Then
            uMsgE("Set Installation Id") : Return False
        ElseIf strSchoolId = "" Then
            uMsgE("Set eSS School Id")
            Return False
        ElseIf strBaseAddress = "" Then
            uMsgE("Set eSS Base Address ")
            Return False
        ElseIf strBucketName = "" Then
            uMsgE("Set eSS Bucket Name ")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Picks the export for the upload. One assessment uses the single export, or the
    ''' actual-and-converted variant. With several assessments, grades-only uses its own export, and
    ''' otherwise the layout turns landscape above 3 assessments when both marks are shown, or above
    ''' 4 otherwise.
    ''' </summary>
    Private Sub uploadToeSS(str As String)
        If assessmentCount = 1 Then
            If rdbBothActualAnConverted.Checked = True Then
                Call exportBothConvertedAndActual(str)
            Else
                Call export(str)
            End If
        Else
            If chkShowOnlyGrade.Checked = False Then
                If rdbBothActualAnConverted.Checked = True Then
                    ' Example: 4 assessments with both marks go landscape, while 4 with one mark
                    ' type stay in exportMultipleAssessments; 5 go landscape either way.
                    If assessmentCount > 3 Then
                        Call exportMultipleAssessmentsLandScape(str)
                    Else
                        Call exportMultipleAssessments(str)
                    End If
                Else
                    If assessmentCount > 4 Then
                        Call exportMultipleAssessmentsLandScape(str)
                    Else
                        Call exportMultipleAssessments(str)
                    End If
                End If
            Else
                ' Any count other than 1, including 0, reaches this multi-assessment branch.
                Call exportMultipleAssessmentGradeOnly(str)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Packs the school, installation and bucket settings into one upload request. Any nonzero
    ''' status from UploadRALLERELReportCards counts as success, 0 as failure. The server reply is copied
    ''' to strOnlineResponse before the request object is released.
    ''' </summary>
    Private Function uploadtoeSSOnline(ByVal fileActionKey As String) As Boolean

        Dim uploadInfo As New UploadData
        uploadInfo.schoolId = strSchoolId
        ' CInt throws if installationId is not numeric; isValidUpload only checks that it is not
        ' empty.
        uploadInfo.installationId = CInt(installationId)
        uploadInfo.academicYear = gAcademicYearDesc
        uploadInfo.baseAddress = strBaseAddress
        uploadInfo.bucketName = strBucketName
        uploadInfo.fileActionKey = fileActionKey
        uploadInfo.jsonFileName = strJsonFileName
        uploadInfo.password = isAuthenticatedUser
        Dim uploadStatus As Integer = uploadInfo.UploadRALLERELReportCards()
        strOnlineResponse = uploadInfo.onlineResponse
        uploadInfo = Nothing
        uploadtoeSSOnline = IIf(uploadStatus = 0, False, True)

    End Function
    ''' <summary>
    ''' Looks up the remarks category and any existing upload row for this student, term and
    ''' assessment, then updates that row or adds a new one. Nothing is returned to the caller.
    ''' </summary>
    Private Function saveReportCardDetails(ByVal admissionNo As Long)
        Dim uploadId As Long
        Dim remarksId As Long
        Dim termId As Long
        termId = cboTerm.SelectedValue
        remarksId = getRemarksId()
        uploadId = getUploadId(admissionNo, remarksId, termId, strSelAssessment)
        ' getUploadId gives Nothing when no row matches, which becomes 0 in the Long, so a student
        ' not yet uploaded takes the save branch.
        If uploadId > 0 Then
            UpdateUSAUploadReportCardeSSOnline(uploadId, admissionNo, termId, strSelAssessment)
        Else
            saveUSAUploadReportCardeSSOnline(admissionNo, remarksId, termId, strSelAssessment)
        End If
    End Function

    ''' <summary>
    ''' Returns the first CategoryId named 'Assessment', or Nothing when there is no row or the
    ''' value is null; the reader is closed before returning.
    ''' </summary>
    Private Function getRemarksId()
        Dim sql As String
        sql = "SELECT CategoryId FROM USARemarksCategory WHERE CategoryName='Assessment'"
        Dim cmd As New OleDbCommand(sql, conSchool)
        Dim dR As OleDbDataReader = cmd.ExecuteReader
        getRemarksId = Nothing
        If dR.Read Then
            If IsDBNull(dR.GetValue(0)) = False Then getRemarksId = dR.GetValue(0)
        End If
        dR.Close()
    End Function

    ''' <summary>
    ''' Matches on admission number, remarks category, term and the selected assessment string,
    ''' which passes through strSQL before it goes into the query. Only the first matching Id is
    ''' read.
    ''' </summary>
    Private Function getUploadId(ByVal admissionNo As Long, ByVal remarksId As Long, ByVal termId As Long, ByVal selAssessment As String)
        Dim sql As String
        Dim dt As New DataTable
        sql = "SELECT Id FROM USAUploadReportCardeSSOnline WHERE AdmissionNo=" & admissionNo & " AND RemarksCategoryId=" & remarksId & " AND TermId=" & termId & " AND TrialId=" & strSQL(selAssessment) & ""
        Dim cmd As New OleDbCommand(sql, conSchool)
        Dim dR As OleDbDataReader = cmd.ExecuteReader
        getUploadId = Nothing
        If dR.Read Then
            If IsDBNull(dR.GetValue(0)) = False Then getUploadId = dR.GetValue(0)
        End If
        dR.Close()
    End Function

    ''' <summary>
    ''' Stamps today's date on the existing row, then builds strFileName from the current term and
    ''' assessment names. The date in the name is ddMMyyyy text, while the row gets its date through
    ''' sqlDate.
    ''' </summary>
    Private Sub UpdateUSAUploadReportCardeSSOnline(ByVal uploadId As Long, ByVal admissionNo As Long, ByVal termId As Long, ByVal assessment As String)
        Dim sql As String
        Dim cmd As New OleDbCommand
        Dim today As String = Date.Today
        Dim uploadDate As String = DateTime.Now.ToString("ddMMyyyy")
        ' An id of 0 means no row exists, so the update is skipped.
        If uploadId <> 0 Then
            sql = "UPDATE USAUploadReportCardeSSOnline SET UploadDate = " & sqlDate(Date.Today, True) & " WHERE Id =" & uploadId & ""
            cmd = New OleDbCommand(sql, conSchool)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        End If
        ' The upload file name joins installationId and uploadId, and installationId and
        ' admissionNo, as text with no separator. With installation 7, upload 42 and admission
        ' 1015 it starts "RALLEREL_742_71015_", then the ddMMyyyy upload date, the term and the
        ' assessment names. The name is set even when uploadId is 0 and no row was updated.
        strFileName = "RALLEREL_" & installationId & uploadId & "_" & installationId & admissionNo & "_" & uploadDate & "_AssessmentReportCard - " & cboTerm.Text & " - " & strSelAssessmentNames & ""
    End Sub

End Class
