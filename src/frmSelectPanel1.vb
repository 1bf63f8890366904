''' <summary>
''' The picker of several rows: frmSelect with a tick column and a panel (pnlSms) holding Select
''' All and OK. currCheck brings the ids ticked before as a comma list; OK hands the ticked ids
''' back the same way in gSelectStringId. Closing without OK leaves gSelectStringId as currCheck.
''' </summary>
Public Class frmSelectPanel1
    Inherits frmSelect

    Public currCheck As String = ""
    Public currColNeeded As String = ""
    Friend WithEvents pnlSms As New Panel
    Friend WithEvents chkSelectAll As New CheckBox
    Friend WithEvents btnOK As New Button
    Private colCheck As New DataGridViewCheckBoxColumn
    Private chosen As New List(Of String)

    Public Sub New()
        MyBase.New()
        chkSelectAll.Text = "Select All"
        chkSelectAll.SetBounds(8, 8, 90, 20)
        btnOK.Text = "OK"
        btnOK.SetBounds(110, 5, 75, 25)
        pnlSms.Height = 36
        pnlSms.Dock = DockStyle.Bottom
        pnlSms.Controls.AddRange(New Control() {chkSelectAll, btnOK})
        Controls.Add(pnlSms)
        colCheck.Name = "colCheck"
        colCheck.HeaderText = ""
        colCheck.Width = 30
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        chosen.Clear()
        For Each id As String In Split(currCheck, ",")
            If Trim(id) <> "" Then chosen.Add(Trim(id))
        Next
        gSelectStringId = String.Join(",", chosen)
        MyBase.OnLoad(e)
        If pnlSms.Visible Then Height += pnlSms.Height
    End Sub

    ' The grid is bound again on every filter key, which empties the tick column: the ticks are
    ' put back from the chosen list. The tick column stays last, so frmSelect's columns keep
    ' their indexes, and is shown first.
    Private Sub showChecks()
        For Each row As DataGridViewRow In dgdSelect.Rows
            row.Cells(colCheck.Index).Value = chosen.Contains(CStr(row.Cells(0).Value))
        Next
    End Sub

    Private Sub dgdSelect_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgdSelect.DataBindingComplete
        If colCheck.Index <> dgdSelect.Columns.Count - 1 Then
            If colCheck.DataGridView IsNot Nothing Then dgdSelect.Columns.Remove(colCheck)
            dgdSelect.Columns.Add(colCheck)
            colCheck.DisplayIndex = 0
        End If
        showChecks()
    End Sub

    Private Sub dgdSelect_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgdSelect.CellContentClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = colCheck.Index Then
            dgdSelect.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Not CBool(dgdSelect.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        End If
    End Sub

    Private Sub dgdSelect_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgdSelect.CellValueChanged
        If e.RowIndex < 0 OrElse e.ColumnIndex <> colCheck.Index Then Exit Sub
        Dim id As String = CStr(dgdSelect.Rows(e.RowIndex).Cells(0).Value)
        If CBool(dgdSelect.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
            If Not chosen.Contains(id) Then chosen.Add(id)
        Else
            chosen.Remove(id)
        End If
    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        For Each row As DataGridViewRow In dgdSelect.Rows
            row.Cells(colCheck.Index).Value = chkSelectAll.Checked
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        gSelectStringId = String.Join(",", chosen)
        Close()
    End Sub
End Class
