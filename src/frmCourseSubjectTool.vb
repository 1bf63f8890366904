' Holds the state of a partial form that implements IObserver: identifier fields that start at -1,
' data tables created empty, flags, and Byte constants used as index positions; the constructor
' only runs InitializeComponent.
Option Strict On
Option Explicit On
Imports System.Math
Imports eSSOnline.Client
Imports System.Web
Imports Newtonsoft.Json

Partial Public Class frmCourseSubjectTool : Implements IObserver

    ''' <summary>
    ''' Each of these five identifiers starts at -1 rather than 0.
    ''' </summary>
    Private courseSubTrialId As Long = -1
    Private courseSubTrialTerm1Id As Long = -1
    Private courseSubTrialTerm2Id As Long = -1
    Private courseSubTrialTerm3Id As Long = -1
    Private courseSubTrialToolId As Long = -1
    ''' <summary>
    ''' Because of New, these tables exist and are empty before any method runs, unlike dt, which
    ''' starts as Nothing.
    ''' </summary>
    Private dtCourseSubTool As New DataTable
    Private dtSubjectToolId As New DataTable
    Private blView As Boolean = False
    Private totTrialMaxMark As Integer
    Dim editmode As Boolean
    Private cnstFormCaption As String = "Course Subject Tool"  'text to be displayed in the application's title bar.
    Private strQry As String
    Dim dt As DataTable
    Private Const cxPopToolId As Byte = 0, cxPopTool As Byte = 1
    Private toolGridRowIndex As Integer, toolGridColIndex As Integer

    Private Const cnstFirstRow As Byte = 0
    Private Const cnstGridMinRows As Byte = 25

    ''' <summary>
    ''' These index constants run without gaps from 0 to 6.
    ''' </summary>
    Private Const cxCourseSubToolId As Byte = 0

    Private Const cxSlNo As Byte = 1
    Private Const cxToolId As Byte = 2, cxTool As Byte = 3, cxMaxScore As Byte = 4
    Private Const cxSlOrder As Byte = 5, cxExists As Byte = 6

    Public gInactiveRowColor As New Color
    Private blnSelectionChange As Boolean

    Private existTool As Boolean = False
    Private maxScoreVisible As Boolean = True
    Private flagGridEmpty As Boolean = False
    Private isExistinToolMarkEntryStatus As Boolean = False
    Private dtAllot As New DataTable
    Dim strEssOnlineSchoolId As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
