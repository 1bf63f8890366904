' Builds a read-only report grid of one class division's marks for the assessment tools of the
' chosen subject, assessment, trial and term. The method first loads the tool list and the student
' list from the school database. It then lays out fixed student columns, one column per tool, and
' Total, Percentage and Grade columns. Two hidden rows at the top hold each tool column's tool id
' and max mark, so student rows start at index 2. A hashtable from tool id to column index links
' the mark rows passed in dtStudentList to their cells.
Imports System.Data.OleDb

Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dtStudentList holds the mark rows to show, matched to students by AdmissionNo; each row is
    ''' read for Attendance, Mark, TMark, TMarkInPer, TGradeName and a Q2.CourseSubjectTrialToolId
    ''' column.
    ''' </summary>
    Private Sub fillGridDetails(dtStudentList As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtStudent As DataTable = New DataTable
        Dim strSQL As String = ""
        ' Text written into mark, total, percentage and grade cells in place of a value when a
        ' student's attendance is "A".
        Dim strAbsent As String = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        ' flagDelete stays 0 while the grid is cleared and refilled and becomes 1 only after every
        ' student row is written.
        flagDelete = 0
        tot = 0

        strSQL = "SELECT USAToolMaster.ToolName, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrialTool.MaxMark
                    FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                    WHERE (((USACourseSubjectAssessment.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))"
        ' The inner joins return only tools attached to a trial of the selected subject's
        ' assessment, for the chosen trial and term; an empty result skips the grid build and
        ' shows a message instead.
        dtTool = getDataTable(strSQL, conSchool, Nothing)

        ' tot becomes the sum of all tool max marks, e.g. tools of 20, 30 and 50 give 100, which
        ' later becomes the Total column's header; maxMarkList is appended to here, not cleared.
        For iIndex = 0 To dtTool.Rows.Count - 1
            tot += dtTool.Rows(iIndex)("MaxMark")
            maxMarkList.Add(dtTool.Rows(iIndex)("MaxMark"))
        Next

        Dim gradeMark As String = String.Empty
        colGradeIndexList.Clear()
        Dim listColGradeIndex As New List(Of Integer)
        ' Maps each CourseSubjectTrialToolId to its grid column, plus the key -1L to the Total
        ' column; keys are the values read from dtTool, so lookups use values from the same rows
        ' to match.
        Dim hash = New Hashtable
        listColGradeIndex.Clear()

        '---------FillStudent--------
        dtStudent = getDataTable("Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students " &
                                  " WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" & CboDivison.SelectedValue & " ORDER BY ClassNo,Name ", conSchool, Nothing)
        '--------Column Date----------
        If dtTool.Rows.Count > 0 Then
            With dgvToolMarkEntryRpt
                .Columns.Clear()
                ' Column 0 is an editable check box, the only column the user can change; columns
                ' 1 to 5 hold the entry id, class number, admission number, name and attendance.
                Dim chkBoxXCol As New DataGridViewCheckBoxColumn
                dgvToolMarkEntryRpt.Columns.Insert(0, chkBoxXCol)

                dgvToolMarkEntryRpt.Columns(0).Visible = True
                .Columns(0).ReadOnly = False

                uDgdfillHeader(dgvToolMarkEntryRpt, {"TrialEntryDetId", "Cl No.", "Admn No", "Name", "Attendence"})
                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, (New Integer() {4, 5}))
                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, (New Integer() {2, 3}))
                .Columns(0).ReadOnly = False
                .Columns(1).ReadOnly = True
                .Columns(2).ReadOnly = True
                .Columns(3).ReadOnly = True
                .Columns(4).ReadOnly = True
                .Columns(5).ReadOnly = True


                ' The entry id column is always hidden and the admission number is shown only when
                ' chkAdmission is ticked; the attendance column is hidden too, though it is
                ' filled.
                .Columns(1).Visible = False
                If chkAdmission.Checked Then
                    .Columns(3).Visible = True
                Else
                    .Columns(3).Visible = False
                End If
                .Columns(5).Visible = False

                .Columns(2).Width = 50
                .Columns(3).Width = 70
                .Columns(0).Width = 40
                .Columns(4).Width = 200

                ' Freezing class number and name keeps them in view while the tool columns scroll
                ' sideways.
                .Columns(2).Frozen = True
                .Columns(4).Frozen = True
                ' Tool columns start at 6 because columns 0 to 5 are already in place and
                ' Columns.Add appends, so each new column's index equals colIndex.
                colIndex = 5
                ' Two rows are reserved before any student: row 0 carries tool ids and row 1 max
                ' marks, which is why every student row below is addressed as rowCountX + 2.
                .Rows.Add(2)
                'For Tool Name in Header and Max Mark
                maxList.Clear()
                countRow = dgvToolMarkEntryRpt.ColumnCount
                For iIndex = 0 To dtTool.Rows.Count - 1
                    colIndex += 1
                    ' A tool column's header text is its max mark, not the tool name; the names go
                    ' to maxList in the same order.
                    .Columns.Add("Col" & colIndex, dtTool.Rows(iIndex)("MaxMark").ToString)
                    .Columns(colIndex).ReadOnly = True
                    .Rows(0).Cells(colIndex).Value = dtTool.Rows(iIndex)("CourseSubjectTrialToolId")
                    .Rows(1).Cells(colIndex).Value = dtTool.Rows(iIndex)("MaxMark")
                    maxList.Add(dtTool.Rows(iIndex)("ToolName"))
                    .Columns(colIndex).Width = 100
                    listColGradeIndex.Add(colIndex)
                    hash.Add(dtTool.Rows(iIndex)("CourseSubjectTrialToolId"), colIndex)
                Next

                ' Hiding the two lookup rows keeps their ids and max marks in the grid without
                ' showing them.
                .Rows(1).Visible = False
                .Rows(0).Visible = False

                ' With three tools in columns 6 to 8, Total lands in 9, Percentage in 10 and Grade
                ' in 11; row 0 of the Total column gets -1L, matching this key.
                hash.Add(-1L, colIndex + 1)
                .Columns.Add("Col" & colIndex + 1, CStr(tot))
                .Columns.Add("Col" & colIndex + 2, "Percentage")
                .Columns.Add("Col" & colIndex + 3, "Grade")
                .Rows(0).Cells(colIndex + 1).Value = -1L
                maxList.Add("Total")
                .Columns(colIndex + 1).Width = 100
                .Columns(colIndex + 2).Width = 100
                .Columns(colIndex + 3).Width = 100
                listColGradeIndex.Add(colIndex + 1)
                listColGradeIndex.Add(colIndex + 2)
                listColGradeIndex.Add(colIndex + 3)
                .Columns(colIndex + 1).ReadOnly = True
                .Columns(colIndex + 2).ReadOnly = True
                .Columns(colIndex + 3).ReadOnly = True


                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.BottomCenter, ({colIndex + 1}))
                udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, ({colIndex + 2, colIndex + 3}))

                udgdColumnNotSortable(dgvToolMarkEntryRpt, (New Integer() {1, 3, 4, 2, 5}))
                udgdColumnNotSortable(dgvToolMarkEntryRpt, listColGradeIndex.ToArray)

                udgdSetColumnBold(dgvToolMarkEntryRpt, "Microsoft Sans Serif", 9.75, (New Integer() {5}))

                '---------------Read only Toll Column------------

                Dim colFinalTotal As Integer = 0
                ' Visits columns 6 through colIndex, the tool columns only, setting each
                ' read-only.
                For j = 6 To colIndex
                    colFinalTotal += 1
                    .Columns(5 + colFinalTotal).ReadOnly = True
                Next

                '**************************************************
                Dim dtAcademicData As DataTable = New DataTable

                ' Students come in ClassNo then Name order, and each gets one grid row whether or
                ' not it has mark rows.
                For rowCountX = 0 To dtStudent.Rows.Count - 1
                    .Rows.Add()
                    .Rows(rowCountX + 2).Cells(3).Value = dtStudent.Rows(rowCountX)("AdmissionNoActual")
                    .Rows(rowCountX + 2).Cells(2).Value = dtStudent.Rows(rowCountX)("ClassNo")
                    .Rows(rowCountX + 2).Cells(4).Value = dtStudent.Rows(rowCountX)("Name")
                    ' All mark rows for this student; the first one supplies attendance, total,
                    ' percentage and grade for the whole row.
                    Dim foundRows() As DataRow = dtStudentList.Select("AdmissionNo=" & dtStudent.Rows(rowCountX)("AdmissionNo"))

                    If foundRows.Count > 0 Then
                        'Attendance
                        If foundRows(0)("Attendance").ToString() = "" Then
                            ' A blank attendance is shown as present.
                            .Rows(rowCountX + 2).Cells(5).Value = "P"
                        Else
                            .Rows(rowCountX + 2).Cells(5).Value = foundRows(0)("Attendance")
                        End If

                        ' Copying the student's rows into an empty clone with the same columns
                        ' lets the tool loop filter only this student's rows.
                        dtAcademicData = dtStudentList.Clone
                        For Each ts As DataRow In foundRows
                            dtAcademicData.ImportRow(ts)
                        Next

                        ' ********************************************Subject Mark Populate ******
                        For row = 0 To dtTool.Rows.Count - 1
                            ' If a student has several rows for one tool, only the first is shown.
                            Dim sm() As DataRow = dtAcademicData.Select("Q2.CourseSubjectTrialToolId=" & dtTool.Rows(row)("CourseSubjectTrialToolId"))
                            Dim colIndexVal As Integer = hash(dtTool.Rows(row)("CourseSubjectTrialToolId"))
                            ' A tool with no mark row gets an empty cell; an attendance of "A" on
                            ' the tool's row shows the absent text in red instead of the mark.
                            If sm.Count > 0 Then
                                If sm(0)("Attendance") = "A" Then
                                    .Rows(rowCountX + 2).Cells(colIndexVal).Value = strAbsent
                                    .Rows(rowCountX + 2).Cells(colIndexVal).Style.ForeColor = Color.Red
                                Else
                                    .Rows(rowCountX + 2).Cells(colIndexVal).Value = sm(0)("Mark")
                                End If
                            Else
                                .Rows(rowCountX + 2).Cells(colIndexVal).Value = ""
                            End If
                            .Rows(rowCountX + 2).Cells(colIndexVal).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Next
                        'Total 
                        Dim totalIndex As Integer
                        ' Percentage and grade sit at totalIndex + 1 and + 2, beside the total.
                        totalIndex = hash(-1L)
                        'Tot Mark
                        If foundRows(0)("TMark") IsNot DBNull.Value Then
                            ' When TMark is present but Attendance is null, the total cell is left
                            ' untouched; a null TMark gives an empty cell whatever the attendance.
                            If foundRows(0)("Attendance") IsNot DBNull.Value Then
                                If foundRows(0)("Attendance") = "A" Then
                                    .Rows(rowCountX + 2).Cells(totalIndex).Value = strAbsent
                                    .Rows(rowCountX + 2).Cells(totalIndex).Style.ForeColor = Color.Red
                                Else
                                    .Rows(rowCountX + 2).Cells(totalIndex).Value = foundRows(0)("TMark")
                                End If
                            End If
                        Else
                            .Rows(rowCountX + 2).Cells(totalIndex).Value = ""
                        End If
                        'Tot Marks Percentage
                        If foundRows(0)("TMarkInPer") IsNot DBNull.Value Then
                            ' Same rule as the total: "A" shows the absent text in red, a null
                            ' percentage gives an empty cell, and a null attendance leaves the
                            ' cell untouched.
                            If foundRows(0)("Attendance") IsNot DBNull.Value Then
                                If foundRows(0)("Attendance") = "A" Then
                                    .Rows(rowCountX + 2).Cells(totalIndex + 1).Value = strAbsent
                                    .Rows(rowCountX + 2).Cells(totalIndex + 1).Style.ForeColor = Color.Red
                                Else
                                    .Rows(rowCountX + 2).Cells(totalIndex + 1).Value = foundRows(0)("TMarkInPer")
                                End If
                            End If
                        Else
                            .Rows(rowCountX + 2).Cells(totalIndex + 1).Value = ""
                        End If
                        'Tot Grade
                        If foundRows(0)("Attendance") IsNot DBNull.Value Then
                            ' The grade depends only on attendance: null gives an empty cell, "A"
                            ' the absent text, anything else TGradeName, which may itself be null.
                            If foundRows(0)("Attendance") = "A" Then
                                .Rows(rowCountX + 2).Cells(totalIndex + 2).Value = strAbsent
                                .Rows(rowCountX + 2).Cells(totalIndex + 2).Style.ForeColor = Color.Red
                            Else
                                .Rows(rowCountX + 2).Cells(totalIndex + 2).Value = foundRows(0)("TGradeName")
                            End If
                        Else
                            .Rows(rowCountX + 2).Cells(totalIndex + 2).Value = ""
                        End If

                    Else
                        ' A student with no mark rows is shown as present, gets -1L in the hidden
                        ' entry id cell, and only has the tool cells centred; total, percentage
                        ' and grade cells stay empty.
                        .Rows(rowCountX + 2).Cells(5).Value = "P"
                        .Rows(rowCountX + 2).Cells(1).Value = -1L
                        For j = 6 To colIndex
                            .Rows(rowCountX + 2).Cells(j).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Next
                    End If
                Next
                .ClearSelection()
                .Focus()
                ' SetSelectionColor runs after the selection is cleared and flagDelete is back to
                ' 1.
                flagDelete = 1
                SetSelectionColor(0)

                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .ColumnHeadersHeight = 79

                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            End With
            ' Printing is enabled only after a grid with at least one tool column is built; the
            ' message branch leaves the button as it was.
            btnPrint.Enabled = True
        Else
            ' With no tools the existing grid columns and rows are left unchanged.
            uMsgE("Set Tool for selected assessment")
        End If
    End Sub

End Class
