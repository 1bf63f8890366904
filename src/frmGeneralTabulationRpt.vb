' A Windows Forms window class that holds the state for a tabulation report: designer-declared
' controls, fixed column positions and many fields shared across the form's methods. The lists,
' tables and sorted lists are created when the field initializers run, so each form instance
' starts with its own empty collections rather than Nothing. Construction runs InitializeComponent
' to build the controls. Disposal releases the designer component container before handing off to
' the base form.
Imports System.Runtime.InteropServices
Imports eSSOnline.Common
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WinForms
Imports RALLEREL.ApplicationDBTableAdapters
Imports System.Collections.Generic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses, and Friend
    ''' makes them reachable from anywhere in the same assembly.
    ''' </summary>
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CboAssessType As System.Windows.Forms.ComboBox
    Friend WithEvents rbnAssess As System.Windows.Forms.RadioButton
    Friend WithEvents ChkPromotionBased As System.Windows.Forms.CheckBox
    Friend WithEvents lblstar As System.Windows.Forms.Label

    ''' <summary>
    ''' These Byte constants take the consecutive values 0 through 9, so inserting a new one means
    ''' renumbering the ones after it to keep every value distinct and in order.
    ''' </summary>
    Const cxCheckBox As Byte = 0
    Const cxSlNo As Byte = 1
    Const cxAdmissionNoId As Byte = 2
    Const cxAdmissionNo As Byte = 3
    Const cxClassNo As Byte = 4
    Const cxName As Byte = 5
    Const cxGuardianName As Byte = 6
    Const cxDivision As Byte = 7
    Const cxSubject As Byte = 8
    Const cxTemp As Byte = 9

    Dim ColumnAddFlag As Boolean
    Dim ShowHeaders As Boolean
    Dim smsOption As String
    ''' <summary>
    ''' Initializing at declaration means the lists and tables are never Nothing once the form
    ''' exists, so callers can Add to them without a null check.
    ''' </summary>
    Dim SubjectList As List(Of String) = New List(Of String)
    Dim AssessmentList As List(Of String) = New List(Of String)
    Dim HeaderList As List(Of String) = New List(Of String)
    Dim AssessmentHeaderList As List(Of String) = New List(Of String)
    Dim SubjectHeaderList As List(Of String) = New List(Of String)
    Dim ColumnWidth As List(Of Double) = New List(Of Double)
    Dim dtSMS As DataTable = New DataTable()
    Dim membCnt As Integer
    Dim msgString As String
    Dim fStr, eStr, msgStrg As String
    ''' <summary>
    ''' VB array bounds are upper indexes, so cntArray(1) holds two elements, at index 0 and index
    ''' 1.
    ''' </summary>
    Dim cntArray(1) As Integer
    Dim sendSMS As Boolean = False
    Dim firstMember As Integer
    Dim startStr, endStr, strReplace As String
    Dim ds As DataSet = New DataSet
    Dim totMsgCnt As Integer
    Dim cntCont As Integer
    Dim clsSMSPack As clsSMSPack = New clsSMSPack()
    Public gSelMessageReturnId As Long
    Dim w As StreamWriter
    Dim msgSend As Integer = 0
    Dim StrGrade As String
    Dim Tot_MaxMark As Integer
    ''' <summary>
    ''' SortedList keeps its keys in sorted order, so keys must be comparable to one another, and
    ''' calling Add with a key that is already present throws an exception.
    ''' </summary>
    Dim hashTable As SortedList = New SortedList()
    Dim hashTableSubj As SortedList = New SortedList()
    Dim hashTableSubjOrder As SortedList = New SortedList()
    Dim hashTableSubjId As SortedList = New SortedList()
    Dim hashTableTerm As SortedList = New SortedList()
    Dim dtSubjAssessId As DataTable = New DataTable()
    Dim dtCoursesubjectId As DataTable = New DataTable()
    Dim strCol As Integer
    Dim colnoforpaint As Integer = 0
    Dim PrevSub As String = ""
    Dim PrevCourseSubjectId As Integer = 0
    Dim SettingScoreSheet As String
    Public dt As DataTable = New DataTable
    Public dtRpt As DataTable = New DataTable
    Dim dtDEMOFINAL As DataTable
    Dim clsDataset As clsDataset = New clsDataset()
    Dim mobFlag As Boolean
    Dim mailFlag As Boolean
    Dim SendSmsCount As Integer
    Dim TotalSmsCount As Integer
    Dim TotalMark As String
    Dim LoadFlag As Boolean
    Dim Slno As Integer
    Dim SlnoPrint As Integer
    ''' <summary>
    ''' These public strings start as empty strings rather than Nothing, so code that reads them
    ''' before any assignment gets an empty string.
    ''' </summary>
    Public Str1 As String = ""
    Public Str2 As String = ""
    Public Str3 As String = ""
    Public Str4 As String = ""
    Public Str5 As String = ""
    Public Str6 As String = ""
    Public Str7 As String = ""
    Public Str8 As String = ""
    Public Str9 As String = ""
    Public Str_Max_Rank As String = ""
    Public StrPromotion As String = ""
    Public StrTblHead As String = ""
    Public IntStudentwise As Integer = 0
    Public IntSubjectwise As Integer = 0
    Public IntCou_or_Div_wise As Integer = 0
    Public IntDiviAll As Integer = 0
    Dim strStudentId As String
    Dim strSelCont As String
    ''' <summary>
    ''' A single command object is created per form instance and shared by every method that uses
    ''' cmd.
    ''' </summary>
    Dim cmd As New OleDbCommand
    Dim ColorRow As New Hashtable
    Public StrShow As String = ""
    Dim AvoidAdmnNo As String = ""
    Dim dtTempSub As DataTable = New DataTable

    ''' <summary>
    ''' InitializeComponent builds the designer controls; the field initializers above have already
    ''' run by the time it is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees the base form's Dispose runs even if disposing the components throws.
        Try
            ' Components are released only on explicit disposal, and the null check covers a form
            ' whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
