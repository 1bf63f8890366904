' Declares the private state of a mark entry form: two data tables, several long identifiers, a
' run of byte constants numbered 0 to 9, flags, and Excel application, workbook and worksheet
' references. The constructor builds the designer controls, and the Dispose override frees the
' designer container before the base form is torn down.
Imports System.Data.SqlClient
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Reporting.WinForms
Imports System.Math
Imports RALLEREL.clsClasses

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try
            ' The container is released only on an explicit Dispose call, not from the finalizer,
            ' and is skipped when no components were created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label9 As System.Windows.Forms.Label

#Region "Local Variable"
    Private gradeTypeId As Integer
    Private entryMethod As String
    ''' <summary>
    ''' Both tables are created with the form, so they are not Nothing before first use.
    ''' </summary>
    Private dtPartDet As New System.Data.DataTable
    Private dt As New System.Data.DataTable
    Private ColourRow As Integer
    Private trialEntryId As Long
    Dim trialEntryById As Long

    Dim courseSubjectTrialId As Long
    Dim courseSubSubjectTrialId As Long

    Dim SubSubjectTrialEntryId As Long
    Dim SubSubjectTrialEntryById As Long

    Dim ht As New Hashtable     'Course Trial details
    Const cxTrialEntryDetId As Byte = 0
    Const cxClassNo As Byte = 1
    Const cxAdmissionNo As Byte = 2
    Const cxName As Byte = 3
    Const cxAttendance As Byte = 4
    Const cxMark As Byte = 5
    Const cxPercentage As Byte = 6
    Const cxGradeId As Byte = 7
    Const cxGrade As Byte = 8
    Const cxDescription As Byte = 9
    ''' <summary>
    ''' At 25 this sits outside the 0 to 9 run of constants above.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25
    Dim status As Integer
    Dim flagDelete As Integer
    Dim valueChanged As Boolean = False
    Dim PexistConvert As Boolean
    Dim existConvert As Boolean
    Dim cnstFormCaption As String = "Sub Subject Mark Entry"
    Public htdesList As New Hashtable
    Dim PasteRow As Integer, PasteCol As Integer
    Private CellEditFlag As Boolean
    Private MouseRightClick As Boolean

    ''' <summary>
    ''' These three stay Nothing until code assigns them.
    ''' </summary>
    Private appXL As Microsoft.Office.Interop.Excel.Application
    Private wbXl As Microsoft.Office.Interop.Excel.Workbook
    Private wsXl As Microsoft.Office.Interop.Excel.Worksheet

    Dim xRow As Long
    Dim strError As String
    Dim PValues As String

    ''' <summary>
    ''' Starting as String.Empty rather than Nothing lets string members be called before any
    ''' assignment.
    ''' </summary>
    Dim userPowerLock As String = String.Empty
    Dim popupPosition As String
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
