' A Windows form titled "Assessment Merge" that takes observer notifications through IObserver and
' keeps its working state in form-level fields: data tables, ids, counts and flags. Its
' constructor builds the designer controls, and its Dispose releases the designer component
' container.
Imports System.ComponentModel
Imports System.Threading.Thread
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form
    Implements IObserver

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers on this form bind to these controls with Handles clauses.
    ''' </summary>
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnCheckedTeacher As System.Windows.Forms.Button
    Friend WithEvents cboCheckedBy As ComboBox
    Friend WithEvents Label26 As Label

    Private toolNo As Int32 = 0
    Dim Count As Integer
    Dim MaxMark As Integer
    Dim CourseSubjectTrailId As Integer
    Dim convertMarkDt As DataTable
    Dim SubjectId As Integer
    Dim dtAdmissionNo As DataTable
    Dim dtSubject As DataTable
    Dim dtSubjectOnly As DataTable
    Dim userPowerLock As String = String.Empty
    Dim courseSubjectTrialId As Long
    Dim dsCustom As New DataSet
    Dim customSubjectId As String
    Dim PValues As String
    Dim chkLod As Int32
    Dim index As Int32
    ''' <summary>
    ''' VB array bounds are inclusive, so strarray(50) holds 51 integers, indexed 0 through 50.
    ''' </summary>
    Dim strarray(50) As Int32
    Dim arrayId As Array

    Dim clscustomarray As New clsCustomArray
    Dim cmbString As String
    Dim ctrl As ComboBox
    Dim subjectIds As String = ""
    Dim countSub As Int32 = 0
    Dim valuezero As Int32 = 0
    Dim GetMaxMarkDt As DataTable
    Dim dtCourseSubjectId As DataTable
    Dim TotalStudCount As Integer
    Dim IncstudCnt As Integer
    Dim PexistConvert As Boolean
    Dim TexistConvert As Boolean
    Dim cnstFormCaption As String = "Assessment Merge"
    Dim MarkEntryDoneorNot As String = "NO"
    Dim popupPosition As String

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents control fields stay Nothing until
    ''' it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False, managed components are left alone, and components may be
            ' Nothing if no container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
