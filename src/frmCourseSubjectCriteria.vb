' Code-behind half of a Windows Forms form for editing criteria per course, subject and tool,
' built around two DataGridViews and a set of cascading combo boxes. It declares the form's
' controls as WithEvents fields, fixes grid column positions as Byte constants, and holds instance
' fields for ids, query text, DataTables and flags that the form's handlers share for the form's
' lifetime. The constructor calls InitializeComponent, so controls exist as soon as New returns.
' Dispose releases the designer's component container before the base form cleans up.
Imports System.Data.OleDb
Imports eSSOnline

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCourseSubjectCriteria
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form still disposes its handle and child controls even
        ' if disposing the component container throws.
        Try
            ' Managed components are only touched when disposing is True, meaning Dispose was
            ' called explicitly rather than from finalization; components stays Nothing when no
            ' designer component needed a container.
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
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new control to a
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents chkCustomSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnCustomCancel As System.Windows.Forms.Button
    Friend WithEvents lstCustom As System.Windows.Forms.ListView
    Friend WithEvents PnlCustom As System.Windows.Forms.Panel
    Friend WithEvents btnCustomOK As System.Windows.Forms.Button
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents grpCSC As System.Windows.Forms.GroupBox
    Friend WithEvents cboTool As System.Windows.Forms.ComboBox
    Friend WithEvents lblTool As System.Windows.Forms.Label
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents lblTerm As System.Windows.Forms.Label
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cboPart As System.Windows.Forms.ComboBox
    Friend WithEvents lblPart As System.Windows.Forms.Label
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents cboSection As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblSection As System.Windows.Forms.Label
    Friend WithEvents lblCourse As System.Windows.Forms.Label
    Friend WithEvents lblAssessment As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents dgvCourseSubjectCriteria As System.Windows.Forms.DataGridView
    Friend WithEvents btnShow As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtMaxMark As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxMark As System.Windows.Forms.Label
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents txtCriteriaMaxmark As System.Windows.Forms.TextBox
    Friend WithEvents lblTotalMaxmark As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label

    ''' <summary>
    ''' Holds a light grey Color boxed in an Object, so reading it as a Color requires a conversion.
    ''' </summary>
    Dim gInactiveRowColor As Object = Color.FromArgb(235, 235, 235)
    ''' <summary>
    ''' Byte constants limit these values to 0–255, which is ample for row counts and column
    ''' indexes.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25

    Const cnstFirstRow As Byte = 0


    ''' <summary>
    ''' Column positions in the two-column list grid: the id sits at 0 and the display text at 1.
    ''' </summary>
    Const cxListItemId As Byte = 0
    Const cxListItem As Byte = 1

    ''' <summary>
    ''' Column positions in the criteria grid, with the three ids first. Any code reading Cells by
    ''' these indexes depends on them matching the grid's actual column order, so changing one value
    ''' shifts what every lookup reads.
    ''' </summary>
    Const cxCourseSubjectToolCriteriaId As Byte = 0
    Const cxCourseSubjectTrialToolId As Byte = 1
    Const cxAssessmentCriteriaId As Byte = 2
    Const cxSlno As Byte = 3
    Const cxAssessmentCriteria As Byte = 4
    Const cxMaxScore As Byte = 5
    Const cxCriteriaOrder As Byte = 6
    Const cxExistCriteria As Byte = 7
    ''' <summary>
    ''' Record ids are held as Long.
    ''' </summary>
    Dim courseSubjectTrialToolId As Long
    Dim omd As OleDbCommand
    Dim oda As OleDbDataAdapter
    Dim courseSubjectToolCriteriaId As Long
    Dim coursesubjectTrial As String
    Dim courseSubToolTerm1Id As Long
    Dim courseSubToolTerm2Id As Long
    Dim courseSubjectToolId As Long
    Dim courseSubTrialId As Long
    Dim courseAssessmentCriteriaId As Long
    Dim strQry As String
    ''' <summary>
    ''' These objects are created once per form instance and shared by all of its handlers, so
    ''' contents left by one step remain visible to the next unless cleared.
    ''' </summary>
    Dim dt As New DataTable
    Dim clscustomarray As New clsCustomArray
    Dim ctrl As ComboBox
    ''' <summary>
    ''' VB array bounds are inclusive: strarray has 51 slots (0–50) and cntArray has two (0–1).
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
    Dim arrayId As Array
    Dim cmbString As String
    Dim blnSelectionChange As Boolean
    ''' <summary>
    ''' Same values as cxListItemId and cxListItem: 0 is the id and 1 is the text.
    ''' </summary>
    Const cxPopCriteriaId As Byte = 0
    Const cxPopCriteria As Byte = 1
    Dim strWhere As String
    Dim savedMaxScore As String
    Dim maxscoreTrial As Integer
    Dim courseId As String
    Dim partId As String
    Dim customCourseId, customSubjectId, considerpromotion As String
    Dim dgvItemRowIndex As Integer
    Dim dgvItemColIndex As Integer
    ''' <summary>
    ''' Only these flags and maxTotal are explicitly initialized; maxScoreVisible starts True and
    ''' the others start False or 0.
    ''' </summary>
    Dim ioSubject As Boolean = False
    Dim s As Integer
    Dim d As Integer
    Dim maxTotal As Integer = 0
    Dim onesmslen As Integer
    Dim load As Integer
    Dim chkLod As Integer
    Dim ch As Integer
    Dim maxScoreVisible As Boolean = True
    Dim existCriteria As Boolean = False

    Dim strSelSubgrpId As String
    Dim strSelASubgrpId As String
    Dim strSelCont As String
    Dim contDt As New DataTable
    Dim contFdt As New DataTable
    Dim contPdt As New DataTable
    Dim dtCriteriaId As New DataTable

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
