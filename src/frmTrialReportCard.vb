' Designer-side part of a report-card form: it disposes the form's component container, declares
' its option checkboxes, remarks-height textbox, label and PDF and upload buttons, and holds the
' form-level state the rest of the class shares. That state is one OLE DB command, logo, photo and
' signature paths, a set of DataTables, Excel interop objects, upload fields such as bucket name,
' base address and file names, and an upload helper. The constructor runs InitializeComponent
' before any other use of the controls.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Amazon.S3
Imports Amazon.S3.Util
Imports Amazon.Runtime
Imports Newtonsoft.Json
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Net.ServicePointManager


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws, so the form's own handle is always released.
        Try
            ' The container is touched only when disposing is True and it exists; on a finalizer
            ' pass (disposing False) managed objects are left alone.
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
    ''' WithEvents lets handlers bound with Handles clauses follow these controls, and Friend
    ''' exposes them to the rest of the assembly.
    ''' </summary>
    Friend WithEvents chkPercentileRank As CheckBox
    Friend WithEvents chkShowMarkOnly As CheckBox
    Friend WithEvents txtRemarksHeight As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents btnPdf As Button
    Friend WithEvents chkShowTotal As CheckBox
    Friend WithEvents chkClassTeacherSignature As CheckBox
    Friend WithEvents btnUploadToeSSOnline As Button


#Region "Variables"
    ''' <summary>
    ''' A single command object is shared by everything in this form instance.
    ''' </summary>
    Dim cmd As New OleDbCommand

    Private CbscLogoPath As String
    Private schoolLogoPath As String
    Private studentPhotoPath As String
    Private signaturePath As String
    Private classTeacherSignaturePath As String

    Dim refreshflag As Integer
    Dim strStudentId As String
    Dim strSelCont As String
    Dim strQry As String
    Dim strSelAssessment As String
    Dim dbStudentstr As String

    ''' <summary>
    ''' Each DataTable is created along with the form, so none of them starts as Nothing.
    ''' </summary>
    Dim dtStudentPersonalDetails As New DataTable
    Dim dtStudentMarkDetails As New DataTable
    Dim dtStudentOptionDetails As New DataTable
    Dim dtGradeType As New DataTable
    Dim dtGradeDetails As New DataTable
    Dim dtGraphValues As New DataTable
    Dim dtGraph As New DataTable
    Dim dtRemarks As New DataTable
    Dim dtPromotedSubject As New DataTable
    Dim dtNotPromotedSubject As New DataTable
    Dim dtRank As New DataTable
    Dim dtPromotedAssessments As New DataTable
    Dim dtNotPromotedAssessments As New DataTable
    Dim dtAttendance As New DataTable
    Dim dtPromotedSubjectAssessments As New DataTable
    Dim dtCoursesWiseAss As New DataTable
    Dim dtClassTeacher As New DataTable


    Dim studentCount As Integer
    Dim studentCountMulAss As Integer
    Dim abValue As String
    Dim noData As Boolean = False
    Dim appXL As Microsoft.Office.Interop.Excel.Application
    Dim wbXl As Microsoft.Office.Interop.Excel.Workbook
    Dim saveFileDlg As New SaveFileDialog
    Dim showdate As String
    Dim address1 As String
    Dim address2 As String
    Dim address3 As String
    Dim address4 As String

    Dim uploadMsg As Boolean

    Dim assessmentCount As Integer

    Dim showBothMark As Boolean = False
    ''' <summary>
    ''' Starts at 5 unless other code assigns it.
    ''' </summary>
    Dim studPhotoColNo As Integer = 5

    Dim uploadStatus As Integer = 0

    Dim promotionMethod As String

    Dim subjectWisePromotionMethod As Boolean = False
    Dim newTabulation As Boolean = False

    ''' <summary>
    ''' The upload helper is built once per form instance.
    ''' </summary>
    Dim clsAmazonS3 As New clsAWS_S3

    Dim headoftheInstitution As String

    Dim showRemarks As String


    Dim installationId As String
    Dim strSchoolId As String
    Dim strBaseAddress As String
    Dim strBucketName As String
    Dim errMessage As String
    ''' <summary>
    ''' A Const, so it is fixed at compile time and cannot be reassigned.
    ''' </summary>
    Const strFileActionKey As String = "RALLEREL_REPORT_CARDS"
    Dim strJsonFileName As String
    Dim strFileName As String
    Dim strSelAssessmentNames As String
    Dim strOnlineResponse As String
    Dim blnSuccessUpload As Boolean
    Dim fileNum As Long

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
