' Closes the custom-subject panel on the assessment trial merge form and responds to observer
' messages. Cancelling hides the panel, re-enables the main selection controls, checks whether
' cmbString is in dsCustom, and refills subject options. An "<ASSESSMENTMERGE>" message reloads
' the trial combo.
Imports Amazon.S3
Imports eSSOnline.Common

Partial Public Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Common Code Region"

#Region "Global Declaration"

#End Region

#Region "Custom Subject"

    Private Sub btnCustomCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomCancel.Click
        Dim Flag As Integer

        Me.pnlCustom.Visible = False
        uEnableControls(True, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
        ' The generate button follows save permission rather than the blanket re-enable above.
        btnGenerate.Enabled = IsActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            Dim l As Integer
            ' Flag becomes 1 if any row's first column equals cmbString; otherwise it stays 0.
            For l = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(l).Item(0) = cmbString Then
                    Flag = 1
                End If
            Next
        Else
            Me.cboSubject.SelectedValue = -9999
        End If

        ' Only when nothing matched is ctrl focused, and Subject content is removed if ctrl has no
        ' selection.
        If Flag = 0 Then
            ctrl.Focus()

            If cmbString = clscustomarray.Subject AndAlso ctrl.SelectedIndex = -1 Then
                contentDelete(clscustomarray.Subject)
            End If
        End If
        Me.chkCustomSelectAll.Checked = False
        fillOptionSubject()
    End Sub

    Public Sub update(wMsg As String, wParam As String, lParam As String, sendby As String) Implements IObserver.update
        ' Other messages are ignored.
        Select Case wMsg
            Case "<ASSESSMENTMERGE>"
                fillTrialsInCmbo(Nothing)
        End Select
    End Sub


#End Region

#End Region

End Class
