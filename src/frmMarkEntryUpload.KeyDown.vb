' Pressing Enter in each combo box moves focus along a fixed chain of part, assessment, term,
' trial and then the upload button, so the selections can be filled in from the keyboard. Each
' handler acts only on Enter and wraps the focus change in its own Try block, which passes any
' exception message, labelled "Item", to errorTrap.
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnUpload As System.Windows.Forms.Button

    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        Try
            ' Other keys are left alone, and e.Handled is not set, so the combo box still gets the
            ' Enter key as usual.
            If e.KeyValue = Keys.Enter Then
                Me.cboAssessment.Focus()
            End If
        Catch ex As Exception
            Global.RALLEREL.mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboTerm.Focus()
            End If
        Catch ex As Exception
            Global.RALLEREL.mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboTrial.Focus()
            End If
        Catch ex As Exception
            Global.RALLEREL.mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' The trial box ends the chain by moving focus to the upload button rather than to
                ' another combo box.
                Me.btnUpload.Focus()
            End If
        Catch ex As Exception
            Global.RALLEREL.mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
