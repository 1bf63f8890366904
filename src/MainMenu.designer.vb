Partial Class MainMenu
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainMenu))
        Me.staMain = New System.Windows.Forms.StatusStrip()
        Me.stripLoginDate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stripApplicationVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stripAcademicYr = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stripAboutUs = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Menu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuEntries = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTrialMarkEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolMarkEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCriteriaMarkEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubSubject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubSubjectMarkEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubSubjectConversion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubSubjectToolMarkEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemarksEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAttendance = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAssessmentMerge = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAssessmentToolMerge = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportStudentsAttendance = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPeriodicalAssessmentConversion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTermlyConvertion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGeneratePointsToSetDivision = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRankGeneration = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReports = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettingsReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubjectAssessmentReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubjectToolReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStudentOptionsReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTermlyConvertionSettingsReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserwiseMarkEntryAllotmentReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubSubjectReports = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubSubjectReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubSubjectToolReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubSubjectMarkEntryReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubSubjectToolMarkEntryReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserwiseSubSubjectAllotmentReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMarkEntryReports = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAssessmentMarkEntryReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCoScholasticAssessmentMarkEntryReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolMarkEntryReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCriteriaMarkEntryReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMarkEntryMissingReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemarksEntryReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPeriodicalAssessmentReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTermPromotionBasedReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTermReportDetailed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOverallReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuYearlyOverallReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTabulationAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGradeCountReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAbsenteesReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOnlineMarkEntryUploadReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReportCards = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAssessmentReportCard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPeriodicAssessmentReportCard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTermReportCard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFinalReportCard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFinalReportCardExactFormat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCoScholasticReportCard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDivisionWiseAnalysisGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStudentWiseAnalysisGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStaffPerformanceGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStudentPerformanceGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHistoryGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateStudentDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCBSEExcelUploadSheetClassX = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPromotionList = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMasters = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAssessmentType = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAssessment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAssessmentTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAssessmentCriteria = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGradingScale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGrade = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemarks = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPeriodicAssessmentGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCoursePart = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubjectAssessmentType = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetAssessmentTypeOrder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubjectAssessment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetAssessmentOrder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubSubjectSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubSubject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetSubSubjectOrder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubSubjectTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubjectTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourseSubjectCriteria = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetStudentOptional = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPeriodicAssessmentConvertionSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTermlyConvertionSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCoursePromotionSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWebConnectivity = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUploadToWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSystemAdmin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSystemSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMarkEntryControlSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMarkEntryUpload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMarkEntryImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteStudentFromRALLEREL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserPower = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewTabulationMethod = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUtilities = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mnuTermReportCardMultiple = New System.Windows.Forms.ToolStripMenuItem()
        Me.staMain.SuspendLayout()
        Me.Menu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'staMain
        '
        Me.staMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.staMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stripLoginDate, Me.stripApplicationVersion, Me.stripAcademicYr, Me.stripAboutUs})
        Me.staMain.Location = New System.Drawing.Point(0, 431)
        Me.staMain.Name = "staMain"
        Me.staMain.Size = New System.Drawing.Size(632, 22)
        Me.staMain.TabIndex = 7
        Me.staMain.Text = "StatusStrip"
        '
        'stripLoginDate
        '
        Me.stripLoginDate.AutoSize = False
        Me.stripLoginDate.Name = "stripLoginDate"
        Me.stripLoginDate.Size = New System.Drawing.Size(100, 17)
        Me.stripLoginDate.Text = "Login Date"
        Me.stripLoginDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stripApplicationVersion
        '
        Me.stripApplicationVersion.AutoSize = False
        Me.stripApplicationVersion.Name = "stripApplicationVersion"
        Me.stripApplicationVersion.Size = New System.Drawing.Size(125, 17)
        Me.stripApplicationVersion.Text = "Application Version"
        Me.stripApplicationVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stripAcademicYr
        '
        Me.stripAcademicYr.AutoSize = False
        Me.stripAcademicYr.Name = "stripAcademicYr"
        Me.stripAcademicYr.Size = New System.Drawing.Size(105, 17)
        Me.stripAcademicYr.Text = "Academic Year"
        Me.stripAcademicYr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stripAboutUs
        '
        Me.stripAboutUs.AutoSize = False
        Me.stripAboutUs.Name = "stripAboutUs"
        Me.stripAboutUs.Size = New System.Drawing.Size(600, 17)
        Me.stripAboutUs.Text = "About Us"
        Me.stripAboutUs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Menu1
        '
        Me.Menu1.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEntries, Me.mnuReports, Me.mnuMasters, Me.mnuSettings, Me.mnuWebConnectivity, Me.mnuSystemAdmin, Me.mnuUtilities, Me.mnuExit})
        Me.Menu1.Location = New System.Drawing.Point(0, 0)
        Me.Menu1.Name = "Menu1"
        Me.Menu1.Size = New System.Drawing.Size(632, 24)
        Me.Menu1.TabIndex = 11
        Me.Menu1.Text = "MenuStrip1"
        '
        'mnuEntries
        '
        Me.mnuEntries.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTrialMarkEntry, Me.mnuToolMarkEntry, Me.mnuCriteriaMarkEntry, Me.mnuSubSubject, Me.mnuRemarksEntry, Me.mnuAttendance, Me.ToolStripSeparator1, Me.mnuAssessmentMerge, Me.mnuAssessmentToolMerge, Me.mnuImportStudentsAttendance, Me.ToolStripSeparator2, Me.mnuPeriodicalAssessmentConversion, Me.mnuTermlyConvertion, Me.mnuGeneratePointsToSetDivision, Me.mnuRankGeneration})
        Me.mnuEntries.Image = CType(resources.GetObject("mnuEntries.Image"), System.Drawing.Image)
        Me.mnuEntries.Name = "mnuEntries"
        Me.mnuEntries.Size = New System.Drawing.Size(70, 20)
        Me.mnuEntries.Tag = "MNUENTRIES"
        Me.mnuEntries.Text = "Entries"
        '
        'mnuTrialMarkEntry
        '
        Me.mnuTrialMarkEntry.Name = "mnuTrialMarkEntry"
        Me.mnuTrialMarkEntry.Size = New System.Drawing.Size(245, 22)
        Me.mnuTrialMarkEntry.Tag = "MNUASSESSMENTMARKENTRY"
        Me.mnuTrialMarkEntry.Text = "Assessment Mark Entry"
        '
        'mnuToolMarkEntry
        '
        Me.mnuToolMarkEntry.Name = "mnuToolMarkEntry"
        Me.mnuToolMarkEntry.Size = New System.Drawing.Size(245, 22)
        Me.mnuToolMarkEntry.Tag = "MNUTOOLMARKENTRY"
        Me.mnuToolMarkEntry.Text = "Tool Mark Entry"
        '
        'mnuCriteriaMarkEntry
        '
        Me.mnuCriteriaMarkEntry.Name = "mnuCriteriaMarkEntry"
        Me.mnuCriteriaMarkEntry.Size = New System.Drawing.Size(245, 22)
        Me.mnuCriteriaMarkEntry.Tag = "MNUCRITERIAMARKENTRY"
        Me.mnuCriteriaMarkEntry.Text = "Criteria Mark Entry"
        '
        'mnuSubSubject
        '
        Me.mnuSubSubject.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubSubjectMarkEntry, Me.mnuSubSubjectConversion, Me.mnuSubSubjectToolMarkEntry})
        Me.mnuSubSubject.Name = "mnuSubSubject"
        Me.mnuSubSubject.Size = New System.Drawing.Size(245, 22)
        Me.mnuSubSubject.Tag = "MNUSUBSUBJECT"
        Me.mnuSubSubject.Text = "Sub Subject"
        '
        'mnuSubSubjectMarkEntry
        '
        Me.mnuSubSubjectMarkEntry.Name = "mnuSubSubjectMarkEntry"
        Me.mnuSubSubjectMarkEntry.Size = New System.Drawing.Size(223, 22)
        Me.mnuSubSubjectMarkEntry.Tag = "MNUSUBSUBJECTMARKENTRY"
        Me.mnuSubSubjectMarkEntry.Text = "Sub Subject Mark Entry"
        '
        'mnuSubSubjectConversion
        '
        Me.mnuSubSubjectConversion.Name = "mnuSubSubjectConversion"
        Me.mnuSubSubjectConversion.Size = New System.Drawing.Size(223, 22)
        Me.mnuSubSubjectConversion.Tag = "MNUSUBSUBJECTCONVERSION"
        Me.mnuSubSubjectConversion.Text = "Sub Subject Conversion"
        '
        'mnuSubSubjectToolMarkEntry
        '
        Me.mnuSubSubjectToolMarkEntry.Name = "mnuSubSubjectToolMarkEntry"
        Me.mnuSubSubjectToolMarkEntry.Size = New System.Drawing.Size(223, 22)
        Me.mnuSubSubjectToolMarkEntry.Tag = "MNUSUBSUBJECTTOOLMARKENTRY"
        Me.mnuSubSubjectToolMarkEntry.Text = "Sub Subject Tool Mark Entry"
        '
        'mnuRemarksEntry
        '
        Me.mnuRemarksEntry.Name = "mnuRemarksEntry"
        Me.mnuRemarksEntry.Size = New System.Drawing.Size(245, 22)
        Me.mnuRemarksEntry.Tag = "MNUREMARKSENTRY"
        Me.mnuRemarksEntry.Text = "Remarks Entry"
        '
        'mnuAttendance
        '
        Me.mnuAttendance.Name = "mnuAttendance"
        Me.mnuAttendance.Size = New System.Drawing.Size(245, 22)
        Me.mnuAttendance.Tag = "MNUATTENDANCEENTRY"
        Me.mnuAttendance.Text = "Attendance Entry"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(242, 6)
        Me.ToolStripSeparator1.Tag = "Separator"
        '
        'mnuAssessmentMerge
        '
        Me.mnuAssessmentMerge.Name = "mnuAssessmentMerge"
        Me.mnuAssessmentMerge.Size = New System.Drawing.Size(245, 22)
        Me.mnuAssessmentMerge.Tag = "MNUASSESSMENTMERGE"
        Me.mnuAssessmentMerge.Text = "Assessment Merge"
        '
        'mnuAssessmentToolMerge
        '
        Me.mnuAssessmentToolMerge.Name = "mnuAssessmentToolMerge"
        Me.mnuAssessmentToolMerge.Size = New System.Drawing.Size(245, 22)
        Me.mnuAssessmentToolMerge.Tag = "MNUASSESSMENTTOOLMERGE"
        Me.mnuAssessmentToolMerge.Text = "Assessment Tool Merge"
        '
        'mnuImportStudentsAttendance
        '
        Me.mnuImportStudentsAttendance.Name = "mnuImportStudentsAttendance"
        Me.mnuImportStudentsAttendance.Size = New System.Drawing.Size(245, 22)
        Me.mnuImportStudentsAttendance.Tag = "MNUIMPORTSTUDENTSATTENDANCE"
        Me.mnuImportStudentsAttendance.Text = "Import Students Attendance"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(242, 6)
        Me.ToolStripSeparator2.Tag = "Separator"
        '
        'mnuPeriodicalAssessmentConversion
        '
        Me.mnuPeriodicalAssessmentConversion.Name = "mnuPeriodicalAssessmentConversion"
        Me.mnuPeriodicalAssessmentConversion.Size = New System.Drawing.Size(245, 22)
        Me.mnuPeriodicalAssessmentConversion.Tag = "MNUPERIODICASSESSMENTCONVERSION"
        Me.mnuPeriodicalAssessmentConversion.Text = "Periodic Assessment Conversion"
        '
        'mnuTermlyConvertion
        '
        Me.mnuTermlyConvertion.Name = "mnuTermlyConvertion"
        Me.mnuTermlyConvertion.Size = New System.Drawing.Size(245, 22)
        Me.mnuTermlyConvertion.Tag = "MNUTERMLYCONVERSION"
        Me.mnuTermlyConvertion.Text = "Termly Conversion"
        '
        'mnuGeneratePointsToSetDivision
        '
        Me.mnuGeneratePointsToSetDivision.Name = "mnuGeneratePointsToSetDivision"
        Me.mnuGeneratePointsToSetDivision.Size = New System.Drawing.Size(245, 22)
        Me.mnuGeneratePointsToSetDivision.Tag = "MNUGENERATEPOINTSTOSETDIVISION"
        Me.mnuGeneratePointsToSetDivision.Text = "Generate Points To Set Division"
        '
        'mnuRankGeneration
        '
        Me.mnuRankGeneration.Name = "mnuRankGeneration"
        Me.mnuRankGeneration.Size = New System.Drawing.Size(245, 22)
        Me.mnuRankGeneration.Tag = "MNURANKGENERATION"
        Me.mnuRankGeneration.Text = "Rank Generation"
        '
        'mnuReports
        '
        Me.mnuReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSettingsReport, Me.mnuSubSubjectReports, Me.mnuMarkEntryReports, Me.mnuReportCards, Me.mnuGraphs, Me.mnuGenerateStudentDetailsToolStripMenuItem, Me.mnuCBSEExcelUploadSheetClassX, Me.mnuPromotionList})
        Me.mnuReports.Image = CType(resources.GetObject("mnuReports.Image"), System.Drawing.Image)
        Me.mnuReports.Name = "mnuReports"
        Me.mnuReports.Size = New System.Drawing.Size(75, 20)
        Me.mnuReports.Tag = "MNUREPORTS"
        Me.mnuReports.Text = "Reports"
        '
        'mnuSettingsReport
        '
        Me.mnuSettingsReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCourseSubjectAssessmentReport, Me.mnuCourseSubjectToolReport, Me.mnuStudentOptionsReport, Me.mnuTermlyConvertionSettingsReport, Me.mnuUserwiseMarkEntryAllotmentReport})
        Me.mnuSettingsReport.Name = "mnuSettingsReport"
        Me.mnuSettingsReport.Size = New System.Drawing.Size(251, 22)
        Me.mnuSettingsReport.Tag = "MNUSETTINGSREPORTS"
        Me.mnuSettingsReport.Text = "Settings Reports"
        '
        'mnuCourseSubjectAssessmentReport
        '
        Me.mnuCourseSubjectAssessmentReport.Name = "mnuCourseSubjectAssessmentReport"
        Me.mnuCourseSubjectAssessmentReport.Size = New System.Drawing.Size(274, 22)
        Me.mnuCourseSubjectAssessmentReport.Tag = "MNUCOURSESUBJECTASSESSMENTREPORT"
        Me.mnuCourseSubjectAssessmentReport.Text = "Course Subject Assessment Report "
        '
        'mnuCourseSubjectToolReport
        '
        Me.mnuCourseSubjectToolReport.Name = "mnuCourseSubjectToolReport"
        Me.mnuCourseSubjectToolReport.Size = New System.Drawing.Size(274, 22)
        Me.mnuCourseSubjectToolReport.Tag = "MNUCOURSESUBJECTTOOLREPORT"
        Me.mnuCourseSubjectToolReport.Text = "Course Subject Tool Report"
        '
        'mnuStudentOptionsReport
        '
        Me.mnuStudentOptionsReport.Name = "mnuStudentOptionsReport"
        Me.mnuStudentOptionsReport.Size = New System.Drawing.Size(274, 22)
        Me.mnuStudentOptionsReport.Tag = "MNUSTUDENTOPTIONSREPORT"
        Me.mnuStudentOptionsReport.Text = "Student Options Report"
        '
        'mnuTermlyConvertionSettingsReport
        '
        Me.mnuTermlyConvertionSettingsReport.Name = "mnuTermlyConvertionSettingsReport"
        Me.mnuTermlyConvertionSettingsReport.Size = New System.Drawing.Size(274, 22)
        Me.mnuTermlyConvertionSettingsReport.Tag = "MNUTERMLYCONVERSIONSETTINGSREPORT"
        Me.mnuTermlyConvertionSettingsReport.Text = "Termly Conversion Settings Report"
        '
        'mnuUserwiseMarkEntryAllotmentReport
        '
        Me.mnuUserwiseMarkEntryAllotmentReport.Name = "mnuUserwiseMarkEntryAllotmentReport"
        Me.mnuUserwiseMarkEntryAllotmentReport.Size = New System.Drawing.Size(274, 22)
        Me.mnuUserwiseMarkEntryAllotmentReport.Tag = "MNUUSERWISEMARKENTRYALLOTMENTREPORT"
        Me.mnuUserwiseMarkEntryAllotmentReport.Text = "Userwise Mark Entry Allotment Report"
        '
        'mnuSubSubjectReports
        '
        Me.mnuSubSubjectReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCourseSubSubjectReport, Me.mnuCourseSubSubjectToolReport, Me.mnuSubSubjectMarkEntryReport, Me.mnuSubSubjectToolMarkEntryReport, Me.mnuUserwiseSubSubjectAllotmentReport})
        Me.mnuSubSubjectReports.Name = "mnuSubSubjectReports"
        Me.mnuSubSubjectReports.Size = New System.Drawing.Size(251, 22)
        Me.mnuSubSubjectReports.Tag = "MNUSUBSUBJECTREPORTS"
        Me.mnuSubSubjectReports.Text = "Sub Subject Reports"
        '
        'mnuCourseSubSubjectReport
        '
        Me.mnuCourseSubSubjectReport.Name = "mnuCourseSubSubjectReport"
        Me.mnuCourseSubSubjectReport.Size = New System.Drawing.Size(279, 22)
        Me.mnuCourseSubSubjectReport.Tag = "MNUCOURSESUBSUBJECTREPORT"
        Me.mnuCourseSubSubjectReport.Text = "Course Sub Subject Report"
        '
        'mnuCourseSubSubjectToolReport
        '
        Me.mnuCourseSubSubjectToolReport.Name = "mnuCourseSubSubjectToolReport"
        Me.mnuCourseSubSubjectToolReport.Size = New System.Drawing.Size(279, 22)
        Me.mnuCourseSubSubjectToolReport.Tag = "MNUCOURSESUBSUBJECTTOOLREPORT"
        Me.mnuCourseSubSubjectToolReport.Text = "Course Sub Subject Tool Report"
        '
        'mnuSubSubjectMarkEntryReport
        '
        Me.mnuSubSubjectMarkEntryReport.Name = "mnuSubSubjectMarkEntryReport"
        Me.mnuSubSubjectMarkEntryReport.Size = New System.Drawing.Size(279, 22)
        Me.mnuSubSubjectMarkEntryReport.Tag = "MNUSUBSUBJECTMARKENTRYREPORT"
        Me.mnuSubSubjectMarkEntryReport.Text = "Sub Subject Mark Entry Report"
        '
        'mnuSubSubjectToolMarkEntryReport
        '
        Me.mnuSubSubjectToolMarkEntryReport.Name = "mnuSubSubjectToolMarkEntryReport"
        Me.mnuSubSubjectToolMarkEntryReport.Size = New System.Drawing.Size(279, 22)
        Me.mnuSubSubjectToolMarkEntryReport.Tag = "MNUSUBSUBJECTTOOLMARKENTRYREPORT"
        Me.mnuSubSubjectToolMarkEntryReport.Text = "Sub Subject Tool Mark Entry Report"
        '
        'mnuUserwiseSubSubjectAllotmentReport
        '
        Me.mnuUserwiseSubSubjectAllotmentReport.Name = "mnuUserwiseSubSubjectAllotmentReport"
        Me.mnuUserwiseSubSubjectAllotmentReport.Size = New System.Drawing.Size(279, 22)
        Me.mnuUserwiseSubSubjectAllotmentReport.Tag = "MNUUSERWISESUBSUBJECTALLOTMENTREPORT"
        Me.mnuUserwiseSubSubjectAllotmentReport.Text = "Userwise Sub Subject Allotment Report"
        '
        'mnuMarkEntryReports
        '
        Me.mnuMarkEntryReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAssessmentMarkEntryReport, Me.mnuCoScholasticAssessmentMarkEntryReport, Me.mnuToolMarkEntryReport, Me.mnuCriteriaMarkEntryReport, Me.mnuMarkEntryMissingReport, Me.mnuRemarksEntryReport, Me.ToolStripSeparator3, Me.mnuPeriodicalAssessmentReport, Me.mnuTermPromotionBasedReport, Me.mnuTermReportDetailed, Me.mnuOverallReport, Me.mnuYearlyOverallReport, Me.ToolStripSeparator4, Me.mnuTabulationAnalysis, Me.mnuGradeCountReport, Me.ToolStripSeparator5, Me.mnuAbsenteesReport, Me.mnuOnlineMarkEntryUploadReport, Me.OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem})
        Me.mnuMarkEntryReports.Name = "mnuMarkEntryReports"
        Me.mnuMarkEntryReports.Size = New System.Drawing.Size(251, 22)
        Me.mnuMarkEntryReports.Tag = "MNUMARKENTRYREPORT"
        Me.mnuMarkEntryReports.Text = "Mark Entry Reports"
        '
        'mnuAssessmentMarkEntryReport
        '
        Me.mnuAssessmentMarkEntryReport.Name = "mnuAssessmentMarkEntryReport"
        Me.mnuAssessmentMarkEntryReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuAssessmentMarkEntryReport.Tag = "MNUASSESSMENTMARKENTRYREPORT"
        Me.mnuAssessmentMarkEntryReport.Text = "Assessment Mark Entry Report"
        '
        'mnuCoScholasticAssessmentMarkEntryReport
        '
        Me.mnuCoScholasticAssessmentMarkEntryReport.Name = "mnuCoScholasticAssessmentMarkEntryReport"
        Me.mnuCoScholasticAssessmentMarkEntryReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuCoScholasticAssessmentMarkEntryReport.Tag = "MNUCOSCHOLASTICASSESSMENTMARKENTRYREPORT"
        Me.mnuCoScholasticAssessmentMarkEntryReport.Text = "Co-Scholastic Assessment Mark Entry Report"
        '
        'mnuToolMarkEntryReport
        '
        Me.mnuToolMarkEntryReport.Name = "mnuToolMarkEntryReport"
        Me.mnuToolMarkEntryReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuToolMarkEntryReport.Tag = "MNUTOOLMARKENTRYREPORT"
        Me.mnuToolMarkEntryReport.Text = "Tool Mark Entry Report"
        '
        'mnuCriteriaMarkEntryReport
        '
        Me.mnuCriteriaMarkEntryReport.Name = "mnuCriteriaMarkEntryReport"
        Me.mnuCriteriaMarkEntryReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuCriteriaMarkEntryReport.Tag = "MNUCRITERIAMARKENTRYREPORT"
        Me.mnuCriteriaMarkEntryReport.Text = "Criteria Mark Entry Report"
        '
        'mnuMarkEntryMissingReport
        '
        Me.mnuMarkEntryMissingReport.Name = "mnuMarkEntryMissingReport"
        Me.mnuMarkEntryMissingReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuMarkEntryMissingReport.Tag = "MNUMARKENTRYMISSINGREPORT"
        Me.mnuMarkEntryMissingReport.Text = "Mark Entry Missing Report"
        '
        'mnuRemarksEntryReport
        '
        Me.mnuRemarksEntryReport.Name = "mnuRemarksEntryReport"
        Me.mnuRemarksEntryReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuRemarksEntryReport.Tag = "MNUREMARKSENTRYREPORT"
        Me.mnuRemarksEntryReport.Text = "Remarks Entry Report"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(319, 6)
        Me.ToolStripSeparator3.Tag = "Separator"
        '
        'mnuPeriodicalAssessmentReport
        '
        Me.mnuPeriodicalAssessmentReport.Name = "mnuPeriodicalAssessmentReport"
        Me.mnuPeriodicalAssessmentReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuPeriodicalAssessmentReport.Tag = "MNUPERIODICASSESSMENTREPORT"
        Me.mnuPeriodicalAssessmentReport.Text = "Periodic Assessment Report"
        '
        'mnuTermPromotionBasedReport
        '
        Me.mnuTermPromotionBasedReport.Name = "mnuTermPromotionBasedReport"
        Me.mnuTermPromotionBasedReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuTermPromotionBasedReport.Tag = "MNUTERMREPORTPROMOTIONBASED"
        Me.mnuTermPromotionBasedReport.Text = "Term Report - Promotion Based"
        '
        'mnuTermReportDetailed
        '
        Me.mnuTermReportDetailed.Name = "mnuTermReportDetailed"
        Me.mnuTermReportDetailed.Size = New System.Drawing.Size(322, 22)
        Me.mnuTermReportDetailed.Tag = "MNUTERMREPORTDETAILED"
        Me.mnuTermReportDetailed.Text = "Term Report - Detailed"
        '
        'mnuOverallReport
        '
        Me.mnuOverallReport.Name = "mnuOverallReport"
        Me.mnuOverallReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuOverallReport.Tag = "MNUOVERALLREPORT"
        Me.mnuOverallReport.Text = "Overall Report"
        '
        'mnuYearlyOverallReport
        '
        Me.mnuYearlyOverallReport.Name = "mnuYearlyOverallReport"
        Me.mnuYearlyOverallReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuYearlyOverallReport.Tag = "MNUYEARLYOVERALLREPORT"
        Me.mnuYearlyOverallReport.Text = "Yearly Overall Report"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(319, 6)
        Me.ToolStripSeparator4.Tag = "Separator"
        '
        'mnuTabulationAnalysis
        '
        Me.mnuTabulationAnalysis.Name = "mnuTabulationAnalysis"
        Me.mnuTabulationAnalysis.Size = New System.Drawing.Size(322, 22)
        Me.mnuTabulationAnalysis.Tag = "MNUTABULATIONANALYSIS"
        Me.mnuTabulationAnalysis.Text = "Tabulation Analysis"
        '
        'mnuGradeCountReport
        '
        Me.mnuGradeCountReport.Name = "mnuGradeCountReport"
        Me.mnuGradeCountReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuGradeCountReport.Tag = "MNUGRADECOUNTREPORT"
        Me.mnuGradeCountReport.Text = "Grade Count Report"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(319, 6)
        '
        'mnuAbsenteesReport
        '
        Me.mnuAbsenteesReport.Name = "mnuAbsenteesReport"
        Me.mnuAbsenteesReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuAbsenteesReport.Tag = "MNUABSENTEESREPORT"
        Me.mnuAbsenteesReport.Text = "Absentees Report"
        '
        'mnuOnlineMarkEntryUploadReport
        '
        Me.mnuOnlineMarkEntryUploadReport.Name = "mnuOnlineMarkEntryUploadReport"
        Me.mnuOnlineMarkEntryUploadReport.Size = New System.Drawing.Size(322, 22)
        Me.mnuOnlineMarkEntryUploadReport.Tag = "MNUONLINEMARKENTRYUPLOADREPORT"
        Me.mnuOnlineMarkEntryUploadReport.Text = "Online Mark Entry Upload -  Report"
        '
        'OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem
        '
        Me.OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem.Name = "OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem"
        Me.OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem.Size = New System.Drawing.Size(322, 22)
        Me.OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem.Text = "Online Mark Entry Upload Report(eSS Connect)"
        '
        'mnuReportCards
        '
        Me.mnuReportCards.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAssessmentReportCard, Me.mnuPeriodicAssessmentReportCard, Me.mnuTermReportCard, Me.mnuTermReportCardMultiple, Me.mnuFinalReportCard, Me.mnuFinalReportCardExactFormat, Me.mnuCoScholasticReportCard})
        Me.mnuReportCards.Name = "mnuReportCards"
        Me.mnuReportCards.Size = New System.Drawing.Size(251, 22)
        Me.mnuReportCards.Tag = "MNUREPORTCARDS"
        Me.mnuReportCards.Text = "Report Cards"
        '
        'mnuAssessmentReportCard
        '
        Me.mnuAssessmentReportCard.Name = "mnuAssessmentReportCard"
        Me.mnuAssessmentReportCard.Size = New System.Drawing.Size(248, 22)
        Me.mnuAssessmentReportCard.Tag = "MNUASSESSMENTREPORTCARD"
        Me.mnuAssessmentReportCard.Text = "Assessment Report Card"
        '
        'mnuPeriodicAssessmentReportCard
        '
        Me.mnuPeriodicAssessmentReportCard.Name = "mnuPeriodicAssessmentReportCard"
        Me.mnuPeriodicAssessmentReportCard.Size = New System.Drawing.Size(248, 22)
        Me.mnuPeriodicAssessmentReportCard.Tag = "MNUPERIODICASSESSMENTREPORTCARD"
        Me.mnuPeriodicAssessmentReportCard.Text = "Periodic Assessment Report Card"
        '
        'mnuTermReportCard
        '
        Me.mnuTermReportCard.Name = "mnuTermReportCard"
        Me.mnuTermReportCard.Size = New System.Drawing.Size(248, 22)
        Me.mnuTermReportCard.Tag = "MNUTERMREPORTCARD"
        Me.mnuTermReportCard.Text = "Term Report Card"
        '
        'mnuFinalReportCard
        '
        Me.mnuFinalReportCard.Name = "mnuFinalReportCard"
        Me.mnuFinalReportCard.Size = New System.Drawing.Size(248, 22)
        Me.mnuFinalReportCard.Tag = "MNUFINALREPORTCARD"
        Me.mnuFinalReportCard.Text = "Final Report Card"
        '
        'mnuFinalReportCardExactFormat
        '
        Me.mnuFinalReportCardExactFormat.Name = "mnuFinalReportCardExactFormat"
        Me.mnuFinalReportCardExactFormat.Size = New System.Drawing.Size(248, 22)
        Me.mnuFinalReportCardExactFormat.Tag = "MNUFINALREPORTCARDEXACTFORMAT"
        Me.mnuFinalReportCardExactFormat.Text = "Final Report Card - Exact Format"
        '
        'mnuCoScholasticReportCard
        '
        Me.mnuCoScholasticReportCard.Name = "mnuCoScholasticReportCard"
        Me.mnuCoScholasticReportCard.Size = New System.Drawing.Size(248, 22)
        Me.mnuCoScholasticReportCard.Tag = "MNUCOSCHOLASTICREPORTCARD"
        Me.mnuCoScholasticReportCard.Text = "Co-Scholastic Report Card"
        '
        'mnuGraphs
        '
        Me.mnuGraphs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDivisionWiseAnalysisGraph, Me.mnuStudentWiseAnalysisGraph, Me.mnuStaffPerformanceGraph, Me.mnuStudentPerformanceGraph, Me.mnuHistoryGraph})
        Me.mnuGraphs.Name = "mnuGraphs"
        Me.mnuGraphs.Size = New System.Drawing.Size(251, 22)
        Me.mnuGraphs.Tag = "MNUGRAPHS"
        Me.mnuGraphs.Text = "Graphs"
        '
        'mnuDivisionWiseAnalysisGraph
        '
        Me.mnuDivisionWiseAnalysisGraph.Name = "mnuDivisionWiseAnalysisGraph"
        Me.mnuDivisionWiseAnalysisGraph.Size = New System.Drawing.Size(223, 22)
        Me.mnuDivisionWiseAnalysisGraph.Tag = "MNUDIVISIONWISEANALYSISGRAPH"
        Me.mnuDivisionWiseAnalysisGraph.Text = "Division wise Analysis Graph"
        '
        'mnuStudentWiseAnalysisGraph
        '
        Me.mnuStudentWiseAnalysisGraph.Name = "mnuStudentWiseAnalysisGraph"
        Me.mnuStudentWiseAnalysisGraph.Size = New System.Drawing.Size(223, 22)
        Me.mnuStudentWiseAnalysisGraph.Tag = "MNUSTUDENTWISEANALYSISGRAPH"
        Me.mnuStudentWiseAnalysisGraph.Text = "Student wise Analysis Graph"
        '
        'mnuStaffPerformanceGraph
        '
        Me.mnuStaffPerformanceGraph.Name = "mnuStaffPerformanceGraph"
        Me.mnuStaffPerformanceGraph.Size = New System.Drawing.Size(223, 22)
        Me.mnuStaffPerformanceGraph.Tag = "MNUSTAFFPERFORMANCEGRAPH"
        Me.mnuStaffPerformanceGraph.Text = "Staff Performance Graph"
        '
        'mnuStudentPerformanceGraph
        '
        Me.mnuStudentPerformanceGraph.Name = "mnuStudentPerformanceGraph"
        Me.mnuStudentPerformanceGraph.Size = New System.Drawing.Size(223, 22)
        Me.mnuStudentPerformanceGraph.Tag = "MNUSTUDENTPERFORMANCEGRAPH"
        Me.mnuStudentPerformanceGraph.Text = "Student Performance Graph"
        '
        'mnuHistoryGraph
        '
        Me.mnuHistoryGraph.Name = "mnuHistoryGraph"
        Me.mnuHistoryGraph.Size = New System.Drawing.Size(223, 22)
        Me.mnuHistoryGraph.Tag = "MNUHISTORYGRAPH"
        Me.mnuHistoryGraph.Text = "History Graph"
        '
        'mnuGenerateStudentDetailsToolStripMenuItem
        '
        Me.mnuGenerateStudentDetailsToolStripMenuItem.Name = "mnuGenerateStudentDetailsToolStripMenuItem"
        Me.mnuGenerateStudentDetailsToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.mnuGenerateStudentDetailsToolStripMenuItem.Tag = "MNUGENERATESTUDENTDETAILS"
        Me.mnuGenerateStudentDetailsToolStripMenuItem.Text = "Generate Student Details"
        '
        'mnuCBSEExcelUploadSheetClassX
        '
        Me.mnuCBSEExcelUploadSheetClassX.Name = "mnuCBSEExcelUploadSheetClassX"
        Me.mnuCBSEExcelUploadSheetClassX.Size = New System.Drawing.Size(251, 22)
        Me.mnuCBSEExcelUploadSheetClassX.Tag = "MNUCBSEEXCELUPLOADSHEETCLASSX"
        Me.mnuCBSEExcelUploadSheetClassX.Text = "CBSE Excel Upload Sheet - Class X"
        '
        'mnuPromotionList
        '
        Me.mnuPromotionList.Name = "mnuPromotionList"
        Me.mnuPromotionList.Size = New System.Drawing.Size(251, 22)
        Me.mnuPromotionList.Tag = "MNUPROMOTIONLIST"
        Me.mnuPromotionList.Text = "Promotion List"
        '
        'mnuMasters
        '
        Me.mnuMasters.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAssessmentType, Me.mnuAssessment, Me.mnuAssessmentTool, Me.mnuAssessmentCriteria, Me.mnuGradingScale, Me.mnuGrade, Me.mnuSubject, Me.mnuRemarks, Me.mnuPeriodicAssessmentGroup})
        Me.mnuMasters.Image = CType(resources.GetObject("mnuMasters.Image"), System.Drawing.Image)
        Me.mnuMasters.Name = "mnuMasters"
        Me.mnuMasters.Size = New System.Drawing.Size(76, 20)
        Me.mnuMasters.Tag = "MNUMASTERS"
        Me.mnuMasters.Text = "Masters"
        '
        'mnuAssessmentType
        '
        Me.mnuAssessmentType.Name = "mnuAssessmentType"
        Me.mnuAssessmentType.Size = New System.Drawing.Size(218, 22)
        Me.mnuAssessmentType.Tag = "MNUASSESSMENTTYPE"
        Me.mnuAssessmentType.Text = "Assessment Type"
        '
        'mnuAssessment
        '
        Me.mnuAssessment.Name = "mnuAssessment"
        Me.mnuAssessment.Size = New System.Drawing.Size(218, 22)
        Me.mnuAssessment.Tag = "MNUASSESSMENT"
        Me.mnuAssessment.Text = "Assessment "
        '
        'mnuAssessmentTool
        '
        Me.mnuAssessmentTool.Name = "mnuAssessmentTool"
        Me.mnuAssessmentTool.Size = New System.Drawing.Size(218, 22)
        Me.mnuAssessmentTool.Tag = "MNUASSESSMENTTOOL"
        Me.mnuAssessmentTool.Text = "Assessment Tool"
        '
        'mnuAssessmentCriteria
        '
        Me.mnuAssessmentCriteria.Name = "mnuAssessmentCriteria"
        Me.mnuAssessmentCriteria.Size = New System.Drawing.Size(218, 22)
        Me.mnuAssessmentCriteria.Tag = "MNUASSESSMENTCRITERIA"
        Me.mnuAssessmentCriteria.Text = "Assessment Criteria"
        '
        'mnuGradingScale
        '
        Me.mnuGradingScale.Name = "mnuGradingScale"
        Me.mnuGradingScale.Size = New System.Drawing.Size(218, 22)
        Me.mnuGradingScale.Tag = "MNUGRADINGSCALE"
        Me.mnuGradingScale.Text = "Grading Scale"
        '
        'mnuGrade
        '
        Me.mnuGrade.Name = "mnuGrade"
        Me.mnuGrade.Size = New System.Drawing.Size(218, 22)
        Me.mnuGrade.Tag = "MNUGRADE"
        Me.mnuGrade.Text = "Grade"
        '
        'mnuSubject
        '
        Me.mnuSubject.Name = "mnuSubject"
        Me.mnuSubject.Size = New System.Drawing.Size(218, 22)
        Me.mnuSubject.Tag = "MNUSUBJECT"
        Me.mnuSubject.Text = "Subject"
        '
        'mnuRemarks
        '
        Me.mnuRemarks.Name = "mnuRemarks"
        Me.mnuRemarks.Size = New System.Drawing.Size(218, 22)
        Me.mnuRemarks.Tag = "MNUREMARKS"
        Me.mnuRemarks.Text = "Remarks"
        '
        'mnuPeriodicAssessmentGroup
        '
        Me.mnuPeriodicAssessmentGroup.Name = "mnuPeriodicAssessmentGroup"
        Me.mnuPeriodicAssessmentGroup.Size = New System.Drawing.Size(218, 22)
        Me.mnuPeriodicAssessmentGroup.Tag = "MNUPERIODICASSESSMENTGROUP"
        Me.mnuPeriodicAssessmentGroup.Text = "Periodic Assessment Group"
        '
        'mnuSettings
        '
        Me.mnuSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCoursePart, Me.mnuCourseSubject, Me.mnuCourseSubjectAssessmentType, Me.mnuSetAssessmentTypeOrder, Me.mnuCourseSubjectAssessment, Me.mnuSetAssessmentOrder, Me.mnuSubSubjectSettings, Me.mnuCourseSubjectTool, Me.mnuCourseSubjectCriteria, Me.mnuSetStudentOptional, Me.mnuPeriodicAssessmentConvertionSettings, Me.mnuTermlyConvertionSettings, Me.mnuCoursePromotionSettings})
        Me.mnuSettings.Image = CType(resources.GetObject("mnuSettings.Image"), System.Drawing.Image)
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(77, 20)
        Me.mnuSettings.Tag = "MNUSETTINGS"
        Me.mnuSettings.Text = "Settings"
        '
        'mnuCoursePart
        '
        Me.mnuCoursePart.Name = "mnuCoursePart"
        Me.mnuCoursePart.Size = New System.Drawing.Size(290, 22)
        Me.mnuCoursePart.Tag = "MNUCOURSEPART"
        Me.mnuCoursePart.Text = "Course Part"
        '
        'mnuCourseSubject
        '
        Me.mnuCourseSubject.Name = "mnuCourseSubject"
        Me.mnuCourseSubject.Size = New System.Drawing.Size(290, 22)
        Me.mnuCourseSubject.Tag = "MNUCOURSESUBJECT"
        Me.mnuCourseSubject.Text = "Course Subject"
        '
        'mnuCourseSubjectAssessmentType
        '
        Me.mnuCourseSubjectAssessmentType.Name = "mnuCourseSubjectAssessmentType"
        Me.mnuCourseSubjectAssessmentType.Size = New System.Drawing.Size(290, 22)
        Me.mnuCourseSubjectAssessmentType.Tag = "MNUCOURSESUBJECTASSESSMENTTYPE"
        Me.mnuCourseSubjectAssessmentType.Text = "Course Subject Assessment Type"
        '
        'mnuSetAssessmentTypeOrder
        '
        Me.mnuSetAssessmentTypeOrder.Name = "mnuSetAssessmentTypeOrder"
        Me.mnuSetAssessmentTypeOrder.Size = New System.Drawing.Size(290, 22)
        Me.mnuSetAssessmentTypeOrder.Tag = "MNUSETASSESSMENTTYPEORDER"
        Me.mnuSetAssessmentTypeOrder.Text = "Set Assessment Type Order"
        '
        'mnuCourseSubjectAssessment
        '
        Me.mnuCourseSubjectAssessment.Name = "mnuCourseSubjectAssessment"
        Me.mnuCourseSubjectAssessment.Size = New System.Drawing.Size(290, 22)
        Me.mnuCourseSubjectAssessment.Tag = "MNUCOURSESUBJECTASSESSMENT"
        Me.mnuCourseSubjectAssessment.Text = "Course Subject Assessment"
        '
        'mnuSetAssessmentOrder
        '
        Me.mnuSetAssessmentOrder.Name = "mnuSetAssessmentOrder"
        Me.mnuSetAssessmentOrder.Size = New System.Drawing.Size(290, 22)
        Me.mnuSetAssessmentOrder.Tag = "MNUSETASSESSMENTORDER"
        Me.mnuSetAssessmentOrder.Text = "Set Assessment Order"
        '
        'mnuSubSubjectSettings
        '
        Me.mnuSubSubjectSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCourseSubSubject, Me.mnuSetSubSubjectOrder, Me.mnuCourseSubSubjectTool})
        Me.mnuSubSubjectSettings.Name = "mnuSubSubjectSettings"
        Me.mnuSubSubjectSettings.Size = New System.Drawing.Size(290, 22)
        Me.mnuSubSubjectSettings.Tag = "MNUSUBSUBJECTSETTINGS"
        Me.mnuSubSubjectSettings.Text = "Sub Subject Settings"
        '
        'mnuCourseSubSubject
        '
        Me.mnuCourseSubSubject.Name = "mnuCourseSubSubject"
        Me.mnuCourseSubSubject.Size = New System.Drawing.Size(203, 22)
        Me.mnuCourseSubSubject.Tag = "MNUCOURSESUBSUBJECT"
        Me.mnuCourseSubSubject.Text = "Course Sub Subject"
        '
        'mnuSetSubSubjectOrder
        '
        Me.mnuSetSubSubjectOrder.Name = "mnuSetSubSubjectOrder"
        Me.mnuSetSubSubjectOrder.Size = New System.Drawing.Size(203, 22)
        Me.mnuSetSubSubjectOrder.Tag = "MNUSETSUBSUBJECTORDER"
        Me.mnuSetSubSubjectOrder.Text = "Set Sub Subject Order"
        '
        'mnuCourseSubSubjectTool
        '
        Me.mnuCourseSubSubjectTool.Name = "mnuCourseSubSubjectTool"
        Me.mnuCourseSubSubjectTool.Size = New System.Drawing.Size(203, 22)
        Me.mnuCourseSubSubjectTool.Tag = "MNUCOURSESUBSUBJECTTOOL"
        Me.mnuCourseSubSubjectTool.Text = "Course Sub Subject Tool"
        '
        'mnuCourseSubjectTool
        '
        Me.mnuCourseSubjectTool.Name = "mnuCourseSubjectTool"
        Me.mnuCourseSubjectTool.Size = New System.Drawing.Size(290, 22)
        Me.mnuCourseSubjectTool.Tag = "MNUCOURSESUBJECTTOOL"
        Me.mnuCourseSubjectTool.Text = "Course Subject Tool"
        '
        'mnuCourseSubjectCriteria
        '
        Me.mnuCourseSubjectCriteria.Name = "mnuCourseSubjectCriteria"
        Me.mnuCourseSubjectCriteria.Size = New System.Drawing.Size(290, 22)
        Me.mnuCourseSubjectCriteria.Tag = "MNUCOURSESUBJECTCRITERIA"
        Me.mnuCourseSubjectCriteria.Text = "Course Subject Criteria"
        '
        'mnuSetStudentOptional
        '
        Me.mnuSetStudentOptional.Name = "mnuSetStudentOptional"
        Me.mnuSetStudentOptional.Size = New System.Drawing.Size(290, 22)
        Me.mnuSetStudentOptional.Tag = "MNUSETSTUDENTOPTIONAL"
        Me.mnuSetStudentOptional.Text = "Set Student Optional"
        '
        'mnuPeriodicAssessmentConvertionSettings
        '
        Me.mnuPeriodicAssessmentConvertionSettings.Name = "mnuPeriodicAssessmentConvertionSettings"
        Me.mnuPeriodicAssessmentConvertionSettings.Size = New System.Drawing.Size(290, 22)
        Me.mnuPeriodicAssessmentConvertionSettings.Tag = "MNUPERIODICASSESSMENTCONVERSIONSETTINGS"
        Me.mnuPeriodicAssessmentConvertionSettings.Text = "Periodic Assessment Conversion Settings"
        '
        'mnuTermlyConvertionSettings
        '
        Me.mnuTermlyConvertionSettings.Name = "mnuTermlyConvertionSettings"
        Me.mnuTermlyConvertionSettings.Size = New System.Drawing.Size(290, 22)
        Me.mnuTermlyConvertionSettings.Tag = "MNUTERMLYCONVERSIONSETTINGS"
        Me.mnuTermlyConvertionSettings.Text = "Termly Conversion Settings"
        '
        'mnuCoursePromotionSettings
        '
        Me.mnuCoursePromotionSettings.Name = "mnuCoursePromotionSettings"
        Me.mnuCoursePromotionSettings.Size = New System.Drawing.Size(290, 22)
        Me.mnuCoursePromotionSettings.Tag = "MNUCOURSEPROMOTIONSETTINGS"
        Me.mnuCoursePromotionSettings.Text = "Course Promotion Settings"
        '
        'mnuWebConnectivity
        '
        Me.mnuWebConnectivity.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUploadToWeb})
        Me.mnuWebConnectivity.Image = CType(resources.GetObject("mnuWebConnectivity.Image"), System.Drawing.Image)
        Me.mnuWebConnectivity.Name = "mnuWebConnectivity"
        Me.mnuWebConnectivity.Size = New System.Drawing.Size(129, 20)
        Me.mnuWebConnectivity.Text = "Web Connectivity"
        '
        'mnuUploadToWeb
        '
        Me.mnuUploadToWeb.Name = "mnuUploadToWeb"
        Me.mnuUploadToWeb.Size = New System.Drawing.Size(209, 22)
        Me.mnuUploadToWeb.Text = "Upload Mark Sheet to eSS"
        '
        'mnuSystemAdmin
        '
        Me.mnuSystemAdmin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSystemSettings, Me.mnuMarkEntryControlSystem, Me.mnuMarkEntryUpload, Me.mnuMarkEntryImport, Me.mnuDeleteStudentFromRALLEREL, Me.mnuUserPower, Me.mnuNewTabulationMethod})
        Me.mnuSystemAdmin.Image = CType(resources.GetObject("mnuSystemAdmin.Image"), System.Drawing.Image)
        Me.mnuSystemAdmin.Name = "mnuSystemAdmin"
        Me.mnuSystemAdmin.Size = New System.Drawing.Size(112, 20)
        Me.mnuSystemAdmin.Text = "System Admin"
        '
        'mnuSystemSettings
        '
        Me.mnuSystemSettings.Name = "mnuSystemSettings"
        Me.mnuSystemSettings.Size = New System.Drawing.Size(245, 22)
        Me.mnuSystemSettings.Text = "System Settings"
        '
        'mnuMarkEntryControlSystem
        '
        Me.mnuMarkEntryControlSystem.Name = "mnuMarkEntryControlSystem"
        Me.mnuMarkEntryControlSystem.Size = New System.Drawing.Size(245, 22)
        Me.mnuMarkEntryControlSystem.Text = "Mark Entry Control System"
        '
        'mnuMarkEntryUpload
        '
        Me.mnuMarkEntryUpload.Name = "mnuMarkEntryUpload"
        Me.mnuMarkEntryUpload.Size = New System.Drawing.Size(245, 22)
        Me.mnuMarkEntryUpload.Text = "Online Mark Entry Upload"
        '
        'mnuMarkEntryImport
        '
        Me.mnuMarkEntryImport.Name = "mnuMarkEntryImport"
        Me.mnuMarkEntryImport.Size = New System.Drawing.Size(245, 22)
        Me.mnuMarkEntryImport.Text = "Online Mark Entry Import"
        '
        'mnuDeleteStudentFromRALLEREL
        '
        Me.mnuDeleteStudentFromRALLEREL.Name = "mnuDeleteStudentFromRALLEREL"
        Me.mnuDeleteStudentFromRALLEREL.Size = New System.Drawing.Size(245, 22)
        Me.mnuDeleteStudentFromRALLEREL.Text = "Delete Student From RALLEREL"
        '
        'mnuUserPower
        '
        Me.mnuUserPower.Name = "mnuUserPower"
        Me.mnuUserPower.Size = New System.Drawing.Size(245, 22)
        Me.mnuUserPower.Text = "User Power"
        '
        'mnuNewTabulationMethod
        '
        Me.mnuNewTabulationMethod.Name = "mnuNewTabulationMethod"
        Me.mnuNewTabulationMethod.Size = New System.Drawing.Size(245, 22)
        Me.mnuNewTabulationMethod.Text = "Set Tabulation to 2019-20 Model"
        '
        'mnuUtilities
        '
        Me.mnuUtilities.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPatch})
        Me.mnuUtilities.Image = CType(resources.GetObject("mnuUtilities.Image"), System.Drawing.Image)
        Me.mnuUtilities.Name = "mnuUtilities"
        Me.mnuUtilities.Size = New System.Drawing.Size(74, 20)
        Me.mnuUtilities.Text = "Utilities"
        '
        'mnuPatch
        '
        Me.mnuPatch.Name = "mnuPatch"
        Me.mnuPatch.Size = New System.Drawing.Size(104, 22)
        Me.mnuPatch.Text = "Patch"
        '
        'mnuExit
        '
        Me.mnuExit.Image = CType(resources.GetObject("mnuExit.Image"), System.Drawing.Image)
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(53, 20)
        Me.mnuExit.Text = "Exit"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 409)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(632, 22)
        Me.WebBrowser1.TabIndex = 13
        Me.WebBrowser1.Url = New System.Uri("", System.UriKind.Relative)
        Me.WebBrowser1.WebBrowserShortcutsEnabled = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 3600000
        '
        'mnuTermReportCardMultiple
        '
        Me.mnuTermReportCardMultiple.Name = "mnuTermReportCardMultiple"
        Me.mnuTermReportCardMultiple.Size = New System.Drawing.Size(248, 22)
        Me.mnuTermReportCardMultiple.Tag = "MNUREPORTCARDMULTIPLE"
        Me.mnuTermReportCardMultiple.Text = "Term Report Card - Multiple"
        '
        'MainMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.staMain)
        Me.Controls.Add(Me.Menu1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IsMdiContainer = True
        Me.Name = "MainMenu"
        Me.Text = "RALLEREL"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.staMain.ResumeLayout(False)
        Me.staMain.PerformLayout()
        Me.Menu1.ResumeLayout(False)
        Me.Menu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
