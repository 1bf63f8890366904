' Sets up the course-subject-tool form: a grid of 25 blank, gray rows for assessment tools, a
' second grid bound to the tool list, and a chain of combo boxes (section, course, part, subject,
' plus assessment, term and trial). Each combo is loaded through ucboFillBySort from a table
' expression, and the expressions ending in "1=2" return no rows, leaving a combo empty.
' fillCourse, fillPart and fillSubject narrow each list by the value chosen in the combo before
' it, so they must run in section, course, part, subject order. fillCombo loads the sections and
' then leaves the dependent combos empty. The grid's gray rows use the shared gInactiveRowColor,
' which initForm sets.
Partial Public Class frmCourseSubjectTool
    Inherits System.Windows.Forms.Form
    Implements IObserver

    Private Sub init()
        initForm()
    End Sub

    Private Sub initForm()
        ' Set before refreshForm so that any later row painting reads this light gray.
        gInactiveRowColor = Color.FromArgb(235, 235, 235)

        Call showTitleIcon(Me)
        Me.refreshForm()
    End Sub

    Private Sub initGrid()
        ' The grid stays disabled until something re-enables it, so the blank rows cannot be
        ' edited.
        dgvCourseSubjectTool.Enabled = False
        dgvCourseSubjectTool.Rows.Clear()
        dgvCourseSubjectTool.Columns.Clear()

        ' Seven headers; columns 0, 2 and 6 carry ids and a flag rather than display text.
        uDgdfillHeader(dgvCourseSubjectTool, New String() {"CourseSubjectTrialToolId", "Sl.No.", "ToolId", "Assessment Tool", "Max. Mark", "Tool Order", "ExistTool"})
        ' One weight per header in the same order; the zero weights go to the id and flag columns,
        ' and Assessment Tool gets three times the share of Max. Mark.
        uDgdSetColumnWidthAuto(dgvCourseSubjectTool, New Double() {0, 0.5, 0, 3, 1, 1, 0})
        udgdColumnAlign(dgvCourseSubjectTool, DataGridViewContentAlignment.MiddleLeft, New Integer() {1, 3, 4, 5})
        ' All seven indices are listed, so no column can be sorted.
        uDgdColumnNotSortable(dgvCourseSubjectTool, New Integer() {0, 1, 2, 3, 4, 5, 6})

        ' Adds a fixed 25 empty rows rather than sizing the grid to any data.
        dgvCourseSubjectTool.Rows.Add(25)

        'makes the grid gray even when disabled
        dgvCourseSubjectTool.GridColor = Color.Gray


        dgvCourseSubjectTool.RowHeadersVisible = False ' bcoz, not in use

        For Each r As DataGridViewRow In dgvCourseSubjectTool.Rows
            ' Each of the 25 rows starts out with the inactive color.
            r.DefaultCellStyle.BackColor = gInactiveRowColor
        Next

        'unselect all the cells
        dgvCourseSubjectTool.ClearSelection()
    End Sub

    Private Sub filldgvTool()
        dt = New DataTable
        strQry = "SELECT ToolId,ToolName FROM USAToolMaster order by ToolName"
        ' The result replaces the DataTable made just above, and its rows come back sorted by
        ' ToolName.
        dt = getDataTable(strQry, conSchool, Nothing)
        dgvTool.DataSource = dt


    End Sub
    Private Sub fillCombo()
        cboSection.DataSource = Nothing
        ' Only sections are filled with real rows here, sorted ascending by SlOrder.
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        ' Runs only after the section combo is filled, so each dependent combo starts empty.
        fillEmptyPart()
        fillSubject()
        fillEmptyAssessment()
        fillEmptyTerm()
        fillEmptyTrial()

    End Sub
    Private Sub fillEmptyPart()
        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "Description", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub fillEmptySubject()
        cboSubject.DataSource = Nothing
        ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", _
                          cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub fillEmptyAssessment()
        cboAssessment.DataSource = Nothing
        ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentName", "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub fillEmptyTerm()
        cboTerm.DataSource = Nothing
        ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        Exit Sub
    End Sub
    Private Sub fillEmptyTrial()
        cboTrial.DataSource = Nothing
        ucboFillBySort("TrialId", "TrialName", "USATrialMaster where 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "TrialName", Nothing)
        Exit Sub
    End Sub
    Private Sub fillCourse()
        ' Any other selected value is used directly as the SectionID filter.
        If cboSection.SelectedValue = -99999L Then
            ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Courses come back in CourseOrder for the chosen section.
            ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        End If
    End Sub
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        ' Any other selected value is used as the CourseID filter for parts.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("USACoursePart.CoursePartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId  where 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            ' The Tag is set only in this branch, and here the subject combo is not reloaded.
            cboPart.Tag = -1L
        Else
            ucboFillBySort("USACoursePart.CoursePartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId  where CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            ' Subjects reload from whatever part is selected once the part list has been rebuilt.
            Call fillSubject()
        End If
    End Sub


    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        ' The filled branch binds CourseSubjectId as its value, while this empty branch names
        ' SubjectId.
        If cboPart.SelectedValue = -99999L Then
            ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", _
                          cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Subjects for the selected CoursePartId, sorted ascending by their SlOrder in the
            ' course.
            ucboFillBySort("USACourseSubject.CourseSubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId where USACourseSubject.CoursePartId=" & cboPart.SelectedValue, _
              cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        End If
    End Sub

End Class
