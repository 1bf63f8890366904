' Writes the tool-mark grid to the database and removes it again. saveTrialMarkentryBy stores a
' USATrialEntryBy header row. saveTrialMarkEntryDet then walks the student rows and calls
' saveTrialDetails, which stores one USATrialMarkEntryDet row per student and passes its id to
' saveToolDetails for the per-tool USAToolMarkEntryDet rows. All of these share one transaction
' and reuse the form fields ht, dt and dtToolEntry, so each call overwrites what the previous one
' left there. In the grid, row 0 holds the tool ids, column 0 holds the stored detail id (-1 when
' none), column 2 the admission number and column 4 the attendance. isValidDelete must pass before
' delete removes rows child tables first.
Imports System.Data.OleDb

Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts or updates the header row for this trial entry, division and optional subject. When
    ''' trialEntryById is -1, it first searches for a matching header. If one is found, its id is
    ''' kept in trialEntryById and the row is updated. If none is found, a new id comes from
    ''' getNewId and saveRecords is called with an empty condition, which is the insert path. When
    ''' trialEntryById already holds an id, that row is updated directly.
    ''' </summary>
    Private Sub saveTrialMarkentryBy(ByVal tranObj As OleDbTransaction)

        ht = New Hashtable
        With ht
            .Add("TrialEntryId", trialEntryId)
            .Add("DivisionId", cboDivision.SelectedValue)
            ' -99999 is the combo's "nothing selected" value, and it is stored as NULL rather than
            ' as a number.
            If cboTeacher.SelectedValue <> -99999 Then
                .Add("StaffId", cboTeacher.SelectedValue)
            Else
                .Add("StaffId", DBNull.Value)
            End If
            If cboCheckedBy.SelectedValue <> -99999 Then
                .Add("CheckStaffId", cboCheckedBy.SelectedValue)
            Else
                .Add("CheckStaffId", DBNull.Value)
            End If
            .Add("UserId", gLoginUserId)
            .Add("EntryDate", sqlDate(dtpDate.Value, True))

            ' The option combo decides SubjectId. The lookup below follows the same rule and uses
            ' IS NULL for the disabled case, because an "= NULL" comparison in SQL would never
            ' match.
            If cboOption.Enabled = True Then
                .Add("SubjectId", cboOption.SelectedValue)
            Else
                .Add("SubjectId", DBNull.Value)
            End If
        End With
        Dim strSql As String
        If trialEntryById = -1 Then
            strSql = "SELECT USATrialEntryBy.TrialEntryById FROM USATrialEntryBy
                      WHERE (((USATrialEntryBy.TrialEntryId)=" & trialEntryId & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") "
            If cboOption.Enabled = True Then
                strSql += " AND ((USATrialEntryBy.SubjectId)=" & cboOption.SelectedValue & ")"
            Else
                strSql += " AND (USATrialEntryBy.SubjectId IS NULL)"
            End If
            ' Closes the outermost parenthesis opened right after WHERE; the subject condition
            ' added above is balanced on its own.
            strSql += ")"
            dt = getDataTable(strSql, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                ' Storing the found id makes later saves in this session take the direct update
                ' path.
                trialEntryById = dt.Rows(0)("TrialEntryById")
                saveRecords("USATrialEntryBy", ht, "TrialEntryById=" & trialEntryById, conSchool, tranObj)
            Else
                ht.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))
                saveRecords("USATrialEntryBy", ht, "", conSchool, tranObj)
            End If
        Else
            saveRecords("USATrialEntryBy", ht, "TrialEntryById=" & trialEntryById, conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Rows from index 2 are students; a row without an admission number in column 2 is skipped. A
    ''' row is saved when it is marked absent ("A"), has a total mark at colIndex + 1, or, in grade
    ''' mode "G", has a grade at colIndex + 3. Otherwise a previously stored row (column 0 not -1)
    ''' has its tool marks deleted before its detail row, so child rows never outlive their parent.
    ''' </summary>
    Private Sub saveTrialMarkEntryDet(ByVal tranObj As OleDbTransaction)

        Dim dgvToolMarkEntry As DataGridView = Nothing

        dgvToolMarkEntry = Me.dgvToolMarkEntry
        With dgvToolMarkEntry
            Dim dValid As Object
            For RowCount As Integer = 2 To .Rows.Count - 1
                dValid = .Rows(RowCount).Cells(colIndex + 1).Value
                If .Rows(RowCount).Cells(2).Value IsNot Nothing Then
                    If .Rows(RowCount).Cells(4).Value = "A" Then
                        Call saveTrialDetails(RowCount, tranObj)
                    ElseIf .Rows(RowCount).Cells(colIndex + 1).Value IsNot Nothing Then
                        Call saveTrialDetails(RowCount, tranObj)
                    ElseIf entryMethod = "G" AndAlso .Rows(RowCount).Cells(colIndex + 3).Value IsNot Nothing Then
                        Call saveTrialDetails(RowCount, tranObj)
                    Else
                        If .Rows(RowCount).Cells(0).Value <> -1 Then
                            deleteRecords("USAToolMarkEntryDet", "TrialEntryDetId=" & .Rows(RowCount).Cells(0).Value, conSchool, tranObj)
                            deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" & .Rows(RowCount).Cells(0).Value, conSchool, tranObj)
                        End If
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Saves one student's detail row and then that student's tool marks. dtToolEntry is reloaded
    ''' on every call, so saveToolDetails sees the tool rows as they stand before this student's
    ''' writes. Columns colIndex + 1 to colIndex + 3 hold the total mark, the percentage and the
    ''' grade.
    ''' </summary>
    Private Sub saveTrialDetails(ByVal rowIndex As Integer, ByVal tranObj As OleDbTransaction)

        Dim dgvToolMarkEntry As DataGridView = Nothing
        Dim strQuery As String
        Dim studentKey As Long
        Dim trialEntrysDetId As Integer = -1

        dtToolEntry = getToolMarkDetails(tranObj)
        dgvToolMarkEntry = Me.dgvToolMarkEntry
        ht = New Hashtable
        With ht
            .Add("TrialEntryId", trialEntryId)
            .Add("AdmissionNo", dgvToolMarkEntry.Rows(rowIndex).Cells(2).Value)
            .Add("Mark", dgvToolMarkEntry.Rows(rowIndex).Cells(colIndex + 1).Value)
            .Add("MarkInPer", dgvToolMarkEntry.Rows(rowIndex).Cells(colIndex + 2).Value)
            .Add("GradeId", dgvToolMarkEntry.Rows(rowIndex).Cells(colIndex + 3).Value)
            .Add("Attendance", strSQL(dgvToolMarkEntry.Rows(rowIndex).Cells(4).Value))

            ' Part 1 stores no description. Other parts take it from htdesList keyed by admission
            ' number, and a student missing from that table gets NULL.
            If cboPart.Tag = gcnstPart1Id Then
                .Add("Description", DBNull.Value)
            Else
                studentKey = dgvToolMarkEntry.Rows(rowIndex).Cells(2).Value
                If htdesList.ContainsKey(studentKey) = True Then
                    .Add("Description", strSQL(htdesList(studentKey)))
                Else
                    .Add("Description", DBNull.Value)
                End If
            End If
        End With

        ' A -1 id may still match a stored row, so the query looks for this student under the
        ' current courseSubjectTrialId before inserting. An existing row is updated; otherwise a
        ' new TrialEntryDetId is taken and inserted.
        If dgvToolMarkEntry.Rows(rowIndex).Cells(0).Value = -1 Then
            strQuery = "SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId  Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & dgvToolMarkEntry.Rows(rowIndex).Cells(2).Value & " )) "
            dt = getDataTable(strQuery, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                ' saveRecords must run before saveToolDetails, because saveToolDetails replaces
                ' the shared ht with its own tables.
                saveRecords("USATrialMarkEntryDet", ht, "TrialEntryDetId=" & dt.Rows(0)("TrialEntryDetId"), conSchool, tranObj)

                Call saveToolDetails(rowIndex, dt.Rows(0)("TrialEntryDetId"), tranObj)
            Else


                trialEntrysDetId = getNewId("TrialEntryDetId", "USATrialMarkEntryDet", conSchool, tranObj)
                ht.Add("TrialEntryDetId", trialEntrysDetId)


                saveRecords("USATrialMarkEntryDet", ht, "", conSchool, tranObj)

                Call saveToolDetails(rowIndex, trialEntrysDetId, tranObj)
            End If
        Else
            ' A known id in column 0 is updated in place and reused for the tool rows.
            saveRecords("USATrialMarkEntryDet", ht, "TrialEntryDetId=" & dgvToolMarkEntry.Rows(rowIndex).Cells(0).Value, conSchool, tranObj)

            Call saveToolDetails(rowIndex, dgvToolMarkEntry.Rows(rowIndex).Cells(0).Value, tranObj)
        End If

    End Sub

    ''' <summary>
    ''' Writes one USAToolMarkEntryDet row per tool column, taking the tool id from row 0 of the
    ''' same column. Lookup order: first the dtToolEntry cache, then a direct query in the same
    ''' transaction, and only when both miss is a new ToolEntryDetId taken and inserted.
    ''' </summary>
    Private Sub saveToolDetails(ByVal rowIndex As Integer, ByVal trialEntrysDetId As Long, ByVal tranObj As OleDbTransaction)

        Dim dgvToolMarkEntry As DataGridView = Nothing
        Dim strSql As String
        Dim dr() As DataRow
        Dim cellObj As New DataGridViewComboBoxCell

        dgvToolMarkEntry = Me.dgvToolMarkEntry
        ht = New Hashtable

        ' Part 1 has one column per tool from column 5 to colIndex, and only the mark is stored.
        If cboPart.Tag = gcnstPart1Id Then
            For ColCount As Integer = 5 To colIndex Step 1
                ht = New Hashtable
                ht.Add("TrialEntryDetId", trialEntrysDetId)
                ht.Add("CourseSubjectTrialToolId", dgvToolMarkEntry.Rows(0).Cells(ColCount).Value)
                ht.Add("Mark", dgvToolMarkEntry.Rows(rowIndex).Cells(ColCount).Value)
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", DBNull.Value)
                ht.Add("Description", DBNull.Value)

                ' The cache was loaded before this student's detail row was written, so a miss
                ' here still needs the database query below before inserting.
                dr = dtToolEntry.Select("TrialEntryDetId=" & trialEntrysDetId & " AND CourseSubjectTrialToolId=" & dgvToolMarkEntry.Rows(0).Cells(ColCount).Value)
                If dr.Count > 0 Then
                    saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dr(0)("ToolEntryDetId"), conSchool, tranObj)
                Else
                    strSql = "SELECT USAToolMarkEntryDet.ToolEntryDetId From USAToolMarkEntryDet Where (((USAToolMarkEntryDet.TrialEntryDetId) =" & trialEntrysDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) =" & dgvToolMarkEntry.Rows(0).Cells(ColCount).Value & ")) "
                    dt = getDataTable(strSql, conSchool, tranObj)
                    If dt.Rows.Count > 0 Then
                        saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dt.Rows(0)("ToolEntryDetId"), conSchool, tranObj)
                    Else
                        ht.Add("ToolEntryDetId", getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj))
                        saveRecords("USAToolMarkEntryDet", ht, "", conSchool, tranObj)
                    End If
                End If

            Next ColCount
        ElseIf entryMethod = "M" Then
            ' Mark mode uses three columns per tool: the mark at colCount and the grade at
            ' colCount + 2. For example, with colIndex = 10 the loop visits columns 5 and 8 only.
            For colCount As Integer = 5 To colIndex Step 3
                ht = New Hashtable
                ht.Add("TrialEntryDetId", trialEntrysDetId)
                ht.Add("CourseSubjectTrialToolId", dgvToolMarkEntry.Rows(0).Cells(colCount).Value)
                ht.Add("Mark", dgvToolMarkEntry.Rows(rowIndex).Cells(colCount).Value)
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", dgvToolMarkEntry.Rows(rowIndex).Cells(colCount + 2).Value)
                ht.Add("Description", DBNull.Value)

                dr = dtToolEntry.Select("TrialEntryDetId=" & trialEntrysDetId & " And CourseSubjectTrialToolId=" & dgvToolMarkEntry.Rows(0).Cells(colCount).Value)
                If dr.Count > 0 Then
                    saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dr(0)("ToolEntryDetId"), conSchool, tranObj)
                Else
                    strSql = "SELECT USAToolMarkEntryDet.ToolEntryDetId From USAToolMarkEntryDet Where (((USAToolMarkEntryDet.TrialEntryDetId) =" & trialEntrysDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) =" & dgvToolMarkEntry.Rows(0).Cells(colCount).Value & ")) "
                    dt = getDataTable(strSql, conSchool, tranObj)
                    If dt.Rows.Count > 0 Then
                        saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dt.Rows(0)("ToolEntryDetId"), conSchool, tranObj)
                    Else
                        ht.Add("ToolEntryDetId", getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj))
                        saveRecords("USAToolMarkEntryDet", ht, "", conSchool, tranObj)
                    End If
                End If

            Next colCount
        Else
            ' Any other entry method stores grades only, one combo column per tool, with Mark left
            ' NULL.
            For colCount As Integer = 5 To colIndex Step 1
                ht = New Hashtable
                ht.Add("TrialEntryDetId", trialEntrysDetId)
                ht.Add("CourseSubjectTrialToolId", dgvToolMarkEntry.Rows(0).Cells(colCount).Value)
                ht.Add("Mark", DBNull.Value)
                ht.Add("MarkInPer", DBNull.Value)
                ' DirectCast throws InvalidCastException if a tool cell in this mode is not a
                ' DataGridViewComboBoxCell.
                cellObj = DirectCast(dgvToolMarkEntry.Rows(rowIndex).Cells(colCount), DataGridViewComboBoxCell)
                ' As with the header combos, -99999 means no grade and is stored as NULL.
                If cellObj.Value <> -99999 Then
                    ht.Add("GradeId", cellObj.Value)
                Else
                    ht.Add("GradeId", DBNull.Value)
                End If
                ht.Add("Description", DBNull.Value)

                dr = dtToolEntry.Select("TrialEntryDetId=" & trialEntrysDetId & " And CourseSubjectTrialToolId=" & dgvToolMarkEntry.Rows(0).Cells(colCount).Value)
                If dr.Count > 0 Then
                    saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dr(0)("ToolEntryDetId"), conSchool, tranObj)
                Else
                    strSql = "SELECT USAToolMarkEntryDet.ToolEntryDetId From USAToolMarkEntryDet Where (((USAToolMarkEntryDet.TrialEntryDetId) =" & trialEntrysDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) =" & dgvToolMarkEntry.Rows(0).Cells(colCount).Value & ")) "
                    dt = getDataTable(strSql, conSchool, tranObj)
                    If dt.Rows.Count > 0 Then
                        saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dt.Rows(0)("ToolEntryDetId"), conSchool, tranObj)
                    Else
                        ht.Add("ToolEntryDetId", getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj))
                        saveRecords("USAToolMarkEntryDet", ht, "", conSchool, tranObj)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the existing tool rows (ids, detail ids and tool ids) for the current trial, subject
    ''' and division, and for the option subject when that combo is enabled. getCourseSubjectTrialId
    ''' runs first because the query is built from courseSubjectTrialId. When the option combo is
    ''' disabled, no SubjectId condition is added at all.
    ''' </summary>
    Private Function getToolMarkDetails(ByVal tranObj As OleDbTransaction) As DataTable

        Dim strSql As String
        getCourseSubjectTrialId(tranObj)
        strSql = "Select USAToolMarkEntryDet.ToolEntryDetId, USAToolMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.CourseSubjectTrialToolId  FROM USATrialMarkEntry INNER JOIN " &
                "((USATrialEntryBy INNER JOIN USATrialMarkEntryDet On USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN " &
                " USAToolMarkEntryDet On USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId  " &
                "WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId & " And USATrialMarkEntry.CourseSubjectId=" & cboSubject.SelectedValue & " And USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue
        If cboOption.Enabled = True Then
            strSql += " And USATrialEntryBy.SubjectId =" & cboOption.SelectedValue
        End If
        getToolMarkDetails = getDataTable(strSql, conSchool, tranObj)

    End Function

    ''' <summary>
    ''' Clears the unsaved-changes flag and the grid, then reloads it through viewDetails using the
    ''' caller's transaction if one is given.
    ''' </summary>
    Private Sub saveRefresh(Optional tranObj As OleDbTransaction = Nothing)
        valueChanged = False
        dgvToolMarkEntry.Rows.Clear()
        viewDetails(tranObj)
    End Sub


    ''' <summary>
    ''' Stores the checkbox as 1 or 0 under this form's name through conReg, outside any
    ''' transaction.
    ''' </summary>
    Private Sub saveSystemSettings()
        If chkAvoidStudents.Checked = True Then
            SaveFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", 1, conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", 0, conReg, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failing one stops the delete and moves focus. The
    ''' isLocked and IsRankGeneratedDelete branches show no message here. "T" from getUserPowerFinal
    ''' is reported as a temporary lock.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If flagDelete = 0 Or trialEntryById = -1 Then
            uMsgE(" No data is saved to delete")
            btnView.Focus()
            Return False
        ElseIf chkAvoidStudents.Checked = True Then
            uMsgE("Can't delete by avoiding terminated students")
            chkAvoidStudents.Focus()
            Return False
        ElseIf isLocked() Then
            btnDelete.Focus()
            Return False
        ElseIf IsRankGeneratedDelete() Then
            btnSave.Focus()
            Return False
        ElseIf getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, Nothing) = "T" Then
            uMsgE("Can't Delete;Mark Entry Temporary Locked")
            chkAvoidStudents.Focus()
            Return False
        ElseIf chkDateLocked() Then
            uMsgE("Can't Delete;Datewise Temporary Locked")
            chkAvoidStudents.Focus()
            Return False
        ElseIf isSubSubjectSettingsDone() Then
            uMsgE("Can't Delete;Sub Subject Mark Entry already done")
            btnDelete.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes, for every row with an admission number and a stored detail id, the tool marks and
    ''' then the detail row. userValidate records that at least one stored row was removed. Only
    ''' then is the header row deleted, and the parent USATrialMarkEntry row goes only when no other
    ''' USATrialEntryBy row still refers to the same TrialEntryId.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)

        Dim strDelSQL As String = ""
        Dim userValidate As Integer = 0

        With dgvToolMarkEntry
            For rowIndex As Integer = 0 To .Rows.Count - 1
                If .Rows(rowIndex).Cells(2).Value IsNot Nothing Then
                    If .Rows(rowIndex).Cells(0).Value <> -1 Then
                        userValidate = 1
                        deleteRecords("USAToolMarkEntryDet", "TrialEntryDetId=" & .Rows(rowIndex).Cells(0).Value, conSchool, tranObj)
                        deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" & .Rows(rowIndex).Cells(0).Value, conSchool, tranObj)
                    End If

                End If
            Next rowIndex
        End With

        If userValidate = 1 Then
            deleteRecords("USATrialEntryBy", "TrialEntryById=" & trialEntryById, conSchool, tranObj)
            If isExistingRecord("USATrialEntryBy", "TrialEntryId=" & trialEntryId, tranObj) = False Then
                deleteRecords("USATrialMarkEntry", "TrialEntryId=" & trialEntryId, conSchool, tranObj)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False as soon as any student row has at least one tool mark stored under this
    ''' TrialEntryId. It returns True only when none do and a header row exists. For example, no
    ''' matches with trialEntryById = 12 gives True, while trialEntryById = -1 leaves the default
    ''' False. getIds runs first, and the queries run on conSchool without a transaction.
    ''' </summary>
    Private Function trialMarkEntryDone() As Boolean

        Dim strSql As String
        Dim result As Integer = 0

        Call getIds(Nothing)
        With dgvToolMarkEntry
            For rowIndex As Integer = 2 To .Rows.Count - 1
                If .Rows(rowIndex).Cells(2).Value IsNot Nothing Then
                    strSql = "SELECT 1 FROM USAToolMarkEntryDet WHERE USAToolMarkEntryDet.TrialEntryDetId IN (SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntryDet
                              WHERE (((USATrialMarkEntryDet.TrialEntryId) =" & trialEntryId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & dgvToolMarkEntry.Rows(rowIndex).Cells(2).Value & ")))"
                    Dim cmd As OleDbCommand
                    cmd = New OleDbCommand(strSql, conSchool)
                    ' ExecuteScalar returns Nothing when no row matches, and in Visual Basic
                    ' Nothing compared with 1 is False, so that case simply continues the loop.
                    If cmd.ExecuteScalar = 1 Then
                        result = 1
                        Return False
                    End If
                End If
            Next rowIndex
        End With


        ' result can only be 0 here, because finding a match returns from inside the loop.
        If result = 0 And trialEntryById <> -1 Then
            trialMarkEntryDone = True
        End If
    End Function


End Class
