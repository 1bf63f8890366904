' Holds the state of a Windows Forms dialog: the designer's components container and controls (a
' student button and text box, course and division combo boxes, option check boxes and grade radio
' buttons), plus form-level fields that keep their values between calls. These fields include an
' OLE DB command and query text, many DataTables, Excel interop application and workbook
' references, row counters and totals. The constructor runs InitializeComponent before any control
' field can be used. Dispose frees the component container only when disposing is True, and it
' always hands on to the base Form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form is disposed even if disposing the component
        ' container throws.
        Try
            ' disposing is False when the call comes from a finalizer, and managed components must
            ' not be touched then. components stays Nothing when the designer created no component
            ' that needed the container, so the null check is required.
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
    ''' WithEvents lets Handles clauses attach event handlers to these controls. If a field is
    ''' assigned a different control, the handlers move from the old instance to the new one.
    ''' </summary>
    Friend WithEvents btnSelStudents As Button
    Friend WithEvents txtStudent As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents cboDivision As ComboBox
    Friend WithEvents cboCourse As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents course As Label
    Friend WithEvents chkShowGrandTotal As CheckBox
    Friend WithEvents chkShowTools As CheckBox
    Friend WithEvents btnDefaultValues As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents chkMergeAddSubjects As CheckBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents chkShowPromotionGrade As CheckBox
    Friend WithEvents rdbPromotionGrade As RadioButton
    Friend WithEvents rdbOverAllGrade As RadioButton
    Friend WithEvents rbnOverall As RadioButton
    Friend WithEvents chkAvoidGradeAddSubject As CheckBox
    Friend WithEvents chkShowGradeDescription As CheckBox
    Friend WithEvents chkClassTeacherSignature As CheckBox

    Dim cmd As OleDb.OleDbCommand
    Dim strQry As String
    Dim strSelStudCont As String
    Dim dbStudentstr As String

    Dim classTeacherSignaturePath As String
    Dim CbscLogoPath As String
    Dim schoolLogoPath As String
    Dim studentPhotoPath As String
    Dim signaturePath As String

    Dim address1 As String
    Dim address2 As String
    Dim address3 As String
    Dim address4 As String

    Dim abValue As String
    Dim schoolMinPer As Integer

    ''' <summary>
    ''' Starts False on every new form instance, because field initializers run again for each
    ''' construction.
    ''' </summary>
    Dim noData As Boolean = False
    'FOR PROMOTIONAL GRADE
    Dim promotionalSubjectCount As Integer

    Dim studentCount As Integer

    Dim hfTotal As Decimal
    Dim annualTotal As Decimal
    Dim term1Total As Decimal
    Dim term2Total As Decimal

    Dim gradeValue_Scholastic As String
    Dim gradeValue_Co_Scholastic As String

    Dim internalFullName As String = ""

    ''' <summary>
    ''' Both chart row counters start at 1 rather than 0.
    ''' </summary>
    Dim xChartRowTerm1 As Long = 1
    Dim xChartRowTerm2 As Long = 1

    Dim minPer As Integer

    Dim confirmCourse9Or10 As Boolean = False
    Dim promotedClass As String = ""
    Dim currentClass As String = ""

    ''' <summary>
    ''' Created with New, so these tables are never Nothing. They start with no columns or rows
    ''' until something fills them.
    ''' </summary>
    Dim dtConfirmCourses As New DataTable

    Dim termGrandGrade As String = ""
    Dim term2GrandGrade As String = ""
    Dim term1GrandGrade As String = ""

    Dim dtSubjects As New DataTable
    Dim dtAllSubjects As New DataTable
    Dim dtSubjectAdditional As New DataTable

    Dim dtAssessments As New DataTable
    Dim dtAssessmentsAdditional As New DataTable
    Dim dtStudentPersonalDetails As New DataTable
    Dim dtStudentOptionDetails As New DataTable
    Dim dtStudentMarkDetails As New DataTable
    Dim dtGradeDetails_Scholastic As New DataTable
    Dim dtGradeType_Scholastic As New DataTable

    Dim dtGradeDetails_Co_Scholastic As New DataTable
    Dim dtGradeType_Co_scholastic As New DataTable
    Dim dtRemarks As New DataTable
    Dim dtRankTerm1 As New DataTable
    Dim dtRankTerm2 As New DataTable
    Dim dtClassTeacher As New DataTable
    Dim dtGraphValuesTerm1 As New DataTable
    Dim dtGraphValuesTerm2 As New DataTable
    Dim dtGraphTerm1 As New DataTable
    Dim dtGraphTerm2 As New DataTable
    Dim dtGrade As New DataTable

    Dim dtPart2Subjects As New DataTable
    Dim dtPart2TrialMarks As New DataTable
    Dim dtPart3Subjects As New DataTable
    Dim dtPart3TrialMarks As New DataTable
    Dim dtAttendance As New DataTable
    Dim dtSubjectaAndAssessments As New DataTable
    Dim dtPart2Tools As New DataTable
    Dim dtPart2ToolMarks As New DataTable
    Dim dtPart3Tools As New DataTable
    Dim dtPart3ToolMarks As New DataTable

    Dim dtTerm1 As New DataTable
    Dim dtTerm2 As New DataTable
    Dim dtFinalSettingDetTerm1 As New DataTable
    Dim dtFinalSettingDetTerm2 As New DataTable

    Dim dtPrint As New DataTable

    Dim appXL As Microsoft.Office.Interop.Excel.Application
    Dim wbXl As Microsoft.Office.Interop.Excel.Workbook

    Dim xRow As Long
    Dim imgNo As Integer
    Dim xRowRight As Long
    Dim xRowLeft As Long
    Dim rgbColor As String

    Dim orgId As String
    ''' <summary>
    ''' The field is a String but is given an Integer literal. VB converts it implicitly, so the
    ''' field holds the text "742".
    ''' </summary>
    Dim currentOrgId As String = 742

    Dim newTabulation As Boolean = False
    Dim promotionMethod As String

    ''' <summary>
    ''' The implicit MyBase.New and the field initializers run before this body. That means every
    ''' New DataTable above already exists when InitializeComponent creates the controls and assigns
    ''' them to the WithEvents fields.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
