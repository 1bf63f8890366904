Partial Class MainMenu
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents stripLoginDate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents staMain As System.Windows.Forms.StatusStrip
    Friend WithEvents stripApplicationVersion As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stripAboutUs As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Menu1 As System.Windows.Forms.MenuStrip

    Friend WithEvents mnuEntries As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMasters As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAssessmentType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAssessmentTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSystemAdmin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUtilities As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAssessmentCriteria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAssessment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGrade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCoursePart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubjectAssessmentType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubjectAssessment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetStudentOptional As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMarkEntryControlSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrialMarkEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolMarkEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubjectTool As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuCourseSubjectCriteria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents stripAcademicYr As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuSettingsReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubjectAssessmentReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStudentOptionsReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMarkEntryReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAssessmentMarkEntryReport As System.Windows.Forms.ToolStripMenuItem


    Friend WithEvents mnuPeriodicAssessmentGroup As ToolStripMenuItem
    Friend WithEvents mnuToolMarkEntryReport As ToolStripMenuItem
    Friend WithEvents mnuReportCards As ToolStripMenuItem
    Friend WithEvents mnuAssessmentReportCard As ToolStripMenuItem
    Friend WithEvents mnuPeriodicAssessmentConvertionSettings As ToolStripMenuItem
    Friend WithEvents mnuRemarksEntry As ToolStripMenuItem
    Friend WithEvents mnuPeriodicalAssessmentConversion As ToolStripMenuItem
    Friend WithEvents mnuGradingScale As ToolStripMenuItem
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents Timer1 As Timer
End Class
