' Lays out and fills the assessment-criteria grid and checks the combo selections before criteria
' are viewed. initGrid and initFillGrid build the same eight columns with 25 placeholder rows.
' fillGrid loads rows from getCourseSubjectCriteria and marks each one as existing or new against
' getCriteriaId. It then hands the grid to updateGridStatus, which sets colours, read-only state
' and serial numbers and ends in firstRowStyle; the form-level existCriteria flag links those two
' methods. isMaxscoreView, run from isValidView, leaves in maxscoreTrial the single tool maximum
' mark for the selection, or -1 when it cannot settle one.
Partial Public Class frmCourseSubjectCriteria
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the grid into its idle state: disabled, 25 blank rows all in the inactive colour, and
    ''' nothing selected. Cells are later addressed through cx constants, so this column order and
    ''' the numeric indices passed below must stay in step with them.
    ''' </summary>
    Private Sub initGrid()
        dgvCourseSubjectCriteria.Enabled = False
        dgvCourseSubjectCriteria.Rows.Clear()
        dgvCourseSubjectCriteria.Columns.Clear()
        Call mdlDataGridView.uDgdfillHeader(dgvCourseSubjectCriteria, {"CourseSubjectToolCriteriaId", "CourseSubjectTrialToolId", "CriteriaId", "Sl.No.", "Assessment Criteria", "Max. Mark", "Criteria Order", "ExistCriteria"})
        Call mdlDataGridView.uDgdSetColumnWidthAuto(dgvCourseSubjectCriteria, {0, 0, 0, 0.75, 5, 1, 1, 0})
        Call mdlDataGridView.udgdColumnAlign(dgvCourseSubjectCriteria, DataGridViewContentAlignment.MiddleLeft, 4)
        Call mdlDataGridView.udgdColumnAlign(dgvCourseSubjectCriteria, DataGridViewContentAlignment.MiddleRight, 5)
        Call mdlDataGridView.udgdColumnAlign(dgvCourseSubjectCriteria, DataGridViewContentAlignment.MiddleCenter, 3, 6)
        Call mdlDataGridView.udgdColumnNotSortable(dgvCourseSubjectCriteria, {0, 1, 2, 3, 4, 5, 6, 7})
        dgvCourseSubjectCriteria.Rows.Add(25)
        dgvCourseSubjectCriteria.GridColor = Color.Gray
        dgvCourseSubjectCriteria.RowHeadersVisible = False
        For Each r As DataGridViewRow In dgvCourseSubjectCriteria.Rows
            r.DefaultCellStyle.BackColor = gInactiveRowColor
        Next
        dgvCourseSubjectCriteria.ClearSelection()
    End Sub
    ''' <summary>
    ''' Editable variant of the layout. Headers gain a star on the three fields the user fills, and
    ''' 25 rows are added in the inactive colour. The current row is opened for entry with Sl.No. 1.
    ''' Sl.No. is read-only for the whole column because updateGridStatus renumbers it.
    ''' </summary>
    Private Sub initFillGrid()
        dgvCourseSubjectCriteria.Columns.Clear()
        'to fill the header caption of dgvCourseSubjectCriteria
        Call mdlDataGridView.uDgdfillHeader(dgvCourseSubjectCriteria, {"CourseSubjectToolCriteriaId", "CourseSubjectTrialToolId", "CriteriaId", "Sl.No.", "Assessment Criteria *", "Max. Mark *", "Criteria Order *", "ExistCriteria"})

        Call mdlDataGridView.uDgdSetColumnWidthAuto(dgvCourseSubjectCriteria, {0, 0, 0, 0.75, 5, 1, 1.2, 0})
        Call mdlDataGridView.udgdColumnAlign(dgvCourseSubjectCriteria, DataGridViewContentAlignment.MiddleLeft, 4)
        Call mdlDataGridView.udgdColumnAlign(dgvCourseSubjectCriteria, DataGridViewContentAlignment.MiddleRight, 5)
        Call mdlDataGridView.udgdColumnAlign(dgvCourseSubjectCriteria, DataGridViewContentAlignment.MiddleCenter, 3, 6)
        Call mdlDataGridView.udgdColumnNotSortable(dgvCourseSubjectCriteria, {0, 1, 2, 3, 4, 5, 6, 7})
        With dgvCourseSubjectCriteria
            .RowHeadersVisible = False

            .Rows.Add(25)
            .DefaultCellStyle.BackColor = gInactiveRowColor
            .Rows(0).Cells(cxSlno).Value = 1
            .CurrentRow.DefaultCellStyle.BackColor = Color.White
            .CurrentRow.ReadOnly = False
            .Columns(cxSlno).ReadOnly = True
            Call updateGridStatus(dgvCourseSubjectCriteria)
        End With
    End Sub
    ''' <summary>
    ''' Reloads the grid for the current combo selections. dtCriteriaId stays in a form field, while
    ''' dtSubCriteria is disposed once its values are copied into cells. After filling,
    ''' updateGridStatus runs before calc_Total, and the Max. Mark column is shown or hidden from
    ''' maxScoreVisible.
    ''' </summary>
    Private Sub fillGrid()
        Dim dtSubCriteria As New DataTable
        dtCriteriaId = getCriteriaId()
        dtSubCriteria = getCourseSubjectCriteria()
        With dgvCourseSubjectCriteria
            .Enabled = True
            .Rows.Clear()
            .Rows.Add(25)
            ' A term of -9999, or a trial of -9999 or -9998, skips loading: only row 0 is numbered
            ' 1 and focused on its criteria cell.
            If cboTerm.SelectedValue = -9999 Or cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                .Rows(0).DefaultCellStyle.BackColor = Color.White
                dgvCourseSubjectCriteria.Rows(0).Cells(cxSlno).Value = 1
                dgvCourseSubjectCriteria.ClearSelection()
                dgvCourseSubjectCriteria.Rows(0).Cells(cxAssessmentCriteria).Selected = True
                dgvCourseSubjectCriteria.Focus()
            Else
                If dtSubCriteria.Rows.Count > 0 Then
                    For i1 As Integer = 0 To dtSubCriteria.Rows.Count - 1
                        ' 25 rows are pre-added, so a 30-criteria result adds one row per pass for
                        ' items 26 to 30.
                        If i1 >= .Rows.Count Then
                            .Rows.Add()
                        End If
                        ' courseSubjectToolCriteriaId and courseSubjectTrialToolId are form
                        ' fields, so after the loop they hold the last loaded row's values.
                        courseSubjectToolCriteriaId = dtSubCriteria.Rows(i1)("CourseSubjectToolCriteriaId")
                        ' ExistCriteria is stored as the text True or False, which
                        ' updateGridStatus compares as a string. An id found in dtCriteriaId marks
                        ' the row as existing, which locks its name and mark.
                        If dtCriteriaId.Select("CourseSubjectToolCriteriaId=" & courseSubjectToolCriteriaId).Length > 0 Then
                            .Rows(i1).Cells(cxExistCriteria).Value = "True"
                        Else
                            .Rows(i1).Cells(cxExistCriteria).Value = "False"
                        End If

                        .Rows(i1).Cells(cxCourseSubjectToolCriteriaId).Value = dtSubCriteria.Rows(i1)("CourseSubjectToolCriteriaId")
                        .Rows(i1).Cells(cxSlno).Value = i1 + 1
                        courseSubjectTrialToolId = dtSubCriteria.Rows(i1)("CourseSubjectTrialToolId")
                        .Rows(i1).Cells(cxCourseSubjectTrialToolId).Value = dtSubCriteria.Rows(i1)("CourseSubjectTrialToolId")
                        .Rows(i1).Cells(cxAssessmentCriteriaId).Value = dtSubCriteria.Rows(i1)("CriteriaId")
                        .Rows(i1).Cells(cxAssessmentCriteria).Value = dtSubCriteria.Rows(i1)("CriteriaName")
                        .Rows(i1).Cells(cxMaxScore).Value = dtSubCriteria.Rows(i1)("MaxMark")
                        .Rows(i1).Cells(cxCriteriaOrder).Value = dtSubCriteria.Rows(i1)("CriteriaOrder")

                    Next
                Else
                    ' No saved criteria: row 0 is opened exactly as in the skipped case above.
                    dgvCourseSubjectCriteria.Rows(0).DefaultCellStyle.BackColor = Color.White
                    dgvCourseSubjectCriteria.Rows(0).Cells(cxSlno).Value = 1
                    dgvCourseSubjectCriteria.ClearSelection()
                    dgvCourseSubjectCriteria.Rows(0).Cells(cxAssessmentCriteria).Selected = True
                    dgvCourseSubjectCriteria.Focus()
                End If
            End If
            dtSubCriteria.Dispose()
            Call updateGridStatus(dgvCourseSubjectCriteria)
            Call calc_Total()
        End With

        ' Hiding Max. Mark also zeroes its slot in the width list, so the other widths are
        ' recomputed without it; the visible case restores the slot to 1.
        If maxScoreVisible = False Then
            dgvCourseSubjectCriteria.Columns(cxMaxScore).Visible = False
            Call mdlDataGridView.uDgdSetColumnWidthAuto(dgvCourseSubjectCriteria, {0, 0, 0, 0.75, 5, 0, 1.2, 0})
        Else
            dgvCourseSubjectCriteria.Columns(cxMaxScore).Visible = True
            Call mdlDataGridView.uDgdSetColumnWidthAuto(dgvCourseSubjectCriteria, {0, 0, 0, 0.75, 5, 1, 1.2, 0})
        End If


    End Sub

    ''' <summary>
    ''' A row counts as filled when Sl.No. has a value. A filled row gets white with all three
    ''' inputs editable; when ExistCriteria is True it gets the inactive colour with only Criteria
    ''' Order editable. Any other row is wiped and locked. Rno advances for every row, so Sl.No.
    ''' always equals position plus one. The loop walks the passed grid, but the colour and row 0
    ''' changes target dgvCourseSubjectCriteria.
    ''' </summary>
    Private Sub updateGridStatus(ByVal grid As DataGridView)
        existCriteria = False
        Dim Rno As Long = 1
        dgvCourseSubjectCriteria.GridColor = Color.Gray
        For Each r As DataGridViewRow In grid.Rows
            If r.Cells(cxSlno).Value IsNot Nothing Then
                ' A missing flag is Nothing, which does not equal True, so such a row is treated
                ' as new.
                If r.Cells(cxExistCriteria).Value = "True" Then
                    existCriteria = True
                    ' Criteria with marks get the inactive colour; only their order stays
                    ' editable, as in CellEnter.
                    r.DefaultCellStyle.BackColor = gInactiveRowColor
                    r.Cells(cxCriteriaOrder).ReadOnly = False ' make it editable
                    r.Cells(cxMaxScore).ReadOnly = True
                    r.Cells(cxAssessmentCriteria).ReadOnly = True
                Else
                    r.DefaultCellStyle.BackColor = Color.White
                    r.Cells(cxCriteriaOrder).ReadOnly = False
                    r.Cells(cxMaxScore).ReadOnly = False
                    r.Cells(cxAssessmentCriteria).ReadOnly = False
                End If
                r.Cells(cxSlno).Value = Rno
            Else
                r.Cells(cxCourseSubjectToolCriteriaId).Value = Nothing
                r.Cells(cxSlno).Value = Nothing
                r.Cells(cxAssessmentCriteriaId).Value = Nothing
                r.Cells(cxAssessmentCriteria).Value = Nothing
                r.Cells(cxMaxScore).Value = Nothing
                r.Cells(cxCriteriaOrder).Value = Nothing
                r.DefaultCellStyle.BackColor = gInactiveRowColor
                r.ReadOnly = True ' make it non-editable
            End If
            Rno = Rno + 1
        Next
        ' When nothing existing was found, the three input cells of row 0 are set editable
        ' whatever the loop did to that row.
        If existCriteria = False Then
            dgvCourseSubjectCriteria.Rows(0).Cells(cxAssessmentCriteria).ReadOnly = False
            dgvCourseSubjectCriteria.Rows(0).Cells(cxMaxScore).ReadOnly = False
            dgvCourseSubjectCriteria.Rows(0).Cells(cxCriteriaOrder).ReadOnly = False
        End If
        firstRowStyle()

    End Sub
    ''' <summary>
    ''' Acts only when updateGridStatus found no existing criteria: row 0 turns white, its inputs
    ''' are set editable, it is numbered 1 and deselected. It reads existCriteria, so it must run
    ''' after that flag is set, and the grid needs at least one row.
    ''' </summary>
    Private Sub firstRowStyle()
        If existCriteria = False Then
            dgvCourseSubjectCriteria.Rows(0).DefaultCellStyle.BackColor = Color.White
            dgvCourseSubjectCriteria.Rows(0).Cells(cxAssessmentCriteria).ReadOnly = False
            dgvCourseSubjectCriteria.Rows(0).Cells(cxMaxScore).ReadOnly = False
            dgvCourseSubjectCriteria.Rows(0).Cells(cxCriteriaOrder).ReadOnly = False
            dgvCourseSubjectCriteria.Rows(0).Cells(cxSlno).Value = 1
            dgvCourseSubjectCriteria.Rows(0).Cells(cxSlno).Selected = False
            dgvCourseSubjectCriteria.Rows(0).Cells(cxAssessmentCriteria).Selected = False
        End If
    End Sub
    ''' <summary>
    ''' Sizes dgvList to the summed height of its rows, stopping once the sum passes the height of
    ''' the passed grid. The test comes before each addition, so the result can overshoot by one
    ''' row: with a limit of 100 and rows of 22, the sum runs 22, 44, 66, 88, 110 and stops at 110.
    ''' </summary>
    Private Sub dgvListAutoHeight(grid As DataGridView)
        Dim totalHeight As Long = 0
        For Each r As DataGridViewRow In dgvList.Rows
            If totalHeight > grid.Height Then
                Exit For
            Else
                totalHeight = totalHeight + r.Height
            End If
        Next
        dgvList.Height = totalHeight
    End Sub
    Private Sub addLastRow()
        ' Appends when the grid is empty or the current row is the last, so there is always a
        ' following row to move into.
        If dgvCourseSubjectCriteria.Rows.Count = 0 OrElse dgvCourseSubjectCriteria.CurrentRow.Index = dgvCourseSubjectCriteria.Rows.Count - 1 Then
            dgvCourseSubjectCriteria.Rows.Add()
        End If
    End Sub
    ''' <summary>
    ''' An emptied grid gets one new row through addLastRow. Otherwise each row holding a
    ''' CourseSubjectToolCriteriaId is renumbered to its position plus one, and rows without that id
    ''' keep their Sl.No.
    ''' </summary>
    Private Sub rowDelete()

        If dgvCourseSubjectCriteria.Rows.Count = 0 Then
            Call addLastRow()
        Else
            For Each r As DataGridViewRow In dgvCourseSubjectCriteria.Rows
                If Not IsNothing(r.Cells(cxCourseSubjectToolCriteriaId).Value) Then
                    r.Cells(cxSlno).Value = r.Index + 1
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Checks the combos in screen order and stops at the first one still at -99999 with a message
    ''' and focus on it. isMaxscoreView runs only when every combo passes. Its True result fails
    ''' validation, and the call may also refresh maxscoreTrial and txtMaxMark.
    ''' </summary>
    Private Function isValidView() As Boolean
        If cboSection.SelectedValue = -99999 Then
            uMsgE("Select Section")
            cboSection.Focus()
            Return False
        ElseIf cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgE("Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE("Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE("Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE("Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf cboTool.SelectedValue = -99999 Then
            uMsgE("Select Tool")
            cboTool.Focus()
            Return False

        ElseIf isMaxscoreView() Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns True only when the marks found disagree, after a message and with maxscoreTrial set
    ''' to -1; every other path returns False. The branch depends on the term and trial combos: real
    ''' values in both; term -9999 with a real trial; trial -9998 or -9999 with a real term; or a
    ''' last case that reads both combos' Tag lists.
    ''' </summary>
    Private Function isMaxscoreView() As Boolean
        Dim d As Integer
        dt = New DataTable
        Dim flag As Boolean = False
        ' Called before the queries that read courseSubTrialId, courseSubjectToolId,
        ' courseSubToolTerm1Id and courseSubToolTerm2Id.
        Call getCourseSubjectTermTrialToolId()
        If cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 And cboTool.SelectedValue <> -99999 Then
            strQry = "SELECT USACourseSubjectTrialTool.MaxMark,TermId
            From USACourseSubjectTrial INNER Join USACourseSubjectTrialTool On USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId Where CourseSubjectAssessmentId = " & cboAssessment.SelectedValue & " And TermId = " & cboTerm.SelectedValue & " And USACourseSubjectTrial.CourseSubjectTrialId = " & courseSubTrialId & " And CourseSubjectTrialToolId = " & courseSubjectToolId
            dt = getDataTable(strQry, conSchool, Nothing)
            ' One trial tool: its mark fills both txtMaxMark and maxscoreTrial. With no row, the
            ' box is blanked and maxscoreTrial keeps its earlier value.
            If dt.Rows.Count > 0 Then
                txtMaxMark.Text = dt.Rows(0)("MaxMark")
                maxscoreTrial = dt.Rows(0)("MaxMark")
                Return False
            Else
                txtMaxMark.Text = ""
                Return False
            End If
        ElseIf cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue = -9999 And cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 And cboTool.SelectedValue <> -99999 Then
            strQry = "Select USACourseSubjectTrialTool.MaxMark,TermId
                      FROM USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId Where CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And CourseSubjectTrialToolId  in (" & courseSubToolTerm1Id & "," & courseSubToolTerm2Id & ") "
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                ' Two rows with equal marks, such as 20 and 20, give 20, while 20 and 25 fail. A
                ' single row is taken as is, more than two rows give -1 without failing, and no
                ' row leaves maxscoreTrial unchanged.
                If dt.Rows.Count = 2 Then
                    If dt.Rows(0)("MaxMark") = dt.Rows(1)("MaxMark") Then
                        maxscoreTrial = dt.Rows(1)("MaxMark")
                        Return False
                    Else
                        maxscoreTrial = -1
                        uMsgE("Tool Max. Mark of Term1 And Term2 are different")
                        Return True
                    End If
                ElseIf dt.Rows.Count = 1 Then
                    maxscoreTrial = dt.Rows(0)("MaxMark")
                Else
                    maxscoreTrial = -1
                End If
            End If
        ElseIf cboAssessment.SelectedValue <> -99999 And ((cboTrial.SelectedValue = -9998 Or cboTrial.SelectedValue = -9999)) And cboTerm.SelectedValue <> -9999 And cboTool.SelectedValue <> -99999 Then
            ' The query inserts cboTrial.Tag as an IN list of trial ids; it is read after
            ' getTrialId runs.
            Call getTrialId()
            strQry = "SELECT USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrial.TrialId, USACourseSubjectTrialTool.MaxMark
FROM USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
    WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId = " & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId in (" & cboTrial.Tag & ")" & " And ToolId = " & cboTool.SelectedValue
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                ' Each mark is compared with the first row's. Marks 20, 20, 25 set the flag at the
                ' third row and stop, while 20, 20, 20 leave 20.
                For i As Integer = 0 To dt.Rows.Count - 1
                    If i = 0 Then
                        d = dt.Rows(0)("MaxMark")
                    Else
                        If d <> dt.Rows(i)("MaxMark") Then
                            flag = True
                            Exit For
                        End If
                    End If
                Next
                If flag = True Then
                    uMsgE("Tool Max. Mark of Assessment are different")
                    maxscoreTrial = -1
                    Return True
                Else
                    maxscoreTrial = d
                End If

            End If
        ElseIf cboAssessment.SelectedValue <> -99999 And ((cboTerm.SelectedValue = -9999 Or cboTrial.SelectedValue <> -9999 Or cboTrial.SelectedValue = -9998) And cboTool.SelectedValue <> -99999) Then

            ' Term and trial ids both come from the combos' Tag lists, so several terms and trials
            ' are matched together.
            strQry = "SELECT USACourseSubjectTrialTool.MaxMark,TermId,CourseSubjectTrialToolId
            FROM USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId Where CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId in (" & cboTerm.Tag & ")  And TrialId in ( " & cboTrial.Tag & ") And ToolId = " & cboTool.SelectedValue
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Both arms compare each mark with the first row's, whatever its term, and the
                    ' Term1 arm also writes d to maxscoreTrial as it goes. Marks 10, 10 give 10,
                    ' while 10, 15 stop at the second row and fail.
                    If dt.Rows(i)("TermId") = gcnstTerm1Id Then
                        If i = 0 Then
                            d = dt.Rows(0)("MaxMark")
                        Else
                            If d <> dt.Rows(i)("MaxMark") Then
                                flag = True
                                Exit For
                            End If
                        End If
                        If flag = True Then
                            uMsgE("Tool Max. Mark of Assessment are different")
                            maxscoreTrial = -1

                            Return True
                        Else
                            maxscoreTrial = d

                        End If
                    Else
                        If i = 0 Then
                            d = dt.Rows(0)("MaxMark")
                        Else
                            If d <> dt.Rows(i)("MaxMark") Then
                                flag = True
                                Exit For
                            End If
                        End If
                    End If
                Next
                If flag = True Then
                    uMsgE("Tool Max. Mark of Assessment are different")
                    maxscoreTrial = -1
                    Return True
                Else
                    maxscoreTrial = d
                End If
            End If
        End If
        ' Reached when no branch applies or a query returns no rows, so the view counts as valid.
        Return False
    End Function
End Class
