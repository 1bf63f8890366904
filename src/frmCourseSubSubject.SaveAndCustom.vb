' Saves the form's data and manages a custom checklist panel for selecting trials. The save
' handler validates, then runs save inside one OleDb transaction on conSchool, commits, and
' refreshes unless saveRefreshFlag is already set. The select-all checkbox and the list's item
' checks keep each other in sync through the shared chkLod flag. The OK handler rebuilds the trial
' combo from the chosen items and hides the panel.
Imports System.Data.OleDb
Partial Public Class frmCourseSubSubject
    Inherits System.Windows.Forms.Form

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Reset before saving so that a refresh already done during save is not repeated after
        ' commit.
        saveRefreshFlag = False
        Dim trans As OleDbTransaction
        Dim trig As Boolean = False
        Try
            getCourseSubTrialId()
            If isValidSave() Then
                Me.Cursor = Cursors.WaitCursor
                ' open transaction
                trans = conSchool.BeginTransaction
                ' trig marks an open, uncommitted transaction so the Catch block rolls back only
                ' when one exists.
                trig = True
                ' save daata
                save(trans)
                trans.Commit() 'commit tarnsction
                trig = False
                If saveRefreshFlag = False Then
                    saverefresh()
                End If
                Me.Cursor = Cursors.Default
            End If
            'Handled MarkEntry in isValidSave() function
            If isExistinTrialMarkEntryStatus Then
                isExistinTrialMarkEntryStatus = False
                DisableControls()
                refreshForm()
            End If
        Catch ex As Exception
            ' The mark-entry status cleanup is repeated here so the form is still locked and
            ' refreshed when the save fails.
            If trig Then trans.Rollback()
            If isExistinTrialMarkEntryStatus Then
                isExistinTrialMarkEntryStatus = False
                DisableControls()
                refreshForm()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        'Check All CheckBox Handling
        Try
            Dim i As Integer
            ' ItemCheck fires before the state changes, so the clicked item is judged by
            ' e.NewValue and the others by their current Checked value.
            For i = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue = CheckState.Unchecked Then
                        ' chkLod = 1 stops the select-all handler from unchecking every item; for
                        ' example, unchecking one of three checked items clears only the
                        ' select-all box.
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
            ' Reached only when every item is or will be checked.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            'error message
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        'Check All CheckBox Handling
        Try
            ' Items are changed only when the user toggled select-all directly, not when ItemCheck
            ' set it.
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    Dim i As Integer
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    Dim i As Integer
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            'error message
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        'Ons OK  clcked get the user selected trials
        customOKk()
        ' The trial combo is rebuilt from strarray only when the open panel belongs to the trial
        ' filter.
        If index > 0 AndAlso cmbString = clscustomarray.Trial Then
            contentDelete(clscustomarray.Trial)
            'After clear the filter add the selected items to the combobox again
            customAdd(clscustomarray.Trial, strarray)
            getTrialId()
        End If
        'Enble Controls
        ctrl.Focus()
        pnlCustom.Visible = False
        ' Controls are re-enabled only when the panel was opened from the trial combo.
        If ctrl.Name = "cboTrial" Then
            uEnableControls(True, New Control() {cboCourse, cboSubject, cboTerm, cboAssessment, cboTrial, btnView, btnRefresh})
        End If
    End Sub

End Class
