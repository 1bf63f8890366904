' Connects the term report card form's controls to the helpers that fill lists, store layout
' settings and produce the cards. Course, term and co-scholastic term selections cascade: a new
' course refills divisions and terms, and a new term is copied into the co-scholastic term list.
' Choosing -9998 in the co-scholastic term list opens a checklist panel and disables the main
' controls until OK or Cancel. OK turns the checked items into a row in dsCustom table 0 that
' holds an "IN(...)" condition, and contentDelete removes that row again whenever the selection
' changes. Layout check boxes enable their size boxes and load saved or fixed default positions,
' and Print and Export both go through ExportOrPrint.
Imports eSSArrangement
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing
Imports System.Data.SqlClient
Imports System
Imports System.ComponentModel
Imports Microsoft.Reporting.WinForms
Imports RALLEREL.TermReportCardDataSetSchoolHead
Imports RALLEREL.TermReportCardDataSet
Imports RALLEREL.CoScholasticDataSet

Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    Private Sub frmTermReportCard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Any exception from init is passed to errorTrap rather than raised out of the Load
            ' event.
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    '-------------------- ComboBox Events ----------------------
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' The handler reacts only while cboCourse itself has focus, so selection changes made
            ' from code while another control is active, such as while the list is being filled,
            ' do not start the cascade below.
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboCourse" Then
                    pgbTermRC.Visible = False
                    lblProgressPercentage.Text = ""
                    If cboCourse.SelectedValue <> Nothing Then
                        ' The dependent lists are rebuilt for the new course, and the custom Term
                        ' row in dsCustom is dropped with the select-all box cleared, so a term
                        ' choice built for the previous course is not carried over.
                        fillDivision()
                        getConfirmCourse()
                        fillTerm()
                        fillco_Scholastic_Term()
                        contentDelete(clscustomarray.Term)
                        setPromotionSetting()
                        chkCustomSelectAll.Checked = False
                        newTabulationUsedCourses()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            ' Unlike the course and term handlers, this runs on every division change, including
            ' changes made from code, so the selected students and the progress display are always
            ' reset.
            clearStdents()
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = ""
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            ' Same focus guard as the course handler. Because cboTerm keeps focus, the
            ' SelectedValue set on cbocoScholasticTerm below does not run that list's own handler
            ' logic.
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then

                        If chkShowCo_Scholastic_Subjects.Checked = True Then
                            ' While co-scholastic subjects are shown, the co-scholastic term
                            ' follows the main term, except that -99999 in cboTerm becomes -9999
                            ' in cbocoScholasticTerm.
                            If cboTerm.SelectedValue <> -99999L Then
                                cbocoScholasticTerm.SelectedValue = cboTerm.SelectedValue
                            Else
                                cbocoScholasticTerm.SelectedValue = -9999
                            End If
                        End If
                        ' A new term discards the custom Term row and the select-all state.
                        contentDelete(clscustomarray.Term)
                        chkCustomSelectAll.Checked = False
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub chkLogo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogo.CheckedChanged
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

    Private Sub chkCBSELogo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCBSELogo.CheckedChanged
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
            errorTrap(Err.Description, "Item")
            Exit Sub
        End Try
    End Sub
    Private Sub chkStudentPhoto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStudentPhoto.CheckedChanged
    End Sub

    Private Sub chkGraph_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGraph.CheckedChanged
        ' Enabling the graph loads its saved position under one of two key sets: the CASE1 keys
        ' when chkShowTools is checked and the CASE2 keys otherwise.
        If chkGraph.Checked = True Then
            txtGraphLeft.Enabled = True
            txtGraphHeight.Enabled = True
            txtGraphWidth.Enabled = True
            txtGraphHeightPholder.Enabled = True
            If chkShowTools.Checked = True Then
                txtGraphLeft.Text = getFormSettings(Me.Name, "CASE1_GRAPH_LEFT", conReg, Nothing)
                txtGraphHeight.Text = getFormSettings(Me.Name, "CASE1_GRAPH_HEIGHT", conReg, Nothing)
                txtGraphWidth.Text = getFormSettings(Me.Name, "CASE1_GRAPH_WIDTH", conReg, Nothing)
                txtGraphHeightPholder.Text = getFormSettings(Me.Name, "CASE1_GRAPH_PLACEHOLDER_HEIGHT", conReg, Nothing)
                ' Each blank setting falls back to a fixed default. For example, an unset
                ' CASE1_GRAPH_HEIGHT gives a height of 9.3.
                If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                    txtGraphLeft.Text = 8
                End If
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                    txtGraphWidth.Text = 8
                End If
                If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                    txtGraphHeight.Text = 9.3
                End If
                If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                    txtGraphHeightPholder.Text = 5
                End If
            Else
                ' The CASE2 defaults differ: left 0.5, width 5, height 16.2 and placeholder 5.
                txtGraphLeft.Text = getFormSettings(Me.Name, "CASE2_GRAPH_LEFT", conReg, Nothing)
                txtGraphHeight.Text = getFormSettings(Me.Name, "CASE2_GRAPH_HEIGHT", conReg, Nothing)
                txtGraphWidth.Text = getFormSettings(Me.Name, "CASE2_GRAPH_WIDTH", conReg, Nothing)
                txtGraphHeightPholder.Text = getFormSettings(Me.Name, "CASE2_GRAPH_PLACEHOLDER_HEIGHT", conReg, Nothing)
                If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                    txtGraphLeft.Text = 0.5
                End If
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                    txtGraphWidth.Text = 5
                End If
                If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                    txtGraphHeight.Text = 16.2
                End If
                If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                    txtGraphHeightPholder.Text = 5
                End If
            End If
            rdbPattern.Enabled = True
            rdbColor.Enabled = True
        Else
            ' Disabling the graph keeps the current text in the boxes and only turns off editing
            ' and the pattern or colour choice.
            txtGraphLeft.Enabled = False
            txtGraphHeight.Enabled = False
            txtGraphWidth.Enabled = False
            txtGraphHeightPholder.Enabled = False
            rdbPattern.Enabled = False
            rdbColor.Enabled = False
        End If
    End Sub

    Private Sub btnSelStudents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelStudents.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            frmSelectPanel1.BringToFront()
            frmSelectPanel1.pnlSms.Visible = True
            showStudents()

            ' Students are reloaded only when gSelectStringId differs from the value cached in
            ' strSelCont, so reopening the panel with the same selection reuses the list already
            ' loaded.
            If strSelCont = gSelectStringId Then

            Else
                strSelCont = gSelectStringId
                loadStudents(strSelCont)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    '--------------------------------------------------------
    '----------------Common  functions-----------------------
    '--------------------------------------------------------

    Private Sub chkShowCo_Scholastic_Subjects_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowCo_Scholastic_Subjects.CheckedChanged
        ' The co-scholastic term list is refilled on every toggle, before its enabled state
        ' changes.
        fillco_Scholastic_Term()
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            ' Checking restores the saved SHOW_TOOLS flag. If this changes chkShowTools, its own
            ' handler also reloads the saved graph data through getGraphSavedData.
            chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", conReg, Nothing)
            chkShowTools.Enabled = True
            cbocoScholasticTerm.Enabled = True
        Else
            ' Hiding co-scholastic subjects forces tools off and sets the co-scholastic term to
            ' -9999, the same value that cboTerm's -99999 is mapped to.
            chkShowTools.Checked = False
            chkShowTools.Enabled = False
            cbocoScholasticTerm.Enabled = False
            cbocoScholasticTerm.SelectedValue = -9999
        End If
    End Sub

    Private Sub txtStudent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStudent.KeyDown

        ' Pressing Delete in the student box clears the whole student selection through
        ' clearStdents.
        If e.KeyValue = Keys.Delete Then clearStdents()

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' "P" and "E" choose printing or export inside the shared ExportOrPrint routine.
            ' Afterwards the progress bar, student count and percentage label are hidden, and the
            ' label text is left at "100%". The cursor is restored on both the normal path and the
            ' error path.
            ExportOrPrint("P")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub chkShowTools_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowTools.CheckedChanged
        ' Tools on and tools off have separate graph layouts in chkGraph_CheckedChanged and
        ' btnDefaultValues_Click, so the saved graph values are reloaded on every toggle.
        getGraphSavedData()
    End Sub

    Private Sub btnDefaultValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultValues.Click
        ' Resets every layout box to fixed defaults. The logo row is narrower and shifted right
        ' when the CBSE logo is also shown: left 2.1 and width 16 instead of left 0 and width
        ' 18.1.
        If chkCBSELogo.Checked = False Then
            txtLogoTop.Text = 0
            txtLogoLeft.Text = 0
            txtLogoHeight.Text = 2
            txtLogoWidth.Text = 18.1
        Else
            txtLogoTop.Text = 0
            txtLogoLeft.Text = 2.1
            txtLogoHeight.Text = 2
            txtLogoWidth.Text = 16
        End If
        ' The logo placeholder is reset only when at least one logo is shown; otherwise its
        ' current value stays.
        If chkCBSELogo.Checked = True Or chkLogo.Checked = True Then
            txtLogoPlaceHolder.Text = 2
        End If
        txtCbseLogoTop.Text = 0
        txtCbseLogoLeft.Text = 0
        txtCbseLogoHeight.Text = 2
        txtCbseLogoWidth.Text = 2.2

        ' Graph defaults depend on chkShowTools and newTabulation. For example, tools off with
        ' newTabulation True gives left 0.49, width 19.35, height 5 and placeholder 5. Tools on
        ' with newTabulation False gives left 8.4, width 10.2 and height 6.8.
        If chkShowTools.Checked = False Then
            txtGraphLeft.Text = 0.49
            If newTabulation = False Then
                txtGraphWidth.Text = 18.1
            Else
                txtGraphWidth.Text = 19.35
            End If

            txtGraphHeight.Text = 5
            txtGraphHeightPholder.Text = 5

        Else
            txtGraphLeft.Text = 8.4
            txtGraphWidth.Text = 10.2
            If newTabulation = False Then
                txtGraphHeight.Text = 6.8
            Else
                txtGraphHeight.Text = 19.35
            End If
            txtGraphHeightPholder.Text = 5

        End If

        txtPhotoTop.Text = 0.6
        ' The photo moves to left 16.6 under the new tabulation and to 15.3 otherwise; its top and
        ' sizes are the same in both cases.
        If newTabulation = True Then
            txtPhotoLeft.Text = 16.6
        Else
            txtPhotoLeft.Text = 15.3
        End If

        txtPhotoHeight.Text = 3.5
        txtPhotoWidth.Text = 2.5
        txtPhotoHeightWidth.Text = 3.5

    End Sub
    Private Sub trackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackBar.Scroll
        ' For example, a track bar value of 80 shows "Reduced to 80% of normal size".
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
    End Sub

    Private Sub chkShowRank_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowRank.CheckedChanged
        ' Rank and percentile rank share the course-wise/division-wise radio pair. The pair is
        ' enabled while either box is checked, defaults to division-wise when neither option is
        ' set, and is cleared and disabled only once both boxes are unchecked.
        If chkShowRank.Checked = True Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            If chkShowPercentileRank.Checked = False Then
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False
                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
            End If

        End If
    End Sub
    Private Sub chkShowPercentileRank_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowPercentileRank.CheckedChanged
        ' Mirrors chkShowRank_CheckedChanged with the roles of the two check boxes swapped.
        If chkShowPercentileRank.Checked = True Then
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
            If rdbCourseWiseRank.Checked = False And rdbDivisionwiseRank.Checked = False Then
                rdbDivisionwiseRank.Checked = True
            End If
        Else
            If chkShowRank.Checked = False Then
                rdbCourseWiseRank.Checked = False
                rdbDivisionwiseRank.Checked = False
                rdbCourseWiseRank.Enabled = False
                rdbDivisionwiseRank.Enabled = False
            End If


        End If
    End Sub
    Private Sub rdbAsPerProportion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAsPerProportion.CheckedChanged
        ' Proportional sizing uses one combined box, txtPhotoHeightWidth, in place of separate
        ' height and width boxes.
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

    Private Sub rdbManualHW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbManualHW.CheckedChanged


        ' Manual mode shows separate height and width boxes and hides the combined box together
        ' with its height/width choice. This handler and rdbAsPerProportion_CheckedChanged set the
        ' same boxes, so the last radio event to run decides what stays visible.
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


    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ExportOrPrint("E")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        refreshForm()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

