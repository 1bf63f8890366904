' Helpers for printGradeDescription's error path: they close the card's workbook and give the form
' back to the user.
Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    Private Sub closeExcelWorkBook(ByVal xlApp As Microsoft.Office.Interop.Excel.Application, ByVal xlBook As Microsoft.Office.Interop.Excel.Workbook)
        xlApp.DisplayAlerts = False
        xlBook.Close(False)
        xlApp.Quit()
    End Sub

    Private Sub toggleControlsInTabStudDetails(ByVal frm As Form, ByVal enable As Boolean, ByVal pgb As ProgressBar, ByVal lblPercentage As Label, ByVal lblCount As Label)
        For Each ctl As Control In frm.Controls
            ctl.Enabled = enable
        Next
        pgb.Visible = Not enable
        lblPercentage.Visible = Not enable
        lblCount.Visible = Not enable
    End Sub
End Class
