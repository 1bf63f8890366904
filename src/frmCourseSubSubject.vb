' Holds the designer-side declarations for a Windows Forms window that edits course sub-subjects:
' its controls, plus the form-level fields that the form's event code shares. The controls include
' combo-box filters, two data grids, a popup panel with a checked list, and action buttons. The
' constructor builds the controls through InitializeComponent before any other code can use them.
' Dispose releases the designer's component container and then hands off to the base form.
Option Explicit On

Imports System.Data.OleDb
Imports System.Exception
Imports TabletSmartClient
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCourseSubSubject
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents gbCourseSubject As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaxMark As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxMark As System.Windows.Forms.Label
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboSection As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvCourseSubSubject As System.Windows.Forms.DataGridView
    Friend WithEvents btnCloseTool As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents dgvsub As System.Windows.Forms.DataGridView
    Friend WithEvents txtSubSubjectMaxMark As System.Windows.Forms.TextBox
    Friend WithEvents lblToolMaxMark As System.Windows.Forms.Label
    Friend WithEvents pnlCustom As System.Windows.Forms.Panel
    Friend WithEvents chkCustomSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnCustomCancel As System.Windows.Forms.Button
    Friend WithEvents btnCustomOK As System.Windows.Forms.Button
    Friend WithEvents lstCustom As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label

    ''' <summary>
    ''' New Color() gives an empty color with no ARGB value, so this stays unset until code assigns
    ''' a real color.
    ''' </summary>
    Public gInactiveRowColor As Color = New Color()
    Dim strQry As String
    Dim coursePartId As Integer
    Dim cmd As OleDbCommand
    Dim dt As DataTable

    ''' <summary>
    ''' Column positions in the sub-subject grid, running from 0 to 6. If grid columns are added or
    ''' reordered, these must be updated together so cell lookups by index still hit the intended
    ''' column.
    ''' </summary>
    Private Const cxCourseSubSubjectTrialId As Byte = 0
    Private Const cxSlNo As Byte = 1
    Private Const cxSubjectId As Byte = 2
    Private Const cxSubject As Byte = 3
    Private Const cxMaxScore As Byte = 4
    Private Const cxSlOrder As Byte = 5
    Private Const cxExists As Byte = 6

    Dim totTrialMaxMark As Integer       ' class level variable

    Private Const cnstFirstRow As Byte = 0

    Private existSubSubject As Boolean = False
    Dim maxMarkEqualCheck As Boolean
    Dim maxMarkEqualCheckForSave As Boolean = True
    Dim maxMarkLessOrGreater As Boolean     'To check if the maxmark is lessorgreat
    Private saveRefreshFlag As Boolean

    Dim blnSelectionChange As Boolean

    Private toolGridColIndex As Integer
    Private toolGridRowIndex As Integer

    ''' <summary>
    ''' Column positions 0 and 1 for the popup tool list, kept separate from the main grid's column
    ''' constants.
    ''' </summary>
    Private Const cxPopToolId As Byte = 0
    Private Const cxPopTool As Byte = 1

    Private cnstFormCaption As String = "Course Sub Subject "
    Private blView As Boolean = False
    ''' <summary>
    ''' Starts as the text "-1" produced by CStr(-1), so any comparison against it must use the
    ''' string form.
    ''' </summary>
    Private courseSubTrialId As String = CStr(-1)
    Private courseSubTrialId2 As String
    Private maxScoreVisible As Boolean = True
    Dim dtCourseSubSubject As New DataTable

    ''' <summary>
    ''' Row count of 25, held in a Byte, so any value above 255 would not fit.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25

    ''' <summary>
    ''' Int64 starting at -1; code comparing it with other trial ids should allow for this starting
    ''' value.
    ''' </summary>
    Dim CourseSubSubjectTrialId As Int64 = -1

    Dim dtSubSubjectId As New DataTable
    Dim isExistinTrialMarkEntryStatus As Boolean = False
    Dim dtcheckexistingentry As DataTable
    ''' <summary>
    ''' Visual Basic array declarations give the upper bound, so strarray holds 51 integers (indexes
    ''' 0 to 50) and cntArray holds two (0 and 1).
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl As Integer
    Dim cntCont As Integer
    Dim membCnt As Integer
    Dim rowchecknum As Integer
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    Dim dsCustom As New DataSet
    Dim customCourseId As String
    Dim arrayId As Array
    Dim ctrl As ComboBox
    Dim chkLod As Integer
    Dim clscustomarray As New clsCustomArray
    Dim cmbString As String
    Dim cmbsubString As String
    Dim AssessmentId As Integer
    Dim strEssOnlineSchoolId As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False when the call comes from the finalizer, and then managed
            ' components are left alone. The Nothing check covers a form whose designer created no
            ' components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form still releases its window handle and controls
            ' even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
