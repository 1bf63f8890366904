' Declares the controls and per-instance state of a Windows Forms form that also implements
' IObserver: combo boxes, buttons, labels, check boxes, a date picker, a DataGridView with a
' context menu, and Office Excel interop references. The constructor builds every WithEvents
' control through InitializeComponent, so those fields stay Nothing until construction finishes.
' Dispose releases the components container and then always hands off to the base form's disposal.
Imports RALLEREL.MIS.Bll
Imports RALLEREL.MIS.Core
Imports RALLEREL.MIS.Base
Imports RALLEREL.MIS.Bll.SystemSetupBLL
Imports RALLEREL.MIS.Bll.StandardSetupformBLL
Imports RALLEREL.MIS.Bll.ScholasticBLL
Imports RALLEREL.MIS.Core.UserDefinedException
Imports RALLEREL.MIS.Common.DataCapture
Imports RALLEREL.MIS.Core.DatabaseKey
Imports RALLEREL.MIS.Common
Imports System.Transactions
Imports RALLEREL.MIS.Common.ExcelUtil
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Container for designer-created components. It may be Nothing, so Dispose checks it before
    ''' releasing it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnPopupTeacher As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cboTeacher As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblOptionMandatory As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMaxMark As System.Windows.Forms.TextBox
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents cboOption As System.Windows.Forms.ComboBox
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cboPart As System.Windows.Forms.ComboBox
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents chkAvoidStudents As System.Windows.Forms.CheckBox
    Friend WithEvents lblMaxMark As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents gbTrialMarkEntry As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvToolMarkEntry As System.Windows.Forms.DataGridView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkBlankRpt As System.Windows.Forms.CheckBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnCheckedTeacher As System.Windows.Forms.Button
    Friend WithEvents cboCheckedBy As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Private toolNo As Integer = 0
    Private statusTool As String
    Private dtUserLck As New DataTable
    Private dtToolLck As New DataTable
    Private Tool As String = String.Empty
    Private dtcolCount As New DataTable
    Private dt As New DataTable
    Private dtToolEntry As New DataTable

    ''' <summary>
    ''' Fixed positions 0 through 4, declared as Const Byte so every reference shares one
    ''' compile-time value that cannot be reassigned at run time.
    ''' </summary>
    Private Const cxTrialEntryDetId As Byte = 0
    Private Const cxClassNo As Byte = 1
    Private Const cxAdmissionNo As Byte = 2
    Private Const cxName As Byte = 3
    Private Const cxAttendance As Byte = 4
    Private colIndex As Integer

    ''' <summary>
    ''' Compile-time constant of 25, held in a Byte, so any value up to 255 fits without changing
    ''' the type.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25
    Private status As Integer
    Private trialEntryId As Long
    Private trialEntryById As Long   '--User unique id-in case of multiple users using s/w at a time
    Private courseSubjectTrialId As Long
    Private gradeTypeId As Integer
    Private entryMethod As String
    Private ht As New Hashtable

    Private flagDelete As Integer
    Private valueChanged As Boolean = False
    Private userPowerLock As String = String.Empty

    Private ToolList As New ArrayList
    Private maxList As New List(Of String)
    Private PexistConvert As Boolean
    Private TexistConvert As Boolean
    Private colGradeIndexList As New List(Of Integer)
    ''' <summary>
    ''' These two fields are Public, so code outside the form can read or replace them directly,
    ''' unlike the Private state around them.
    ''' </summary>
    Public htdesList As New Hashtable
    Public FromForm As String
    ''' <summary>
    ''' Despite its prefix, this is an ordinary instance field rather than a Const. It starts as the
    ''' literal text shown and can be reassigned at run time.
    ''' </summary>
    Private cnstFormCaption As String = "Tool Mark Entry"
    Private PasteRow As Integer
    Private PasteCol As Integer
    Private CellEditFlag As Boolean
    Private MouseRightClick As Boolean
    Private ColourRow As Integer

    ' Excel rellated declarations
    Private appXL As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' Office interop references that start as Nothing. Once assigned, they wrap COM objects whose
    ''' lifetime is separate from this form's Dispose, which releases only the components container.
    ''' </summary>
    Private wbXl As Microsoft.Office.Interop.Excel.Workbook
    Private wsXl As Microsoft.Office.Interop.Excel.Worksheet
    Private xRow As Long
    Private strError As String
    Private PValues As String

    ''' <summary>
    ''' The 26 capital letters in order, so a zero-based index maps to one letter. For example,
    ''' Alphabet.Chars(2) gives "C", and Mid(Alphabet, 3, 1) gives the same letter with one-based
    ''' counting.
    ''' </summary>
    Private Alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

    Private tempFinalId As Integer
    Private popupPosition As String

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched. Until it does, every
    ''' WithEvents field is Nothing, and no designer event handlers are attached.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The attribute makes the debugger step over this method as non-user code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the call comes from finalization, so the managed components
            ' are skipped. Only an explicit Dispose with a non-Nothing container releases them.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form's cleanup still runs if components.Dispose
            ' throws. The exception then continues to propagate after the base call.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
