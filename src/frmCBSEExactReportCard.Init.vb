' Prepares the report-card form and tracks which students are chosen. Startup runs init, then
' initForm, then refreshForm, which fills the course and division lists, builds the print-choice
' table, clears the selection and reads the promotion minimum, absent character and customer id.
' Division and term lists depend on the course already selected, and a course value of -99999
' leaves them empty. The student picker dialog takes strSelStudCont as the current selection, and
' loadStudents turns the returned comma-separated ids into the text shown in txtStudent.
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Printing
Imports System.Drawing.Imaging

Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

#Region "Init"

    Private Sub init()
        initForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
        refreshForm()

        ' Both graph tables are created new on every init, so earlier rows are dropped, and their
        ' four untyped columns hold text values.
        getDtGraphTerm1()
        getDtGraphTerm2()
    End Sub

    Private Sub refreshForm()
        ' The combos are filled first, because fillDivision reads the course that fillCourse has
        ' just loaded.
        initCombo()
        schoolMinPer = getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing)

        filldtPrint()
        clearStdents()
        pgbTermRC.Minimum = 0
        pgbTermRC.Maximum = 100
        trackBar.Minimum = 10
        trackBar.Maximum = 100
        getFormValues()
        abValue = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        cboCourse.Select()
        ' With the bar at 40 this shows "Reduced to 40% of normal size", and the bar's range is 10
        ' to 100.
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
        ' The progress bar stays hidden and its label empty until a run uses them.
        pgbTermRC.Visible = False
        lblProgressPercentage.Text = ""
        orgId = getParams("CUSTOMERID", conReg, Nothing)

    End Sub

    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelStudCont = ""
    End Sub

    Private Sub initCombo()
        fillCourse()
        fillDivision()
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' With course -99999, the always-false 1=2 condition lists no divisions.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
    End Sub

    Private Sub filldtPrint()
        ' The column check means a repeated refresh keeps the three rows (1 All, 2 First, 3
        ' Second) without adding them again.
        If dtPrint.Columns.Count = 0 Then
            dtPrint.Columns.Add("Id")
            dtPrint.Columns.Add("Field")

            dtPrint.Rows.Add()
            dtPrint.Rows(0).Item("Id") = 1
            dtPrint.Rows(0).Item("Field") = "All"
            dtPrint.Rows.Add()
            dtPrint.Rows(1).Item("Id") = 2
            dtPrint.Rows(1).Item("Field") = "First"
            dtPrint.Rows.Add()
            dtPrint.Rows(2).Item("Id") = 3
            dtPrint.Rows(2).Item("Field") = "Second"
        End If
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        ' The term list is filled and enabled only when a course is chosen and confirmCourse9Or10
        ' holds. Both other paths bind an empty list and disable it.
        If cboCourse.SelectedValue <> -99999 Then
            If confirmCourse9Or10 Then
                ' DISTINCT keeps one entry per term, since many subject assessment trials under
                ' the course's parts share a term.
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboTerm.Enabled = True
                Exit Sub
            Else
                ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboTerm.Enabled = False
                Exit Sub
            End If
        End If
        ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        cboTerm.Enabled = False
    End Sub

    Private Sub getDtGraphTerm1()
        dtGraphTerm1 = New DataTable
        dtGraphTerm1.Columns.Add("SubjectName")
        dtGraphTerm1.Columns.Add("MarkInPer")
        dtGraphTerm1.Columns.Add("MaxPer")
        dtGraphTerm1.Columns.Add("AvgPer")
    End Sub

    Private Sub getDtGraphTerm2()
        dtGraphTerm2 = New DataTable
        dtGraphTerm2.Columns.Add("SubjectName")
        dtGraphTerm2.Columns.Add("MarkInPer")
        dtGraphTerm2.Columns.Add("MaxPer")
        dtGraphTerm2.Columns.Add("AvgPer")
    End Sub

#End Region

#Region "Springs"

    Private Sub showStudents()
        With frmSelectPanel1
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 105
            .currTop = Me.Location.Y + 140
            .currConn = conSchool
            ' Course only filters by course, and course plus division filters by division. A
            ' division without a course, or nothing at all, falls to 1=2, so no students are
            ' offered.
            If cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue = -99999 Then
                .currWhere = "Students.CourseID=" & cboCourse.SelectedValue
            ElseIf cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue <> -99999 Then
                .currWhere = "Students.DivisionID=" & cboDivision.SelectedValue
            Else
                .currWhere = "1=2"
            End If
            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currCapName2 = "Admission No."
            .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            ' The current selection is passed in so the dialog can show the students already
            ' picked.
            .currCheck = strSelStudCont
            .currColNeeded = .currCapName3
            .ShowDialog()
        End With
    End Sub

    Private Sub loadStudents(studId As String)
        ' For example, "101,102,107" splits into three ids and shows "3 Students Selected".
        Dim arrStudId As Array = Split(studId, ",")
        If arrStudId.Length = 1 Then
            ' A single id is looked up only while a selection exists. Otherwise the box is
            ' cleared.
            If strSelStudCont <> String.Empty Then
                'get the student Name from students table where adm no is studId
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= ?"
                cmd = New OleDbCommand(strQry, conSchool)
                cmd.Parameters.AddWithValue("?", studId)
                ' The admission number is sent as a parameter rather than joined into the SQL
                ' text.
                txtStudent.Text = CStr(cmd.ExecuteScalar())
            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = arrStudId.Length & " Students Selected"
        End If
    End Sub
#End Region

End Class
