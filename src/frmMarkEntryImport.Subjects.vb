Imports System.Data.OleDb
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The import run btnImport_Click calls: for each allotted row of dtUsers it sets the shared
    ''' ids and the user's name and password, then runs the sub-subject, criteria, tool or trial
    ''' level check that fits the subject. Those checks download each sheet (toWeb) and import it,
    ''' and record every imported subject in dtImportStatus and dtDelImportStatus, and every other
    ''' one in dtSubjectStatus.
    ''' </summary>
    Private Sub getSubjects(ByVal tranObj As OleDbTransaction)
        ' Both status tables are rebuilt on every run, so rows from an earlier import are dropped.
        ' Columns added by name alone hold strings.
        dtImportStatus = New DataTable
        For Each c As String In {"UserName", "Division", "Subject", "Term", "Assessment", "Status"}
            dtImportStatus.Columns.Add(c)
        Next
        dtDelImportStatus = New DataTable
        For Each c As String In {"UserId", "UserName", "UserPswrd", "Division", "Subject", "Term", "Assessment"}
            dtDelImportStatus.Columns.Add(c)
        Next
        AlreadyImported = 0
        pgbImprtMrk.Minimum = 0
        pgbImprtMrk.Maximum = 100
        ' If dtUsers has no rows, the loop body never runs, so the progress controls are never
        ' made visible and no level check runs.
        For kk As Integer = 0 To dtUsers.Rows.Count - 1
            Dim row As DataRow = dtUsers.Rows(kk)
            ' A DBNull tool, subject or sub-subject id becomes 0, and the branches below treat 0
            ' as absent.
            ToolId = If(IsDBNull(row("ToolId")), 0, CInt(row("ToolId")))
            optSubId = If(IsDBNull(row("SubjectId")), 0, CInt(row("SubjectId")))
            SubSubjectId = If(IsDBNull(row("SubSubjectId")), 0, CInt(row("SubSubjectId")))
            ' These are shared form fields. The level checks and the query below read them instead
            ' of taking parameters, so all of them must be set before any check runs.
            courseSubid = row("CourseSubjectId")
            courseid = row("CourseId")
            userId = row("UserId")
            divisionId = row("DivisionId")
            coursePartid = row("CoursePartId")
            userName = getUser2(userId)
            ' The password comes from the first row of the shared dt table and is percent-encoded
            ' for use in a URL. When dt is empty, userPswrd keeps the value it held for the
            ' previous user.
            If dt.Rows.Count > 0 Then userPswrd = Uri.EscapeDataString(Decrypt(dt.Rows(0)("UPassword")))
            pgbImprtMrk.Visible = True
            lblPer.Visible = True
            lblUser.Visible = True
            ' Example: with 3 users, the first row gives 100 / 3 = 33.33, shown as 33, and the
            ' second gives 66.67, shown as 67. Math.Min keeps the value within the bar's maximum
            ' of 100.
            pgbImprtMrk.Value = Math.Min(100, Convert.ToInt32((kk + 1) * 100 / dtUsers.Rows.Count))
            lblPer.Text = pgbImprtMrk.Value & "%"
            lblUser.Text = userName & " - Processing"
            ' Lets the form repaint the progress bar and labels while this loop holds the UI
            ' thread.
            Application.DoEvents()
            ' A sub-subject takes precedence over tools. When its tool check returns no rows, the
            ' trial check runs only if checkSubSubjectTrial returns rows, and otherwise this row
            ' imports nothing.
            If SubSubjectId > 0 Then
                If checkSubSubjectTool(tranObj).Rows.Count = 0 Then
                    If checkSubSubjectTrial(tranObj).Rows.Count > 0 Then SubSubjectTrialLevelCheck(tranObj)
                Else
                    SubSubjectToolLevelCheck(tranObj)
                End If
            ElseIf ToolId = 0 Then
                ' With no tool on the row, criteria are tried first, then tools, and the trial
                ' level is the fallback.
                If checkCriteria(tranObj).Rows.Count > 0 Then
                    criteriaLevelCheck(tranObj)
                ElseIf checkTool(tranObj).Rows.Count > 0 Then
                    toolLevelCheck(tranObj)
                Else
                    trialLevelCheck(tranObj)
                End If
            Else
                ' Only the tools allotted to this user (rows of dtUsers for the same subject and
                ' division) that are set up for the selected trial.
                Dim toolIds As New List(Of String)
                Dim trialToolIds As New List(Of String)
                dtTempTool = New DataTable
                dtTempTool.Columns.Add("ToolId")
                dtTempTool.Columns.Add("CourseSubjectTrialToolId")
                For Each r As DataRow In dtUsers.Rows
                    ' SubjectId goes through the same DBNull-to-0 rule as optSubId, so rows
                    ' without an optional subject still match each other.
                    If Not IsDBNull(r("ToolId")) AndAlso r("UserId") = userId AndAlso r("CourseSubjectId") = courseSubid AndAlso r("DivisionId") = divisionId AndAlso If(IsDBNull(r("SubjectId")), 0, r("SubjectId")) = optSubId Then
                        ' OleDb binds the ? placeholders by position. The values added below must
                        ' therefore stay in the placeholder order: tool, course subject,
                        ' assessment, term, trial, part.
                        Dim cmd As New OleDbCommand("SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId WHERE USACourseSubjectTrialTool.ToolId=? AND USACourseSubject.CourseSubjectId=? AND USACourseSubjectAssessment.AssessmentId=? AND USACourseSubjectTrial.TermId=? AND USACourseSubjectTrial.TrialId=? AND USACoursePart.PartId=?", conSchool, tranObj)
                        For Each v As Object In {r("ToolId"), courseSubid, cboAssessment.SelectedValue, cboTerm.SelectedValue, cboTrial.SelectedValue, cboPart.SelectedValue}
                            cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, CLng(v))
                        Next
                        ' ExecuteScalar returns Nothing when no trial tool exists for the current
                        ' selection, and that tool is then left out of both lists.
                        Dim trialToolId As Object = cmd.ExecuteScalar()
                        If trialToolId IsNot Nothing Then
                            dtTempTool.Rows.Add(r("ToolId"), trialToolId)
                            toolIds.Add(CStr(r("ToolId")))
                            trialToolIds.Add(CStr(trialToolId))
                        End If
                    End If
                Next
                If toolIds.Count > 0 Then
                    ' If checkTool returns no more rows than the tools matched here, the
                    ' whole-subject checks run. Otherwise the temp variants get dtTempTool and
                    ' comma-joined ids, for example "12,15", with the trial tool ids in the same
                    ' order.
                    If checkTool(tranObj).Rows.Count <= toolIds.Count Then
                        If checkCriteria(tranObj).Rows.Count > 0 Then
                            criteriaLevelCheck(tranObj)
                        Else
                            toolLevelCheck(tranObj)
                        End If
                    ElseIf checkCriteria(tranObj).Rows.Count > 0 Then
                        criteriaTempLevelCheck(dtTempTool, String.Join(",", toolIds), String.Join(",", trialToolIds), tranObj)
                    Else
                        toolTempLevelCheck(dtTempTool, String.Join(",", toolIds), String.Join(",", trialToolIds), tranObj)
                    End If
                ElseIf checkTool(tranObj).Rows.Count = 0 Then
                    trialLevelCheck(tranObj)
                End If
            End If
        Next
    End Sub
End Class
