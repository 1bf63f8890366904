' Holds the designer-side part of the upload form. It declares the controls the form exposes with
' WithEvents, a set of fixed index constants, and form-level tables, counters and strings that
' live as long as the form. The constructor builds the controls through InitializeComponent, and
' Dispose releases the designer's component container before handing off to the base form.
Imports System.Data
Imports System.Data.OleDb
Imports eSSOnline
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmUploadToWeb
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods bind to these controls' events through Handles clauses, and
    ''' Friend keeps the controls reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents btnCustomCancel As System.Windows.Forms.Button
    Friend WithEvents btnCustomOK As System.Windows.Forms.Button
    Friend WithEvents lstCustom As System.Windows.Forms.ListView
    Friend WithEvents tbpUpload As System.Windows.Forms.TabControl
    Friend WithEvents Upload As System.Windows.Forms.TabPage
    Friend WithEvents gpbUpload As System.Windows.Forms.GroupBox
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnUploadCancel As System.Windows.Forms.Button
    Friend WithEvents btnUpload As System.Windows.Forms.Button
    Friend WithEvents dgvUploadToWeb As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnAssessment As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboSection As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' These Byte constants run from 0 through 6 with no gaps, so each name stands for one distinct
    ''' position, and renumbering one changes its meaning at every use.
    ''' </summary>
    Private Const cxCheckBox As Byte = 0
    Private Const cxSlNo As Byte = 1
    Private Const cxAdmissionNo As Byte = 2
    Private Const cxClassNo As Byte = 3
    Private Const cxName As Byte = 4
    Private Const cxDivision As Byte = 5
    Private Const cxAdmissionNoOri As Byte = 6
    ''' <summary>
    ''' It is held as a Byte, so this value cannot go above 255.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' These objects are created along with the form instance, so they already exist and are not
    ''' Nothing when a method first reads them.
    ''' </summary>
    Dim clscustomarray As New clsCustomArray
    Dim arrayId As Array
    Dim dsCustom As New DataSet
    Dim dtStud As New DataTable
    Dim dtUpload As New DataTable
    Dim dtTrial As New DataTable
    Dim dtAssWise As New DataTable
    Dim dtMarks As New DataTable
    Dim chkLod As Integer
    Dim ctrl As ComboBox
    Dim cmbString As String
    Dim cmbsubString As String
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    ''' <summary>
    ''' VB array bounds give the upper index, so strarray has 51 slots (0 to 50) and cntArray has 2
    ''' (0 and 1).
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl As Integer
    Dim cntCont As Integer
    Dim membCnt As Integer
    Dim rowchecknum As Integer
    Dim customCourseId As String
    Dim studAdmnNo As String
    ''' <summary>
    ''' These start at 0 explicitly; the other Integer fields also default to 0, and the String
    ''' fields start as Nothing.
    ''' </summary>
    Dim uploadStatus As Integer = 0
    Dim IsjsonGenerated As Integer = 0
    Dim studentCount As Integer = 0
    Dim strOnlineResponse As String
    Dim blnSuccessUpload As Boolean
    Dim batchId As Integer
    Dim installationId As String
    Dim strSchoolId As String
    Dim strBaseAddress As String
    Dim strBucketName As String
    Dim strJsonFileName As String
    Dim fileNum As Long

    ''' <summary>
    ''' InitializeComponent must run here before any control field is touched, because until then
    ''' every control field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's Dispose still runs even if releasing the
        ' components throws.
        Try
            ' Components are released only on an explicit dispose, not during finalization, and
            ' only when a container was actually created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
