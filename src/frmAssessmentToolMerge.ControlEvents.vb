' Event handlers for a form that picks course, subject, assessment, tool and trial, then saves the
' resulting tool marks inside one OleDb transaction. Combo selection handlers refill dependent
' lists only when the user is on that combo, and they reset MaxMark and ToolEntryDone so a stale
' maximum is not carried over. Pressing Enter moves focus along a fixed chain of controls that
' ends at Generate. Generate validates first, runs save and deleteConversion on a shared
' transaction, commits, and then reports the outcome from the MarkEntryDoneorNot and ToolNotSet
' flags. A custom subject panel keeps its select-all box and item checks in step through the
' shared chkLod flag.
Imports System.Data.OleDb

Partial Public Class frmAssessmentToolMerge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Choosing Best shows it in bold and the other two options in regular weight, and disables and
    ''' empties the count box used only by the average-of-best option.
    ''' </summary>
    Private Sub rbBest_CheckedChanged(sender As Object, e As EventArgs) Handles rbBest.CheckedChanged
        Try
            If rbBest.Checked Then
                rbtAverage.Font = New Font("Microsoft Sans Serif", 10.0F, FontStyle.Regular)
                rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10.0F, FontStyle.Regular)
                rbBest.Font = New Font("Microsoft Sans Serif", 10.0F, FontStyle.Bold)
                ' Emptying the box as well as disabling it means no count typed under
                ' average-of-best remains once Best is chosen.
                txtAvgBest.Enabled = False
                txtAvgBest.Text = ""
                lblAvgBest.Visible = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Average-of-best enables the count box and its label but leaves any earlier text in place, so
    ''' a value typed before switching away reappears.
    ''' </summary>
    Private Sub rbtAvgofBest_CheckedChanged(sender As Object, e As EventArgs) Handles rbtAvgofBest.CheckedChanged
        Try
            If rbtAvgofBest.Checked Then
                rbtAverage.Font = New Font("Microsoft Sans Serif", 10.0F, FontStyle.Regular)
                rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10.0F, FontStyle.Bold)
                rbBest.Font = New Font("Microsoft Sans Serif", 10.0F, FontStyle.Regular)
                txtAvgBest.Enabled = True
                lblAvgBest.Visible = True
                lblAvgBest.Enabled = True
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub cboTool_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboTool.SelectedIndexChanged
        Try
            ' Only a change made while cboTool itself has focus triggers the refill, so changes
            ' made in code while focus is elsewhere do nothing here; a null ActiveControl is
            ' skipped as well.
            If IsNothing(ActiveControl) = False Then
                If ActiveControl.Name = "cboTool" Then
                    ' Rebuilds the trial list, then the assess-promo combo, then the trial combo,
                    ' in that order.
                    fillTrialsInList()
                    fillAssessPromo()
                    fillTrialsInCmbo(Nothing)

                    ToolEntryDone = 0
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessPromo_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboAssessPromo.SelectedIndexChanged
        Try
            If IsNothing(ActiveControl) = False Then
                If ActiveControl.Name = "cboAssessPromo" Then
                    ' Changing the assess-promo choice rebuilds the trial combo and drops the
                    ' maximum mark, which stays 0 until a trial is picked again and getMaxMark
                    ' runs.
                    fillTrialsInCmbo(Nothing)

                    'Max Mark refresh here
                    txtMaxMark.Text = ""
                    MaxMark = 0
                    ToolEntryDone = 0
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If IsNothing(ActiveControl) = False Then
                ' Max mark and ToolEntryDone are reset whenever the user picks a trial; getMaxMark
                ' then runs only for real trial values.
                If ActiveControl.Name = "cboTrial" And cboTrial.SelectedValue <> Nothing Then
                    txtMaxMark.Text = ""
                    MaxMark = 0
                    ToolEntryDone = 0
                    ' When the selected value is -99999L, getMaxMark is skipped, so the box stays
                    ' empty and MaxMark stays 0.
                    If cboTrial.SelectedValue <> -99999L Then
                        getMaxMark()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnPopupTeacher_Click(sender As Object, e As System.EventArgs) Handles btnPopupTeacher.Click
        Try
            ' popupPosition is set to "EnteredBy" before SelectTeacher runs; when gSelectReturnId
            ' comes back as -1, cboTeacher is left as it was.
            popupPosition = "EnteredBy"
            SelectTeacher()
            If gSelectReturnId <> -1 Then
                cboTeacher.SelectedValue = CInt(gSelectReturnId)
                cboTeacher.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub txtAvgBest_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtAvgBest.KeyPress
        Try
            ' Each keystroke is passed to decimalTextBox, which can filter what reaches the count
            ' box.
            decimalTextBox(txtAvgBest, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Saves through one transaction: nothing is written unless isValidSave and
    ''' delConversionChecking both pass, and AndAlso skips the second check when the first fails.
    ''' </summary>
    Private Sub btnGenerate_Click(sender As Object, e As System.EventArgs) Handles btnGenerate.Click
        Dim tn As OleDbTransaction
        Dim blnTranStarted As Boolean = False
        ToolEntryDone = 0

        Try
            If isValidSave() AndAlso delConversionChecking() Then

                Me.Cursor = Cursors.WaitCursor

                ' save and deleteConversion share tn, so a failure in either rolls back both
                ' through the Catch block.
                tn = conSchool.BeginTransaction
                blnTranStarted = True

                save(tn)
                deleteConversion(tn)

                ProgressBar1.Value = 100
                LaPbPer.Text = "100%"

                uVisibleControls(False, ProgressBar1, LaPbPer)
                ToolEntryDone = 1

                ToolEntryDone = 0

                ' blnTranStarted is cleared right after Commit, so an exception raised later by
                ' notify or refreshAfterSave does not call Rollback on a committed transaction.
                tn.Commit()
                blnTranStarted = False

                ' Tells the main menu that tool and trial mark entry data changed, whatever the
                ' outcome message below.
                MainMenu.notify("<TOOLMARKENTRY>", "", "", "")
                MainMenu.notify("<TRIALMARKENTRY>", "", "", "")

                ' The two flags choose the message: YES/YES refreshes and reports success, any
                ' other YES/NO pair shows an error, and values outside YES/NO show nothing.
                If MarkEntryDoneorNot = "YES" And ToolNotSet = "YES" Then
                    refreshAfterSave(tn)
                    uMsgI("Saved Successfully")

                ElseIf MarkEntryDoneorNot = "NO" And ToolNotSet = "NO" Then
                    uMsgE("No Data to Save")
                ElseIf MarkEntryDoneorNot = "YES" And ToolNotSet = "NO" Then
                    uMsgE("Set Tool for Selected Assessment")
                ElseIf MarkEntryDoneorNot = "NO" And ToolNotSet = "YES" Then
                    uMsgE("Mark Entry not Done")
                End If
                btnGenerate.Focus()
                ' The wait cursor is set only inside this branch, so a failed validation never
                ' changes the cursor.
                Me.Cursor = Cursors.Default
            End If

            ToolEntryDone = 0
        Catch ex As Exception
            ' On any error the progress controls are hidden and the cursor restored, and the
            ' transaction is rolled back only when it was begun and not yet committed.
            uVisibleControls(False, ProgressBar1, LaPbPer)
            If blnTranStarted = True Then tn.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            ToolEntryDone = 0
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As System.EventArgs) Handles btnRefresh.Click
        Try

            Me.Cursor = Cursors.WaitCursor

            refreshForm()

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Enter moves focus along a fixed chain: course, division, term, subject, option or
    ''' assessment, tool, trial list, average option, assess-promo, trial, date, teacher, and
    ''' finally Generate.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboDivison.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivison_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivison.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            ' When cboOption is disabled, Enter on subject skips it and goes straight to
            ' cboAssessment.
            If cboOption.Enabled Then
                If e.KeyValue = Keys.Enter Then
                    cboOption.Focus()
                End If
            Else
                If e.KeyValue = Keys.Enter Then
                    cboAssessment.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboOption_KeyDown(sender As Object, e As KeyEventArgs) Handles cboOption.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboTool.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTool_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTool.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                chklbTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub chklbTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles chklbTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                rbtAverage.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Each of the three calculation radio buttons sends Enter to cboAssessPromo.
    ''' </summary>
    Private Sub rbtAverage_KeyDown(sender As Object, e As KeyEventArgs) Handles rbtAverage.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboAssessPromo.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbBest_KeyDown(sender As Object, e As KeyEventArgs) Handles rbBest.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboAssessPromo.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbtAvgofBest_KeyDown(sender As Object, e As KeyEventArgs) Handles rbtAvgofBest.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboAssessPromo.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessPromo_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessPromo.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                dtpDate.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub dtpDate_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpDate.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                cboTeacher.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTeacher.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then

                btnGenerate.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item changes, so the clicked item is judged by e.NewValue and
    ''' every other item by its current Checked. Example: three items with 0 and 2 checked, and the
    ''' user checks item 1; no unchecked item is found, so select-all becomes ticked.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try

            For i = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue = CheckState.Unchecked Then
                        ' chkLod is raised around the uncheck so chkCustomSelectAll_CheckedChanged
                        ' does not clear every item when only one was unchecked.
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    Else
                        Continue For
                    End If
                Else
                    If lstCustom.Items(i).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    Else
                        Continue For
                    End If
                End If

            Next
            ' chkLod is not raised here, so if the box changes, chkCustomSelectAll_CheckedChanged
            ' runs its loop and marks every item checked.
            chkCustomSelectAll.Checked = True
            chkLod = 0

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' With chkLod at 0, ticking or clearing select-all copies that state to every item; with
    ''' chkLod at 1, the change is only visual. chkLod is reset to 0 on every pass.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then

                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True

                    Next

                Else
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False

                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A teacher chosen from the list or set by the popup leaves focus on the combo.
    ''' </summary>
    Private Sub cboTeacher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTeacher.SelectedIndexChanged
        cboTeacher.Focus()
    End Sub

    Private Sub cboCheckedBy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCheckedBy.SelectedIndexChanged
        cboCheckedBy.Focus()

    End Sub
    Private Sub btnPopupTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles btnPopupTeacher.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnGenerate.Focus()

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCheckedBy_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboCheckedBy.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnGenerate.Focus()

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCheckedTeacher_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnCheckedTeacher.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnGenerate.Focus()

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCheckedTeacher_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheckedTeacher.Click
        Try
            ' The same picker is used as for the entering teacher, but with popupPosition
            ' "CheckedBy"; its result goes to cboCheckedBy unless it is -1.
            popupPosition = "CheckedBy"
            SelectTeacher()
            If gSelectReturnId <> -1 Then
                cboCheckedBy.SelectedValue = CInt(gSelectReturnId)
                cboCheckedBy.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            ' customOKk is run first, and the index, cmbString and strarray values used below are
            ' read after it.
            customOKk()

            If index > 0 Then
                ' For the subject list, the stored custom content is replaced with strarray and
                ' every dependent list is refilled, starting from the assessments and ending with
                ' the calculation options.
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
                    ' After SelectedSubjectsIds, a countSub above 1 hides the max-mark box and
                    ' label; a single subject or none shows them.
                    If countSub > 1 Then
                        txtMaxMark.Visible = False
                        LaMaxMark.Visible = False
                    Else
                        txtMaxMark.Visible = True
                        LaMaxMark.Visible = True
                    End If
                End If

            Else
                ' With no custom selection, ctrl is set to -9999, the subject content is cleared
                ' and the same refill sequence runs.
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
            ' This runs after either branch above, so with select-all ticked the lists are filled
            ' a second time and ctrl ends at -9998.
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
            ctrl.Focus()

            pnlCustom.Visible = False
            ' Closing the panel re-enables the main controls; Generate is then set from
            ' isActionAvailable for saving, which overrides the enable just applied.
            uEnableControls(True, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)

            btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click

        pnlCustom.Visible = False
        ' Unlike the OK path, rbBest and rbtAverage are not in this list.
        uEnableControls(True, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, cboDivison, cboAssessment, chklbTrial, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
        btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        Dim k As Integer
        ' k stays 0 unless some row's first column equals cmbString. With no rows at all,
        ' cboSubject is set to -9999 and k still stays 0.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i)(0) = cmbString Then
                    k = 1
                End If
            Next
        Else
            cboSubject.SelectedValue = -9999
        End If
        ' When no stored row matched, focus returns to ctrl, and a subject list left with no
        ' selection has its custom content removed.
        If k = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Subject Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Subject)
                End If
            End If
        End If
        ' chkLod is 0 here, so if select-all was ticked, clearing it also unchecks every item
        ' before the option subjects are refilled.
        chkCustomSelectAll.Checked = False
        fillOptionSubject()
    End Sub
End Class
