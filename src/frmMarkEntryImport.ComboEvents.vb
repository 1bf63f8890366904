' Handles the selection and Enter-key events of the drop-downs on the mark import form. Every
' handler first hides the progress bar pgbImprtMrk and the labels lblPer and lblUser, so progress
' shown from an earlier import disappears once the user touches a selection. The Enter key moves
' focus along a fixed chain: User, Course, Part, Assessment, Term, Trial and then btnImport. A
' user change of Assessment calls existTerm and a change of Term calls existTrial, and a change of
' any of these three also clears chkRplceMrkEntry. Each handler catches its own exceptions and
' passes the message to errorTrap.
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    'Assessment Drop Down Event
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            ' The handler acts only when this combo holds focus, so selection changes made from
            ' code, such as when a list is refilled, skip existTerm and leave the replace option
            ' alone. ActiveControl can be Nothing, so that is checked before its Name is read.
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboAssessment" Then
                    ' existTerm runs only when an assessment value is selected, and focus is then
                    ' put back on the combo so the user stays on this field.
                    If cboAssessment.SelectedValue <> Nothing Then
                        existTerm()
                        cboAssessment.Focus()
                    End If
                    ' Cleared on every user change of assessment, even when no value is selected,
                    ' so replacing existing mark entries has to be chosen again for the new
                    ' selection.
                    chkRplceMrkEntry.Checked = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    'Term Drop Down Event
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            If Not IsNothing(ActiveControl) Then
                ' Same focus guard as the assessment handler: only a change made while cboTerm has
                ' focus calls existTerm's counterpart existTrial and resets chkRplceMrkEntry.
                If ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        existTrial()
                        cboTerm.Focus()
                    End If
                    chkRplceMrkEntry.Checked = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'Trial Drop Down Event
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboTrial" Then
                    ' Unlike the other two selection handlers, no follow-up method is called here;
                    ' a user change only returns focus and clears the replace option.
                    If cboTrial.SelectedValue <> Nothing Then
                        cboTrial.Focus()
                    End If
                    chkRplceMrkEntry.Checked = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'User Code Enter 
    Private Sub cboUser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboUser.KeyDown
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            ' Only Enter moves focus; any other key just hides the progress display.
            If e.KeyValue = Keys.Enter Then
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'Course Code Enter
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            If e.KeyValue = Keys.Enter Then
                cboPart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'Part Code Enter
    Private Sub cboPart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPart.KeyDown
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'Assessment Code Enter
    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'Term Code Enter
    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'Trial Code Enter
    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        Try
            pgbImprtMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False

            If e.KeyValue = Keys.Enter Then
                ' Last link of the chain, putting focus on the import button so the import can be
                ' started from the keyboard.
                btnImport.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
