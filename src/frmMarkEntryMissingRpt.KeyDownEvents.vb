' Moves keyboard focus forward through the report form when Enter is pressed, in the fixed order
' trial list, user list, student-wise check box, then the View button. Each handler passes any
' exception message to errorTrap.
Option Infer Off

Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnView As System.Windows.Forms.Button

#Region "Event"
    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            ' Only Enter is acted on; other keys keep the control's default handling.
            If e.KeyValue = Keys.Enter Then
                cboUser.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboUser_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUser.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                chkbxStudWise.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub chkbxStudWise_KeyDown(sender As Object, e As KeyEventArgs) Handles chkbxStudWise.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' The Enter chain ends at btnView.
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
End Class
