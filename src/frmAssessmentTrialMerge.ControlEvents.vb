' Handles the form's UI events: picking a subject, option, assessment, promoted assessment or
' trial reloads the lists and fields that depend on it and clears the max mark. Picking the
' subject entry -9998 opens a custom multi-select panel, and its OK button runs the same refresh
' sequence. The number of checked trials decides which merge-method radio buttons are offered, and
' the chosen one is drawn in bold. Generate runs save and deleteConversion inside one OleDb
' transaction on conSchool, commits, then notifies MainMenu. Most selection handlers act only when
' the changed control is the active control, so values set in code while lists are being filled do
' not start the cascade again.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Math
Partial Public Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "General"

#End Region


    ''' <summary>
    ''' Runs only for user-driven changes: the ActiveControl name check skips changes made while
    ''' fill routines rebind the combo. The value -9998 opens the custom selection panel instead of
    ''' reloading the dependent lists.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSubject.SelectedIndexChanged

        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" And cboSubject.SelectedValue <> Nothing Then


                    ' ctrl records the combo that opened the custom panel; btnCustomOK_Click later
                    ' writes its value back to it and returns focus to it.
                    ctrl = cboSubject

                    ' cmbString records which custom list is open, and btnCustomOK_Click compares
                    ' it with clscustomarray.Subject before applying the picked entries to the
                    ' subject list.
                    If cboSubject.SelectedValue = -9998L Then
                        Call listCheck(clscustomarray.Subject, cboSubject)
                        Call showSelectCustom(cboSubject)
                        cmbString = clscustomarray.Subject
                        cboSubject.Focus()

                    Else
                        If Not IsNothing(arrayId) Then
                            ' Array.Clear resets every element of arrayId to its default value but
                            ' keeps the array's length.
                            System.Array.Clear(arrayId, 0, arrayId.Length)
                        End If

                        pnlCustom.Visible = False
                        ' uEnableControls enables every listed control, including Generate, so the
                        ' next line must run after it to gate Generate on the save permission
                        ' again.
                        uEnableControls(True, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
                        btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                        ' Clears the stored custom subject entries before reloading. This is the
                        ' same call the OK handler makes before customAdd, so a single pick
                        ' replaces any earlier multi-selection.
                        contentDelete(clscustomarray.Subject)
                        cboSubject.Focus()
                        ' The dependent lists are rebuilt in a fixed order: non-promoted
                        ' assessments, promoted assessments, the trial checklist, the trial combo,
                        ' then option subjects. After that the radio state and the max mark are
                        ' reset so nothing from the previous subject remains. The custom OK
                        ' handler repeats this order.
                        fillAssessNotPromo()
                        fillAssessPromo()
                        fillTrialsInList()
                        fillTrialsInCmbo(Nothing)
                        fillOptionSubject()
                        RefreshRbBrn()
                        txtMaxMark.Text = ""
                        MaxMark = 0

                        ' countSub is read straight after this call. With more than one subject,
                        ' for example 3, the max mark box and its label are hidden. With 0 or 1
                        ' they are shown.
                        SelectedSubjectsIds()

                        If countSub > 1 Then
                            txtMaxMark.Visible = False
                            LaMaxMark.Visible = False
                        Else
                            txtMaxMark.Visible = True
                            LaMaxMark.Visible = True
                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            ' Exceptions are reported through errorTrap and not rethrown, so a failure partway
            ' through the fills leaves the lists that were already rebuilt in place.
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' A new option affects only the trial combo and the max mark; the assessment lists and the
    ''' trial checklist are left as they are.
    ''' </summary>
    Private Sub cboOption_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboOption.SelectedIndexChanged

        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboOption" And cboOption.SelectedValue <> Nothing Then

                    fillTrialsInCmbo(Nothing)
                    txtMaxMark.Text = ""
                    MaxMark = 0
                    cboOption.Focus()

                End If
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try


    End Sub

    ''' <summary>
    ''' Unchecks, disables and un-bolds the merge-method radios after the trial checklist is
    ''' rebuilt. Only chklbTrial_ItemCheck enables them again, once more than one trial is checked.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged

        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    fillTrialsInList()
                    RefreshRbBrn()
                    rbBest.Checked = False
                    rbtAverage.Checked = False
                    rbtAvgofBest.Checked = False
                    rbBest.Enabled = False
                    rbtAverage.Enabled = False
                    rbtAvgofBest.Checked = False
                    lblAvgBest.Enabled = False


                    rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                End If
            End If


        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' ItemCheck fires before CheckedItems reflects the change, so the count is adjusted by hand.
    ''' For example, with 2 trials checked, unchecking one gives Count = 2 - 1 = 1, which takes the
    ''' RefreshRbBrn branch.
    ''' </summary>
    Private Sub chklbTrial_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklbTrial.ItemCheck
        Try
            Count = chklbTrial.CheckedItems.Count
            If e.NewValue = CheckState.Checked Then
                Count += 1

            ElseIf e.NewValue = CheckState.Unchecked Then
                Count -= 1

            End If

            ' With two or more trials checked, whichever method is already selected stays selected
            ' and is bolded. If none is selected, Average becomes the default. lblAvgBest is
            ' enabled only in the average-of-best branch.
            If Count > 1 Then

                If rbtAverage.Checked Then
                    rbtAverage.Checked = True
                    rbtAvgofBest.Enabled = False
                    lblAvgBest.Enabled = False

                    rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)


                ElseIf rbBest.Checked Then
                    rbBest.Checked = True
                    rbtAvgofBest.Enabled = False
                    lblAvgBest.Enabled = False

                    rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                ElseIf rbtAvgofBest.Checked Then
                    rbtAvgofBest.Checked = True
                    rbtAvgofBest.Enabled = True
                    lblAvgBest.Enabled = True

                    rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

                Else
                    rbtAverage.Checked = True
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                    rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                    rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)


                End If

                ' All three radios are enabled after the fonts are set, whatever branch ran, so
                ' the user can switch method freely; lblAvgBest keeps the state set above.
                rbBest.Enabled = True
                rbtAverage.Enabled = True
                rbtAvgofBest.Enabled = True
            Else
                ' With zero or one trial checked, the radio state is handed to RefreshRbBrn, the
                ' same call made when the assessment or subject changes.
                RefreshRbBrn()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' A new promoted assessment reloads the trial combo and drops the max mark that came from the
    ''' previous trial.
    ''' </summary>
    Private Sub cboAssessPromo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAssessPromo.SelectedIndexChanged

        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessPromo" Then
                    fillTrialsInCmbo(Nothing)
                    txtMaxMark.Text = ""
                    MaxMark = 0
                End If
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" And cboTrial.SelectedValue <> Nothing Then
                ' The max mark is cleared before the lookup, so choosing the -99999 entry leaves
                ' it empty instead of showing the previous trial's value.
                txtMaxMark.Text = ""
                MaxMark = 0
                    ' getMaxMark runs only for a value other than -99999.
                    If cboTrial.SelectedValue <> -99999L Then
                        getMaxMark()
                    End If
                End If
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on the button being unchecked, so each radio handler acts only
    ''' when its own button becomes checked. Average and Best both disable and empty txtAvgBest and
    ''' hide lblAvgBest.
    ''' </summary>
    Private Sub rbtAverage_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtAverage.CheckedChanged
        Try
            If rbtAverage.Checked = True Then
                rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                txtAvgBest.Enabled = False
                lblAvgBest.Visible = False
                txtAvgBest.Text = ""
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub rbBest_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbBest.CheckedChanged
        Try
            If rbBest.Checked = True Then
                rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                txtAvgBest.Enabled = False
                lblAvgBest.Visible = False
                txtAvgBest.Text = ""
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Average-of-best is the only method that enables txtAvgBest and shows its label. The box is
    ''' not cleared here; switching to one of the other two methods empties it.
    ''' </summary>
    Private Sub rbtAvgofBest_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtAvgofBest.CheckedChanged
        Try
            If rbtAvgofBest.Checked = True Then
                rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                txtAvgBest.Enabled = True
                lblAvgBest.Visible = True
                lblAvgBest.Enabled = True
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub txtAvgBest_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtAvgBest.KeyPress
        Try
            ' Each keystroke is passed with its KeyPressEventArgs to the shared decimalTextBox
            ' routine, which can therefore accept or reject the character.
            Call decimalTextBox(txtAvgBest, True, e, 2, False)

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' isValidSave and delConversionChecking must both return True before any database work starts.
    ''' If either fails, nothing is written and the cursor is never changed.
    ''' </summary>
    Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate.Click
        Dim trnDelete As OleDbTransaction
        Dim trnStarted As Boolean
        trnStarted = False

        Try

            If isValidSave() = True Then
                If delConversionChecking() = True Then
                    Me.Cursor = Cursors.WaitCursor

                    ' save and deleteConversion share this transaction, so their writes are
                    ' committed together, or rolled back together by the catch block if either
                    ' throws.
                    trnDelete = conSchool.BeginTransaction
                    trnStarted = True

                    save(trnDelete)
                    deleteConversion(trnDelete)

                    ' The progress bar is set to 100% and hidden before the commit, so the catch
                    ' block only needs to hide it.
                    ProgressBar1.Value = 100
                    LaPbPer.Text = "100%"
                    uVisibleControls(False, ProgressBar1, LaPbPer)

                    trnDelete.Commit()
                    ' trnStarted is cleared right after Commit. An exception raised later, in
                    ' notify or refreshAfterSave, then skips Rollback on the already committed
                    ' transaction.
                    trnStarted = False

                    ' Observers of the two mark-entry screens are told after the commit, so any
                    ' data they reload already includes this save.
                    MainMenu.notify("<TOOLMARKENTRY>", "", "", "")
                    MainMenu.notify("<TRIALMARKENTRY>", "", "", "")

                    ' MarkEntryDoneorNot is checked only after the commit. When it is not "YES",
                    ' the message below is shown, but the saved data stays committed.
                    If MarkEntryDoneorNot = "YES" Then
                        refreshAfterSave(trnDelete)
                        uMsgI("Saved Successfully")
                    Else
                        uMsgE("User has no power to Generate this data")
                    End If
                    btnGenerate.Focus()
                    Me.Cursor = Cursors.Default

                End If

            End If
        Catch ex As Exception
            ' On any failure the progress controls are hidden and the transaction is rolled back
            ' only if it was opened. The cursor is also reset, because the wait cursor may have
            ' been set.
            uVisibleControls(False, ProgressBar1, LaPbPer)
            If trnStarted Then
                trnDelete.Rollback()
            End If

            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            ' The wait cursor is shown during refreshForm and restored in both the success path
            ' and the error path.
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")

        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

#Region "Teacher Selection"


    Private Sub btnPopupTeacher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopupTeacher.Click
        Try
            ' popupPosition is set before SelectTeacher is called; btnCheckedTeacher_Click sets
            ' "CheckedBy" instead. A returned gSelectReturnId of -1 leaves the combo unchanged.
            popupPosition = "EnteredBy"
            SelectTeacher()
            If gSelectReturnId <> -1 Then
                cboTeacher.SelectedValue = CInt(gSelectReturnId)
                cboTeacher.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter (key value 13) moves focus along a fixed chain: course, division, term, subject,
    ''' option or assessment, trial list, promoted assessment, trial combo, date, teacher, then
    ''' Generate.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboDivison.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivison_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboDivison.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboTerm.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboSubject.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = 13 Then
                ' The option combo is skipped in the Enter chain when it is disabled, and focus
                ' goes straight to the assessment combo.
                If cboOption.Enabled = True Then
                    cboOption.Focus()
                Else
                    cboAssessment.Focus()
                End If

            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboOption_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboOption.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboAssessment.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = 13 Then
                chklbTrial.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chklbTrial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles chklbTrial.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboAssessPromo.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessPromo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboAssessPromo.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboTrial.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = 13 Then
                dtpDate.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtMaxMark_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyValue = 13 Then
                dtpDate.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dtpDate_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dtpDate.KeyDown
        Try
            If e.KeyValue = 13 Then
                cboTeacher.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTeacher_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboTeacher.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnGenerate.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' customOKk runs first, and index and strarray are read after it. A positive index with the
    ''' subject list open replaces the stored subject entries with strarray and rebuilds the
    ''' dependent lists.
    ''' </summary>
    Private Sub btnCustomOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomOK.Click
        Try
            customOKk()

            If index > 0 Then
                If cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    customAdd(clscustomarray.Subject, strarray)

                    fillAssessNotPromo()
                    fillAssessPromo()
                    fillTrialsInList()
                    fillTrialsInCmbo(Nothing)
                    fillOptionSubject()
                    RefreshRbBrn()
                    txtMaxMark.Text = ""
                    MaxMark = 0

                    SelectedSubjectsIds()

                    If countSub > 1 Then
                        txtMaxMark.Visible = False
                        LaMaxMark.Visible = False
                    Else
                        txtMaxMark.Visible = True
                        LaMaxMark.Visible = True
                    End If

                End If
            Else
                ' When index is 0 or less, the combo that opened the panel is set to -9999 and the
                ' custom subject entries are cleared before the same rebuild.
                ctrl.SelectedValue = -9999
                contentDelete(clscustomarray.Subject)
                fillAssessNotPromo()
                fillAssessPromo()
                fillTrialsInList()
                fillTrialsInCmbo(Nothing)
                fillOptionSubject()
                RefreshRbBrn()
                txtMaxMark.Text = ""
                MaxMark = 0

                SelectedSubjectsIds()

                If countSub > 1 Then
                    txtMaxMark.Visible = False
                    LaMaxMark.Visible = False
                Else
                    txtMaxMark.Visible = True
                    LaMaxMark.Visible = True
                End If

            End If

            ' This runs after whichever branch above ran, so with Select All checked the combo is
            ' set back to -9998 and the dependent lists are rebuilt a second time.
            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
                fillAssessNotPromo()
                fillAssessPromo()
                fillTrialsInList()
                fillTrialsInCmbo(Nothing)
                fillOptionSubject()
                RefreshRbBrn()
                txtMaxMark.Text = ""
                MaxMark = 0

                SelectedSubjectsIds()

                If countSub > 1 Then
                    txtMaxMark.Visible = False
                    LaMaxMark.Visible = False
                Else
                    txtMaxMark.Visible = True
                    LaMaxMark.Visible = True
                End If
            End If
            ' Focus goes back to the combo that opened the panel. Controls are then re-enabled and
            ' Generate is gated on the save permission again, as in
            ' cboSubject_SelectedIndexChanged.
            ctrl.Focus()
            pnlCustom.Visible = False
            uEnableControls(True, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
            btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub


    ''' <summary>
    ''' chkLod is a guard flag: lstCustom_ItemCheck sets it to 1 before changing this box in code,
    ''' so checking or unchecking every item happens only when chkLod is 0. The flag is reset to 0
    ''' on every exit.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items.Item(i).Checked = True
                    Next
                Else
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items.Item(i).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so e.NewValue is used for the clicked item
    ''' and Checked for the others. A NewValue of 0 is CheckState.Unchecked.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try

            For i As Integer = 0 To lstCustom.Items.Count - 1
                ' The first unchecked item found clears Select All under the chkLod guard and
                ' exits. For example, with items 0 and 1 checked, checking item 2 finds none
                ' unchecked and reaches the line that sets Select All.
                If i = e.Index Then
                    If e.NewValue = 0 Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If lstCustom.Items.Item(i).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next
            ' This assignment is not guarded by chkLod, so chkCustomSelectAll_CheckedChanged runs
            ' with chkLod at 0 and sets every item to checked.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Enter on the teacher popup button, the checked-by combo or the checked-by popup button all
    ''' send focus straight to Generate.
    ''' </summary>
    Private Sub btnPopupTeacher_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles btnPopupTeacher.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnGenerate.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub lblOptionMandatory_Click(sender As System.Object, e As System.EventArgs) Handles lblOptionMandatory.Click

    End Sub

    Private Sub Label15_Click(sender As System.Object, e As System.EventArgs) Handles Label15.Click

    End Sub

    Private Sub cboTeacher_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTeacher.SelectedIndexChanged
        ' Focus is returned to the teacher combo after its selection changes, including when the
        ' popup sets its value.
        cboTeacher.Focus()
    End Sub


    Private Sub cboCheckedBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCheckedBy.SelectedIndexChanged
        cboCheckedBy.Focus()
    End Sub

    ''' <summary>
    ''' Works like btnPopupTeacher_Click, but tags the popup with "CheckedBy" and writes the
    ''' returned id to cboCheckedBy.
    ''' </summary>
    Private Sub btnCheckedTeacher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckedTeacher.Click
        Try
            popupPosition = "CheckedBy"
            SelectTeacher()
            If gSelectReturnId <> -1 Then
                cboCheckedBy.SelectedValue = CInt(gSelectReturnId)
                cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCheckedBy_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboCheckedBy.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnGenerate.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCheckedTeacher_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles btnCheckedTeacher.KeyDown
        Try
            If e.KeyValue = 13 Then
                btnGenerate.Focus()
            End If

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub


End Class
