' Hooks a handler to the dtCriteriaRpt table's row-changing event, raised before each row change
' commits.
Partial Public Class dsCriteriaRpt
    Partial Class dtCriteriaRptDataTable

        Private Sub dtCriteriaRptDataTable_dtCriteriaRptRowChanging(ByVal sender As System.Object, ByVal e As dtCriteriaRptRowChangeEvent) Handles Me.dtCriteriaRptRowChanging

        End Sub

    End Class

End Class
