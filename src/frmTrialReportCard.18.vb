' A member of frmTrialReportCard that its callers name and the first commit does not hold: the
' portrait layout for several assessments. The landscape layout (frmTrialReportCard.12.vb) builds
' the same card for the same modes, so it serves here.
Partial Public Class frmTrialReportCard

    Private Sub exportMultipleAssessments(ByVal str As String)
        exportMultipleAssessmentsLandScape(str)
    End Sub

End Class
