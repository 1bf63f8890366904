' Each menu click here opens one form inside this window as an MDI child, using the VB default
' instance of that form class. The same three steps recur in every Click handler: attach to this
' parent, show, raise to the top. When this window closes, the Closed handler clears the shared
' login and action values and passes a fixed value to setParams under a named key, with conReg.
Partial Public Class MainMenu
    Inherits System.Windows.Forms.Form

#Region "Mark Entry"
    ''' <summary>
    ''' MdiParent must be set before Show so the form opens inside this window, not as a separate
    ''' top-level window. The default instance is reused while it stays open. Once it has been
    ''' closed and disposed, referring to it creates a new one, so later clicks still work.
    ''' </summary>
    Private Sub mnuSubSubjectMarkEntry_Click(sender As System.Object, e As System.EventArgs) Handles mnuSubSubjectMarkEntry.Click
        frmSubSubjectMarkEntry.MdiParent = Me
        frmSubSubjectMarkEntry.Show()
        ' BringToFront matters when the form is already open behind other child forms: Show alone
        ' leaves it where it is in the z-order.
        frmSubSubjectMarkEntry.BringToFront()
    End Sub

    Private Sub mnuSubSubjectConversion_Click(sender As System.Object, e As System.EventArgs) Handles mnuSubSubjectConversion.Click
        frmSubSubjectConversion.MdiParent = Me
        frmSubSubjectConversion.Show()
        frmSubSubjectConversion.BringToFront()
    End Sub

    Private Sub mnuCourseSubSubjectTool_Click(sender As System.Object, e As System.EventArgs) Handles mnuCourseSubSubjectTool.Click
        frmCourseSubSubjectTool.MdiParent = Me
        frmCourseSubSubjectTool.Show()
        frmCourseSubSubjectTool.BringToFront()
    End Sub

    ''' <summary>
    ''' Same open-or-reuse pattern as the mark entry handler. A second click never opens a second
    ''' copy of the form.
    ''' </summary>
    Private Sub mnuSubSubjectToolMarkEntry_Click(sender As System.Object, e As System.EventArgs) Handles mnuSubSubjectToolMarkEntry.Click
        frmSubSubjectToolMarkEntry.MdiParent = Me
        frmSubSubjectToolMarkEntry.Show()
        frmSubSubjectToolMarkEntry.BringToFront()
    End Sub

    Private Sub mnuCourseSubjectToolReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuCourseSubjectToolReport.Click
        frmCourseSubjectToolReport.MdiParent = Me
        frmCourseSubjectToolReport.Show()
        frmCourseSubjectToolReport.BringToFront()
    End Sub
    Private Sub mnuCourseSubSubjectReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuCourseSubSubjectReport.Click
        frmCourseSubSubjectReport.MdiParent = Me
        frmCourseSubSubjectReport.Show()
        frmCourseSubSubjectReport.BringToFront()
    End Sub
    Private Sub mnuCourseSubSubjectToolReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuCourseSubSubjectToolReport.Click
        frmCourseSubSubjectToolReport.MdiParent = Me
        frmCourseSubSubjectToolReport.Show()
        frmCourseSubSubjectToolReport.BringToFront()
    End Sub
    ''' <summary>
    ''' Report forms follow the same pattern, so the parent can show only one copy of each report
    ''' form at a time.
    ''' </summary>
    Private Sub mnuSubSubjectMarkEntryReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuSubSubjectMarkEntryReport.Click
        frmSubSubjectMarkEntryReport.MdiParent = Me
        frmSubSubjectMarkEntryReport.Show()
        frmSubSubjectMarkEntryReport.BringToFront()
    End Sub
    Private Sub mnuSubSubjectToolMarkEntryReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuSubSubjectToolMarkEntryReport.Click
        frmSubSubjectToolMarkEntryReport.MdiParent = Me
        frmSubSubjectToolMarkEntryReport.Show()
        frmSubSubjectToolMarkEntryReport.BringToFront()
    End Sub
    Private Sub mnuUserwiseSubSubjectAllotmentReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuUserwiseSubSubjectAllotmentReport.Click
        frmUserwiseSubSubjectAllotmentReport.MdiParent = Me
        frmUserwiseSubSubjectAllotmentReport.Show()
        frmUserwiseSubSubjectAllotmentReport.BringToFront()
    End Sub

#End Region

    ''' <summary>
    ''' Outside the region but the same three-step pattern. The order of MdiParent, Show and
    ''' BringToFront carries the same reasons as in the mark entry handler.
    ''' </summary>
    Private Sub mnuCoursePromotionSettings_Click(sender As System.Object, e As System.EventArgs) Handles mnuCoursePromotionSettings.Click
        frmCoursePromotionSettings.MdiParent = Me
        frmCoursePromotionSettings.Show()
        frmCoursePromotionSettings.BringToFront()
    End Sub
    Private Sub mnuRankGeneration_Click(sender As System.Object, e As System.EventArgs) Handles mnuRankGeneration.Click
        frmRankGeneration.MdiParent = Me
        frmRankGeneration.Show()
        frmRankGeneration.BringToFront()
    End Sub
    Private Sub mnuUserwiseMarkEntryAllotmentReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuUserwiseMarkEntryAllotmentReport.Click
        frmAllotmentReport.MdiParent = Me
        frmAllotmentReport.Show()
        frmAllotmentReport.BringToFront()
    End Sub
    ''' <summary>
    ''' The handler keeps its designer-generated name. Handles ties it to that menu item, so
    ''' renaming the item means updating this clause too.
    ''' </summary>
    Private Sub OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OnlineMarkEntryUploadReporteSSConnectToolStripMenuItem.Click
        frmOnlinemarkentryuploadessConnect.MdiParent = Me
        frmOnlinemarkentryuploadessConnect.Show()
        frmOnlinemarkentryuploadessConnect.BringToFront()
    End Sub
    Private Sub mnuTermReportCardMultiple_Click(sender As System.Object, e As System.EventArgs) Handles mnuTermReportCardMultiple.Click
        frmTermReportCardAdvanced.MdiParent = Me
        frmTermReportCardAdvanced.Show()
        frmTermReportCardAdvanced.BringToFront()
    End Sub
    Private Sub mnuSystemSettings_Click_1(sender As System.Object, e As System.EventArgs) Handles mnuSystemSettings.Click
        frmSystemSettings.MdiParent = Me
        frmSystemSettings.Show()
        frmSystemSettings.BringToFront()
    End Sub
    Private Sub mnuUserPower_Click(sender As System.Object, e As System.EventArgs) Handles mnuUserPower.Click
        frmUserPower.MdiParent = Me
        frmUserPower.Show()
        frmUserPower.BringToFront()
    End Sub
    ''' <summary>
    ''' Runs after the main window has closed and resets shared state, so later code sees no
    ''' logged-in user or pending action.
    ''' </summary>
    Private Sub MainMenu_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        isAuthenticatedUser = ""
        ' Clears the form name stored on the login form's default instance as well as the two
        ' shared fields above.
        frmUserLogin.strFormName = ""
        strAction = ""
        ' Passes a fixed value for this key to setParams with conReg, so the stored authentication
        ' flag is reset along with the in-memory fields.
        setParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", "Ž‰†…~", conReg, Nothing)
    End Sub
End Class
