' Prepares a form where the user narrows down a student's results by course, division, term,
' student, assessment and trial, then views a performance graph. init runs the title setup, then
' refreshForm, then customok, and refreshForm fills every combo through initCombo before resetting
' the radio buttons and panels. The course combo is filled first because the division and term
' queries build their filters from cboCourse.SelectedValue. The two validators stop a view when a
' required combo still holds the value -99999. SelectStudent sends query settings to frmSelect
' based on the current course and division.
Partial Public Class frmStudentPerformanceGraph
    Inherits System.Windows.Forms.Form

    'initializes the form
    Private Sub init()
        ' The title icon is set first, then refreshForm fills and resets the controls, and
        ' customok runs last, after the combos already hold data.
        initForm()
        refreshForm()
        customok()
    End Sub

    'title icon is set
    Private Sub initForm()
        showTitleIcon(Me)

    End Sub

    Private Sub refreshForm()
        ' The combos are refilled before the visibility and check states are reset, so every
        ' refresh starts from fresh query results.
        initCombo()
        rvStudPerGraph.Visible = False
        pnlCustom.Visible = False
        rbnSubject.Checked = True
        rbnBar.Checked = True
        chkCustomSelectAll.Checked = False
        contentDelete(clscustomarray.Trial)
        ' Re-enables the filter controls and buttons together, so each refresh returns the form to
        ' an editable state.
        uEnableControls(True, cboCourse, CboDivision, cboTerm, cboStudent, btnSelStudents, cboStudent, _
                        cboAssessment, cboTrial, rbnAssessment, rbnBar, rbnLine, rbnSubject, btnView, btnRefresh, btnClose)
        ' Focus goes to the course combo because the other filters depend on its value.
        cboCourse.Focus()
    End Sub

    'fills the combo
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        fillStudents()
        fillSubject()
        fillAssessment()
        fillTrial()
        listLoad()
    End Sub

    Private Sub fillCourse()
        ' The data source is cleared before refilling so the combo is rebound to the new query
        ' result.
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, False, _
                       False, False, False, "2", "Asc", "CourseOrder", Nothing)
        ' Sets the course selection to -9999 right after filling; the division, term and
        ' student-selection logic compare against this value.
        cboCourse.SelectedValue = -9999
    End Sub

    Private Sub fillDivision()
        CboDivision.DataSource = Nothing
        ' This test uses -99999, while fillCourse sets -9999, so the branch taken depends on which
        ' value the combo actually holds.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", _
                           CboDivision, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' The selected course id is added to the filter text, so course 5 gives "Divisions
            ' WHERE CourseID=5", ordered by SlOrder.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, _
                           CboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        ' When the course selection is -9999, every term that has a trial row is listed; otherwise
        ' only terms reachable from the chosen course's parts are listed.
        If cboCourse.SelectedValue = -9999L Then
            ucboFillBySort("distinct USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId", _
                            cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            ' Sets the term to -99999, which both validators treat as no term selected.
            cboTerm.SelectedValue = -99999
        Else

            ' Joins courses through parts, subjects, assessments and trials to terms, so only
            ' terms with at least one trial for this course appear, ordered by TermOrder.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "TermName", " Courses INNER JOIN (((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On Courses.CourseId = USACoursePart.CourseId where USACoursePart.CourseId =" & cboCourse.SelectedValue, _
                            cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)


        End If
    End Sub

    'validate the input to Process
    Private Function isValidView1()
        ' Checks run in order term, student, assessment; the first empty selection gets focus and
        ' its message, and later checks are skipped.
        If cboTerm.SelectedValue = -99999L Then
            cboTerm.Select()
            uMsgE("Select Term")
            Return False
        ElseIf cboStudent.SelectedValue = -99999L Then
            cboStudent.Select()
            uMsgE("Select Student")
            Return False
        ElseIf cboAssessment.SelectedValue = -99999L Then
            cboAssessment.Select()
            uMsgE("Select Assessment Type")
            Return False
        End If
        Return True
    End Function

    'validate the input to view
    Private Function isValidView()
        ' Unlike isValidView1, this checks the student before the term and does not require an
        ' assessment.
        If cboStudent.SelectedValue = -99999L Then
            cboStudent.Select()
            uMsgE("Select Student")
            Return False

        ElseIf cboTerm.SelectedValue = -99999L Then
            cboTerm.Select()
            uMsgE("Select Term")
            Return False
        End If
        Return True
    End Function

    'to select the student from student selection form
    Private Sub SelectStudent()
        With frmSelect
            .LoadSelectDet("AdmissionNo", "AdmissionNoActual", "Name", "Divisions.Description", "Divisions.DivisionId", _
                           "''", "''", "''", "''", "''", "''")
            .currTable = "Courses INNER JOIN (Divisions INNER JOIN Students On (Divisions.DivisionId = Students.DivisionId) And (Divisions.DivisionID = Students.DivisionID)) On (Courses.CourseId = Divisions.CourseId) And (Courses.CourseID = Students.CourseID) And (Courses.CourseID = Divisions.CourseID)"
            .currOrderBy = "Courses.CourseOrder,Divisions.SlOrder,Students.Name"
            .IsExtendedSearch = False
            ' Places the dialog relative to this form, so a form at (100, 50) opens it at (119,
            ' 244).
            .currLeft = Me.Location.X + 19
            .currTop = Me.Location.Y + 194
            .currConn = conSchool
            ' If the course is -9999 but the division is not, none of these branches match and
            ' currWhere keeps whatever value it had before.
            If (cboCourse.SelectedValue = -9999L And CboDivision.SelectedValue = -9999L) Then
                .currWhere = "Divisions.DivisionID Is Not Null And TerminationStatus=0"
            ElseIf (cboCourse.SelectedValue <> -9999L And CboDivision.SelectedValue = -9999L) Then
                .currWhere = "Divisions.DivisionID Is Not Null And TerminationStatus=0 And Courses.CourseID=" & cboCourse.SelectedValue
            ElseIf (cboCourse.SelectedValue <> -9999L And CboDivision.SelectedValue <> -9999L) Then
                ' With course 3 and division 7 the filter ends "Courses.CourseID=3 And
                ' Divisions.DivisionID=7"; only this branch drops the non-null division test,
                ' since a matching division id is already required.
                .currWhere = "TerminationStatus=0 And Courses.CourseID=" & cboCourse.SelectedValue & " And Divisions.DivisionID=" & CboDivision.SelectedValue
            End If
            .currFormHW(360, 350)
            .currCapName1 = "Admno"
            .currCapName2 = "Name"
            .currCapName3 = "Division"
            ' Only the first three widths are non-zero, matching currCols = 3 and the three
            ' captions.
            .currColWidth(2.8, 11, 2.8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 3
            .ShowDialog()
        End With
    End Sub

    Public Function getCoursePartId(ByVal cn As OleDb.OleDbConnection, ByVal CourseId As Long, ByVal PartId As Long) As Long
        Dim sql As String
        Dim cmd As OleDb.OleDbCommand
        ' The ids are joined into the SQL text, so the lookup returns the CoursePartId for that
        ' course and part pair.
        sql = "Select CoursePartId From USACoursePart  WHERE CourseId=" & CourseId & " And PartId =" & PartId
        cmd = New OleDb.OleDbCommand(sql, cn)
        ' ExecuteScalar runs twice, once for the DBNull test and again for the value, so the query
        ' hits the database twice.
        If Not IsDBNull(cmd.ExecuteScalar) Then
            getCoursePartId = cmd.ExecuteScalar
        Else
            getCoursePartId = -1
        End If

    End Function
    Public Function getCoursePartId1(ByVal cn As OleDb.OleDbConnection, ByVal CourseId As Long, ByVal PartId As Long) As Long
        Dim sql As String
        Dim cmd As OleDb.OleDbCommand

        ' Unlike getCoursePartId, the CourseId argument is not used; the part is found through the
        ' student chosen in cboStudent, and only parts where that student has trial mark entries
        ' are returned.
        sql = "Select DISTINCT USACoursePart.CoursePartId" & vbCrLf & _
            "FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN ((Students INNER JOIN USACoursePart ON Students.CourseID = USACoursePart.CourseId) INNER JOIN USATrialMarkEntryDet ON Students.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND (Courses.CourseId = USACoursePart.CourseId) AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf & _
            "WHERE Students.AdmissionNo=" & cboStudent.SelectedValue & _
            " AND USACoursePart.PartId=" & PartId
        cmd = New OleDb.OleDbCommand(sql, cn)
        ' A DBNull result maps to -1, and otherwise the first CoursePartId returned is used even
        ' when DISTINCT gives more than one row.
        If Not IsDBNull(cmd.ExecuteScalar) Then
            getCoursePartId1 = cmd.ExecuteScalar
        Else
            getCoursePartId1 = -1
        End If

    End Function

End Class
