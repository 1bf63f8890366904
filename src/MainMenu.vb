' Sets up the main window of an MDI application and relays messages to its child windows. initform
' sets the window icon and title, then calls initStatusStrip, which fills the status-bar labels
' from global session values and the assembly version. notify sends a message with its three
' optional string arguments to every open MDI child that implements IObserver.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms.Form
Imports System.Drawing.SystemIcons
Partial Public Class MainMenu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declaring these menu items WithEvents lets handlers elsewhere in the partial class attach to
    ''' their events through Handles clauses.
    ''' </summary>
    Friend WithEvents mnuUploadToWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStudentPerformanceGraph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAssessmentToolMerge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateStudentDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHistoryGraph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbsenteesReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSetAssessmentTypeOrder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetAssessmentOrder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOnlineMarkEntryUploadReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewTabulationMethod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubjectToolReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubSubjectSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubSubject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetSubSubjectOrder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubSubjectTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubSubject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubSubjectMarkEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubSubjectToolMarkEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubSubjectConversion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubSubjectReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubSubjectReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourseSubSubjectToolReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubSubjectMarkEntryReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubSubjectToolMarkEntryReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserwiseSubSubjectAllotmentReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCoursePromotionSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRankGeneration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTermReportCardMultiple As System.Windows.Forms.ToolStripMenuItem


#Region " Functions "

    ''' <summary>
    ''' Relies on the global school, user and date values having been set before it runs.
    ''' </summary>
    Private Sub initform()
        ' ** Initialise form controls and variables

        showTitleIcon(Me)
        Me.Text = ""
        ' The title joins the three school globals and the login user name; if a global is empty,
        ' its separator still appears, e.g. "[ , , X ]".
        Me.Text = "Uniform Assessment System [ " & gSchoolFirstName & ", " & gSchoolSecondName & ", " & gSchoolPlace & " ] - " & gLoginUserName

        initStatusStrip()

    End Sub

    ''' <summary>
    ''' Called only from initform. The transaction date, academic year and version are taken from
    ''' globals and assembly info at this point and do not change after the form starts.
    ''' </summary>
    Private Sub initStatusStrip()
        ' ** Version, login date, academic year

        stripLoginDate.Text = CDate(gTranDate).Date
        stripApplicationVersion.Text = ""

        stripAboutUs.Text = "Sample Soft [P] Ltd. Sampletown. Phone: 0000 1234567 (30 lines), 7654321 (8 lines) "

        stripAcademicYr.Text = gAcademicYearDesc

        With My.Application.Info.Version
            stripApplicationVersion.Text = "Version: " & .Major & "." & .Minor & "." & .Build & "." & .Revision
        End With

    End Sub

    ''' <summary>
    ''' Broadcasts synchronously and returns nothing. Omitted arguments reach each observer as empty
    ''' strings.
    ''' </summary>
    Public Sub notify(ByVal wMsg As String, Optional ByVal wParam As String = "", Optional ByVal lParam As String = "", Optional sendby As String = "")
        Dim frm As Form
        For Each frm In Me.MdiChildren
            ' A child whose Name matches this form's Name is skipped.
            If frm.Name <> Me.Name Then
                If TypeOf (frm) Is IObserver Then
                    ' The TypeOf check above means this cast cannot fail. Children are updated one
                    ' at a time in MdiChildren order.
                    CType(frm, IObserver).update(wMsg, wParam, lParam, sendby)
                End If
            End If
        Next

    End Sub

#End Region

End Class
