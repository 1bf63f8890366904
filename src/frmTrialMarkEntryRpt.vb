' Declares a Windows form for a trial mark entry report. Its check boxes pick what the report
' shows, such as grade, percentage, score, marks only and promotion. Its radio buttons pick how
' marks are converted. A custom-selection panel holds a list view and OK and Cancel buttons. The
' class also defines grid column index constants and many fields for report options, lookup
' tables, data tables and message-sending counters. Public fields let a caller preset options
' before the form is used. The constructor builds the controls, and Dispose releases the component
' container before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses, and Friend makes
    ''' them reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents chkGradeForSms As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPerentage As System.Windows.Forms.CheckBox
    Friend WithEvents chkScore As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents lstCustom As System.Windows.Forms.ListView
    Friend WithEvents btnCustomOK As System.Windows.Forms.Button
    Friend WithEvents btnCustomCancel As System.Windows.Forms.Button
    Friend WithEvents chkCustomSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCustom As System.Windows.Forms.Panel
    Friend WithEvents chkMarkOnly As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblConvertMaxMark As System.Windows.Forms.Label
    ''' <summary>
    ''' These three choices are actual marks, conversion to a maximum mark and conversion to a
    ''' weightage.
    ''' </summary>
    Friend WithEvents rbnConToWeightage As System.Windows.Forms.RadioButton
    Friend WithEvents rbnActualMark As System.Windows.Forms.RadioButton
    Friend WithEvents rbnConvertToMaxMark As System.Windows.Forms.RadioButton
    Friend WithEvents chkPromotion As System.Windows.Forms.CheckBox

    'Private Column Index Constants
    Const cxCheckBox As Byte = 0
    ''' <summary>
    ''' Grid column positions follow the check box column at 0. Any code that reads cells by these
    ''' indexes must be updated together with them if the column order changes.
    ''' </summary>
    Const cxTrailEnryId As Byte = 1
    Const cxClassNo As Byte = 2
    Const cxAdmissionNo As Byte = 3
    Const cxName As Byte = 4
    Const cxAdmissionNoPrimary As Byte = 5
    Const cxGuardianName As Byte = 6

    Dim smsOption As String
    Dim ShowHeaders As Boolean
    Dim Information3List As New List(Of String)
    Dim InformationTrialList As New List(Of String)
    Dim HeaderList As New List(Of String)
    Public StrDivision As String = ""
    Public StrCourse As String = ""
    Public StrAssessement As String = ""
    Public StrPart As String = ""
    Public StrSubject As String = ""
    Public StrTerm As String = ""
    Public StrTrail As String = ""
    ''' <summary>
    ''' These option flags hold the text "NO" by default rather than a Boolean, so tests against
    ''' them compare strings and the exact spelling and case matter.
    ''' </summary>
    Public StrAdmissionNo As String = "NO"
    Public StrGrade As String = "NO"
    Public StrTotalGrade As String = "NO"
    Public StrPromotion As String = "NO"
    Public StrTotalShown As String = "NO"
    ''' <summary>
    ''' Starts at 0 and is public, so a caller can set it before the form runs.
    ''' </summary>
    Public maxMark As Integer = 0
    Dim dtSMS As New DataTable
    Dim membCnt As Integer
    Dim msgString As String
    Dim fStr As String
    Dim eStr As String
    Dim msgStrg As String
    ''' <summary>
    ''' Declared with upper bound 1, so it holds two integers at indexes 0 and 1.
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
    Public gSelMessageReturnId As Long  ' Selected Message Template Id for Return Call
    'Data Setup
    Dim w As IO.StreamWriter
    Dim msgSend As Integer = 0

    Dim hashTable As New Hashtable
    ''' <summary>
    ''' A SortedList keeps its entries ordered by key, unlike the Hashtables beside it, so
    ''' enumerating subjects yields them in key order.
    ''' </summary>
    Dim htSubject As New SortedList
    Dim htTrial As New Hashtable

    Dim htTrial2 As New Hashtable
    Dim htTrialMxmrk As New Hashtable
    Dim dtTotalAssessment As DataTable

    Dim dtTotalSubject As DataTable
    Dim htAssessment As New Hashtable

    Dim dtCoursesubjectId As New DataTable
    Dim dtSubject As New DataTable
    Dim dtAssessment As New DataTable
    Dim dtTotalTrial As New DataTable
    Dim dtTrial As New DataTable
    Dim dtCourseSubjectTrial As New DataTable
    Dim dtCopyCourseSubjectTrial As New DataTable
    Dim SettingScoreSheet As String
    Dim TotalMark As Integer

    Public dt As New DataTable
    Dim clsDataset As New clsDataset

    Dim mobFlag As Boolean
    Dim mailFlag As Boolean
    Dim SendSmsCount As Integer
    Dim TotalSmsCount As Integer

    Private Const cnstFormCaption As String = "Assessment Report "
    Dim customDivisionId As String
    Dim customCourseId As String
    Dim customAssessId As String
    Dim customTrialId As String
    Dim clscustomarray As New clsCustomArray
    Dim ctrl As ComboBox
    ''' <summary>
    ''' Upper bound 50 gives 51 integer slots, at indexes 0 to 50.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim txtVl As Integer
    Dim rowchecknum As Integer
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    Dim chkLod As Integer
    Dim dsCustom As New DataSet
    Dim arrayId As Array
    Dim cmbString As String
    Dim distinctMaxMark As Boolean = False
    Dim dtTrialCount As New DataTable
    ''' <summary>
    ''' Public number and string options default to 0, "NO" and empty, for a caller to set before
    ''' use.
    ''' </summary>
    Public strParamMark As Integer = 0
    Public StrMarkOnly As String = "NO"
    Public ConvertToWeight As Integer = 0
    Public ConvertToVisible As String = ""
    Dim drTotalMaxMark As DataRow

    ''' <summary>
    ''' Field initializers above have already run when this body starts, so every list, table and
    ''' helper object exists before the controls are built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is disposed only on an explicit Dispose call and only when it exists.
            ' The Finally makes sure the base form is still disposed if this step throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
