' Shows a report of the trials set for each subject assessment in a course, using a ReportViewer
' fed by an RDLC file. The user picks a course, then optionally a subject and a term. Picking a
' course refills the subject and term lists, and picking a subject refills the term list. The View
' button checks the course, builds one query from the current selections and binds the result to
' the viewer. Every list is filled through ucboFillBySort against conSchool, and the viewer is
' hidden whenever a selection changes.
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb

Public Class frmSubjectAssessmentTrialRpt

    Dim courseSubjectTrialId As Long
    ''' <summary>
    ''' Folder holding the RDLC file, set in the Load handler after init. viewReport appends the
    ''' file name to it.
    ''' </summary>
    Dim reportPath As String

    Private Sub init()
        fillCourse()
        showTitleIcon(Me)
        refreshForm()
    End Sub

    ''' <summary>
    ''' Used both at load and by the Refresh button. It puts every combo back to its starting state,
    ''' hides any report already shown and puts focus on the course list.
    ''' </summary>
    Private Sub refreshForm()
        fillCourse()
        fillCombo()
        rptviewerSubjectAssessmentTrial.Visible = False
        cboCourse.Select()

    End Sub
    Private Sub fillInitSubject()
        cboSubject.DataSource = Nothing
        ' The WHERE 1=2 filter returns no rows, so the combo holds only whatever entries
        ' ucboFillBySort adds by itself.
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub fillInitTerm()
        cboTerm.DataSource = Nothing
        ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    Private Sub fillCombo()
        fillInitSubject()
        fillInitTerm()
    End Sub
    ''' <summary>
    ''' Courses are listed by Description and ordered by CourseOrder. The selected value is the
    ''' CourseID.
    ''' </summary>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing

        ' A course value of -99999 is treated as no course, so the subject list gets the same
        ' empty fill as at start.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Subjects come from part gcnstPart1Id of the chosen course. The value is
            ' CourseSubjectId, not SubjectId, so the later term and report filters compare against
            ' CourseSubjectId.
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "SubjectName", " (Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
                 " WHERE USACoursePart.PartId= " & gcnstPart1Id & " And Courses.CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
        ' If the query added nothing beyond the single entry already in the list, the list is
        ' reset to the empty starting fill.
        If (cboSubject.Items.Count = 1) Then
            cboSubject.DataSource = Nothing
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If


    End Sub
    Private Sub fillTerm()
        ' Must run first, because the term query below reads the subject IDs from cboSubject.Tag.
        getSubjectId()
        cboTerm.DataSource = Nothing
        If cboSubject.SelectedValue = -99999L Then
            ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Only terms that have trial rows for the chosen course and for the subject IDs in Tag
            ' are listed. Terms are ordered by TermOrder.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "TermName", " Courses INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON Courses.CourseId = USACoursePart.CourseId where USACoursePart.CourseId =" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId in (" & cboSubject.Tag & ")", cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
        If (cboTerm.Items.Count = 1) Then
            cboTerm.DataSource = Nothing
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Stores in cboSubject.Tag the subject ID or IDs used by fillTerm's IN clause. When the
    ''' selected value is -9999, item 0 is skipped and the Id column of every later item is joined
    ''' with commas. For example, items 1 to 3 with Ids 5, 8 and 9 give "5,8,9". Any other value is
    ''' stored as it is.
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999L Then
            For cnt As Integer = 1 To cboSubject.Items.Count - 1
                If cnt = 1 Then
                    Dim drv As DataRowView = cboSubject.Items(cnt)
                    cboSubject.Tag = drv.Item("Id").ToString
                Else
                    Dim drv As DataRowView = cboSubject.Items(cnt)
                    cboSubject.Tag += "," & drv.Item("Id").ToString
                End If
            Next
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Only the course is checked here. Subject and term may stay at their defaults, and the report
    ''' then widens to cover them.
    ''' </summary>
    Private Function isValidView() As Boolean

        Dim blnReturnValue As Boolean
        If cboCourse.SelectedValue = -99999L Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            blnReturnValue = False
        Else
            blnReturnValue = True
        End If
        Return blnReturnValue
    End Function
    Private Sub viewReport()
        Dim rptDS As New ReportDataSource
        Dim dt As New DataTable
        Dim strSQL As String
        Dim CourseName As String = ""

        ' The WHERE clause opens a parenthesis that is closed at the ORDER BY step. This keeps the
        ' optional subject and term filters inside it.
        strSQL = "SELECT USACourseSubjectTrial.CourseSubjectTrialId, USACoursePart.CourseId, Courses.Description, " & vbCrLf &
                   "USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USACourseSubjectTrial.TermId, USATermMaster.TermName, " & vbCrLf &
                   "USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USAAssessmentMaster.AssessmentShort,USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
                   "FROM USAAssessmentMaster INNER JOIN (USATrialMaster INNER JOIN (USATermMaster " & vbCrLf &
                   "INNER JOIN (USASubjectMaster INNER JOIN ((((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) " & vbCrLf &
                   "INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" & vbCrLf &
                   "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" & vbCrLf &
                   "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId)" & vbCrLf &
                   "ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId)" & vbCrLf &
                   "ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId" & vbCrLf &
                   "       WHERE 1=1 And USACoursePart.PartId=" & gcnstPart1Id & "And (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")"

        ' A subject value of -9999 adds no filter, so every subject of the course is reported. Any
        ' other value limits the report to that CourseSubjectId.
        If cboSubject.SelectedValue <> -9999L Then
            strSQL &= " AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & ")"
        End If


        ' The same rule applies to the term: -9999 reports all terms, and any other value filters
        ' on TermId.
        If cboTerm.SelectedValue <> -9999L Then
            strSQL &= " AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ")"
        End If

        ' Closes the WHERE parenthesis. Rows are ordered by subject SlOrder, then by term,
        ' assessment and trial order.
        strSQL &= ") ORDER BY USACourseSubject.SlOrder,TermOrder,AssessmentOrder,TrialOrder"
        dt = getDataTable(strSQL, Nothing, Nothing)
        CourseName = cboCourse.Text
        ' With no rows, only a message is shown and the viewer is left as it was.
        If dt.Rows.Count > 0 Then
            rptDS.Name = "dsSubjectAssessmentTrial"
            rptDS.Value = dt

            ' Clearing first stops data sources from earlier runs from piling up. The name given
            ' to rptDS must match the dataset name inside the RDLC file.
            rptviewerSubjectAssessmentTrial.LocalReport.DataSources.Clear()
            rptviewerSubjectAssessmentTrial.LocalReport.ReportPath = reportPath & "rdlcSubjectAssessmentTrial.rdlc"
            rptviewerSubjectAssessmentTrial.LocalReport.DataSources.Add(rptDS)

            ' The parameter name must match a parameter declared in the RDLC. It carries the
            ' course text as shown in the combo.
            Dim strCourse As New ReportParameter("strCourse", CourseName)

            ' Add the parameters in the ReportViewer      
            rptviewerSubjectAssessmentTrial.LocalReport.SetParameters(New ReportParameter() {strCourse})

            rptviewerSubjectAssessmentTrial.RefreshReport()

            rptviewerSubjectAssessmentTrial.Visible = True
        Else
            uMsgE("No Data for Specified Condition")
        End If
    End Sub
#Region "Controls Event "
    Private Sub frmSubjectAssessmentTrialRpt_Load(sender As Object, e As EventArgs) Handles MyClass.Load
        Try
            Init()
            ' Runs after Init, which does not read reportPath. If Init throws, this line is
            ' skipped and reportPath stays Nothing.
            reportPath = Application.StartupPath + "\\Rdlc\\RALLEREL\\"
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            Cursor = Cursors.WaitCursor
            ' Acts only when the course combo itself has focus. Setting DataSource during refills
            ' raises this event too, and this check stops those changes from setting off more
            ' refills.
            If IsNothing(ActiveControl) = False Then
                If ActiveControl.Name = "cboCourse" Then
                    ' With a value, subjects are reloaded and then terms; fillTerm reads the new
                    ' subject selection. Without one, both lists go back to empty.
                    If cboCourse.SelectedValue <> Nothing Then
                        fillSubject()
                        fillTerm()
                    Else
                        fillInitSubject()
                        fillInitTerm()
                    End If
                    ' The earlier report no longer matches the selection, so it is hidden.
                    rptviewerSubjectAssessmentTrial.Visible = False
                End If
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            Cursor = Cursors.WaitCursor
            If IsNothing(ActiveControl) = False Then
                ' Follows the same focus check as the course handler. Only the term list depends
                ' on the subject.
                If ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        fillTerm()
                    Else
                        fillInitTerm()
                    End If
                    rptviewerSubjectAssessmentTrial.Visible = False
                End If
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            Cursor = Cursors.WaitCursor
            If IsNothing(ActiveControl) = False Then
                If ActiveControl.Name = "cboTerm" Then
                    ' Changing the term refills nothing. It only hides the old report and moves
                    ' focus to View.
                    If cboTerm.SelectedValue <> Nothing Then
                        rptviewerSubjectAssessmentTrial.Visible = False
                        btnView.Focus()
                    End If
                End If
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            ' No report is built unless a course is chosen. isValidView shows its own message and
            ' moves focus.
            If isValidView() Then
                viewReport()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        ' KeyValue 13 is Enter. It moves focus along course, subject, term and then View, matching
        ' the order in which the lists depend on each other.
        If e.KeyValue = 13 Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = 13 Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub
#End Region

End Class
