' Declares the controls and shared form-level state for a Windows Forms window built around
' student, subject, assessment and trial combo boxes, chart-style and grouping radio buttons, and
' a custom list-selection area. Every field here is class-wide, so all methods of this partial
' class read and change the same values. Construction runs InitializeComponent, and Dispose
' releases the component container before the base form.
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmStudentPerformanceGraph
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    Friend WithEvents lblAssessment As System.Windows.Forms.Label
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents cboStudent As System.Windows.Forms.ComboBox
    Friend WithEvents btnSelStudents As System.Windows.Forms.Button
    Friend WithEvents lblAssessStar As System.Windows.Forms.Label
    Friend WithEvents lblAssess As System.Windows.Forms.Label
    Friend WithEvents DsAllotmentReport1 As RALLEREL.dsAllotmentReport
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' WithEvents lets other methods of this class handle these controls' events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents rbnLine As System.Windows.Forms.RadioButton
    Friend WithEvents rbnBar As System.Windows.Forms.RadioButton
    Friend WithEvents rbnAssessment As System.Windows.Forms.RadioButton
    Friend WithEvents rbnSubject As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlCustom As System.Windows.Forms.Panel
    Friend WithEvents chkCustomSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnCustomCancel As System.Windows.Forms.Button
    Friend WithEvents btnCustomOK As System.Windows.Forms.Button
    Friend WithEvents lstCustom As System.Windows.Forms.ListView

    Dim studArray As Array
    Dim strStudentId As String
    Dim strSelCont As String
    Dim strQry As String
    Dim strQry1 As String
    Dim strSelAssessment As String
    ''' <summary>
    ''' One command object is created with the form and shared by every method that uses it.
    ''' </summary>
    Dim cmd As New OleDbCommand
    Dim customCourseId As String
    Dim assCount As Integer
    Dim ctrl As ComboBox
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    ''' <summary>
    ''' VB array bounds are inclusive, so strarray has 51 slots (0 to 50) and cntArray has 2 (0 and
    ''' 1).
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl As Integer
    Dim cntCont As Integer
    Dim membCnt As Integer
    Dim rowchecknum As Integer
    Dim dsCustom As New DataSet
    Dim arrayId As Array
    Dim chkLod As Integer
    Dim cmbString As String
    Dim cmbsubString As String
    Dim clscustomarray As New clsCustomArray
    ''' <summary>
    ''' These four flags hold strings and start as "NO", not as Booleans.
    ''' </summary>
    Dim subWise As String = "NO"
    Dim assmWise As String = "NO"
    Dim barGraph As String = "NO"
    Dim lineGraph As String = "NO"
    Dim flagv As Integer = 0

    ''' <summary>
    ''' Code added to the constructor should follow InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' When disposing is False, the container is left untouched and only base cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
