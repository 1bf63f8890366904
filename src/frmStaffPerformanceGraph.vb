' Builds a bar-chart report of one teacher's class results for a chosen term, optionally narrowed
' by course, division and subject. The Init routines fill the filter combos from conSchool, and
' the event handlers keep dependent lists in step as selections change. Every change hides the
' report viewer, so a graph on screen always matches the current inputs. The combo-filling
' routines reload CboAssessType and toggle labels to suit the chosen scope. On View, isValidView
' checks the required picks, then viewGraph composes one nested query for the scope and metric,
' runs it and hands the rows and caption parameters to the viewer.
Imports Microsoft.Reporting.WinForms
Public Class frmStaffPerformanceGraph
    Dim reportPath As String

#Region "Init"
    ''' <summary>
    ''' Runs once from Load: sets the form's title icon, then fills every combo and resets the radio
    ''' buttons and percentage box through refreshForm.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call refreshForm()
    End Sub
    Private Sub initForm()
        Call showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' Also serves the Refresh button, so it rebuilds every combo list from the database instead of
    ''' only clearing selections. Combos are filled before the radio buttons are set because the
    ''' radio CheckedChanged handlers read combo selections when they reload CboAssessType.
    ''' rbnAssess and rbnTopMark are passed as the checked pair; the other scope and metric radios
    ''' are passed as unchecked.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        Call rbnChecked(True, rbnAssess, rbnTopMark)
        Call rbnChecked(False, rbnPeriAssess, rbnTerm, rbnAvgMark, rbnCountStudMarkGreater, rbnCountStudMarkLesser)
        ' The percentage box starts disabled and empty because only the two count metrics use a
        ' threshold.
        Call uTxtBoxEnable(False, txtPercentage)
        Call uTxtClear(txtPercentage)
        ' Hiding the viewer leaves no stale graph after a reset; View must be pressed again to
        ' show one.
        rvStaffPerformanceGraph.Visible = False
        cboCourse.Select()
    End Sub
    ''' <summary>
    ''' Order matters here: the division, term, subject and assessment lists read
    ''' cboCourse.SelectedValue, and fillAssessment also reads the subject and term selections.
    ''' Course must therefore be filled first, and assessment after term and subject. The teacher
    ''' list does not depend on the others.
    ''' </summary>
    Private Sub initCombo()
        Call fillCourse()
        Call fillDivision()
        Call fillTerm()
        Call fillSubject()
        Call fillAssessment()
        Call fillTeacher()
    End Sub
    ''' <summary>
    ''' DataSource is cleared before Items because a ComboBox that is bound to a data source does
    ''' not allow its Items collection to be cleared. Courses are then loaded with CourseOrder
    ''' passed as the sort column.
    ''' </summary>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        Call cboCourse.Items.Clear()
        Call ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    ''' <summary>
    ''' When the course value is -9999, every division is listed. Otherwise the selected course id
    ''' is pasted into the source text as a WHERE clause, which keeps only divisions whose CourseID
    ''' matches. Divisions are ordered by SlOrder in both cases.
    ''' </summary>
    Private Sub fillDivision()
        CboDivision.DataSource = Nothing
        Call CboDivision.Items.Clear()
        If cboCourse.SelectedValue = -9999 Then
            Call ucboFillBySort("DivisionID", "Description", "Divisions", CboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
            Exit Sub
        End If
        Call ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, CboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
    End Sub
    ''' <summary>
    ''' Only subjects with at least one trial under some assessment in part gcnstPart1Id are
    ''' offered, because the inner joins through USACourseSubjectAssessment and
    ''' USACourseSubjectTrial drop subjects with none. DISTINCT keeps one entry per subject when
    ''' several trials exist. With a specific course chosen, the list is further limited to that
    ''' course's course parts and sorted by SlOrder.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        Call cboSubject.Items.Clear()
        If cboCourse.SelectedValue = -9999 Then
            Call ucboFillBySort("DISTINCT USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE (((USACoursePart.PartId)=" & gcnstPart1Id & "))", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        Else
            Call ucboFillBySort("DISTINCT USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE (((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' With no course chosen, every row of USATermMaster is offered. Otherwise only terms that have
    ''' a trial for some subject of that course in part gcnstPart1Id are offered, each once because
    ''' of DISTINCT.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        Call cboTerm.Items.Clear()
        Dim strSQL As String
        If cboCourse.SelectedValue = -9999 Then
            Call ucboFillBySort("TermId", "TermName", "USATermMaster", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ' The WHERE clause opens an outer parenthesis that the closing text two lines below
        ' balances, so any added condition must go between them.
        strSQL = "USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId WHERE (((USACoursePart.PartId)=" & gcnstPart1Id & ") "
        If cboCourse.SelectedValue <> -9999 Then strSQL = strSQL & "AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") "
        strSQL = strSQL & " ) "
        Call ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", strSQL, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Lists distinct assessments that have trials in part gcnstPart1Id. The ElseIf chain applies
    ''' only one extra filter: the course when one is chosen, else the subject, else the term. For
    ''' example, with course 3 and subject 7 both chosen, only course 3 limits the list, and the
    ''' subject is ignored until the course value is -9999.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        Call cboAssessment.Items.Clear()
        Dim StrSelCriteria As String
        StrSelCriteria = " ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart1Id & ") "
        If cboCourse.SelectedValue <> -9999 Then
            StrSelCriteria = StrSelCriteria & "AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") "
        ElseIf cboSubject.SelectedValue <> -9999 Then
            StrSelCriteria = StrSelCriteria & " AND ((USACourseSubject.SubjectId)=" & cboSubject.SelectedValue & ") "
        ElseIf cboTerm.SelectedValue <> -99999 Then
            StrSelCriteria = StrSelCriteria & "  AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") "
        End If
        ' The appended ")" balances the parenthesis opened right after WHERE at the start of the
        ' criteria.
        Call ucboFillBySort("DISTINCT USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort", StrSelCriteria & ")", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Only staff whose TeachingStaff value is non-zero are offered. The popup in SelectTeacher
    ''' applies the same condition, so both ways of choosing a teacher see the same set.
    ''' </summary>
    Private Sub fillTeacher()
        cboTeacher.DataSource = Nothing
        Call cboTeacher.Items.Clear()
        Call ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboTeacher, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Configures the shared frmSelect instance as a one-column picker over Staffs, limited to
    ''' teaching staff and ordered by Name, then shows it modally. The caller reads the chosen id
    ''' from gSelectReturnId afterwards, so that read only makes sense once this has returned.
    ''' </summary>
    Private Sub SelectTeacher()
        With frmSelect
            Call .LoadSelectDet("StaffID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Staffs"
            .currOrderBy = "Name"
            .IsExtendedSearch = False
            ' The picker opens 530 pixels right of and 90 pixels below this form's top-left
            ' corner, so it appears next to the teacher controls wherever the form sits.
            .currLeft = Me.Location.X + 530
            .currTop = Me.Location.Y + 90
            .currConn = conSchool
            .currWhere = "TeachingStaff<>0"
            .currFormHW(300, 350)
            .currCapName1 = "Teacher"
            .currColWidth(8, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub
#End Region

#Region "Events"
    Private Sub frmStaffPerformanceGraph_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call init()
        reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"
    End Sub
    ''' <summary>
    ''' CheckedChanged fires on the radio being cleared as well as on the one being set. The Else
    ''' branch therefore returns the old choice to a regular font while the new choice turns bold.
    ''' Changing the analysis scope re-runs EnableOptionCombo for visibility, then reloads
    ''' CboAssessType for the new scope.
    ''' </summary>
    Private Sub rbnAssess_CheckedChanged(sender As Object, e As EventArgs) Handles rbnAssess.CheckedChanged
        Try
            If rbnAssess.Checked = True Then
                rbnAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnAssess.Focus()
            Else
                rbnAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            Call EnableOptionCombo()
            Call FillOptionCombo()
            rvStaffPerformanceGraph.Visible = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Follows the rbnAssess pattern. Choosing it makes CboAssessType list periodic assessment
    ''' groups instead of trials, and hides cboAssessment.
    ''' </summary>
    Private Sub rbnPeriAssess_CheckedChanged(sender As Object, e As EventArgs) Handles rbnPeriAssess.CheckedChanged
        Try
            If rbnPeriAssess.Checked = True Then
                rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnPeriAssess.Focus()
            Else
                rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            Call EnableOptionCombo()
            Call FillOptionCombo()
            rvStaffPerformanceGraph.Visible = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Term scope hides the assessment controls and empties CboAssessType. viewGraph's term branch
    ''' reads final term marks and uses neither selection.
    ''' </summary>
    Private Sub rbnTerm_CheckedChanged(sender As Object, e As EventArgs) Handles rbnTerm.CheckedChanged
        Try
            If rbnTerm.Checked = True Then
                rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnTerm.Focus()
            Else
                rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            Call EnableOptionCombo()
            Call FillOptionCombo()
            rvStaffPerformanceGraph.Visible = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Metric radios leave the option combos alone. The top-mark metric takes no threshold, so the
    ''' percentage box is disabled and cleared.
    ''' </summary>
    Private Sub rbnTopMark_CheckedChanged(sender As Object, e As EventArgs) Handles rbnTopMark.CheckedChanged
        Try
            If rbnTopMark.Checked = True Then
                rbnTopMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnTopMark.Focus()
            Else
                rbnTopMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            Call uTxtBoxEnable(False, txtPercentage)
            Call uTxtClear(txtPercentage)
            rvStaffPerformanceGraph.Visible = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Like the top-mark handler: the average metric needs no threshold, so the box is disabled and
    ''' emptied.
    ''' </summary>
    Private Sub rbnAvgMark_CheckedChanged(sender As Object, e As EventArgs) Handles rbnAvgMark.CheckedChanged
        Try
            If rbnAvgMark.Checked = True Then
                rbnAvgMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnAvgMark.Focus()
            Else
                rbnAvgMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            Call uTxtBoxEnable(False, txtPercentage)
            Call uTxtClear(txtPercentage)
            rvStaffPerformanceGraph.Visible = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The count metrics compare each student's percentage with a typed threshold. The box is
    ''' therefore enabled, emptied and focused, and isValidView refuses to run while it stays empty.
    ''' </summary>
    Private Sub rbnCountStudMarkGreater_CheckedChanged(sender As Object, e As EventArgs) Handles rbnCountStudMarkGreater.CheckedChanged
        Try
            If rbnCountStudMarkGreater.Checked = True Then
                rbnCountStudMarkGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnCountStudMarkGreater.Focus()
            Else
                rbnCountStudMarkGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            Call uTxtBoxEnable(True, txtPercentage)
            Call uTxtClear(txtPercentage)
            txtPercentage.Focus()
            rvStaffPerformanceGraph.Visible = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the greater-or-equal handler. The threshold typed here later becomes a strict
    ''' less-than test in viewGraph.
    ''' </summary>
    Private Sub rbnCountStudMarkLesser_CheckedChanged(sender As Object, e As EventArgs) Handles rbnCountStudMarkLesser.CheckedChanged
        Try
            If rbnCountStudMarkLesser.Checked = True Then
                rbnCountStudMarkLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Else
                rbnCountStudMarkLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            rvStaffPerformanceGraph.Visible = False
            Call uTxtBoxEnable(True, txtPercentage)
            Call uTxtClear(txtPercentage)
            txtPercentage.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Acts only when cboCourse is the active control and holds a value. Selection changes raised
    ''' while the list is being refilled in code are therefore ignored. A new course invalidates the
    ''' division, term, subject and assessment lists, which are rebuilt with term and subject before
    ''' assessment as fillAssessment requires, then CboAssessType is reloaded.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboCourse" AndAlso cboCourse.SelectedValue <> Nothing Then
                Call fillDivision()
                Call fillTerm()
                Call fillSubject()
                Call fillAssessment()
                Call FillOptionCombo()
                rvStaffPerformanceGraph.Visible = False
                cboCourse.Focus()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A different assessment changes which trials exist, so only CboAssessType is reloaded. The
    ''' same active-control guard skips changes raised while the list is refilled in code.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessment" AndAlso cboAssessment.SelectedValue <> Nothing Then
                Call FillOptionCombo()
                rvStaffPerformanceGraph.Visible = False
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The subject filters the assessment list when no course is chosen, and it filters the trial
    ''' list. Both are therefore rebuilt, and focus is returned to the subject combo.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSubject" AndAlso cboSubject.SelectedValue <> Nothing Then
                Call fillAssessment()
                Call FillOptionCombo()
                cboSubject.Focus()
                rvStaffPerformanceGraph.Visible = False
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The term feeds the assessment and trial filters, so those lists are rebuilt. fillSubject is
    ''' also rerun, and it still builds its list from the course alone.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" AndAlso cboTerm.SelectedValue <> Nothing Then
            Call fillSubject()
            Call fillAssessment()
            Call FillOptionCombo()
            cboTerm.Focus()
            rvStaffPerformanceGraph.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The graph is built only when every required selection passes isValidView. Any exception from
    ''' the query or report is reported through errorTrap.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                viewGraph()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The wait cursor covers the database round trips of refilling every combo. The Catch also
    ''' restores it, so a failure does not leave the cursor stuck.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            Call refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The division only filters viewGraph's query, so no other list needs refilling; the graph is
    ''' just marked stale.
    ''' </summary>
    Private Sub CboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivision.SelectedIndexChanged
        CboDivision.Focus()
        rvStaffPerformanceGraph.Visible = False
    End Sub
    ''' <summary>
    ''' The teacher is used only when the graph is built, so changing it just hides the current
    ''' graph.
    ''' </summary>
    Private Sub cboTeacher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTeacher.SelectedIndexChanged
        cboTeacher.Focus()
        rvStaffPerformanceGraph.Visible = False
    End Sub
    Private Sub CboAssessType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboAssessType.SelectedIndexChanged
        rvStaffPerformanceGraph.Visible = False
    End Sub
    ''' <summary>
    ''' Enter moves through the filters in screen order: course, division, term, subject, teacher,
    ''' then the teacher popup button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivision.Focus()
        End If
    End Sub
    Private Sub CboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivision.KeyDown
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
            cboTeacher.Focus()
        End If
    End Sub
    Private Sub cboTeacher_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTeacher.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnPopupTeacher.Focus()
        End If
    End Sub
    ''' <summary>
    ''' From the assessment combo, Enter goes on to the trial or group combo and from there to View.
    ''' </summary>
    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub
    Private Sub CboAssessType_KeyDown(sender As Object, e As KeyEventArgs) Handles CboAssessType.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub
    ''' <summary>
    ''' After the modal picker closes, any return other than -1 is converted with CInt and written
    ''' to cboTeacher.SelectedValue, which selects the matching list entry. Focus then moves to
    ''' cboTeacher.
    ''' </summary>
    Private Sub btnPopupTeacher_Click(sender As Object, e As EventArgs) Handles btnPopupTeacher.Click
        Try
            Call SelectTeacher()
            If gSelectReturnId <> -1 Then
                cboTeacher.SelectedValue = CInt(gSelectReturnId)
                cboTeacher.Focus()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Editing the threshold makes any displayed graph stale.
    ''' </summary>
    Private Sub txtPercentage_TextChanged(sender As Object, e As EventArgs) Handles txtPercentage.TextChanged
        rvStaffPerformanceGraph.Visible = False
    End Sub
    ''' <summary>
    ''' Each keystroke is passed with its event arguments to PercentageTextBox, so that helper
    ''' decides what the box accepts.
    ''' </summary>
    Private Sub txtPercentage_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPercentage.KeyPress
        Call PercentageTextBox(txtPercentage, False, e, 2, False)
    End Sub
#End Region

#Region " Combo Filling"

    ''' <summary>
    ''' Three layouts follow the scope radios. Trial scope shows both cboAssessment and
    ''' CboAssessType, with lblAssess reading Assessment. Periodic scope hides cboAssessment,
    ''' retitles lblAssess for the group carried by CboAssessType and shows lblOptionStar. Term
    ''' scope hides all of these controls.
    ''' </summary>
    Private Sub EnableOptionCombo()
        If rbnAssess.Checked = True Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblAssess.Text = "Assessment"
            lblOptionStar.Visible = False
            lblAssessType.Visible = True
            lblAssessTypeStar.Visible = True
            cboAssessment.Visible = True
        ElseIf rbnPeriAssess.Checked = True Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblAssess.Text = "Periodic Assessment Group"
            lblOptionStar.Visible = True
            lblAssessType.Visible = False
            lblAssessTypeStar.Visible = False
            cboAssessment.Visible = False
        Else
            lblAssess.Visible = False
            CboAssessType.Visible = False
            lblOptionStar.Visible = False
            lblAssessType.Visible = False
            lblAssessTypeStar.Visible = False
            cboAssessment.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Reloads CboAssessType for the current scope. A source ending in WHERE 1=2 returns no rows,
    ''' which empties the list while still using the same fill routine. The "1=1" seed lets every
    ''' later condition be appended with a leading And, whichever of them apply.
    ''' </summary>
    Private Sub FillOptionCombo()
        CboAssessType.DataSource = Nothing
        Call CboAssessType.Items.Clear()

        Dim StrSelCriteria As String
        Dim strSQL As String
        StrSelCriteria = "1=1"
        strSQL = ""
        ' A course value of -99999 leaves the list empty and skips the scope logic entirely.
        If cboCourse.SelectedValue = -99999 Then
            strSQL = "USATrialMaster WHERE 1=2"
            Call ucboFillBySort("USATrialMaster.TrialId", "USATrialMaster.TrialName", strSQL, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If

        If rbnAssess.Checked = True Then
            ' Without an assessment chosen there are no trials to list, so the combo is emptied.
            If cboAssessment.SelectedValue = -99999 Then
                Call ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                Exit Sub
            End If
            ' Each chosen filter adds one condition. For assessment 4, term 1, course 2 and
            ' subject 5 the criteria become 1=1 And AssessmentId = 4 And TermId = 1 And CourseId =
            ' 2 And PartId = gcnstPart1Id And SubjectId = 5. The term is skipped when it is -99999
            ' or empty, and course and subject are skipped when they are -9999 or empty.
            StrSelCriteria = StrSelCriteria & " And USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue
            If cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue <> Nothing Then
                StrSelCriteria = StrSelCriteria & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue
            End If
            If cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> Nothing Then
                StrSelCriteria = StrSelCriteria & " And USACoursePart.CourseId = " & cboCourse.SelectedValue
            End If
            StrSelCriteria = StrSelCriteria & " And USACoursePart.PartId = " & gcnstPart1Id
            If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> Nothing Then
                StrSelCriteria = StrSelCriteria & " And USACourseSubject.SubjectId = " & cboSubject.SelectedValue
            End If
            ' Returns each trial configured for the matching course subjects, assessments and
            ' terms once, however many subjects share it, by joining USACourseSubjectTrial to
            ' USATrialMaster and USATermMaster.
            Call ucboFillBySort("DISTINCT USATrialMaster.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN (USATermMaster 
                    INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                    INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId 
                    WHERE " & StrSelCriteria, CboAssessType, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        ElseIf rbnPeriAssess.Checked = True Then
            ' Groups come from the course-level table USACoursePeriodicAssessment, filtered by
            ' course and term only when those are chosen.
            If cboCourse.SelectedValue <> -9999 Then
                StrSelCriteria = StrSelCriteria & " And B.CourseID = " & cboCourse.SelectedValue
            End If

            If cboTerm.SelectedValue <> -99999 Then
                StrSelCriteria = StrSelCriteria & " And B.TermId = " & cboTerm.SelectedValue
            End If
            ' The GROUP BY collapses a group's rows for different courses or terms into one entry
            ' per PeriodicAssessmentId, and the list is sorted by that id.
            strSQL = "(USAPeriodicAssessment AS A INNER JOIN USACoursePeriodicAssessment AS B ON A.PeriodicAssessmentId = B.PeriodicAssessmentId) INNER JOIN Courses ON B.CourseId = Courses.CourseID
                where " & StrSelCriteria & " GROUP BY A.PeriodicAssessmentId, A.PeriodicAssessment, A.PeriodicAssessment"
            Call ucboFillBySort("A.PeriodicAssessmentId", "A.PeriodicAssessment", strSQL, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "A.PeriodicAssessmentId", Nothing)
        Else
            ' Term scope has no second-level choice, so the list is emptied.
            Call ucboFillBySort("USAPeriodicAssessment.PeriodicAssessmentId", "USAPeriodicAssessment.PeriodicAssessment", " USAPeriodicAssessment where 1 =2 ", CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "USAPeriodicAssessment.PeriodicAssessment", Nothing)
        End If
    End Sub
#End Region

#Region "Display "
    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, showing a message and focusing
    ''' the offending control. Term and teacher are always required; an assessment only in trial
    ''' scope; a threshold only for the count metrics; a group only in periodic scope. Course,
    ''' division and subject are optional and fall back to the unfiltered -9999 value.
    ''' </summary>
    Private Function isValidView()
        If cboTerm.SelectedValue = -99999 Then
            Call uMsgE("Select Term")
            cboTerm.Focus()
            isValidView = False
            Exit Function
        End If
        If cboTeacher.SelectedValue = -99999 Then
            Call uMsgE("Select Staff")
            cboTeacher.Focus()
            isValidView = False
            Exit Function

        End If
        If cboAssessment.SelectedValue = -99999 And rbnAssess.Checked = True Then
            Call uMsgE("Select Assessment")
            cboAssessment.Focus()
            isValidView = False
            Exit Function
        End If
        If (rbnCountStudMarkGreater.Checked Or rbnCountStudMarkLesser.Checked) And txtPercentage.Text = "" Then
            Call uMsgE("Enter Percentage")
            txtPercentage.Focus()
            isValidView = False
            Exit Function
        End If
        If rbnPeriAssess.Checked = True And CboAssessType.SelectedValue = -99999 Then
            Call uMsgE("Select Periodic Assessment Group")
            CboAssessType.Focus()
            isValidView = False
            Exit Function
        End If
        isValidView = True
    End Function
    ''' <summary>
    ''' Builds a nested query in layers and runs it once. For each scope it first gathers one mark
    ''' row per student for regular subjects (SubjectStatus not O, OptSubId -1) and for option
    ''' subjects (SubjectStatus O, OptSubId taken from USAStudentOptions). It keeps only course
    ''' subjects and divisions whose marks the chosen teacher entered, attaches the class size
    ''' totStud, and then groups rows into bars to compute MarkPer for the chosen metric.
    ''' </summary>
    Private Sub viewGraph()
        Dim dt As New DataTable
        Dim StrSQL As String
        Dim StrSQLAll As String
        Dim strSqlTotNoOfStud As String
        Dim strSTotNoOfStudAll As String
        Dim strEmptyGraphMark As String
        Dim strSqlPercentage As String
        Dim strstm As String
        Dim strMarkDetails As String
        ' Class sizes used as denominators. The first half counts students per course and
        ' division, then repeats that count for every regular subject of the course, with OptSubId
        ' -1. The second half counts, per course subject, division and option subject, the
        ' students enrolled in that option. Students without a division are left out of both. For
        ' example, a division of 40 where 15 take one option gives totStud 40 for regular subjects
        ' and 15 for that option.
        strSqlTotNoOfStud = "SELECT USACourseSubject.CourseSubjectId, DivStudCnt.DivisionID,-1 As OptSubId, DivStudCnt.totStud
                     From (SELECT Students.CourseID,Students.DivisionID, Count(Students.AdmissionNo) AS totStud FROM Students GROUP BY Students.CourseID,Students.DivisionID HAVING (((Students.DivisionID) Is Not Null))) AS DivStudCnt
                     INNER Join (USASubjectMaster INNER Join (USACoursePart INNER Join USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON DivStudCnt.CourseID = USACoursePart.CourseId
                     Where (((USASubjectMaster.SubjectStatus) <> ""O"")) 
                     UNION
                     SELECT USAStudentOptions.CourseSubjectId, Students.DivisionID, USAStudentOptions.SubjectId AS OptSubId, Count(USAStudentOptions.AdmissionNo) AS totStud
                     FROM USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                     GROUP BY USAStudentOptions.CourseSubjectId, Students.DivisionID, USAStudentOptions.SubjectId
                     HAVING (((Students.DivisionID) Is Not Null))"
        ' Trial scope draws one bar per division, subject and trial. BarDet labels each bar with
        ' the division, the short subject name and the trial name.
        If rbnAssess.Checked Then
            ' One row per student mark for regular subjects in the chosen term, part and
            ' assessment. A missing Mark or MarkInPer becomes 0, so a student with no entry still
            ' appears, scoring nothing.
            strstm = "SELECT USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, Students.CourseID, Students.DivisionID, Divisions.Description, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, 
                          USATrialMaster.TrialId, USATrialMaster.TrialName, Divisions.Description+' '+USASubjectMaster.ShortName+' '+USATrialMaster.TrialName AS BarDet, USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.MaxMark AS MaxMarkSum, IIf(USATrialMarkEntryDet.Mark Is Null,0,USATrialMarkEntryDet.Mark) AS MarkSum, 
                          IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS MarkPercent, Courses.CourseOrder, Divisions.SlOrder AS DivOrder, USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder, -1 AS OptSubId
                          FROM Courses INNER JOIN (USATrialMaster INNER JOIN ((USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN 
                          USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN 
                         (Divisions INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON Courses.CourseID = Students.CourseID
                         WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & " ) AND ((USASubjectMaster.SubjectStatus)<>""O"")"
            ' The same columns for option subjects. The join through USAStudentOptions matches on
            ' both admission number and course subject, so each student appears only under the
            ' option they take, with that option's SubjectId as OptSubId.
            strSTotNoOfStudAll = "SELECT USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, Students.CourseID, Students.DivisionID, Divisions.Description, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USATrialMaster.TrialId, 
                             USATrialMaster.TrialName, Divisions.Description+' '+USASubjectMaster.ShortName+' '+USATrialMaster.TrialName AS BarDet, USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.MaxMark AS MaxMarkSum, IIf(USATrialMarkEntryDet.Mark Is Null,0,USATrialMarkEntryDet.Mark) AS MarkSum, 
                             IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS MarkPercent, Courses.CourseOrder, Divisions.SlOrder AS DivOrder, USACourseSubject.SlOrder, USACourseSubjectTrial.TrialOrder, USAStudentOptions.SubjectId AS OptSubId
                             FROM ((USATrialMaster INNER JOIN ((USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN 
                             (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN 
                             USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USAStudentOptions ON (USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) AND (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId)) INNER JOIN 
                             (Divisions INNER JOIN (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) AND (Divisions.DivisionId = Students.DivisionId)) ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                             WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USASubjectMaster.SubjectStatus)=""O"")"

            ' Optional filters are added to both statements in the same way, so regular and option
            ' rows stay comparable.
            If cboCourse.SelectedValue <> -9999 Then
                strstm = strstm & " AND ((Students.CourseID)=" & cboCourse.SelectedValue & ")"
                strSTotNoOfStudAll = strSTotNoOfStudAll & " AND ((Students.CourseID)=" & cboCourse.SelectedValue & ")"
            End If
            If CboDivision.SelectedValue <> -9999 Then
                strstm = strstm & "  AND ((Students.DivisionID)=" & CboDivision.SelectedValue & ")"
                strSTotNoOfStudAll = strSTotNoOfStudAll & "  AND ((Students.DivisionID)=" & CboDivision.SelectedValue & ")"
            End If
            If cboSubject.SelectedValue <> -9999 Then
                strstm = strstm & " AND ((USACourseSubject.SubjectId)=" & cboSubject.SelectedValue & ")"
                strSTotNoOfStudAll = strSTotNoOfStudAll & " AND ((USACourseSubject.SubjectId)=" & cboSubject.SelectedValue & ")"
            End If
            If CboAssessType.SelectedValue <> -9999 Then
                strstm = strstm & " AND ((USATrialMaster.TrialId)=" & CboAssessType.SelectedValue & ")"
                strSTotNoOfStudAll = strSTotNoOfStudAll & " AND ((USATrialMaster.TrialId)=" & CboAssessType.SelectedValue & ")"
            End If
            ' Closes the parenthesis opened right after WHERE in both statements.
            strstm = strstm & ")"
            strSTotNoOfStudAll = strSTotNoOfStudAll & ")"

            ' Regular rows are tied to the chosen teacher through USATrialEntryBy by division and
            ' trial entry only.
            StrSQL = "SELECT MarkDetails.*, USATrialEntryBy.StaffId
                       FROM (" & strstm & ") AS MarkDetails INNER JOIN USATrialEntryBy ON (MarkDetails.DivisionID = USATrialEntryBy.DivisionId) AND (MarkDetails.TrialEntryId = USATrialEntryBy.TrialEntryId)
                       WHERE (((USATrialEntryBy.StaffId)=" & cboTeacher.SelectedValue & "))"
            ' Option rows also need USATrialEntryBy.SubjectId to equal the option subject, so a
            ' teacher is credited only with the option whose marks they entered.
            strEmptyGraphMark = "SELECT MarkDetails.*, USATrialEntryBy.StaffId
                              FROM (" & strSTotNoOfStudAll & ") AS MarkDetails INNER JOIN USATrialEntryBy ON (MarkDetails.TrialEntryId = USATrialEntryBy.TrialEntryId) AND (MarkDetails.DivisionID = USATrialEntryBy.DivisionId) AND (MarkDetails.OptSubId = USATrialEntryBy.SubjectId)
                              WHERE (((USATrialEntryBy.StaffId)=" & cboTeacher.SelectedValue & "))"
            ' UNION merges option and regular rows and also removes identical rows between the
            ' two.
            strEmptyGraphMark = strEmptyGraphMark & " UNION " & StrSQL

            ' Attaching totStud needs a match on division, course subject and OptSubId, which is
            ' why every mark row carries OptSubId. DISTINCT drops repeated student rows that the
            ' several joins can produce.
            strSqlPercentage = "SELECT DISTINCT StaffDetails.CourseSubjectTrialId, StaffDetails.CourseSubjectId, StaffDetails.CourseID, StaffDetails.DivisionID, StaffDetails.Description, StaffDetails.SubjectId, StaffDetails.SubjectName, StaffDetails.ShortName, StaffDetails.BarDet, StaffDetails.MaxMarkSum, StudDetails.totStud, StaffDetails.MarkSum,StaffDetails.MarkPercent,StaffDetails.AdmissionNo,
                            StaffDetails.CourseOrder, StaffDetails.DivOrder, StaffDetails.SlOrder, StaffDetails.TrialOrder
                           FROM (" & strEmptyGraphMark & ") AS StaffDetails INNER JOIN (" & strSqlTotNoOfStud & ") AS StudDetails ON  (StaffDetails.DivisionID = StudDetails.DivisionID) AND (StaffDetails.CourseSubjectId = StudDetails.CourseSubjectId) AND (StaffDetails.OptSubId = StudDetails.OptSubId) "

            ' Top mark is the highest MarkSum in each bar as a percentage of the trial maximum.
            ' For example, a best score of 46 against MaxMarkSum 50 gives 92. MarkPer reuses the
            ' CalcMark alias defined earlier in the same SELECT list.
            If rbnTopMark.Checked Then
                StrSQLAll = "SELECT T2.CourseID,T2.CourseSubjectTrialId, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Max(T2.MarkSum) AS CalcMark,ROUND(((CalcMark/ T2.MaxMarkSum )*100),2) AS MarkPer,
                          T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                          FROM (" & strSqlPercentage & ") AS T2 GROUP BY T2.CourseID, T2.CourseSubjectId, T2.DivisionID,T2.CourseSubjectTrialId, T2.BarDet, T2.MaxMarkSum, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder"
            ElseIf rbnAvgMark.Checked Then
                ' Average is the total of marks over the maximum possible for the whole class. For
                ' example, marks summing to 1500 with MaxMarkSum 50 and totStud 40 give 1500 /
                ' 2000 * 100 = 75. Students with no entry add 0 while still counting in totStud.
                StrSQLAll = "SELECT T2.CourseID,T2.CourseSubjectTrialId, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Sum(T2.MarkSum) AS CalcMark, Round((CalcMark/(T2.MaxMarkSum*T2.totStud) )*100,2) AS MarkPer, T2.MaxMarkSum,
                          T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                         From (" & strSqlPercentage & ") AS T2 Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID,T2.CourseSubjectTrialId, T2.BarDet, T2.MaxMarkSum, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            ElseIf rbnCountStudMarkGreater.Checked Then
                ' Counts students whose MarkPercent meets the threshold and expresses them as a
                ' share of the class; 12 of totStud 40 gives 30. Str(Val(...)) turns the typed
                ' text into a number before it enters the SQL, so "60" becomes " 60", and any
                ' non-numeric tail after the digits is dropped.
                StrSQLAll = "SELECT T2.CourseID,T2.CourseSubjectTrialId, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Count(T2.AdmissionNo) AS AdmCntMark, Round( ((AdmCntMark/T2.totStud)*100),2) AS MarkPer,
                          T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                         From (" & strSqlPercentage & ") AS T2 Where (((T2.MarkPercent) >=" & Str(Val(txtPercentage.Text)) & ")) Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID,T2.CourseSubjectTrialId, T2.BarDet, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            ElseIf rbnCountStudMarkLesser.Checked Then
                ' Same as the greater-or-equal count with a strict less-than test, so a student
                ' exactly at the threshold is counted only by the other metric.
                StrSQLAll = "SELECT T2.CourseID,T2.CourseSubjectTrialId, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Count(T2.AdmissionNo) AS AdmCntMark, Round( ((AdmCntMark/T2.totStud)*100),2) AS MarkPer,
                         T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                         From (" & strSqlPercentage & ") AS T2 Where (((T2.MarkPercent) <" & Str(Val(txtPercentage.Text)) & ")) Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet,T2.CourseSubjectTrialId, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            End If
        ElseIf rbnPeriAssess.Checked Then
            ' Periodic scope draws one bar per division and subject. Each student's marks are
            ' summed across the assessments whose ConsiderPromotion matches the chosen group's
            ' PromotionBased value, and MaxMarkSum is the matching sum of maximum marks, passed
            ' through CDbl. This statement covers regular subjects; the one below covers option
            ' subjects.
            strstm = "SELECT Students.CourseID, Students.DivisionID,USAPeriodicAssessmentFinal.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Divisions.Description, USAPeriodicAssessmentFinalMark.AdmissionNo, Sum(USAPeriodicAssessmentFinalMarkDet.Mark) AS MarkSum, 
                                CDbl(Sum(USAPeriodicAssessmentFinalMarkDet.MaxMark)) AS MaxMarkSum, Divisions.Description+' '+USASubjectMaster.ShortName AS BarDet, Courses.CourseOrder, Divisions.SlOrder AS DivOrder, USACourseSubject.SlOrder, 0 AS TrialOrder,-1 AS OptSubId
                                FROM (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMarkDet INNER JOIN USACourseSubjectAssessment ON USAPeriodicAssessmentFinalMarkDet.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USAPeriodicAssessmentFinal.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN 
                                USAPeriodicAssessmentFinalMark ON (USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) AND (USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (Divisions INNER JOIN (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON USAPeriodicAssessmentFinalMark.AdmissionNo = Students.AdmissionNo
                                WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)=(SELECT USAPeriodicAssessment.PromotionBased
                                FROM USAPeriodicAssessment WHERE (((USAPeriodicAssessment.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ")))) AND ((USASubjectMaster.SubjectStatus)<>""O""))
                                GROUP BY Students.CourseID, Students.DivisionID,USAPeriodicAssessmentFinal.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Divisions.Description, USAPeriodicAssessmentFinalMark.AdmissionNo, Courses.CourseOrder, Divisions.SlOrder, USACourseSubject.SlOrder "
            '..Option Subject
            strSTotNoOfStudAll = "SELECT Students.CourseID, Students.DivisionID,USAPeriodicAssessmentFinal.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Divisions.Description, USAPeriodicAssessmentFinalMark.AdmissionNo, Sum(USAPeriodicAssessmentFinalMarkDet.Mark) AS MarkSum, 
                             CDbl(Sum(USAPeriodicAssessmentFinalMarkDet.MaxMark)) AS MaxMarkSum, Divisions.Description+' '+USASubjectMaster.ShortName AS BarDet, Courses.CourseOrder, Divisions.SlOrder AS DivOrder, USACourseSubject.SlOrder, 0 AS TrialOrder, USAStudentOptions.SubjectId AS OptSubId
                             FROM USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMarkDet INNER JOIN USACourseSubjectAssessment ON USAPeriodicAssessmentFinalMarkDet.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USAPeriodicAssessmentFinal.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (Divisions INNER JOIN 
                             (Courses INNER JOIN ((USAPeriodicAssessmentFinalMark INNER JOIN USAStudentOptions ON USAPeriodicAssessmentFinalMark.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON (USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) AND 
                             (USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) AND (USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                             WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)=(SELECT USAPeriodicAssessment.PromotionBased
                             FROM USAPeriodicAssessment WHERE (((USAPeriodicAssessment.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ")))) AND ((USASubjectMaster.SubjectStatus)=""O""))
                             GROUP BY Students.CourseID, Students.DivisionID,USAPeriodicAssessmentFinal.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Divisions.Description, USAPeriodicAssessmentFinalMark.AdmissionNo, Courses.CourseOrder, Divisions.SlOrder, USACourseSubject.SlOrder, USAStudentOptions.SubjectId "

            ' Regular and option rows are combined before the teacher join so one staff filter
            ' applies to both.
            strMarkDetails = strstm & " UNION " & strSTotNoOfStudAll
            ' Finds course subjects and divisions where the teacher entered marks for any trial
            ' linked to the chosen group in the chosen term. A null SubjectId becomes -1, so
            ' teacher rows without an option match the regular rows' OptSubId.
            strEmptyGraphMark = "SELECT USACourseSubjectAssessment.CourseSubjectId, USATrialEntryBy.DivisionId, USATrialEntryBy.StaffId, IIF(USATrialEntryBy.SubjectId IS NULL,-1,USATrialEntryBy.SubjectId) AS OptSubId
                           FROM ((USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrial INNER JOIN USACoursePeriodicAssessmentDet ON USACourseSubjectTrial.TrialId = USACoursePeriodicAssessmentDet.TrialId) INNER JOIN 
                           USACoursePeriodicAssessment ON (USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId) AND (USACourseSubjectTrial.TermId = USACoursePeriodicAssessment.TermId)) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubjectAssessment.AssessmentId = USACoursePeriodicAssessment.AssessmentId)) 
                           INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId
                           WHERE (((USATrialEntryBy.StaffId)=" & cboTeacher.SelectedValue & ") AND ((USACoursePeriodicAssessment.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ") AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & ")"
            ' AdmMarkPer is each student's own percentage rounded to a whole number; 37 of 50
            ' gives 74. The count metrics below test it against the threshold.
            strSqlPercentage = "SELECT DISTINCT MarkDetails.CourseID, MarkDetails.CourseSubjectId, MarkDetails.SubjectId, MarkDetails.SubjectName, MarkDetails.ShortName, MarkDetails.DivisionID, MarkDetails.Description, MarkDetails.AdmissionNo, MarkDetails.MarkSum, MarkDetails.BarDet, MarkDetails.MaxMarkSum, StaffDetails.StaffId, StudDetails.totStud,ROUND(((MarkDetails.MarkSum/MarkDetails.MaxMarkSum)*100),0) AS AdmMarkPer,
                           MarkDetails.CourseOrder, MarkDetails.DivOrder, MarkDetails.SlOrder, MarkDetails.TrialOrder
                           FROM ((" & strMarkDetails & ") AS MarkDetails INNER JOIN (" & strEmptyGraphMark & ") AS StaffDetails ON  (MarkDetails.OptSubId = StaffDetails.OptSubId) AND (MarkDetails.DivisionID = StaffDetails.DivisionId) AND (MarkDetails.CourseSubjectId = StaffDetails.CourseSubjectId)) INNER JOIN (" & strSqlTotNoOfStud & ") AS StudDetails ON (StaffDetails.OptSubId = StudDetails.OptSubId) AND (StaffDetails.DivisionId = StudDetails.DivisionID) AND (StaffDetails.CourseSubjectId = StudDetails.CourseSubjectId) WHERE 1=1"

            ' Here the optional filters apply to the combined rows, not to each half separately.
            If cboCourse.SelectedValue <> -9999 Then
                strSqlPercentage = strSqlPercentage & " AND ((MarkDetails.CourseID)=" & cboCourse.SelectedValue & ")"
            End If
            If CboDivision.SelectedValue <> -9999 Then
                strSqlPercentage = strSqlPercentage & " AND ((MarkDetails.DivisionID)=" & CboDivision.SelectedValue & ")"
            End If
            If cboSubject.SelectedValue <> -9999 Then
                strSqlPercentage = strSqlPercentage & " AND ((MarkDetails.SubjectId)=" & cboSubject.SelectedValue & ")"
            End If
            ' Bars are no longer split by trial, so CourseSubjectTrialId is reported as a constant
            ' 0 and the grouping leaves it out; the top-mark formula is otherwise unchanged.
            If rbnTopMark.Checked Then
                StrSQLAll = "SELECT 0 AS CourseSubjectTrialId,T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Max(T2.MarkSum) AS CalcMark,ROUND((CalcMark/ T2.MaxMarkSum )*100,2) AS MarkPer,
                          T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                          FROM (" & strSqlPercentage & ") AS T2 GROUP BY T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, T2.MaxMarkSum, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder"
            ElseIf rbnAvgMark.Checked Then
                ' Same average formula as trial scope, applied to each student's summed group
                ' marks.
                StrSQLAll = "SELECT 0 AS CourseSubjectTrialId,T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Sum(T2.MarkSum) AS CalcMark, Round((CalcMark/(T2.MaxMarkSum*T2.totStud) )*100,2) AS MarkPer, T2.MaxMarkSum,
                          T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                         From (" & strSqlPercentage & ") AS T2 Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, T2.MaxMarkSum, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            ElseIf rbnCountStudMarkGreater.Checked Then
                ' Both count metrics here test the computed AdmMarkPer rather than a stored
                ' percentage.
                StrSQLAll = "SELECT 0 AS CourseSubjectTrialId,T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Count(T2.AdmissionNo) AS AdmCntMark, Round( ((AdmCntMark/T2.totStud)*100),2) AS MarkPer
                         From (" & strSqlPercentage & ") AS T2 Where (((T2.AdmMarkPer) >=" & Str(Val(txtPercentage.Text)) & ")) Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            ElseIf rbnCountStudMarkLesser.Checked Then
                StrSQLAll = "SELECT 0 AS CourseSubjectTrialId,T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Count(T2.AdmissionNo) AS AdmCntMark, Round( ((AdmCntMark/T2.totStud)*100),2) AS MarkPer,
                          T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                         From (" & strSqlPercentage & ") AS T2 Where (((T2.AdmMarkPer) <" & Str(Val(txtPercentage.Text)) & ")) Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            End If
        Else
            ' Term scope draws one bar per division and subject from the final overall records.
            ' Each student's marks and maximums are summed across the final assessments of the
            ' chosen term, for regular subjects. The statement below repeats this for option
            ' subjects.
            strstm = "SELECT Students.CourseID, USACourseFinalOverAll.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, 
                                Students.DivisionID, Divisions.Description, USACourseFinalOverAll.AdmissionNo, -1 AS OptSubId, Sum(USACourseFinalAssessment.Mark) AS MarkSum, Sum(USACourseFinalAssessment.MaxMark) AS MaxMarkSum, 
                                Divisions.Description+' '+USASubjectMaster.ShortName AS BarDet, USACourseSubject.SlOrder, Courses.CourseOrder, Divisions.SlOrder AS DivOrder,0 AS TrialOrder
                                FROM USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN (((Divisions INNER JOIN (Courses INNER JOIN (USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) INNER JOIN 
                                USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                                WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((USASubjectMaster.SubjectStatus)<>""O""))
                                GROUP BY Students.CourseID, USACourseFinalOverAll.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Students.DivisionID, Divisions.Description, USACourseFinalOverAll.AdmissionNo, USACourseSubject.SlOrder, Courses.CourseOrder, Divisions.SlOrder"
            '...Option
            strSTotNoOfStudAll = "SELECT Students.CourseID, USACourseFinalOverAll.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, 
                             Students.DivisionID, Divisions.Description, USACourseFinalOverAll.AdmissionNo, USAStudentOptions.SubjectId AS OptSubId, Sum(USACourseFinalAssessment.Mark) AS MarkSum, Sum(USACourseFinalAssessment.MaxMark) AS MaxMarkSum, 
                             Divisions.Description+' '+USASubjectMaster.ShortName AS BarDet, Courses.CourseOrder, USACourseSubject.SlOrder, Divisions.SlOrder,0 AS TrialOrder
                             FROM Courses INNER JOIN (USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN (((Divisions INNER JOIN ((USACourseFinalOverAll INNER JOIN USAStudentOptions ON (USACourseFinalOverAll.AdmissionNo = USAStudentOptions.AdmissionNo) AND (USACourseFinalOverAll.CourseSubjectId = USAStudentOptions.CourseSubjectId)) INNER JOIN 
                             Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) 
                             ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON Courses.CourseID = Students.CourseID
                             WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((USASubjectMaster.SubjectStatus)=""O""))
                             GROUP BY Students.CourseID, USACourseFinalOverAll.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Students.DivisionID, Divisions.Description, USACourseFinalOverAll.AdmissionNo, USAStudentOptions.SubjectId, Courses.CourseOrder, USACourseSubject.SlOrder, Divisions.SlOrder"

            ' Regular and option rows are combined, as in the periodic branch.
            strMarkDetails = strstm & " UNION " & strSTotNoOfStudAll
            ' Teacher involvement here means any mark entry for a trial listed in the term's final
            ' setting for that course subject assessment, with a null SubjectId mapped to -1 as
            ' before.
            strEmptyGraphMark = "SELECT USACourseSubjectAssessment.CourseSubjectId, USATrialEntryBy.DivisionId, USATrialEntryBy.StaffId,IIF(USATrialEntryBy.SubjectId IS NULL,-1,USATrialEntryBy.SubjectId) AS OptSubId
                           FROM ((USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrial INNER JOIN USACourseFinalSetting ON USACourseSubjectTrial.TermId = USACourseFinalSetting.TermId) INNER JOIN 
                           USACourseFinalSettingDet ON (USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) AND (USACourseSubjectTrial.TrialId = USACourseFinalSettingDet.TrialId)) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId)) INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) 
                           INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId
                           WHERE (((USATrialEntryBy.StaffId)=" & cboTeacher.SelectedValue & ") AND ((USACourseFinalSetting.TermId)=" & cboTerm.SelectedValue & "))"
            ' Same shape as the periodic percentage layer, with AdmMarkPer rounded to a whole
            ' percent; course, subject and division filters follow.
            strSqlPercentage = "SELECT DISTINCT MarkDetails.CourseID, MarkDetails.CourseSubjectId, MarkDetails.SubjectId, MarkDetails.SubjectName, MarkDetails.DivisionID, MarkDetails.Description, MarkDetails.AdmissionNo, MarkDetails.MarkSum, MarkDetails.MaxMarkSum,MarkDetails.BarDet, StudDetails.totStud, StaffDetails.StaffId,Round((MarkDetails.MarkSum/MarkDetails.MaxMarkSum)*100,0) AS AdmMarkPer,
                           MarkDetails.CourseOrder, MarkDetails.DivOrder, MarkDetails.SlOrder,MarkDetails.TrialOrder
                            FROM ((" & strMarkDetails & ") AS MarkDetails INNER JOIN (" & strEmptyGraphMark & ") AS StaffDetails ON  (MarkDetails.OptSubId = StaffDetails.OptSubId) AND (MarkDetails.DivisionID = StaffDetails.DivisionId) AND (MarkDetails.CourseSubjectId = StaffDetails.CourseSubjectId)) INNER JOIN (" & strSqlTotNoOfStud & ") AS StudDetails ON (StaffDetails.OptSubId = StudDetails.OptSubId) AND (StaffDetails.DivisionId = StudDetails.DivisionID) AND (StaffDetails.CourseSubjectId = StudDetails.CourseSubjectId) WHERE 1=1 "

            If cboCourse.SelectedValue <> -9999 Then
                strSqlPercentage = strSqlPercentage & " AND ((MarkDetails.CourseID)=" & cboCourse.SelectedValue & ") "
            End If
            If cboSubject.SelectedValue <> -9999 Then
                strSqlPercentage = strSqlPercentage & " AND ((MarkDetails.SubjectId)=" & cboSubject.SelectedValue & ") "
            End If
            If CboDivision.SelectedValue <> -9999 Then
                strSqlPercentage = strSqlPercentage & " And ((MarkDetails.DivisionID)=" & CboDivision.SelectedValue & ") "
            End If
            ' The four metric queries match the periodic branch, bar for bar, with
            ' CourseSubjectTrialId fixed at 0.
            If rbnTopMark.Checked Then
                StrSQLAll = "SELECT  0 AS CourseSubjectTrialId,T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Max(T2.MarkSum) AS CalcMark,ROUND((CalcMark/ T2.MaxMarkSum )*100,2) AS MarkPer,
                          T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                          FROM (" & strSqlPercentage & ") AS T2 GROUP BY T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, T2.MaxMarkSum, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder"
            ElseIf rbnAvgMark.Checked Then
                StrSQLAll = "SELECT  0 AS CourseSubjectTrialId,T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Sum(T2.MarkSum) AS CalcMark, Round((CalcMark/(T2.MaxMarkSum*T2.totStud) )*100,2) AS MarkPer, T2.MaxMarkSum,
                          T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                         From (" & strSqlPercentage & ") AS T2 Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, T2.MaxMarkSum, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            ElseIf rbnCountStudMarkGreater.Checked Then
                StrSQLAll = "SELECT 0 AS CourseSubjectTrialId,T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Count(T2.AdmissionNo) AS AdmCntMark, Round( ((AdmCntMark/T2.totStud)*100),2) AS MarkPer,
                           T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                         From (" & strSqlPercentage & ") AS T2 Where (((T2.AdmMarkPer) >=" & Str(Val(txtPercentage.Text)) & ")) Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            ElseIf rbnCountStudMarkLesser.Checked Then
                StrSQLAll = "SELECT 0 AS CourseSubjectTrialId,T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, Count(T2.AdmissionNo) AS AdmCntMark, Round( ((AdmCntMark/T2.totStud)*100),2) AS MarkPer,
                            T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder
                         From (" & strSqlPercentage & ") AS T2 Where (((T2.AdmMarkPer) <" & Str(Val(txtPercentage.Text)) & ")) Group By T2.CourseID, T2.CourseSubjectId, T2.DivisionID, T2.BarDet, T2.totStud,T2.CourseOrder, T2.DivOrder, T2.SlOrder, T2.TrialOrder "
            End If
        End If
        ' The composed query reaches the database only here; every earlier step only builds text.
        dt = getDataTable(StrSQLAll, conSchool, Nothing)
        ' An empty result hides the viewer and shows a message instead of a blank chart.
        If dt.Rows.Count > 0 Then
            Dim ht As Hashtable
            ht = New Hashtable
            ' Report parameters go in as name-value pairs. Course, division and subject show their
            ' combo text, or All when their value is -9999.
            ht.Add("StrSchool", gSchoolFirstName + " " + gSchoolSecondName)
            ht.Add("StrPlace", gSchoolPlace)
            ht.Add("StrRptName", "Staff Performance Graph")
            If cboCourse.SelectedValue <> -9999 Then ht.Add("StrCourse", cboCourse.Text) Else ht.Add("StrCourse", "All")
            If CboDivision.SelectedValue <> -9999 Then ht.Add("StrDivision", CboDivision.Text) Else ht.Add("StrDivision", "All")
            If cboSubject.SelectedValue <> -9999 Then ht.Add("StrSubject", cboSubject.Text) Else ht.Add("StrSubject", "All")
            ht.Add("StrTerm", cboTerm.Text)
            ' Caption fields depend on scope. Term scope passes empty strings so the report still
            ' receives every parameter name.
            If rbnAssess.Checked Then
                ht.Add("StrAnalysisCaption", "Assessment")
                ht.Add("AnalysisMethod", CboAssessType.Text)
                ht.Add("strAssessmentType", cboAssessment.Text)

            ElseIf rbnPeriAssess.Checked Then
                ht.Add("StrAnalysisCaption", "Periodic Assessment Group")
                ht.Add("AnalysisMethod", CboAssessType.Text)
                ht.Add("strAssessmentType", "")
            Else
                ht.Add("StrAnalysisCaption", "")
                ht.Add("AnalysisMethod", "")
                ht.Add("strAssessmentType", "")
            End If
            ' The criteria caption echoes the threshold text exactly as typed, not the numeric
            ' value used in the query.
            If rbnTopMark.Checked Then
                ht.Add("StrShowCriteria", "* Top Mark")
            ElseIf rbnAvgMark.Checked Then
                ht.Add("StrShowCriteria", "* Average Mark")
            ElseIf rbnCountStudMarkGreater.Checked Then
                ht.Add("StrShowCriteria", "* Count of students have mark >=" & txtPercentage.Text)
            Else
                ht.Add("StrShowCriteria", "* Count of students have mark <" & txtPercentage.Text)
            End If
            ' StrShowAxisTitle is "0" for the two mark metrics and "1" for the two count metrics.
            If rbnTopMark.Checked Or rbnAvgMark.Checked Then
                ht.Add("StrShowAxisTitle", "0")
            Else
                ht.Add("StrShowAxisTitle", "1")
            End If
            ht.Add("StrStaff", cboTeacher.Text)
            ' ViewRpt receives the data table, the dataset name, the report file name and the
            ' parameters. The viewer is made visible only after it returns.
            Call ViewRpt(rvStaffPerformanceGraph, dt, "dsStaffPerformanceGraph", "rdlcStaffPerformanceGrph.rdlc", ht)
            rvStaffPerformanceGraph.Visible = True
        Else
            rvStaffPerformanceGraph.Visible = False
            Call uMsgE("No Data For Specified Condition")
        End If
    End Sub
#End Region

End Class
