Partial Class MainMenu
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuPeriodicAssessmentReportCard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAssessmentMerge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCoScholasticAssessmentMarkEntryReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTermReportCard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTermlyConvertionSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTermlyConvertion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTermlyConvertionSettingsReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAttendance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCriteriaMarkEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGraphs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDivisionWiseAnalysisGraph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteStudentFromRALLEREL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFinalReportCard As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCriteriaMarkEntryReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportStudentsAttendance As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMarkEntryMissingReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStudentWiseAnalysisGraph As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMarkEntryUpload As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStaffPerformanceGraph As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCBSEExcelUploadSheetClassX As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFinalReportCardExactFormat As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPeriodicalAssessmentReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTermPromotionBasedReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTermReportDetailed As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOverallReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTabulationAnalysis As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGradeCountReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSystemSettings As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMarkEntryImport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserPower As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserwiseMarkEntryAllotmentReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuYearlyOverallReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPromotionList As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemarksEntryReport As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGeneratePointsToSetDivision As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCoScholasticReportCard As Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWebConnectivity As Windows.Forms.ToolStripMenuItem
End Class
