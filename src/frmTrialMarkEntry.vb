' Holds the state and lifetime plumbing of a Windows form for assessment mark entry that
' implements IObserver. Its fields cover grid column positions, entry identifiers, edit and paste
' tracking, and Excel interop handles, and it has a constructor that builds the designer controls
' and a Dispose that releases them.
Imports daldaTec.DBUtils
Imports daldaTec.eFIVECONN
Imports daldaTec.PopupLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboCheckedBy As ComboBox
    Friend WithEvents Label9 As Label

    Dim toolNo As Integer = 0
    Dim dtPartDet As New DataTable, dt As New DataTable, status As Integer
    ''' <summary>
    ''' Fixed column indexes 0 to 9 for the grid, so code that indexes cells with them must stay in
    ''' step with the column layout.
    ''' </summary>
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
    ''' Its Byte type limits the value to the range 0 to 255.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25

    Dim trialEntryId As Long, trialEntryById As Long, courseSubjectTrialId As Long, gradeTypeId As Integer
    Dim entryMethod As String, ht As New Hashtable
    Dim flagDelete As Integer
    Dim valueChanged As Boolean = False
    Dim userPowerLock As String = String.Empty

    Dim PexistConvert As Boolean
    Dim TexistConvert As Boolean
#Region "'General Declaration"
    Dim cnstFormCaption As String = "Assessment Mark Entry"
    Public htdesList As New Hashtable
    Dim dtr As New DataTable
    Dim PasteRow, PasteCol As Integer
    Dim CellEditFlag, MouseRightClick As Boolean
    Dim ColourRow As Integer
    Dim appXL As Microsoft.Office.Interop.Excel.Application
    Dim wbXl As Microsoft.Office.Interop.Excel.Workbook
    Dim wsXl As Microsoft.Office.Interop.Excel.Worksheet
    Dim xRow As Long
    Dim strError As String
    Dim PValues As String
    Dim popupPosition As String

#End Region

    ''' <summary>
    ''' InitializeComponent runs first so the designer controls exist before any other code uses
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block disposes the base form even when releasing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
