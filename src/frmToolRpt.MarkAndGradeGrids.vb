' Builds the tool report grid in one of two layouts from the same inputs: a mark layout with a
' mark, grade and hidden grade-id column per assessment tool, or a grade layout with one grade
' column per tool. Both read the combo box selections to load the tools for the chosen subject,
' assessment, trial and term, and the students of the chosen course and division. They then lay
' out fixed columns 0 to 5, two hidden rows carrying per-tool data, tool columns from index 6 and
' four summary columns after them. Each student's stored rows are picked out of the passed-in
' dtStudentList by AdmissionNo and written to grid row student index plus 2. Shared form fields
' such as colIndex, dtTool, maxList, colGradeIndexList and flagDelete are reset and refilled on
' each call.
Imports System.Data.OleDb
Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds dgvToolMarkEntryRpt in the mark layout. dtStudentList may hold several rows per
    ''' student, one per tool, and must carry the columns AdmissionNo, TrialEntryDetId,
    ''' Q2.CourseSubjectTrialToolId, Mark, GradeName, GradeId, TMark and TGradeName, since each is
    ''' read by name below.
    ''' </summary>
    Private Sub fillGridMarkEntry(ByVal dtStudentList As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtStudent As New DataTable
        Dim strQuery As String = ""
        ' flagDelete is held at 0 for the whole fill and set to 1 only after every student row is
        ' written.
        flagDelete = 0
        MarkEntryMax = 0
        strQuery = "SELECT GradeTypeId FROM USACoursePart WHERE PartId=" & cboPart.SelectedValue & " AND CourseID = " & cboCourse.SelectedValue
        Dim dt As New DataTable
        ' gradeTypeId stays -1 when no USACoursePart row matches, and that -1 is then used as-is
        ' in the grade-point query below.
        gradeTypeId = -1
        dt = getDataTable(strQuery, conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            gradeTypeId = (dt.Rows(0)("GradeTypeId"))
        End If
        Dim dtMax As New DataTable
        ' The highest GradePoint of the grade type becomes MarkEntryMax and is shown in the
        ' headers, e.g. a maximum of 4 gives "Mark (4)" and "Average (4)".
        dtMax = getDataTable("Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId, conSchool, Nothing)
        If dtMax.Rows.Count > 0 Then
            MarkEntryMax = dtMax.Rows(0)(0)
        End If
        'header Setting
        Dim mergeColIndex As New List(Of Integer)
        ' Maps each CourseSubjectTrialToolId to its mark column, plus the key -1L to the first
        ' summary column; Hashtable.Add throws if a tool id appears twice in dtTool.
        Dim colToolIdList As New Hashtable


        ' The shared lists are cleared so a repeated fill does not append to the previous layout.
        mergeColIndex.Clear()
        htdesList.Clear()
        colGradeIndexList.Clear()
        strQuery = "SELECT USAToolMaster.ToolName, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrialTool.MaxMark
                    FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                    WHERE (((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))"
        ' dtTool is a form field, so this tool list stays available after the method returns.
        dtTool = getDataTable(strQuery, conSchool, Nothing)
        dtStudent = getDataTable("Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" & CboDivison.SelectedValue & " ORDER BY ClassNo,Name ", conSchool, Nothing)


        ' Without tools no columns are built, the user is told to set tools, and the grid keeps
        ' its previous contents.
        If dtTool.Rows.Count > 0 Then
            With dgvToolMarkEntryRpt
                .Columns.Clear()
                Dim ChkBoxColumn As New DataGridViewCheckBoxColumn()
                ' Column 0 is the only editable column, a check box; all later code addresses the
                ' five named columns at indices 1 to 5.
                dgvToolMarkEntryRpt.Columns.Insert(0, ChkBoxColumn)
                dgvToolMarkEntryRpt.Columns(0).Visible = True
                .Columns(0).ReadOnly = False


                uDgdfillHeader(dgvToolMarkEntryRpt, {"TrialEntryDetId", "Cl No.", "Admn No", "Name", "Attendence"})

                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, {4, 5})
                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, {2, 3})
                .Columns(0).ReadOnly = False
                .Columns(1).ReadOnly = True
                .Columns(2).ReadOnly = True
                .Columns(3).ReadOnly = True
                .Columns(4).ReadOnly = True
                .Columns(5).ReadOnly = True
                .Columns(1).Visible = False 'Trial entry det Id
                If chkAdmission.Checked = True Then
                    .Columns(3).Visible = True 'Admission No
                Else
                    .Columns(3).Visible = False ''Admission No
                End If

                ' The attendance column is hidden but still filled with "P" for every student row.
                .Columns(5).Visible = False


                .Columns(2).Width = 50 'Class No
                .Columns(0).Width = 40
                .Columns(3).Width = 70 'Admission No
                .Columns(4).Width = 200 'Name
                .Columns(2).Frozen = True
                .Columns(4).Frozen = True

                ' colIndex starts at the last fixed column and is advanced before each Add, so it
                ' always holds the index of the newest column.
                colIndex = 5
                'row display setting with col index
                .Rows.Add(2)
                Dim col As Integer
                Dim row As Integer

                maxList.Clear()

                countRow = dgvToolMarkEntryRpt.ColumnCount


                ' Each tool takes three columns: with two tools, tool one gets 6 (mark), 7 (grade)
                ' and 8 (hidden ToolGradeId), and tool two gets 9, 10 and 11, leaving colIndex at
                ' 11.
                For row = 0 To dtTool.Rows.Count - 1
                    colIndex += 1
                    .Columns.Add("Col" & colIndex.ToString, "Mark (" & MarkEntryMax & ")")
                    .Columns(colIndex).Width = 120
                    colToolIdList.Add(dtTool.Rows(row)("CourseSubjectTrialToolId"), colIndex)
                    mergeColIndex.Add(colIndex)

                    ' Hidden row 0 keeps the tool id above its mark column, so each column can be
                    ' traced back to its tool from the grid alone.
                    .Rows(0).Cells(colIndex).Value = dtTool.Rows(row)("CourseSubjectTrialToolId")

                    colIndex += 1
                    .Columns.Add("Col" & colIndex.ToString, "Grade")
                    .Columns(colIndex).Width = 100
                    mergeColIndex.Add(colIndex)
                    ' Only grade columns go into colGradeIndexList, e.g. 7 and 10 for two tools.
                    colGradeIndexList.Add(colIndex)

                    colIndex += 1
                    .Columns.Add("Col" & colIndex.ToString, "ToolGradeId")
                    .Columns(colIndex).Visible = False
                    .Columns(colIndex).Width = 0
                    mergeColIndex.Add(colIndex)

                    ' maxList gets the tool names in column order, one entry per tool.
                    maxList.Add(dtTool.Rows(row)("ToolName"))


                Next
                ' Both data rows added earlier stay in the grid but hidden, so student n sits at
                ' grid row n + 2.
                .Rows(1).Visible = False
                .Rows(0).Visible = False


                ' The key -1L marks the summary block, so the student loop finds it with
                ' colToolIdList.Item(-1L); with two tools it maps to 12.
                colToolIdList.Add(-1L, colIndex + 1)
                ' Summary columns follow the last tool: Average at colIndex+1, then the hidden
                ' Percentage and GradeId, then the visible Grade, e.g. 12 to 15 for two tools.
                .Columns.Add("Col" & (colIndex + 1).ToString, "Average (" & MarkEntryMax & ")")

                .Columns.Add("Col" & (colIndex + 2).ToString, "Percentage")
                .Columns.Add("Col" & (colIndex + 3).ToString, "GradeId")
                .Columns.Add("Col" & (colIndex + 4).ToString, "Grade")

                .Rows(0).Cells(colIndex + 1).Value = -1L 'CourseSubjectTrialToolId
                .Columns(colIndex + 1).Width = 150
                .Columns(colIndex + 2).Visible = False
                .Columns(colIndex + 3).Visible = False
                .Columns(colIndex + 4).Width = 100

                mergeColIndex.Add(colIndex + 1)
                mergeColIndex.Add(colIndex + 2)
                mergeColIndex.Add(colIndex + 3)
                mergeColIndex.Add(colIndex + 4)

                .Columns(colIndex + 1).ReadOnly = True
                .Columns(colIndex + 2).ReadOnly = True
                .Columns(colIndex + 3).ReadOnly = True
                .Columns(colIndex + 4).ReadOnly = True


                ' All tool and summary columns are first bottom-aligned, then the four summary
                ' columns are set to middle-centre, so the later call decides their alignment.
                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.BottomCenter, mergeColIndex.ToArray())
                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, {colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4})
                udgdColumnNotSortable(dgvToolMarkEntryRpt, {1, 3, 4, 2, 5})
                udgdColumnNotSortable(dgvToolMarkEntryRpt, mergeColIndex.ToArray)
                Dim countCol As Integer = 0

                ' col only bounds the loop and countCol does the indexing. With colIndex 11, the
                ' first pass has countCol 1, locks 6, 7 and 8, and jumps to 3; the second pass has
                ' countCol 4, locks 9, 10 and 11, and ends at 6. Each pass covers one tool's
                ' triple.
                For col = 6 To colIndex Step 3
                    countCol = countCol + 1

                    .Columns(5 + countCol).ReadOnly = True
                    .Columns(5 + countCol + 1).ReadOnly = True
                    .Columns(5 + countCol + 2).ReadOnly = True 'ToolGradeId
                    countCol += 2
                Next
                Dim dtMarkEntry As New DataTable
                ' dtStudent is ordered by ClassNo then Name, which fixes the row order in the
                ' grid.
                For dtStudentRow = 0 To dtStudent.Rows.Count - 1
                    .Rows.Add()
                    .Rows(dtStudentRow + 2).Cells(3).Value = dtStudent.Rows(dtStudentRow)("AdmissionNoActual")
                    .Rows(dtStudentRow + 2).Cells(2).Value = dtStudent.Rows(dtStudentRow)("ClassNo")
                    .Rows(dtStudentRow + 2).Cells(4).Value = dtStudent.Rows(dtStudentRow)("Name")
                    Dim drGrade() As DataRow
                    Dim Row2 As DataRow
                    ' All stored rows for this student are picked from dtStudentList; a student
                    ' with no rows goes to the Else branch.
                    drGrade = dtStudentList.Select("AdmissionNo=" & dtStudent.Rows(dtStudentRow)("AdmissionNo"))
                    Dim col2 As Integer
                    Dim admissionNo As Long
                    If drGrade.Count > 0 Then

                        .Rows(dtStudentRow + 2).Cells(1).Value = drGrade(0)("TrialEntryDetId")
                        .Rows(dtStudentRow + 2).Cells(5).Value = "P"
                        ' Copying the matches into a clone keeps dtStudentList's schema, so the
                        ' per-tool Select below scans only this student's rows.
                        dtMarkEntry = dtStudentList.Clone
                        For Each Row2 In drGrade
                            dtMarkEntry.ImportRow(Row2)
                        Next
                        Dim dr2() As DataRow
                        For dtToolRow = 0 To dtTool.Rows.Count - 1

                            col2 = colToolIdList.Item(dtTool.Rows(dtToolRow)("CourseSubjectTrialToolId"))
                            ' The column name in dtStudentList is literally
                            ' Q2.CourseSubjectTrialToolId, and only the first match per tool is
                            ' used.
                            dr2 = dtMarkEntry.Select("Q2.CourseSubjectTrialToolId=" & dtTool.Rows(dtToolRow)("CourseSubjectTrialToolId"))
                            If dr2.Count > 0 Then

                                .Rows(dtStudentRow + 2).Cells(col2).Value = dr2(0)("Mark")
                                .Rows(dtStudentRow + 2).Cells(col2 + 1).Value = dr2(0)("GradeName")
                                .Rows(dtStudentRow + 2).Cells(col2 + 2).Value = dr2(0)("GradeId")
                            Else
                                ' A tool with no stored row gets empty strings rather than leaving
                                ' the cells unset.
                                .Rows(dtStudentRow + 2).Cells(col2).Value = ""
                                .Rows(dtStudentRow + 2).Cells(col2 + 1).Value = ""
                                .Rows(dtStudentRow + 2).Cells(col2 + 2).Value = ""
                            End If
                            .Rows(dtStudentRow + 2).Cells(col2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Next
                        ' The summary cells take only the values of the student's first matched
                        ' row.
                        col2 = colToolIdList.Item(-1L)
                        ' A null TMark is shown as an empty string.
                        If drGrade(0)("TMark") IsNot DBNull.Value Then
                            .Rows(dtStudentRow + 2).Cells(col2).Value = drGrade(0)("TMark")
                        Else
                            .Rows(dtStudentRow + 2).Cells(col2).Value = ""
                        End If

                        ' Percentage is cleared rather than computed here.
                        .Rows(dtStudentRow + 2).Cells(col2 + 1).Value = Nothing
                        .Rows(dtStudentRow + 2).Cells(col2 + 2).Value = drGrade(0)("GradeId")
                        .Rows(dtStudentRow + 2).Cells(col2 + 3).Value = drGrade(0)("TGradeName")
                        admissionNo = dtStudent.Rows(dtStudentRow)("AdmissionNo")
                    Else
                        .Rows(dtStudentRow + 2).Cells(5).Value = "P"
                        ' -1L in the hidden TrialEntryDetId column marks a student with no stored
                        ' entry; the tool cells stay empty and only get centred.
                        .Rows(dtStudentRow + 2).Cells(1).Value = -1L
                        Dim colCell As Integer
                        For colCell = 6 To colIndex Step 1
                            .Rows(dtStudentRow + 2).Cells(colCell).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                        Next
                    End If

                Next
                ' Selection goes to the first tool cell of the first student row, so row 2 must
                ' exist, which needs at least one student.
                dgvToolMarkEntryRpt.ClearSelection()
                dgvToolMarkEntryRpt.Rows(2).Cells(6).Selected = True
                dgvToolMarkEntryRpt.Focus()

                flagDelete = 1
                ' Row 0 is hidden, so this call mostly matters for recording 0 in ColourRow.
                SetSelectionColor(0)
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                ' Header height is fixed at 60 and cannot be resized, unlike the grade layout,
                ' which autosizes.
                .ColumnHeadersHeight = 60
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End With
        Else
            uMsgE("Set Tool for selected assessment")

        End If
    End Sub
    ''' <summary>
    ''' Same layout rules as fillGridMarkEntry, but with one column per tool showing the stored
    ''' GradeName. dtStudentList is read here for AdmissionNo, TrialEntryDetId,
    ''' Q2.CourseSubjectTrialToolId, GradeId, GradeName and TGradeName.
    ''' </summary>
    Private Sub fillGridGradeEntry(ByVal dtStudentList As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtStudent As New DataTable
        Dim strQuery As String = ""
        flagDelete = 0 'for dirty checking starting

        strQuery = "SELECT USAToolMaster.ToolName, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrialTool.MaxMark
                    FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                    WHERE (((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))"
        dtTool = getDataTable(strQuery, conSchool, Nothing)

        'header Setting
        Dim mergeColIndex As New List(Of Integer)
        Dim colToolIdList As New Hashtable
        Dim dgvCombo As New DataGridViewComboBoxCell

        mergeColIndex.Clear()
        colGradeIndexList.Clear()
        htdesList.Clear()
        ' The table returned by getGrade is discarded here; the call runs getPartId and the grade
        ' query before the grid is built.
        getGrade(transObj)
        dtStudent = getDataTable("Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" & CboDivison.SelectedValue & " ORDER BY ClassNo,Name ", conSchool, Nothing)


        ' If there are no tools nothing happens, not even a message, unlike the mark layout.
        If dtTool.Rows.Count > 0 Then
            With dgvToolMarkEntryRpt
                .Columns.Clear()
                Dim ChkBoxColumn As New DataGridViewCheckBoxColumn()
                dgvToolMarkEntryRpt.Columns.Insert(0, ChkBoxColumn)
                dgvToolMarkEntryRpt.Columns(0).Visible = True
                .Columns(0).ReadOnly = False


                uDgdfillHeader(dgvToolMarkEntryRpt, {"TrialEntryDetId", "Cl No.", "Admn No", "Name", "Attendence"})

                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, {4, 5})
                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, {2, 3})
                .Columns(0).ReadOnly = False
                .Columns(1).ReadOnly = True
                .Columns(2).ReadOnly = True
                .Columns(3).ReadOnly = True
                .Columns(4).ReadOnly = True
                .Columns(5).ReadOnly = True
                .Columns(1).Visible = False 'Trial entry det Id
                If chkAdmission.Checked = True Then
                    .Columns(3).Visible = True 'Admission No
                Else
                    .Columns(3).Visible = False ''Admission No
                End If

                .Columns(5).Visible = False

                'Column setting
                .Columns(3).Width = 70 'Admission No
                .Columns(2).Width = 50 'Class No
                .Columns(0).Width = 40
                .Columns(4).Width = 200 'Name
                .Columns(2).Frozen = True
                .Columns(4).Frozen = True

                colIndex = 5
                'row display setting with col index
                .Rows.Add(2)
                Dim col As Integer
                Dim row As Integer

                maxList.Clear()
                countRow = dgvToolMarkEntryRpt.ColumnCount

                ' One column per tool, headed by the tool name: with three tools they are 6, 7 and
                ' 8, and colIndex ends at 8. Row 0 keeps the tool id and row 1 the tool's MaxMark.
                For row = 0 To dtTool.Rows.Count - 1
                    colIndex += 1


                    .Columns.Add("Col" & colIndex.ToString, dtTool.Rows(row)("ToolName").ToString)
                    .Columns(colIndex).ReadOnly = True
                    .Rows(0).Cells(colIndex).Value = dtTool.Rows(row)("CourseSubjectTrialToolId")
                    .Rows(1).Cells(colIndex).Value = dtTool.Rows(row)("MaxMark")
                    maxList.Add(dtTool.Rows(row)("ToolName"))
                    .Columns(colIndex).Width = 150


                    mergeColIndex.Add(colIndex)
                    colToolIdList.Add(dtTool.Rows(row)("CourseSubjectTrialToolId"), colIndex)

                Next
                .Rows(1).Visible = False
                .Rows(0).Visible = False

                ' With three tools, -1L maps to 9, the hidden Total column.
                colToolIdList.Add(-1L, colIndex + 1)
                .Columns.Add("Col" & (colIndex + 1).ToString, "Total")

                .Columns.Add("Col" & (colIndex + 2).ToString, "Percentage")
                .Columns.Add("Col" & (colIndex + 3).ToString, "GradeId")
                .Columns.Add("Col" & (colIndex + 4).ToString, "OverAll Grade")

                .Rows(0).Cells(colIndex + 1).Value = -1L 'CourseSubjectTrialToolId
                ' Total, Percentage and GradeId are hidden; only OverAll Grade is shown.
                .Columns(colIndex + 1).Visible = False
                .Columns(colIndex + 2).Visible = False
                .Columns(colIndex + 3).Visible = False
                .Columns(colIndex + 4).Width = 100
                mergeColIndex.Add(colIndex + 1)
                mergeColIndex.Add(colIndex + 2)
                mergeColIndex.Add(colIndex + 3)
                mergeColIndex.Add(colIndex + 4)

                .Columns(colIndex + 1).ReadOnly = True
                .Columns(colIndex + 2).ReadOnly = True
                .Columns(colIndex + 3).ReadOnly = True
                .Columns(colIndex + 4).ReadOnly = True

                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, {colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4})
                udgdColumnNotSortable(dgvToolMarkEntryRpt, {1, 3, 4, 2, 5})
                udgdColumnNotSortable(dgvToolMarkEntryRpt, mergeColIndex.ToArray)

                Dim countCol As Integer = 0

                ' Locks each tool column again, although the header loop already did; with
                ' colIndex 8, countCol runs 1 to 3 and touches 6, 7 and 8.
                For col = 6 To colIndex Step 1
                    countCol = countCol + 1
                    .Columns(5 + countCol).ReadOnly = True

                Next

                Dim dtGradeEntry As New DataTable
                For dtStudentRow = 0 To dtStudent.Rows.Count - 1
                    .Rows.Add()
                    .Rows(dtStudentRow + 2).Cells(3).Value = dtStudent.Rows(dtStudentRow)("AdmissionNoActual")
                    .Rows(dtStudentRow + 2).Cells(2).Value = dtStudent.Rows(dtStudentRow)("ClassNo")
                    .Rows(dtStudentRow + 2).Cells(4).Value = dtStudent.Rows(dtStudentRow)("Name")
                    Dim drGrade() As DataRow
                    drGrade = dtStudentList.Select("AdmissionNo=" & dtStudent.Rows(dtStudentRow)("AdmissionNo"))
                    Dim col2 As Integer
                    Dim admissionNo As Long
                    Dim row2 As DataRow
                    If drGrade.Count > 0 Then
                        .Rows(dtStudentRow + 2).Cells(1).Value = drGrade(0)("TrialEntryDetId")
                        .Rows(dtStudentRow + 2).Cells(5).Value = "P"
                        Dim col3 As Integer
                        Dim MarkCount As Integer = 0
                        ' Cell-level read-only is also set on the same tool columns of this
                        ' student row.
                        For col3 = 6 To colIndex Step 1
                            MarkCount = MarkCount + 1
                            dgvToolMarkEntryRpt.Rows(dtStudentRow + 2).Cells(5 + MarkCount).ReadOnly = True
                        Next
                        dtGradeEntry = dtStudentList.Clone
                        For Each row2 In drGrade
                            dtGradeEntry.ImportRow(row2)

                        Next
                        Dim dr2() As DataRow
                        Dim intToolGradeId As Integer
                        For dtToolRow = 0 To dtTool.Rows.Count - 1

                            col2 = colToolIdList.Item(dtTool.Rows(dtToolRow)("CourseSubjectTrialToolId"))
                            ' For each tool only GradeName is written; a tool without a stored row
                            ' leaves its cell empty.
                            dr2 = dtGradeEntry.Select("Q2.CourseSubjectTrialToolId=" & dtTool.Rows(dtToolRow)("CourseSubjectTrialToolId"))
                            If dr2.Count > 0 Then
                                If dr2(0)("GradeId") IsNot DBNull.Value Then
                                    intToolGradeId = CInt(dr2(0)("GradeId"))
                                End If
                                .Rows(dtStudentRow + 2).Cells(col2).Value = dr2(0)("GradeName")

                            End If
                            .Rows(dtStudentRow + 2).Cells(col2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter


                        Next
                        col2 = colToolIdList.Item(-1L)

                        ' Total and Percentage are cleared, while GradeId and the overall grade
                        ' name come from the student's first matched row.
                        .Rows(dtStudentRow + 2).Cells(col2).Value = Nothing
                        .Rows(dtStudentRow + 2).Cells(col2 + 1).Value = Nothing
                        .Rows(dtStudentRow + 2).Cells(col2 + 2).Value = drGrade(0)("GradeId")
                        .Rows(dtStudentRow + 2).Cells(col2 + 3).Value = drGrade(0)("TGradeName")
                        admissionNo = dtStudent.Rows(dtStudentRow)("AdmissionNo")
                    Else
                        .Rows(dtStudentRow + 2).Cells(5).Value = "P"
                        ' -1L marks a student without a stored entry, as in the mark layout.
                        .Rows(dtStudentRow + 2).Cells(1).Value = -1L
                        Dim col4 As Integer

                        For col4 = 6 To colIndex Step 1

                            ' Unmatched rows left-align their empty tool cells, while matched rows
                            ' centre them.
                            .Rows(dtStudentRow + 2).Cells(col4).Style.Alignment = DataGridViewContentAlignment.MiddleLeft

                        Next

                    End If

                Next

                dgvToolMarkEntryRpt.ClearSelection()
                dgvToolMarkEntryRpt.Rows(2).Cells(6).Selected = True
                dgvToolMarkEntryRpt.Focus()
                flagDelete = 1
                SetSelectionColor(0)
                ' Header height autosizes to fit the tool names.
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            End With

        End If

    End Sub
    ''' <summary>
    ''' Paints every cell of the given row in one fixed colour and records the row in ColourRow;
    ''' both fill methods pass 0, the hidden tool-id row.
    ''' </summary>
    Private Sub SetSelectionColor(ByVal rowIndex As Integer)
        Dim col As Integer
        With dgvToolMarkEntryRpt
            ColourRow = rowIndex
            For col = 0 To .Columns.Count - 1
                .Rows(rowIndex).Cells(col).Style.BackColor = Color.FromArgb(174, 242, 229)

            Next
        End With

    End Sub
    ''' <summary>
    ''' Runs getPartId first, then loads GradeId, GradeName, GradePoint and the min/max percentage
    ''' band for the current gradeTypeId, stores the result in dt and returns it.
    ''' </summary>
    Private Function getGrade(Optional ByVal tranObj As OleDbTransaction = Nothing) As DataTable
        getPartId(tranObj)

        Dim strQry As String
        strQry = "SELECT GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage  " &
            "FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & gradeTypeId
        dt = getDataTable(strQry, conSchool, tranObj)
        Return dt
    End Function
    ''' <summary>
    ''' Clears flagDelete before initGrid, the same reset that each fill method starts with.
    ''' </summary>
    Private Sub initSet()
        flagDelete = 0
        initGrid()
    End Sub
End Class
