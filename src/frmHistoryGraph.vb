Imports System.Data.OleDb
''' <summary>
''' History Graph (missing in the first commit; written from MainMenu.mnuHistoryGraph and the other
''' graph forms): one student's percentage in every assessment of every term, in term and
''' assessment order, shown through ViewRpt like the sibling graphs.
''' </summary>
Public Class frmHistoryGraph

    ''' <summary>
    ''' Runs once from the Load handler, putting the title icon in place before refreshForm binds
    ''' the combos.
    ''' </summary>
    Private Sub init()
        showTitleIcon(Me)
        refreshForm()
    End Sub

    ''' <summary>
    ''' Rebuilds the cascade from the top, course then division then students, and hides the report
    ''' until View is pressed again. Clearing DataSource first means any SelectedIndexChanged raised
    ''' while the list is emptied finds it Nothing and skips fillDivision, which is then called
    ''' explicitly below.
    ''' </summary>
    Private Sub refreshForm()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, _
                       True, False, False, "2", "Asc", "CourseOrder", Nothing)
        fillDivision()
        rvHistoryGraph.Visible = False
        cboCourse.Focus()
    End Sub

    ''' <summary>
    ''' The division filter is the selected course id passed through Val, so the SQL text holds only
    ''' a number. Refilling students at the end keeps the student list matched to the division now
    ''' shown.
    ''' </summary>
    Private Sub fillDivision()
        CboDivision.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & Val(cboCourse.SelectedValue), _
                       CboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        fillStudents()
    End Sub

    ''' <summary>
    ''' Only students of the chosen course and division with TerminationStatus 0 are listed; the
    ''' admission number is the value and the name is the text.
    ''' </summary>
    Private Sub fillStudents()
        cboStudent.DataSource = Nothing
        ucboFillBySort("AdmissionNo", "Name", "Students WHERE CourseID=" & Val(cboCourse.SelectedValue) & _
                       " AND DivisionID=" & Val(CboDivision.SelectedValue) & " AND TerminationStatus=0", _
                       cboStudent, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

    ''' <summary>
    ''' Checks course, division and student in that order and stops at the first failure, so one
    ''' click gives at most one message and focuses that combo. An id of zero or less counts as not
    ''' selected.
    ''' </summary>
    Private Function isValidView() As Boolean
        If Val(cboCourse.SelectedValue) <= 0 Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        ElseIf Val(CboDivision.SelectedValue) <= 0 Then
            CboDivision.Select()
            uMsgE("Select Division")
            Return False
        ElseIf Val(cboStudent.SelectedValue) <= 0 Then
            cboStudent.Select()
            uMsgE("Select Student")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Gives one row per term and assessment, in TermId order and then by the smallest TrialOrder
    ''' in the group. Rows with a null mark are left out of both sums, so MarkPer counts only the
    ''' maxima of subjects that were marked: marks 40 and 35 over maxima 50 and 50 give 75.00.
    ''' </summary>
    Private Sub viewGraph()
        ' MarkPer is the student's marks over the maxima of all subjects in one assessment of a term.
        Dim cmd As New OleDbCommand("SELECT USATermMaster.TermId, USATermMaster.TermName, USATrialMaster.TrialId, USATrialMaster.TrialName, " &
            "Sum(USATrialMarkEntryDet.Mark) AS totMark, Sum(USACourseSubjectTrial.MaxMark) AS MaxScore, " &
            "Round(Sum(USATrialMarkEntryDet.Mark)/Sum(USACourseSubjectTrial.MaxMark)*100,2) AS MarkPer, Min(USACourseSubjectTrial.TrialOrder) AS TrialOrder " &
            "FROM ((((USATrialMarkEntryDet INNER JOIN USATrialMarkEntry ON USATrialMarkEntryDet.TrialEntryId = USATrialMarkEntry.TrialEntryId) " &
            "INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) " &
            "INNER JOIN USATermMaster ON USACourseSubjectTrial.TermId = USATermMaster.TermId) " &
            "INNER JOIN USATrialMaster ON USACourseSubjectTrial.TrialId = USATrialMaster.TrialId) " &
            "WHERE USATrialMarkEntryDet.AdmissionNo = ? AND USATrialMarkEntryDet.Mark Is Not Null " &
            "GROUP BY USATermMaster.TermId, USATermMaster.TermName, USATrialMaster.TrialId, USATrialMaster.TrialName " &
            "ORDER BY USATermMaster.TermId, Min(USACourseSubjectTrial.TrialOrder)", conSchool)
        ' OleDb binds parameters by position, so this value fills the single ? in the WHERE clause
        ' whatever name it is given.
        cmd.Parameters.AddWithValue("@AdmissionNo", cboStudent.SelectedValue)
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter(cmd)
        da.Fill(dt)

        ' With no rows the viewer is hidden, so a previous student's graph does not stay on
        ' screen.
        If dt.Rows.Count > 0 Then
            Dim param As New Hashtable
            param.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            param.Add("StrPlace", gSchoolPlace)
            param.Add("StrCourse", cboCourse.Text)
            param.Add("StrDivision", CboDivision.Text)
            param.Add("strName", cboStudent.Text)
            ViewRpt(rvHistoryGraph, dt, "dsHistoryGraph", "rdlcHistoryGraph.rdlc", param)
            rvHistoryGraph.Visible = True
        Else
            rvHistoryGraph.Visible = False
            uMsgE("No Data For Specified Condition")
        End If
    End Sub

    ''' <summary>
    ''' A failure while loading is passed to errorTrap and not raised, so the form still opens.
    ''' </summary>
    Private Sub frmHistoryGraph_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        ' Skips the refill while refreshForm has the course list unbound.
        If cboCourse.DataSource IsNot Nothing Then fillDivision()
    End Sub

    Private Sub CboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivision.SelectedIndexChanged
        If CboDivision.DataSource IsNot Nothing Then fillStudents()
    End Sub

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            ' Validation runs first; any database or report error from viewGraph is passed to
            ' errorTrap.
            If isValidView() Then viewGraph()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' Refresh reruns the whole cascade and hides the graph without reopening the form.
        refreshForm()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
