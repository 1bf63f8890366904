' Rebuilds ColumnWidth as seven fixed widths plus equal shares of the grid's leftover width.
Option Strict On
Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

    Private Sub Set_Grid_Column()
        Dim DrawInitPos As Integer = 22
        Dim Fix_Column As Integer = 3
        ' Read before Clear so the list keeps its old length; seven or fewer entries leaves no
        ' shared columns.
        Dim CwCount As Integer = ColumnWidth.Count
        ColumnWidth.Clear()

        ColumnWidth.Add(50)

        ColumnWidth.Add(50)

        ColumnWidth.Add(0) : DrawInitPos += 100

        ColumnWidth.Add(50) : DrawInitPos += 50 : Fix_Column += 1

        ColumnWidth.Add(250)

        ColumnWidth.Add(0)

        ColumnWidth.Add(0) : DrawInitPos += 250 : Fix_Column += 3

        For i As Integer = Fix_Column To CwCount - 1
            ' With offset 422 and seven fixed columns, a 1022-wide grid of ten columns gives
            ' (1022-422)/3 = 200 each.
            ColumnWidth.Add(CDbl((dgvTrialMarkEntryRpt.Width - DrawInitPos)) / CDbl((CwCount - (Fix_Column))))
        Next
    End Sub
End Class
