' Event handlers for the filter controls of a mark-entry report form. Each combo handler runs its
' body only when that combo is the ActiveControl, so when the fill methods refill other combos,
' their handlers skip that work and do not cascade. After a change, the dependent lists are
' reloaded, the grid and the shared DataTable dt are emptied, and printing is disabled until View
' runs again. The value -9998 opens the custom panel instead. The handlers share form fields ctrl,
' cmbString, arrayId, ShowHeaders, ConvertToWeight, ConvertToVisible and StrPromotion, which
' btnView_Click and the fill routines work from.
Imports Microsoft.Reporting.WinForms
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Data.OleDb

Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Changing the part reloads subject, assessment, term and trial in that order, so each list is
    ''' rebuilt after the list it is filtered by. It then empties the grid and the custom subject
    ''' selection. In grade mode the three conversion radios and their label are locked and
    ''' marks-only is unchecked; otherwise they are unlocked.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            ' The name check limits the reload to changes the user makes in this combo. A
            ' SelectedIndex change made from code while another control has focus falls through to
            ' the lines after the If.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPart" Then
                    fillSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    initGrid()
                    refreshGrid()
                    ShowHeaders = False
                    dt.Clear()
                    ' The subject list has just been rebuilt, so any custom subject ticks picked
                    ' from the old list are discarded.
                    contentDelete(clscustomarray.Subject)
                    btnPrint.Enabled = False

                    If chkGrade.Checked = True Then

                        chkMarkOnly.Checked = False

                        If rbnActualMark.Checked Then
                            rbnActualMark.Checked = True
                        Else
                            rbnActualMark.Checked = False
                        End If

                        If rbnConToWeightage.Checked Then
                            rbnConToWeightage.Checked = True
                        Else
                            rbnConToWeightage.Checked = False
                        End If

                        If rbnConvertToMaxMark.Checked Then
                            rbnConvertToMaxMark.Checked = True
                        Else
                            rbnConvertToMaxMark.Checked = False
                        End If

                        rbnConToWeightage.Enabled = False
                        rbnConvertToMaxMark.Enabled = False
                        rbnActualMark.Enabled = False
                        lblConvertMaxMark.Enabled = False


                        ' This reads the subject as it stands after fillSubject above. The
                        ' promotion box is enabled only for -9999 or the custom value -9998.
                        If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                            chkPromotion.Enabled = True
                        Else
                            chkPromotion.Enabled = False
                        End If
                    Else

                        If rbnActualMark.Checked Then
                            rbnActualMark.Checked = True
                        Else
                            rbnActualMark.Checked = False
                        End If

                        If rbnConToWeightage.Checked Then
                            rbnConToWeightage.Checked = True
                        Else
                            rbnConToWeightage.Checked = False
                        End If

                        If rbnConvertToMaxMark.Checked Then
                            rbnConvertToMaxMark.Checked = True
                        Else
                            rbnConvertToMaxMark.Checked = False
                        End If

                        rbnConToWeightage.Enabled = True
                        rbnConvertToMaxMark.Enabled = True
                        rbnActualMark.Enabled = True
                        lblConvertMaxMark.Enabled = True

                        If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                            chkPromotion.Enabled = True
                        Else
                            chkPromotion.Enabled = False
                        End If
                    End If

                End If
            End If
            ' This line is outside the focus guard, so select-all is hidden even when the reload
            ' was skipped.
            chkSelectAll.Visible = False
        Catch ex As Exception
            ' Any exception is reported through errorTrap and not rethrown, so the form stays open
            ' with whatever state was reached before the failure.
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Changing the subject either opens the custom picker (-9998) or applies a single subject and
    ''' reloads term, trial and assessment. Both paths clear the grid and the custom assessment and
    ''' trial ticks. The value -99999 and an empty value skip all of this, but the grade-mode block
    ''' below still runs.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then

                    If cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> Nothing Then
                        ' ctrl and cmbString are shared fields set here so that they name the
                        ' combo and the clscustomarray category the custom panel is currently
                        ' serving.
                        ctrl = cboSubject

                        ' Custom path: select-all is reset, listCheck prepares the check list for
                        ' the subject category, and showSelectCustom displays the panel. Focus
                        ' returns to the combo, so it remains the ActiveControl for the guard
                        ' above.
                        If cboSubject.SelectedValue = -9998 Then 'custom
                            chkCustomSelectAll.Checked = False
                            listCheck(clscustomarray.Subject, cboSubject)
                            showSelectCustom(cboSubject)
                            cmbString = clscustomarray.Subject
                            cboSubject.Focus()
                        Else

                            ' Array.Clear resets every element of arrayId to its default but keeps
                            ' the array length. The Nothing check guards the first use, before any
                            ' array exists.
                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If

                            pnlCustom.Visible = False
                            ' This re-enables the listed controls, which the custom panel path
                            ' leaves in another state. The list includes cboTrial here; the trial
                            ' handler passes the same list without it.
                            uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboAssessment, cboTerm, cboTrial, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, lblConvertMaxMark)
                            contentDelete(clscustomarray.Subject)
                            fillTerm()
                            fillTrial()
                            fillAssessment()
                            ' getTrialId runs after the term, trial and assessment lists are
                            ' refilled, so it works from the new lists.
                            getTrialId()

                            If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                                chkPromotion.Enabled = True
                            Else
                                chkPromotion.Enabled = False
                            End If
                        End If

                        ' The grid reset is shared by both paths, so any earlier result disappears
                        ' as soon as the subject changes.
                        initGrid()
                        refreshGrid()
                        ShowHeaders = False
                        dt.Clear()
                        ' Assessment and trial choices depend on the subject, so their custom
                        ' selections are dropped along with the subject's.
                        contentDelete(clscustomarray.Assessment)
                        contentDelete(clscustomarray.Trial)
                        btnPrint.Enabled = False
                    End If

                    ' Unlike the part and term handlers, the non-grade branch here leaves the
                    ' Enabled state of the conversion radios unchanged. It also does not touch
                    ' chkPromotion.
                    If chkGrade.Checked = True Then

                        chkMarkOnly.Checked = False

                        If rbnActualMark.Checked Then
                            rbnActualMark.Checked = True
                        Else
                            rbnActualMark.Checked = False
                        End If

                        If rbnConToWeightage.Checked Then
                            rbnConToWeightage.Checked = True
                        Else
                            rbnConToWeightage.Checked = False
                        End If

                        If rbnConvertToMaxMark.Checked Then
                            rbnConvertToMaxMark.Checked = True
                        Else
                            rbnConvertToMaxMark.Checked = False
                        End If

                        rbnConToWeightage.Enabled = False
                        rbnConvertToMaxMark.Enabled = False
                        rbnActualMark.Enabled = False
                        lblConvertMaxMark.Enabled = False
                    Else

                        If rbnActualMark.Checked Then
                            rbnActualMark.Checked = True
                        Else
                            rbnActualMark.Checked = False
                        End If

                        If rbnConToWeightage.Checked Then
                            rbnConToWeightage.Checked = True
                        Else
                            rbnConToWeightage.Checked = False
                        End If

                        If rbnConvertToMaxMark.Checked Then
                            rbnConvertToMaxMark.Checked = True
                        Else
                            rbnConvertToMaxMark.Checked = False
                        End If

                    End If
                End If
            End If
            chkSelectAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Changing the assessment follows the subject pattern: -9998 opens the custom picker for the
    ''' assessment category, and any other valid value reloads only term and trial. The grade-mode
    ''' lock is then applied.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then

                    If cboAssessment.SelectedValue <> -99999 And cboAssessment.SelectedValue <> Nothing Then
                        ctrl = cboAssessment

                        ' As in the subject handler, ctrl and cmbString now point at the
                        ' assessment combo and category while the panel is open.
                        If cboAssessment.SelectedValue = -9998 Then 'custom
                            chkCustomSelectAll.Checked = False
                            listCheck(clscustomarray.Assessment, cboAssessment)
                            showSelectCustom(cboAssessment)
                            cmbString = clscustomarray.Assessment
                            cboAssessment.Focus()
                        Else

                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If

                            pnlCustom.Visible = False
                            uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboAssessment, cboTerm, cboTrial, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, lblConvertMaxMark)
                            ' Only the custom assessment selection is removed here. Custom trial
                            ' ticks survive an assessment change, although fillTrial rebuilds the
                            ' trial list.
                            contentDelete(clscustomarray.Assessment)
                            fillTerm()
                            fillTrial()


                        End If

                        initGrid()
                        refreshGrid()
                        ShowHeaders = False
                        dt.Clear()
                    End If

                    If chkGrade.Checked = True Then

                        chkMarkOnly.Checked = False

                        If rbnActualMark.Checked Then
                            rbnActualMark.Checked = True
                        Else
                            rbnActualMark.Checked = False
                        End If

                        If rbnConToWeightage.Checked Then
                            rbnConToWeightage.Checked = True
                        Else
                            rbnConToWeightage.Checked = False
                        End If

                        If rbnConvertToMaxMark.Checked Then
                            rbnConvertToMaxMark.Checked = True
                        Else
                            rbnConvertToMaxMark.Checked = False
                        End If

                        rbnConToWeightage.Enabled = False
                        rbnConvertToMaxMark.Enabled = False
                        rbnActualMark.Enabled = False
                        lblConvertMaxMark.Enabled = False
                    Else

                        If rbnActualMark.Checked Then
                            rbnActualMark.Checked = True
                        Else
                            rbnActualMark.Checked = False
                        End If

                        If rbnConToWeightage.Checked Then
                            rbnConToWeightage.Checked = True
                        Else
                            rbnConToWeightage.Checked = False
                        End If

                        If rbnConvertToMaxMark.Checked Then
                            rbnConvertToMaxMark.Checked = True
                        Else
                            rbnConvertToMaxMark.Checked = False
                        End If

                    End If
                End If
            End If
            chkSelectAll.Visible = False
            ' Print is disabled outside the focus guard, so even a change skipped by the guard
            ' blocks printing of the old result.
            btnPrint.Enabled = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Changing the trial works like the assessment handler. It additionally records which
    ''' conversion radio is checked into ConvertToWeight and ConvertToVisible, which btnView_Click
    ''' also sets.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> -99999 And cboTrial.SelectedValue <> Nothing Then

                        ctrl = cboTrial

                        If cboTrial.SelectedValue = -9998 Then 'custom
                            chkCustomSelectAll.Checked = False
                            listCheck(clscustomarray.Trial, cboTrial)
                            showSelectCustom(cboTrial)
                            cmbString = clscustomarray.Trial
                            cboTrial.Focus()
                        Else

                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If

                            pnlCustom.Visible = False
                            ' cboTrial is left out of this list. The other controls are
                            ' re-enabled, and the trial combo keeps whatever Enabled state it had.
                            uEnableControls(True, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboAssessment, cboTerm, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, lblConvertMaxMark)
                            contentDelete(clscustomarray.Trial)
                            ' Promotion availability follows the subject, not the trial. The same
                            ' -9999 / -9998 test is repeated here so that it is re-evaluated after
                            ' uEnableControls.
                            If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                                chkPromotion.Enabled = True
                            Else
                                chkPromotion.Enabled = False
                            End If
                        End If

                        initGrid()
                        refreshGrid()
                        ShowHeaders = False
                        dt.Clear()
                    End If

                    If chkGrade.Checked = True Then

                        chkMarkOnly.Checked = False

                        If rbnActualMark.Checked Then
                            rbnActualMark.Checked = True
                        Else
                            rbnActualMark.Checked = False
                        End If

                        If rbnConToWeightage.Checked Then
                            rbnConToWeightage.Checked = True
                        Else
                            rbnConToWeightage.Checked = False
                        End If

                        If rbnConvertToMaxMark.Checked Then
                            rbnConvertToMaxMark.Checked = True
                        Else
                            rbnConvertToMaxMark.Checked = False
                        End If

                        rbnConToWeightage.Enabled = False
                        rbnConvertToMaxMark.Enabled = False
                        rbnActualMark.Enabled = False
                        lblConvertMaxMark.Enabled = False
                    Else

                        If rbnActualMark.Checked Then
                            rbnActualMark.Checked = True
                        Else
                            rbnActualMark.Checked = False
                        End If

                        If rbnConToWeightage.Checked Then
                            rbnConToWeightage.Checked = True
                        Else
                            rbnConToWeightage.Checked = False
                        End If

                        If rbnConvertToMaxMark.Checked Then
                            rbnConvertToMaxMark.Checked = True
                        Else
                            rbnConvertToMaxMark.Checked = False
                        End If
                    End If
                    ' The mapping is tested in this order: weightage gives 3/"W", actual mark
                    ' gives 2/"A", max mark gives 1/"S". For example, with rbnActualMark checked,
                    ' ConvertToWeight becomes 2. If no radio is checked, both fields keep their
                    ' previous values.
                    If rbnConToWeightage.Checked Then
                        ConvertToWeight = 3
                        ConvertToVisible = "W"
                    ElseIf rbnActualMark.Checked Then
                        ConvertToWeight = 2
                        ConvertToVisible = "A"
                    ElseIf rbnConvertToMaxMark.Checked Then
                        ConvertToVisible = "S"
                        ConvertToWeight = 1
                    End If
                End If
            End If
            chkSelectAll.Visible = False
            btnPrint.Enabled = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Changing the term rebuilds only the trial list, clears the grid, and calls getDivisionId.
    ''' The print-disable and grade-mode blocks sit inside the ActiveControl null check but outside
    ''' the name check.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    ' A -99999 or empty term leaves the trial list and grid as they are. The lock
                    ' and promotion logic below still runs.
                    If cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue <> Nothing Then
                        fillTrial()
                        initGrid()
                        refreshGrid()
                        ShowHeaders = False
                        dt.Clear()
                        getDivisionId()
                    End If
                End If

                btnPrint.Enabled = False

                If chkGrade.Checked = True Then

                    chkMarkOnly.Checked = False

                    If rbnActualMark.Checked Then
                        rbnActualMark.Checked = True
                    Else
                        rbnActualMark.Checked = False
                    End If

                    If rbnConToWeightage.Checked Then
                        rbnConToWeightage.Checked = True
                    Else
                        rbnConToWeightage.Checked = False
                    End If

                    If rbnConvertToMaxMark.Checked Then
                        rbnConvertToMaxMark.Checked = True
                    Else
                        rbnConvertToMaxMark.Checked = False
                    End If

                    rbnConToWeightage.Enabled = False
                    rbnConvertToMaxMark.Enabled = False
                    rbnActualMark.Enabled = False
                    lblConvertMaxMark.Enabled = False


                    ' As in the part handler, the promotion box follows the subject: it is enabled
                    ' only when the subject is -9999 or -9998.
                    If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                        chkPromotion.Enabled = True
                    Else
                        chkPromotion.Enabled = False
                    End If
                Else

                    If rbnActualMark.Checked Then
                        rbnActualMark.Checked = True
                    Else
                        rbnActualMark.Checked = False
                    End If

                    If rbnConToWeightage.Checked Then
                        rbnConToWeightage.Checked = True
                    Else
                        rbnConToWeightage.Checked = False
                    End If

                    If rbnConvertToMaxMark.Checked Then
                        rbnConvertToMaxMark.Checked = True
                    Else
                        rbnConvertToMaxMark.Checked = False
                    End If

                    rbnConToWeightage.Enabled = True
                    rbnConvertToMaxMark.Enabled = True
                    rbnActualMark.Enabled = True
                    lblConvertMaxMark.Enabled = True

                    If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                        chkPromotion.Enabled = True
                    Else
                        chkPromotion.Enabled = False
                    End If
                End If

            End If
            chkSelectAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' CheckedChanged fires both on the radio being unchecked and on the one being checked.
    ''' Switching options therefore runs two of these three handlers, and each one empties the grid
    ''' and dt.
    ''' </summary>
    Private Sub rbnConvertToMaxMark_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnConvertToMaxMark.CheckedChanged
        Try
            If rbnConvertToMaxMark.Checked = True Then
                rbnConvertToMaxMark.Font = New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
                lblConvertMaxMark.Font = New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
            Else
                rbnConvertToMaxMark.Font = New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
                lblConvertMaxMark.Font = New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
            End If

            ' Any change of conversion mode invalidates the shown result, so the grid is reset and
            ' printing waits for a new View.
            initGrid()
            refreshGrid()
            btnPrint.Enabled = False
            ShowHeaders = False
            dt.Clear()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same reset as the max-mark handler. Only the radio's own font is reassigned, because there
    ''' is no label paired with it.
    ''' </summary>
    Private Sub rbnActualMark_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnActualMark.CheckedChanged
        Try
            If rbnActualMark.Checked = True Then
                rbnActualMark.Font = New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
            Else
                rbnActualMark.Font = New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
            End If

            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()
            btnPrint.Enabled = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same reset as the other two conversion handlers, again triggered for both the newly checked
    ''' and the newly unchecked state.
    ''' </summary>
    Private Sub rbnConToWeightage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnConToWeightage.CheckedChanged
        Try
            If rbnConToWeightage.Checked = True Then
                rbnConToWeightage.Font = New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
            Else
                rbnConToWeightage.Font = New Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular)
            End If

            initGrid()
            refreshGrid()
            ShowHeaders = False
            dt.Clear()
            btnPrint.Enabled = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The wait cursor is restored on both the normal and the exception path, so a failure in
    ''' refreshForm does not leave it stuck.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            cboCourse.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' View runs only when isValidView passes. A trial of -9999 or -9998 goes to the report path:
    ''' the grid is hidden, filled, passed to viewPrint, and then emptied again, with SMS and print
    ''' disabled. Any other trial shows the filled grid, with SMS, print and an unchecked select-all
    ''' available.
    ''' </summary>
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If isValidView() Then
                initGrid()
                ' getDivisionId runs before FillGrid on this path. The single-trial path below
                ' calls FillGrid without it.
                If cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                    dgvTrialMarkEntryRpt.Visible = False
                    getDivisionId()
                    FillGrid()
                    viewPrint()
                    ' The grid is made visible only after it has been emptied by initGrid and
                    ' refreshGrid, so the report path never leaves rows behind on screen.
                    dgvTrialMarkEntryRpt.Visible = True
                    initGrid()
                    refreshGrid()

                    ShowHeaders = False
                    btnSMS.Enabled = False
                    btnPrint.Enabled = False
                    chkSelectAll.Visible = False

                    ' ConvertToWeight and ConvertToVisible are assigned after FillGrid and
                    ' viewPrint have run. Any read of these fields inside those calls sees the
                    ' values from an earlier assignment, such as the one in the trial handler.
                    If rbnConToWeightage.Checked Then
                        ConvertToWeight = 3
                        ConvertToVisible = "W"
                    ElseIf rbnActualMark.Checked Then
                        ConvertToWeight = 2
                        ConvertToVisible = "A"
                    ElseIf rbnConvertToMaxMark.Checked Then
                        ConvertToVisible = "S"
                        ConvertToWeight = 1
                    End If
                Else
                    FillGrid()
                    btnSMS.Enabled = True
                    btnPrint.Enabled = True
                    chkSelectAll.Visible = True
                    chkSelectAll.Checked = False
                    dgvTrialMarkEntryRpt.Visible = True

                    If rbnConToWeightage.Checked Then
                        ConvertToWeight = 3
                        ConvertToVisible = "W"
                    ElseIf rbnActualMark.Checked Then
                        ConvertToWeight = 2
                        ConvertToVisible = "A"
                    ElseIf rbnConvertToMaxMark.Checked Then
                        ConvertToVisible = "S"
                        ConvertToWeight = 1
                    End If
                End If
                ' StrPromotion carries the checkbox as the text "YES" or "NO". It is set after the
                ' grid and report calls above, just like the conversion fields.
                If chkPromotion.Checked = True Then
                    StrPromotion = "YES"
                Else
                    StrPromotion = "NO"
                End If
                ' The promotion choice is handed to setFormOptions as "Check" or "UnCheck" under a
                ' fixed option name and this form's name, once per successful View.
                If chkPromotion.Checked = True Then
                    setFormOptions("Avoid_Non-Promotion_Subject", "Check", "frmTrialMarkEntryRpt")
                Else
                    setFormOptions("Avoid_Non-Promotion_Subject", "UnCheck", "frmTrialMarkEntryRpt")
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The cursor is reset after Close, so it is restored even if closing is cancelled or
            ' throws.
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub dgvTrialMarkEntryRpt_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvTrialMarkEntryRpt.CellPainting
    End Sub
    ''' <summary>
    ''' Only a strip at the top of the grid is repainted after a column is resized. Its height is a
    ''' quarter of the header height, rounded by CInt. For example, a header of 42 pixels gives 42/4
    ''' = 10.5, which CInt rounds to even, giving 10.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvTrialMarkEntryRpt.ColumnWidthChanged
        Try
            ' DisplayRectangle supplies the left, top and width of the strip, so the invalidated
            ' area spans the grid's display width starting at its top edge.
            Dim r As Rectangle = dgvTrialMarkEntryRpt.DisplayRectangle
            r.Height = CInt(dgvTrialMarkEntryRpt.ColumnHeadersHeight / 4)
            dgvTrialMarkEntryRpt.Invalidate(r)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
