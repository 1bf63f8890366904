' Moves keyboard focus forward through the form's inputs on Enter: from either radio button to the
' course, division and term boxes, then to the generate button. The assessment type box is
' included only when rbnTerm is unchecked.
Imports System.Data.OleDb

Partial Public Class frmRankGeneration
    Inherits System.Windows.Forms.Form

    Private Sub rbnPeriAssess_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnPeriAssess.KeyDown
        ' Only Enter is acted on, and the event is never marked handled, so every other key keeps
        ' its default behaviour.
        If e.KeyValue = Keys.Enter Then
            cboCourse.Focus()
        End If
    End Sub

    Private Sub rbnTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboCourse.Focus()
        End If
    End Sub

    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivison.Focus()
        End If
    End Sub

    Private Sub CboDivison_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            ' If rbnTerm is checked, CboAssessType is skipped; otherwise, including when neither
            ' radio button is checked, focus goes through it.
            If rbnTerm.Checked = True Then
                btnGenerate.Focus()
            Else
                CboAssessType.Focus()
            End If
        End If
    End Sub

    Private Sub CboAssessType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CboAssessType.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnGenerate.Focus()
        End If
    End Sub
End Class
