' Builds a report of subject tools from six cascading combo boxes (course, part, subject,
' assessment, term and trial) and shows it in a ReportViewer. Each fill method rebuilds one combo
' from a SQL query whose WHERE clause is made from the values already chosen in the combos above
' it. Part and subject read the course, assessment reads course, part and subject, term reads the
' assessment combo through getAssementId, and trial reads all five, so the order of the fills
' matters. The SelectedIndexChanged handlers refill every combo below the one that changed and
' hide the viewer. The View button checks course and part, then passes a DataTable and a Hashtable
' of header strings to ViewRpt.
Imports Microsoft.Reporting.WinForms
Public Class frmCourseSubjectToolReport
    ''' <summary>
    ''' Caption that init puts on the window title.
    ''' </summary>
    Dim FormCaption As String = "Course Subject Tool Report"
    ''' <summary>
    ''' Runs once from the Load handler: sets the title icon and caption, then fills every combo and
    ''' hides the viewer through RefreshForm.
    ''' </summary>
    Private Sub init()
        mdlForm.showTitleIcon(Me)
        Me.Text = FormCaption
        RefreshForm()
    End Sub
    ''' <summary>
    ''' Fixed fill order for the first load and for Refresh. fillTerm runs before fillAssessment
    ''' here, so getAssementId reads the assessment combo as it stood before this pass. The change
    ''' handlers fill assessment first and then term.
    ''' </summary>
    Private Sub FillCombo()
        fillCourse()
        fillPart()
        fillSubject()
        fillTerm()
        fillAssessment()
        fillTrial()
    End Sub
    ''' <summary>
    ''' Shared by init and the Refresh button. Refilling every combo and hiding the viewer keeps any
    ''' report on screen from showing selections that no longer apply.
    ''' </summary>
    Private Sub RefreshForm()
        FillCombo()
        rvCourseSubjectAssesmentTool.Visible = False
    End Sub

    Private Sub fillCourse()
        ' DataSource is cleared first, so the combo is rebound from scratch rather than merged
        ' with the old list.
        cboCourse.DataSource = Nothing
        ' Courses are listed in CourseOrder. This is the only combo that does not depend on
        ' another.
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, , , True, , , "2", "Asc", "CourseOrder")
    End Sub

    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        ' When the course value is -99999, the part list is bound through a query with "where
        ' 1=2", so it gets no database rows.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("USACoursePart.CoursePartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId  where 1=2", cboPart, conSchool, , , True, , , "2", "Asc")
            cboPart.Tag = -1L
        Else
            ' The value member here is USACoursePart.PartId, not CoursePartId. Every later query
            ' filters on USACoursePart.PartId with this value.
            ucboFillBySort("USACoursePart.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId  where CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, , , True, , , "2", "Asc")
        End If
    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        ' When the course value is -99999, the subject list is bound with an always-false WHERE,
        ' so it gets no database rows.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, , , True, , , "2", "Asc")
        Else
            ' The value member is CourseSubjectId, the link row between a course part and a
            ' subject. ViewReport later maps it back to a SubjectId. The query needs both the part
            ' and the course and sorts on SlOrder.
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "SubjectName", " (Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
            WHERE USACoursePart.PartId= " & cboPart.SelectedValue & " And Courses.CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, True, , , , , "2", "Asc", "SlOrder")
        End If
        ' When the bound list ends up with exactly one item, the combo is rebound with the empty
        ' "WHERE 1=2" query. This gives the same state as the -99999 course branch.
        If cboSubject.Items.Count = 1 Then
            cboSubject.DataSource = Nothing
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, , , True, , , "2", "Asc")
        End If
    End Sub

    ''' <summary>
    ''' Stores the assessment filter in cboAssessmentType.Tag as text for the IN list in fillTerm.
    ''' It must run before that query is built.
    ''' </summary>
    Private Sub getAssementId()
        cboAssessmentType.Tag = ""
        ' For the -9999 value, the Ids of every item from index 1 onward are joined, and index 0
        ' is skipped. Example: items at index 1 and 2 with Ids 3 and 5 give Tag "3, 5". With only
        ' one item the loop does not run and Tag stays "".
        If cboAssessmentType.SelectedValue = -9999 Then
            For i As Integer = 1 To cboAssessmentType.Items.Count - 1
                If i = 1 Then
                    Dim row As Data.DataRowView = cboAssessmentType.Items(i)
                    cboAssessmentType.Tag = row.Item("Id").ToString
                Else
                    Dim row As Data.DataRowView = cboAssessmentType.Items(i)
                    cboAssessmentType.Tag += ", " & row.Item("Id").ToString
                End If
            Next
        Else
            ' For any other value, Tag holds that single assessment id.
            cboAssessmentType.Tag = cboAssessmentType.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Term choices depend on course, part or subject, and the assessment ids collected by
    ''' getAssementId. Terms are found by joining through USACourseSubjectAssessment to
    ''' USACourseSubjectTrial, so only terms that have a trial are listed.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        getAssementId()
        ' Subject value -99999 gives an empty term list.
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, , , True, , , "2", "Asc")
        ElseIf cboSubject.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "TermName", " Courses INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON Courses.CourseId = USACoursePart.CourseId where USACoursePart.CourseId =" & cboCourse.SelectedValue & "AND USACourseSubjectAssessment.AssessmentId In ( " & cboAssessmentType.Tag & ")  AND USACoursePart.PartId=" & cboPart.SelectedValue, cboTerm, conSchool, True, , , , , "2", "Asc", "TermOrder")
        Else
            ' A specific subject filters on its CourseSubjectId, and the part is not repeated.
            ' Both populated branches sort on TermOrder.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "TermName", " Courses INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON Courses.CourseId = USACoursePart.CourseId where USACoursePart.CourseId =" & cboCourse.SelectedValue & "AND USACourseSubjectAssessment.AssessmentId In ( " & cboAssessmentType.Tag & ")  And USACourseSubject.CourseSubjectId = " & cboSubject.SelectedValue, cboTerm, conSchool, True, , , , , "2", "Asc", "TermOrder")
        End If
        ' As in fillSubject, a list of exactly one item is replaced by the empty-query fill.
        If cboTerm.Items.Count = 1 Then
            cboTerm.DataSource = Nothing
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, , , True, , , "2", "Asc")
        End If
    End Sub

    ''' <summary>
    ''' Because the conditions use And rather than AndAlso, every comparison is evaluated even after
    ''' one fails.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessmentType.DataSource = Nothing
        cboAssessmentType.Items.Clear()
        ' A concrete course and a subject value other than -99999, -9999 or -9998 limits the list
        ' to assessments linked to that one course subject.
        If cboCourse.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & cboPart.SelectedValue & " And USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboAssessmentType, conSchool, True, , , , , "2", "Asc", "AssessmentOrder")
        Else
            ' Subject values -9999 and -9998 list every assessment used by any subject of the
            ' chosen course and part.
            If cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & cboPart.SelectedValue, cboAssessmentType, conSchool, True, , , , , "2", "Asc", "AssessmentOrder")
            Else
                ' Any remaining case, such as a course or subject value of -99999, binds the empty
                ' "WHERE 1=2" list.
                ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessmentType, conSchool, , , True, , , "2", "Asc")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other fills, the trial query is built from whichever of the five upper combos
    ''' hold a concrete value, so each skipped filter widens the list.
    ''' </summary>
    Private Sub fillTrial()
        ' The clause starts with "Where 1=1" so that every optional filter can be added with a
        ' leading " And". Example: course 5 and part 2, with the others at -9999, gives "Where 1=1
        ' And USACoursePart.CourseId =5 And USACoursePart.PartId =2".
        Dim whr As String = "Where 1=1"
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        If cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -99999 Then
            whr += " And USACoursePart.CourseId =" & cboCourse.SelectedValue
        End If
        If cboPart.SelectedValue <> -9999 And cboPart.SelectedValue <> -99999 Then
            whr += " And USACoursePart.PartId =" & cboPart.SelectedValue
        End If
        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -99999 Then
            whr += " And USACourseSubject.CourseSubjectId = " & cboSubject.SelectedValue
        End If
        If cboAssessmentType.SelectedValue <> -9999 And cboAssessmentType.SelectedValue <> -99999 Then
            whr += " And USACourseSubjectAssessment.AssessmentId=" & cboAssessmentType.SelectedValue
        End If
        If cboTerm.SelectedValue <> -9999 And cboTerm.SelectedValue <> -99999 Then
            whr += " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue
        End If
        ' Term value -99999 adds " and 1=2", so the trial query returns no rows whatever other
        ' filters were added.
        If cboTerm.SelectedValue = -99999 Then
            whr += " and 1=2"
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " & whr, cboTrial, conSchool, , , True, , , "2", "Asc")
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " & whr, cboTrial, conSchool, True, , , , , "2", "Asc")
        End If

    End Sub

    ''' <summary>
    ''' Only course and part are required. The subject, assessment, term and trial values -9999 are
    ''' accepted and simply leave those filters out of ViewReport.
    ''' </summary>
    Private Function IsValidView()
        ' Focus moves to the combo that failed before the message is shown, so the user lands on
        ' the field to fix.
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            cboPart.Select()
            uMsgE("Select Part")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds the report query from the fixed course and part filter plus optional extras, then
    ''' either binds the report or shows a no-data message.
    ''' </summary>
    Private Sub ViewReport()
        Dim dt As DataTable
        Dim strSubId As String = ""
        ' The subject combo holds a CourseSubjectId, but the report filters on SubjectId, so it is
        ' looked up here. If that lookup returns no row, Rows(0) throws, and btnView_Click catches
        ' it.
        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -99999 Then
            strSubId = getDataTable("SELECT USACourseSubject.SubjectId FROM USACourseSubject WHERE (((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & "));", conSchool).Rows(0)("SubjectId")

        End If
        ' conStr starts with " And 1=1" so each optional condition can be added with " AND" after
        ' the course and part conditions.
        Dim conStr As String = " And 1=1"
        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -99999 Then
            conStr += " AND ((USACourseSubject.SubjectId)= " & strSubId & ")"
        End If
        If cboAssessmentType.SelectedValue <> -9999 And cboAssessmentType.SelectedValue <> -99999 Then
            conStr += " AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessmentType.SelectedValue & ")"
        End If
        If cboTerm.SelectedValue <> -9999 And cboTerm.SelectedValue <> -99999 Then
            conStr += " AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ")"
        End If
        If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -99999 Then
            conStr += " AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")"
        End If

        ' The join to USATrialMaster matches both the TrialId and the trial's AssessmentId. Rows
        ' come out ordered by subject SlOrder, AssessmentOrder, TermOrder, TrialOrder and
        ' ToolOrder, which is the nesting of the report.
        dt = getDataTable("SELECT USASubjectMaster.SubjectName, USATermMaster.TermName, USAAssessmentMaster.AssessmentName, USAToolMaster.ToolName, USATrialMaster.TrialName
FROM (USAToolMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) INNER JOIN USATrialMaster ON (USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) AND (USAAssessmentMaster.AssessmentId = USATrialMaster.AssessmentId)
WHERE ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ")" & conStr & " ORDER BY USACourseSubject.SlOrder, USACourseSubjectAssessment.AssessmentOrder,TermOrder, USACourseSubjectTrial.TrialOrder,USACourseSubjectTrialTool.ToolOrder", conSchool)

        If dt.Rows.Count > 0 Then
            ' Report header values go into a Hashtable and are passed to ViewRpt with the dataset
            ' name "dsCourseSubTool" and the rdlc file.
            Dim input As New Hashtable
            input.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            input.Add("StrPlace", gSchoolPlace)
            input.Add("StrCourse", cboCourse.Text)
            input.Add("StrPart", cboPart.Text)
            ' Only the -9999 value blanks a header parameter. Any other value, including -99999,
            ' passes the combo's displayed text.
            If cboSubject.SelectedValue <> -9999 Then
                input.Add("StrSubject", cboSubject.Text)
            Else
                input.Add("StrSubject", "")
            End If
            If cboAssessmentType.SelectedValue <> -9999 Then
                input.Add("StrAssessment", cboAssessmentType.Text)
            Else
                input.Add("StrAssessment", "")
            End If
            If cboTerm.SelectedValue <> -9999 Then
                input.Add("StrTerm", cboTerm.Text)
            Else
                input.Add("StrTerm", "")
            End If
            If cboTrial.SelectedValue <> -9999 Then
                input.Add("StrTrial", cboTrial.Text)
            Else
                input.Add("StrTrial", "")
            End If
            ViewRpt(rvCourseSubjectAssesmentTool, dt, "dsCourseSubTool", "rdlcCourseSubjectTool.rdlc", input)
            ' The viewer is shown only after it has been bound, and it is hidden again whenever
            ' the query returns no rows.
            rvCourseSubjectAssesmentTool.Visible = True
        Else
            rvCourseSubjectAssesmentTool.Visible = False
            uMsgE("No Data For Specified Condition")
        End If
    End Sub

    ''' <summary>
    ''' The cursor is reset on both the success path and the error path, so a failing init does not
    ''' leave the wait cursor showing.
    ''' </summary>
    Private Sub frmCourseSubjectToolReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            init()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' The ActiveControl name check means a cascade runs only when the user changes this
            ' combo while it has focus. Rebinding other combos during a cascade raises their
            ' SelectedIndexChanged, but the check stops those events from starting more cascades.
            If Not IsNothing(Me.ActiveControl) Then
                ' The refill is also skipped while SelectedValue is Nothing, as can happen while
                ' the combo is being rebound.
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                    ' Order matters: part before subject, and assessment before term, because each
                    ' query reads the selected values of the combos refilled just before it.
                    fillPart()
                    fillSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    ' Focus goes back to the course combo after the refills.
                    cboCourse.Focus()
                    ' Hiding the viewer keeps a report built from the previous selection off
                    ' screen.
                    rvCourseSubjectAssesmentTool.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same cascade as for course, minus fillPart, because the part list depends only on the
    ''' course.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPart" Then
                    fillSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    cboPart.Select()
                    rvCourseSubjectAssesmentTool.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    ' Subject value -99999, or Nothing, leaves the lower combos as they are, but
                    ' the viewer is still hidden below.
                    If cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> Nothing Then
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                    End If
                    cboSubject.Focus()
                    rvCourseSubjectAssesmentTool.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A new assessment changes the IN list that getAssementId builds, so term is refilled before
    ''' trial.
    ''' </summary>
    Private Sub cboAssessmentType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessmentType.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessmentType" Then
                    fillTerm()
                    fillTrial()
                    cboAssessmentType.Focus()
                    rvCourseSubjectAssesmentTool.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Only the trial list depends on the term.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    fillTrial()
                    rvCourseSubjectAssesmentTool.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Trial is the last combo in the chain, so changing it only hides the stale report.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        If Not IsNothing(Me.ActiveControl) Then
            If Me.ActiveControl.Name = "cboTrial" Then
                rvCourseSubjectAssesmentTool.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' The wait cursor is set only after validation passes. The Catch resets it if ViewReport
    ''' throws, for example on a missing subject lookup row.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If IsValidView() Then
                Me.Cursor = Cursors.WaitCursor
                ViewReport()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every combo from the course down in FillCombo order and hides the report.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            RefreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Pressing Enter moves focus down the chain in the same order the fills cascade: course, part,
    ''' subject, assessment, term, trial, then the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyCode = Keys.Enter Then
            cboPart.Select()
        End If
    End Sub
    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyCode = Keys.Enter Then
            cboSubject.Select()
        End If
    End Sub
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyCode = Keys.Enter Then
            cboAssessmentType.Select()
        End If
    End Sub
    Private Sub cboAssessmentType_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessmentType.KeyDown
        If e.KeyCode = Keys.Enter Then
            cboTerm.Select()
        End If
    End Sub
    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyCode = Keys.Enter Then
            cboTrial.Select()
        End If
    End Sub
    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnView.Select()
        End If
    End Sub


End Class
