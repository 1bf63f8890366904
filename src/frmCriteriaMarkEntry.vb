' Holds the state and cleanup for a Windows Forms form that implements IObserver. Its fields keep
' DataTables, fixed grid column positions, copy-and-paste positions and Excel interop objects. The
' constructor builds the designer controls. Dispose frees the designer's component container
' before handing off to the base form.
Imports Microsoft.Office.Interop

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnExport As Button
    Friend WithEvents btnCheckedTeacher As Button
    Friend WithEvents cboCheckedBy As ComboBox
    Friend WithEvents Label14 As Label

#Region "Global Variable"

    'Form Property
    Private toolNo As Integer = 0
    Private statusTool As String
    Private dtUserLck As New DataTable
    Private dtToolLck As New DataTable
    Private Tool As String = String.Empty
    Private dtcolCount As New DataTable


    Private dt As New DataTable
    Private dtToolEntry As New DataTable
    Private dtCriteriaEntry As New DataTable

    ''' <summary>
    ''' These Byte constants fix grid column positions 0 through 3, so any code that indexes columns
    ''' with them depends on that column order.
    ''' </summary>
    Private Const cxTrialEntryDetId As Byte = 0
    Private Const cxAdmissionNo As Byte = 1
    Private Const cxClassNo As Byte = 2
    Private Const cxName As Byte = 3
    Private colIndex As Integer
    Private Const cnstGridMinRows As Byte = 25
    Private status As Integer
    Private trialEntryId As Long
    Private trialEntryById As Long
    Private courseSubjectTrialId As Long
    Private courseSubjectToolId As Long
    Private gradeTypeId As Integer
    Private entryMethod As String
    Private ht As New Hashtable
    Private flagDelete As Integer
    Private valueChanged As Boolean = False
    Private userPowerLock As String = String.Empty
    Private editColIndexList As New List(Of Integer)
    Private grandColIndexList As New List(Of Integer)
    Public FromForm As String

    'For Copy N Paste
    Public htdesList As New Hashtable
    Private PasteRow As Integer
    Private PasteCol As Integer
    Private PexistConvert As Boolean
    Private TexistConvert As Boolean


    Private dtTools As DataTable = New DataTable
    Private dtCriterias As DataTable = New DataTable


    Private cnstFormCaption As String = "Criteria Mark Entry"

    Private CellEditFlag As Boolean
    Private MouseRightClick As Boolean
    Private ColourRow As Integer

    ''' <summary>
    ''' The Excel application, workbook and worksheet are kept as fields, so the references persist
    ''' between method calls on the form.
    ''' </summary>
    Private appXL As Excel.Application
    Private wbXl As Excel.Workbook
    Private wsXl As Excel.Worksheet
    Private xRow As Long
    Private xCol As Long
    Private strError As String
    Private PValues As String
    ''' <summary>
    ''' A zero-based index into this 26-letter string yields one letter; for example, index 2 gives
    ''' C.
    ''' </summary>
    Private Alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

    Private tempFinalId As Integer
    Private popupPosition As String

#End Region

    ''' <summary>
    ''' InitializeComponent must run here so the designer controls exist before any other member
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's Dispose still runs even if disposing the
        ' components throws.
        Try
            ' The components container is disposed only on an explicit Dispose call and only when
            ' it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
