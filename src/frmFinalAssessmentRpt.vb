' A Windows form that lets the user pick a course and a term and shows a local RDLC report of the
' final assessment settings that match them. Both combo boxes are set to the value -9999, which
' the code treats as "no filter". When the form is opened with fromFinalSettings set, it
' preselects the course and term passed in cId and tId. Choosing a course reloads the term list
' with only that course's terms. The View button builds the SQL filter, fetches the rows and binds
' them to the report viewer, which is hidden again whenever the selection changes or the form is
' refreshed.
Imports Microsoft.Reporting.WinForms


Public Class frmFinalAssessmentRpt
    Dim reportPath As String
    Public cId As Long
    Public tId As Long
    Public fromFinalSettings As Boolean


    ''' <summary>
    ''' Sets the title icon and then calls refreshForm, which fills both lists again, hides the
    ''' viewer and puts the cursor in the course box.
    ''' </summary>
    Private Sub init()
        fillCourse()
        fillTerm()
        showTitleIcon(Me)
        refreshForm()
    End Sub

    Private Sub refreshForm()
        fillCourse()
        fillTerm()
        rptviewerFinalAssessmentRpt.Visible = False

        cboCourse.Select()
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, , , , , "2", "Asc", "CourseOrder")
        ' Selecting -9999 means "no course", so the fillTerm call that follows loads every term.
        cboCourse.SelectedValue = -9999
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing

        ' With no course chosen, every term in USATermMaster is listed. Otherwise only the
        ' distinct terms reached from the course through part, subject, assessment and trial are
        ' listed, ordered by TermOrder.
        If cboCourse.SelectedValue = -9999L Then
            ucboFillBySort("TermId", "TermName", "USATermMaster", cboTerm, conSchool, True, , , , , "2", "Asc", "")
            cboTerm.SelectedValue = -9999

        Else

            ' The course id passes through CLng before it is joined into the query text, so only a
            ' number is inserted.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "TermName", " Courses INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON Courses.CourseId = USACoursePart.CourseId where USACoursePart.CourseId =" & CLng(cboCourse.SelectedValue), cboTerm, conSchool, True, , , , , "2", "Asc", "TermOrder")
        End If
    End Sub

    Private Sub viewReport()
        Dim sCmd As String
        Dim rDS As New ReportDataSource
        ' The "1=1" base condition lets each optional filter below be appended with a leading "
        ' And" whether or not an earlier filter was added.
        Dim wc As String = "1=1"
        Dim dt As New DataTable
        Dim strCourseTerm As String = " "
        rptviewerFinalAssessmentRpt.Visible = False
        ' Switch turns the stored AvgBestSum code A, B or S into the words Average, Best or Sum
        ' for display.
        sCmd = "SELECT DISTINCT USACourseFinalSettingDet.FinalSettingDetId, USACourseFinalSetting.FinalSettingId, USACoursePart.CourseId, Courses.Description, USACourseFinalSetting.TermId, TermName, USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USACourseSubjectAssessment.AssessmentId, USAAssessmentMaster.AssessmentShort, USACourseFinalSettingDet.TrialId, USATrialMaster.TrialName, Switch(AvgBestSum='A','Average',AvgBestSum='B','Best',AvgBestSum='S','Sum') AS AvgBestSum, USACourseFinalSetting.AvgBestCount, USACourseFinalSetting.SumBestCount,USACourseSubjectAssessment.AssessmentOrder
FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseFinalSetting.TermId) ON USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId
 where  " & wc


        If cboCourse.SelectedValue <> -9999L Then
            sCmd += " And USACoursePart.CourseId= " & CLng(cboCourse.SelectedValue)
            strCourseTerm = "Course :  " & cboCourse.Text
        End If

        ' The report caption is built up step by step. A course alone gives "Course :  X" and a
        ' term alone gives "Term :  Y". The next check replaces both with the combined text when
        ' both are chosen.
        If cboTerm.SelectedValue <> -9999L Then
            sCmd += " And USACourseFinalSetting.TermId = " & CLng(cboTerm.SelectedValue)
            strCourseTerm = "Term :  " & cboTerm.Text
        End If
        If cboCourse.SelectedValue <> -9999L And cboTerm.SelectedValue <> -9999L Then
            strCourseTerm = "Course :  " & cboCourse.Text & "       Term : " & cboTerm.Text
        End If
        ' The rows come back grouped by course, then term, subject, assessment order and trial
        ' name.
        sCmd += " ORDER BY USACoursePart.CourseId,USACourseFinalSetting.TermId,SubjectName,USACourseSubjectAssessment.AssessmentOrder,TrialName"
        dt = New DataTable
        dt = getDataTable(sCmd, conSchool)

        ' When no rows match, a message is shown and the viewer stays hidden, because it was
        ' hidden at the start of this method.
        If dt.Rows.Count > 0 Then
            rDS.Name = "dsFinalSettings"
            rDS.Value = dt
            rptviewerFinalAssessmentRpt.Visible = True
            ' The data sources are cleared first so that each view binds exactly one source. Its
            ' name, dsFinalSettings, has to match the dataset name the RDLC file expects.
            rptviewerFinalAssessmentRpt.LocalReport.DataSources.Clear()
            rptviewerFinalAssessmentRpt.LocalReport.ReportPath = reportPath & "rdlcFinalAssessment.rdlc"
            rptviewerFinalAssessmentRpt.LocalReport.DataSources.Add(rDS)
            Dim CP As New ReportParameter("strCourseTerm", strCourseTerm)
            rptviewerFinalAssessmentRpt.LocalReport.SetParameters(New ReportParameter() {CP})
            rptviewerFinalAssessmentRpt.RefreshReport()
        Else
            uMsgE("No Data for Specified Condition")
        End If
    End Sub


    Private Sub frmFinalAssessmentRpt_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            init()
            ' The report folder sits under the application's startup path. It is set here, and it
            ' is only read when View is clicked.
            reportPath = Application.StartupPath + "\\Rdlc\\RALLEREL\\"
            ' The course is selected before fillTerm runs so that the term list holds that
            ' course's terms. Only then can tId be selected.
            If fromFinalSettings Then
                cboCourse.SelectedValue = CInt(cId)
                fillTerm()
                cboTerm.SelectedValue = CInt(tId)
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            Cursor = Cursors.WaitCursor
            viewReport()
            Cursor = Cursors.Default

        Catch ex As Exception
            ' Resets the cursor on failure as well, since the normal reset line is skipped when
            ' viewReport throws.
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            cboCourse.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            ' Pressing Enter moves focus from course to term to the View button.
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' This reacts only when the user is working in the course box. Changes made in code
            ' while filling lists or preselecting on load are not the active control, so they
            ' don't trigger a second term reload.
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboCourse" AndAlso cboCourse.SelectedValue <> Nothing Then
                    rptviewerFinalAssessmentRpt.Visible = False
                    fillTerm()

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                ' Changing the term only hides the viewer, so a report for the old term is never
                ' left on screen.
                If ActiveControl.Name = "cboTerm" AndAlso cboTerm.SelectedValue <> Nothing Then
                    rptviewerFinalAssessmentRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
