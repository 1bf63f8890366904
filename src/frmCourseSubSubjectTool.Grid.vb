' Lets the user view and edit the assessment tools of one sub subject within an assessment, term
' and trial, each with a maximum mark and display order. isValidView checks the combo selections,
' and through isViewable it checks that the max score agrees across terms when the term value is
' -9999. fillGrid then loads the stored tools through getCourseSubToolData, which first resolves
' the trial id in getCourseSubSubTrialId. It marks the tools that already have mark entries and
' passes the grid to updateGridStatus and calc_Total. The methods pass results through shared form
' fields (dt, strQry, existTool and the trial ids), so the order of calls matters.
Partial Public Class frmCourseSubSubjectTool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the view must be blocked. It only checks anything when the term value is
    ''' -9999: it collects the max score of the selected sub subject, assessment and trial for every
    ''' term, then reduces the rows to distinct (TermId, MaxScore) pairs. Row counts other than 1, 2
    ''' or 3, and any other term value, reach End Function with no Return, so Visual Basic returns
    ''' the default False.
    ''' </summary>
    Private Function isViewable() As Boolean
        dt = New DataTable
        Dim dtToolTerm1 As New DataTable
        Dim dtToolTerm2 As New DataTable
        Dim dtToolTerm3 As New DataTable

        If cboTerm.SelectedValue = -9999 Then
            strQry = "SELECT distinct USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.SubjectId, USACourseSubSubjectTrial.MaxScore" & vbCrLf _
                                        & "FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" & vbCrLf _
                                        & "WHERE ((USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & ") AND (USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue & ") AND (USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")"
            dt = getDataTable(strQry, conSchool)
            ' Because rows are distinct on both columns, terms 1 and 2 at 50 give two rows
            ' (1,50),(2,50), so totTrialMaxMark becomes 50. Terms at 50 and 40 also give two rows,
            ' which fails the equality test and sets -1.
            dt = dt.DefaultView.ToTable(True, "TermId", "MaxScore")
            If dt.Rows.Count > 0 Then
                If dt.Rows.Count = 2 Then
                    If dt.Rows(0).Item("MaxScore") = dt.Rows(1).Item("MaxScore") Then
                        totTrialMaxMark = dt.Rows(1).Item("MaxScore")
                        Return False
                    Else
                        totTrialMaxMark = -1
                        uMsgE("Max. Mark of '" + cboSubSubject.Text + "' of Terms are different")
                        Return True
                    End If
                ElseIf dt.Rows.Count = 3 Then
                    Dim trialMax As Integer = dt.Rows(0).Item("MaxScore")
                    If (dt.Rows(1).Item("MaxScore") = trialMax) And (dt.Rows(2).Item("MaxScore") = trialMax) Then
                        totTrialMaxMark = dt.Rows(1).Item("MaxScore")
                        Return False
                    Else
                        totTrialMaxMark = -1
                        uMsgE("Max. Mark of '" + cboSubSubject.Text + "' of Terms are different")
                        Return True
                    End If
                ElseIf dt.Rows.Count = 1 Then
                    If cboTerm.Items.Count = 2 Then
                        totTrialMaxMark = dt.Rows(0).Item("MaxScore")
                        Return False
                    Else
                        totTrialMaxMark = -1
                        uMsgE("Selected Assessment is not set for all Terms")
                        Return True
                    End If

                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Has no declared return type, so it returns an Object holding a Boolean. The checks run in a
    ''' fixed order, and only the first combo left at -99999 is reported and focused.
    ''' </summary>
    Private Function isValidView()
        If cboSection.SelectedValue = -99999 Then
            uMsgE("Select Section")
            cboSection.Focus()
            Return False
        ElseIf cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE("Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf cboSubSubject.SelectedValue = -99999 Then
            uMsgE("Select Sub Subject")
            cboSubSubject.Focus()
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
        ElseIf isViewable() Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the idle layout: seven columns, where the id, tool id and exist-flag columns get
    ''' width 0 and so stay out of view, plus 25 greyed placeholder rows in a disabled grid.
    ''' </summary>
    Private Sub initGrid()
        dgvCourseSubjectTool.Enabled = False
        dgvCourseSubjectTool.Rows.Clear()
        dgvCourseSubjectTool.Columns.Clear()
        uDgdfillHeader(dgvCourseSubjectTool, {"CourseSubSubjectTrialToolId", "Sl.No.", "ToolId", "Assessment Tool", "Max. Mark", "Tool Order", "ExistTool"})
        uDgdSetColumnWidthAuto(dgvCourseSubjectTool, {0, 0.5, 0, 3, 1, 1, 0})
        udgdColumnAlign(dgvCourseSubjectTool, DataGridViewContentAlignment.MiddleLeft, {1, 3, 4, 5})
        uDgdColumnNotSortable(dgvCourseSubjectTool, {0, 1, 2, 3, 4, 5, 6})

        dgvCourseSubjectTool.Rows.Add(25)
        dgvCourseSubjectTool.GridColor = Color.Gray
        dgvCourseSubjectTool.RowHeadersVisible = False

        For Each dgvRow As DataGridViewRow In dgvCourseSubjectTool.Rows
            dgvRow.DefaultCellStyle.BackColor = gInactiveRowColor
        Next
        dgvCourseSubjectTool.ClearSelection()
    End Sub
    ''' <summary>
    ''' Builds the entry layout, with asterisks marking the required columns, and opens only the
    ''' first row for input. updateGridStatus then numbers and locks the rest.
    ''' </summary>
    Private Sub initItemGrid()
        dgvCourseSubjectTool.Columns.Clear()
        uDgdfillHeader(dgvCourseSubjectTool, {"CourseSubSubjectTrialToolId", "Sl.No.", "ToolId", "Assessment Tool *", "Max. Mark *", "Tool Order *", "ExistTool"})
        uDgdSetColumnWidthAuto(dgvCourseSubjectTool, {0, 0.5, 0, 3, 1, 1, 0})
        udgdColumnAlign(dgvCourseSubjectTool, DataGridViewContentAlignment.MiddleLeft, {3, 4, 5})
        udgdColumnAlign(dgvCourseSubjectTool, DataGridViewContentAlignment.MiddleCenter, {1, 5})
        udgdColumnAlign(dgvCourseSubjectTool, DataGridViewContentAlignment.MiddleRight, {4})
        uDgdColumnNotSortable(dgvCourseSubjectTool, {0, 1, 2, 3, 4, 5, 6})

        With dgvCourseSubjectTool
            .RowHeadersVisible = False
            .Rows.Add(15)
            .DefaultCellStyle.BackColor = gInactiveRowColor

            ' Sets a serial on row 0 so that updateGridStatus counts it as filled and keeps it
            ' editable.
            .Rows(0).Cells(cxSlNo).Value = 1
            .CurrentRow.DefaultCellStyle.BackColor = Color.White
            .CurrentRow.ReadOnly = False

            .Columns(cxSlNo).ReadOnly = True

            .GridColor = Color.Gray
        End With

        updateGridStatus(dgvCourseSubjectTool)
    End Sub
    ''' <summary>
    ''' A row counts as filled when its serial cell has a value. Filled rows with ExistTool "True"
    ''' already have marks entered; they get the inactive colour and only their order stays
    ''' editable, as in CellEnter. Empty rows are cleared and locked.
    ''' </summary>
    Private Sub updateGridStatus(ByVal grid As DataGridView)
        existTool = False
        ' Counts every row, empty ones included, so a filled row's serial always equals its index
        ' + 1.
        Dim i As Long = 1
        dgvCourseSubjectTool.GridColor = Color.Gray
        For Each courseSubtoolRow As DataGridViewRow In grid.Rows
            ' Empty rows are wiped in every column except ExistTool. Row 0 may be reopened after
            ' the loop.
            If Not (courseSubtoolRow.Cells(cxSlNo).Value Is Nothing) Then
                If courseSubtoolRow.Cells(cxExists).Value = "True" Then
                    existTool = True
                    courseSubtoolRow.DefaultCellStyle.BackColor = gInactiveRowColor
                    courseSubtoolRow.Cells(cxSlOrder).ReadOnly = False
                    courseSubtoolRow.Cells(cxMaxScore).ReadOnly = True
                    courseSubtoolRow.Cells(cxTool).ReadOnly = True
                Else
                    courseSubtoolRow.DefaultCellStyle.BackColor = Color.White
                    courseSubtoolRow.Cells(cxSlOrder).ReadOnly = False
                    courseSubtoolRow.Cells(cxMaxScore).ReadOnly = False
                    courseSubtoolRow.Cells(cxTool).ReadOnly = False
                End If

                courseSubtoolRow.Cells(cxSlNo).Value = i
            Else
                courseSubtoolRow.Cells(cxCourseSubToolId).Value = Nothing
                courseSubtoolRow.Cells(cxSlNo).Value = Nothing
                courseSubtoolRow.Cells(cxToolId).Value = Nothing
                courseSubtoolRow.Cells(cxTool).Value = Nothing
                courseSubtoolRow.Cells(cxMaxScore).Value = Nothing
                courseSubtoolRow.Cells(cxSlOrder).Value = Nothing
                courseSubtoolRow.DefaultCellStyle.BackColor = gInactiveRowColor
                courseSubtoolRow.ReadOnly = True
            End If
            i = i + 1
        Next
        ' With no locked rows, row 0 stays open so a first tool can always be typed.
        If existTool = False Then
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxMaxScore).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxSlOrder).ReadOnly = False
        End If

        firstRowStyle()
    End Sub
    ''' <summary>
    ''' Only acts when updateGridStatus found no row with ExistTool "True". It restores row 0 as a
    ''' white, editable row with serial 1, and clears the selection of its first cells.
    ''' </summary>
    Private Sub firstRowStyle()
        If existTool = False Then
            dgvCourseSubjectTool.Rows(0).DefaultCellStyle.BackColor = Color.White
            dgvCourseSubjectTool.Rows(0).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxMaxScore).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxSlOrder).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxSlNo).Value = 1
            dgvCourseSubjectTool.Rows(0).Cells(cxSlNo).Selected = False
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = False
        End If
    End Sub
    ''' <summary>
    ''' Lists every tool id that has at least one mark-entry detail row. fillGrid uses it to flag
    ''' tools whose marks already exist.
    ''' </summary>
    Private Function getSubTrialTool() As DataTable
        dt = New DataTable
        Dim dtCourseSubTrial As New DataTable
        strQry = "SELECT DISTINCT USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId FROM USASubSubjectToolMarkEntryDet;"
        dt = getDataTable(strQry, conSchool)
        Return dt
    End Function
    ''' <summary>
    ''' The trial id must be resolved before the query text is built, because the WHERE clause reads
    ''' courseSubSubjectTrialId.
    ''' </summary>
    Private Function getCourseSubToolData() As DataTable
        getCourseSubSubTrialId()
        If cboTerm.SelectedValue <> -9999 And cboSubSubject.SelectedValue <> -9999 Then
            strQry = "SELECT DISTINCT USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId, USACourseSubSubjectTrialTool.ToolId, USAToolMaster.ToolName, USACourseSubSubjectTrialTool.MaxMark, USACourseSubSubjectTrialTool.ToolOrder, USACourseSubSubjectTrialTool.ShowToolInReportCard" & vbCrLf _
                        & "FROM USAToolMaster INNER JOIN USACourseSubSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubSubjectTrialTool.ToolId" & vbCrLf _
                        & "WHERE (((USACourseSubSubjectTrialTool.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & "))" & vbCrLf _
                        & "ORDER BY USACourseSubSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"

        Else
            ' The 1=2 condition returns an empty table that keeps the same columns, so fillGrid
            ' can read it without special cases.
            strQry = "SELECT DISTINCT USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId, USACourseSubSubjectTrialTool.ToolId, USAToolMaster.ToolName, USACourseSubSubjectTrialTool.MaxMark, USACourseSubSubjectTrialTool.ToolOrder, USACourseSubSubjectTrialTool.ShowToolInReportCard" & vbCrLf _
                        & "FROM USAToolMaster INNER JOIN USACourseSubSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubSubjectTrialTool.ToolId" & vbCrLf _
                        & "WHERE (1=2) ORDER BY USACourseSubSubjectTrialTool.ToolOrder,USAToolMaster.ToolName "
        End If
        dt = New DataTable
        dt = getDataTable(strQry, conSchool)
        Return dt
    End Function
    ''' <summary>
    ''' Both loads run first. getCourseSubToolData replaces the shared dt, so dt and dtCourseSubTool
    ''' point at the same table when it is disposed below.
    ''' </summary>
    Private Sub fillGrid()
        dtSubjectToolId = getSubTrialTool()
        dtCourseSubTool = getCourseSubToolData()
        blView = True
        With dgvCourseSubjectTool
            .Enabled = True
            .Rows.Clear()
            .Rows.Add(25)
            If dtCourseSubTool.Rows.Count > 0 Then
                ' The report-card checkbox takes its value from the first tool row only: "Y"
                ' checks it, and any other value or DBNull unchecks it.
                If Not IsDBNull(dtCourseSubTool.Rows(0).Item("ShowToolInReportCard")) Then
                    chkbxshowinReportCard.Checked = IIf(dtCourseSubTool.Rows(0).Item("ShowToolInReportCard") = "Y", True, False)
                Else
                    chkbxshowinReportCard.Checked = False
                End If
                For rw As Integer = 0 To dtCourseSubTool.Rows.Count - 1
                    ' Starts from 25 blank rows and adds one more for each record beyond that, so
                    ' a 30-tool trial still fits.
                    If rw >= .Rows.Count Then
                        .Rows.Add()
                    End If
                    courseSubSubjectTrialToolId = dtCourseSubTool.Rows(rw).Item("CourseSubSubjectTrialToolId")
                    ' Flags a tool as existing when its id appears among the mark-entry ids.
                    ' updateGridStatus reads this string later to lock the tool and its mark.
                    Dim exTool As Integer = dtSubjectToolId.Select("CourseSubSubjectTrialToolId=" & courseSubSubjectTrialToolId).Length
                    If exTool > 0 Then
                        .Rows(rw).Cells(cxExists).Value = "True"
                    Else
                        .Rows(rw).Cells(cxExists).Value = "False"
                    End If
                    .Rows(rw).Cells(cxCourseSubToolId).Value = dtCourseSubTool.Rows(rw).Item("CourseSubSubjectTrialToolId")
                    .Rows(rw).Cells(cxSlNo).Value = rw + 1
                    .Rows(rw).Cells(cxToolId).Value = dtCourseSubTool.Rows(rw).Item("ToolId")
                    .Rows(rw).Cells(cxTool).Value = dtCourseSubTool.Rows(rw).Item("ToolName")
                    .Rows(rw).Cells(cxMaxScore).Value = dtCourseSubTool.Rows(rw).Item("MaxMark")
                    .Rows(rw).Cells(cxSlOrder).Value = dtCourseSubTool.Rows(rw).Item("ToolOrder")
                Next
            Else
                ' With no stored tools, the first row is prepared and focused on the tool column
                ' so entry can start at once.
                chkbxshowinReportCard.Checked = False
                dgvCourseSubjectTool.Rows(0).DefaultCellStyle.BackColor = Color.White
                dgvCourseSubjectTool.Rows(0).Cells(cxSlNo).Value = 1
                dgvCourseSubjectTool.ClearSelection()
                dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = True
                dgvCourseSubjectTool.Focus()
            End If
            dt.Dispose()
            updateGridStatus(dgvCourseSubjectTool)
            calc_Total()
            ' When the max-mark column is hidden, its width share of 1 moves to the tool name
            ' column (3 becomes 4), so the layout keeps the same total.
            If maxScoreVisible = False Then
                dgvCourseSubjectTool.Columns(cxMaxScore).Visible = False
                uDgdSetColumnWidthAuto(dgvCourseSubjectTool, {0, 0.5, 0, 4, 0, 1, 0})
            Else
                dgvCourseSubjectTool.Columns(cxMaxScore).Visible = True
                uDgdSetColumnWidthAuto(dgvCourseSubjectTool, {0, 0.5, 0, 3, 1, 1, 0})
            End If

        End With
    End Sub
    Private Sub viewData()
        fillGrid()
    End Sub
    ''' <summary>
    ''' Adds the max mark of every row that has a tool id and writes the sum to the total box. Val
    ''' turns blank or non-numeric text into 0, so marks 10, 15 and "" give 25.
    ''' </summary>
    Private Sub calc_Total()
        Dim maxTotal As Decimal
        For Each row As DataGridViewRow In dgvCourseSubjectTool.Rows
            If row.Cells(cxToolId).Value <> Nothing Then
                maxTotal = maxTotal + Val(row.Cells(cxMaxScore).Value)
            End If
        Next
        txtToolMaxMark.Text = maxTotal
    End Sub
    ''' <summary>
    ''' Adds a row only when the cursor sits on the last one, so a blank row stays available below
    ''' the entry.
    ''' </summary>
    Private Sub addLastRow()
        If dgvCourseSubjectTool.CurrentRow.Index = dgvCourseSubjectTool.Rows.Count - 1 Then

            dgvCourseSubjectTool.Rows.Add()

        End If
    End Sub
    ''' <summary>
    ''' Grows dgvTool one row height at a time and stops once the total passes the given grid's
    ''' height. With 22-pixel rows and a height of 100, the totals run 22, 44, 66, 88, 110, and then
    ''' the loop exits, so the list ends at 110.
    ''' </summary>
    Private Sub dgvListAutoHeight(ByVal grid As DataGridView)
        Dim lCnt As Long = 0
        For Each r As DataGridViewRow In dgvTool.Rows
            If lCnt > grid.Height Then Exit For
            lCnt = lCnt + r.Height
        Next
        dgvTool.Height = lCnt
    End Sub
    ''' <summary>
    ''' Checks for duplicates and skips the row at index, so that re-entering the same tool in the
    ''' row being edited is not reported. Tool 7 in rows 2 and 5 returns True for index 2 because of
    ''' row 5.
    ''' </summary>
    Private Function isExistsTool(ByVal toolId As Integer, ByVal index As Integer) As Boolean
        For i As Integer = 0 To dgvCourseSubjectTool.RowCount - 1
            If Not (dgvCourseSubjectTool.Rows(i).Cells(cxToolId).Value = Nothing) Then
                If Not i = index Then
                    If toolId = dgvCourseSubjectTool.Rows(i).Cells(cxToolId).Value Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Shows the sub subject's max score for the exact assessment, term and trial selected. If a
    ''' selection is missing or no record matches, the box is left empty.
    ''' </summary>
    Private Sub getMaxMarkSubSubjectTrial()
        If cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 Then
            strQry = "SELECT USACourseSubSubjectTrial.MaxScore" & vbCrLf _
                   & "FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" & vbCrLf _
                   & "WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))"

            dt = New DataTable
            dt = getDataTable(strQry, conSchool)
            If dt.Rows.Count > 0 Then
                txtMaxMark.Text = dt.Rows(0).Item("MaxScore")
            Else
                txtMaxMark.Text = ""
            End If
        Else
            txtMaxMark.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Uses one of two branches. With a specific term it sets courseSubSubjectTrialId, or -1 if no
    ''' record matches. With the term value at -9999 it fills the three per-term ids instead and
    ''' leaves courseSubSubjectTrialId unchanged. When neither branch applies, nothing is updated.
    ''' </summary>
    Private Sub getCourseSubSubTrialId()
        If cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9999 And cboSubSubject.SelectedValue <> -9999 Then
            strQry = "SELECT DISTINCT USACourseSubSubjectTrial.CourseSubSubjectTrialId" & vbCrLf _
                    & "FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" & vbCrLf _
                    & "WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & "))"
            dt = New DataTable
            dt = getDataTable(strQry, conSchool)
            If dt.Rows.Count > 0 Then
                courseSubSubjectTrialId = dt.Rows(0).Item("CourseSubSubjectTrialId")
            Else
                courseSubSubjectTrialId = -1
            End If
        ElseIf cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 And cboTerm.SelectedValue = -9999 And cboSubSubject.SelectedValue <> -9999 Then


            strQry = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubjectTrial.TermId,USACourseSubSubjectTrial.SubjectId" & vbCrLf _
                   & "FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" & vbCrLf _
                   & "WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND TermId IN(" & gcnstTerm1Id & "," & gcnstTerm2Id & "," & gcnstTerm3Id & ")) ORDER BY TermId"


            dt = New DataTable
            dt = getDataTable(strQry, conSchool)
            ' Takes the first matching row for each term constant. A term with no row gets -1, so
            ' later steps can tell a missing term apart from a real id.
            Dim dtTerm1 As DataRow() = dt.Select("TermId=" & gcnstTerm1Id)
            If dtTerm1.Count > 0 Then
                courseSubSubjectTrialTerm1Id = dtTerm1(0).Item("CourseSubSubjectTrialId")
            Else
                courseSubSubjectTrialTerm1Id = -1
            End If

            Dim dtTerm2 As DataRow() = dt.Select("TermId=" & gcnstTerm2Id)
            If dtTerm2.Count > 0 Then
                courseSubSubjectTrialTerm2Id = dtTerm2(0).Item("CourseSubSubjectTrialId")
            Else
                courseSubSubjectTrialTerm2Id = -1
            End If
            Dim dtTerm3 As DataRow() = dt.Select("TermId=" & gcnstTerm3Id)
            If dtTerm3.Count > 0 Then
                courseSubSubjectTrialTerm3Id = dtTerm3(0).Item("CourseSubSubjectTrialId")
            Else
                courseSubSubjectTrialTerm3Id = -1
            End If
        End If
    End Sub

End Class
