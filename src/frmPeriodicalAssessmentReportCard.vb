' Holds the report card form's state: an OleDb command, image file paths, many DataTables, Excel
' interop handles, row cursors, flags and mark totals. Its constructor only calls
' InitializeComponent.
Imports Microsoft.Office.Interop
Imports System.Security.Cryptography
Imports System
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.Reporting.WinForms
Imports Microsoft.Office.Core
Imports System.Math
Imports eSSOnline

Partial Public Class frmPeriodicalAssessmentReportCard

    ''' <summary>
    ''' A single command instance is created with each form instance when the form is constructed.
    ''' </summary>
    Dim cmd As New OleDbCommand
    Dim CbscLogoPath As String
    Dim schoolLogoPath As String
    Dim studentPhotoPath As String
    Dim signaturePath As String
    Dim classTeacherSignaturePath As String

    Dim refreshflag As Integer
    Dim strStudentId As String
    Dim strSelCont As String
    Dim strQry As String
    Dim dbStudentstr As String

    ''' <summary>
    ''' Each DataTable declared with New exists but is empty from construction, so reading
    ''' Rows.Count gives zero rather than failing on Nothing.
    ''' </summary>
    Dim dtClassTeacher As New DataTable
    Dim dtStudentPersonalDetails As New DataTable
    Dim dtStudentMarkDetails As New DataTable
    Dim dtStudentMark_Pand_N_S As New DataTable
    Dim dtAssessment As New DataTable
    Dim dtStudentOptionDetails As New DataTable
    Dim dtGradeType As New DataTable
    Dim dtGradeDetails As New DataTable
    Dim dtGraphValues As New DataTable
    Dim dtGraph As New DataTable
    Dim dtSubjects As New DataTable
    Dim dtRemarks As New DataTable
    Dim noData As Boolean = False
    Dim rgbColor As String
    Dim xRowBorderValue As Integer
    Dim strAssessmentId As String
    Dim xGraphRow As Integer
    Dim xGraphCol As Integer
    Dim address1 As String
    Dim showdate As String
    ''' <summary>
    ''' These Excel interop references are Nothing until assigned.
    ''' </summary>
    Dim appXL As Microsoft.Office.Interop.Excel.Application
    Dim wbXl As Microsoft.Office.Interop.Excel.Workbook
    Dim xRow As Long
    Dim imgNo As Integer
    Dim xRowRight As Long
    Dim xRowLeft As Long
    Dim csInPeriodicAssessment As Boolean = False
    Dim csPart2InTool As Boolean = False
    Dim csPart3InTool As Boolean = False
    Dim dtPart2Subjects As New DataTable
    Dim dtPart2Tools As New DataTable
    Dim dtPart2TrialMarks As New DataTable
    Dim dtPart2ToolMarks As New DataTable
    Dim strPart2TrialId As String
    Dim strPart2ToolId As String
    Dim strPart3TrialId As String
    Dim strPart3ToolId As String
    Dim dtPart3Subjects As New DataTable
    Dim dtPart3Tools As New DataTable
    Dim dtPart3TrialMarks As New DataTable
    Dim dtPart3ToolMarks As New DataTable
    Dim dtRank As New DataTable
    Dim studentCount As Integer
    Dim PTOrNBorSE_Total_Mark As Decimal
    Dim PTandNBorSE_Total_Mark As Decimal
    Dim PPTandMAorPForSE_Total_Mark As Decimal
    ''' <summary>
    ''' Unlike the DataTables above, these two are declared without New, so they stay Nothing until
    ''' assigned and must be set before their rows are read.
    ''' </summary>
    Dim dtGradeDetails_Co_Scholastic As DataTable
    Dim dtGradeType_Co_scholastic As DataTable
    Dim gradeValue_Co_Scholastic As String
    ''' <summary>
    ''' Numeric fields without an initializer, such as xRow, studentCount and schoolMinPer, also
    ''' start at 0.
    ''' </summary>
    Dim uploadStatus As Integer = 0
    Dim newTabulation As Boolean = False
    Dim containsPT_NB_SE As Boolean = False
    Dim containsPPt_MA_PF_SE As Boolean = False
    Dim ninethOrTenthCourse As Boolean = False
    Dim promotionMethod As String
    Dim promotionMethodId As Integer
    Dim subjectWisePromotionMethod As Boolean = False
    Dim schoolMinPer As Integer
    ''' <summary>
    ''' This object is constructed together with the form, so its constructor runs every time the
    ''' form is created.
    ''' </summary>
    Dim clsAmazonS3 As New clsAWS_S3
    Dim headoftheInstitution As String

    ''' <summary>
    ''' VB runs the field initializers above before this body, so the command, the DataTables and
    ''' the S3 object already exist when InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
