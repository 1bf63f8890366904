' Declares the state of the assessment tool merge form, mostly lock tables, id lists, counters and
' caches of marks and subjects, and a constructor that builds its designer controls.
Imports System.Math
Imports System.Data.SqlClient

Partial Public Class frmAssessmentToolMerge


#Region "Initializations"

    ''' <summary>
    ''' Assigning Nothing to an Integer gives its default, so toolNo starts at 0.
    ''' </summary>
    Private toolNo As Integer = Nothing
    ''' <summary>
    ''' These tables are created with the form, unlike GetMaxMarkDt and the other DataTables
    ''' declared without New, which stay Nothing until assigned.
    ''' </summary>
    Dim dtUserLck As New DataTable
    Dim dtToolLck As New DataTable
    Dim Tool As String = String.Empty
    Dim dtcolCount As New DataTable
    Dim cnstFormCaption As String = "Assessment Tool Merge"
    Dim Count As Integer
    Dim MaxMark As Integer

    Dim subjectIds As String = ""
    Dim TrialNonPromIds As String = ""
    Dim countSub As Integer = 0
    Dim TotalStudCount As Integer
    Dim IncstudCnt As Integer
    Dim clscustomarray As New clsCustomArray
    Dim cmbString As String
    Dim ctrl As ComboBox
    Dim GetMaxMarkDt As DataTable
    Dim CourseSubjectTrailId As Integer
    Dim valuezero As Integer = 0
    Dim courseSubjectTrialId As Long
    Dim PexistConvert As Boolean
    Dim TexistConvert As Boolean
    Dim userPowerLock As String = String.Empty
    Private convertMarkDt As DataTable
    Dim dtCourseSubjectId As DataTable
    Dim dtAdmissionNo As DataTable
    Dim dtSubject As DataTable
    Dim dtSubjectOnly As DataTable
    Dim ToolEntryDone As Integer = 0
    Dim MarkEntryDoneorNot As String = "NO"
    Dim ToolNotSet As String = "NO"

    Dim dsCustom As New DataSet
    ''' <summary>
    ''' A VB bound of 50 gives 51 slots, indexes 0 through 50.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim customSubjectId As String
    Dim PValues As String
    Dim chkLod As Integer
    Dim index As Integer
    Dim arrayId As Array
    Dim tempFinalId As Integer

    Private popupPosition As String

#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control on the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
