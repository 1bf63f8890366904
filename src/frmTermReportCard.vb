' Declares the controls, query state, data tables, Excel export handles and online-upload settings
' that belong to a term report card form, and supplies its construction and disposal. Every field
' here is instance state shared by the form's methods, so values such as the selected term, course
' and loaded tables persist between button clicks until overwritten. The constructor runs
' InitializeComponent before anything else, and Dispose releases the component container before
' handing over to the base form.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports eSSOnline
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents so that handler methods with Handles clauses attach to
    ''' it automatically; assigning a new instance to one of these fields moves those handlers to
    ''' the new object.
    ''' </summary>
    Friend WithEvents txtStudent As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents cboTerm As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents cboDivision As ComboBox
    Friend WithEvents cboCourse As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents course As Label
    Friend WithEvents btnPrint As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents chkShowTools As CheckBox
    Friend WithEvents chkShowRank As CheckBox
    Friend WithEvents btnUpload As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents txtReportName As TextBox
    Friend WithEvents chkShowGrandTotal As CheckBox
    Friend WithEvents pgbTermRC As ProgressBar
    Friend WithEvents lblProgressPercentage As Label
    Friend WithEvents chkShowBorder As CheckBox
    Friend WithEvents chkShowFillColor As CheckBox
    Friend WithEvents btnDefaultValues As Button
    Friend WithEvents lblStudCount As Label
    Friend WithEvents trackBar As TrackBar
    Friend WithEvents lblTrackBarValue As Label
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents pnlCustom As Panel
    Friend WithEvents chkCustomSelectAll As CheckBox
    Friend WithEvents btnCustomCancel As Button
    Friend WithEvents btnCustomOK As Button
    Friend WithEvents lstCustom As ListView
    Friend WithEvents chkPromotionalRemarks As CheckBox
    Friend WithEvents chkShowPercentileRank As CheckBox
    Friend WithEvents rdbDivisionwiseRank As RadioButton
    Friend WithEvents rdbCourseWiseRank As RadioButton
    Friend WithEvents Label7 As Label
    Friend WithEvents txtRemarksHeight As TextBox
    Friend WithEvents chkShowMarkOnly As CheckBox
    Friend WithEvents chkClassTeacherSignature As CheckBox
    Friend WithEvents btnUploadToeSSOnline As Button

#Region "Declare Variables"

    ''' <summary>
    ''' A single command object is created with the form and reused, so its text and parameters
    ''' carry over between uses unless they are reset.
    ''' </summary>
    Dim cmd As New OleDbCommand
    Dim xChartRow As Long = 1  'used to increase the row position for Graph
    Dim CbscLogoPath As String
    Dim schoolLogoPath As String
    Dim studentPhotoPath As String
    Dim signaturePath As String
    Dim classTeacherSignaturePath As String
    Dim address1 As String
    Dim showDate As String 'Show Appd date
    Dim dbStudentstr As String
    ''' <summary>
    ''' Starts False for each new form instance.
    ''' </summary>
    Dim noData As Boolean = False
    Dim strStudentId As String
    Dim strSelCont As String
    Dim strSelTerm As String
    Private strQry As String

    Dim dtStudentPersonalDetails As DataTable

    Dim dtStudentMarkDetails As DataTable
    Dim dtSubjects As DataTable
    Dim dtStudentOptionDetails As DataTable
    Dim dtAssessments As DataTable

    Dim dtPart2Subjects As DataTable
    Dim dtPart2TrialMarks As DataTable
    Dim dtPart2Tools As DataTable
    Dim dtPart2ToolMarks As DataTable

    Dim dtPart3Subjects As DataTable
    Dim dtPart3TrialMarks As DataTable
    Dim dtPart3Tools As DataTable
    Dim dtPart3ToolMarks As DataTable

    Dim dtGradeType_Scholastic As DataTable
    Dim dtGradeDetails_Scholastic As DataTable
    Dim dtGradeType_Co_scholastic As DataTable
    Dim dtGradeDetails_Co_Scholastic As DataTable
    Dim dtRemarks As DataTable
    Dim dtRank As DataTable
    ''' <summary>
    ''' dtGraphValues, dtGrade, dtAttendance, dtSubjectaAndAssessments and dtClassTeacher are
    ''' created empty up front, unlike the other tables, which stay Nothing until something assigns
    ''' them.
    ''' </summary>
    Dim dtGraphValues As New DataTable
    Dim dtGraph As DataTable
    Dim dtGrade As New DataTable
    Dim minPer As Integer
    Dim dtSubjectAdditional As DataTable
    Dim dtAssessmentsAdditional As DataTable
    Dim dtAttendance As New DataTable
    Dim dtSubjectaAndAssessments As New DataTable
    Dim promotionalSubjectCount As Integer

    Dim dtClassTeacher As New DataTable
    ''' <summary>
    ''' Initialised to an empty string rather than Nothing, so string operations on it work before
    ''' any value is set.
    ''' </summary>
    Dim terminalGrandGradeName As String = ""

    Dim gradeValue_Scholastic As String
    Dim gradeValue_Co_Scholastic As String

    'Variables used to export report to excel
    Private appXL As Microsoft.Office.Interop.Excel.Application
    Private wbXl As Microsoft.Office.Interop.Excel.Workbook
    Private xRow As Long
    Private imgNo As Integer
    Private xRowRight As Long
    Private xRowLeft As Long
    Private rgbColor As String
    Private studentCount As Integer

    Private abValue As String

    Dim internalFullName As String = ""
    ''' <summary>
    ''' All three totals are Decimal and start at zero.
    ''' </summary>
    Dim internalTotal, terminalTotal, termTotal As Decimal
    Dim OverallGrandGrade As String = ""

    Dim clscustomarray As New clsCustomArray
    Dim chkLod As Integer
    Private index As Integer
    ''' <summary>
    ''' A VB array declared with bound 50 has 51 slots, indexes 0 through 50.
    ''' </summary>
    Private strarray(50) As Integer
    Private cmbString As String
    Dim dsCustom As New DataSet
    Dim ctrl As ComboBox
    Dim arrayId As Array
    Dim courseId As String
    Dim customCourseId As String
    Dim showRemarks As String
    Dim confirmCourse9Or10 As Boolean = False
    Dim schoolMinPer As Integer
    ''' <summary>
    ''' Defaults to zero for each new form instance.
    ''' </summary>
    Private uploadStatus As Integer = 0
    Private promotionMethod As String
    Private subjectWisePromotionMethod As Boolean = False
    Dim newTabulation As Boolean = False
    ''' <summary>
    ''' One Dim gives all six names the Boolean type, and each starts False.
    ''' </summary>
    Dim topHeading, secondHeadingRow, totalMarksHeadingRowStart, totalMarksHeadingRowEnd, blnSecondTime As Boolean

#End Region

#Region "eSSOnline"

    ''' <summary>
    ''' A storage client is created along with the form, so each form instance holds its own.
    ''' </summary>
    Dim clsAmazonS3 As clsAWS_S3 = New clsAWS_S3

    Dim installationId, strSchoolId, strBaseAddress, strBucketName, errMessage As String

    ''' <summary>
    ''' Constant fixed at compile time; it cannot change at run time.
    ''' </summary>
    Private Const strFileActionKey As String = "RALLEREL_REPORT_CARDS"

    Private strJsonFileName, strFileName, strSelAssessmentNames, strOnlineResponse As String
    Private blnSuccessUpload As Boolean
    Private fileNum As Long

#End Region

    ''' <summary>
    ''' InitializeComponent must run first so that the declared controls exist before any other code
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False when the call comes from finalization, and in that case managed
            ' components are left alone; the Nothing check covers a form that has no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is always disposed, even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
