' Windows Forms screen that lets a user pick a course and, optionally, a division, a course
' subject and an option subject, then queries the school database and shows students' option
' choices in a local RDLC report. On load, init fills the course combo and starts the three
' dependent combos with no database rows. Changing the course or the course subject refills the
' combos below it. The View button checks that a course is chosen, then builds one of two SQL
' queries depending on whether an option subject is selected. Selection changes made by the user
' hide the viewer, so an old report is not left beside changed filters.
#Region "Option Statements"
Option Explicit On
Option Infer Off
#End Region

Public Class frmStudentOptionsRpt

#Region "Declarations"

    Dim dt As New DataTable
    Private openingId As Long
    ''' <summary>
    ''' Folder holding the report definition, set in the Load handler and joined with the file name
    ''' in viewReport.
    ''' </summary>
    Private reportPath As String

#End Region

#Region "Procedures"


    ''' <summary>
    ''' Form-level setup runs first, then refreshForm puts the combos and viewer into their starting
    ''' state.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    ''' <summary>
    ''' Shared by form load and the Refresh button: rebuilds every combo, hides the report viewer
    ''' and restores the default caption of the option label.
    ''' </summary>
    Private Sub refreshForm()
        openingId = -1
        initCombo("")
        rvStudentOptions.Visible = False
        labelOption.Text = "Option"
    End Sub

    ''' <summary>
    ''' Returns True unless the course combo holds -99999, in which case it focuses that combo,
    ''' shows a prompt and returns False so that btnView_Click skips viewReport.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgI("Select Course")
            isValidView = False
            Exit Function
        End If
        Return True
    End Function

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Courses are loaded sorted by CourseOrder. The other three queries carry "1=2", which matches
    ''' no row, so those combos hold no database rows until a course is picked. Each DataSource is
    ''' set to Nothing before its fill so the old binding is dropped first.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")

        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")

        CboDivision.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")

        cboOptional.DataSource = Nothing
        ucboFillBySort("USAStudentOptions.CourseSubjectId", "USASubjectMaster.SubjectName", " (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId WHERE 1=2", cboOptional, conSchool, False, False, True, False, False, 2, "Asc")

        cboOption.DataSource = Nothing
        ucboFillBySort("USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId WHERE 1=2", cboOption, conSchool, False, False, True, False, False, 2, "Asc")

    End Sub

    Private Sub viewReport()

        Dim datasource As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim dt As New DataTable
        Dim strcondition, strDivision, strOptional, option1, StrLabel As String
        option1 = ""
        StrLabel = ""
        strOptional = ""

        ' A value of -9999 in a filter combo means that filter is not applied. With a specific
        ' option subject chosen, one flat query is built; otherwise the two-part query in the Else
        ' branch is used.
        If cboOption.SelectedValue <> -9999 Then
            ' Each row is one USAStudentOptions record of a student whose course part belongs to
            ' the chosen course, with both the course subject's name and the chosen option's name.
            ' The WHERE clause opens three parentheses and closes two, leaving one open so more
            ' AND filters can be appended.
            strcondition = "SELECT Students.ClassNo, Students.Name, Students.AdmissionNo, Divisions.Description, USASubjectMaster.SubjectName AS OptionalSubject, " &
                      " USASubjectMaster_1.SubjectName AS OptionSubject,Divisions.SlOrder " &
                      "FROM USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (((Students LEFT JOIN Divisions ON Students.DivisionId = Divisions.DivisionId) INNER JOIN USAStudentOptions ON Students.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN USASubjectMaster AS USASubjectMaster_1 ON USAStudentOptions.SubjectId = USASubjectMaster_1.SubjectId) ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " &
" WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")"

            ' The report's first parameter shows either the chosen division's text with the label
            ' "Division", or the course's text with the label "Course" when no division is chosen.
            If CboDivision.SelectedValue <> -9999 Then
                strcondition = strcondition + " AND ((Students.DivisionId)=" & CboDivision.SelectedValue & ")"
                strDivision = CboDivision.Text
                StrLabel = "Division"
            Else
                strDivision = cboCourse.Text
                StrLabel = "Course"
            End If

            ' strOptional stays empty when no course subject is chosen, so the report parameter is
            ' then an empty string.
            If cboOptional.SelectedValue <> -9999 Then
                strcondition = strcondition + " AND ((USAStudentOptions.CourseSubjectId)=" & cboOptional.SelectedValue & ")"
                strOptional = cboOptional.Text
            End If
            If cboOption.SelectedValue <> -9999 Then
                strcondition = strcondition + " AND ((USAStudentOptions.SubjectId)=" & cboOption.SelectedValue & ")"
                option1 = cboOption.Text
            End If
            ' The leading ")" closes the parenthesis left open in the WHERE clause; dropping it
            ' would make the SQL invalid.
            strcondition = strcondition & ") ORDER BY Divisions.SlOrder,Students.ClassNo, Students.Name"
        Else
            ' Starts as a single space, and each chosen filter appends " AND ...". The string can
            ' therefore be placed directly after the fixed conditions of both subqueries, applying
            ' the same division and course-subject filter to each.
            Dim appendCondition As String = " "
            If CboDivision.SelectedValue <> -9999 Then
                appendCondition = appendCondition + " AND Students.DivisionId =" & CboDivision.SelectedValue
                strDivision = CboDivision.Text
                StrLabel = "Division"
            Else
                strDivision = cboCourse.Text
                StrLabel = "Course"
            End If
            If cboOptional.SelectedValue <> -9999 Then
                appendCondition = appendCondition + " AND USACourseSubject.CourseSubjectId =" & cboOptional.SelectedValue
                strOptional = cboOptional.Text
            End If

            ' Subquery A pairs each student of the course with each course subject whose subject
            ' status is 'O' and that has at least one option record. DISTINCT and GROUP BY
            ' collapse the repeats caused by joining on CourseSubjectId alone. Subquery B gives
            ' each student's chosen option per course subject. The LEFT JOIN on AdmissionNo and
            ' CourseSubjectId keeps students who made no choice, with an empty OptionSubject.
            strcondition = "SELECT A.ClassNo, A.Name, A.AdmissionNo, A.Description,A.SlOrder,A.CourseSubjectId,A.OptionalSubject,B.OptionSubject FROM(
