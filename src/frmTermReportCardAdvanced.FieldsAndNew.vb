' Holds the report card form's instance state: an OleDb command, data tables, grade-name strings,
' row and column counters and boolean flags, all created when the form is constructed. Every
' method of the form shares these instance fields, so a value left by one call is seen by the
' next.
Imports System.Data.OleDb
Imports eSSOnline.Common
Imports Newtonsoft.Json

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    Dim cmd As New OleDbCommand
    Dim xChartRow As Long = 1
    Dim part2endingRow As Integer = 0
    Dim confirmCourse9Or10 As Boolean = False
    ''' <summary>
    ''' Each DataTable starts empty rather than Nothing, so its Rows can be read without a null
    ''' check.
    ''' </summary>
    Dim dtSubjectTermWise As New DataTable
    Dim dtSubjectAssessmentTermWise As New DataTable
    Dim OverallGrandGrade As String = ""
    Dim noData As Boolean = False

    Dim terminalGrandGradeName As String = ""
    Dim t1terminalGrandGradeName As String = ""
    Dim t2terminalGrandGradeName As String = ""
    Dim t3terminalGrandGradeName As String = ""
    Dim dtStudentMarkDetails As New DataTable
    Dim dtAssWiseMaxMark As New DataTable
    Dim dtGraphValues As New DataTable
    Dim dtClassTeacher As New DataTable
    Dim dtAttendance As New DataTable
    Dim dtGrade As New DataTable
    Dim dtSubjectaAndAssessments As New DataTable
    Dim internalFullName As String = ""
    Dim clscustomarray As New clsCustomArray
    ''' <summary>
    ''' VB array bounds are inclusive, so this array has 51 slots, indexes 0 through 50.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim dsCustom As New DataSet
    Dim uploadStatus As Integer = 0
    Dim subjectWisePromotionMethod As Boolean = False
    Dim newTabulation As Boolean = False
    ''' <summary>
    ''' Integer literals are converted to text on assignment, so these fields hold "1456" and "849"
    ''' as strings.
    ''' </summary>
    Dim currentCustomerId As String = 1456
    Dim addTotalCustomerId As String = 849
    Dim clsAmazonS3 As New clsAWS_S3
    Dim flagsignature As Boolean = False
    Dim flagRemark As Boolean = False
    Dim flagGraph As Boolean = False


    Dim remarkEndCol As Integer = 0
    Public termString As String = ""
    Dim flagResult As Boolean = False
    Dim diffWeightageP1 As Boolean = False

    'Required by the Windows Form Designer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if releasing components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
