' MainMenu acts as the MDI host window of the application. On load it prepares a fixed print
' folder, colours the MDI client area, reads a customer setting and shows or hides menu items from
' global flags; it then either continues initialisation or closes the school connection and exits
' when no transaction date is set. Nearly all other methods are menu click handlers that make one
' form a child of this window, show it and raise it; they reuse the object each name refers to
' rather than creating new ones. Closing the window and the Exit item both ask for confirmation
' and then close frmLogin. A timer probes internet access and refreshes an embedded browser, and
' it switches itself off after the first failed probe.
Imports System.IO
Imports System.Security.Permissions
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Printing

Partial Public Class MainMenu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Base folder for the marquee page path built in OnLoad. It is joined directly with
    ''' "Scroll\marquee.htm", so it must end with a backslash for the path to be well formed.
    ''' </summary>
    Dim dataDirectory As String
    ''' <summary>
    ''' Holds the value read under the "CUSTOMERID" key during OnLoad, and stays Nothing until then.
    ''' </summary>
    Dim customerId As String
    ''' <summary>
    ''' Startup sequence for the main window. The order matters: the print folder and MDI colour are
    ''' set first, menu visibility is adjusted next, and only then is the transaction date checked
    ''' to choose between finishing initialisation and exiting.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' Lets pending window messages be processed before the file system and menu work below, so
        ' the form can paint while it loads.
        Application.DoEvents()

        ' The print folder is created on the first run, and later runs find it and skip the call.
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN") = False Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN")
        End If

        ' The trailing backslash lets code elsewhere append a bare file name to prnDir.
        prnDir = "C:\SCPRN\"

        Dim marqueeFile As Uri = New Uri("file:///" & dataDirectory & "Scroll\marquee.htm")

        ' An MDI form draws its child area with a separate MdiClient control, so the form's own
        ' BackColor does not reach that area. The loop finds that control among the form's
        ' controls and colours it directly.
        For Each c As Control In Me.Controls
            If TypeOf c Is MdiClient Then
                CType(c, MdiClient).BackColor = Color.FromArgb(215, 224, 238)
            End If
        Next

        ' Reads the "CUSTOMERID" parameter through conReg, with Nothing passed as the third
        ' argument.
        customerId = getParams("CUSTOMERID", conReg, Nothing)
        ' These two calls run before the explicit visibility rules below. For the items set
        ' afterwards, the later assignments are what remain when OnLoad ends.
        setOptionals()
        hideMenu()

        ' Only a power id of exactly 1 keeps the System Admin menu, and every other value hides
        ' it.
        If gLoginUserPowerId <> 1 Then
            mnuSystemAdmin.Visible = False
        End If

        ' The four web-related items are switched together in both directions. Their click
        ' handlers further down can therefore be reached only when gISWebConnectivity is True.
        If gISWebConnectivity Then
            mnuMarkEntryUpload.Visible = True
            mnuMarkEntryImport.Visible = True
            mnuOnlineMarkEntryUploadReport.Visible = True
            mnuWebConnectivity.Visible = True
        Else
            mnuMarkEntryUpload.Visible = False
            mnuMarkEntryImport.Visible = False
            mnuOnlineMarkEntryUploadReport.Visible = False
            mnuWebConnectivity.Visible = False
        End If

        ' This item is only ever hidden here and never shown. When the flag is True, its
        ' visibility stays as it was before this check.
        If Not glsNewTabulationMethod Then
            mnuNewTabulationMethod.Visible = False
        End If

        ' initform runs only when gTranDate is set. Otherwise the school connection is closed and
        ' the application exits, so a missing transaction date ends the session.
        If IsNothing(gTranDate) = False Then
            initform()
        Else
            ' AndAlso short-circuits, so State is read only when conSchool exists, and a
            ' connection that is already closed is left alone.
            If Not conSchool Is Nothing AndAlso conSchool.State = ConnectionState.Open Then
                conSchool.Close()
            End If
            Application.Exit()

        End If

    End Sub

    ''' <summary>
    ''' Handler names do not always match the item they serve, because the Handles clause decides:
    ''' this one runs for mnuAssessmentType and opens frmAssessment. Every opener follows the same
    ''' three steps. MdiParent is assigned before Show so the form opens inside this window's client
    ''' area, and BringToFront moves an already open instance above the other children.
    ''' </summary>
    Private Sub mnuAssessment_Click(sender As Object, e As EventArgs) Handles mnuAssessmentType.Click
        frmAssessment.MdiParent = Me
        frmAssessment.Show()
        frmAssessment.BringToFront()
    End Sub

    Private Sub mnuAssessmentTool_Click(sender As Object, e As EventArgs) Handles mnuAssessmentTool.Click
        frmAssessmentTool.MdiParent = Me
        frmAssessmentTool.Show()
        frmAssessmentTool.BringToFront()
    End Sub
    Private Sub mnuAssessmentCriteria_Click(sender As Object, e As EventArgs) Handles mnuAssessmentCriteria.Click
        frmAssessmentCriteria.MdiParent = Me
        frmAssessmentCriteria.Show()
        frmAssessmentCriteria.BringToFront()
    End Sub

    ''' <summary>
    ''' Runs for the mnuAssessment item, even though the method is named after the trial form.
    ''' </summary>
    Private Sub mnuAssessmentTrial_Click(sender As Object, e As EventArgs) Handles mnuAssessment.Click
        frmAssessmentTrial.MdiParent = Me
        frmAssessmentTrial.Show()
        frmAssessmentTrial.BringToFront()
    End Sub

    Private Sub mnuSubject_Click(sender As Object, e As EventArgs) Handles mnuSubject.Click
        frmSubject.MdiParent = Me
        frmSubject.Show()
        frmSubject.BringToFront()
    End Sub
    Private Sub mnuGrade_Click(sender As Object, e As EventArgs) Handles mnuGrade.Click
        frmGrade.MdiParent = Me
        frmGrade.Show()
        frmGrade.BringToFront()
    End Sub
    Private Sub mnuCoursePart_Click(sender As Object, e As EventArgs) Handles mnuCoursePart.Click
        frmCoursePart.MdiParent = Me
        frmCoursePart.Show()
        frmCoursePart.BringToFront()
    End Sub
    Private Sub mnuCourseSubject_Click(sender As Object, e As EventArgs) Handles mnuCourseSubject.Click
        frmCourseSubject.MdiParent = Me
        frmCourseSubject.Show()
        frmCourseSubject.BringToFront()
    End Sub
    ''' <summary>
    ''' Serves mnuCourseSubjectAssessmentType. The next handler, despite its name, serves
    ''' mnuCourseSubjectAssessment.
    ''' </summary>
    Private Sub mnuCourseSubjectAssessment_Click(sender As Object, e As EventArgs) Handles mnuCourseSubjectAssessmentType.Click
        frmCourseSubjectAssessment.MdiParent = Me
        frmCourseSubjectAssessment.Show()
        frmCourseSubjectAssessment.BringToFront()
    End Sub
    Private Sub mnuCourseSubjectTrial_Click(sender As Object, e As EventArgs) Handles mnuCourseSubjectAssessment.Click
        frmCourseSubjectTrial.MdiParent = Me
        frmCourseSubjectTrial.Show()
        frmCourseSubjectTrial.BringToFront()
    End Sub
    Private Sub mnuPatch_Click(sender As Object, e As EventArgs) Handles mnuPatch.Click
        frmPatch.MdiParent = Me
        frmPatch.Show()
        frmPatch.BringToFront()
    End Sub
    ''' <summary>
    ''' Fires for every close request on this window. Answering No sets e.Cancel so the window stays
    ''' open, while Yes lets the close continue and also closes frmLogin. The dialog makes the
    ''' second button (No) the default, so pressing Enter does not exit.
    ''' </summary>
    Private Sub MainMenu_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If MsgBox("Are you sure to exit?", vbQuestion + vbYesNo + vbDefaultButton2) = vbYes Then
            frmLogin.Close()
        Else
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike FormClosing, this handler does not close this window itself; on Yes it closes
    ''' frmLogin. On No nothing is done, because no close is in progress to cancel.
    ''' </summary>
    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        If MsgBox("Are you sure to exit?", vbQuestion + vbYesNo + vbDefaultButton2) = vbYes Then
            frmLogin.Close()
        End If
    End Sub
    Private Sub mnuSetStudentOptionalSubject_Click(sender As Object, e As EventArgs) Handles mnuSetStudentOptional.Click
        frmStudentOptionalSubject.MdiParent = Me
        frmStudentOptionalSubject.Show()
        frmStudentOptionalSubject.BringToFront()
    End Sub
    Private Sub mnuMarkEntryControlSystem_Click(sender As Object, e As EventArgs) Handles mnuMarkEntryControlSystem.Click
        frmMarkEntryControlSystem.MdiParent = Me
        frmMarkEntryControlSystem.Show()
        frmMarkEntryControlSystem.BringToFront()
    End Sub
    Private Sub mnuTrialMarkEntry_Click(sender As Object, e As EventArgs) Handles mnuTrialMarkEntry.Click
        frmTrialMarkEntry.MdiParent = Me
        frmTrialMarkEntry.Show()
        frmTrialMarkEntry.BringToFront()
    End Sub
    Private Sub mnuToolMarkEntry_Click(sender As Object, e As EventArgs) Handles mnuToolMarkEntry.Click
        frmToolMarkEntry.MdiParent = Me
        frmToolMarkEntry.Show()
        frmToolMarkEntry.BringToFront()
    End Sub
    Private Sub mnuCourseSubjectTool_Click(sender As Object, e As EventArgs) Handles mnuCourseSubjectTool.Click
        frmCourseSubjectTool.MdiParent = Me
        frmCourseSubjectTool.Show()
        frmCourseSubjectTool.BringToFront()
    End Sub
    Private Sub mnuCourseSubjectCriteria_Click(sender As Object, e As EventArgs) Handles mnuCourseSubjectCriteria.Click
        frmCourseSubjectCriteria.MdiParent = Me
        frmCourseSubjectCriteria.Show()
        frmCourseSubjectCriteria.BringToFront()
    End Sub
    Private Sub mnuRemarks_Click(sender As Object, e As EventArgs) Handles mnuRemarks.Click
        frmRemarks.MdiParent = Me
        frmRemarks.Show()
        frmRemarks.BringToFront()
    End Sub
    ''' <summary>
    ''' The _1 suffix belongs to the name only; the handler is bound through
    ''' mnuCourseSubjectAssessmentReport.
    ''' </summary>
    Private Sub mnuSubjectAssessmentTrialRpt_Click_1(sender As Object, e As EventArgs) Handles mnuCourseSubjectAssessmentReport.Click
        frmSubjectAssessmentTrialRpt.MdiParent = Me
        frmSubjectAssessmentTrialRpt.Show()
        frmSubjectAssessmentTrialRpt.BringToFront()
    End Sub
    Private Sub mnuStudentOptions_Click(sender As Object, e As EventArgs) Handles mnuStudentOptionsReport.Click
        frmStudentOptionsRpt.MdiParent = Me
        frmStudentOptionsRpt.Show()
        frmStudentOptionsRpt.BringToFront()
    End Sub
    Private Sub mnuTrialReport_Click(sender As Object, e As EventArgs) Handles mnuAssessmentMarkEntryReport.Click
        frmTrialMarkEntryRpt.MdiParent = Me
        frmTrialMarkEntryRpt.Show()
        frmTrialMarkEntryRpt.BringToFront()
    End Sub
    Private Sub mnuPeriodicAssessment_Click(sender As Object, e As EventArgs) Handles mnuPeriodicAssessmentGroup.Click
        frmPeriodicAssessment.MdiParent = Me
        frmPeriodicAssessment.Show()
        frmPeriodicAssessment.BringToFront()
    End Sub
    Private Sub mnuToolReportTool_Click(sender As Object, e As EventArgs) Handles mnuToolMarkEntryReport.Click
        frmToolRpt.MdiParent = Me
        frmToolRpt.Show()
        frmToolRpt.BringToFront()
    End Sub
    Private Sub TrialReportCardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuAssessmentReportCard.Click
        frmTrialReportCard.MdiParent = Me
        frmTrialReportCard.Show()
        frmTrialReportCard.BringToFront()
    End Sub
    ''' <summary>
    ''' Bound to the conversion-settings item mnuPeriodicAssessmentConvertionSettings, not to an
    ''' item named after the form.
    ''' </summary>
    Private Sub CoursewisePeriodicalAssessmentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuPeriodicAssessmentConvertionSettings.Click
        frmCoursewisePeriodicalAssessment.MdiParent = Me
        frmCoursewisePeriodicalAssessment.Show()
        frmCoursewisePeriodicalAssessment.BringToFront()
    End Sub
    Private Sub mnuRemarksEntry_Click(sender As Object, e As EventArgs) Handles mnuRemarksEntry.Click
        frmRemarksEntry.MdiParent = Me
        frmRemarksEntry.Show()
        frmRemarksEntry.BringToFront()
    End Sub
    Private Sub mnuPeriodicalAssessmentConversion_Click(sender As Object, e As EventArgs) Handles mnuPeriodicalAssessmentConversion.Click
        frmPeriodicalAssessmentConversion.MdiParent = Me
        frmPeriodicalAssessmentConversion.Show()
        frmPeriodicalAssessmentConversion.BringToFront()
    End Sub
    Private Sub mnuGradingScale_Click(sender As Object, e As EventArgs) Handles mnuGradingScale.Click
        frmGradingScale.MdiParent = Me
        frmGradingScale.Show()
        frmGradingScale.BringToFront()
    End Sub
    Private Sub mnuPeriodicalAssessmentReportCard_Click(sender As Object, e As EventArgs) Handles mnuPeriodicAssessmentReportCard.Click
        frmPeriodicalAssessmentReportCard.MdiParent = Me
        frmPeriodicalAssessmentReportCard.Show()
        frmPeriodicalAssessmentReportCard.BringToFront()
    End Sub
    Private Sub mnuAssessmentMerge_Click(sender As Object, e As EventArgs) Handles mnuAssessmentMerge.Click
        frmAssessmentTrialMerge.MdiParent = Me
        frmAssessmentTrialMerge.Show()
        frmAssessmentTrialMerge.BringToFront()
    End Sub
    Private Sub mnuCoScholasticAssessmentReport_Click(sender As Object, e As EventArgs) Handles mnuCoScholasticAssessmentMarkEntryReport.Click
        frmco_scholasticAssessmentRpt.MdiParent = Me
        frmco_scholasticAssessmentRpt.Show()
        frmco_scholasticAssessmentRpt.BringToFront()
    End Sub
    Private Sub mnuTermReportCard_Click(sender As Object, e As EventArgs) Handles mnuTermReportCard.Click
        frmTermReportCard.MdiParent = Me
        frmTermReportCard.Show()
        frmTermReportCard.BringToFront()
    End Sub
    ''' <summary>
    ''' The three "final assessment" handlers here are bound to the termly conversion items. This
    ''' one serves mnuTermlyConvertion, the next its settings item, and the third its settings
    ''' report.
    ''' </summary>
    Private Sub mnuFinalAssessment_Click(sender As Object, e As EventArgs) Handles mnuTermlyConvertion.Click
        frmFinalAssessment.MdiParent = Me
        frmFinalAssessment.Show()
        frmFinalAssessment.BringToFront()
    End Sub
    Private Sub mnuFinalAssessmentSettings_Click(sender As Object, e As EventArgs) Handles mnuTermlyConvertionSettings.Click
        frmFinalAssessmentSettings.MdiParent = Me
        frmFinalAssessmentSettings.Show()
        frmFinalAssessmentSettings.BringToFront()
    End Sub
    Private Sub mnuFinalAssessmentReport_Click(sender As Object, e As EventArgs) Handles mnuTermlyConvertionSettingsReport.Click
        frmFinalAssessmentRpt.MdiParent = Me
        frmFinalAssessmentRpt.Show()
        frmFinalAssessmentRpt.BringToFront()
    End Sub
    Private Sub mnuAttendance_Click(sender As Object, e As EventArgs) Handles mnuAttendance.Click
        frmAttendance.MdiParent = Me
        frmAttendance.Show()
        frmAttendance.BringToFront()
    End Sub
    ''' <summary>
    ''' Each tick while the window is visible runs a connectivity probe and reloads WebBrowser1 if
    ''' the probe succeeds. A failed probe disables Timer1 inside CheckForInternetConnection, so
    ''' after one failure no further ticks arrive unless the timer is enabled again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Me.Visible = True Then
            If CheckForInternetConnection() = True Then
                Dim r As New Random()
                Dim uid As Integer = r.[Next]()
                Using webClient As New Net.WebClient
                End Using

                ' Refresh reloads the page already loaded in WebBrowser1 rather than navigating to
                ' a new address.
                WebBrowser1.Refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Probes connectivity by opening a read stream to a public web address. Returning from inside
    ''' the Using blocks still disposes the stream and the client. Any exception, such as a name
    ''' lookup failure, timeout or HTTP error, counts as no connection.
    ''' </summary>
    Private Function CheckForInternetConnection() As Boolean
        Try
            Using client = New Net.WebClient()
                Using stream = client.OpenRead("http://www.google.com")
                    Return True
                End Using
            End Using
        Catch
            ' Besides the False result, a failure stops the timer that calls this probe. One
            ' failed check therefore ends periodic refreshing.
            Timer1.Enabled = False

            Return False
        End Try
    End Function

    Private Sub DivisionWiseAnalysisGraphToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuDivisionWiseAnalysisGraph.Click
        frmDivisionWisePerformanceGraph.MdiParent = Me
        frmDivisionWisePerformanceGraph.Show()
        frmDivisionWisePerformanceGraph.BringToFront()
    End Sub

    ''' <summary>
    ''' Follows the standard open sequence. The form receives nothing from this window except its
    ''' MDI parent, so any selection it needs is made inside the form.
    ''' </summary>
    Private Sub DeleteStudentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuDeleteStudentFromRALLEREL.Click
        frmDeleteStudentFromRALLEREL.MdiParent = Me
        frmDeleteStudentFromRALLEREL.Show()
        frmDeleteStudentFromRALLEREL.BringToFront()
    End Sub

    Private Sub FinalReportCardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuFinalReportCard.Click
        frmFinalReportCard.MdiParent = Me
        frmFinalReportCard.Show()
        frmFinalReportCard.BringToFront()
    End Sub

    Private Sub mnuImportStudentAttendanceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuImportStudentsAttendance.Click
        frmImportStudentAttendance.MdiParent = Me
        frmImportStudentAttendance.Show()
        frmImportStudentAttendance.BringToFront()
    End Sub

    Private Sub MarkEntryMissingReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuMarkEntryMissingReport.Click
        frmMarkEntryMissingRpt.MdiParent = Me
        frmMarkEntryMissingRpt.Show()
        frmMarkEntryMissingRpt.BringToFront()
    End Sub

    Private Sub mnuStudentWiseAnalysisGraphToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuStudentWiseAnalysisGraph.Click
        frmStudentAnalysisGraph.MdiParent = Me
        frmStudentAnalysisGraph.Show()
        frmStudentAnalysisGraph.BringToFront()
    End Sub

    Private Sub mnuStaffPerformanceGraphToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuStaffPerformanceGraph.Click
        frmStaffPerformanceGraph.MdiParent = Me
        frmStaffPerformanceGraph.Show()
        frmStaffPerformanceGraph.BringToFront()
    End Sub

    Private Sub mnuCBSEExcelUploadSheetClassXToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuCBSEExcelUploadSheetClassX.Click
        frmCbse_RALLERELExcelSheetForUploading.MdiParent = Me
        frmCbse_RALLERELExcelSheetForUploading.Show()
        frmCbse_RALLERELExcelSheetForUploading.BringToFront()
    End Sub

    Private Sub mnuFinalReportCardExactFormatToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuFinalReportCardExactFormat.Click
        frmCBSEExactReportCard.MdiParent = Me
        frmCBSEExactReportCard.Show()
        frmCBSEExactReportCard.BringToFront()
    End Sub

    ''' <summary>
    ''' otherForm is assigned after Show, so anything the form does while it is being shown sees its
    ''' previous value. Once the handler returns, the flag is False.
    ''' </summary>
    Private Sub mnuPeriodicalAssessmentReport_Click(sender As Object, e As EventArgs) Handles mnuPeriodicalAssessmentReport.Click
        frmPeriodicalAssessmentRpt.MdiParent = Me
        frmPeriodicalAssessmentRpt.Show()
        frmPeriodicalAssessmentRpt.BringToFront()
        frmPeriodicalAssessmentRpt.otherForm = False
    End Sub

    Private Sub mnuTermReportDetailed_Click(sender As Object, e As EventArgs) Handles mnuTermReportDetailed.Click
        FrmTermReportCustom.MdiParent = Me
        FrmTermReportCustom.Show()
        FrmTermReportCustom.BringToFront()
    End Sub

    Private Sub mnuTermPromotionBasedReport_Click(sender As Object, e As EventArgs) Handles mnuTermPromotionBasedReport.Click
        frmTermPromotionRpt.MdiParent = Me
        frmTermPromotionRpt.Show()
        frmTermPromotionRpt.BringToFront()
    End Sub

    Private Sub mnuTabulationAnalysis_Click(sender As Object, e As EventArgs) Handles mnuTabulationAnalysis.Click
        frmGeneralTabulationRpt.MdiParent = Me
        frmGeneralTabulationRpt.Show()
        frmGeneralTabulationRpt.BringToFront()
    End Sub

    Private Sub mnuOverallReport_Click(sender As Object, e As EventArgs) Handles mnuOverallReport.Click
        frmOverAllReport.MdiParent = Me
        frmOverAllReport.Show()
        frmOverAllReport.BringToFront()
    End Sub

    Private Sub mnuGradeCountReport_Click(sender As Object, e As EventArgs) Handles mnuGradeCountReport.Click
        FrmGradeCountRpt.MdiParent = Me
        FrmGradeCountRpt.Show()
        FrmGradeCountRpt.BringToFront()
    End Sub

    Private Sub mnuCriteriaMarkEntry_Click(sender As Object, e As EventArgs) Handles mnuCriteriaMarkEntry.Click
        frmCriteriaMarkEntry.MdiParent = Me
        frmCriteriaMarkEntry.Show()
        frmCriteriaMarkEntry.BringToFront()
    End Sub

    Private Sub mnuCriteriaMarkEntryReport_Click(sender As Object, e As EventArgs) Handles mnuCriteriaMarkEntryReport.Click
        frmCriteriaReport.MdiParent = Me
        frmCriteriaReport.Show()
        frmCriteriaReport.BringToFront()
    End Sub

    ''' <summary>
    ''' Reachable only when OnLoad left the item visible, which means gISWebConnectivity was True.
    ''' The same holds for the import and online upload report handlers below.
    ''' </summary>
    Private Sub mnuMarkEntryUpload_Click(sender As Object, e As EventArgs) Handles mnuMarkEntryUpload.Click
        frmMarkEntryUpload.MdiParent = Me
        frmMarkEntryUpload.Show()
        frmMarkEntryUpload.BringToFront()

    End Sub

    Private Sub mnuMarkEntryImport_Click(sender As Object, e As EventArgs) Handles mnuMarkEntryImport.Click
        frmMarkEntryImport.MdiParent = Me
        frmMarkEntryImport.Show()
        frmMarkEntryImport.BringToFront()
    End Sub

    Private Sub mnuYearlyOverallReport_Click(sender As Object, e As EventArgs) Handles mnuYearlyOverallReport.Click
        frmYearlyOverAllReport.MdiParent = Me
        frmYearlyOverAllReport.Show()
        frmYearlyOverAllReport.BringToFront()
    End Sub

    Private Sub mnuRemarksEntryReport_Click(sender As Object, e As EventArgs) Handles mnuRemarksEntryReport.Click
        frmRemarksEntryReport.MdiParent = Me
        frmRemarksEntryReport.Show()
        frmRemarksEntryReport.BringToFront()
    End Sub

    Private Sub mnuPromotionList_Click(sender As Object, e As EventArgs) Handles mnuPromotionList.Click
        frmPromotionList.MdiParent = Me
        frmPromotionList.Show()
        frmPromotionList.BringToFront()

    End Sub

    Private Sub mnuGeneratePointsToSetDivision_Click(sender As Object, e As EventArgs) Handles mnuGeneratePointsToSetDivision.Click
        frmGenaratePoints.MdiParent = Me
        frmGenaratePoints.Show()
        frmGenaratePoints.BringToFront()

    End Sub

    Private Sub mnuCoScholasticReportCard_Click(sender As Object, e As EventArgs) Handles mnuCoScholasticReportCard.Click
        frmCoScholasticReportCard.MdiParent = Me
        frmCoScholasticReportCard.Show()
        frmCoScholasticReportCard.BringToFront()
    End Sub

    ''' <summary>
    ''' Unlike the upload and import items, this item's visibility is not set in OnLoad, so it does
    ''' not depend on gISWebConnectivity here.
    ''' </summary>
    Private Sub mnuUploadToWeb_Click(sender As Object, e As EventArgs) Handles mnuUploadToWeb.Click
        frmUploadToWeb.MdiParent = Me
        frmUploadToWeb.Show()
        frmUploadToWeb.BringToFront()
    End Sub

    Private Sub mnuStudentPerformanceGraph_Click(sender As Object, e As EventArgs) Handles mnuStudentPerformanceGraph.Click
        frmStudentPerformanceGraph.MdiParent = Me
        frmStudentPerformanceGraph.Show()
        frmStudentPerformanceGraph.BringToFront()
    End Sub

    Private Sub mnuGenerateStudentDetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuGenerateStudentDetailsToolStripMenuItem.Click
        frmGenerateStudentDetailsls.MdiParent = Me
        frmGenerateStudentDetailsls.Show()
        frmGenerateStudentDetailsls.BringToFront()
    End Sub

    Private Sub mnuAssessmentToolMerge_Click(sender As Object, e As EventArgs) Handles mnuAssessmentToolMerge.Click
        frmAssessmentToolMerge.MdiParent = Me
        frmAssessmentToolMerge.Show()
        frmAssessmentToolMerge.BringToFront()
    End Sub

    Private Sub mnuHistoryGraph_Click(sender As Object, e As EventArgs) Handles mnuHistoryGraph.Click
        frmHistoryGraph.MdiParent = Me
        frmHistoryGraph.Show()
        frmHistoryGraph.BringToFront()
    End Sub

    Private Sub mnuAbsenteesReport_Click(sender As Object, e As EventArgs) Handles mnuAbsenteesReport.Click
        frmAbsenteesReport.MdiParent = Me
        frmAbsenteesReport.Show()
        frmAbsenteesReport.BringToFront()
    End Sub

    ''' <summary>
    ''' Opens the form for ordering assessment types. Like the other openers, it passes only the MDI
    ''' parent and no data from this window.
    ''' </summary>
    Private Sub mnuSetAssessmentTypeOrder_Click(sender As Object, e As EventArgs) Handles mnuSetAssessmentTypeOrder.Click
        frmSetAssessmentTypeOrder.MdiParent = Me
        frmSetAssessmentTypeOrder.Show()
        frmSetAssessmentTypeOrder.BringToFront()
    End Sub

    Private Sub mnuSetAssessmentOrder_Click(sender As Object, e As EventArgs) Handles mnuSetAssessmentOrder.Click
        frmSetAssessmentOrder.MdiParent = Me
        frmSetAssessmentOrder.Show()
        frmSetAssessmentOrder.BringToFront()
    End Sub

    Private Sub mnuOnlineMarkEntryUploadReport_Click(sender As Object, e As EventArgs) Handles mnuOnlineMarkEntryUploadReport.Click
        frmOnlineMarkEntryUploadRpt.MdiParent = Me
        frmOnlineMarkEntryUploadRpt.Show()
        frmOnlineMarkEntryUploadRpt.BringToFront()
    End Sub

    ''' <summary>
    ''' Reachable only when glsNewTabulationMethod was True during OnLoad, because a False flag
    ''' hides this item.
    ''' </summary>
    Private Sub mnuNewTabulationMethod_Click(sender As Object, e As EventArgs) Handles mnuNewTabulationMethod.Click
        frmNewTabulationMethod.MdiParent = Me
        frmNewTabulationMethod.Show()
        frmNewTabulationMethod.BringToFront()
    End Sub

    ''' <summary>
    ''' The sub-subject setup form and its ordering form below use the standard open sequence, and
    ''' no flag in OnLoad hides either item.
    ''' </summary>
    Private Sub mnuCourseSubSubject_Click(sender As Object, e As EventArgs) Handles mnuCourseSubSubject.Click
        frmCourseSubSubject.MdiParent = Me
        frmCourseSubSubject.Show()
        frmCourseSubSubject.BringToFront()
    End Sub

    Private Sub mnuSetSubSubjectOrder_Click(sender As Object, e As EventArgs) Handles mnuSetSubSubjectOrder.Click
        frmSetSubSubjectOrder.MdiParent = Me
        frmSetSubSubjectOrder.Show()
        frmSetSubSubjectOrder.BringToFront()
    End Sub

End Class
