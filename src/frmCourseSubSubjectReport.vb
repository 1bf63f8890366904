' Builds a report of sub-subject trials (subject, term, assessment, trial name, maximum score) for
' one course and subject, shown in a ReportViewer. Four combo boxes (course, term, subject,
' sub-subject) are filled from the school database through ucboFillBySort. A user change in one
' combo refills only the combos after it, in order, because each query reads the selected values
' of the combos before it. CoursePartID, set from the selected course by getCoursePartId, is the
' shared state that the subject queries depend on. View validates the choices, builds SQL with
' optional term and sub-subject filters, and passes the rows and header values to ViewRpt.
Imports Microsoft.Reporting.WinForms

Public Class frmCourseSubSubjectReport
    Private FormCaption As String = "Course Sub Subject Report"
    ''' <summary>
    ''' Set by getCoursePartId and read by both filtered subject queries, so it must be refreshed
    ''' before those run; it is 0 when the course has no matching part.
    ''' </summary>
    Private CoursePartID As Integer

#Region "Form Events"
    ''' <summary>
    ''' Runs at load: the title icon first, then the full combo fill and hiding of the viewer.
    ''' </summary>
    Private Sub init()
        initForm()
        RefreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Also called by the Refresh button, so every reset refills all four combos and hides any
    ''' report built from the old selections.
    ''' </summary>
    Private Sub RefreshForm()
        fillcombo()
        rvCourseSubSubjectReport.Visible = False
    End Sub
    ''' <summary>
    ''' The order matters: terms and subjects read the course value, subjects read the term value,
    ''' and sub-subjects read both the subject and term values, so each list is filled before the
    ''' lists that query it.
    ''' </summary>
    Private Sub fillcombo()
        fillCourse()
        fillTerm()
        fillSubject()
        fillSubSubject()
    End Sub

    'Tag is combo Type as 1=Int 2=String
    Private Sub fillCourse()
        ' A combo's Items cannot be cleared while a DataSource is bound, so the binding is removed
        ' first.
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ' Courses are listed in ascending CourseOrder.
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

    End Sub
    Private Sub fillSubject()
        ' Must run before the queries below, which embed CoursePartID.
        getCoursePartId()
        cboSubject.DataSource = Nothing
        ' With the course value at -99999, the WHERE 1=2 condition matches nothing, so no subject
        ' can be chosen before a course.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' With a term chosen, only course subjects of this course part are listed that have a
            ' sub-subject trial in that term and whose SubjectStatus is not 'O'. DISTINCT
            ' collapses the one row per trial that the joins produce.
            If cboTerm.SelectedValue <> -9999 Then
                ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "SubjectName",
                   " USASubjectMaster INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubject INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf &
                        "WHERE (((USACourseSubject.CourseSubjectId) In (SELECT USACourseSubjectAssessment.CourseSubjectId FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId)) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubject.CoursePartId)=" & CoursePartID & ") AND ((USASubjectMaster.SubjectStatus)<>'O'))",
                    cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
            Else
                ' Without a term filter, the list holds the course part's subjects that have at
                ' least one assessment trial carrying a sub-subject, again excluding SubjectStatus
                ' 'O', ordered by SlOrder.
                ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId" &
                        " WHERE CoursePartId=" & CoursePartID & " And CourseSubjectId IN (SELECT USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
                        "FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) AND (USASubjectMaster.SubjectStatus)<>'O'",
                      cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
            End If

        End If

    End Sub
    Private Sub fillSubSubject()
        cboSubSubject.DataSource = Nothing
        ' If either the subject or the term holds -99999, the list is left with no data rows.
        If cboSubject.SelectedValue = -99999 Or cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' A term value of -9999 lists every sub-subject recorded for the chosen course subject
            ' across all terms, ordered by SubSubjectOrder. Exit Sub skips the term-filtered query
            ' below.
            If cboTerm.SelectedValue = -9999 Then
                ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName",
                            " USASubjectMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId" &
                            vbCrLf & "            WHERE ((USACourseSubSubjectTrial.CourseSubjectId=" & cboSubject.SelectedValue & "))",
                            cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubSubjectTrial.SubSubjectOrder", Nothing)
                Exit Sub
            End If
            ' Term-filtered version: for subject 12 and term 3 the condition becomes WHERE
            ' ((CourseSubjectId=12)AND (TermId=3)), so only sub-subjects that have a trial in that
            ' term appear.
            ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName",
                          " USASubjectMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId" &
                         vbCrLf & "            WHERE ((USACourseSubSubjectTrial.CourseSubjectId=" & cboSubject.SelectedValue & ")AND (USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & "))",
                        cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubSubjectTrial.SubSubjectOrder", Nothing)
        End If

    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue = -99999 Then
            ' No course chosen: the term list gets no data rows.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", " USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Lists the terms used by any assessment trial of the course's gcnstPart1Id part.
            ' DISTINCT is needed because each trial in a term yields its own joined row.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName",
                             " USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId" &
                        vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))",
                             cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Looks up the course part of the selected course whose PartId is 1, using a parameterised
    ''' query. Only the first column of the first row is used, so PartName is ignored.
    ''' </summary>
    Private Sub getCoursePartId()
        Dim cmd As New OleDb.OleDbCommand
        Dim sQry As String
        CoursePartID = 0
        sQry = "SELECT CoursePartId, PartName FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId" & vbCrLf &
                "                WHERE CourseID=? and USAPartMaster.PartId=1"
        cmd = New OleDb.OleDbCommand(sQry, conSchool)
        cmd.Parameters.AddWithValue("?", cboCourse.SelectedValue)
        ' ExecuteScalar returns Nothing when no row matches, and CoursePartID then falls back to
        ' 0.
        If cmd.ExecuteScalar IsNot Nothing Then
            CoursePartID = cmd.ExecuteScalar
        Else
            CoursePartID = 0
        End If
    End Sub

    ''' <summary>
    ''' Only course and subject are required; term and sub-subject are optional filters. Focus goes
    ''' to the first combo that is missing a choice.
    ''' </summary>
    Private Function isValidView() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        End If
        If cboSubject.SelectedValue = -99999 Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        End If
        Return True
    End Function
    Private Sub viewReport()
        Dim rptDs As New ReportDataSource()
        Dim dtbl As New DataTable
        Dim strQry As String
        ' Joins each sub-subject trial to its term, trial, assessment and course part, limited to
        ' the chosen course and course subject. The WHERE clause opens two parentheses; the
        ' optional filters are appended inside them.
        strQry = "SELECT USASubjectMaster.SubjectName, USATermMaster.TermName, USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialName, USACourseSubSubjectTrial.MaxScore, USACourseSubSubjectTrial.SubSubjectOrder" & vbCrLf &
            "FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN" & vbCrLf &
            "(USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON" & vbCrLf &
            "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USASubjectMaster INNER JOIN (USACourseSubjectTrial INNER JOIN" & vbCrLf &
            "USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId)" & vbCrLf &
            "ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
            "WHERE ((USACoursePart.CourseId=" & cboCourse.SelectedValue & ") AND (USACourseSubSubjectTrial.CourseSubjectId=" & cboSubject.SelectedValue & ")"
        ' A sub-subject value other than -9999 narrows the report to that one sub-subject; -9999
        ' keeps all of them.
        If cboSubSubject.SelectedValue <> -9999 Then
            strQry &= " AND (USACourseSubSubjectTrial.SubjectId = " & cboSubSubject.SelectedValue & ")"
        End If
        ' Likewise, a term value of -9999 reports all terms. For example, term 3 appends " AND
        ' (USACourseSubjectTrial.TermId=3)".
        If cboTerm.SelectedValue <> -9999 Then
            strQry &= " AND (USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & ")"
        End If
        ' Closes the outer WHERE parenthesis and sorts rows by sub-subject order.
        strQry &= ") ORDER BY USACourseSubSubjectTrial.SubSubjectOrder"
        dtbl = getDataTable(strQry, conSchool, Nothing)
        ' With zero rows, the viewer is hidden and a message shown instead of an empty report.
        If dtbl.Rows.Count > 0 Then
            ' Header values for the report: school name and place plus the text of each chosen
            ' combo.
            Dim hstb As New Hashtable
            hstb.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            hstb.Add("StrPlace", gSchoolPlace)
            hstb.Add("StrCourse", cboCourse.Text)
            hstb.Add("StrSubject", cboSubject.Text)
            ' An unused filter still gets an entry, holding an empty string, so StrSubSubject is
            ' always supplied.
            If cboSubSubject.SelectedValue <> -9999 Then
                hstb.Add("StrSubSubject", cboSubSubject.Text)
            Else
                hstb.Add("StrSubSubject", "")
            End If
            ' The same rule applies to StrTerm.
            If cboTerm.SelectedValue <> -9999 Then
                hstb.Add("StrTerm", cboTerm.Text)
            Else
                hstb.Add("StrTerm", "")
            End If
            ' Data set name and RDLC file name are passed together with the rows and header
            ' values.
            ViewRpt(rvCourseSubSubjectReport, dtbl, "dsCourseSubSubjectReport", "rdlcCourseSubSubjectReport.rdlc", hstb)
            rvCourseSubSubjectReport.Visible = True
        Else
            rvCourseSubSubjectReport.Visible = False
            uMsgE("No Data For Specified Condition")
        End If


    End Sub

