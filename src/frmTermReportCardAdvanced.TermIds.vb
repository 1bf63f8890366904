' Builds the term-id lists that several term combo boxes on the report card form keep in their
' Tag, fills the attendance term list, loads graph layout settings, creates the graph data table
' and finds the class teacher's signature path. Each get..._TermId routine reads its combo's
' selection and writes either a comma-separated id list or a single id into that combo's Tag,
' ready for a SQL IN clause such as the ones in fillAttendanceTerm. fillAttendanceTerm calls
' getScholastic_TermId first and then uses cboTerm.Tag, or a course-based query, to decide which
' terms the attendance combo offers. Graph layout values come from stored form settings, with
' fixed fallbacks for each of the two tools modes.
Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    Private Sub fillAttendanceTerm()
        ' Detaching the data source first lets the combo be rebuilt from scratch; if no branch
        ' below matches, it is left unbound.
        cboAttendanceTerm.DataSource = Nothing

        ' Must run before the checks below, because the IN clauses read cboTerm.Tag, which is
        ' rebuilt here from the current term selection.
        getScholastic_TermId()
        ' Both tests are always evaluated, since And does not short-circuit; this branch covers
        ' any course other than -99999 with any term other than -9998.
        If cboCourse.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9998 Then
            If cboTerm.SelectedValue <> -9999 Then
                ' For a single chosen term, cboTerm.Tag holds just that id, so the list shows one
                ' term.
                If cboTerm.SelectedValue <> Nothing Then
                    ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId IN(" & cboTerm.Tag & ")", cboAttendanceTerm, conSchool, False, False, True, False, False, "2", "Asc")
                End If
            Else
                ' For the -9999 term choice the joined Tag list is not used; the terms come
                ' instead from trials set on assessments of subjects in parts of the selected
                ' course, and DISTINCT keeps a term that appears in several trials from repeating.
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboAttendanceTerm, conSchool, False, False, True, False, False, "2", "Asc")
            End If
        ElseIf cboCourse.SelectedValue = -99999 Then
            ' WHERE 1=2 matches no rows, so for course -99999 the combo is bound to an empty list.
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboAttendanceTerm, conSchool, False, False, True, False, False, "2", "Asc")
        ElseIf (cboTerm.SelectedValue = -9998 And cboTerm.Tag <> Nothing) Or (cboTerm.SelectedValue = -9999 And cboTerm.Tag <> Nothing) Then
            ' Reached only when the course is not -99999 and the term is -9998, so the ids come
            ' from cboTermId through the Tag set by getScholastic_TermId.
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE TermId IN(" & cboTerm.Tag & ")", cboAttendanceTerm, conSchool, False, False, True, False, False, "2", "Asc")
        End If
    End Sub

    Private Sub getDtGraph()

        ' A new table replaces any earlier one and drops its rows; columns added by name alone are
        ' of type String, so the percentages are held as text.
        dtGraph = New DataTable
        dtGraph.Columns.Add("SubjectName")
        dtGraph.Columns.Add("MarkInPer")
        dtGraph.Columns.Add("MaxPer")
        dtGraph.Columns.Add("AvgPer")
        dtGraph.Columns.Add("TermId")

    End Sub

    Private Sub getGraphSavedData()
        ' The checkbox picks between two separate sets of keys, CASE1 and CASE2, so each mode
        ' keeps its own graph layout.
        If chkShowTools.Checked Then
            txtGraphLeft.Text = getFormSettings(Me.Name, "CASE1_GRAPH_LEFT", conReg)
            txtGraphHeight.Text = getFormSettings(Me.Name, "CASE1_GRAPH_HEIGHT", conReg)
            txtGraphWidth.Text = getFormSettings(Me.Name, "CASE1_GRAPH_WIDTH", conReg)
            txtGraphHeightPholder.Text = getFormSettings(Me.Name, "CASE1_GRAPH_PLACEHOLDER_HEIGHT", conReg)

            ' A stored value that is missing or blank falls back to a fixed default; the numeric
            ' literal is converted to text when assigned to Text.
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 8.4
            End If
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 6.8
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 10.2
            End If
            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

        Else
            txtGraphLeft.Text = getFormSettings(Me.Name, "CASE2_GRAPH_LEFT", conReg)
            txtGraphHeight.Text = getFormSettings(Me.Name, "CASE2_GRAPH_HEIGHT", conReg)
            txtGraphWidth.Text = getFormSettings(Me.Name, "CASE2_GRAPH_WIDTH", conReg)
            txtGraphHeightPholder.Text = getFormSettings(Me.Name, "CASE2_GRAPH_PLACEHOLDER_HEIGHT", conReg)

            ' Same fallback rule with this mode's defaults; only the placeholder height default,
            ' 5, is shared by both modes.
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 0.49
            End If
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 5
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 18.1
            End If
            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

        End If
    End Sub

    Private Sub getCo_Scholastic_TermId()
        ' Reset first, so a -9999 selection with fewer than three items leaves an empty string
        ' rather than the previous list.
        cbocoScholasticTerm.Tag = ""
        If cbocoScholasticTerm.SelectedValue = -9999 Then
            ' Items from index 2 onward are joined, so the first two entries are skipped; items 2,
            ' 3 and 4 with Ids 5, 7 and 9 give "5,7,9".
            For i = 2 To cbocoScholasticTerm.Items.Count - 1

                ' The first joined id is written without a leading comma; each later one appends a
                ' comma and its id.
                If i = 2 Then
                    Dim dv As DataRowView = cbocoScholasticTerm.Items.Item(i)
                    cbocoScholasticTerm.Tag = dv.Item("Id").ToString
                Else
                    Dim dv As DataRowView = cbocoScholasticTerm.Items.Item(i)
                    cbocoScholasticTerm.Tag += "," & dv.Item("Id").ToString
                End If

            Next
        ElseIf cbocoScholasticTerm.SelectedValue = -9998 Then
            ' For -9998 the Tag is copied from cboTermCoSchoId instead of being built from the
            ' items.
            cbocoScholasticTerm.Tag = cboTermCoSchoId
        Else
            ' Any other selection puts the selected id itself in the Tag.
            cbocoScholasticTerm.Tag = cbocoScholasticTerm.SelectedValue
        End If
    End Sub

    Private Sub getScholastic_TermId()
        ' Same steps as the co-scholastic routine, with cboTermId supplying the -9998 value.
        cboTerm.Tag = ""
        If cboTerm.SelectedValue = -9999 Then
            For i = 2 To cboTerm.Items.Count - 1

                If i = 2 Then
                    Dim dv As DataRowView = cboTerm.Items.Item(i)
                    cboTerm.Tag = dv.Item("Id").ToString
                Else
                    Dim dv As DataRowView = cboTerm.Items.Item(i)
                    cboTerm.Tag += "," & dv.Item("Id").ToString
                End If

            Next
        ElseIf cboTerm.SelectedValue = -9998 Then
            cboTerm.Tag = cboTermId
        Else
            cboTerm.Tag = cboTerm.SelectedValue
        End If
    End Sub

    Private Sub getRemarks_TermId()
        ' Same steps for the remarks combo, with cboTermRemarksId for -9998.
        cboTermRemark.Tag = ""
        If cboTermRemark.SelectedValue = -9999 Then
            For i = 2 To cboTermRemark.Items.Count - 1

                If i = 2 Then
                    Dim dv As DataRowView = cboTermRemark.Items.Item(i)
                    cboTermRemark.Tag = dv.Item("Id").ToString
                Else
                    Dim dv As DataRowView = cboTermRemark.Items.Item(i)
                    cboTermRemark.Tag += "," & dv.Item("Id").ToString
                End If

            Next
        ElseIf cboTermRemark.SelectedValue = -9998 Then
            cboTermRemark.Tag = cboTermRemarksId
        Else
            cboTermRemark.Tag = cboTermRemark.SelectedValue
        End If
    End Sub

    Private Sub getGraph_TermId()
        ' Same steps for the graph term combo, with cboTermGraphId for -9998.
        cboTermGraph.Tag = ""
        If cboTermGraph.SelectedValue = -9999 Then
            For i = 2 To cboTermGraph.Items.Count - 1

                If i = 2 Then
                    Dim dv As DataRowView = cboTermGraph.Items.Item(i)
                    cboTermGraph.Tag = dv.Item("Id").ToString
                Else
                    Dim dv As DataRowView = cboTermGraph.Items.Item(i)
                    cboTermGraph.Tag += "," & dv.Item("Id").ToString
                End If

            Next
        ElseIf cboTermGraph.SelectedValue = -9998 Then
            cboTermGraph.Tag = cboTermGraphId
        Else
            cboTermGraph.Tag = cboTermGraph.SelectedValue
        End If
    End Sub

    Private Sub getAttendance_TermId()
        ' Same steps for the attendance combo, with cboAttendanceTermId for -9998; the items
        ' joined are whatever fillAttendanceTerm last bound.
        cboAttendanceTerm.Tag = ""
        If cboAttendanceTerm.SelectedValue = -9999 Then
            For i = 2 To cboAttendanceTerm.Items.Count - 1

                If i = 2 Then
                    Dim dv As DataRowView = cboAttendanceTerm.Items.Item(i)
                    cboAttendanceTerm.Tag = dv.Item("Id").ToString
                Else
                    Dim dv As DataRowView = cboAttendanceTerm.Items.Item(i)
                    cboAttendanceTerm.Tag += "," & dv.Item("Id").ToString
                End If

            Next
        ElseIf cboAttendanceTerm.SelectedValue = -9998 Then
            cboAttendanceTerm.Tag = cboAttendanceTermId
        Else
            cboAttendanceTerm.Tag = cboAttendanceTerm.SelectedValue
        End If
    End Sub

    Private Sub getClassTeacherDetails()
        ' The division id comes from the division combo's current selection and is concatenated
        ' into the query text.
        strQry = "SELECT Divisions.DivisionID, Divisions.ClassTeacher FROM Divisions where DivisionId=" & cboDivision.SelectedValue
        dtClassTeacher = getDataTable(strQry, conSchool)
        If dtClassTeacher.Rows.Count > 0 Then
            ' Only the first row is used, and the path is the data folder, a fixed signature
            ' subfolder and the ClassTeacher value; when no row is found,
            ' classTeacherSignaturePath keeps its earlier value.
            classTeacherSignaturePath = gDataPath & "linkedFiles/Staff/Signature/" & dtClassTeacher.Rows(0).Item("ClassTeacher")
        End If
    End Sub

End Class
