' Designer-generated partial Windows Form that declares its controls and working fields,
' initializes through InitializeComponent in its constructor, and releases its component container
' when disposed.
Imports Microsoft.Reporting.WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmGradeCountRpt
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CboPart As ComboBox
    Friend WithEvents btnSelStudent As Button
    Friend WithEvents Grpmain As GroupBox
    Friend WithEvents pnlgradeno As Panel
    Friend WithEvents rbngradeLesser As RadioButton
    Friend WithEvents rbngradeGreater As RadioButton
    Friend WithEvents rbngradeAll As RadioButton
    Friend WithEvents ChkPromotionBased As CheckBox
    Friend WithEvents lblAssessStar As Label

    Dim DtRpt As New DataTable
    Dim LoadFlag As Boolean
    Dim strStudentId As String
    Dim strSelCont As String
    Dim strQry As String
    Dim strSelAssessment As String

    ''' <summary>
    ''' Ht and DtRpt exist from construction, while the string fields start as Nothing and
    ''' MainPartId as 0 until assigned.
    ''' </summary>
    Dim Ht As New Hashtable
    Dim Str1, Str2, Str3, Str4, Str5 As String
    Dim MainPartId As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees MyBase.Dispose runs even if disposing the container throws.
        Try
            ' Managed components are released only on explicit disposal and only when the
            ' container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
