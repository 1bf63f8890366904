' Loads every student in the selected course and division, overlays any trial marks already saved
' for them, and fills the shared grid dgvTrialMarkEntry in one of three layouts. The layout is
' attendance plus mark, mark only, or grade chosen from a combo. view runs both queries, merges
' the rows by admission number, and hands the merged table to fillGrid, fillGridMarkEntry or
' fillGridGradeEntry. The grid's fixed column positions are shared with the validation functions,
' which read them back before saving. Two further checks count saved sub-subject and criteria
' entries with scalar queries on conSchool.
Imports System.Data.OleDb

Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Builds the student list and the saved-entry list separately, because the detail table holds
    ''' only admission numbers. It then copies each student's saved values into the blank
    ''' placeholder columns. tranObj lets the same load run inside an open transaction, for example
    ''' right after a save.
    ''' </summary>
    Private Sub view(Optional tranObj As OleDbTransaction = Nothing)
        Dim strSql As String
        Dim dtTable As New DataTable
        Dim dtTableDet As New DataTable

        ' Both helpers run before any SQL is built, since the second query below reads
        ' courseSubjectTrialId and the dispatch reads cboPart.Tag and entryMethod.
        getPartId(tranObj)
        getIds(tranObj)

        ' Since HeadStudentId is not available in USATrialMarkEntryDet, ClassNo, AdmissionNo and Name are fetched from the Students table itself.
        strSql = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId FROM Students  WHERE Students.CourseID=" & cboCourse.SelectedValue &
            " AND Students.DivisionID=" & cboDivision.SelectedValue

        ' The Boolean is concatenated as the text False, so the filter becomes
        ' TerminationStatus=False and keeps only students whose status is false.
        If chkAvoidStudents.Checked = True Then strSql = strSql & " AND TerminationStatus=" & False

        ' An enabled option combo means the subject is taught as options, so only students
        ' registered for the chosen option of this course subject are listed.
        If cboOption.Enabled = True Then
            strSql = strSql & " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & cboSubject.SelectedValue &
            " And USAStudentOptions.SubjectId=" & cboOption.SelectedValue & ")"
        End If
        ' Ordering by ClassNo then Name fixes the grid row order, which the later row-by-row
        ' checks and highlights follow.
        strSql = strSql & " ORDER BY ClassNo,Name "

        If tranObj Is Nothing Then
            dtTable = getDataTable(strSql, conSchool)
        Else
            dtTable = getDataTable(strSql, conSchool, tranObj)
        End If


        ' CSTR(IIF(ISNULL(...))) turns a missing mark or percentage into an empty string, so it
        ' can be copied into the string placeholder columns and still compare equal to "".
        strSql = "SELECT USATrialMarkEntry.TrialEntryId,USATrialEntryBy.TrialEntryById,USATrialMarkEntryDet.TrialEntryDetId,USATrialEntryBy.EntryDate,USATrialEntryBy.StaffId,  " &
            "USATrialMarkEntryDet.AdmissionNo,CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark,CSTR(IIF(ISNULL(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) " &
            "AS MarkPercentage, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description  ,CheckStaffId" &
        " FROM ((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " &
            "INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)  LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId & " AND USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue

        ' Keeps saved entries to the same option subject as the student filter, so two options of
        ' one subject do not mix their marks.
        If cboOption.Enabled = True Then strSql = strSql & " And USATrialEntryBy.SubjectId =" & cboOption.SelectedValue

        If tranObj Is Nothing Then
            dtTableDet = getDataTable(strSql, conSchool)
        Else
            dtTableDet = getDataTable(strSql, conSchool, tranObj)
        End If

        ' With no students there is nothing to show, so the form is reset and the user is told.
        ' Students without saved entries still get a grid with blank values.
        If dtTable.Rows.Count > 0 Then
            If dtTableDet.Rows.Count > 0 Then
                Dim dr() As DataRow
                For selRow As Integer = 0 To dtTable.Rows.Count - 1
                    ' The filter is built as AdmissionNo=<number>, which is a numeric comparison.
                    ' If a student has several detail rows, only the first match dr(0) is copied.
                    dr = dtTableDet.Select("AdmissionNo=" & dtTable.Rows(selRow)("AdmissionNo"))
                    If dr.Count > 0 Then
                        dtTable.Rows(selRow)("Attendance") = dr(0)("Attendance")
                        dtTable.Rows(selRow)("Mark") = dr(0)("Mark")
                        dtTable.Rows(selRow)("Percentage") = dr(0)("MarkPercentage")
                        dtTable.Rows(selRow)("Grade") = dr(0)("GradeName")
                        dtTable.Rows(selRow)("GradeId") = dr(0)("GradeId")
                        dtTable.Rows(selRow)("Description") = dr(0)("Description")
                        dtTable.Rows(selRow)("TrialEntryDetId") = dr(0)("TrialEntryDetId")
                    End If
                Next

                ' Entry date, teacher and checker come from the first detail row only, because
                ' they belong to the entry header rather than to a student.
                dtpDate.Value = dtTableDet.Rows(0)("EntryDate")
                If dtTableDet.Rows(0)("StaffId") Is DBNull.Value Then
                    ' -99999 is the value the code uses for no selection, both here and for an
                    ' empty grade in the grade layout.
                    cboTeacher.SelectedValue = -99999
                Else
                    cboTeacher.SelectedValue = dtTableDet.Rows(0)("StaffId")
                End If

                If dtTableDet.Rows(0)("CheckStaffId") Is DBNull.Value Then
                    cboCheckedBy.SelectedValue = -99999
                Else
                    cboCheckedBy.SelectedValue = dtTableDet.Rows(0)("CheckStaffId")
                End If

            End If
            ' Part 1 uses the attendance-and-mark layout. Other parts choose by entryMethod: "M"
            ' gives mark entry, and any other value gives grade entry.
            If cboPart.Tag = gcnstPart1Id Then
                fillGrid(dtTable)
            Else
                If entryMethod = "M" Then
                    fillGridMarkEntry(dtTable)
                Else
                    fillGridGradeEntry(dtTable, tranObj)
                End If
            End If
            ' A fresh load leaves the grid unchanged, so valueChanged is cleared after the grid is
            ' filled.
            flagDelete = 1
            valueChanged = False
        Else
            initSet()
            uMsgE("No data for specified condition")
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Column layout shared by all three fill methods: 0 detail id, 1 class number, 2 admission
    ''' number, 3 name, 4 attendance, 5 mark, 6 percentage, 7 grade id, 8 grade, 9 description.
    ''' </summary>
    Private Sub fillGrid(ByVal dtGrid As DataTable)
        Dim dgv As DataGridView
        ' flagDelete is cleared while cells are written and set to 1 at the end, bracketing the
        ' whole fill.
        flagDelete = False

        dgv = dgvTrialMarkEntry
        With dgv
            .Rows.Clear()
            ' Starts with 25 blank rows so the grid always shows that many lines. A class of 30
            ' gets five more rows from the Add inside the loop.
            .Rows.Add(25)

            For selRow As Integer = 0 To dtGrid.Rows.Count - 1
                If selRow >= .Rows.Count Then .Rows.Add()
                If dtGrid.Rows(selRow)("TrialEntryDetId") = "" Then
                    ' -1L marks a student with no saved detail row yet. An existing
                    ' TrialEntryDetId is kept so that row can be updated rather than inserted.
                    .Rows(selRow).Cells(0).Value = -1L
                Else
                    .Rows(selRow).Cells(0).Value = dtGrid.Rows(selRow)("TrialEntryDetId")
                End If

                .Rows(selRow).Cells(1).Value = dtGrid.Rows(selRow)("ClassNo")
                .Rows(selRow).Cells(3).Value = dtGrid.Rows(selRow)("Name")
                .Rows(selRow).Cells(2).Value = dtGrid.Rows(selRow)("AdmissionNo")
                ' A blank attendance means nothing was saved, so the student defaults to present
                ' with an editable mark.
                If dtGrid.Rows(selRow)("Attendance") = "" Then
                    .Rows(selRow).Cells(4).Value = "P"
                    .Rows(selRow).Cells(4).Style.ForeColor = Color.Green
                    .Rows(selRow).Cells(5).ReadOnly = False
                    .Rows(selRow).Cells(5).Value = dtGrid.Rows(selRow)("Mark")
                Else
                    .Rows(selRow).Cells(4).Value = dtGrid.Rows(selRow)("Attendance")
                    If dtGrid.Rows(selRow)("Attendance") = "P" Then
                        .Rows(selRow).Cells(5).ReadOnly = False
                        .Rows(selRow).Cells(4).Style.ForeColor = Color.Green
                        .Rows(selRow).Cells(5).Value = dtGrid.Rows(selRow)("Mark")
                    Else
                        .Rows(selRow).Cells(5).ReadOnly = True
                        .Rows(selRow).Cells(4).Style.ForeColor = Color.Red
                        .Rows(selRow).Cells(5).Value = Nothing
                    End If
                End If

                .Rows(selRow).Cells(6).Value = dtGrid.Rows(selRow)("Percentage")
                .Rows(selRow).Cells(8).Value = dtGrid.Rows(selRow)("Grade")
                .Rows(selRow).Cells(7).Value = dtGrid.Rows(selRow)("GradeId")
                .Rows(selRow).Cells(9).Value = dtGrid.Rows(selRow)("Description")
            Next

            .Columns(4).ReadOnly = False

            ' The padding rows after the last student have attendance and mark locked, so values
            ' cannot be typed against rows with no student.
            For selRow As Integer = dtGrid.Rows.Count To dgv.Rows.Count - 1
                .Rows(selRow).Cells(4).ReadOnly = True
                .Rows(selRow).Cells(5).ReadOnly = True
            Next

            ' Even and odd rows alternate white and grey, while the editable columns 4 and 5 keep
            ' the same light tint in every row.
            For row As Integer = 0 To .Rows.Count - 1
                If row Mod 2 = 0 Then
                    For col As Integer = 0 To .Columns.Count - 1
                        If col <> 4 And col <> 5 Then
                            .Rows(row).Cells(col).Style.BackColor = Color.White
                        Else
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(251, 240, 230)
                        End If
                    Next
                Else
                    For col As Integer = 0 To .Columns.Count - 1
                        If col <> 4 And col <> 5 Then
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(234, 239, 238)
                        Else
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(251, 240, 230)
                        End If
                    Next
                End If
            Next
            .ClearSelection()
            ' Row 0 always exists because of the 25 padding rows, so selecting its attendance cell
            ' cannot go out of range.
            .Rows(0).Cells(4).Selected = True
            .Focus()
        End With
        dgv = Nothing
        flagDelete = 1
        SetSelectionColor(0)
    End Sub

    ''' <summary>
    ''' Mark-only layout: attendance is forced to "P", the percentage is cleared, and descriptions
    ''' go into htdesList instead of column 9. The editable columns are 5 and 9.
    ''' </summary>
    Private Sub fillGridMarkEntry(ByVal dtGrid As DataTable)
        Dim dgv As DataGridView
        Dim selectedadmissionNo As Long

        flagDelete = False

        initgridMarkEntry()

        ' htdesList is rebuilt on every fill, keyed by admission number, and column 9 is tinted
        ' from it below.
        htdesList.Clear()

        dgv = dgvTrialMarkEntry
        With dgv
            .Rows.Clear()
            .Rows.Add(25)

            For selRow As Integer = 0 To dtGrid.Rows.Count - 1
                If selRow >= .Rows.Count Then .Rows.Add()
                If dtGrid.Rows(selRow)("TrialEntryDetId") = "" Then
                    .Rows(selRow).Cells(0).Value = -1L
                Else
                    .Rows(selRow).Cells(0).Value = dtGrid.Rows(selRow)("TrialEntryDetId")
                End If

                .Rows(selRow).Cells(1).Value = dtGrid.Rows(selRow)("ClassNo")
                .Rows(selRow).Cells(3).Value = dtGrid.Rows(selRow)("Name")
                .Rows(selRow).Cells(2).Value = dtGrid.Rows(selRow)("AdmissionNo")

                ' Saved attendance is ignored here, so every listed student shows as present with
                ' an editable mark.
                .Rows(selRow).Cells(4).Value = "P"
                .Rows(selRow).Cells(5).ReadOnly = False
                .Rows(selRow).Cells(5).Value = dtGrid.Rows(selRow)("Mark")
                .Rows(selRow).Cells(6).Value = Nothing
                .Rows(selRow).Cells(8).Value = dtGrid.Rows(selRow)("Grade")
                .Rows(selRow).Cells(7).Value = dtGrid.Rows(selRow)("GradeId")

                selectedadmissionNo = dtGrid.Rows(selRow)("AdmissionNo")
                ' Only students with a non-empty description are added. Their column 9 is then
                ' tinted lavender, instead of the description being shown as text.
                If dtGrid.Rows(selRow)("Description").ToString <> "" Then htdesList.Add(selectedadmissionNo, dtGrid.Rows(selRow)("Description"))
            Next

            For row As Integer = 0 To .Rows.Count - 1
                If row Mod 2 = 0 Then
                    For col As Integer = 0 To .Columns.Count - 1
                        If col <> 5 And col <> 9 Then
                            .Rows(row).Cells(col).Style.BackColor = Color.White
                        Else
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(251, 240, 230)
                            If col = 9 Then
                                ' On the padding rows Cells(2).Value is Nothing, which becomes 0
                                ' when assigned to the Long.
                                selectedadmissionNo = .Rows(row).Cells(2).Value
                                If htdesList.Contains(selectedadmissionNo) Then .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(185, 173, 220)
                            End If
                        End If
                    Next
                Else
                    For col As Integer = 0 To .Columns.Count - 1
                        If col <> 5 And col <> 9 Then
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(234, 239, 238)
                        Else
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(251, 240, 230)
                            If col = 9 Then
                                selectedadmissionNo = .Rows(row).Cells(2).Value
                                If htdesList.Contains(selectedadmissionNo) Then .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(185, 173, 220)
                            End If
                        End If
                    Next
                End If
            Next
            .ClearSelection()
            .Rows(0).Cells(5).Selected = True
            .Focus()
        End With
        dgv = Nothing
        flagDelete = 1
        SetSelectionColor(0)
    End Sub

    ''' <summary>
    ''' Grade layout: the grade is picked in the combo cell in column 8, and column 7 holds the same
    ''' grade id as a Long. The validation functions read column 7.
    ''' </summary>
    Private Sub fillGridGradeEntry(ByVal dtGrid As DataTable, Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim dgv As DataGridView
        Dim gradeId As Integer
        Dim selectedadmissionNo As Long
        Dim dt As New DataTable
        Dim dgvCbo1 As New DataGridViewComboBoxCell

        flagDelete = False

        ' The grade setup runs on the same transaction as the load, before any row is filled.
        initGradeEntry(tranObj)

        htdesList.Clear()

        dgv = dgvTrialMarkEntry
        With dgv
            .Rows.Clear()
            .Rows.Add(25)

            For selRow As Integer = 0 To dtGrid.Rows.Count - 1
                If selRow >= .Rows.Count Then .Rows.Add()
                If dtGrid.Rows(selRow)("TrialEntryDetId") = "" Then
                    .Rows(selRow).Cells(0).Value = -1L
                Else
                    .Rows(selRow).Cells(0).Value = dtGrid.Rows(selRow)("TrialEntryDetId")
                End If

                .Rows(selRow).Cells(1).Value = dtGrid.Rows(selRow)("ClassNo")
                .Rows(selRow).Cells(3).Value = dtGrid.Rows(selRow)("Name")
                .Rows(selRow).Cells(2).Value = dtGrid.Rows(selRow)("AdmissionNo")

                .Rows(selRow).Cells(4).Value = "P"
                .Rows(selRow).Cells(5).Value = Nothing
                .Rows(selRow).Cells(6).Value = Nothing
                ' Column 8 must hold a DataGridViewComboBoxCell at this point, or this implicit
                ' conversion fails at run time.
                dgvCbo1 = .Rows(selRow).Cells(8)
                ' An empty GradeId means no saved grade, so both the combo and column 7 get the
                ' -99999 value. isAllDataEntered later reports these rows as missing.
                If dtGrid.Rows(selRow)("GradeId") = "" Then
                    dgvCbo1.Value = -99999
                    .Rows(selRow).Cells(7).Value = -99999L
                Else
                    ' GradeId arrives as a string from the placeholder column and is converted to
                    ' Integer for the combo, while column 7 keeps the raw value.
                    gradeId = dtGrid.Rows(selRow)("GradeId")
                    dgvCbo1.Value = gradeId
                    .Rows(selRow).Cells(7).Value = dtGrid.Rows(selRow)("GradeId")
                End If
                selectedadmissionNo = dtGrid.Rows(selRow)("AdmissionNo")
                If dtGrid.Rows(selRow)("Description").ToString <> "" Then htdesList.Add(selectedadmissionNo, dtGrid.Rows(selRow)("Description"))
            Next

            For row As Integer = 0 To .Rows.Count - 1
                If row Mod 2 = 0 Then
                    For col As Integer = 0 To .Columns.Count - 1
                        ' In this layout the grade and description columns, 8 and 9, carry the
                        ' editable tint.
                        If col <> 8 And col <> 9 Then
                            .Rows(row).Cells(col).Style.BackColor = Color.White
                        Else
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(251, 240, 230)
                            If col = 9 Then
                                selectedadmissionNo = .Rows(row).Cells(2).Value
                                If htdesList.Contains(selectedadmissionNo) Then .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(185, 173, 220)
                            End If
                        End If
                    Next
                Else
                    For col As Integer = 0 To .Columns.Count - 1
                        If col <> 8 And col <> 9 Then
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(234, 239, 238)
                        Else
                            .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(251, 240, 230)
                            If col = 9 Then
                                selectedadmissionNo = .Rows(row).Cells(2).Value
                                If htdesList.Contains(selectedadmissionNo) Then .Rows(row).Cells(col).Style.BackColor = Color.FromArgb(185, 173, 220)
                            End If
                        End If
                    Next
                End If
            Next
            .ClearSelection()
            .Rows(0).Cells(8).Selected = True
            .Focus()
        End With
        dgv = Nothing
        flagDelete = 1
        SetSelectionColor(0)
    End Sub
    ''' <summary>
    ''' Loads the grade bands for gradeTypeId (name, point and percentage range) into the form-level
    ''' dt, passing tranObj to getDataTable even when it is Nothing.
    ''' </summary>
    Private Sub getGrade(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim strSql As String
        getPartId(tranObj)

        strSql = "SELECT GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage " &
                            " FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & gradeTypeId
        dt = getDataTable(strSql, conSchool, tranObj)

    End Sub

    ''' <summary>
    ''' Before saving, looks for a present student with no mark ("M") or no grade ("G") and asks
    ''' once whether to continue. Yes returns True at once. No moves the cursor to the first gap and
    ''' returns False.
    ''' </summary>
    Private Function isAllDataEntered() As Boolean
        Dim intCol As Integer
        Dim answer As Object
        Dim dgv As DataGridView
        Dim intDgvCurrentRow As Integer

        dgv = dgvTrialMarkEntry
        ' A current cell must exist here. Its row is remembered so its highlight can be reset if
        ' the cursor is moved.
        intDgvCurrentRow = dgv.CurrentCell.RowIndex
        For selRow As Integer = 0 To dgv.Rows.Count - 1
            ' Padding rows have no attendance value, so they never count as missing entries.
            If dgv.Rows(selRow).Cells(4).Value = "P" Then
                If entryMethod = "M" Then
                    If String.IsNullOrWhiteSpace(dgv.Rows(selRow).Cells(5).Value) Then
                        intCol = 5
                        answer = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                    End If
                ElseIf entryMethod = "G" Then
                    If dgv.Rows(selRow).Cells(7).Value = -99999L Then
                        intCol = 8
                        answer = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                    End If
                End If

                ' answer stays Nothing until a gap is found, and Nothing matches neither vbYes nor
                ' vbNo. So complete rows fall through and the scan continues. For example, in mark
                ' mode a blank mark on row 3 triggers the prompt, and No selects row 3, column 5.
                If answer = vbYes Then
                    Return True
                ElseIf answer = vbNo Then
                    dgv.ClearSelection()
                    dgv.CurrentCell = dgv.Rows(selRow).Cells(intCol)
                    dgv.CurrentCell.Selected = True
                    dgv.Focus()
                    SetRowDefaultColor(intDgvCurrentRow)
                    SetSelectionColor(selRow)
                    Return False
                End If

            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns True as soon as any row holds real data: an "A" attendance, a non-blank mark in mark
    ''' mode, or a grade other than -99999 otherwise. The "No data to save" message is shown only
    ''' when dataExistCheck is 1.
    ''' </summary>
    Private Function isValidEntry(ByVal dataExistCheck As Integer) As Boolean
        Dim dgv As DataGridView

        dgv = dgvTrialMarkEntry
        With dgv
            For row As Integer = 0 To .Rows.Count - 1
                If .Rows(row).Cells(4).Value = "A" Then Return True
                If entryMethod = "M" Then
                    If Not String.IsNullOrWhiteSpace(.Rows(row).Cells(5).Value) Then Return True
                Else
                    ' Padding rows have Nothing in column 7, so IsNot Nothing keeps them from
                    ' being compared with the -99999L value.
                    If .Rows(row).Cells(7).Value IsNot Nothing AndAlso Not .Rows(row).Cells(7).Value = -99999L Then Return True
                End If
            Next
            If dataExistCheck = 1 Then
                uMsgE("No data to save")
                btnSave.Focus()
                Return False
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' SELECT 1 with ExecuteScalar returns 1 when at least one sub-subject trial entry detail row
    ''' matches the selected division, subject, term, assessment, trial and part. It returns Nothing
    ''' when there are none, so the result is True only if such entries exist.
    ''' </summary>
    Private Function isSubSubjectSettingsDone() As Boolean
        Dim flagSubSub As Integer = 0
        Dim cmdSubSub As New OleDbCommand("SELECT 1
                    FROM USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN ((USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                    WHERE (((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubject.CoursePartId)=" & cboPart.SelectedValue & "))", conSchool)
        ' ExecuteScalar needs conSchool to be open when this runs.
        Dim rowCount As Object = cmdSubSub.ExecuteScalar
        If rowCount = 1 Then
            flagSubSub = 1
            Return True
        Else
            If flagSubSub = 0 Then
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks student by student whether any criteria mark is linked, through the tool mark
    ''' details, to this trial entry's detail row. It returns True at the first hit. That costs one
    ''' query per filled grid row, and getIds runs first because the query uses trialEntryId.
    ''' </summary>
    Private Function isCriteriaMarkEntryDone() As Boolean
        getIds()
        Dim flagToolMark As Integer = 0
        Dim dr As String
        For row As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
            ' Padding rows have no admission number and are skipped, so only listed students are
            ' queried.
            If Not dgvTrialMarkEntry.Rows(row).Cells(2).Value Is Nothing Then

                dr = "SELECT 1 FROM USAToolMarkEntryDet INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId WHERE (((USAToolMarkEntryDet.TrialEntryDetId) IN (SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntryDet
                              WHERE (((USATrialMarkEntryDet.TrialEntryId) =" & trialEntryId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & dgvTrialMarkEntry.Rows(row).Cells(2).Value & ")))))"
                Dim cmdCriteriaMark As New OleDbCommand(dr, conSchool)
                Dim rowCountCri As Object = cmdCriteriaMark.ExecuteScalar
                If rowCountCri = 1 Then
                    flagToolMark = 1
                    Return True
                End If
            End If
        Next
        If flagToolMark = 0 Then
            Return False
        End If
    End Function

End Class
