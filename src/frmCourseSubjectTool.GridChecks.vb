' Loads the tools set for a selected course subject trial into an editable grid and checks the
' grid before a save. fillGrid reads two tables, writes one grid row per tool, and flags each tool
' whose id also appears in the first table. It then refreshes grid status and totals and sets
' column widths according to maxScoreVisible. isValidSave runs its checks in a fixed order and
' stops at the first one that fails. isExistinToolMarkEntry asks the database whether mark entries
' exist for the current combo selections.
Imports System.Data.OleDb
Partial Public Class frmCourseSubjectTool
    Inherits System.Windows.Forms.Form
    Implements IObserver

    Private Sub fillGrid() 'Shows max.score and tool order while viewing the data.
        ' Both tables are read before the grid is reset; dtSubjectToolId is used only to fill the
        ' Exists column.
        dtSubjectToolId = getSubTrialTool()
        dtCourseSubTool = getCourseSubToolData()
        blView = True
        With dgvCourseSubjectTool
            .Enabled = True
            .Rows.Clear()
            ' The grid starts with 25 blank rows; the check inside the loop adds rows one at a
            ' time when there are more tools, e.g. 30 tools add rows 25 to 29.
            .Rows.Add(25)


            If dtCourseSubTool.Rows.Count > 0 Then

                ' The checkbox follows the first data row only; a null or any value other than "Y"
                ' leaves it unchecked.
                If Not IsDBNull(dtCourseSubTool.Rows(0)!ShowToolInReportCard) Then
                    chkbxshowinReportCard.Checked = IIf(dtCourseSubTool.Rows(0)!ShowToolInReportCard = "Y", True, False)
                Else
                    chkbxshowinReportCard.Checked = False
                End If
                For intI As Integer = 0 To dtCourseSubTool.Rows.Count - 1

                    If intI >= .Rows.Count Then
                        .Rows.Add()
                    End If
                    courseSubTrialToolId = dtCourseSubTool.Rows(intI)!CourseSubjectTrialToolId
                    ' The filter is built from the id itself, e.g. id 12 gives
                    ' "CourseSubjectTrialToolId=12"; the Exists cell holds the strings "True" or
                    ' "False", not Booleans.
                    If dtSubjectToolId.Select("CourseSubjectTrialToolId=" & courseSubTrialToolId).Length > 0 Then
                        .Rows(intI).Cells(cxExists).Value = "True"
                    Else
                        .Rows(intI).Cells(cxExists).Value = "False"
                    End If
                    .Rows(intI).Cells(cxCourseSubToolId).Value = dtCourseSubTool.Rows(intI)!CourseSubjectTrialToolId
                    .Rows(intI).Cells(cxSlNo).Value = intI + 1
                    .Rows(intI).Cells(cxToolId).Value = dtCourseSubTool.Rows(intI)!ToolId
                    .Rows(intI).Cells(cxTool).Value = dtCourseSubTool.Rows(intI)!ToolName
                    .Rows(intI).Cells(cxMaxScore).Value = dtCourseSubTool.Rows(intI)!MaxMark
                    .Rows(intI).Cells(cxSlOrder).Value = dtCourseSubTool.Rows(intI)!ToolOrder
                Next
            Else
                ' With no saved tools, row 0 (one of the 25 blank rows) is numbered 1 and its Tool
                ' cell is selected so entry can start there.
                chkbxshowinReportCard.Checked = False
                dgvCourseSubjectTool.Rows(0).DefaultCellStyle.BackColor = Color.White
                dgvCourseSubjectTool.Rows(0).Cells(cxSlNo).Value = 1
                dgvCourseSubjectTool.ClearSelection()
                dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = True
                dgvCourseSubjectTool.Focus()
            End If
            dt.Dispose()
            ' Status and totals are recalculated after every row is written, so they reflect the
            ' loaded data.
            updateGridStatus(dgvCourseSubjectTool)
            calc_Total()
        End With

        ' When max score is hidden, its width weight drops from 1 to 0 and the weight before it
        ' rises from 3 to 4, so the visible columns fill the grid.
        If maxScoreVisible = False Then
            dgvCourseSubjectTool.Columns(cxMaxScore).Visible = False
            uDgdSetColumnWidthAuto(dgvCourseSubjectTool, 0, 0.5, 0, 4, 0, 1, 0)
        Else
            dgvCourseSubjectTool.Columns(cxMaxScore).Visible = True
            uDgdSetColumnWidthAuto(dgvCourseSubjectTool, 0, 0.5, 0, 3, 1, 1, 0)
        End If
    End Sub
    Private Sub viewData()
        fillGrid()
    End Sub


    Private Sub addLastRow()
        With dgvCourseSubjectTool
            ' A row is appended only when the cursor is on the last row, so editing can continue
            ' downward; CurrentRow must be set.
            If .CurrentRow.Index = .Rows.Count - 1 Then
                .Rows.Add()
            End If
        End With
    End Sub
    Private Function isValidSave() As Boolean
        ' calc_Total runs first so txtToolMaxMark holds the current total before it is read.
        calc_Total()
        Dim totalToolMaxScore As Integer
        Dim maxScore As Integer
        If maxScoreVisible = True Then
            totalToolMaxScore = Val(txtToolMaxMark.Text)
            maxScore = Val(txtMaxMark.Text)
        Else
            ' With max score hidden, both values are 0, so neither score comparison below can
            ' fail.
            totalToolMaxScore = 0
            maxScore = 0
        End If
        ' The first failing check shows its message, selects a cell where relevant, and returns
        ' False; later checks are not run.
        If dgvCourseSubjectTool.Enabled = False Then
            uMsgE("No data to save")
            btnView.Focus()
            isValidSave = False
        ElseIf isGridEmpty() = True Then
            isValidSave = False
        ElseIf (gridNoData() = True) Then
            uMsgE("No data to save")
            dgvCourseSubjectTool.ClearSelection()
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = True
            dgvCourseSubjectTool.Focus()
            isValidSave = False
        ElseIf cboTerm.SelectedValue <> -9999L And cboPart.Text = gcnstPart1 And Val(totalToolMaxScore) < Val(maxScore) Then
            uMsgE("Total max.score of tools of '" & cboSubject.Text & "' is not equal to max.score set to the assessment '" & cboTrial.Text & "' for this subject")
            dgvCourseSubjectTool.Rows(0).Cells(cxMaxScore).Selected = True
            isValidSave = False
        ElseIf cboTerm.SelectedValue <> -9999L And totalToolMaxScore > maxScore Then
            uMsgE("Total exceeds the limit")
            dgvCourseSubjectTool.ClearSelection()
            dgvCourseSubjectTool.Rows(0).Cells(cxMaxScore).Selected = True
            dgvCourseSubjectTool.Focus()
            isValidSave = False
        ElseIf validAllotment() = True Then
            uMsgE("Can't Save Tools for this subject; Either Import Online Mark Entries or Remove uploaded Files of correspoding subject.")
            btnView.Focus()
            fillGrid()
            isValidSave = False
        Else
            isValidSave = True
        End If
    End Function


    Private Function gridNoData() As Boolean
        ' Returns True only when every row's Tool cell is empty and stops at the first filled
        ' cell; with zero rows the loop never runs and the result stays False.
        For introw As Integer = 0 To dgvCourseSubjectTool.RowCount - 1
            If dgvCourseSubjectTool.Rows(introw).Cells(cxTool).Value <> Nothing Then
                gridNoData = False
                Exit For
            End If
            gridNoData = True
        Next
        If gridNoData = True Then
            gridNoData = True
        Else
            gridNoData = False
        End If
    End Function


    Private Function isGridEmpty() As Boolean
        ' Rows whose checked cells are all empty are skipped. The first partly filled row shows a
        ' message, selects the missing cell, and returns True. False means no incomplete rows were
        ' found.
        For Each row As DataGridViewRow In dgvCourseSubjectTool.Rows
            If maxScoreVisible = True Then
                If row.Cells(cxToolId).Value <> Nothing Or row.Cells(cxMaxScore).Value <> Nothing Or row.Cells(cxSlOrder).Value <> Nothing Or row.Cells(cxCourseSubToolId).Value <> Nothing Then
                    If row.Cells(cxToolId).Value Is Nothing Then
                        uMsgE("Select Tool")
                        dgvCourseSubjectTool.ClearSelection()
                        row.Cells(cxTool).Selected = True
                        dgvCourseSubjectTool.Focus()
                        Return True
                    ElseIf row.Cells(cxMaxScore).Value Is Nothing Then
                        uMsgE("Enter Max.Mark")
                        dgvCourseSubjectTool.ClearSelection()
                        row.Cells(cxMaxScore).Selected = True
                        dgvCourseSubjectTool.Focus()
                        Return True
                    ElseIf row.Cells(cxMaxScore).Value = 0 Then
                        uMsgE("Enter valid Max.Mark")
                        dgvCourseSubjectTool.ClearSelection()
                        row.Cells(cxMaxScore).Selected = True
                        dgvCourseSubjectTool.Focus()
                        Return True
                    ElseIf row.Cells(cxSlOrder).Value Is Nothing Then
                        uMsgE("Enter Tool Order")
                        dgvCourseSubjectTool.ClearSelection()
                        row.Cells(cxSlOrder).Selected = True
                        dgvCourseSubjectTool.Focus()
                        Return True
                    End If
                End If
            Else
                ' With max score hidden, the MaxScore cell is ignored and the selection is not
                ' cleared before the missing cell is selected.
                If row.Cells(cxToolId).Value <> Nothing Or row.Cells(cxSlOrder).Value <> Nothing Or row.Cells(cxCourseSubToolId).Value <> Nothing Then
                    If row.Cells(cxToolId).Value Is Nothing Then
                        uMsgE("Select Tool")
                        row.Cells(cxTool).Selected = True
                        dgvCourseSubjectTool.Focus()
                        Return True
                    ElseIf row.Cells(cxSlOrder).Value Is Nothing Then
                        uMsgE("Enter Tool Order")
                        row.Cells(cxSlOrder).Selected = True
                        dgvCourseSubjectTool.Focus()
                        Return True
                    End If
                End If
            End If

        Next
        Return False
    End Function

    Private Function isExistinToolMarkEntry() As Boolean
        Dim commScalar As New OleDbCommand
        Dim termId As Long

        ' The query below reads cboTerm.Tag as the list inside IN (...), e.g. a Tag of "3,4" gives
        ' "TermId in (3,4)".
        getTermId()

        ' The inner joins go part, subject, assessment, trial, trial tool, mark entry detail, so a
        ' row comes back only when a tool of the selected trial has mark entries.
        Dim strQuery As String = "SELECT 1" & vbNewLine & _
        "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
        "INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubjectTrialTool INNER JOIN USAToolMarkEntryDet " & _
        "ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) " & _
        "ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbNewLine & _
        "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.CoursePartId)=" & _
        cboPart.SelectedValue & ") AND ((USACourseSubjectAssessment.CourseSubjectId)=" & _
        cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ")AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId) in (" & cboTerm.Tag & ")))"

        commScalar = New OleDbCommand(strQuery, conSchool)
        Dim result As Object = commScalar.ExecuteScalar()
        ' ExecuteScalar gives the first column of the first row, or Nothing when no row matches;
        ' Nothing compares as unequal to 1, so that case returns False.
        If result = 1 Then
            isExistinToolMarkEntry = True
        Else
            isExistinToolMarkEntry = False
        End If
    End Function
End Class
