' Declares a Windows Forms form together with its controls and working state: an OleDb command,
' path and option strings, data tables, Excel interop application and workbook references, and row
' and count fields. The constructor builds the designer controls. Dispose releases the designer
' component container before the base form is torn down.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCoScholasticReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before the form is used, since the WithEvents control fields
    ''' stay Nothing until it assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose call (disposing True), and it
            ' can be Nothing when the designer created no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtLogoTop As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkAddress As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCustom As Panel
    Friend WithEvents chkCustomSelectAll As CheckBox
    Friend WithEvents btnCustomCancel As Button
    Friend WithEvents btnCustomOK As Button
    Friend WithEvents lstCustom As ListView
    Friend WithEvents btnExport As Button
    Friend WithEvents btnDefaultValues As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents chkA5 As RadioButton
    Friend WithEvents chkA4 As RadioButton
    Friend WithEvents chkClassTeacherSignature As CheckBox

    ''' <summary>
    ''' A single command object is held at form level rather than created for each query.
    ''' </summary>
    Dim cmd As New OleDbCommand
    Dim CbscLogoPath As String
    Dim schoolLogoPath As String
    Dim studentPhotoPath As String
    Dim signaturePath As String
    Dim classTeacherSignaturePath As String
    Dim showDate As String
    Dim dbStudentstr As String
    Dim noData As Boolean = False
    Dim strSelCont As String
    Dim showRemarks As String
    Dim strQry As String
    Dim strSelTerm As String
    Dim abValue As String

    ''' <summary>
    ''' Each DataTable is created empty along with the form, so it can be filled or read without
    ''' first checking for Nothing.
    ''' </summary>
    Dim dtStudentPersonalDetails As New DataTable
    Dim dtGradeDetails_Co_Scholastic As New DataTable
    Dim dtGradeType_Co_scholastic As New DataTable
    Dim dtPart2TrialMarks As New DataTable
    Dim dtPart2Subjects As New DataTable
    Dim dtPart2Tools As New DataTable
    Dim dtPart2ToolMarks As New DataTable
    Dim dtPart3Subjects As New DataTable
    Dim dtPart3TrialMarks As New DataTable
    Dim dtPart3Tools As New DataTable
    Dim dtPart3ToolMarks As New DataTable
    Dim dtAttendance As New DataTable
    Dim gradeValue_Co_Scholastic As String
    Dim dtClassTeacher As New DataTable
    ''' <summary>
    ''' These Excel references are declared without New, so they stay Nothing until assigned.
    ''' </summary>
    Dim appXL As Microsoft.Office.Interop.Excel.Application
    Dim wbXl As Microsoft.Office.Interop.Excel.Workbook
    Dim xRow As Long
    Dim imgNo As Integer
    Dim xRowRight As Long
    Dim xRowLeft As Long
    Dim rgbColor As String
    Dim studentCount As Integer

    Dim clscustomarray As New clsCustomArray
    Dim chkLod As Int32
    Dim index As Int32
    ''' <summary>
    ''' Visual Basic array bounds are upper indexes, so strarray(50) holds 51 elements, numbered 0
    ''' through 50.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cmbString As String

    Dim dsCustom As New DataSet
    Dim ctrl As ComboBox
    ''' <summary>
    ''' Because it is typed as the base Array class, its element type and rank are not fixed at
    ''' compile time.
    ''' </summary>
    Dim arrayId As Array
    Dim courseId As String
    Dim customCourseId As String
    Dim address1 As String
    Dim address2 As String
    Dim address3 As String
    Dim address4 As String

End Class
