''' <summary>
''' Shows the SMS balance the active provider reports (clsSMSPack.showSMSBalance).
''' </summary>
Public Class frmShowSMSBalance
    Private Sub frmShowSMSBalance_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Runs each time the form becomes visible, not only at load, so every showing asks the
    ''' provider again for a fresh balance.
    ''' </summary>
    Private Sub frmShowSMSBalance_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Dim smsPack As New clsSMSPack
            If smsPack.showSMSBalance() Then
                lblBalance.Text = smsPack.smsBal
            Else
                ' When the query fails, the label is emptied so a balance from an earlier showing
                ' is not left on screen.
                lblBalance.Text = ""
            End If
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
