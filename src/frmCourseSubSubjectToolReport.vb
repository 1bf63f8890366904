' Builds a report of the tools attached to sub-subject trials for a chosen course, term, subject,
' assessment and trial, and shows it in a ReportViewer. Five combo boxes cascade. fillTerm,
' fillSubject, fillAssessment and fillTrial each build their query from the selections above them,
' and each combo's SelectedIndexChanged handler refills only the combos below it. Shared state
' lives in CoursePartID and in the Tag of the term, assessment and trial combos. The get...Id
' helpers rewrite those Tags into comma-separated id lists before any query uses them in an IN
' clause. The View button checks the top three selections, refreshes that state, runs one joined
' query and hands the rows and header values to ViewRpt.
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms


Public Class frmCourseSubSubjectToolReport
    Private FormCaption As String = "Course Sub Subject Tool Report"
    ''' <summary>
    ''' Id of the selected course's part with PartId 1. getCoursePartId sets it, and fillSubject and
    ''' viewReport read it, so it must be refreshed before either query is built. It stays 0 when no
    ''' such part exists.
    ''' </summary>
    Private CoursePartID As Integer = 0

    ''' <summary>
    ''' Runs once from the Load handler: it sets the icon and caption, then fills every combo
    ''' through RefreshForm.
    ''' </summary>
    Private Sub init()
        Call showTitleIcon(Me)
        Text = FormCaption
        Call RefreshForm()
    End Sub

    ''' <summary>
    ''' The Refresh button also uses this. Refilling every combo from the course down discards the
    ''' old selections, and hiding the viewer keeps an old report from showing against the new
    ''' choices.
    ''' </summary>
    Private Sub RefreshForm()
        Call FillCombo()
        cboCourse.Select()
        rvCourseSubSubjectToolReport.Visible = False
    End Sub

    ''' <summary>
    ''' Order matters because each fill reads the combos filled before it. Term reads course,
    ''' subject reads course and term, assessment reads subject and term, and trial reads
    ''' assessment, term and subject, so reordering these calls would build queries from old
    ''' selections.
    ''' </summary>
    Private Sub FillCombo()
        Call fillCourse()
        Call fillTerm()
        Call fillSubject()
        Call fillAssessment()
        Call fillTrial()
    End Sub

    Private Sub fillCourse()
        ' Clearing DataSource first detaches the previous list before the helper binds a new one.
        cboCourse.DataSource = Nothing
        Call ucboFillBySort("CourseID",
                            "Description",
                            "Courses",
                            cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        ' When the course value is -99999, the value isValidView rejects with "Select Course", the
        ' condition 1=2 loads no term rows.
        If cboCourse.SelectedValue = -99999 Then
            Call ucboFillBySort("TermId",
                           "TermName",
                           "USATermMaster where 1=2",
                           cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Lists the distinct terms that have subject trials under part 1 of the chosen course,
            ' ordered by TermOrder. The course id is concatenated into the SQL text, so
            ' SelectedValue has to be numeric for the query to parse.
            Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId",
                          " USATermMaster.TermName",
                          " USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=1))",
                           cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If


        ' When the filled list holds exactly one item, it is rebuilt from the same no-row query
        ' used for the -99999 course case.
        If cboTerm.Items.Count = 1 Then
            cboTerm.DataSource = Nothing
            Call ucboFillBySort("TermId",
                           "TermName",
                            "USATermMaster WHERE 1=2",
                            cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        ' Runs before either branch because both subject queries filter on CoursePartID for the
        ' course now selected.
        Call getCoursePartId()
        If cboCourse.SelectedValue = -99999 Then
            Call ucboFillBySort("USASubjectMaster.SubjectId",
                           "SubjectName",
                           "USASubjectMaster WHERE 1=2",
                           cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' A term value of -9999 takes the branch with no term filter: subjects of the course
            ' part that have at least one sub-subject trial in any term. The other branch keeps
            ' only subjects with such a trial in the selected term. Both branches drop subjects
            ' whose SubjectStatus is 'O' and sort by SlOrder.
            If cboTerm.SelectedValue = -9999 Then

                Call ucboFillBySort("USACourseSubject.CourseSubjectId",
                               " USASubjectMaster.SubjectName",
                               "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                            WHERE (((USACourseSubject.[CoursePartId])=" & CoursePartID & ") AND ((USACourseSubject.[CourseSubjectId]) In (SELECT USACourseSubjectAssessment.CourseSubjectId
                            FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                            INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId)) AND ((USASubjectMaster.SubjectStatus)<>'O'))",
                               cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

            Else

                Call ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                                WHERE (((USACourseSubject.CourseSubjectId) In (SELECT USACourseSubjectAssessment.CourseSubjectId
                                FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                                WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ")))) AND ((USACourseSubject.CoursePartId)=" & CoursePartID & ") AND ((USASubjectMaster.SubjectStatus)<>'O'))",
                               cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
            End If
        End If
    End Sub
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        ' Rebuilds cboTerm.Tag first because the query below matches TermId against it. With term
        ' -9999 the Tag lists every term id in the combo; otherwise it holds only the selected id.
        Call getTermId()
        ' With subject at -99999 a no-row list is loaded and the method returns. The full query
        ' would otherwise embed that value as the CourseSubjectId.
        If cboSubject.SelectedValue = -99999 Then

            Call ucboFillBySort("USAAssessmentMaster.AssessmentId",
                              "USAAssessmentMaster.AssessmentShort",
                              "USAAssessmentMaster WHERE 1=2",
                              cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If

        ' Distinct assessments of the chosen course subject that have sub-subject trials in the
        ' term list and belong to the chosen course, ordered by AssessmentOrder.
        Call ucboFillBySort("DISTINCT USACourseSubjectAssessment.AssessmentId",
                          "USAAssessmentMaster.AssessmentShort",
                          "(USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                            WHERE (((USACourseSubjectTrial.TermId) In (" & cboTerm.Tag & ")) AND ((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))",
                          cboAssessment, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubjectAssessment.AssessmentOrder", Nothing)
    End Sub
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        ' Both Tags are rebuilt because the trial query filters on the term list and on the
        ' assessment list. fillAssessment must run first so that getAssementId reads the current
        ' assessment items.
        Call getTermId()
        Call getAssementId()
        If cboSubject.SelectedValue = -99999 Then

            Call ucboFillBySort("TrialId",
                              "USATrialMaster.TrialName",
                              "USATrialMaster WHERE 1=2",
                              cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If

        ' Distinct trials of the chosen course subject, limited to the assessment and term id
        ' lists and ordered by TrialOrder. Unlike the assessment query, this join does not pass
        ' through USACourseSubSubjectTrial.
        Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId",
                          "USATrialMaster.TrialName",
                          "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                            WHERE (((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")) AND ((USACourseSubjectTrial.TermId) In (" & cboTerm.Tag & ")) AND ((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))",
                          cboTrial, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubjectTrial.TrialOrder", Nothing)
    End Sub

    Private Sub getCoursePartId()
        Dim str As String
        Dim cmd As New OleDbCommand
        CoursePartID = 0
        str = "SELECT CoursePartId, PartName FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId
                WHERE CourseID=? and USAPartMaster.PartId=1"

        cmd = New OleDbCommand(str, conSchool)
        cmd.Parameters.AddWithValue("@CourseID", cboCourse.SelectedValue)
        ' ExecuteScalar returns the first column of the first row, here CoursePartId, or Nothing
        ' when no row matches, and in that case CoursePartID stays 0.
        If cmd.ExecuteScalar IsNot Nothing Then
            CoursePartID = cmd.ExecuteScalar
        Else
            CoursePartID = 0
        End If
    End Sub
    ''' <summary>
    ''' Turns the assessment selection into text for an IN (...) clause. When -9999 is selected, the
    ''' Id column of items 1 through Count-1 is joined with ", " and item 0 is skipped; for example,
    ''' items 1 to 3 with Ids 4, 7 and 9 give "4, 7, 9". With no items past index 0 the Tag stays
    ''' empty. The items must be DataRowView rows with an Id column.
    ''' </summary>
    Private Sub getAssementId()
        cboAssessment.Tag = ""
        Dim i As Int32
        Dim dr As DataRowView
        If cboAssessment.SelectedValue = -9999 Then
            For i = 1 To cboAssessment.Items.Count - 1
                If i = 1 Then
                    dr = cboAssessment.Items.Item(i)
                    cboAssessment.Tag = dr("Id").ToString
                Else
                    dr = cboAssessment.Items.Item(i)
                    cboAssessment.Tag += ", " & dr("Id").ToString
                End If
            Next
        Else
            ' A single selection becomes the whole list, so the IN clause matches just that id.
            cboAssessment.Tag = cboAssessment.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as getAssementId, applied to cboTerm. The result feeds the TermId IN lists of
    ''' the assessment, trial and report queries.
    ''' </summary>
    Private Sub getTermId()
        cboTerm.Tag = ""
        Dim i As Integer
        Dim dr As DataRowView
        If cboTerm.SelectedValue = -9999 Then
            For i = 1 To cboTerm.Items.Count - 1
                If i = 1 Then
                    dr = cboTerm.Items.Item(i)
                    cboTerm.Tag = dr("Id").ToString
                Else
                    dr = cboTerm.Items.Item(i)
                    cboTerm.Tag += ", " & dr("Id").ToString
                End If
            Next
        Else
            cboTerm.Tag = cboTerm.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for cboTrial. Only viewReport calls it, because no combo depends on the trial
    ''' selection.
    ''' </summary>
    Private Sub getTrialId()
        cboTrial.Tag = ""
        Dim i As Int32
        Dim dr As DataRowView
        If cboTrial.SelectedValue = -9999 Then
            For i = 1 To cboTrial.Items.Count - 1
                If i = 1 Then
                    dr = cboTrial.Items.Item(i)
                    cboTrial.Tag = dr("Id").ToString
                Else
                    dr = cboTrial.Items.Item(i)
                    cboTrial.Tag += ", " & dr("Id").ToString
                End If
            Next
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Checks only course, term and subject against -99999. It focuses the first combo that fails
    ''' and shows a message; assessment and trial are not checked here.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        End If
        If cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgE("Select Term")
            Return False
        End If
        If cboSubject.SelectedValue = -99999 Then
            cboSubject.Select()
            uMsgE("Select Subject")
            Return False
        End If
        Return True
    End Function

    Private Sub viewReport()
        Dim ht As New Hashtable

        Dim dtReport As DataTable

        ' Rebuilds all derived state right before the query, so the report follows the combos'
        ' current selections rather than values left over from the last cascade.
        Call getCoursePartId()
        Call getTermId()
        Call getAssementId()
        Call getTrialId()

        ' Returns one row per distinct combination of subject, term, trial and tool, with each
        ' one's order column. Rows are filtered by the term, trial and assessment id lists, the
        ' chosen course subject and CoursePartID.
        dtReport = getDataTable("SELECT DISTINCT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USACourseSubSubjectTrial.SubSubjectOrder,  USACourseSubjectTrial.TermId, USATermMaster.TermName, USATermMaster.TermOrder, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.TrialOrder, USACourseSubSubjectTrialTool.ToolId, USAToolMaster.ToolName, USACourseSubSubjectTrialTool.ToolOrder
                    FROM USACourseSubject INNER JOIN (USASubjectMaster INNER JOIN (USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN (USAToolMaster INNER JOIN USACourseSubSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubSubjectTrialTool.ToolId) ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId) ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId
                    WHERE (((USACourseSubjectTrial.TermId) In (" & cboTerm.Tag & ")) AND ((USACourseSubjectTrial.TrialId) In (" & cboTrial.Tag & ")) AND ((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")) AND ((USACourseSubject.CoursePartId)=" & CoursePartID & "))", conSchool, Nothing)


        ' The header values are built and the viewer shown only when the query returned rows.
        ' Otherwise the viewer is hidden and a message reports that nothing matched.
        If dtReport.Rows.Count > 0 Then
            ht.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            ht.Add("StrPlace", gSchoolPlace)
            ht.Add("StrCourse", cboCourse.Text)
            ht.Add("StrSubject", cboSubject.Text)
            ' A specific assessment puts its text in the header; the -9999 choice leaves
            ' StrAssessment empty.
            If cboAssessment.SelectedValue <> -9999 Then
                ht.Add("StrAssessment", cboAssessment.Text)
            Else
                ht.Add("StrAssessment", "")
            End If

            ' ViewRpt receives the viewer, the rows, the data set name, the rdlc file name and the
            ' header values in the hashtable.
            Call ViewRpt(rvCourseSubSubjectToolReport, dtReport, "dsCourseSubSubjectToolReport", "rdlcCourseSubSubjectToolReport.rdlc", ht)

            rvCourseSubSubjectToolReport.Visible = True
        Else
            rvCourseSubSubjectToolReport.Visible = False
            uMsgE("No Data For Specified Condition")
        End If
    End Sub

    Private Sub frmCourseSubSubjectToolReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Cursor = Cursors.WaitCursor
            Call init()
            Cursor = Cursors.Default

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cascade runs only while cboCourse is the active control. SelectedIndexChanged events
    ''' raised while code rebinds the combos therefore do not start nested refills. The Nothing
    ''' check skips changes that leave no selected value.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" And (cboCourse.SelectedValue <> Nothing) Then
                    Call fillTerm()
                    Call fillSubject()
                    Call fillAssessment()
                    Call fillTrial()
                    cboCourse.Focus()
                    ' Any report on screen no longer matches the selection, so it stays hidden
                    ' until View is pressed again.
                    rvCourseSubSubjectToolReport.Visible = False
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same guard as the course handler. A term change refills only subject, assessment
    ''' and trial, because the course and its part id are unchanged.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" And (cboTerm.SelectedValue <> Nothing) Then
                    Call fillSubject()
                    Call fillAssessment()
                    Call fillTrial()
                    cboTerm.Focus()
                    rvCourseSubSubjectToolReport.Visible = False
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A subject change refills assessment and trial, and both rebuild their Tag lists inside the
    ''' fill methods.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" And (cboSubject.SelectedValue <> Nothing) Then
                    Call fillAssessment()
                    Call fillTrial()
                    cboSubject.Focus()
                    rvCourseSubSubjectToolReport.Visible = False
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Only the trial list depends on the assessment, so it is the only combo refilled.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" And (cboAssessment.SelectedValue <> Nothing) Then
                    Call fillTrial()
                    cboAssessment.Focus()
                    rvCourseSubSubjectToolReport.Visible = False
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' No combo depends on the trial, so a change here only hides the report.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" And (cboTrial.SelectedValue <> Nothing) Then
                    cboTrial.Focus()
                    rvCourseSubSubjectToolReport.Visible = False
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            Cursor = Cursors.WaitCursor
            ' The report query runs only after course, term and subject pass isValidView.
            If isValidView() = True Then
                Call viewReport()
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            ' Resets every combo and hides the viewer in the same way as the initial load.
            Call RefreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus down the same chain the cascade follows: course, term, subject,
    ''' assessment, trial, then the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboTerm.Select()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboSubject.Select()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboAssessment.Select()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboTrial.Select()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The last step of the Enter chain lands on View, so a keyboard user can press Enter again to
    ''' run the report.
    ''' </summary>
    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                btnView.Select()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
