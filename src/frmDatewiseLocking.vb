' Declares the controls, fixed positions and working fields of the frmDatewiseLocking form, and
' releases its component container when the form is disposed. The constructor calls
' InitializeComponent first, which creates and assigns the WithEvents control fields before any
' handler can use them. The fields under "Variable" are form-level state, so they hold their
' values across events for as long as the form instance lives.
Imports Microsoft.Reporting.WinForms
Imports System.Data.SqlClient
Imports eSSOnline

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' Components are released only on an explicit Dispose(True), not during finalization;
            ' the Nothing check covers a form that never created a container.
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
    ''' WithEvents lets Handles clauses attach to these controls once InitializeComponent assigns
    ''' them.
    ''' </summary>
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cboUser As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnLock As System.Windows.Forms.Button
    Friend WithEvents btnUnlock As System.Windows.Forms.Button
    Friend WithEvents tvAvoidStructure As System.Windows.Forms.TreeView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTemp As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgvUserPower As System.Windows.Forms.DataGridView
    Friend WithEvents pnlCustom As System.Windows.Forms.Panel
    Friend WithEvents chkCustomSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnCustomCancel As System.Windows.Forms.Button
    Friend WithEvents btnCustomOK As System.Windows.Forms.Button
    Friend WithEvents lstCustom As System.Windows.Forms.ListView
    Friend WithEvents linklblLocking As System.Windows.Forms.LinkLabel

#Region "Constants"

    ''' <summary>
    ''' Stored as Byte, so the value must stay between 0 and 255.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25

    ''' <summary>
    ''' These positions run 0 through 12 with no gaps or repeats, giving thirteen slots; cxDate = 11
    ''' is the twelfth. Inserting a position means renumbering every constant after it.
    ''' </summary>
    Private Const cxFinalId As Byte = 0
    Private Const cxDivisionId As Byte = 1
    Private Const cxDivision As Byte = 2
    Private Const cxSubjectTrialId As Byte = 3
    Private Const cxSubjectName As Byte = 4
    Private Const cxFinalOptid As Byte = 5
    Private Const cxOptSubjectid As Byte = 6
    Private Const cxOptSubjectName As Byte = 7
    Private Const cxFinalToolid As Byte = 8
    Private Const cxToolid As Byte = 9
    Private Const cxToolName As Byte = 10
    Private Const cxDate As Byte = 11
    Private Const cxStatus As Byte = 12


#End Region


#Region "Variable"
    ''' <summary>
    ''' With As New on a multi-variable Dim, Visual Basic creates a separate DataTable for each
    ''' name, so the four tables are not shared.
    ''' </summary>
    Dim dtParent, dtChild, dtLeaf, dtFill As New DataTable
    ''' <summary>
    ''' VB array bounds are upper indexes: strarray holds 51 elements (0 to 50) and cntArray holds 2
    ''' (0 and 1).
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cntArray(1) As Integer
    ''' <summary>
    ''' All of these start at 0 on each new form instance.
    ''' </summary>
    Dim txtVl, cntCont, membCnt, rowchecknum, index, contn1, index1 As Integer
    Dim dsCustom As New DataSet
    Dim customCourseId As String
    Dim arrayId As Array
    Dim ctrl As ComboBox
    Dim chkLod As Integer
    ''' <summary>
    ''' These strings start as Nothing, not as empty strings.
    ''' </summary>
    Dim cmbString, cmbsubString As String
    Dim clscustomarray As New clsCustomArray
    ''' <summary>
    ''' Each of these three names also gets its own new DataTable.
    ''' </summary>
    Dim dtUsrPwrFnl, dtUsrPwrFnlOpt, dtUsrPwrFnlTool As New DataTable
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
