''' <summary>
''' Lets the user choose a course, an optional division, a remarks category and, for some
''' categories, a term and a trial or periodic assessment, then shows a report listing each student
''' with the remark stored for that choice. Choosing a course or category refills the dependent
''' combos and shows or hides the term and periodical controls, and choosing a term refills the
''' periodical combo for the current category. A View click runs isValidView and then viewReport,
''' which runs two queries, copies the stored remarks onto the student list and sends the list with
''' header parameters to ViewRpt. Every selection change hides the report viewer, so a visible
''' report always matches the choices made at the last successful View. Pressing Enter moves focus
''' along the same chain of combos toward the View button.
''' </summary>
Public Class frmRemarksEntryReport

    Private Sub init()
        initForm()
    End Sub

    ''' <summary>
    ''' Sets the form's title icon and then loads the combos through refreshForm; the Load handler
    ''' calls this directly.
    ''' </summary>
    Private Sub initForm()
        showTitleIcon(Me)
        refreshForm()
    End Sub

    ''' <summary>
    ''' Returns the form to its starting state and is used both at load and by the Refresh button;
    ''' it does not hide the report viewer itself.
    ''' </summary>
    Private Sub refreshForm()
        fillCombo()

        ' The term and periodical labels and combos stay hidden until the category handler decides
        ' which ones the chosen category needs.
        uVisibleControls(False, lblTerm, lblPeriodical, lblStarTerm, lblStrarPeriodical, cboTerm, cboPeriodical)
        cboCourse.Select()
    End Sub

#Region "Fill ComboBoxes"
    ''' <summary>
    ''' Order matters: fillDivision reads cboCourse.SelectedValue, so the course combo must be
    ''' filled first.
    ''' </summary>
    Private Sub fillCombo()
        fillCourse()
        fillDivision()
        fillCategory()
    End Sub

    Private Sub fillCourse()
        ' The data source is detached first because a bound ComboBox's Items collection cannot be
        ' changed while DataSource is set; every fill method here follows the same pattern.
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ' Courses are sorted ascending by CourseOrder.
        ucboFillBySort("CourseID", "Description", _
                       "Courses", _
                       cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()

        ' isValidView treats -99999 as "no course chosen"; in that case the always-false WHERE 1=2
        ' gives the combo the Divisions columns with no rows.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", _
                           "Divisions WHERE 1=2", _
                           cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ' Otherwise only the selected course's divisions are loaded, ordered by SlOrder; for
            ' example, course 5 gives "Divisions WHERE CourseID=5".
            ucboFillBySort("DivisionID", "Description", _
                           "Divisions" & " WHERE CourseID=" & cboCourse.SelectedValue, _
                           cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillCategory()
        cboCategory.DataSource = Nothing
        cboCategory.Items.Clear()
        ' Category ids are later compared with genumRemarksCategory members, so the ids in
        ' USARemarksCategory must match those enum values for the category-specific branches to
        ' run.
        ucboFillBySort("CategoryId", "CategoryName", _
                        "USARemarksCategory ", _
                        cboCategory, conSchool, False, False, True, False, False, "1", "Asc", "", Nothing)
    End Sub

    ''' <summary>
    ''' Lists only terms that have at least one trial row under the course, reached through course
    ''' part, course subject, subject assessment and trial. DISTINCT is needed because the joins
    ''' return a term once for each trial row. The list is ordered by TermOrder.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        If cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", _
                           "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) " &
                           "ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where USACoursePart.CourseId=" & cboCourse.SelectedValue, _
                           cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ' With no course chosen, WHERE 1=2 loads the term columns with no rows.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", _
                           "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", _
                           cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Fills cboPeriodical with the trials held for the chosen course and term. The same combo is
    ''' reused for periodic assessments, so what its value means depends on the category.
    ''' </summary>
    Private Sub fillTrial()
        cboPeriodical.DataSource = Nothing
        cboPeriodical.Items.Clear()

        ' A course must be chosen and non-empty and a term must be chosen. For example, course 5
        ' and term 3 add "WHERE USACoursePart.CourseId=5 And USACourseSubjectTrial.TermId=3".
        If cboCourse.SelectedValue <> -99999 And _
          cboCourse.SelectedValue <> Nothing And _
          cboTerm.SelectedValue <> -99999 Then
            'load Trial values

            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", _
                           "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = " & _
                           "USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On " & _
                           "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On " & _
                           "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = " & _
                           "USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, _
                         cboPeriodical, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' If any of the three conditions fails, the same join with WHERE 1=2 leaves the combo
            ' empty.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", _
                           "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = " & _
                           "USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On " & _
                           "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On " & _
                           "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = " & _
                           "USACourseSubjectTrial.TrialId WHERE 1=2", _
                           cboPeriodical, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The alternative filler for cboPeriodical, called when the term changes under the Period
    ''' Assessment category. It loads the assessments linked to the course and term through
    ''' USACoursePeriodicAssessment.
    ''' </summary>
    Private Sub fillPeriodicalAssessment()
        cboPeriodical.DataSource = Nothing
        cboPeriodical.Items.Clear()

        If cboCourse.SelectedValue <> -99999 And _
           cboCourse.SelectedValue <> Nothing And _
           cboTerm.SelectedValue <> -99999 Then
            ' DISTINCT keeps each periodic assessment once even if the link table repeats it for
            ' the course and term.
            ucboFillBySort("DISTINCT USAPeriodicAssessment.PeriodicAssessmentId", "PeriodicAssessment", _
                           "USAPeriodicAssessment INNER JOIN USACoursePeriodicAssessment ON USAPeriodicAssessment.PeriodicAssessmentId = " & _
                           "USACoursePeriodicAssessment.PeriodicAssessmentId WHERE USACoursePeriodicAssessment.CourseId=" & cboCourse.SelectedValue & " And USACoursePeriodicAssessment.TermId=" & cboTerm.SelectedValue, _
                           cboPeriodical, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' An empty result keeps the combo's columns consistent when no course or term is
            ' chosen.
            ucboFillBySort("PeriodicAssessmentId", "PeriodicAssessment", _
                           "USAPeriodicAssessment where 1=2", _
                           cboPeriodical, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
#End Region

#Region "Is Valid"
    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure. The failing branch hides the
    ''' viewer, shows one message, moves focus to the combo that needs a value and returns False.
    ''' </summary>
    Private Function isValidView() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            rvRemarksEntryRpt.Visible = False
            uMsgE("Select Course")
            cboCourse.Select()
            Return False
        ElseIf cboCategory.SelectedValue = -99999 Then
            rvRemarksEntryRpt.Visible = False
            uMsgE("Select Category")
            cboCategory.Select()
            Return False
        ElseIf (cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Or _
        cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Or _
        cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm) And _
        cboTerm.SelectedValue = -99999 Then
            ' A term is required for the Period Assessment, Trial and Term categories; the Final
            ' category needs only course and category.
            rvRemarksEntryRpt.Visible = False
            uMsgE("Select Term")
            cboTerm.Select()
            Return False
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment And _
       cboPeriodical.SelectedValue = -99999 Then
            ' Period Assessment and Trial both read their detail id from cboPeriodical and differ
            ' only in the message shown.
            rvRemarksEntryRpt.Visible = False
            uMsgE("Select Periodic Assessment Group")
            cboPeriodical.Select()
            Return False
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial And _
        cboPeriodical.SelectedValue = -99999 Then
            rvRemarksEntryRpt.Visible = False
            uMsgE("Select Assessment")
            cboPeriodical.Select()
            Return False
        End If

        Return True
    End Function
#End Region

#Region "View Report "
    Private Sub viewReport()

        ' Builds two queries. The first lists every student in the course with an empty
        ' TrialRemarks placeholder column, and the second fetches the stored remarks, which are
        ' then copied into the placeholder.
        Dim strSql As String
        Dim dtView As New DataTable
        Dim dtStudents As New DataTable

        'TrialRemarks
        strSql = "SELECT Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, '' AS TrialRemarks, Divisions.SlOrder,Divisions.Description" & vbCrLf & _
                  "                  FROM Divisions INNER JOIN Students ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID) WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ")"
        ' The division filter is appended only when the division combo's value is not -9999;
        ' otherwise all divisions of the course are included.
        If cboDivision.SelectedValue <> -9999 Then
            strSql = strSql & " AND ((Students.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If
        ' Closes the WHERE group. The sort by division SlOrder, class number and name becomes the
        ' row order of the report.
        strSql = strSql & ") ORDER BY  Divisions.SlOrder,Students.ClassNo,Students.Name "

        ' dtStudents is the table given to the report, so every student appears even when no
        ' remark is stored for them.
        dtStudents = getDataTable(strSql, conSchool, Nothing)
        ' The remarks query filters by category and course, and leaves its outer WHERE parenthesis
        ' open for the category branch below.
        strSql = "SELECT Students.AdmissionNo, Students.AdmissionNoActual, Students.ClassNo, Students.Name, USATrialRemarksEntry.TrialRemarks, USATrialRemarksEntry.CategoryId, " & vbCrLf & _
                  "                  USATrialRemarksEntry.PeriodicAssessmentId, USATrialRemarksEntry.TermId, USATrialRemarksEntry.TrialId, Students.CourseID, Students.DivisionID" & vbCrLf & _
                 "                 FROM USATrialRemarksEntry INNER JOIN Students ON USATrialRemarksEntry.AdmissionNo = Students.AdmissionNo" & vbCrLf & _
                 "                 WHERE (((USATrialRemarksEntry.CategoryId)=" & cboCategory.SelectedValue & ") AND ((Students.CourseID)=" & cboCourse.SelectedValue & ") "
        If cboDivision.SelectedValue <> -9999 Then
            strSql = strSql & " AND ((Students.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If
        ' Each branch adds the filters for its category and closes the open parenthesis. Trial
        ' filters by term and by TrialId taken from cboPeriodical, Period Assessment by
        ' PeriodicAssessmentId and term, Term by term only, and Final adds only the closing
        ' parenthesis. For example, Term with course 5 and term 3 ends "...CourseID)=5) AND
        ' ((USATrialRemarksEntry.TermId)=3)) ".
        If cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
            strSql = strSql & "AND ((USATrialRemarksEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRemarksEntry.TrialId)=" & cboPeriodical.SelectedValue & "))"
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
            strSql = strSql & " AND ((USATrialRemarksEntry.PeriodicAssessmentId)=" & cboPeriodical.SelectedValue & ") AND ((USATrialRemarksEntry.TermId)=" & cboTerm.SelectedValue & "))"
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
            strSql = strSql & " AND ((USATrialRemarksEntry.TermId)=" & cboTerm.SelectedValue & ")) "
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatFinal Then
            strSql = strSql & ")"
        End If

        dtView = getDataTable(strSql, conSchool, Nothing)

        ' The report is built only when both the student list and the remarks list have rows;
        ' otherwise the viewer is hidden and a message is shown.
        If dtView.Rows.Count > 0 And dtStudents.Rows.Count > 0 Then
            Dim dr() As DataRow
            For i = 0 To dtStudents.Rows.Count - 1
                ' Matches remarks to students by AdmissionNo. Only the first matching row is used,
                ' so if student 101 has two rows for the selection, only dr(0)'s remark appears.
                dr = dtView.Select("AdmissionNo=" & dtStudents.Rows(i).Item("AdmissionNo"))
                If dr.Count > 0 Then
                    dtStudents.Rows(i).Item("TrialRemarks") = dr(0).Item("TrialRemarks")
                End If
            Next
            ' School name, place and course are header parameters shared by every category.
            Dim Parameters As New Hashtable

            Parameters.Add("StrSchool", gSchoolFirstName + " " + gSchoolSecondName)
            Parameters.Add("StrPlace", gSchoolPlace)
            Parameters.Add("StrCourse", cboCourse.Text)

            ' Trial and Period Assessment send the term, the cboPeriodical text and the category
            ' name as the periodical caption. Term sends blank periodical fields, and Final also
            ' blanks the term.
            If cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                Parameters.Add("StrTerm", cboTerm.Text)
                Parameters.Add("strPeriodical", cboPeriodical.Text)
                Parameters.Add("strPeriodicalCaption", cboCategory.Text)
                Parameters.Add("strCategory", cboCategory.Text)
            ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                Parameters.Add("StrTerm", cboTerm.Text)
                Parameters.Add("strPeriodical", cboPeriodical.Text)
                Parameters.Add("strPeriodicalCaption", cboCategory.Text)
                Parameters.Add("strCategory", cboCategory.Text)
            ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
                Parameters.Add("StrTerm", cboTerm.Text)
                Parameters.Add("strPeriodical", "")
                Parameters.Add("strPeriodicalCaption", "")
                Parameters.Add("strCategory", cboCategory.Text)
            ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatFinal Then
                Parameters.Add("StrTerm", "")
                Parameters.Add("strPeriodical", "")
                Parameters.Add("strPeriodicalCaption", "")
                Parameters.Add("strCategory", cboCategory.Text)
            End If

            ' ViewRpt receives the merged student table together with the dataset name and report
            ' definition file the viewer binds to; the viewer is shown only after this call.
            ViewRpt(rvRemarksEntryRpt, dtStudents, "dsRemarksEntryRpt", "rdlcRemarksEntryRpt.rdlc", Parameters)
            rvRemarksEntryRpt.Visible = True
        Else
            rvRemarksEntryRpt.Visible = False
            uMsgE("No Data For Specified Condition")
        End If

    End Sub
#End Region

#Region "Form Load-> CourseIndexChanged-> DivisionindexChanged"

    ''' <summary>
    ''' Errors during load are passed to errorTrap instead of stopping the form.
    ''' </summary>
    Private Sub frmRemarksEntryReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            initForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Acts only while the course combo has focus. SelectedIndexChanged is also raised when
            ' code rebinds the combo, for example in fillCourse, and this check keeps those events
            ' from starting the refill cascade.
            If IsNothing(Me.ActiveControl) = False _
                Then
                If Me.ActiveControl.Name = "cboCourse" Then

                    If cboCourse.SelectedValue <> Nothing Then
                        ' Divisions and terms depend on the course, and fillTrial then reads the
                        ' newly filled term combo, so the periodical combo is emptied or reloaded
                        ' to match.
                        fillDivision()
                        fillTerm()
                        fillTrial()
                        cboCourse.Focus()
                        ' The old report is hidden because it no longer matches the course.
                        rvRemarksEntryRpt.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Any division change makes the shown report out of date.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        rvRemarksEntryRpt.Visible = False
    End Sub

    Private Sub cboCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCategory.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False _
                Then
                ' As with the course handler, only user-driven changes, made while this combo has
                ' focus, reconfigure the form.
                If Me.ActiveControl.Name = "cboCategory" Then

                    If cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
                        ' The Term category needs a term but no periodical, so only the term
                        ' controls are shown before the term list is reloaded.
                        uVisibleControls(True, lblTerm, cboTerm, lblStarTerm)
                        uVisibleControls(False, lblStrarPeriodical, lblPeriodical, cboPeriodical)
                        fillTerm()
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                        ' Trial shows both the term and periodical controls. The periodical label
                        ' takes the category's name, so one combo serves both trial and periodic
                        ' assessment selection.
                        uVisibleControls(True, lblStrarPeriodical, cboTerm, cboPeriodical, lblTerm, lblPeriodical, lblStarTerm)
                        fillTerm()
                        fillTrial()
                        lblPeriodical.Text = cboCategory.Text
                        lblPeriodical.TextAlign = ContentAlignment.MiddleRight
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                        ' Period Assessment shows the same controls; the periodical list is
                        ' reloaded for the assessment type when a term is then chosen.
                        uVisibleControls(True, lblStrarPeriodical, cboTerm, cboPeriodical, lblTerm, lblPeriodical, lblStarTerm)
                        fillTerm()
                        fillTrial()
                        lblPeriodical.Text = cboCategory.Text
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatFinal Then
                        ' Final needs neither term nor periodical, so all of those controls are
                        ' hidden; the combos are still refilled so their values match the new
                        ' course and category state.
                        uVisibleControls(False, lblStrarPeriodical, cboTerm, cboPeriodical, lblTerm, lblPeriodical, lblStarTerm)
                        fillTerm()
                        fillTrial()
                    End If
                    rvRemarksEntryRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            ' The cursor is reset before reporting, in case an error leaves it in a non-default
            ' state.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            ' Runs only when the user changed the term while a course value is set, so rebinding
            ' cboTerm in fillTerm does not trigger it.
            If IsNothing(Me.ActiveControl) = False AndAlso _
                (Me.ActiveControl.Name = "cboTerm" And _
                cboCourse.SelectedValue <> Nothing) Then

                ' Decides what cboPeriodical holds: trials for the Trial category, periodic
                ' assessments for Period Assessment; viewReport reads the value with the same
                ' meaning.
                If cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                    fillTrial()
                ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                    fillPeriodicalAssessment()
                End If

                rvRemarksEntryRpt.Visible = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "View-> Index Changed View"
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click

        ' The report runs only when validation passes; validation has already hidden the viewer
        ' and shown a message on failure.
        If isValidView() Then
            viewReport()
        End If
    End Sub

    Private Sub cboPeriodical_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPeriodical.SelectedIndexChanged
        rvRemarksEntryRpt.Visible = False
    End Sub
#End Region

#Region "Key Down -> Course -> Division -> Caegory-> Term -> Periodical"
    ''' <summary>
    ''' The Enter-key handlers move focus through course, division, category, term and periodical to
    ''' the View button, skipping steps the category does not need.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboDivision_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboCategory.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCategory_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCategory.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' With no category or the Final category there is nothing more to choose, so Enter
                ' goes straight to View.
                If cboCategory.SelectedValue = -99999 Or cboCategory.SelectedValue = genumRemarksCategory.RmCatFinal Then
                    btnView.Focus()
                Else
                    cboTerm.Focus()
                End If

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' The Term category needs no periodical, so Enter skips to View; the other
                ' categories continue to the periodical combo.
                If cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
                    btnView.Focus()
                Else
                    cboPeriodical.Focus()
                End If

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPeriodical_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPeriodical.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

#Region "Refresh & Close"
    ''' <summary>
    ''' Shows the wait cursor while refreshForm reloads all combos from the database, and resets it
    ''' on both success and error.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is set and reset around Close, and the catch block also resets it if closing
    ''' throws.
    ''' </summary>
    Private Sub btnCRClose_Click(sender As Object, e As EventArgs) Handles btnCRClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


#End Region

End Class
