' A Windows Forms dialog with combo boxes for course, section, subject, sub subject, term,
' assessment and trial, grids for tools and their maximum marks, and buttons to view, save,
' delete, refresh and close. Besides the controls, it keeps per-form state: several Long ids
' starting at -1, DataTables, flags for view, edit and grid-empty modes, and fixed grid column
' positions. The constructor builds the controls through InitializeComponent, and Dispose releases
' the designer component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCourseSubSubjectTool
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkbxshowinReportCard As System.Windows.Forms.CheckBox
    Friend WithEvents lblToolMaxMark As System.Windows.Forms.Label
    Friend WithEvents txtMaxMark As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxMark As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtToolMaxMark As System.Windows.Forms.TextBox
    Friend WithEvents dgvTool As System.Windows.Forms.DataGridView
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnCloseTool As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cboSubSubject As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboSection As System.Windows.Forms.ComboBox
    Friend WithEvents gbCourseSubject As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvCourseSubjectTool As System.Windows.Forms.DataGridView
    Friend WithEvents Label12 As System.Windows.Forms.Label

    ''' <summary>
    ''' Every id field starts at -1 rather than 0. The Term1 to Term3 ids are three separate slots,
    ''' so a fourth term would need another field.
    ''' </summary>
    Dim coursePartId As Long = -1
    Dim courseSubSubjectTrialId As Long = -1
    Dim courseSubSubjectTrialTerm1Id As Long = -1
    Dim courseSubSubjectTrialTerm2Id As Long = -1
    Dim courseSubSubjectTrialTerm3Id As Long = -1
    Dim courseSubSubjectTrialToolId As Long = -1
    Dim SubSubTrialId As Long = -1

    Public gInactiveRowColor As System.Drawing.Color

    Dim blView As Boolean = False
    Dim dt As DataTable
    Dim dtDelete As DataTable
    Dim strQry As String
    Dim totTrialMaxMark As Integer
    ''' <summary>
    ''' These popup columns reuse indexes 0 and 1, which the course tool constants below also use.
    ''' An index only makes sense for the grid it is applied to.
    ''' </summary>
    Const cxPopToolId As Byte = 0
    Const cxPopTool As Byte = 1
    Dim toolGridRowIndex As Integer
    Dim toolGridColIndex As Integer

    ''' <summary>
    ''' Column positions are stored as Byte constants, so reordering or inserting grid columns means
    ''' renumbering cxCourseSubToolId through cxExists together. cnstGridMinRows is 25.
    ''' </summary>
    Const cnstFirstRow As Byte = 0
    Const cnstGridMinRows As Byte = 25
    Const cxCourseSubToolId As Byte = 0
    Const cxSlNo As Byte = 1
    Const cxToolId As Byte = 2
    Const cxTool As Byte = 3
    Const cxMaxScore As Byte = 4
    Const cxSlOrder As Byte = 5
    Const cxExists As Byte = 6

    Dim dtCourseSubTool As New DataTable
    Dim dtSubjectToolId As New DataTable
    Dim blnSelectionChange As Boolean
    Dim existTool As Boolean = False
    Dim maxScoreVisible As Boolean = True
    Dim flagGridEmpty As Boolean = False
    Dim editmode As Boolean
    ''' <summary>
    ''' The caption is a Dim field, not a Const, so it is per instance and can be reassigned at run
    ''' time.
    ''' </summary>
    Dim cnstFormCaption As String = "Course Sub Subject Tool"
    Private isExistinToolMarkEntryStatus As Boolean = False
    Private strEssOnlineSchoolId As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the component container throws.
        Try
            ' The container is only disposed on an explicit Dispose call (disposing True) and when
            ' it exists. A finalizer call (False) skips it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
