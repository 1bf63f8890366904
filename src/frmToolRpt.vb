' Declares the controls and form-level state of a Windows Forms window that offers selection combo
' boxes, a results grid, and a tab for composing and sending SMS or email. Most fields are created
' empty when the form is constructed and are filled in elsewhere. When the form is created, VB
' runs the field initializers first, including a parameter lookup, and then the constructor calls
' InitializeComponent to build the controls. Dispose releases the designer's component container
' before handing off to the base Form. The System.IO import supplies the StreamWriter type used by
' one field.
Imports System.IO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form's disposal run even if releasing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left alone; it may also be Nothing if no designer components were ever added.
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
    ''' WithEvents lets event handlers in other parts of this partial class attach to these controls
    ''' with Handles clauses; replacing a control instance re-wires those handlers automatically.
    ''' </summary>
    Friend WithEvents cboPart As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CboDivison As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents chkGrade As System.Windows.Forms.CheckBox
    Friend WithEvents chkAdmission As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    ''' <summary>
    ''' Its column positions are described by the cx constants declared below.
    ''' </summary>
    Friend WithEvents dgvToolMarkEntryRpt As System.Windows.Forms.DataGridView
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnSMS As System.Windows.Forms.Button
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
    Friend WithEvents lblScoreSheet As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label

    ''' <summary>
    ''' Each form instance gets its own helper objects, created before the constructor body runs.
    ''' </summary>
    Dim clsDataset As clsDataset = New clsDataset
    Dim clsSMSPack As clsSMSPack = New clsSMSPack
    ''' <summary>
    ''' Byte constants are limited to 0 through 255; this one is 25.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' The cx constants cover positions 0 through 8 with no gaps or repeats, so changing one
    ''' without adjusting the others would make two names share a position.
    ''' </summary>
    Const cxCheckBox As Byte = 0
    Const cxTrialEntryDetId As Byte = 1
    Const cxClassNo As Byte = 2
    Const cxAdmissionNoActual As Byte = 3
    Const cxName As Byte = 4
    Const cxAttendance As Byte = 5
    Const cxAdmissionNoPrimary As Byte = 6
    Const cxGuardianName As Byte = 7
    Const cxGmobNo As Byte = 8
    Dim colIndex As Integer
    Dim smsOption As String
    Dim msgString, fStr, eStr As String
    ''' <summary>
    ''' This field is Public, so code outside the form can read and set it, unlike the Dim fields
    ''' around it, which are private to the class.
    ''' </summary>
    Public gSelMessageReturnId As Long
    Dim startStr, endStr, strReplace As String
    ''' <summary>
    ''' Nothing is assigned here, so the writer stays Nothing until code opens one.
    ''' </summary>
    Dim w As StreamWriter
    Dim msgSend As Integer = 0
    Dim ds As DataSet = New DataSet
    Dim mobFlag As Boolean
    Dim mailFlag As Boolean
    Dim SendSmsCount As Integer
    Dim TotalSmsCount As Integer
    Dim sendSMS As Boolean = False
    Dim membCnt As Integer
    Dim countRow As Integer
    Dim msgStrg As String
    Dim firstMember As Integer
    Dim totMsgCnt As Integer
    Dim cntCont As Integer
    ''' <summary>
    ''' In VB the bound is the upper index, so this array holds two elements, at indices 0 and 1.
    ''' </summary>
    Dim cntArray(1) As Integer
    Dim dtSMS As DataTable = New DataTable
    Dim ShowHeaders As Boolean
    Dim Information3List As New List(Of String)
    Dim HeaderList As New List(Of String)
    ''' <summary>
    ''' The selection strings start empty, while the option flags below start as the text "NO"
    ''' rather than an empty string.
    ''' </summary>
    Public StrDivision As String = ""
    Public StrCourse As String = ""
    Public StrAssessement As String = ""
    Public StrPart As String = ""
    Public StrSubject As String = ""
    Public StrTerm As String = ""
    Public StrTrail As String = ""
    Public StrAdmissionNo As String = "NO"
    Public StrGrade As String = "NO"
    Public strMark As String = "NO"
    Public strPer As String = "NO"
    ''' <summary>
    ''' These two tables are Public and never instantiated here, so they remain Nothing until
    ''' assigned, unlike the tables created with New.
    ''' </summary>
    Public dt As DataTable
    Public dtView As DataTable
    ''' <summary>
    ''' A Hashtable keeps no key order, while the SortedList fields below keep their keys sorted by
    ''' comparison; enumeration order differs accordingly.
    ''' </summary>
    Dim hashTable As Hashtable = New Hashtable
    Public htdesList As Hashtable = New Hashtable
    Dim hashTableSubj As SortedList = New SortedList
    Dim hashTableTool As SortedList = New SortedList
    Dim hashTableSubjId As SortedList = New SortedList
    Dim dtCoursesubjectId As New DataTable
    Dim dtSelStud As DataTable = New DataTable
    Dim dtStud As DataTable = New DataTable
    Dim dtToolMark As DataTable = New DataTable
    Dim dtTool As DataTable = New DataTable
    Dim reportPath As String
    Dim entryMethod As String
    Dim gradeTypeId As Integer
    Dim MarkEntryMax As Integer = 0
    Public maxGradePoint As Integer
    Dim maxList As New List(Of String)
    Dim maxMarkList As New List(Of String)
    Dim colGradeIndexList As New List(Of Integer)
    Dim InformationTrialList As New List(Of String)
    Dim customCourseId As String
    Dim studAdmnNo As String
    Dim dtSubject As DataTable = New DataTable
    Dim dtAssessment As DataTable = New DataTable
    Dim dtCourseSubjectTrial As DataTable = New DataTable
    Dim dtTotalTrial As DataTable = New DataTable
    Dim htSubject As SortedList = New SortedList
    Dim tot As Double = 0.0
    Dim htTrial As Hashtable = New Hashtable
    Dim htTrial2 As Hashtable = New Hashtable
    Dim htTrialMxmrk As Hashtable = New Hashtable
    ''' <summary>
    ''' These two tables are declared without New, so any use before assignment hits Nothing.
    ''' </summary>
    Dim dtTotalAssessment As DataTable
    Dim dtTotalSubject As DataTable
    Dim htAssessment As Hashtable = New Hashtable
    Dim TotalMark As Integer
    Dim ColourRow As Integer
    Dim flagDelete As Integer
    Dim dtTrialCount As DataTable = New DataTable
    Dim courseSubjectTrialId As Long
    ''' <summary>
    ''' This runs on every construction of the form, before InitializeComponent. CInt turns Nothing
    ''' into 0, rounds a text result such as "2.5" to 2 using banker's rounding, and throws
    ''' InvalidCastException for non-numeric text, which would stop the form from being created.
    ''' </summary>
    Dim strParamMark As Integer = CInt(getParams("UASASSESSMENTCONVERTIONMARK", conReg, Nothing))

    ''' <summary>
    ''' By the time this body runs, every field initializer above has completed, so
    ''' InitializeComponent can rely on the helper objects and tables already existing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
