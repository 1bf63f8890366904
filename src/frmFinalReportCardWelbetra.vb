' Holds the report card form's designer-declared controls and its class-level state: an OLE DB
' command and query strings, image and signature paths, address lines, per-term totals and
' percentages, many DataTables, and Excel interop handles. Every field lives as long as the form
' instance, so values set during one run persist into the next unless reset. The constructor
' builds the controls through InitializeComponent, and Dispose releases the designer component
' container before the base form cleans up.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Printing
Imports System.Drawing.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only when disposing is True, meaning an explicit Dispose
            ' call rather than finalization, and only if the designer created a container, since
            ' components can be Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form always releases its window handle and controls,
            ' even if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls through Handles clauses, and Friend exposes
    ''' them to other code in the same assembly.
    ''' </summary>
    Friend WithEvents txtPhotoHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblManuaelWidth As System.Windows.Forms.Label
    Friend WithEvents lblManualHeight As System.Windows.Forms.Label
    Friend WithEvents txtPhotoLeft As System.Windows.Forms.TextBox
    Friend WithEvents txtPhotoTop As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAsPerProportion As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents rdbManualHW As System.Windows.Forms.RadioButton
    Friend WithEvents grpLogoSettings As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLogoWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtLogoHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtLogoLeft As System.Windows.Forms.TextBox
    Friend WithEvents txtLogoTop As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkAddress As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowGrandTotal As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrinciSignature As System.Windows.Forms.CheckBox
    Friend WithEvents btnSelStudents As System.Windows.Forms.Button
    Friend WithEvents txtStudent As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents course As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnUpload As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents lblStudCount As System.Windows.Forms.Label
    Friend WithEvents lblProgressPercentage As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents pgbTermRC As System.Windows.Forms.ProgressBar
    Friend WithEvents chkShowPercentileRank As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPromotionGrade As System.Windows.Forms.CheckBox
    Friend WithEvents rbnOverall As System.Windows.Forms.RadioButton
    Friend WithEvents chkGradeOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowMarkOnly As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtRemarksHeight As System.Windows.Forms.TextBox
    Friend WithEvents chkClassTeacherSignature As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Declared without New, so the command and the strings below are Nothing until assigned.
    ''' </summary>
    Dim cmd As OleDb.OleDbCommand
    Dim strQry, strSelStudCont As String
    Dim dbStudentstr As String
    Dim CbscLogoPath As String
    Dim schoolLogoPath As String
    Dim studentPhotoPath As String
    Dim signaturePath As String
    Dim classTeacherSignaturePath As String
    ''' <summary>
    ''' Address lines and display strings start as Nothing, which VB string comparison treats as
    ''' equal to an empty string.
    ''' </summary>
    Dim address1, address2, address3, address4, showDate, abValue As String
    Dim schoolMinPer As Integer

    ''' <summary>
    ''' Both flags start False; because they are fields, a True value left from an earlier run stays
    ''' until reset.
    ''' </summary>
    Dim noData As Boolean = False
    Dim noDataGradeOnly As Boolean = False

    Dim promotionalSubjectCount As Integer
    Dim studentCountTerm1, studentCountTerm2 As Integer
    ''' <summary>
    ''' Decimal accumulators start at 0, so any running total keeps growing across runs unless it is
    ''' zeroed before each student or report.
    ''' </summary>
    Dim hfTotal, annualTotal, term1Total, term2Total As Decimal
    Dim internalTotalTerm1, internalTotalTerm2 As Decimal
    Dim terminalTotalTerm1, terminalTotalTerm2 As Decimal
    Dim termTotal As Decimal
    ''' <summary>
    ''' Defaults differ on purpose: course confirmation starts False while the single-term display
    ''' starts True.
    ''' </summary>
    Dim confirmCourse9Or10 As Boolean = False
    Dim showSingleTermFor9And10 As Boolean = True
    Dim showRemarks As String
    Dim gradeValue_Scholastic, term1grandgrade_CourseConfirm As String
    Dim grandTermPer, grandTerm1Per, grandTerm2Per As Decimal
    ''' <summary>
    ''' Initialized to empty strings rather than Nothing, so string operations on them do not need a
    ''' null check.
    ''' </summary>
    Dim term1GrandGrade As String = ""
    Dim term2GrandGrade As String = ""
    Dim gradeValue_Co_Scholastic As String
    Dim internalFullName As String = ""
    ''' <summary>
    ''' These counters start at 1, unlike xRow, xRowRight and xRowLeft, which default to 0; Excel's
    ''' worksheet rows are numbered from 1.
    ''' </summary>
    Dim xChartRowTerm1 As Long = 1
    Dim xChartRowTerm2 As Long = 1

    Dim minPer As Integer

    ''' <summary>
    ''' Each DataTable is created empty when the form is constructed, so none is Nothing before
    ''' first use. Rows and columns added in one run remain until the table is cleared or replaced.
    ''' </summary>
    Dim dtSubjects As New DataTable
    Dim dtSubjectAdditional As New DataTable
    Dim dtAllSubjects As New DataTable
    Dim dtAssessments As New DataTable
    Dim dtAssessmentsAdditional As New DataTable
    Dim dtStudentPersonalDetails As New DataTable
    Dim dtStudentOptionDetails As New DataTable
    Dim dtStudentMarkDetails As New DataTable
    Dim dtGradeDetails_Scholastic As New DataTable
    Dim dtGradeType_Scholastic As New DataTable
    Dim dtGradeDetails_Co_Scholastic As New DataTable
    Dim dtGradeType_Co_scholastic As New DataTable
    Dim dtRemarks As New DataTable
    Dim dtRankTerm1 As New DataTable
    Dim dtRankTerm2 As New DataTable
    Dim dtClassTeacher As New DataTable
    Dim dtGraphValuesTerm1 As New DataTable
    Dim dtGraphValuesTerm2 As New DataTable
    Dim dtGraphTerm1 As New DataTable
    Dim dtGraphTerm2 As New DataTable
    Dim dtGrade As New DataTable
    Dim dtPart2Subjects As New DataTable
    Dim dtPart2TrialMarks As New DataTable
    Dim dtPart3Subjects As New DataTable
    Dim dtPart3TrialMarks As New DataTable
    Dim dtAttendance As New DataTable
    Dim dtSubjectaAndAssessments As New DataTable
    Dim dtPart2Tools As New DataTable
    Dim dtPart2ToolMarks As New DataTable
    Dim dtPart3Tools As New DataTable
    Dim dtPart3ToolMarks As New DataTable
    Dim dtPrint As New DataTable
    Dim dtTerm1 As New DataTable
    Dim dtTerm2 As New DataTable
    Dim dtFinalSettingDetTerm1 As New DataTable
    Dim dtFinalSettingDetTerm2 As New DataTable
    ''' <summary>
    ''' The Excel application and workbook hold COM objects that are Nothing until assigned; Excel
    ''' keeps running after the form closes unless the application is quit and the references are
    ''' released.
    ''' </summary>
    Dim appXL As Microsoft.Office.Interop.Excel.Application
    Dim wbXl As Microsoft.Office.Interop.Excel.Workbook
    Dim xRow, xRowRight, xRowLeft As Long
    Dim imgNo As Integer
    Dim rgbColor As String
    Dim promotedClass As String = ""
    Dim currentClass As String = ""
    Dim dtConfirmCourses As New DataTable
    Dim AvoidAdmnNo As String = ""
    ''' <summary>
    ''' Starts at 0 and, as a field, keeps whatever value a previous run left in it.
    ''' </summary>
    Dim uploadStatus As Integer = 0
    Dim promotionMethod As String
    ''' <summary>
    ''' Both flags default to False and keep any change for the form's lifetime.
    ''' </summary>
    Dim subjectWisePromotionMethod As Boolean = False
    Dim newTabulation As Boolean = False

    ''' <summary>
    ''' Constructed together with the form, so one instance is shared by every use within this form.
    ''' </summary>
    Dim clsAmazonS3 As New clsAWS_S3

    ''' <summary>
    ''' InitializeComponent must run first so that every WithEvents control exists before any other
    ''' code touches it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
