' Declares the shared state and controls of a Windows Forms dialog for producing report cards. The
' module-level fields hold the working state that the form's methods share: SQL text, image paths,
' counters, running totals, grade strings, DataTables, Excel interop handles, an S3 helper and
' settings for web-service calls. Every DataTable and the S3 helper are created along with the
' form instance. The command object, the Excel handles and the strings without initializers stay
' Nothing until some method assigns them. Construction runs InitializeComponent, and disposal
' releases the designer's component container before the base form.
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports RALLEREL.clsTabulationNew
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Newtonsoft.Json
Imports eSSOnline

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    Dim cmd As OleDbCommand ' command object
    Dim strQry As String ' to store any sql query
    Dim strSelStudCont As String
    Dim dbStudentstr As String
    Dim CbscLogoPath As String
    Dim schoolLogoPath As String
    Dim studentPhotoPath As String
    Dim signaturePath As String
    Dim classTeacherSignaturePath As String
    Dim address1 As String
    Dim address2 As String
    Dim address3 As String
    Dim address4 As String
    Dim showDate As String
    Dim abValue As String
    Dim schoolMinPer As Integer
    ''' <summary>
    ''' Both no-data flags start False, so a caller that never sets them treats the student as
    ''' having data.
    ''' </summary>
    Dim noData As Boolean = False
    Dim noDataGradeOnly As Boolean = False
    Dim promotionalSubjectCount As Integer
    Dim studentCountTerm1 As Integer
    Dim studentCountTerm2 As Integer
    Dim hfTotal As Decimal
    Dim annualTotal As Decimal
    Dim term1Total As Decimal
    Dim term2Total As Decimal
    Dim internalTotalTerm1 As Decimal
    Dim internalTotalTerm2 As Decimal
    Dim terminalTotalTerm1 As Decimal
    Dim terminalTotalTerm2 As Decimal
    Dim termTotal As Decimal
    ''' <summary>
    ''' One flag defaults to False and the other to True, so code that reads them before any
    ''' assignment sees these opposite starting states.
    ''' </summary>
    Dim confirmCourse9Or10 As Boolean = False
    Dim showSingleTermFor9And10 As Boolean = True
    Dim gradeValue_Scholastic As String
    Dim term1grandgrade_CourseConfirm As String
    ''' <summary>
    ''' These grade strings start as an empty string rather than Nothing, so string comparison or
    ''' concatenation works before any grade has been assigned.
    ''' </summary>
    Dim term1GrandGrade As String = ""
    Dim term2GrandGrade As String = ""
    Dim gradeValue_Co_Scholastic As String
    Dim internalFullName As String = ""
    ''' <summary>
    ''' Both chart row counters start at 1 because Excel worksheet rows are numbered from 1, so a
    ''' row of 0 is not a valid sheet row.
    ''' </summary>
    Dim xChartRowTerm1 As Long = 1
    Dim xChartRowTerm2 As Long = 1
    Dim minPer As Integer
    ''' <summary>
    ''' Each DataTable is created empty when the form is constructed and lives as long as the form.
    ''' Methods can fill or clear a table without checking it for Nothing, but rows and columns left
    ''' from earlier use stay until removed.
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
    ' for taking confirmation course
    Dim dtTerm1 As New DataTable
    Dim dtTerm2 As New DataTable
    Dim dtFinalSettingDetTerm1 As New DataTable
    Dim dtFinalSettingDetTerm2 As New DataTable
    ' for writing values in excel
    Dim appXL As Excel.Application
    Dim wbXl As Excel.Workbook
    ''' <summary>
    ''' The sheet row cursors are Long, which matches the row type used by the Excel interop Range
    ''' APIs and avoids Integer conversions when moving between rows.
    ''' </summary>
    Dim xRow As Long
    Dim imgNo As Integer
    Dim xRowRight As Long
    Dim xRowLeft As Long
    Dim rgbColor As String
    Dim promotedClass As String = ""
    Dim currentClass As String = ""
    Dim dtConfirmCourses As New DataTable
    ''' <summary>
    ''' AvoidAdmnNo starts as an empty string rather than Nothing, so string operations on it work
    ''' before any value is set.
    ''' </summary>
    Dim AvoidAdmnNo As String = ""
    ''' <summary>
    ''' The upload status starts at 0, which is its value until a method changes it.
    ''' </summary>
    Dim uploadStatus As Integer = 0
    Dim promotionMethod As String
    Dim subjectWisePromotionMethod As Boolean = False
    Dim newTabulation As Boolean = False 'to show marks for new tabulation
    Dim grandTermPer As Decimal
    Dim grandTerm1Per As Decimal
    Dim grandTerm2Per As Decimal
    Dim showRemarks As String 'to show remarks
    ''' <summary>
    ''' A single S3 helper instance is created per form and shared by every method of this form that
    ''' uses it.
    ''' </summary>
    Dim clsAmazonS3 As New clsAWS_S3

    'Variables to call webservice
    Dim installationId As String
    Dim strSchoolId As String
    Dim strBaseAddress As String
    Dim strBucketName As String
    Dim errMessage As String
    Dim strFileName As String
    Dim strSelAssessmentNames As String
    Dim strOnlineResponse As String
    Dim blnSuccessUpload As Boolean
    Dim fileNum As Long
    Dim path As String
    Dim strJsonFileName As String
    Dim stIxnenexAcademyCustomerId = 1054
    Dim customerId As String

    ''' <summary>
    ''' The WithEvents control fields declared below start as Nothing. Handlers bound to them with
    ''' Handles clauses are attached only once a control is assigned to the field, so
    ''' InitializeComponent must run before any of them is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form's Dispose still runs even if disposing the
        ' component container throws.
        Try
            ' The container is released only on an explicit Dispose (disposing is True) and only
            ' when it exists. Other managed objects must not be touched when disposing is False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' In VB, assigning a new control to a WithEvents field automatically detaches Handles-clause
    ''' handlers from the old control and attaches them to the new one.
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
    Friend WithEvents btnUploadToeSSOnline As System.Windows.Forms.Button
End Class
