''' <summary>
''' Builds a tool-wise mark report for one course subject. Seven cascading combo boxes (course,
''' division, subject, sub-subject, assessment type, term, trial) are each filled by a query
''' filtered on the selections above them. viewReport merges entered marks with a student-by-tool
''' grid, adds totals, percentages and grades, and shows the result in a report viewer. CoursePartID
''' and cboSubSubject.Tag are shared state: getCoursePartId must run before fillSubject's query, and
''' getSubSubjectId before any query that reads the Tag. Each change handler refills only the combos
''' below its own, top to bottom, and hides the stale report.
''' </summary>
Public Class frmSubSubjectToolMarkEntryReport
#Region "Public Declarations"

    ''' <summary>
    ''' Set on load to a folder under the application's start-up path.
    ''' </summary>
    Dim reportPath As String
    ''' <summary>
    ''' Id of the selected course's part whose PartId is 1, or 0 when no such row exists; written by
    ''' getCoursePartId and spliced into fillSubject's query.
    ''' </summary>
    Dim CoursePartID As Integer = 0

#End Region

#Region "Declarations"

    ''' <summary>
    ''' Runs once from the Load handler; refreshForm fills every list from scratch.
    ''' </summary>
    Private Sub init()
        Call showTitleIcon(Me)

        Call refreshForm()

    End Sub

    ''' <summary>
    ''' Also used by the Refresh button, so it must leave the form in its starting state: every list
    ''' refilled, focus on the course list, report hidden, and the admission-number checkbox
    ''' restored from the saved form setting.
    ''' </summary>
    Private Sub refreshForm()
        Call fillCombo()

        cboCourse.Select()
        rvSubSubjectToolMarkEnrtyrpt.Visible = False
        ' A stored value of 1 checks the box; any other value leaves it unchecked.
        If getFormSettings(Me.Name, "SHOW-ADMNNO-SUBSUBTOOL", conReg) = 1 Then
            chkAdmission.Checked = True
        Else
            chkAdmission.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Order matters: each fill reads the SelectedValue of lists filled before it, so course must
    ''' come first and trial last.
    ''' </summary>
    Private Sub fillCombo()
        Call fillCourse()
        Call fillDivision()
        Call fillSubject()
        Call fillSubSubject()
        Call fillAssessmentType()
        Call fillTerm()

        Call fillAssessment()

    End Sub

    Private Sub fillCourse()

        ' The binding is cleared first because WinForms refuses Items.Clear on a combo whose
        ' DataSource is set.
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()

        ' Courses are listed by CourseOrder; the value is CourseID and the text is the
        ' description.
        Call ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")

    End Sub

    Private Sub fillDivision()

        cboDivision.DataSource = Nothing

        ' -99999 marks "nothing selected" throughout this form; the WHERE 1=2 query keeps the
        ' list's shape but returns no divisions.
        If cboCourse.SelectedValue = -99999 Then
            Call ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        Else
            ' Divisions are limited to the selected course and listed by SlOrder.
            Call ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If

    End Sub

    Private Sub fillSubject()

        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()

        ' Refreshes CoursePartID from the current course before the query below splices it in.
        Call getCoursePartId()

        ' The test is on the division, although the subject query itself filters only on the
        ' course part.
        If cboDivision.SelectedValue = -99999 Then
            Call ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc")

        Else
            ' Lists course subjects (value CourseSubjectId) of the course part that have at least
            ' one sub-subject trial with a tool and whose id appears among subject assessments
            ' linked to sub-subject trials; subjects with status 'O' are left out.
            Call ucboFillBySort(" DISTINCT USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", " ((USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
                            WHERE (((USACourseSubject.CourseSubjectId) In (SELECT USACourseSubjectAssessment.CourseSubjectId
                            FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                            INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId)) AND ((USACourseSubject.CoursePartId)=" & CoursePartID & ") AND ((USASubjectMaster.SubjectStatus)<>'O'))", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If

    End Sub

    Private Sub fillSubSubject()
        cboSubSubject.DataSource = Nothing
        cboSubSubject.Items.Clear()

        ' With no subject selected, the always-false condition empties the list.
        If cboSubject.SelectedValue = -99999 Then
            Call ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", "USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId WHERE 1=2", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ' Lists the sub-subjects (value is their SubjectId in the subject master) that have at
            ' least one tool under the selected course subject, ordered by SubSubjectOrder. The
            ' value -9999, tested in later fills and in viewReport, stands for every sub-subject
            ' in this list. getSubSubjectId skips index 0 when expanding it, so that entry is
            ' expected first.
            Call ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", " (USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))", cboSubSubject, conSchool, True, False, False, False, False, "2", "Asc", " USACourseSubSubjectTrial.SubSubjectOrder")

        End If

    End Sub

    Private Sub fillAssessmentType()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()

        ' Rebuilds cboSubSubject.Tag so the second query below sees the current sub-subject
        ' choice.
        Call getSubSubjectId()

        ' With nothing beyond the first entry there are no sub-subjects with tools, so the
        ' assessment list is left empty.
        If cboSubSubject.Items.Count > 1 Then
            ' For all sub-subjects, assessment types are limited only by the course subject, while
            ' still requiring a sub-subject trial that has a tool.
            If cboSubSubject.SelectedValue = -9999 Then
                Call ucboFillBySort(" DISTINCT USACourseSubjectAssessment.AssessmentId", " USAAssessmentMaster.AssessmentShort", "  ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId 
                                    WHERE (((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & "))", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubjectAssessment.AssessmentOrder")

            Else
                ' Here the Tag holds the single selected sub-subject id, so the IN list has one
                ' member; results follow AssessmentOrder.
                Call ucboFillBySort(" DISTINCT USACourseSubjectAssessment.AssessmentId", " USAAssessmentMaster.AssessmentShort", " ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
                                WHERE (((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId) In (" & cboSubSubject.Tag & ")))", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubjectAssessment.AssessmentOrder")

            End If
        Else
            Call ucboFillBySort(" DISTINCT USACourseSubjectAssessment.AssessmentId", " USAAssessmentMaster.AssessmentShort", " (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                                WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubjectAssessment.AssessmentOrder")
        End If

    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        ' The Tag is rebuilt again because the assessment-type change handler calls this method
        ' without calling fillAssessmentType first.
        Call getSubSubjectId()

        ' Terms come from subject trials matching the course subject, the assessment type and the
        ' sub-subject ids in the Tag; for example, a Tag of "12, 15" gives "SubjectId In (12,
        ' 15)".
        If cboAssessment.SelectedValue = -99999 Then
            Call ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            Call ucboFillBySort(" DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", " USATermMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId
                                WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId) In (" & cboSubSubject.Tag & ")))", cboTerm, conSchool, False, False, True, False, False, "2", "Asc")
        End If

    End Sub

    Private Sub fillAssessment()


        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()

        ' cboTrial holds the list that the messages call "Assessment"; it stays empty until a term
        ' is chosen.
        If cboTerm.SelectedValue = -99999 Then
            Call ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ' With all sub-subjects selected, no sub-subject filter is applied. Otherwise the
            ' selected value is compared directly rather than through the Tag.
            If cboSubSubject.SelectedValue = -9999 Then
                Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "  (USATrialMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
                            WHERE (((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))", cboTrial, conSchool, False, False, True, False, False, "2", "Asc")
            Else
                Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "  (USATrialMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
                            WHERE (((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & "))", cboTrial, conSchool, False, False, True, False, False, "2", "Asc")
            End If


        End If

    End Sub

    ''' <summary>
    ''' Resolves CoursePartID with a parameterised query. OleDb binds the ? marker by position, so
    ''' the parameter's name is only a label.
    ''' </summary>
    Private Sub getCoursePartId()
        Dim SQL As String
        Dim cmdMark As New OleDb.OleDbCommand
        ' Reset first, so a course with no part-1 row never keeps the previous course's id.
        CoursePartID = 0
        SQL = "SELECT CoursePartId, PartName FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId
                WHERE CourseID=? and USAPartMaster.PartId=1"
        cmdMark = New OleDb.OleDbCommand(SQL, conSchool)
        cmdMark.Parameters.AddWithValue("@CourseID", cboCourse.SelectedValue)
        ' ExecuteScalar returns the first column (CoursePartId) of the first row, or Nothing when
        ' no row matches; in that case the id stays 0.
        If cmdMark.ExecuteScalar IsNot Nothing Then
            CoursePartID = cmdMark.ExecuteScalar
        Else
            CoursePartID = 0
        End If
    End Sub

    ''' <summary>
    ''' Produces in cboSubSubject.Tag the sub-subject id list that the SQL IN (...) clauses use.
    ''' </summary>
    Private Sub getSubSubjectId()
        cboSubSubject.Tag = ""
        If cboSubSubject.SelectedValue = -9999 Then
            ' For "all", every item after index 0 is read as a DataRowView and its Id column is
            ' appended; items with ids 12 and 15 give a Tag of "12, 15". With no items after index
            ' 0, the Tag stays empty.
            For iCount As Integer = 1 To cboSubSubject.Items.Count - 1
                If iCount = 1 Then
                    Dim drv_SubSubject = CType(cboSubSubject.Items(iCount), DataRowView)
                    cboSubSubject.Tag = (drv_SubSubject("Id").ToString)

                Else
                    Dim drv_SubSubject = CType(cboSubSubject.Items(iCount), DataRowView)
                    cboSubSubject.Tag += ", " & (drv_SubSubject("Id").ToString)
                End If
            Next
        Else
            ' A single selection puts just that value into the Tag.
            cboSubSubject.Tag = cboSubSubject.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Checks the selections top to bottom and stops at the first unset one, focusing it and naming
    ''' it in a message; the sub-subject list is not checked here.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgI("Select Course")
            Return False
        ElseIf cboDivision.SelectedValue = -99999 Then
            cboDivision.Select()
            uMsgI("Select Division")
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            cboSubject.Select()
            uMsgI("Select Subject")
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            cboAssessment.Select()
            uMsgI("Select Assessment Type")
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgI("Select Term")
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            cboTrial.Select()
            uMsgI("Select Assessment")
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub viewReport()
        ' The Tag must be current because both main queries filter sub-subjects through it.
        Call getSubSubjectId()
        Dim dt_Student As DataTable
        Dim dt_Mark As DataTable
        Dim dt_ENtry As DataTable
        Dim dt_Dist As DataTable
        Dim dt_ENtryMain As DataTable
        Dim dt_Subject As DataTable
        ' Shown in place of a tool mark when the mark is null and the student's attendance is "A".
        Dim strABSENT_CHARACTER As String = getParams("USA_ABSENT_CHARACTER", conReg)

        ' Builds a blank grid that pairs every student of the selected course and division with
        ' every tool of the selected sub-subject trials. The '' columns give this table every
        ' column of the entry query, so rows from both can be imported into one clone.
        dt_Student = getDataTable("SELECT Students.AdmissionNo, Students.ClassNo, Students.AdmissionNoActual, Students.Name, USACourseSubSubjectTrialTool.ToolId, USAToolMaster.ToolName, USASubjectMaster.SubjectName AS SubSubjectName, USACourseSubSubjectTrialTool.MaxMark,
                        '' AS Course, '' AS Division, USACourseSubSubjectTrial.SubjectId, '' AS SubjectName,  '' AS Mark, '' AS ToolMark, USACourseSubSubjectTrial.SubSubjectOrder, USACourseSubSubjectTrialTool.ToolOrder,'' AS Attendance
                        , '' AS TotalMark, '' as MaxScore
                        FROM (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN ((USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubSubjectTrialTool.ToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN Students ON USACoursePart.CourseId = Students.CourseID
                        WHERE (((USACourseSubSubjectTrial.SubjectId) In (" & cboSubSubject.Tag & ")) AND ((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID)=" & cboDivision.SelectedValue & "))", conSchool)


        ' Fetches entered tool marks for the same selection. ToolMark holds the mark as text, the
        ' absent character for absent students with no mark, or an empty string. TotalMark is the
        ' sub-subject trial mark and MaxScore is its maximum. Rows are ordered by class number,
        ' name and tool.
        dt_ENtryMain = getDataTable("SELECT USASubSubjectTrialMarkEntryDet.AdmissionNo, Students.ClassNo, Students.AdmissionNoActual,
                    Students.Name, Courses.Description AS Course, Divisions.Description AS Division, USASubjectMaster.SubjectName,
                    USACourseSubSubjectTrial.SubjectId, USASubjectMaster_1.SubjectName AS SubSubjectName, USACourseSubSubjectTrialTool.ToolId,
                    USAToolMaster.ToolName, USACourseSubSubjectTrial.SubSubjectOrder, USACourseSubSubjectTrialTool.ToolOrder, USASubSubjectToolMarkEntryDet.Mark,CSTR( IIF (ISNULL(USASubSubjectToolMarkEntryDet.Mark),iiF(  USASubSubjectTrialMarkEntryDet.Attendance=""A""," & strSQL(strABSENT_CHARACTER) & ","""" ),USASubSubjectToolMarkEntryDet.Mark)) as ToolMark 
                    , USASubSubjectTrialMarkEntryDet.Attendance, USACourseSubSubjectTrialTool.MaxMark,
                    USASubSubjectTrialMarkEntryDet.Mark AS TotalMark, USACourseSubSubjectTrial.MaxScore
                    FROM USACourseSubjectTrial INNER JOIN ((USAToolMaster INNER JOIN ((USACourseSubSubjectTrial INNER JOIN (USASubjectMaster 
                    INNER JOIN (USACourseSubject INNER JOIN (Courses INNER JOIN (Divisions INNER JOIN ((USACourseSubSubjectTrialTool INNER JOIN ((USASubSubjectTrialMarkEntry 
                    INNER JOIN (USASubSubjectTrialMarkEntryDet INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId) 
                    ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) 
                    ON USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId = USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId) INNER JOIN Students ON USASubSubjectTrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON 
                    (Divisions.DivisionId = USASubSubjectTrialEntryBy.DivisionId) AND (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON (Courses.CourseId = Divisions.CourseId)
                    AND (Courses.CourseID = Students.CourseID) AND (Courses.CourseID = Divisions.CourseID)) ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId)
                    ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId) INNER JOIN USASubjectMaster AS USASubjectMaster_1 ON (USASubjectMaster_1.SubjectId = USACourseSubSubjectTrial.SubjectId) 
                    AND (USACourseSubSubjectTrial.SubjectId = USASubjectMaster_1.SubjectId)) ON USAToolMaster.ToolId = USACourseSubSubjectTrialTool.ToolId) 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId
                    WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ")
                    AND ((USACourseSubSubjectTrial.SubjectId) In (" & cboSubSubject.Tag & ")) AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))
                    ORDER BY Students.ClassNo, Students.Name, USACourseSubSubjectTrialTool.ToolId", conSchool)

        ' The report is built only when at least one mark has been entered for the selection.
        If dt_ENtryMain.Rows.Count > 0 Then
            ' Clone copies the columns without rows; ImportRow later fills them by matching column
            ' names.
            dt_ENtry = dt_Student.Clone
            ' One row per distinct admission number from the blank grid; this fixes the student
            ' order used below.
            dt_Dist = dt_Student.DefaultView.ToTable(True, "AdmissionNo")
            For iCount As Integer = 0 To dt_Dist.Rows.Count - 1
                ' The admission number is concatenated into the filter expression without quotes.
                Dim rowArray() As DataRow = dt_ENtryMain.Select("AdmissionNo=" & dt_Dist.Rows(iCount).Item("AdmissionNo"))
                ' A student with any entered rows gets only those rows. A student with none gets
                ' their blank-grid rows, so every student in dt_Dist appears in the report table.
                If rowArray.Length > 0 Then
                    For jCount As Integer = 0 To rowArray.Count - 1
                        dt_ENtry.ImportRow(rowArray(jCount))
                    Next
                Else

                    rowArray = dt_Student.Select("AdmissionNo=" & dt_Dist.Rows(iCount).Item("AdmissionNo"))
                    If rowArray.Length > 0 Then
                        For jCount As Integer = 0 To rowArray.Count - 1
                            dt_ENtry.ImportRow(rowArray(jCount))
                        Next

                    End If
                End If
            Next

            If dt_ENtry.Rows.Count > 0 Then 'Add Total
                Dim iTotalMaxscore As Integer = 0
                ' Distinct sub-subject ids actually present in the merged rows.
                dt_Subject = dt_ENtry.DefaultView.ToTable(True, "SubjectId")
                Dim strSubjectID As String
                Dim MaxScore As Hashtable
                Dim dr As DataRow
                If dt_Subject.Rows.Count > 0 Then
                    ' Joins the distinct SubjectIds into a comma list for the IN clause below; ids
                    ' 5 and 7 give "5,7".
                    For iRowCount As Integer = 0 To dt_Subject.Rows.Count - 1
                        If iRowCount = 0 Then
                            strSubjectID = dt_Subject.Rows(iRowCount).Item("SubjectId")
                        Else
                            If strSubjectID = "" Then
                                strSubjectID = dt_Subject.Rows(iRowCount).Item("SubjectId")
                            Else
                                strSubjectID = strSubjectID & "," & dt_Subject.Rows(iRowCount).Item("SubjectId")
                            End If

                        End If


                    Next
                End If
                'Add Column
                dt_ENtry.Columns.Add("TotalPerc")
                dt_ENtry.Columns.Add("TotalGrade")
                dt_ENtry.Columns.Add("GrandTotal")
                dt_ENtry.Columns.Add("GrandPerc")
                dt_ENtry.Columns.Add("GrandGrade")

                ' Reads the maximum score of each sub-subject trial for the selected course
                ' subject, term and trial; the loop below sums them into iTotalMaxscore, so scores
                ' of 20 and 30 give 50.
                dt_Mark = getDataTable("SELECT DISTINCT USACourseSubSubjectTrial.MaxScore, USACourseSubSubjectTrial.SubjectId, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId
                                    FROM USACourseSubjectTrial INNER JOIN (USACourseSubject INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId
                                    WHERE (((USACourseSubSubjectTrial.SubjectId) In (" & strSubjectID & ")) AND ((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))", conSchool)
                If dt_Mark.Rows.Count > 0 Then
                    For iSubCount As Integer = 0 To dt_Mark.Rows.Count - 1
                        iTotalMaxscore += dt_Mark.Rows(iSubCount).Item("MaxScore")
                    Next

                End If
                Dim iTotalMark As Decimal
                Dim iTotalPerc As Decimal
                Dim strTotalGrade As String
                ' Grand total per student: the sum of the Mark column over that student's rows.
                For iNameCount As Integer = 0 To dt_Dist.Rows.Count - 1
                    iTotalMark = 0
                    Dim rowArray() As DataRow = dt_ENtry.Select("AdmissionNo=" & dt_Dist.Rows(iNameCount).Item("AdmissionNo"))
                    If rowArray.Count > 0 Then
                        For jSubCount As Integer = 0 To rowArray.Count - 1
                            ' Rows whose Mark reads as empty through uNullStr, such as blank-grid
                            ' rows, add nothing.
                            If uNullStr(rowArray(jSubCount).Item("Mark")) <> "" Then
                                iTotalMark = iTotalMark + rowArray(jSubCount).Item("Mark")
                            End If

                        Next
                        ' A zero total skips the grade lookup and is reported as 0 percent with
                        ' grade "E".
                        If iTotalMark = 0 Then
                            iTotalPerc = 0
                            strTotalGrade = "E"
                        Else
                            ' Percentage of the summed maximum, rounded by ourRound: 37 out of 50
                            ' gives 74. The grade is the one whose Min–Max percentage range,
                            ' within the grade type of the course's part 1, contains that value.
                            ' An iTotalMaxscore of 0 makes the Decimal division throw, which ends
                            ' in btnView_Click's handler.
                            iTotalPerc = ourRound(((iTotalMark / iTotalMaxscore) * 100))
                            strTotalGrade = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & iTotalPerc & " And MaxPercentage >= " & iTotalPerc & "", Nothing)

                        End If

                        ' The same grand values are written to each of the student's rows, so the
                        ' report can read them from any row.
                        For Each dr In dt_ENtry.Select("AdmissionNo=" & dt_Dist.Rows(iNameCount).Item("AdmissionNo"))
                            dr.SetField("GrandTotal", iTotalMark)
                            dr.SetField("GrandPerc", iTotalPerc)
                            dr.SetField("GrandGrade", strTotalGrade)
                        Next
                    End If
                Next
                Dim iTotalPercSub As Decimal = 0
                Dim strTotalGradeSub As String
                Dim dt_DistTotalMark As DataTable
                dt_DistTotalMark = New DataTable
                ' One row per distinct SubjectId and MaxScore pair from dt_Mark.
                dt_DistTotalMark = dt_Mark.DefaultView.ToTable(True, "SubjectId", "MaxScore")
                For iTotalMarkCount = 0 To dt_DistTotalMark.Rows.Count - 1
                    ' This inner pass runs once per distinct pair, so each row's percentage and
                    ' grade are recomputed on every pass from the same inputs.
                    For iSubjectTotalCount As Integer = 0 To dt_ENtry.Rows.Count - 1
                        ' Only rows that carry a trial total get a percentage and grade; 18 out of
                        ' a MaxScore of 25 gives 72.
                        If uNullStr(dt_ENtry.Rows(iSubjectTotalCount).Item("TotalMark")) <> "" Then
                            Dim iTotalMarkSub As Double = dt_ENtry.Rows(iSubjectTotalCount).Item("TotalMark")
                            ' Divides by the row's MaxScore as loaded by the entry query, before
                            ' the assignment below can overwrite it.
                            iTotalPercSub = ourRound(((dt_ENtry.Rows(iSubjectTotalCount).Item("TotalMark") / dt_ENtry.Rows(iSubjectTotalCount).Item("MaxScore")) * 100))
                            strTotalGradeSub = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & iTotalPercSub & " And MaxPercentage >= " & iTotalPercSub & "", Nothing)
                            dt_ENtry.Rows(iSubjectTotalCount).Item("TotalMark") = iTotalMarkSub
                            dt_ENtry.Rows(iSubjectTotalCount).Item("TotalPerc") = iTotalPercSub
                            dt_ENtry.Rows(iSubjectTotalCount).Item("TotalGrade") = strTotalGradeSub
                        End If

                        ' Copies the matching sub-subject's maximum onto the row, so blank-grid
                        ' rows, whose MaxScore began empty, also carry it.
                        If dt_DistTotalMark.Rows(iTotalMarkCount).Item("SubjectId") = dt_ENtry.Rows(iSubjectTotalCount).Item("SubjectId") Then
                            dt_ENtry.Rows(iSubjectTotalCount).Item("MaxScore") = dt_DistTotalMark.Rows(iTotalMarkCount).Item("MaxScore")
                        End If
                    Next
                Next 'Add Total

                ' Despite its name, this hashtable carries the report's parameters: school name
                ' and place, the selected texts, the summed maximum and two flags.
                MaxScore = New Hashtable
                MaxScore.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
                MaxScore.Add("StrPlace", gSchoolPlace)
                MaxScore.Add("StrCourse", cboCourse.Text)
                MaxScore.Add("StrDivision", cboDivision.Text)
                MaxScore.Add("StrSubject", cboSubject.Text)

                MaxScore.Add("StrAssessmentType", cboAssessment.Text)
                MaxScore.Add("StrTerm", cboTerm.Text)
                MaxScore.Add("StrAssessment", cboTrial.Text)
                MaxScore.Add("StrGrandTotal", iTotalMaxscore)

                ' StrAdmnNO is 1 when the checkbox is ticked, otherwise 0.
                If chkAdmission.Checked = True Then
                    MaxScore.Add("StrAdmnNO", 1)
                Else
                    MaxScore.Add("StrAdmnNO", 0)
                End If
                ' StrShow is 1 only when all sub-subjects were requested.
                If cboSubSubject.SelectedValue = -9999 Then
                    MaxScore.Add("StrShow", 1)
                Else
                    MaxScore.Add("StrShow", 0)
                End If

                ' Hands dt_ENtry, the dataset name, the report definition file and the parameters
                ' to ViewRpt for the viewer.
                Call ViewRpt(rvSubSubjectToolMarkEnrtyrpt, dt_ENtry, "dsSubSubjectToolMarkEnrtyRpt", "rdlcSubSubjectToolMarkEnrtyRpt.rdlc", MaxScore)

                rvSubSubjectToolMarkEnrtyrpt.Visible = True
                ' The checkbox choice is saved only after a report has been shown.
                Call saveForm_Settings()
            End If
        Else
            ' Reached when no marks at all are entered for the selection.
            uMsgE("No Data for Specified Condition")
            rvSubSubjectToolMarkEnrtyrpt.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Stores the checkbox as 1 or 0 under the key refreshForm reads back; failures go to
    ''' errorTrap.
    ''' </summary>
    Private Sub saveForm_Settings()

        Try
            If chkAdmission.Checked = True Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-SUBSUBTOOL", 1, conReg)

            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-SUBSUBTOOL", 0, conReg)

            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub


#End Region

#Region "Form Events"

    Private Sub frmSubSubjectToolMarkEntryReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call init()
            ' VB does not treat backslash as an escape, so each "\\" stays as two characters in
            ' the string.
            reportPath = Application.StartupPath & "\\Rdlc\\" & "\\RALLEREL\\"
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Change handlers act only when their own combo is the active control, so a list
            ' refilled by code elsewhere does not start a second cascade. ActiveControl can be
            ' Nothing, hence the outer check.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' Skips events where no value is selected.
                    If cboCourse.SelectedValue <> Nothing Then

                        ' Refills every list below the course in the same top-down order as
                        ' fillCombo, each reading the one before it.
                        Call fillDivision()
                        Call fillSubject()
                        Call fillSubSubject()
                        Call fillAssessmentType()
                        Call fillTerm()

                        Call fillAssessment()
                        ' The shown report no longer matches the selection, so it is hidden until
                        ' View is pressed again.
                        rvSubSubjectToolMarkEnrtyrpt.Visible = False
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Restores the cursor in case an earlier step left the wait cursor on.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the course handler, with the cascade starting at the subject list.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    If cboDivision.SelectedValue <> Nothing Then

                        Call fillSubject()
                        Call fillSubSubject()
                        Call fillAssessmentType()
                        Call fillTerm()
                        Call fillAssessment()
                        rvSubSubjectToolMarkEnrtyrpt.Visible = False
                        cboDivision.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Refills from the sub-subject list downward.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then

                        Call fillSubSubject()
                        Call fillAssessmentType()
                        Call fillTerm()
                        Call fillAssessment()
                        rvSubSubjectToolMarkEnrtyrpt.Visible = False
                        cboSubject.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Changing the sub-subject refills assessment types, terms and trials; each of these either
    ''' rebuilds the Tag or reads the new value.
    ''' </summary>
    Private Sub cboSubSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubSubject" Then
                    If cboSubSubject.SelectedValue <> Nothing Then

                        Call fillAssessmentType()
                        Call fillTerm()
                        Call fillAssessment()
                        rvSubSubjectToolMarkEnrtyrpt.Visible = False
                        cboSubSubject.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Only terms and trials depend on the assessment type.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then

                        Call fillTerm()
                        Call fillAssessment()
                        rvSubSubjectToolMarkEnrtyrpt.Visible = False
                        cboAssessment.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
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
                    If cboTerm.SelectedValue <> Nothing Then

                        Call fillAssessment()
                        rvSubSubjectToolMarkEnrtyrpt.Visible = False
                        cboTerm.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Nothing depends on the trial, so only the report is hidden.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> Nothing Then

                        rvSubSubjectToolMarkEnrtyrpt.Visible = False
                        cboTrial.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' StrAdmnNO is passed to the report from this checkbox, so a change hides the report until it
    ''' is viewed again.
    ''' </summary>
    Private Sub chkAdmission_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdmission.CheckedChanged
        Try
            rvSubSubjectToolMarkEnrtyrpt.Visible = False
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try

            Me.Cursor = Cursors.WaitCursor
            ' Builds the report only when every required selection is set; otherwise isValidView
            ' shows its own message.
            If isValidView() Then

                Call viewReport()
            End If

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' On failure the report is hidden, so no partial result stays visible.
            Me.Cursor = Cursors.Default
            rvSubSubjectToolMarkEnrtyrpt.Visible = False
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try

            Me.Cursor = Cursors.WaitCursor
            ' Clears and refills every list and restores the saved checkbox setting.
            Call refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


#End Region

#Region "Control Events"

    ''' <summary>
    ''' Enter moves focus down the selection chain. Selecting the next combo also makes it the
    ''' active control, which its change handler requires.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboDivision.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboSubject.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboSubSubject.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubSubject.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboAssessment.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboTerm.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cboTrial.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' From the trial list, Enter moves to the checkbox, and from there to the View
                ' button.
                chkAdmission.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkAdmission_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAdmission.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Moves focus only; the report is produced when View is clicked.
                btnView.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

End Class
