<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtLogoLeft As System.Windows.Forms.TextBox
    Friend WithEvents txtLogoTop As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtLogoWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtLogoHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents grpLogoSettings As System.Windows.Forms.GroupBox
    Friend WithEvents txtPhotoLeft As System.Windows.Forms.TextBox
    Friend WithEvents txtPhotoTop As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAsPerProportion As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents rdbStudentPhotoWidth As System.Windows.Forms.RadioButton
    Friend WithEvents rdbManualHW As System.Windows.Forms.RadioButton
    Friend WithEvents txtPhotoWidth As System.Windows.Forms.TextBox
    Friend WithEvents chkPrinciSignature As System.Windows.Forms.CheckBox
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents rdbStudentPhotoHeight As System.Windows.Forms.RadioButton
    Friend WithEvents btnSelStudents As System.Windows.Forms.Button
    Friend WithEvents txtStudent As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboPeriodicalAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents course As System.Windows.Forms.Label
    Friend WithEvents txtPhotoHeightWidth As System.Windows.Forms.TextBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCbseLogoWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtCbseLogoHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents chkSchoolName As System.Windows.Forms.CheckBox
    Friend WithEvents chkLogo As System.Windows.Forms.CheckBox
    Friend WithEvents txtCbseLogoLeft As System.Windows.Forms.TextBox
    Friend WithEvents txtCbseLogoTop As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents chkCBSELogo As System.Windows.Forms.CheckBox
    Friend WithEvents grpCbseLogo As System.Windows.Forms.GroupBox
    Friend WithEvents chkGraph As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLogoPlaceHolder As System.Windows.Forms.TextBox
    Friend WithEvents chkShowOnlyGrade As System.Windows.Forms.CheckBox
    Friend WithEvents chkStudentPhoto As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents chkRemarks As System.Windows.Forms.CheckBox
    Friend WithEvents grpGraphSettings As System.Windows.Forms.GroupBox
    Friend WithEvents rdbColor As System.Windows.Forms.RadioButton
    Friend WithEvents rdbPattern As System.Windows.Forms.RadioButton
    Friend WithEvents txtGraphHeightPholder As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtGraphHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtGraphWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtGraphLeft As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents grpPhotoSettings As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPhotoHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblManuaelWidth As System.Windows.Forms.Label
    Friend WithEvents lblManualHeight As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chkAddress As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSeperatePass As System.Windows.Forms.CheckBox
    Friend WithEvents rdbPtOrNbOrSe As System.Windows.Forms.RadioButton
    Friend WithEvents rdbPtAndNbAndSe As System.Windows.Forms.RadioButton
    Friend WithEvents rdbPtAndNbOrSe As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowCo_Scholastic_Subjects As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cbocoScholasticTerm As System.Windows.Forms.ComboBox
    Friend WithEvents btnUpload As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbPerformanceGraph As System.Windows.Forms.RadioButton
    Friend WithEvents rdbComaprisonGraph As System.Windows.Forms.RadioButton
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents chkShowRank As System.Windows.Forms.CheckBox
    Friend WithEvents lblStudCount As System.Windows.Forms.Label
    Friend WithEvents lblProgressPercentage As System.Windows.Forms.Label
    Friend WithEvents pgbTermRC As System.Windows.Forms.ProgressBar
    Friend WithEvents btnDefaultValues As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTrackBarValue As System.Windows.Forms.Label
    Friend WithEvents trackBar As System.Windows.Forms.TrackBar
    Friend WithEvents rdbDivisionwiseRank As System.Windows.Forms.RadioButton
    Friend WithEvents rdbCourseWiseRank As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowPercentileRank As System.Windows.Forms.CheckBox
    Friend WithEvents rdbPPTandMAorPForSE As System.Windows.Forms.RadioButton
    Friend WithEvents rdbPPTorMAorPForSE As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowMarkOnly As System.Windows.Forms.CheckBox
    Friend WithEvents txtRemarksHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents chkClassTeacherSignature As CheckBox
End Class
