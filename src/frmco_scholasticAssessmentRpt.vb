' Declares the controls and the per-instance state of a Windows Forms window. The controls are a
' grid, combo boxes, check boxes, labels and buttons, plus a tab that holds rich text boxes and
' send controls. Public string fields hold values that other code can set or read. Private fields
' hold counters, strings, tables and lists that start fresh with each new instance. The
' constructor runs the designer's InitializeComponent, and Dispose releases the designer's
' component container before handing off to the base Form.
Imports System.Math
Imports System.IO
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmco_scholasticAssessmentRpt
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every WithEvents field starts as Nothing. Handlers bound to it with Handles attach only once
    ''' a control is assigned to the field, and they move to any new control assigned to it later.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents chkGrade As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdmission As System.Windows.Forms.CheckBox
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboPart As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CboDivison As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvTrialMarkEntryRpt As System.Windows.Forms.DataGridView
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnSMS As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents tbSendSms As System.Windows.Forms.TabControl
    Friend WithEvents TbpSendSMS As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGradeForSms As System.Windows.Forms.CheckBox
    Friend WithEvents chkScore As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblSMSCount As System.Windows.Forms.Label
    Friend WithEvents lblMsgLength As System.Windows.Forms.Label
    Friend WithEvents grpOccassionalMsgs As System.Windows.Forms.GroupBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tblFormatSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents rtxtSMS As System.Windows.Forms.RichTextBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnSmsTabRefresh As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSMS As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmail As System.Windows.Forms.CheckBox
    Friend WithEvents btnSendCancel As System.Windows.Forms.Button
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents lnkSMSBal As System.Windows.Forms.LinkLabel
    Friend WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents rtxtSMSContent As System.Windows.Forms.RichTextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label

    ''' <summary>
    ''' String fields declared without an initializer hold Nothing rather than an empty string. This
    ''' covers this field and msgString through strReplace, so calling a String method on them
    ''' before assignment throws.
    ''' </summary>
    Dim smsOption As String
    Dim ShowHeaders As Boolean
    Private Information3List As New List(Of String)
    Private Information3List_Entry As New List(Of String)
    Private HeaderList As New List(Of String)

    ''' <summary>
    ''' These public fields start as empty strings, so code that reads them before they are set gets
    ''' "" rather than Nothing.
    ''' </summary>
    Public StrDivision As String = ""
    Public StrCourse As String = ""
    Public StrAssessement As String = ""
    Public StrPart As String = ""
    Public StrSubject As String = ""
    Public StrTerm As String = ""
    Public StrTrail As String = ""
    ''' <summary>
    ''' StrAdmissionNo and StrGrade differ from the other public string fields by starting as "NO"
    ''' instead of empty.
    ''' </summary>
    Public StrAdmissionNo As String = "NO"
    Public StrGrade As String = "NO"
    ''' <summary>
    ''' Fields created with New, such as dtSMS, ds, hashTable, dt and the lists, are built while the
    ''' instance is constructed. This happens before the constructor body runs InitializeComponent,
    ''' so they are not Nothing at that point.
    ''' </summary>
    Dim dtSMS As New DataTable()
    Private membCnt As Int32
    Private msgString As String
    Private fStr As String
    Private eStr As String
    Private msgStrg As String
    ''' <summary>
    ''' Visual Basic array bounds are upper bounds rather than lengths, so cntArray(1) gives a
    ''' two-element array with indices 0 and 1.
    ''' </summary>
    Private cntArray(1) As Int32
    Private sendSMS As Boolean = False
    Private firstMember As Int32
    Private startStr As String
    Private endStr As String
    Private strReplace As String
    Dim ds As New DataSet
    Private totMsgCnt As Integer
    Private cntCont As Integer
    ''' <summary>
    ''' The field shares its name with its type. Inside the class the name resolves to the field,
    ''' and each form instance gets its own new clsSMSPack object.
    ''' </summary>
    Private clsSMSPack As clsSMSPack = New clsSMSPack
    Public gSelMessageReturnId As Long
    Dim w As System.IO.StreamWriter
    Private msgSend As Integer = 0
    Private trialnull As Integer = 0
    Dim hashTable As New Hashtable
    Private dtCoursesubjectId As New DataTable()
    Private SettingScoreSheet As String
    Public dt As New DataTable
    Private clsDataset As New clsDataset
    Private mobFlag As Boolean
    Private mailFlag As Boolean
    Private SendSmsCount As Integer
    Private TotalSmsCount As Integer
    Private entryMethod As String = ""
    ''' <summary>
    ''' These seven Byte constants take consecutive values 0 through 6, with no gaps or repeats.
    ''' Changing one changes the value seen wherever that name is used.
    ''' </summary>
    Private Const cxCheckBox As Byte = 0
    Private Const cxTrailEnryId As Byte = 1
    Private Const cxClassNo As Byte = 2
    Private Const cxAdmissionNo As Byte = 3
    Private Const cxName As Byte = 4
    Private Const cxAdmissionNoPrimary As Byte = 5
    Private Const cxGuardianName As Byte = 6
    Private customCourseId As String

    ''' <summary>
    ''' The field initializers above have already run when this body starts, because Visual Basic
    ''' runs them right after the implicit call to the base Form constructor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the component container
        ' throws, so the base Form still releases its own resources.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing is True) and
            ' only if it was ever created. During finalization, other managed objects may already
            ' have been collected, so they are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