#End Region

    ''' <summary>
    ''' On a load failure the cursor is reset before errorTrap reports the message.
    ''' </summary>
    Private Sub frmCourseSubSubjectReportvb_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            init()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
        ' Runs whether or not init succeeded.
        rvCourseSubSubjectReport.RefreshReport()
    End Sub

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() = True Then
                viewReport()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Cascading refills run only when the focused control is this combo, so index changes
            ' raised while the fill routines rebind other combos do not start further refills.
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' Skips the refill while the combo has no selected value.
                    If cboCourse.SelectedValue <> Nothing Then
                        fillTerm()
                        fillSubject()
                        fillSubSubject()
                    End If
                End If
            End If
            ' Any change hides the viewer, so a shown report always matches the current
            ' selections.
            rvCourseSubSubjectReport.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                ' Same focus guard as for the course combo; a term change affects only the subject
                ' and sub-subject lists.
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        fillSubject()
                        fillSubSubject()
                        cboTerm.Focus()
                    End If
                End If
            End If
            rvCourseSubSubjectReport.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                ' A subject change refills only the sub-subject list.
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        fillSubSubject()
                    End If
                End If
            End If
            rvCourseSubSubjectReport.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubSubject.SelectedIndexChanged
        ' No list depends on the sub-subject, so only the viewer is hidden.
        rvCourseSubSubjectReport.Visible = False
    End Sub

    ''' <summary>
    ''' Refresh resets every combo through RefreshForm.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            RefreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closing is wrapped so any error raised while the form closes is reported through errorTrap.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus along the chain course, term, subject, sub-subject, then the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubSubject.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The last combo in the chain passes focus to View, so pressing Enter again clicks it.
    ''' </summary>
    Private Sub cboSubSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub
End Class
