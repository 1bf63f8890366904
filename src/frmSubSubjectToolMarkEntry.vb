' Declares the controls, working fields and Excel interop handles of a Windows Forms window for
' entering marks, as the designer-generated half of a partial class. The constructor builds the
' controls through InitializeComponent, and Dispose releases the designer's component container.
' The other fields are shared state for the form's other part, so their initial values are what
' that code first sees.
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkBlankRpt As CheckBox
    Friend WithEvents btnImport As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnPopupTeacher As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents cboTeacher As ComboBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents dtpDate As DateTimePicker
    Friend WithEvents Label19 As Label
    Friend WithEvents gbTrialMarkEntry As GroupBox
    Friend WithEvents btnView As Button
    Friend WithEvents Label17 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents lblOptionMandatory As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtMaxMark As TextBox
    Friend WithEvents cboTrial As ComboBox
    Friend WithEvents cboTerm As ComboBox
    Friend WithEvents cboAssessment As ComboBox
    Friend WithEvents cboSubSubject As ComboBox
    Friend WithEvents cboSubject As ComboBox
    Friend WithEvents cboDivision As ComboBox
    Friend WithEvents cboCourse As ComboBox
    Friend WithEvents chkAvoidStudents As CheckBox
    Friend WithEvents lblMaxMark As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents dgvSubSubjectToolMarkEntry As DataGridView
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents cboPart As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents btnCheckedTeacher As Button
    Friend WithEvents cboCheckedBy As ComboBox
    Friend WithEvents Label9 As Label

    ''' <summary>
    ''' Held as an instance field rather than a Const, so each form instance carries its own copy of
    ''' the caption text.
    ''' </summary>
    Dim cnstFormCaption As String = "Sub Subject Tool Mark Entry"
    ''' <summary>
    ''' Starts False, so a freshly opened form reports no pending edits until something sets it.
    ''' </summary>
    Dim valueChanged As Boolean = False
    Dim existConvert As Boolean
    Dim flagDelete As Integer
    Dim SubSubjectTrialEntryId As Long
    Dim SubSubjectTrialEntryById As Long
    Dim CourseSubSubjectTrialId As Long
    Dim gradeTypeId As Integer
    Dim entryMethod As String

    Dim ht As New Hashtable
    Dim dt As DataTable
    Dim dtSubSubjectToolEntry As New DataTable

    Dim courseSubjectTrialId As Long

    ''' <summary>
    ''' Fixed grid positions 0 to 4 as Byte constants, so any added position must stay within 0 to
    ''' 255 and must not collide with these five.
    ''' </summary>
    Const cxSubSubjectTrialEntryDetId As Byte = 0
    Const cxClassNo As Byte = 1
    Const cxAdmissionNo As Byte = 2
    Const cxName As Byte = 3
    Const cxAttendance As Byte = 4
    Dim colIndex As Integer

    ''' <summary>
    ''' A Byte constant, so this minimum row count of 25 cannot exceed 255.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25
    Dim status As Integer
    Dim ColourRow As Integer

    Dim colGradeIndexList As New List(Of Integer)
    Dim maxList As New List(Of String)

    Dim PasteRow As Integer
    Dim PasteCol As Integer
    Dim CellEditFlag As Boolean
    Dim MouseRightClick As Boolean

    ''' <summary>
    ''' The Excel application, workbook and worksheet are instance fields, so one set is shared by
    ''' all code in this form for its lifetime.
    ''' </summary>
    Private appXL As Excel.Application
    Private wbXl As Excel.Workbook
    Private wsXl As Excel.Worksheet
    Dim xRow As Long
    Dim strError As String


    Dim PValues As String
    Dim Alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    ''' <summary>
    ''' Initialised to String.Empty rather than Nothing, so string methods called on it before any
    ''' assignment do not throw.
    ''' </summary>
    Dim userPowerLock As String = String.Empty
    Dim popupPosition As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone and only the base cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
