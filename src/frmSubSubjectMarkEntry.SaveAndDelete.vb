' Saves and deletes one teacher's sub-subject trial mark entry from the dgvTrialMarkEntry grid,
' and for non-super users applies the date-based lock flags afterwards. save resolves or creates
' the header row in USASubSubjectTrialMarkEntry, then saves the entry-by and detail rows, and then
' runs the lock bookkeeping. The methods share form-level state: SubSubjectTrialEntryId,
' SubSubjectTrialEntryById, courseSubjectTrialId, the ht and dt fields and the combo selections.
' Every database call goes through conSchool inside the transaction passed in. Deletion is gated
' by isValidDelete, and delete removes detail rows before the entry-by row and the header.
Imports eSchool
Imports eSchoolGeneral
Imports eSchoolGradebook
Imports System.Data.OleDb
Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes one grid row into USASubSubjectTrialMarkEntryDet. A row whose detail id cell is -1 is
    ''' first looked up by header and admission number, so a student already stored under this
    ''' header is updated rather than inserted twice.
    ''' </summary>
    Private Sub saveDetails(ByVal rowIndex As Integer, ByVal tranObj As OleDbTransaction)
        Dim sqlDet As String
        With dgvTrialMarkEntry
            ' ht is a shared field that is rebuilt for each row so no value from a previous row
            ' leaks in. The same table serves both insert and update; only the insert path adds
            ' the id key.
            ht = New Hashtable
            ht.Add("SubSubjectTrialEntryId", SubSubjectTrialEntryId)
            ht.Add("AdmissionNo", .Rows(rowIndex).Cells(cxAdmissionNo).Value)
            ht.Add("Mark", .Rows(rowIndex).Cells(cxMark).Value)
            ht.Add("MarkInPer", .Rows(rowIndex).Cells(cxPercentage).Value)
            ht.Add("GradeId", .Rows(rowIndex).Cells(cxGradeId).Value)
            ' Only Attendance passes through strSQL before storing; mark, percentage and grade go
            ' in as the raw cell values.
            ht.Add("Attendance", strSQL(.Rows(rowIndex).Cells(cxAttendance).Value))
            ' -1 in the detail id cell means the row was not loaded from a saved detail record.
            If .Rows(rowIndex).Cells(cxTrialEntryDetId).Value = -1L Then
                sqlDet = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId" & vbCrLf & _
                         "FROM USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId" & vbCrLf & _
                         "WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & SubSubjectTrialEntryId & ") AND ((USASubSubjectTrialMarkEntryDet.AdmissionNo)=?))"

                Dim cmdDet As New OleDbCommand(sqlDet, conSchool, tranObj)
                ' The admission number is bound as an OleDb positional parameter, while the header
                ' id is concatenated into the SQL text.
                cmdDet.Parameters.AddWithValue("?", .Rows(rowIndex).Cells(cxAdmissionNo).Value)
                dt = New DataTable
                Dim daDet As New OleDbDataAdapter(cmdDet)
                daDet.Fill(dt)
                ' Only the first matching detail row is updated; an empty result falls through to
                ' an insert.
                If dt.Rows.Count > 0 Then
                    saveRecords("USASubSubjectTrialMarkEntryDet", ht, "SubSubjectTrialEntryDetId=" & dt.Rows(0)("SubSubjectTrialEntryDetId"), conSchool, tranObj)
                Else
                    ' The new id is taken inside the same transaction just before the insert. The
                    ' empty criteria tells saveRecords to insert rather than update.
                    ht.Add("SubSubjectTrialEntryDetId", getNewId("SubSubjectTrialEntryDetId", "USASubSubjectTrialMarkEntryDet", conSchool, tranObj))
                    saveRecords("USASubSubjectTrialMarkEntryDet", ht, "", conSchool, tranObj)
                End If
            Else
                ' The row already carries its detail id, so it is updated directly with no lookup.
                saveRecords("USASubSubjectTrialMarkEntryDet", ht, "SubSubjectTrialEntryDetId=" & .Rows(rowIndex).Cells(cxTrialEntryDetId).Value, conSchool, tranObj)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Order matters: ids first, then the header, then the entry-by and detail rows that refer to
    ''' it, then upload status, then locks. userPowerLock is cleared first so a value from an
    ''' earlier save does not survive.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        Dim sql As String
        userPowerLock = String.Empty
        Dim cmdSelect As New OleDbCommand

        ' getIds runs first and may fill SubSubjectTrialEntryId; -1 afterwards means no header is
        ' known yet.
        getIds(tranObj)
        If SubSubjectTrialEntryId = -1 Then
            sql = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId FROM USASubSubjectTrialMarkEntry " & _
                  "WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & SubSubjectTrialEntryId & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
            ' The header is looked up by id and the selected term. A found row is reused;
            ' otherwise a new id is taken and saveTrialMarkEntry inserts the header.
            dt = getDataTable(sql, conSchool, tranObj)

            If dt.Rows.Count > 0 Then
                SubSubjectTrialEntryId = dt.Rows(0)("SubSubjectTrialEntryId")
            Else
                SubSubjectTrialEntryId = getNewId("SubSubjectTrialEntryId", "USASubSubjectTrialMarkEntry", conSchool, tranObj)
                saveTrialMarkEntry(tranObj)
            End If
        End If

        saveTrialMarkentryBy(tranObj)
        saveTrialMarkEntryDet(tranObj)
        ' Only when status is 1 are the matching USAUploadMark rows reset to not uploaded.
        If status = 1 Then
            UpdtUploadMark(tranObj)
        End If

        If gLoginUserPowerId <> 1 Then              'if super power then no need for anything , so avoid
            ' A "T" result from getUserPowerFinal leads to updateUserPowerFinal for the same
            ' subject trial, subject and division.
            userPowerLock = getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, tranObj)

            If userPowerLock = "T" Then             ' Only checking Locked Status not TempUnLcked Status
                updateUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, tranObj)
            End If

            'If Already Locked
            '----------------
            sql = "Select USAUserPowerFinalSubSubject.FinalSubSubjectId
                    From USAUserPowerFinal INNER Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinalSubSubject.Finalised) = 'T') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And ((USAUserPowerFinalSubSubject.SubSubjectId) = " & cboSubSubject.SelectedValue & ") And USAUserPowerFinalSubSubject.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"

            ' Finds due sub-subject lock rows: Finalised 'T' with LockDate on or before the server
            ' date. The date is formatted month first with invariant culture inside # delimiters,
            ' so the literal does not depend on the machine's regional settings.
            Dim cmdIfLocked As New OleDbCommand(sql, conSchool, tranObj)

            ' ExecuteScalar returns Nothing when no row matches, so any matching row marks the
            ' entry as locked.
            If cmdIfLocked.ExecuteScalar IsNot Nothing Then
                userPowerLock = "T"
            End If

            sql = "Select 1
                    From USAUserPowerFinal Left Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinal.Finalised) = 'T') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"

            ' This second check works at subject level. The left join lets a due final row count
            ' even when it has no sub-subject rows.
            cmdIfLocked = New OleDbCommand(sql, conSchool, tranObj)

            If cmdIfLocked.ExecuteScalar IsNot Nothing Then
                userPowerLock = "T"
            End If

            'if not locked then lock
            '-----------------------
            sql = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId SET USAUserPowerFinalSubSubject.Finalised = 'Y'
                         Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & _
                             " And (USAUserPowerFinalSubSubject.SubSubjectId = " & cboSubSubject.SelectedValue & ") And USAUserPowerFinalSubSubject.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

            Dim cmdPowerUpdt As New OleDbCommand(sql, conSchool, tranObj)
            ' Every due sub-subject row for this division, subject trial and sub-subject is set to
            ' 'Y', whatever its current Finalised value.
            cmdPowerUpdt.ExecuteNonQuery()

            sql = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId SET USAUserPowerFinalTool.Finalised = 'Y'
                         Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")" & _
                             " And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

            cmdPowerUpdt = New OleDbCommand(sql, conSchool, tranObj)
            ' The same promotion applies to the tool rows, but at subject level without a
            ' sub-subject filter.
            cmdPowerUpdt.ExecuteNonQuery()

            'now we are going to update program full update whether particular datecancelpower or not
            '--------------------------------------------------------------------------------------------------------------

            If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised <> 'Y')", tranObj) Then
                ' The parent row becomes 'Y' only when no option row (outer check) and no
                ' sub-subject row (this check) under it is still not 'Y'. Even then the update
                ' only touches rows whose LockDate is due.
                If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                    sql = " UPDATE   USAUserPowerFinal" & vbCrLf & _
                          "                                    SET   Finalised = 'Y' " & vbCrLf & _
                          "                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    Dim cmdUpdateFinal As New OleDbCommand(sql, conSchool, tranObj)
                    cmdUpdateFinal.ExecuteNonQuery()
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Resets UploadStatus to "N" for the selected division, subject, term and trial, so the marks
    ''' are treated as needing upload again.
    ''' </summary>
    Private Sub UpdtUploadMark(ByVal tranObj As OleDbTransaction)
        Dim subject As String
        Dim sql As String

        ' "AND 1=1" is a neutral start that lets the optional sub-subject condition be appended
        ' with its own leading AND.
        subject = "AND 1=1"
        Dim cmdUpdateMark As New OleDbCommand
        ' -99999 is the sub-subject value that skips the filter, so rows for every sub-subject of
        ' the subject are reset.
        If cboSubSubject.SelectedValue <> -99999L Then
            subject = subject & " AND ((USAUploadMark.SubSubjectId)= " & cboSubSubject.SelectedValue & " )"
        End If


        sql = "UPDATE USAUploadMark SET USAUploadMark.UploadStatus = " & Chr(34) & "N" & Chr(34) & " WHERE (((USAUploadMark.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") " & subject & ")"
        cmdUpdateMark = New OleDbCommand(sql, conSchool, tranObj)
        cmdUpdateMark.ExecuteNonQuery()


    End Sub

    ''' <summary>
    ''' Clears the unsaved-change flag and reloads the grid through view within the same
    ''' transaction.
    ''' </summary>
    Private Sub saveRefresh(ByVal tranObj As OleDbTransaction)
        valueChanged = False
        view(tranObj)
    End Sub

    Private Sub saveSystemSettings()
        If chkAvoidStudents.Checked Then
            ' Stored as 1 or 0 under this form's name through conReg, outside any transaction.
            SaveFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", 1, conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", 0, conReg, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Sets up and shows the shared frmSelect dialog as a modal staff picker listing only teaching
    ''' staff from Staffs, ordered by name, with one visible column.
    ''' </summary>
    Private Sub SelectTeacher()
        Dim teacher As frmSelect
        teacher = frmSelect
        teacher.LoadSelectDet("StaffID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
        teacher.currTable = "Staffs"
        teacher.currOrderBy = "Name"
        teacher.IsExtendedSearch = False

        ' popupPosition "EnteredBy" places the popup 380 pixels right of the form's left edge and
        ' captions it Entered By. Any other value uses 625 pixels and Checked By.
        If popupPosition = "EnteredBy" Then
            teacher.currLeft = Me.Location.X + 380
        Else
            teacher.currLeft = Me.Location.X + 625

        End If

        teacher.currTop = Me.Location.Y + 360
        teacher.currConn = conSchool
        teacher.currWhere = "TeachingStaff<>0"


        teacher.currFormHW(290, 350)
        If popupPosition = "EnteredBy" Then
            teacher.currCapName1 = "Entered By"
        Else
            teacher.currCapName1 = "Checked By"
        End If

        teacher.currColWidth(8, 0, 0, 0, 0, 0, 0, 0, 0, 0)
        teacher.currCols = 1
        teacher.ShowDialog()
        ' Only the local reference is cleared; the form instance itself is not disposed here.
        teacher = Nothing
    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first failure with a message and False. The lock
    ''' check at 205 applies to every user, while the two date checks return False at once for power
    ''' id 1.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        ' flagDelete of 0 or an entry-by id of -1 means nothing saved is loaded to delete.
        If flagDelete = 0 Or SubSubjectTrialEntryById = -1 Then
            uMsgE(" No data is saved to delete")
            btnView.Focus()
            Return False
        End If
        If chkAvoidStudents.Checked = True Then
            uMsgE("Can't delete by avoiding terminated students")
            chkAvoidStudents.Focus()
            Return False
        End If
        If getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, Nothing) = "T" Then
            uMsgE("Can't Delete;Mark Entry Temporary Locked")
            chkAvoidStudents.Focus()
            Return False
        End If

        If chkDateLocked() Then
            uMsgE("Can't Delete;Datewise Sub Subject Temporary Locked")
            chkAvoidStudents.Focus()
            Return False
        End If


        If chkDateSubjectLocked() Then
            uMsgE("Can't Delete;Datewise Temporary Locked")
            chkAvoidStudents.Focus()
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' Runs the same due sub-subject query that save uses, but outside any transaction, after
    ''' refreshing courseSubjectTrialId from the current selections.
    ''' </summary>
    Private Function chkDateLocked() As Boolean
        Dim sql As String
        If gLoginUserPowerId = 1 Then Return False

        sql = ""

        getCourseSubjectTrialId(Nothing)

        sql = "Select USAUserPowerFinalSubSubject.FinalSubSubjectId
                    From USAUserPowerFinal INNER Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinalSubSubject.Finalised) = 'T') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And ((USAUserPowerFinalSubSubject.SubSubjectId) = " & cboSubSubject.SelectedValue & ") And USAUserPowerFinalSubSubject.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"

        Dim cmd As New OleDbCommand(sql, conSchool)

        If cmd.ExecuteScalar IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the due subject-level final row has no sub-subject rows, i.e. the whole
    ''' subject is locked by date.
    ''' </summary>
    Private Function chkDateSubjectLocked() As Boolean
        Dim sql As String
        ' This local dt shadows the shared dt field, so the caller's table is left untouched.
        Dim dt As New DataTable

        If gLoginUserPowerId = 1 Then Return False

        getCourseSubjectTrialId(Nothing)

        sql = "Select USAUserPowerFinal.FinalId,USAUserPowerFinalSubSubject.FinalSubSubjectId " & vbCrLf & _
                 "                 From USAUserPowerFinal left Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId" & vbCrLf & _
                    "                    Where (((USAUserPowerFinal.Finalised) = 'T') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"

        dt = getDataTable(sql, conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Dim r As Integer
            ' The loop always returns on its first pass, so only the first row decides. For
            ' example, a row with FinalId 7 and a null FinalSubSubjectId gives True, while FinalId
            ' 7 with FinalSubSubjectId 12 gives False.
            For r = 0 To dt.Rows.Count - 1
                If Not IsDBNull(dt.Rows(r)("FinalSubSubjectId")) Then
                    Return False
                Else
                    Return True
                End If
            Next
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes the saved detail rows shown in the grid. Only if at least one was deleted does it
    ''' delete this entry-by row, and then the header, but only when no other entry-by row still
    ''' uses that header.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        Dim Criteria As String = String.Empty
        Dim deletionCount As Integer = 0

        With dgvTrialMarkEntry
            For i As Integer = 0 To .Rows.Count - 1
                ' Rows with no admission number, such as the grid's blank new row, and rows never
                ' saved (id -1) are skipped.
                If Not .Rows(i).Cells(cxAdmissionNo).Value Is Nothing Then
                    If .Rows(i).Cells(cxTrialEntryDetId).Value <> -1L Then
                        ' deletionCount is only ever set to 1 and works as a flag rather than a
                        ' count.
                        deletionCount = 1

                        deleteRecords("USASubSubjectTrialMarkEntryDet", "SubSubjectTrialEntryDetId=" & .Rows(i).Cells(cxTrialEntryDetId).Value, conSchool, tranObj)
                    End If
                End If
            Next
        End With

        If deletionCount = 1 Then
            deleteRecords("USASubSubjectTrialEntryBy", "SubSubjectTrialEntryById=" & SubSubjectTrialEntryById, conSchool, tranObj)
            If Not isExistingRecord("USASubSubjectTrialEntryBy", "SubSubjectTrialEntryId=" & SubSubjectTrialEntryId, tranObj) Then
                deleteRecords("USASubSubjectTrialMarkEntry", "SubSubjectTrialEntryId=" & SubSubjectTrialEntryId, conSchool, tranObj)
            End If
        End If
    End Sub


    ''' <summary>
    ''' view reloads first; the date is then reset to gTranDate and valueChanged cleared, so the
    ''' reload does not leave the form marked as edited.
    ''' </summary>
    Private Sub refreshOnDelete(ByVal tranObj As OleDbTransaction)
        view(tranObj)

        dtpDate.Value = gTranDate
        valueChanged = False
    End Sub
    ''' <summary>
    ''' Set the cell values of excel file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, _
    ByVal bold As Boolean, ByVal fontSize As Integer, _
    ByVal HAlign As Boolean, _
    ByVal val As String, Optional ByVal wrap As Boolean = False, Optional ByVal italics As Boolean = False)
        ' Formats a single cell given by row and column and writes its text. Merge on a one-cell
        ' range has no visible effect.
        Dim rng As Microsoft.Office.Interop.Excel.Range
        rng = xlsheet.Cells(rowNum, colNum)
        If merge = True Then rng.Merge()
        If bold = True Then rng.Font.Bold = True
        If italics = True Then rng.Font.Italic = True
        rng.Font.Size = fontSize
        If HAlign = True Then
            rng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Else
            rng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        End If
        rng.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ' A Nothing value is written as an empty string so the cell is cleared.
        If val Is Nothing Then
            rng.Value = ""
        Else
            rng.Value = val
        End If
        ' WrapText is set only when wrap is True and is never turned off here.
        If wrap Then rng.WrapText = wrap
        ' Only the local reference to the Excel range is dropped.
        rng = Nothing
    End Sub

End Class
