' Validates the course-subject criteria grid before a save. isValidSave is the entry point. It
' reads the tool and criteria max marks, then rejects the save if the grid is disabled, has an
' incomplete row or holds no criteria. After that it queries the database through conSchool and
' refuses the save once criteria or tool marks have been entered. The mark-entry queries call
' getTermId and getTrialId just before concatenating cboTerm.Tag and cboTrial.Tag into their IN
' lists. Each failing check shows a message through uMsgE, moves focus to a relevant control and
' returns False.
Partial Public Class frmCourseSubjectCriteria
    Inherits System.Windows.Forms.Form

#Region "Valid Data Enter in Grid and Existing"
    ''' <summary>
    ''' Returns True when a row has been started but not completed, which blocks the save; it does
    ''' not test whether the grid is empty. A row counts as started if any of its criteria id, order
    ''' or tool-criteria id cells, plus max score when that column is shown, holds a value. Only the
    ''' first incomplete row is reported, with its missing cell selected.
    ''' </summary>
    Private Function isGridEmpty() As Boolean
        Dim myRows As DataGridViewRow
        For Each myRows In dgvCourseSubjectCriteria.Rows
            If maxScoreVisible = True Then
                If (myRows.Cells(cxAssessmentCriteriaId).Value <> Nothing Or myRows.Cells(cxMaxScore).Value <> Nothing Or myRows.Cells(cxCriteriaOrder).Value <> Nothing Or myRows.Cells(cxCourseSubjectToolCriteriaId).Value <> Nothing) Then
                    If myRows.Cells(cxAssessmentCriteriaId).Value Is Nothing Then
                        uMsgE("Select Criteria")
                        dgvCourseSubjectCriteria.ClearSelection()
                        ' The cxAssessmentCriteria cell is selected, not the id cell that was
                        ' tested, so focus lands on the criteria column.
                        myRows.Cells(cxAssessmentCriteria).Selected = True
                        dgvCourseSubjectCriteria.Focus()
                        Return True
                    ElseIf myRows.Cells(cxMaxScore).Value Is Nothing Or Val(myRows.Cells(cxMaxScore).Value) <= 0 Then
                        uMsgE("Enter Max.Mark")
                        dgvCourseSubjectCriteria.ClearSelection()
                        myRows.Cells(cxMaxScore).Selected = True
                        dgvCourseSubjectCriteria.Focus()
                        Return True
                    ElseIf myRows.Cells(cxCriteriaOrder).Value Is Nothing Or Val(myRows.Cells(cxCriteriaOrder).Value) <= 0 Then
                        uMsgE("Enter Criteria Order")
                        dgvCourseSubjectCriteria.ClearSelection()
                        myRows.Cells(cxCriteriaOrder).Selected = True
                        dgvCourseSubjectCriteria.Focus()
                        Return True
                    End If
                End If
            Else
                ' Without the max score column only criteria and order are required, and a max
                ' score value alone does not mark the row as started.
                If (myRows.Cells(cxAssessmentCriteriaId).Value <> Nothing Or myRows.Cells(cxCriteriaOrder).Value <> Nothing Or myRows.Cells(cxCourseSubjectToolCriteriaId).Value <> Nothing) Then
                    If myRows.Cells(cxAssessmentCriteriaId).Value Is Nothing Then
                        uMsgE("Select Criteria")
                        dgvCourseSubjectCriteria.ClearSelection()
                        myRows.Cells(cxAssessmentCriteria).Selected = True
                        dgvCourseSubjectCriteria.Focus()
                        Return True
                    ElseIf myRows.Cells(cxCriteriaOrder).Value Is Nothing Or Val(myRows.Cells(cxCriteriaOrder).Value) <= 0 Then
                        uMsgE("Enter Criteria Order")
                        dgvCourseSubjectCriteria.ClearSelection()
                        myRows.Cells(cxCriteriaOrder).Selected = True
                        dgvCourseSubjectCriteria.Focus()
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns True only when every row's cxAssessmentCriteria cell is empty; the loop stops at the
    ''' first filled cell with gridEmpty set to False.
    ''' </summary>
    Private Function gridNoData() As Boolean
        Dim gridEmpty As Boolean

        For i As Integer = 0 To dgvCourseSubjectCriteria.RowCount - 1
            If dgvCourseSubjectCriteria.Rows(i).Cells(cxAssessmentCriteria).Value <> Nothing Then
                gridEmpty = False
                Exit For
            Else
                gridEmpty = True
            End If
        Next

        If gridEmpty = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reports whether criteriaId already appears in a row other than index. The scan stops at the
    ''' first row with no criteria id, so rows after a blank one are not checked. For example, with
    ''' ids 5, 7, blank, 9, looking for 9 returns False.
    ''' </summary>
    Private Function isExistCriteria(ByVal criteriaId As Integer, ByVal index As Integer) As Boolean
        For jx As Integer = 0 To dgvCourseSubjectCriteria.RowCount - 1
            If Not dgvCourseSubjectCriteria.Rows(jx).Cells(cxAssessmentCriteriaId).Value = Nothing Then
                If Not jx = index Then
                    If criteriaId = dgvCourseSubjectCriteria.Rows(jx).Cells(cxAssessmentCriteriaId).Value Then
                        Return True
                    End If
                End If
            Else
                Exit For
            End If
        Next
        Return False
    End Function

    Private Function isExistinToolMarkEntry() As Boolean
        Dim strSql As String
        Dim res As Object
        Dim cmd As New OleDb.OleDbCommand

        ' getTermId runs before the SQL is built because cboTerm.Tag is concatenated straight into
        ' the IN list rather than passed as a parameter.
        getTermId()
        strSql = "SELECT 1
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubjectTrialTool INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
WHERE (((USACoursePart.CourseId)=?) AND ((USACoursePart.CoursePartId)=?) AND ((USACourseSubjectAssessment.CourseSubjectId)=?) AND ((USACourseSubjectAssessment.CourseSubjectAssessmentId)=?)AND ((USACourseSubjectTrial.TrialId)=?) AND ((USACourseSubjectTrial.TermId) in (" & cboTerm.Tag & ")))"

        ' OleDb binds ? placeholders by position and ignores the names, so the AddWithValue calls
        ' below must stay in the same order as the ? marks: course, part, subject, assessment,
        ' trial.
        cmd = New OleDb.OleDbCommand(strSql, conSchool)
        cmd.Parameters.AddWithValue("@CourseId", cboCourse.SelectedValue)
        cmd.Parameters.AddWithValue("@CoursePartId", cboPart.SelectedValue)
        cmd.Parameters.AddWithValue("@CourseSubjectId", cboSubject.SelectedValue)
        cmd.Parameters.AddWithValue("@CourseSubjectAssessmentId", cboAssessment.SelectedValue)
        cmd.Parameters.AddWithValue("@TrialId", cboTrial.SelectedValue)
        res = cmd.ExecuteScalar
        ' ExecuteScalar gives Nothing when no row matches, and Nothing = 1 evaluates to False, so
        ' only a found mark entry returns True.
        If res = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function isExistinCriteriaMarkEntry() As Boolean
        Dim strSql As String
        Dim res As Object
        Dim cmd As New OleDb.OleDbCommand

        getTermId()
        ' Here the trial goes into an IN list from cboTrial.Tag rather than a parameter, so only
        ' five values are bound below.
        getTrialId()
        strSql = "SELECT 1 From
((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN (USACourseSubjectToolCriteria INNER JOIN USACriteriaMarkEntryDet ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) INNER JOIN USAToolMaster ON USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId
WHERE  (((USACoursePart.CourseId)=?) AND ((USACoursePart.CoursePartId)=?) AND ((USACourseSubjectAssessment.CourseSubjectId)=?) AND ((USACourseSubjectAssessment.CourseSubjectAssessmentId)=?) AND ((USACourseSubjectTrial.TrialId)in (" & cboTrial.Tag & ")) AND ((USACourseSubjectTrial.TermId) in (" & cboTerm.Tag & ")) AND ((USAToolMaster.ToolId)=?))"
        ' Parameter order matches the five ? marks: course, part, subject, assessment, then tool.
        cmd = New OleDb.OleDbCommand(strSql, conSchool)
        cmd.Parameters.AddWithValue("@CourseId", cboCourse.SelectedValue)
        cmd.Parameters.AddWithValue("@CoursePartId", cboPart.SelectedValue)
        cmd.Parameters.AddWithValue("@CourseSubjectId", cboSubject.SelectedValue)
        cmd.Parameters.AddWithValue("@CourseSubjectAssessmentId", cboAssessment.SelectedValue)
        cmd.Parameters.AddWithValue("@ToolId", cboTool.SelectedValue)
        res = cmd.ExecuteScalar
        If res = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs the checks in a fixed order and returns True only if all pass. Grid checks come before
    ''' the database queries, and the mark-entry checks come before the max-mark comparisons.
    ''' </summary>
    Private Function isValidSave() As Boolean
        Dim maxMarkSubjectTools, maxMarkCriteria As Double

        calc_Total()
        If maxScoreVisible = True Then
            ' Val returns a Double that is kept as is, so fractional marks such as "12.5" are
            ' compared without rounding.
            maxMarkSubjectTools = Val(txtMaxMark.Text)
            maxMarkCriteria = Val(txtCriteriaMaxmark.Text)
        Else
            ' Zeroing both totals makes both max-mark comparisons below false, so hidden max
            ' scores never block a save.
            maxMarkSubjectTools = 0
            maxMarkCriteria = 0
        End If


        If dgvCourseSubjectCriteria.Enabled = False Then
            uMsgE("No data to save")
            cboSection.Focus()
            Return False
        End If

        If isGridEmpty() Then Return False

        ' Rows(0) exists here, since gridNoData can only return True after visiting at least one
        ' row.
        If gridNoData() Then
            uMsgE("No data to save")
            dgvCourseSubjectCriteria.ClearSelection()
            dgvCourseSubjectCriteria.Rows(0).Cells(cxAssessmentCriteria).Selected = True
            dgvCourseSubjectCriteria.Focus()
            Return False
        End If

        If isExistinCriteriaMarkEntry() = True Then
            uMsgE("Can't Save; Criteria Mark Entry already done.")
            btnShow.Focus()
            Return False
        End If

        If isExistinToolMarkEntry() = True Then
            uMsgE("Can't Save; Tool Mark Entry already done.")
            btnShow.Focus()
            Return False
        End If

        ' For part gcnstPart1 with a term other than -9999 and a trial other than -9999 or -9998,
        ' a criteria total below the tool max is rejected. For example, tools 20 and criteria 15
        ' fail here, while for other parts 15 passes. The And operators do not short-circuit, so
        ' every comparison is evaluated.
        If cboPart.Text = gcnstPart1 And cboTerm.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 And maxMarkCriteria < maxMarkSubjectTools Then
            uMsgE("Total max.score of criterias of subject '" & cboSubject.Text & "' is not equal to max.score set to the tools for this assessment.")
            dgvCourseSubjectCriteria.Focus()
            Return False
        End If

        ' When validAllotment reports True, the grid is refilled with fillGrid before returning
        ' False.
        If validAllotment() = True Then
            uMsgE("Can't Save; Subject already Uploaded.")
            btnSave.Focus()
            fillGrid()
            Return False
        End If
        ' A criteria total above the tool max fails for every part. For example, tools 20 and
        ' criteria 25 give "Total exceeds the limit", while a total equal to the max passes. When
        ' the term holds -9999 or the trial holds -9999 or -9998, no limit is checked.
        If (cboTerm.SelectedValue <> -9999) And cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
            If (maxMarkCriteria > maxMarkSubjectTools) Then
                uMsgE("Total exceeds the limit")
                dgvCourseSubjectCriteria.Focus()
                Return False
            Else
                Return True
            End If

        Else
            Return True
        End If
    End Function

#End Region

End Class
