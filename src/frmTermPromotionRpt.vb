' Declares a Windows Forms window with its controls, fixed column positions, and the fields its
' report and messaging logic share. Public fields let a caller set filter values before the form
' is shown. The constructor builds the controls through InitializeComponent. Dispose releases the
' components container and then the base form.
Imports System.Data.SqlClient
Imports RALLEREL.clsSMS
Imports System.IO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTermPromotionRpt
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents RdnPromotional As RadioButton
    Friend WithEvents RdnBoth As RadioButton
    Friend WithEvents RdnTerm As RadioButton
    Friend WithEvents btnSendCancel As Button
    Friend WithEvents btnSend As Button
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tblFormatSettings As ToolStripButton
    Friend WithEvents chkConsolidated As CheckBox

    ''' <summary>
    ''' Fixed positions 0 through 6, one per name, so each must stay distinct; being Byte, none can
    ''' go above 255.
    ''' </summary>
    Const cxCheckBox As Byte = 0
    Const cxClassNo As Byte = 1
    Const cxAdmissionNoId As Byte = 2
    Const cxAdmissionNo As Byte = 3
    Const cxName As Byte = 4
    Const cxGuardianName As Byte = 5
    Const cxGmobNo As Byte = 6

    Public Tot_MaxMark As Double = 0

    Dim ColumnAddFlag As Boolean
    Dim smsOption As String

    Dim ShowHeaders As Boolean
    Private SubjectList As New List(Of String)
    Private AssessmentList As New List(Of String)
    Private HeaderList As New List(Of String)
    Private AssessmentHeaderList As New List(Of String)
    Dim count As Integer
    Private SubjectHeaderList As New List(Of String)
    Public ChkAdmissionNo As Integer

    ''' <summary>
    ''' Most public strings start empty, but StrAdmissionNo and StrCheck start with their own flag
    ''' text, and the two differ in case.
    ''' </summary>
    Public StrDivision As String = ""
    Public StrCourse As String = ""
    Public StrAssessement As String = ""
    Public StrPart As String = ""
    Public StrSubject As String = ""
    Public StrTerm As String = ""
    Public StrTrail As String = ""
    Public StrAdmissionNo As String = "NO"
    Public StrGrade As String = ""
    Public StrCheck As String = "No"

    Dim dtSMS As New DataTable
    Dim membCnt As Integer
    Dim msgString As String
    Dim fStr As String
    Dim eStr As String
    Dim msgStrg As String
    ''' <summary>
    ''' VB gives the upper bound, so this holds two elements, at indices 0 and 1.
    ''' </summary>
    Dim cntArray(1) As Integer
    Dim sendSMS As Boolean = False
    Dim firstMember As Integer
    Dim startStr As String
    Dim endStr As String
    Dim strReplace As String
    Dim ds As New DataSet
    Dim totMsgCnt As Integer
    Dim cntCont As Integer
    Dim clsSMSPack As New clsSMSPack
    Public gSelMessageReturnId As Long
    Dim w As StreamWriter
    Dim msgSend As Integer = 0
    ''' <summary>
    ''' SortedList enumerates by key order, not insertion order, and Add throws on a key already
    ''' present.
    ''' </summary>
    Dim hashTable As New SortedList
    Dim hashTableSubj As New SortedList
    Dim hashTableSubjId As New SortedList
    Dim hashTableSubTotal As New SortedList
    Dim hashTableTerm As New SortedList

    Dim ColumnWidth As New List(Of Double)
    Dim dtSubjAssessId As New DataTable
    Dim dtCoursesubjectId As New DataTable
    Dim strCol As Integer
    Dim colnoforpaint As Integer = 0
    Dim PrevSub As String = ""
    Dim PrevType As String = ""
    Dim PrevCourseSubjectId As Integer = 0
    Dim PrevLoopCourseSubjectId As Integer = 0

    Dim SettingScoreSheet As String
    Dim strmax As Integer = 0

    Public dt As New Data.DataTable
    Public dtRpt As New Data.DataTable
    Private dtType As New DataTable
    Dim clsDataset As New clsDataset

    Dim mobFlag As Boolean
    Dim mailFlag As Boolean
    Private SendSmsCount As Integer
    Private TotalSmsCount As Integer
    Dim TotalMark As String

    Dim dtTempSub As New DataTable
    Dim promotionMethod As String
    Dim subjectWisePromotionMethod As Boolean = False
    Dim subjectGrade As String = ""

    ''' <summary>
    ''' InitializeComponent must run first so the control fields are set before any other code
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if releasing the components throws. Components
        ' are released only when disposing is True, not on the finalizer path.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
