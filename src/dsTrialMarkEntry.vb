' Hooks the mark entry table's ColumnChanging event and tests whether the changing column is the
' trial order column.
Partial Class dsTrialMarkEntry
    Partial Public Class dtMarkEntryDataTable
        ''' <summary>
        ''' Raised before a proposed value is stored.
        ''' </summary>
        Private Sub dtMarkEntryDataTable_ColumnChanging(ByVal sender As System.Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles Me.ColumnChanging
            If (e.Column.ColumnName = Me.TrialOrderColumn.ColumnName) Then
            End If
        End Sub
    End Class
End Class
