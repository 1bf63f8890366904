Imports System.Data.OleDb
Imports Xunit

Public Class ReportCards3Tests
    <Fact>
    Public Sub Smoke()
        StartBehindLicenceCheck()
        Dim p As New frmPatch
        p.runPatch()
        Dim f1 As New frmFinalReportCard
        f1.Show()
        f1.btnExport.PerformClick()
        Dim f2 As New frmCBSEExactReportCard
        f2.Show()
        f2.btnExport.PerformClick()
        Dim f3 As New frmFinalReportCardWelbetra
        f3.Show()
        f3.btnExport.PerformClick()
        Dim f4 As New frmUploadToWeb
        f4.Show()
        f4.btnUpload.PerformClick()
        Assert.Equal("", String.Join(" | ", Messages))
    End Sub
End Class
