Imports Xunit

''' <summary>
''' Report cards 3 (issue 20): the final, Welbetra and CBSE exact report cards, opened as their menu
''' handlers open them (mnuFinalReportCard, mnuFinalReportCardExactFormat; Welbetra has no caller and
''' is opened directly), behind the licence check with the USA* tables made by frmPatch.
''' </summary>
Public Class ReportCards3Tests

    Private Shared Sub Start()
        StartBehindLicenceCheck()
        Call New frmPatch().runPatch()
        Messages.Clear()
    End Sub

    Private Shared Sub ExportWithoutCourseSaysSelectCourse(ByVal f As Form, ByVal btnExport As Button)
        f.Show()
        btnExport.PerformClick()
        Application.DoEvents()
        f.Close()
        Assert.Equal({"Select Course"}, Messages.ToArray())
    End Sub

    <Fact>
    Public Sub FinalReportCard_ExportWithoutCourse_SaysSelectCourse()
        Start()
        Dim f As New frmFinalReportCard
        ExportWithoutCourseSaysSelectCourse(f, f.btnExport)
    End Sub

    <Fact>
    Public Sub FinalReportCardWelbetra_ExportWithoutCourse_SaysSelectCourse()
        Start()
        Dim f As New frmFinalReportCardWelbetra
        ExportWithoutCourseSaysSelectCourse(f, f.btnExport)
    End Sub

    <Fact>
    Public Sub CBSEExactReportCard_ExportWithoutCourse_SaysSelectCourse()
        Start()
        Dim f As New frmCBSEExactReportCard
        ExportWithoutCourseSaysSelectCourse(f, f.btnExport)
    End Sub
End Class
