' Lets the user pick a course and one of its divisions, then builds a yearly overall marks report
' for that division's students and shows it in a report viewer. Loading fills the course list and
' leaves the division list empty. Choosing a course refills the divisions, and the View button
' checks both picks before viewReport runs. viewReport reads one row per student, term and
' subject, makes three passes over that table to add subject, term and yearly totals with
' percentages and grades, and then binds the table to the local report. Changing the course or
' division hides the viewer, so an earlier report is not left on screen.
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WinForms

Public Class frmYearlyOverAllReport

    Dim reportPath As String
    Public Tot_MaxMark As Double = 0
    Public Final_MaxMark As Double = 0
    Public TotalMaxMark As Double = 0
    ''' <summary>
    ''' Runs once from Load: it sets the title icon first, then fills the lists and hides the
    ''' viewer.
    ''' </summary>
    Private Sub init()

        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()

        mdlForm.showTitleIcon(Me)

    End Sub

    ''' <summary>
    ''' Used both on first load and by the Refresh button. It rebuilds both lists, hides any report
    ''' and puts focus on the course list.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        Me.rvYearlyOverAll.Visible = False
        cboCourse.Focus()
    End Sub

    Private Sub initCombo()
        Call fillCourse()
        ' fillDivision reads cboCourse.SelectedValue, so the course list must be filled first.
        Call fillDivision()

    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        mdlCombo.ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

    End Sub

    Private Sub fillDivision()

        Me.cboDivision.DataSource = Nothing
        Me.cboDivision.Items.Clear()


        ' The form treats -99999 as "nothing selected". In that case the always-false filter WHERE
        ' 1=2 gives an empty list, so no division can be picked before a course.
        If cboCourse.SelectedValue = -99999L Then
            mdlCombo.ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ' The course ID is appended to the table argument as a filter, so only divisions of
            ' the chosen course are listed, sorted by SlOrder.
            mdlCombo.ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If


    End Sub


    ''' <summary>
    ''' Checks the course before the division and stops at the first missing pick, moving focus to
    ''' that combo. It returns True only when both are chosen.
    ''' </summary>
    Private Function isValidView()

        If cboCourse.SelectedValue = -99999L Then

            cboCourse.Select()
            mdlMsgBox.uMsgE("Select Course")
            Return False

        ElseIf cboDivision.SelectedValue = -99999L Then

            cboDivision.Select()
            mdlMsgBox.uMsgE("Select Division")
            Return False

        End If

        Return True

    End Function

    Private Sub viewReport()

        Dim dt As DataTable
        Dim htRptParams As New Hashtable
        Dim Term_Total As Double
        Dim Term_Perc, Final_Total, Total, Total_Per As Double
        Dim Term_Grade, Grade As String
        Dim dtSubjectGroup As New DataTable
        Dim dtTermGroup As New DataTable
        Dim dtAdmissionGroup As New DataTable
        Dim dtFiltered As New DataTable
        ' Returns one row per student, term and subject in the chosen division, limited to
        ' subjects whose assessment has ConsiderPromotion = 'Y'. A missing term mark comes back as
        ' an empty string and a missing max mark as 0, so the sums below count them as zero. Rows
        ' are ordered by class number, name and subject order.
        dt = mdlDatabase.getDataTable(" SELECT DISTINCT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.DivisionID," & _
                                    "USACourseFinalTerm.TermId, USATermMaster.TermName, USASubjectMaster.SubjectName, USACourseSubject.SlOrder, USACourseSubject.CourseSubjectId, " & _
                                    "IIf(USACourseFinalTerm.TermMark Is Null,"""",CDbl(USACourseFinalTerm.TermMark)) AS TermTotal, " & _
                                    "IIf(USACourseFinalTerm.TermMaxMark Is Null,0,Round(USACourseFinalTerm.TermMaxMark)) AS TermMaxMark, Round(USACourseFinalTerm.TermMarkInPer) AS MarkInPer, USACourseFinalTerm.TermGradeId, USAGradeMaster.GradeName AS TermGrade" & vbCrLf & _
                                    "                    FROM USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseFinalTerm.TermId" & vbCrLf & _
                                    "                    WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y'))" & vbCrLf & _
                                    "                    ORDER BY Students.ClassNo, Students.Name, USACourseSubject.SlOrder", conSchool)


        ' These columns start empty and are filled by the three passes below. Columns.Add with
        ' only a name creates String columns, so the numbers set later are stored as text.
        dt.Columns.Add("T_Total")
        dt.Columns.Add("T_Perc")
        dt.Columns.Add("T_grade")
        dt.Columns.Add("Tot_MaxMark")
        dt.Columns.Add("Final_Total")
        dt.Columns.Add("Final_MaxMark")
        dt.Columns.Add("Total")
        dt.Columns.Add("Percentage")
        dt.Columns.Add("Grade")
        dt.Columns.Add("TotalMaxMark")


        ' Distinct subject, term and student lists drive the nested loops. Each pass works on one
        ' student paired with one subject or one term.
        dtSubjectGroup = dt.DefaultView.ToTable(True, "CourseSubjectId", "SubjectName")
        dtTermGroup = dt.DefaultView.ToTable(True, "TermId", "TermName")
        dtAdmissionGroup = dt.DefaultView.ToTable(True, "AdmissionNo")

        For j As Integer = 0 To dtAdmissionGroup.Rows.Count - 1
            For i As Integer = 0 To dtSubjectGroup.Rows.Count - 1
                Dim foundrows() As DataRow = dt.Select("AdmissionNo=" & dtAdmissionGroup.Rows(j)("AdmissionNo") & " AND CourseSubjectId=" & dtSubjectGroup.Rows(i)("CourseSubjectId"))

                If foundrows.Count > 0 Then

                    dtFiltered = foundrows.CopyToDataTable
                    For k As Integer = 0 To dtFiltered.Rows.Count - 1
                        ' Empty marks are skipped and Val converts the rest. Example: term marks
                        ' of 40/50 and 45/50 give Term_Total 85 and Tot_MaxMark 100, so Term_Perc
                        ' is computed from 85.
                        If dtFiltered.Rows(k)("TermTotal") <> "" Then
                            Term_Total += Val(dtFiltered.Rows(k)("TermTotal"))
                        End If
                    Next
                    Tot_MaxMark = CDbl(dtFiltered.Compute("SUM(TermMaxMark)", ""))

                    ' A zero max mark would divide by zero, so the percentage is set to 0 and the
                    ' grade to "E" instead.
                    If Tot_MaxMark <> 0 Then
                        Term_Perc = ourRound(Term_Total / Tot_MaxMark * 100)
                        ' The grade is the GradeName for part 1 of the selected course whose
                        ' MinPercentage to MaxPercentage range includes the percentage at both
                        ' ends.
                        Term_Grade = mdlDatabase.getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & Term_Perc & " And MaxPercentage >= " & Term_Perc & "")
                    Else
                        Term_Perc = 0
                        Term_Grade = "E"
                    End If

                    ' The rows are selected again from dt because CopyToDataTable produced copies,
                    ' and the results must be written into dt itself.
                    Dim row() As DataRow = dt.Select("AdmissionNo=" & dtAdmissionGroup.Rows(j)("AdmissionNo") & " AND CourseSubjectId=" & dtSubjectGroup.Rows(i)("CourseSubjectId"))

                    For Each r In row
                        r.SetField("T_Total", Term_Total)
                        r.SetField("T_Perc", Term_Perc)
                        r.SetField("T_grade", Term_Grade)
                        r.SetField("Tot_MaxMark", Tot_MaxMark)
                    Next
                End If

                ' Reset after every student and subject pair, even when no rows matched, so one
                ' subject's sum never carries into the next.
                Term_Total = 0
            Next
        Next

        ' The second pass sums marks over all subjects for each student and term. Example: a term
        ' with 40/50 and 30/50 gives Final_Total 70 and Final_MaxMark 100 on every row of that
        ' term.
        For j As Integer = 0 To dtAdmissionGroup.Rows.Count - 1
            For i As Integer = 0 To dtTermGroup.Rows.Count - 1
                Dim foundrows() As DataRow = dt.Select("AdmissionNo=" & dtAdmissionGroup.Rows(j)("AdmissionNo") & " AND TermId=" & dtTermGroup.Rows(i)("TermId"))

                If foundrows.Count > 0 Then

                    dtFiltered = foundrows.CopyToDataTable
                    For k As Integer = 0 To dtFiltered.Rows.Count - 1
                        ' Val of an empty mark gives 0, so no empty check is needed here.
                        Final_Total = Final_Total + Val(dtFiltered.Rows(k)("TermTotal"))
                    Next
                    Final_MaxMark = CDbl(dtFiltered.Compute("SUM(TermMaxMark)", ""))
                    Dim row() As DataRow = dt.Select("AdmissionNo=" & dtAdmissionGroup.Rows(j)("AdmissionNo") & " AND TermId=" & dtTermGroup.Rows(i)("TermId"))

                    For Each r In row
                        r.SetField("Final_Total", Final_Total)
                        r.SetField("Final_MaxMark", Final_MaxMark)
                    Next
                End If

                Final_Total = 0
            Next
        Next

        ' The third pass reads the Final_Total and Final_MaxMark written by the second pass, so
        ' the second pass must run first. For one student and subject it adds up the all-subject
        ' totals of each term the subject appears in. Example: term totals of 70/100 and 80/100
        ' give Total 150, TotalMaxMark 200 and Percentage 75 on every row of that subject.
        For j As Integer = 0 To dtAdmissionGroup.Rows.Count - 1
            For i As Integer = 0 To dtSubjectGroup.Rows.Count - 1
                Dim foundrows() As DataRow = dt.Select("AdmissionNo=" & dtAdmissionGroup.Rows(j)("AdmissionNo") & " AND CourseSubjectId=" & dtSubjectGroup.Rows(i)("CourseSubjectId"))

                If foundrows.Count > 0 Then
                    dtFiltered = foundrows.CopyToDataTable
                    For k As Integer = 0 To dtFiltered.Rows.Count - 1
                        If Not IsDBNull(dtFiltered.Rows(k)("TermTotal")) Then
                            Total = Total + Val(dtFiltered.Rows(k)("Final_Total"))
                            TotalMaxMark = TotalMaxMark + Val(dtFiltered.Rows(k)("Final_MaxMark"))
                        End If
                    Next
                    ' A zero total gives 0 percent and grade "E". Otherwise the grade comes from
                    ' the same range lookup used for the term grade.
                    If Total = 0 Then
                        Total_Per = 0
                        Grade = "E"
                    Else
                        Total_Per = ourRound(Total / TotalMaxMark * 100)
                        Grade = mdlDatabase.getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & Total_Per & " And MaxPercentage >= " & Total_Per & "")
                    End If

                    Dim row() As DataRow = dt.Select("AdmissionNo=" & dtAdmissionGroup.Rows(j)("AdmissionNo") & " AND CourseSubjectId=" & dtSubjectGroup.Rows(i)("CourseSubjectId"))
                    For Each r In row
                        r.SetField("Total", Total)
                        r.SetField("Percentage", Total_Per)
                        r.SetField("Grade", Grade)
                        r.SetField("TotalMaxMark", TotalMaxMark)
                    Next
                End If

                ' Both accumulators are reset for every pair so that sums do not run across
                ' subjects.
                Total = 0
                TotalMaxMark = 0
            Next
        Next

        ' When rows exist, the school name, place and the selected course and division texts are
        ' passed with the table to the report, and the viewer is shown. Otherwise the viewer stays
        ' hidden and a message is shown.
        If dt.Rows.Count <> 0 Then
            htRptParams.Add("StrSchool", gSchoolFirstName + " " + gSchoolSecondName)
            htRptParams.Add("StrPlace", gSchoolPlace)
            htRptParams.Add("StrCourse", cboCourse.Text)
            htRptParams.Add("StrDivision", cboDivision.Text)

            mdlPrint.ViewRpt(Me.rvYearlyOverAll, dt, "dsYearlyOverAllReport", "rdlcYearlyOverAllReport.rdlc", htRptParams)
            Me.rvYearlyOverAll.Visible = True
        Else
            Me.rvYearlyOverAll.Visible = False
            mdlMsgBox.uMsgE("No Data For Specified Condition")
        End If


    End Sub

    ''' <summary>
    ''' Any error during loading goes to errorTrap instead of propagating.
    ''' </summary>
    Private Sub frmYearlyOverAllReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Call init()
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"

        Catch ex As Exception
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Acts only while the course combo is the active control, so selection changes raised
            ' when it is not focused do not refill the division list.
            If Not (IsNothing(Me.ActiveControl)) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        Call fillDivision()
                        rvYearlyOverAll.Visible = False
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not (IsNothing(Me.ActiveControl)) Then
                If Me.ActiveControl.Name = "CboDivision" Then
                    If cboDivision.SelectedValue <> Nothing Then
                        rvYearlyOverAll.Visible = False
                        cboDivision.Focus()
                    End If
                End If
            End If
            ' The viewer is hidden on every division change, whatever the checks above decided.
            rvYearlyOverAll.Visible = False
        Catch ex As Exception
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            ' viewReport runs only after validation, so the no-selection value never reaches the
            ' query.
            If isValidView() Then
                viewReport()
            End If

        Catch ex As Exception
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            ' The wait cursor shows while the lists reload and is restored on both the success and
            ' the error path.
            Me.Cursor = Cursors.WaitCursor
            Call refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown

        ' Enter moves focus from course to division, and from division to View, so the form can be
        ' completed by keyboard.
        If e.KeyValue = Keys.Enter Then
            cboDivision.Focus()
        End If

    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown

        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If

    End Sub
End Class
