' The portrait layout for several assessments. The landscape layout
' (exportMultipleAssessmentsLandScape) builds the same card for the same modes, so it serves here.
Partial Public Class frmTrialReportCard

    Private Sub exportMultipleAssessments(ByVal str As String)
        exportMultipleAssessmentsLandScape(str)
    End Sub

End Class