SELECT DISTINCT Students.ClassNo, Students.Name, Students.AdmissionNo, Divisions.Description,Divisions.SlOrder,USACourseSubject.CourseSubjectId
,USASubjectMaster.SubjectName AS OptionalSubject 
FROM ((((USACoursePart
INNER JOIN USACourseSubject ON USACoursePart.CoursePartId=USACourseSubject.CoursePartId )
INNER JOIN Students ON students.CourseID=USACoursePart.CourseId )
LEFT JOIN Divisions ON Students.DivisionID=Divisions.DivisionID )
INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId=USAStudentOptions.CourseSubjectId 
WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USASubjectMaster.SubjectStatus='O' " & appendCondition & "

GROUP BY Students.ClassNo, Students.Name, Students.AdmissionNo, Divisions.Description,Divisions.SlOrder,USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName)A
LEFT JOIN
(SELECT USAStudentOptions.AdmissionNo,USAStudentOptions.CourseSubjectId,optionSubject.SubjectName AS OptionSubject 
 FROM (((((USAStudentOptions 
INNER JOIN USACourseSubject  ON USAStudentOptions.CourseSubjectId=USACourseSubject.CourseSubjectId)
INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
INNER JOIN USASubjectMaster optionSubject ON USAStudentOptions.SubjectId=optionSubject.SubjectId)
INNER JOIN Students ON USAStudentOptions.AdmissionNo=Students.AdmissionNo )
LEFT JOIN Divisions ON Students.DivisionID=Divisions.DivisionID 
WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & appendCondition & "
)B ON A.AdmissionNo =B.AdmissionNo AND A.CourseSubjectId=B.CourseSubjectId
ORDER BY A.SlOrder,A.ClassNo, A.Name"
        End If

        ' The result goes into the local dt declared in this method, not the form-level field.
        dt = getDataTable(strcondition)

        ' With no rows, only an error message is shown and the viewer is not reloaded.
        If dt.Rows.Count > 0 Then

            ' The name must match the dataset name inside the RDLC file, or the report cannot bind
            ' its data.
            datasource.Name = "dsStudentOptionsRpt"
            datasource.Value = dt

            ' Existing sources are cleared before adding, so repeated views do not stack data
            ' sources.
            rvStudentOptions.LocalReport.DataSources.Clear()
            rvStudentOptions.LocalReport.ReportPath = reportPath & "rdlcStudentOptions.rdlc"
            rvStudentOptions.LocalReport.DataSources.Add(datasource)

            Dim Company As String = "Report"

            ' The names passed here must match parameters declared in the report definition.
            ' strCompany is always the fixed text "Report".
            Dim newRptParaCompany As New Microsoft.Reporting.WinForms.ReportParameter("strCompany", Company)
            Dim newRptParaDivision As New Microsoft.Reporting.WinForms.ReportParameter("strparameter1", strDivision)
            Dim newRptParaOptional As New Microsoft.Reporting.WinForms.ReportParameter("strparameter2", strOptional)
            Dim newRptParaoption As New Microsoft.Reporting.WinForms.ReportParameter("StrOption", option1)
            Dim newRptParaLabel As New Microsoft.Reporting.WinForms.ReportParameter("strLabel", StrLabel)

            rvStudentOptions.LocalReport.SetParameters(New Microsoft.Reporting.WinForms.ReportParameter() {newRptParaCompany, newRptParaDivision, newRptParaOptional, newRptParaoption, newRptParaLabel})
            ' RefreshReport renders with the new data and parameters, and only then is the viewer
            ' shown.
            rvStudentOptions.RefreshReport()
            rvStudentOptions.Visible = True
        Else
            uMsgE("No Data for Specified Condition")
        End If

    End Sub

#End Region

#Region "Buttons"
    ''' <summary>
    ''' Reset follows the same path as form load. The cursor is restored in both the success and
    ''' error paths.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' reportPath is assigned after init, which is fine because it is read only when View is
    ''' clicked.
    ''' </summary>
    Private Sub frmStudentOptionsRpt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            init()
            reportPath = Application.StartupPath & "\\" & "Rdlc\\\\RALLEREL\\"
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Repopulates the division, course-subject and option combos for the newly chosen course and
    ''' hides any shown report.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Checking the active control limits the refill to changes made while the course combo
            ' has focus. Events raised while other code rebinds the combo are ignored.
            If IsNothing(Me.ActiveControl) Then Exit Sub

            If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then

                ' Dependent combos are unbound before refilling, so no choice from the previous
                ' course remains selectable.
                CboDivision.DataSource = Nothing
                cboOptional.DataSource = Nothing
                cboOption.DataSource = Nothing
                labelOption.Text = "Option"

                rvStudentOptions.Visible = False

                ' For a real course, divisions come from that course and the two subject lists
                ' from its option records. For -99999, the "1=2" queries leave them with no
                ' database rows.
                If cboCourse.SelectedValue <> -99999 Then
                    ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, CboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder")
                    ' DISTINCT is needed because many students can hold option records for the
                    ' same course subject.
                    ucboFillBySort("DISTINCT USAStudentOptions.CourseSubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboOptional, conSchool, True, False, False, False, False, 2, "Asc")
                    ucboFillBySort("DISTINCT USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", "(USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboOption, conSchool, True, False, False, False, False, 2, "Asc")
                Else
                    ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")

                    ucboFillBySort("USAStudentOptions.CourseSubjectId", "USASubjectMaster.SubjectName", " (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId WHERE 1=2", cboOptional, conSchool, False, False, True, False, False, 2, "Asc")

                    ucboFillBySort("USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId WHERE 1=2", cboOption, conSchool, False, False, True, False, False, 2, "Asc")
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Narrows the option combo to the chosen course subject and shows that subject's name in the
    ''' option label.
    ''' </summary>
    Private Sub cboOptional_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOptional.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboOptional" Then

                cboOption.DataSource = Nothing

                rvStudentOptions.Visible = False

                ' Three cases. A specific course subject lists its options, for example labelling
                ' "Science Option" when "Science" is chosen. -9999 lists every option in the
                ' course. Any other value leaves the combo with no database rows.
                If cboOptional.SelectedValue <> -9999 And cboOptional.SelectedValue <> Nothing Then
                    ucboFillBySort("DISTINCT USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", "(USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId WHERE  USACourseSubject.CourseSubjectId=" & cboOptional.SelectedValue, cboOption, conSchool, True, False, False, False, False, 2, "Asc")
                    labelOption.Text = cboOptional.Text & " Option"

                ElseIf cboOptional.SelectedValue = -9999 Then
                    ucboFillBySort("DISTINCT USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", "(USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboOption, conSchool, True, False, False, False, False, 2, "Asc")

                    labelOption.Text = "Option"
                Else
                    ucboFillBySort("USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId WHERE 1=2", cboOption, conSchool, False, False, True, False, False, 2, "Asc")

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The report is built only when validation passes, and any exception is reported through
    ''' errorTrap.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                viewReport()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reset the cursor after Close so an error raised while closing does not leave the wait cursor
    ''' showing.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#Region "KeyDown"

    ''' <summary>
    ''' Enter (key value 13) moves focus through course, division, course subject and option, then
    ''' to the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = 13 Then
            CboDivision.Focus()
        End If
    End Sub

    Private Sub CboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivision.KeyDown
        If e.KeyValue = 13 Then
            cboOptional.Focus()
        End If
    End Sub

    Private Sub cboOptional_KeyDown(sender As Object, e As KeyEventArgs) Handles cboOptional.KeyDown
        If e.KeyValue = 13 Then
            cboOption.Focus()
        End If
    End Sub

    Private Sub cboOption_KeyDown(sender As Object, e As KeyEventArgs) Handles cboOption.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' A division change made while the division combo has focus hides the report, since the shown
    ''' data no longer matches the filter.
    ''' </summary>
    Private Sub CboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivision.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "CboDivision" Then
                rvStudentOptions.Visible = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same hiding rule for the option combo. Unlike the course and course-subject combos, no other
    ''' combo is refilled here.
    ''' </summary>
    Private Sub cboOption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOption.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboOption" Then
                rvStudentOptions.Visible = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
