' Handles the custom-selection panel of the upload form. A select-all box ticks or clears every
' item in lstCustom. OK applies the result to the combo held in ctrl, and Cancel puts that combo
' back. Both buttons depend on form state set elsewhere: ctrl, cmbString, index, strarray,
' dsCustom and the chkLod flag. Each branch keys off cmbString to act on either the assessment or
' the trial content. Both buttons hide pnlCustom, and the upload controls are then re-enabled
' through uEnableControls.
Partial Public Class frmUploadToWeb
    Inherits System.Windows.Forms.Form

    'Used for CheckAll Change Event

    Private Sub chkCustomSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            ' When chkLod is nonzero, this change is ignored and the list items keep their state.
            If chkLod = 0 Then
                ' Each item takes the box's new state; with an empty list the loops do nothing.
                If chkCustomSelectAll.Checked Then
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False
                    Next
                End If
            End If
            ' chkLod is reset on every change, so a nonzero value skips exactly one change.
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCustomOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomOK.Click
        Try
            ' customOKk runs before index and strarray are read, so the branches below act on what
            ' it leaves in them.
            customOKk()
            ' With index above 0, the stored content for the active combo is replaced: old rows
            ' are deleted, strarray is added, and the matching id lookup is refreshed.
            If index > 0 Then
                If cmbString = clscustomarray.Assessment Then
                    contentDelete(clscustomarray.Assessment)
                    customAdd(clscustomarray.Assessment, strarray)

                    ' Only the assessment path also refills the term and trial combos; the trial
                    ' path refreshes just its id.
                    getAssementId()
                    fillTerm()
                    fillTrial()
                ElseIf cmbString = clscustomarray.Trial Then
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Trial, strarray)
                    getTrialId()
                End If
            Else
                ' Nothing was applied, so the combo goes to -9999, which is the value
                ' ucboFillBySort gives the All row, and the old content is cleared.
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Assessment Then
                    contentDelete(clscustomarray.Assessment)
                    getAssementId()
                    fillTerm()
                    fillTrial()
                ElseIf cmbString = clscustomarray.Trial Then
                    contentDelete(clscustomarray.Trial)
                    getTrialId()
                End If
            End If

            ' A ticked select-all then overrides this with -9998, the (Custom...) row value, and
            ' runs the lookups again.
            If chkCustomSelectAll.Checked Then
                ctrl.SelectedValue = -9998
                If cmbString = clscustomarray.Assessment Then
                    fillTerm()
                    fillTrial()
                    getAssementId()
                ElseIf cmbString = clscustomarray.Trial Then
                    getTrialId()
                End If
            End If


            ctrl.Focus()
            pnlCustom.Visible = False
            ' Controls are re-enabled only when ctrl is one of these two combos; both branches
            ' pass the same list.
            If ctrl.Name = "cboAssessment" Then
                uEnableControls(True, cboAssessment, cboTerm, cboTrial, btnUpload, btnUploadCancel)
            ElseIf ctrl.Name = "cboTrial" Then
                uEnableControls(True, cboAssessment, cboTerm, cboTrial, btnUpload, btnUploadCancel)
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnCustomCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomCancel.Click
        Dim i As Integer
        pnlCustom.Visible = False
        ' Unlike OK, Cancel re-enables the controls whatever ctrl is.
        uEnableControls(True, cboAssessment, cboTerm, cboTrial, btnUpload, btnUploadCancel)
        Dim matchFound As Integer

        ' matchFound becomes 1 when any row's first column in dsCustom equals cmbString. With no
        ' rows it stays 0, and the trial combo is reset to -9999.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    matchFound = 1
                End If
            Next
        Else
            cboTrial.SelectedValue = -9999
        End If

        ' Without a match, the combo returns to -9999 (All). If it had no selection (SelectedIndex
        ' -1), that combo's custom content is deleted first.
        If matchFound = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Assessment Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Assessment)
                End If
            ElseIf cmbString = clscustomarray.Trial Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Trial)
                End If
            End If
            ctrl.SelectedValue = -9999

        End If
        ' Clearing the box raises chkCustomSelectAll_CheckedChanged, which unchecks every list
        ' item unless chkLod is nonzero.
        chkCustomSelectAll.Checked = False

    End Sub



End Class