#Region "Checklist Event"
    Private Sub chkCustomSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            ' The items are updated only while chkLod is unset. lstCustom_ItemCheck sets chkLod
            ' while it unchecks this box, so unchecking one item does not uncheck every other
            ' item.
            If chkLod = Nothing Then
                If chkCustomSelectAll.Checked = True Then
                    For I As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(I).Checked = True
                    Next
                Else
                    For I As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(I).Checked = False
                    Next
                End If
            End If
            ' chkLod is reset on every call, so the guard covers only the one change it was set
            ' for.
            chkLod = Nothing


        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub lstCustom_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            ' ItemCheck fires before the item's state changes, so the item being toggled is judged
            ' by e.NewValue while the other items are read from Checked.
            For I As Integer = 0 To lstCustom.Items.Count - 1
                If I = e.Index Then
                    ' A NewValue of 0 is CheckState.Unchecked. Any unchecked item clears the
                    ' select-all box, with chkLod set so that the box's handler leaves the items
                    ' alone.
                    If e.NewValue = 0 Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = Nothing
                        Exit Sub
                    End If
                Else
                    If lstCustom.Items(I).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = Nothing
                        Exit Sub
                    End If
                End If
            Next
            ' Reached only when every item is or will be checked. chkLod is not set here, so the
            ' select-all handler also sets Checked on every item.
            chkCustomSelectAll.Checked = True
            chkLod = Nothing
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub btnCustomOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomOK.Click
        Try
            ' customOKk leaves the checked ids in strarray and their count in index.
            customOKk()
            If index > 0 Then
                ' With at least one item checked and cmbString equal to the Term key, the old Term
                ' row in dsCustom is replaced by one built from strarray.
                If cmbString = clscustomarray.Term Then
                    contentDelete(clscustomarray.Term)
                    chkCustomSelectAll.Checked = False
                    customAdd(clscustomarray.Term, strarray)
                End If
            Else
                ' With nothing checked, the custom choice is abandoned. The control that opened
                ' the panel goes back to the main term, with -99999 mapped to -9999, and the Term
                ' row is removed.
                If cboTerm.SelectedValue <> -99999L Then
                    ctrl.SelectedValue = cboTerm.SelectedValue
                Else
                    ctrl.SelectedValue = -9999
                End If
                contentDelete(clscustomarray.Term)
                chkCustomSelectAll.Checked = False
            End If
            ' A full selection puts the control back on -9998. Both Term paths above have already
            ' unchecked the box, so it is still checked here only when cmbString holds another
            ' key.
            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
            End If
            ctrl.Focus()


            ' Re-enables the controls that cbocoScholasticTerm_SelectedIndexChanged disabled when
            ' it opened the panel.
            uEnableControls(True, cboCourse, cboDivision, cboTerm, btnSelStudents, cbocoScholasticTerm, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
            pnlCustom.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try

    End Sub

    Private Sub btnCustomCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False

        Dim id As Integer
        ' id becomes 1 when dsCustom already holds a row whose first column equals cmbString; such
        ' an earlier custom selection is left in place.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For I As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(I).Item(0) = cmbString Then
                    id = 1
                End If
            Next
        Else
            ' With no custom rows at all, the co-scholastic term falls back to the main term,
            ' again mapping -99999 to -9999.
            If cboTerm.SelectedValue <> -99999L Then
                cbocoScholasticTerm.SelectedValue = cboTerm.SelectedValue
            Else
                cbocoScholasticTerm.SelectedValue = -9999
            End If

        End If
        ' With no stored row of this kind, focus returns to the control. For a course list with
        ' nothing selected, its Course rows are also removed.
        If id = Nothing Then
            ctrl.Focus()
            If cmbString = clscustomarray.Course Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Course)
                    chkCustomSelectAll.Checked = False
                End If
            End If
        End If
        chkCustomSelectAll.Checked = False
        uEnableControls(True, cboCourse, cboDivision, cboTerm, btnSelStudents, cbocoScholasticTerm, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
    End Sub

    Private Sub txtRemarksHeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRemarksHeight.KeyPress
        Try
            ' Key filtering for the remarks height is delegated to decimalTextBox.
            decimalTextBox(txtRemarksHeight, False, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub

    Private Sub chkShowMarkOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowMarkOnly.CheckedChanged
        Dim x As Integer

        ' The focus guard keeps this handler from reacting when code changes the box, including
        ' chkShowOnlyGrade_CheckedChanged.
        If Not IsNothing(ActiveControl) Then
            If ActiveControl.Name = "chkShowMarkOnly" Then
                ' Mark-only and grade-only are mutually exclusive, and any user toggle also clears
                ' terminalGrandGradeName.
                If chkShowMarkOnly.Checked = True Then
                    chkShowOnlyGrade.Checked = False
                Else
                    x = chkShowGrandTotal.Checked
                End If
                terminalGrandGradeName = ""
            End If
        End If
    End Sub

    Private Sub chkShowOnlyGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowOnlyGrade.CheckedChanged

        ' Because both handlers have focus guards, unchecking chkShowMarkOnly from here does not
        ' run that handler's logic in turn.
        If Not IsNothing(ActiveControl) Then
            If ActiveControl.Name = "chkShowOnlyGrade" Then
                If chkShowOnlyGrade.Checked = True Then
                    chkShowMarkOnly.Checked = False
                End If
            End If
        End If

    End Sub

#End Region


    Private Sub lblProgressPercentage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblProgressPercentage.Click

    End Sub

    Private Sub pgbTermRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pgbTermRC.Click

    End Sub
    Private Sub lblStudCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblStudCount.Click

    End Sub

    Private Sub cbocoScholasticTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbocoScholasticTerm.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Same focus guard. Values pushed in from cboTerm, chkShowCo_Scholastic_Subjects or
            ' the Cancel button do not run this logic.
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cbocoScholasticTerm" Then
                    If cbocoScholasticTerm.SelectedValue <> Nothing Then
                        ' The select-all box is cleared for every value except -9998 and -99999.
                        If cbocoScholasticTerm.SelectedValue <> -9998L Then
                            If cbocoScholasticTerm.SelectedValue <> -99999L Then
                                chkCustomSelectAll.Checked = False
                            End If

                        End If
                        ' ctrl and cmbString record which list and which kind of item the panel
                        ' serves, so that btnCustomOK_Click and btnCustomCancel_Click can read
                        ' them.
                        ctrl = cbocoScholasticTerm
                        ' -9998 opens the custom checklist for terms and disables the main
                        ' controls until OK or Cancel re-enables them.
                        If cbocoScholasticTerm.SelectedValue = -9998L Then
                            listCheck(clscustomarray.Term, cbocoScholasticTerm)
                            showSelectCustom(cbocoScholasticTerm)
                            cmbString = clscustomarray.Term
                            uEnableControls(False, cboCourse, cboDivision, cboTerm, btnSelStudents, cbocoScholasticTerm, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
                            cbocoScholasticTerm.Focus()
                        Else
                            ' Any other value ends custom mode: the stored ids in arrayId are
                            ' zeroed, the panel is hidden and the Term row is removed.
                            If Not IsNothing(arrayId) Then
                                System.Array.Clear(arrayId, 0, arrayId.Length)
                            End If

                            pnlCustom.Visible = False

                            contentDelete(clscustomarray.Term)
                            chkCustomSelectAll.Checked = False
                            cbocoScholasticTerm.Focus()
                        End If
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Collects the second-column values of the checked items into strarray from position 0 upward
    ''' and counts them in index. For example, with five items where items 1 and 3 are checked and
    ''' show "12" and "15", strarray starts 12, 15 and index is 2. The array grows only when the
    ''' list is longer than it, and slots past index are zero after the Clear.
    ''' </summary>
    Private Sub customOKk()
        System.Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For I As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(I).Checked Then
                strarray(index) = CInt(lstCustom.Items(I).SubItems(1).Text)
                index = index + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a table to dsCustom with Name, Condition and Id columns, the layout that contentDelete,
    ''' customAdd and btnCustomCancel_Click read through Tables(0).
    ''' </summary>
    Private Sub customok()

        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")

    End Sub

    Private Sub contentDelete(ByVal Name As String)

        ' Delete only marks rows that were already accepted as deleted, so the indexes stay valid
        ' during the loop and AcceptChanges then removes those rows.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For I As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(I).Item("Name") = Name Then

                    dsCustom.Tables(0).Rows(I).Delete()
                End If
            Next
            dsCustom.AcceptChanges()
        End If

    End Sub

    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)

        Dim customCondition As String
        Dim id As Integer

        ' Pending changes are accepted first, so the rows already in the table are committed
        ' before the new row is added.
        dsCustom.AcceptChanges()
        ' The first index ids from value are joined with commas. For values 4 and 9 with index 2,
        ' customCourseId becomes "4,9" and the condition is Name followed by " IN(4,9) ".
        For I As Integer = 0 To index - 1
            If I = 0 Then
                customCourseId = value(I)
            Else
                customCourseId = customCourseId & "," & value(I)
            End If
        Next
        customCondition = Name & " IN(" & customCourseId & ") "
        ' The new row's position equals the row count before Rows.Add, which is how the row is
        ' addressed afterwards.
        id = dsCustom.Tables(0).Rows.Count

        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(id).Item("Name") = Name
        dsCustom.Tables(0).Rows(id).Item("Condition") = customCondition
        dsCustom.Tables(0).Rows(id).Item("Id") = customCourseId

    End Sub

End Class
