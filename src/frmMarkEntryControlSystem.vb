''' <summary>
''' Form that reads two switches from stored parameters, shows them as checkboxes, and opens the
''' allotment and locking dialogs they govern. On load, initForm reads each parameter and sets its
''' checkbox and dependent buttons. A parameter counts as off only when it reads "0". Toggling a
''' checkbox re-enables or disables its buttons and writes 1 or 0 back through setParams, so the
''' change persists at once. Every handler routes exceptions to errorTrap instead of letting them
''' escape the form.
''' </summary>
Public Class frmMarkEntryControlSystem
    Private Sub init()
        initForm()
    End Sub

    Private Sub initForm()
        mdlForm.showTitleIcon(Me)
        ' When assigning Checked actually changes a box's state, its CheckedChanged handler fires
        ' during load and writes the same value back to the parameter.
        getMarkEntryValue()
        getDateEntryValue()
        chkUserwiseMrkEntryAlotment.Focus()
    End Sub
    Private Sub getDateEntryValue()
        ' Any stored value other than "0" turns date-wise locking on.
        If getParams("USA_Datewise_Locking", conReg, Nothing) = "0" Then
            chkDatewiseLocking.Checked = False
            btnDatewiseSubSubjectLocking.Enabled = False
        Else
            chkDatewiseLocking.Checked = True
            btnDatewiseSubSubjectLocking.Enabled = True
        End If
    End Sub
    Private Sub getMarkEntryValue()
        ' Both allotment buttons follow this one switch, so they are never enabled separately.
        If getParams("USA_USER_POWER_SUBJECTS", conReg, Nothing) = "0" Then 'power user subjects
            chkUserwiseMrkEntryAlotment.Checked = False
            btnUserWiseAllotment.Enabled = False
            btnUserwiseSubSubjectAllotment.Enabled = False
        Else
            chkUserwiseMrkEntryAlotment.Checked = True
            btnUserWiseAllotment.Enabled = True
            btnUserwiseSubSubjectAllotment.Enabled = True
        End If
    End Sub

    Private Sub frmMarkEntryControlSystem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkUserwiseMrkEntryAlotment_CheckedChanged(sender As Object, e As EventArgs) Handles chkUserwiseMrkEntryAlotment.CheckedChanged
        Try
            If chkUserwiseMrkEntryAlotment.Checked = True Then
                btnUserWiseAllotment.Enabled = True
                btnUserwiseSubSubjectAllotment.Enabled = True
                ' The flag is stored as the string "1" or "0", the only forms the readers in this
                ' form compare against.
                setParams("USA_USER_POWER_SUBJECTS", CStr(1), conReg, Nothing)
            Else
                btnUserWiseAllotment.Enabled = False
                btnUserwiseSubSubjectAllotment.Enabled = False
                setParams("USA_USER_POWER_SUBJECTS", CStr(0), conReg, Nothing)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnUserWiseAllotment_Click(sender As Object, e As EventArgs) Handles btnUserWiseAllotment.Click
        Try
            frmUserwiseMarkEntryControlSystem.ShowDialog()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnUserwiseSubSubjectAllotment_Click(sender As Object, e As EventArgs) Handles btnUserwiseSubSubjectAllotment.Click
        Try
            frmUserwiseSubSubjectAllotment.ShowDialog()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnMarkEntryLocking_Click(sender As Object, e As EventArgs) Handles btnMarkEntryLocking.Click
        Try
            ' The same locking button opens the date-wise dialog or the plain locking dialog,
            ' depending on the checkbox; the button itself is never disabled here.
            If chkDatewiseLocking.Checked = True Then
                frmDatewiseLocking.ShowDialog()
            Else
                frmMarkEntryLocking.ShowDialog()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkDatewiseLocking_CheckedChanged(sender As Object, e As EventArgs) Handles chkDatewiseLocking.CheckedChanged
        Try
            If chkDatewiseLocking.Checked = True Then
                btnDatewiseSubSubjectLocking.Enabled = True
                ' Only the sub-subject button depends on this switch, unlike the user-wise switch,
                ' which governs two buttons.
                setParams("USA_Datewise_Locking", CStr(1), conReg, Nothing)
            Else
                btnDatewiseSubSubjectLocking.Enabled = False
                setParams("USA_Datewise_Locking", CStr(0), conReg, Nothing)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDatewiseSubSubjectLocking_Click(sender As Object, e As EventArgs) Handles btnDatewiseSubSubjectLocking.Click
        Try
            frmDatewiseSubSubjectLocking.ShowDialog()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
