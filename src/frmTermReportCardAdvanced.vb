' Declares a Windows Forms form whose members here are all state and no methods: designer-managed
' checkbox, combo box, label and panel controls, plus private fields for image paths, term totals
' and counts, DataTables, Excel interop objects, row counters and settings strings. No code in
' this declaration reads or writes these fields. Each field starts at its type's default value: 0
' for numeric types, and Nothing for strings, tables, arrays and object references.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses, and Friend
    ''' makes the controls reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents chkLandScape As System.Windows.Forms.CheckBox
    Friend WithEvents pnlAdd As System.Windows.Forms.Panel
    Friend WithEvents chkShowOverallTotal As System.Windows.Forms.CheckBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents cboTermRemark As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As Windows.Forms.Label
    Friend WithEvents cboTermGraph As Windows.Forms.ComboBox
    Friend WithEvents chkCoSchoRemarks As Windows.Forms.CheckBox
    Friend WithEvents chkShwPercAndGrtot As Windows.Forms.CheckBox
    Friend WithEvents Label31 As Windows.Forms.Label
    Friend WithEvents cboAttendanceTerm As Windows.Forms.ComboBox
    Friend WithEvents chkShwSumry As Windows.Forms.CheckBox
    Friend WithEvents chkAvoidGrade As Windows.Forms.CheckBox

    ''' <summary>
    ''' These path and text strings start as Nothing, not as an empty string, so code that reads one
    ''' before it is assigned must allow for Nothing.
    ''' </summary>
    Dim CbscLogoPath As String
    Dim schoolLogoPath As String
    Dim studentPhotoPath As String
    Dim signaturePath As String
    Dim classTeacherSignaturePath As String

    Dim address1 As String
    Dim showDate As String

    Dim dbStudentstr As String

    'Grand total for each term
    Dim internalTotal As Decimal
    ''' <summary>
    ''' Decimal rather than Double keeps sums of marks exact in base ten, so adding 0.1 ten times
    ''' gives exactly 1.0 instead of a value slightly off.
    ''' </summary>
    Dim terminalTotal As Decimal
    Dim termTotal As Decimal

    Dim internalTotal1 As Decimal
    Dim terminalTotal1 As Decimal
    Dim termTotal1 As Decimal

    Dim internalTotal2 As Decimal
    Dim terminalTotal2 As Decimal
    Dim termTotal2 As Decimal

    Dim internalTotal3 As Decimal
    Dim terminalTotal3 As Decimal
    Dim termTotal3 As Decimal


    ''' <summary>
    ''' The suffixes 1, 2 and 3 repeat the same group of fields once per term index, and each field
    ''' starts at 0D.
    ''' </summary>
    Dim trmOverallTot1 As Decimal
    Dim trmOverallTot2 As Decimal
    Dim trmOverallTot3 As Decimal

    Dim trmOverallMaxmr1 As Decimal
    Dim trmOverallMaxmr2 As Decimal
    Dim trmOverallMaxmr3 As Decimal

    Dim intTot1 As Decimal
    Dim teTot1 As Decimal

    Dim intTot2 As Decimal
    Dim teTot2 As Decimal

    Dim intTot3 As Decimal
    Dim teTot3 As Decimal
    'Code added to calculate intenal and terninal total all three term
    Dim OverallinternalTotal As Decimal
    Dim OveralterminallTotal As Decimal
    Dim OveralltermTotal As Decimal

    ''' <summary>
    ''' These counters start at 0, so any average that divides by one of them needs a zero check
    ''' before the division.
    ''' </summary>
    Dim t1InternalCount As Integer
    Dim t2InternalCount As Integer
    Dim t3InternalCount As Integer
    Dim t1TerminalCount As Integer
    Dim t2TerminalCount As Integer
    Dim t3TerminalCount As Integer

    ''' <summary>
    ''' This field is an Integer, so a fractional Decimal stored here is rounded to even, the same
    ''' way CInt rounds: 72.5 becomes 72 and 73.5 becomes 74.
    ''' </summary>
    Dim overallTermTotalPer As Integer
    '-------------------------------------------------------------------

    Dim schoolMinPer As Integer

    Dim strStudentId As String
    Dim strSelCont As String
    Dim strQry As String
    Dim termGrade_Remarks As String

    ''' <summary>
    ''' Each DataTable field is Nothing until it is assigned, so touching Rows or Columns before
    ''' then throws NullReferenceException.
    ''' </summary>
    Dim dtStudentPersonalDetails As DataTable
    Dim dtSubjects As DataTable
    Dim dtSubjectAdditional As System.Data.DataTable
    Dim dtStudentOptionDetails As DataTable
    Dim dtAssessments As DataTable
    Dim dtAssessmentsAdditional As System.Data.DataTable
    Dim dtPart2Subjects As DataTable
    Dim dtPart2TrialMarks As DataTable
    Dim dtPart2Tools As DataTable
    Dim dtPart2ToolMarks As DataTable
    Dim dtPart3Subjects As DataTable
    Dim dtPart3TrialMarks As DataTable
    Dim dtPart3Tools As DataTable
    Dim dtPart3ToolMarks As DataTable
    Dim dtGradeType_Scholastic As DataTable
    Dim dtGradeDetails_Scholastic As DataTable
    Dim dtGradeType_Co_scholastic As DataTable
    Dim dtGradeDetails_Co_Scholastic As DataTable
    Dim dtRemarks As DataTable
    Dim dtRemarksFromGrade As DataTable
    Dim dtRank As DataTable
    Dim dtGraph As DataTable
    Dim minPer As Integer

    'this table stores subject and assessment



    Dim promotionalSubjectCount As Int32
    Dim NotPromotionalSubjectCount As Int32

    Dim gradeValue_Scholastic As String
    Dim gradeValue_Co_Scholastic As String
    Dim gradeRemarks_Co_Scholastic As String
    Dim termRemarks As String

    ''' <summary>
    ''' These fields hold Excel interop COM wrappers for the application and a workbook, so creating
    ''' them needs Excel installed on the machine.
    ''' </summary>
    Private appXL As Microsoft.Office.Interop.Excel.Application
    Private wbXl As Microsoft.Office.Interop.Excel.Workbook
    Private xRow As Long
    Dim imgNo As Int32
    Private xRowRight As Long
    Dim xRowLeft As Long
    Dim rgbColor As String
    Dim studentCount As Int32

    Dim abValue As String

    Dim chkLod As Int32
    Dim index As Int32
    Dim cmbString As String
    Dim ctrl As ComboBox
    ''' <summary>
    ''' This field is typed as the untyped System.Array, so its elements come back as Object and
    ''' must be converted before typed use.
    ''' </summary>
    Dim arrayId As System.Array
    Dim courseId As String
    Dim customCourseId As String

    Dim cboTermId As String
    Dim cboTermGraphId As String 'Provision to set different terms for graph
    Dim cboTermCoSchoId As String  'Provision to set different terms for Co-scholstic Summary
    Dim cboTermRemarksId As String  'Provision to set different terms for Remarks
    Dim cboAttendanceTermId As String

    Dim showRemarks As String
    'setting promotion method for all tabulations in one form
    Dim promotionMethod As String

    Dim customerId As String

    Dim installationId As String
    Dim strSchoolId As String
    Dim strBaseAddress As String
    Dim strBucketName As String
    Dim errMessage As String
    ''' <summary>
    ''' A Const is fixed when the code is compiled, is shared by every instance of the form, and
    ''' cannot be reassigned.
    ''' </summary>
    Const strFileActionKey As String = "RALLEREL_REPORT_CARDS"
    Dim strJsonFileName As String
    Dim strFileName As String
    Dim strSelAssessmentNames As String
    Dim strOnlineResponse As String
    Dim blnSuccessUpload As Boolean

    Dim fileNum As Long
    Dim termEndCol As Integer




    '-----------------------------------------------------------------
    Dim part1HeadStartRow As Int32
    Dim schoolNameStartRow As Int32
    Dim rportCardStartRow As Int32
    Dim studProfileStartRow As Int32

    ''' <summary>
    ''' This field is Public, so code outside the form can read or replace the array. It stays
    ''' Nothing until something assigns it.
    ''' </summary>
    Public termArray As Array

    ''' <summary>
    ''' The array is Nothing until one is created, so indexing it before then throws
    ''' NullReferenceException.
    ''' </summary>
    Dim widths As Double() ' for setting parameterised colwidth for part5 of termreportCard(occupation analysis)
    Dim innerBorder As Int32

    Dim endBorder As Int32
    Dim signatureRow As Int32  'for signature in report card

    'Discipline


    'Display additional subject for division wise term wise subject allocation # 774
    Dim dtSubjectAdditional1 As DataTable
    ''' <summary>
    ''' Like the other DataTable fields, this one stays Nothing until it is assigned.
    ''' </summary>
    Dim dtOptionDetails As DataTable
End Class
