''' <summary>
''' Shows which users are allotted which sub-subjects, filtered through five cascading combos:
''' course, division, subject, sub-subject and user, where the value -9999 stands for choosing every
''' entry. Changing an upper combo refills the combos below it, because each fill query reads the
''' current upper selections. The subject fill rewrites the class-level course part id and subject
''' tables that the sub-subject fill and the report read later, so it must run before them. Viewing
''' builds a WHERE clause from every selection, queries the school connection, adds user names from
''' conReg and hands the table to the report viewer.
''' </summary>
Public Class frmUserwiseSubSubjectAllotmentReport
    ''' <summary>
    ''' Set by getCoursePartId for the selected course, and 0 when no part row is found; only
    ''' fillSubject's specific-course branch filters by it.
    ''' </summary>
    Private CoursePartID As Integer = 0
    ''' <summary>
    ''' dtSubjects holds raw subject rows only when course and division are both -9999, and in every
    ''' other branch it is left as a new empty table. dtCourseSubjectId is the distinct
    ''' SubjectId/SubjectName list bound to cboSubject in that same case.
    ''' </summary>
    Private dtSubjects, dtCourseSubjectId As DataTable
    ''' <summary>
    ''' Report data filled by viewReport and passed to the viewer; fillUser declares a local dt of
    ''' its own and does not touch this one.
    ''' </summary>
    Private dt As DataTable
    ''' <summary>
    ''' Runs once from the Load handler, setting the title and icon before any combo is filled.
    ''' </summary>
    Private Sub init()
        Call mdlForm.showTitleIcon(Me)
        Call initForm()
    End Sub
    Private Sub initForm()
        refreshForm()
        cboCourse.Select()
    End Sub
    Private Sub refreshForm()
        ' Refills every combo from its default selection and hides the viewer, so a report for the
        ' old selections is not left on screen.
        initCombo()
        rvSubSubjectAllotment.Visible = False
        cboCourse.Focus()
    End Sub
    ''' <summary>
    ''' Order matters. fillDivision reads cboCourse, and fillSubject reads course and division and
    ''' resets dtSubjects. fillSubSubject reads the subject and dtSubjects, and fillUser reads
    ''' course and division.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillSubject()
        fillSubSubject()
        fillUser()
    End Sub
    Private Sub fillCourse()
        ' Unbinding first lets the helper rebind the combo from scratch.
        cboCourse.DataSource = Nothing
        ' Courses are listed ascending by CourseOrder through the shared fill helper.
        Call mdlCombo.ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' With every course chosen, the divisions of all courses are listed, joined to Courses so
        ' they can be ordered by CourseOrder. Otherwise only the selected course's divisions are
        ' listed, ordered by their own SlOrder.
        If cboCourse.SelectedValue = -9999 Then
            Call mdlCombo.ucboFillBySort("Divisions.DivisionID", "Divisions.Description", "Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)", cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
        Else
            ' The course value is concatenated into the table text, so course 3 gives "Divisions
            ' WHERE CourseID=3".
            Call mdlCombo.ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        ' Refreshes CoursePartID before branching; only the specific-course branch below reads it.
        getCoursePartId()
        ' Resetting here means dtSubjects holds rows only after the all-course, all-division
        ' branch.
        dtSubjects = New DataTable
        If cboCourse.SelectedValue = -9999 Then
            If cboDivision.SelectedValue = -9999 Then
                ' All courses and divisions: every subject that has sub-subject trial rows, one
                ' row per CourseSubjectId, so a subject used by several course parts appears more
                ' than once.
                Dim strSQL As String = "SELECT DISTINCT USACourseSubSubjectTrial.CourseSubjectId, USASubjectMaster.SubjectName, USACourseSubject.SubjectId, USACoursePart.CourseId, USACourseSubject.SlOrder
                                    FROM USACoursePart INNER JOIN (USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                    ORDER BY USACourseSubject.SlOrder"
                dtSubjects = getDataTable(strSQL, conSchool, Nothing)
                If dtSubjects.Rows.Count > 0 Then
                    ' Collapses the rows to one per subject. In this mode cboSubject's value is a
                    ' SubjectId rather than a CourseSubjectId, which is why fillSubSubject and
                    ' viewReport map it back through dtSubjects.
                    dtCourseSubjectId = dtSubjects.DefaultView().ToTable(True, "SubjectId", "SubjectName")
                    Dim count As Integer = dtCourseSubjectId.Rows.Count
                    ' Appends an "All" row carrying -9999. The ascending sort then puts it ahead
                    ' of any larger SubjectId, so ids 4 and 7 end up ordered -9999, 4, 7.
                    dtCourseSubjectId.Rows.Add()
                    dtCourseSubjectId.Rows(count).Item("SubjectId") = -9999
                    dtCourseSubjectId.Rows(count).Item("SubjectName") = "All"
                    dtCourseSubjectId.DefaultView.Sort = "SubjectId ASC"
                    ' ToTable copies the sorted view into a new table, so the combo binds in
                    ' sorted order.
                    dtCourseSubjectId = dtCourseSubjectId.DefaultView.ToTable()
                    If dtCourseSubjectId.Rows.Count > 0 Then
                        cboSubject.DataSource = dtCourseSubjectId
                        cboSubject.DisplayMember = "SubjectName"
                        cboSubject.ValueMember = "SubjectId"
                    End If
                Else
                    ' With no rows, a query that can never match ("1=2") leaves the combo bound
                    ' but without subject entries.
                    Call mdlCombo.ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
                End If
            Else
                ' Specific division under all courses: subjects reachable from that division's
                ' course through course part and course subject. They are valued by
                ' CourseSubjectId and ordered by course subject SlOrder.
                Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.CourseSubjectId", "USASubjectMaster.SubjectName", " (Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN (USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON Courses.CourseId = USACoursePart.CourseId
                                    WHERE (((Divisions.DivisionID)=" & cboDivision.SelectedValue & "))", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
            End If
        Else
            ' Specific course: subjects of the part held in CoursePartID that have sub-subject
            ' trial rows, reached through the assessment and trial tables. Subjects whose status
            ' is 'O' are excluded, and entries are valued by CourseSubjectId.
            Call mdlCombo.ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                            WHERE (((USACourseSubject.[CoursePartId])=" & CoursePartID & ") AND ((USACourseSubject.[CourseSubjectId]) In (SELECT USACourseSubjectAssessment.CourseSubjectId
                            FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                            INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId)) AND ((USASubjectMaster.SubjectStatus)<>'O'))", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Sub-subjects are USASubjectMaster rows reached through USACourseSubSubjectTrial.SubjectId,
    ''' narrowed to the CourseSubjectIds that the subject selection implies.
    ''' </summary>
    Private Sub fillSubSubject()
        cboSubSubject.DataSource = Nothing
        cboSubSubject.Items.Clear()
        Dim cs As String = ""
        If cboSubject.SelectedValue = -9999 Then
            If cboCourse.SelectedValue = -9999 Then
                If cboDivision.SelectedValue = -9999 Then
                    ' Everything set to all: every distinct sub-subject, with no filter.
                    Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
                Else
                    ' getSubjectId leaves a comma list of cboSubject's ids in its Tag. An empty
                    ' Tag means the combo held nothing past its first item, and the "1=2" query
                    ' then gives an empty list instead of an IN with nothing inside.
                    Call getSubjectId()
                    If cboSubject.Tag = "" Then
                        Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId WHERE 1=2", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
                    Else
                        Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId WHERE (((USACourseSubSubjectTrial.CourseSubjectId) IN(" & cboSubject.Tag & ")))", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
                    End If
                End If
            Else
                ' Specific course with subject set to all: same Tag-based narrowing as the
                ' division branch above.
                Call getSubjectId()
                If cboSubject.Tag = "" Then
                    Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId WHERE 1=2", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
                Else
                    Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId WHERE (((USACourseSubSubjectTrial.CourseSubjectId) IN(" & cboSubject.Tag & ")))", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
                End If
            End If
        Else
            If cboCourse.SelectedValue = -9999 Then
                If cboDivision.SelectedValue = -9999 Then
                    ' In the all/all mode the subject value is a SubjectId, so it is expanded to
                    ' every CourseSubjectId sharing it in dtSubjects.
                    If dtSubjects.Rows.Count > 0 Then
                        Dim dr() As DataRow = dtSubjects.Select("SubjectId=" & cboSubject.SelectedValue)
                        If (dr.Length > 0) Then
                            Dim dt1 As DataTable = dr.CopyToDataTable()
                            ' Builds a plain comma list, so CourseSubjectIds 12 and 15 give cs =
                            ' "12,15". When no row matches, the combo stays cleared and unbound.
                            For i As Integer = 0 To dt1.Rows.Count - 1
                                If i = 0 Then
                                    cs = dt1.Rows(i).Item("CourseSubjectId")
                                Else
                                    cs = cs & "," & dt1.Rows(i).Item("CourseSubjectId")
                                End If
                            Next
                            Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId WHERE (((USACourseSubSubjectTrial.CourseSubjectId) IN(" & cs & ")))", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
                        End If
                    End If
                Else
                    ' Here the subject value is already a CourseSubjectId and filters directly.
                    Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
                End If
            Else
                Call mdlCombo.ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists users with rows in USAUserPowerSubSubject for the chosen course and division in the
    ''' part gcnstPart1Id. Their ids come from conSchool but their names from Users over conReg, so
    ''' the ids are first gathered into a text list.
    ''' </summary>
    Private Sub fillUser()
        cboUser.DataSource = Nothing
        Dim dt As DataTable
        ' Starting from "1=1" lets each condition be appended with " And". Course 3 and division 8
        ' give "1=1 And Divisions.CourseId=3 And Divisions.DivisionID=8 And USACoursePart.PartId="
        ' followed by gcnstPart1Id.
        Dim cs1 As String = "1=1"
        Dim vu As String = ""
        If cboCourse.SelectedValue <> -9999 Then cs1 = cs1 & " And Divisions.CourseId=" & cboCourse.SelectedValue
        If cboDivision.SelectedValue <> -9999 Then cs1 = cs1 & " And Divisions.DivisionID=" & cboDivision.SelectedValue
        cs1 = cs1 & " And USACoursePart.PartId=" & gcnstPart1Id

        ' DISTINCT returns each allotted user once, however many sub-subjects they hold.
        dt = getDataTable("SELECT DISTINCT USAUserPowerSubSubject.UserId
                   FROM Divisions INNER JOIN ((USACoursePart RIGHT JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId) ON Divisions.DivisionId = USAUserPowerSubSubject.DivisionId
                    WHERE " & cs1, conSchool, Nothing)
        If dt.Rows.Count <> 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                ' A comma goes only between entries, so ids 5, 9 and 11 give "5,9,11".
                vu &= dt.Rows(i)("UserId").ToString()
                vu &= If(i < dt.Rows.Count - 1, ",", String.Empty)
            Next
        End If
        ' An empty list switches to "1=2", so the IN clause is never built empty.
        If vu = "" Then
            Call mdlCombo.ucboFillBySort("UserID", "Name", "Users where 1=2", cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
        Else
            Call mdlCombo.ucboFillBySort("UserID", "Name", "Users where UserID IN(" & vu & ")", cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Looks up the course part row with part id 1 for the selected course and stores it in
    ''' CoursePartID.
    ''' </summary>
    Private Sub getCoursePartId()

        Dim strSQL As String
        Dim cmd As New OleDb.OleDbCommand

        CoursePartID = 0
        strSQL = "SELECT CoursePartId, PartName FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId
                WHERE CourseID=?" & " and USAPartMaster.PartId=1"
        cmd = New OleDb.OleDbCommand(strSQL, conSchool)
        ' OleDb binds "?" placeholders by position, so the parameter name is not used for
        ' matching.
        cmd.Parameters.AddWithValue("@CourseID", cboCourse.SelectedValue)
        ' ExecuteScalar returns the first column of the first row, which is the CoursePartId, or
        ' Nothing when the course has no such part; then the id stays 0.
        If Not cmd.ExecuteScalar Is Nothing Then
            CoursePartID = cmd.ExecuteScalar
        Else
            CoursePartID = 0
        End If

    End Sub
    ''' <summary>
    ''' Puts the selected division id in Tag. For -9999 it joins the "Id" column of every item from
    ''' index 1 on with ", ", skipping index 0, so items 4, 7 and 9 give "4, 7, 9". With one item or
    ''' none, Tag stays empty.
    ''' </summary>
    Private Sub getDivisionId()
        cboDivision.Tag = ""
        If cboDivision.SelectedValue = -9999 Then
            For i As Integer = 1 To cboDivision.Items.Count - 1
                If i = 1 Then
                    Dim row2 As DataRowView = cboDivision.Items(i)
                    cboDivision.Tag = row2("Id").ToString()
                Else
                    Dim row As DataRowView = cboDivision.Items(i)
                    cboDivision.Tag += ", " & row("Id").ToString()
                End If
            Next
        Else
            cboDivision.Tag = cboDivision.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for cboSubject. fillSubSubject and viewReport read the Tag right after calling
    ''' this.
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            For i As Integer = 1 To cboSubject.Items.Count - 1
                If i = 1 Then
                    Dim row2 As DataRowView = cboSubject.Items(i)
                    cboSubject.Tag = row2("Id").ToString()
                Else
                    Dim row As DataRowView = cboSubject.Items(i)
                    cboSubject.Tag += ", " & row("Id").ToString()
                End If
            Next
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for cboSubSubject; viewReport uses the result as the SubjectId filter.
    ''' </summary>
    Private Sub getSubSubjectId()
        cboSubSubject.Tag = ""
        If cboSubSubject.SelectedValue = -9999 Then
            For i As Integer = 1 To cboSubSubject.Items.Count - 1
                If i = 1 Then
                    Dim row2 As DataRowView = cboSubSubject.Items(i)
                    cboSubSubject.Tag = row2("Id").ToString()
                Else
                    Dim row As DataRowView = cboSubSubject.Items(i)
                    cboSubSubject.Tag += ", " & row("Id").ToString()
                End If
            Next
        Else
            cboSubSubject.Tag = cboSubSubject.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for cboUser; viewReport uses the result as the UserId filter.
    ''' </summary>
    Private Sub getUserId()
        cboUser.Tag = ""
        If cboUser.SelectedValue = -9999 Then
            For i As Integer = 1 To cboUser.Items.Count - 1
                If i = 1 Then
                    Dim row2 As DataRowView = cboUser.Items(i)
                    cboUser.Tag = row2("Id").ToString()
                Else
                    Dim row As DataRowView = cboUser.Items(i)
                    cboUser.Tag += ", " & row("Id").ToString()
                End If
            Next
        Else
            cboUser.Tag = cboUser.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Returns False after selecting cboCourse and showing a message when the course value equals
    ''' -99999; otherwise returns True.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            Call uMsgE("Select Course")
            Return False
        End If
        Return True
    End Function
    Private Sub viewReport()

        Dim strSQL As String = ""
        Dim conditionStr As String = "1=1"
        Dim vu As String = ""
        Dim uid As Integer
        Dim strSQL1 As String = "1=1"
        Dim dtUser As New DataTable
        ' Each get…Id call must run just before its Tag is read, because Tag holds whatever the
        ' last call wrote.
        getDivisionId()
        ' A specific division adds its id, so 5 gives " And ((USAUserPowerSubSubject.DivisionId)
        ' In (5))". With all divisions, a nonempty Tag adds every listed id, and an empty Tag adds
        ' no filter.
        If cboDivision.SelectedValue <> -9999 Then
            conditionStr = conditionStr & " And ((USAUserPowerSubSubject.DivisionId) In (" & cboDivision.SelectedValue & "))"
        ElseIf cboDivision.Tag <> "" Then
            conditionStr = conditionStr & " And ((USAUserPowerSubSubject.DivisionId) In (" & cboDivision.Tag & "))"
        End If
        getSubSubjectId()
        ' USAUserPowerSubSubject.SubjectId holds the sub-subject, so the sub-subject selection
        ' filters that column.
        If cboSubSubject.SelectedValue <> -9999 Then
            conditionStr = conditionStr & " AND ((USAUserPowerSubSubject.SubjectId) In (" & cboSubSubject.SelectedValue & "))"
        ElseIf cboSubSubject.Tag <> "" Then
            conditionStr = conditionStr & " AND ((USAUserPowerSubSubject.SubjectId) In (" & cboSubSubject.Tag & "))"
        End If
        getUserId()
        ' The user filter works the same way: one id, or the Tag list when all users are chosen.
        If cboUser.SelectedValue <> -9999 Then
            conditionStr = conditionStr & "AND ((USAUserPowerSubSubject.UserId) In (" & cboUser.SelectedValue & "))"
        ElseIf cboUser.Tag <> "" Then
            conditionStr = conditionStr & "AND ((USAUserPowerSubSubject.UserId) In (" & cboUser.Tag & "))"
        End If
        ' How the course subject is filtered depends on what cboSubject's value means: a SubjectId
        ' in the all-course, all-division mode, and a CourseSubjectId otherwise.
        If cboCourse.SelectedValue = -9999 Then
            If cboDivision.SelectedValue = -9999 Then
                If cboSubject.SelectedValue <> -9999 Then
                    ' Maps the SubjectId to its CourseSubjectIds from dtSubjects, so SubjectId 4
                    ' with rows 12 and 15 adds "In (12,15)". When the subject is -9999, vu stays
                    ' empty and no course subject filter is added.
                    Dim dr() As DataRow = dtSubjects.Select("SubjectId in(" & cboSubject.SelectedValue & ")")
                    If (dr.Length > 0) Then
                        Dim dt1 As DataTable = dr.CopyToDataTable()
                        For i As Integer = 0 To dt1.Rows.Count - 1
                            If i = 0 Then
                                vu = dt1.Rows(i).Item("CourseSubjectId")
                            Else
                                vu = vu & "," & dt1.Rows(i).Item("CourseSubjectId")
                            End If
                        Next
                    End If
                End If
                If vu <> "" Then
                    conditionStr = conditionStr & " AND ((USAUserPowerSubSubject.CourseSubjectId) In (" & vu & ")) "
                End If
            Else
                Call getSubjectId()
                If cboSubject.SelectedValue <> -9999 Then
                    conditionStr = conditionStr & "AND ((USAUserPowerSubSubject.CourseSubjectId) In (" & cboSubject.SelectedValue & ")) "
                ElseIf cboSubject.Tag <> "" Then
                    conditionStr = conditionStr & "AND ((USAUserPowerSubSubject.CourseSubjectId) In (" & cboSubject.Tag & ")) "
                End If
            End If
        Else
            Call getSubjectId()
            If cboSubject.SelectedValue <> -9999 Then
                conditionStr = conditionStr & "AND ((USAUserPowerSubSubject.CourseSubjectId) In (" & cboSubject.SelectedValue & ")) "
            ElseIf cboSubject.Tag <> "" Then
                conditionStr = conditionStr & "AND ((USAUserPowerSubSubject.CourseSubjectId) In (" & cboSubject.Tag & ")) "
            End If
        End If

        ' USASubjectMaster is joined twice. The alias USASubjectMaster_1 names the subject through
        ' USACourseSubject, and the plain table names the sub-subject through
        ' USAUserPowerSubSubject.SubjectId. Division and course order columns are returned for the
        ' report to use.
        strSQL = "SELECT USAUserPowerSubSubject.UserId, USAUserPowerSubSubject.DivisionId, Divisions.Description AS Division, Divisions.SlOrder AS DivOrder, USAUserPowerSubSubject.CourseSubjectId, USASubjectMaster_1.SubjectName AS SubjectName, USAUserPowerSubSubject.SubjectId, USASubjectMaster.SubjectName AS SubSubjectName, Courses.CourseOrder, USACourseSubject.SlOrder
                    FROM Courses INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USASubjectMaster AS USASubjectMaster_1 ON USACourseSubject.SubjectId = USASubjectMaster_1.SubjectId) INNER JOIN (Divisions INNER JOIN USAUserPowerSubSubject ON Divisions.DivisionId = USAUserPowerSubSubject.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId) ON USASubjectMaster.SubjectId = USAUserPowerSubSubject.SubjectId) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)
                    WHERE " & conditionStr
        dt = getDataTable(strSQL, conSchool, Nothing)
        If dt.Rows.Count <> 0 Then
            ' User names come from conReg, so a UserName column is added and filled by one lookup
            ' per row. A user missing there leaves the cell empty.
            dt.Columns.Add("UserName")
            Dim hshParam As Hashtable
            For i As Integer = 0 To dt.Rows.Count - 1
                uid = dt.Rows(i)("UserId")
                strSQL1 = "Users.UserID= " & uid
                dtUser = getDataTable("SELECT  Users.Name FROM Users where " & strSQL1, conReg, Nothing)
                If dtUser.Rows.Count <> 0 Then
                    dt.Rows(i)("UserName") = dtUser.Rows(0)(0)
                End If
            Next
            hshParam = New Hashtable
            ' Report parameters: the school name, made by joining its two global parts with a
            ' space, and its place.
            hshParam.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            hshParam.Add("StrPlace", gSchoolPlace)
            ' ViewRpt binds dt under the dataset name the rdlc file expects.
            ViewRpt(rvSubSubjectAllotment, dt, "dsSubSubjectAllotmentReport", "rdlcSubSubjectAllotmentReport.rdlc", hshParam)
            rvSubSubjectAllotment.Visible = True
        Else
            ' Hidden so an earlier report is not shown for a condition that now returns no rows.
            rvSubSubjectAllotment.Visible = False
            Call uMsgE("No Data For Specified Condition")
        End If

    End Sub
    ''' <summary>
    ''' Shows a wait cursor around init; on error the cursor is reset before errorTrap reports the
    ''' message.
    ''' </summary>
    Private Sub frmUserwiseSubSubjectAllotmentReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            Call init()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Refilling combos in code also raises SelectedIndexChanged. Reacting only when
            ' cboCourse holds focus stops a refill from setting off another refill chain.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        ' Refills every dependent combo in order and hides the now-outdated
                        ' report.
                        Call fillDivision()
                        Call fillSubject()
                        Call fillSubSubject()
                        Call fillUser()
                        rvSubSubjectAllotment.Visible = False
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    If cboDivision.SelectedValue <> Nothing Then
                        ' A division change refills subject, sub-subject and user, since each
                        ' reads the division.
                        Call fillSubject()
                        Call fillSubSubject()
                        Call fillUser()
                        cboDivision.Focus()
                    End If
                End If
            End If
            ' Hidden on every index change, whether it comes from the user or from a refill.
            rvSubSubjectAllotment.Visible = False
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        ' Only the sub-subject and user lists follow a subject change, and
                        ' fillUser itself reads only course and division.
                        Call fillSubSubject()
                        Call fillUser()
                        cboSubject.Focus()
                    End If
                End If
            End If
            rvSubSubjectAllotment.Visible = False
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubSubject" Then
                    If cboSubSubject.SelectedValue <> Nothing Then
                        ' No sub-subject-specific refill exists; fillUser rebuilds from course and
                        ' division again.
                        Call fillUser()
                        cboSubSubject.Focus()
                    End If
                End If
            End If
            rvSubSubjectAllotment.Visible = False
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboUser_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboUser.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboUser" Then
                    If cboUser.SelectedValue <> Nothing Then
                        ' User is the last combo, so there is nothing below it to refill.
                        cboUser.Focus()
                        rvSubSubjectAllotment.Visible = False
                    End If

                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' All filtering happens inside viewReport, and the wait cursor covers the queries and
            ' the per-row name lookups.
            viewReport()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            ' Rebuilds every combo from its default and hides the viewer.
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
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
    ''' Enter moves focus down the chain: course, division, subject, sub-subject, user, then the
    ''' View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboDivision.Focus()
        End If
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubSubject.Focus()
        End If
    End Sub

    Private Sub cboSubSubject_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboSubSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboUser.Focus()
        End If
    End Sub

    Private Sub cboUser_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboUser.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub
End Class
