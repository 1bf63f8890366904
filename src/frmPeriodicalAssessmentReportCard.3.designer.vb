Partial Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

End Class
