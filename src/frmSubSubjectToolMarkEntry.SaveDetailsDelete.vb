' Saves, deletes and validates the sub-subject trial and tool mark entries shown in
' dgvSubSubjectToolMarkEntry, and formats cells in an Excel sheet. Except for the lock checks, the
' database work runs inside an OleDb transaction supplied by the caller. Saving runs in three
' layers: the entry-by header row for the division, then one trial detail row per student, then
' one tool mark row per tool column. At each layer a row is looked up when no id is known, then
' either updated or given a new id and inserted. The shared ht field carries the column values for
' each saveRecords call and is rebuilt before each one. Deletion removes tool rows before their
' trial detail rows, then the header, then the master entry, and isValidDelete gates it through a
' series of lock checks.
Imports System.Data.OleDb

Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the USASubSubjectTrialEntryBy row that records who entered and who checked the marks
    ''' for this entry and division. A combo value of -99999 is stored as DBNull, so choosing no
    ''' teacher leaves the column empty instead of holding the marker value.
    ''' </summary>
    Private Sub saveSubSubjectTrialMarkEntryBy(ByVal tranObj As OleDbTransaction)
        Dim qur As String
        ht = New Hashtable()

        ht.Add("SubSubjectTrialEntryId", SubSubjectTrialEntryId)
        ht.Add("DivisionId", cboDivision.SelectedValue)
        If cboTeacher.SelectedValue <> -99999 Then ht.Add("StaffId", cboTeacher.SelectedValue) Else ht.Add("StaffId", DBNull.Value)
        If cboCheckedBy.SelectedValue <> -99999 Then ht.Add("CheckStaffId", cboCheckedBy.SelectedValue) Else ht.Add("CheckStaffId", DBNull.Value)
        ht.Add("UserId", gLoginUserId)
        ht.Add("EntryDate", sqlDate(dtpDate.Value, True))

        ' -1 means the form holds no id yet. The lookup by entry id and division reuses an
        ' existing row, so a second save for the same division updates that row instead of
        ' inserting a duplicate. The found id is kept in SubSubjectTrialEntryById for later saves
        ' and for delete.
        If SubSubjectTrialEntryById = -1 Then
            qur = "SELECT USASubSubjectTrialEntryBy.SubSubjectTrialEntryById
                        FROM USASubSubjectTrialEntryBy
                        WHERE (((USASubSubjectTrialEntryBy.SubSubjectTrialEntryId)=" & SubSubjectTrialEntryId & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & "));"
            dt = getDataTable(qur, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                SubSubjectTrialEntryById = dt.Rows(0)("SubSubjectTrialEntryById")
                saveRecords("USASubSubjectTrialEntryBy", ht, "SubSubjectTrialEntryById=" & SubSubjectTrialEntryById, conSchool, tranObj)
            Else
                ' On this path the fresh id is placed in ht and an empty condition is passed to
                ' saveRecords, as on every insert path in this class.
                ht.Add("SubSubjectTrialEntryById", getNewId("SubSubjectTrialEntryById", "USASubSubjectTrialEntryBy", conSchool, tranObj))
                saveRecords("USASubSubjectTrialEntryBy", ht, "", conSchool, tranObj)
            End If

        Else
            saveRecords("USASubSubjectTrialEntryBy", ht, "SubSubjectTrialEntryById=" & SubSubjectTrialEntryById, conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Decides for each student row whether its marks are saved or its stored rows deleted.
    ''' </summary>
    Private Sub saveSubSubjectTrialMarkEntryDet(ByVal tranObj As OleDbTransaction)
        With dgvSubSubjectToolMarkEntry
            ' Starts at row 2, so rows 0 and 1 are skipped; row 0 holds the tool id in each tool
            ' column.
            For i As Integer = 2 To .Rows.Count - 1
                Dim cVal As Object = .Rows(i).Cells(colIndex + 1).Value
                If .Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                    ' A row is saved when the student is marked absent ("A"), when the mark cell
                    ' at colIndex+1 has a value, or when entryMethod is "G" and the grade cell at
                    ' colIndex+3 has one. Otherwise a stored row (detail id not -1) is deleted,
                    ' tool rows first, so blanking a mark removes it. Rows that were never saved
                    ' are left alone.
                    If .Rows(i).Cells(cxAttendance).Value = "A" Then
                        saveSubSubjectTrialDetails(i, tranObj)
                    Else
                        If .Rows(i).Cells(colIndex + 1).Value IsNot Nothing Then
                            saveSubSubjectTrialDetails(i, tranObj)
                        Else
                            If entryMethod = "G" AndAlso .Rows(i).Cells(colIndex + 3).Value IsNot Nothing Then
                                saveSubSubjectTrialDetails(i, tranObj)
                            Else
                                If .Rows(i).Cells(cxSubSubjectTrialEntryDetId).Value <> -1 Then
                                    deleteRecords("USASubSubjectToolMarkEntryDet", "SubSubjectTrialEntryDetId=" & .Rows(i).Cells(cxSubSubjectTrialEntryDetId).Value, conSchool, tranObj)
                                    deleteRecords("USASubSubjectTrialMarkEntryDet", "SubSubjectTrialEntryDetId=" & .Rows(i).Cells(cxSubSubjectTrialEntryDetId).Value, conSchool, tranObj)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes one student's trial detail row and then its tool marks. dtSubSubjectToolEntry is
    ''' reloaded here once per student, inside the same transaction.
    ''' </summary>
    Private Sub saveSubSubjectTrialDetails(ByVal rowIndex As Integer, ByVal tranObj As OleDbTransaction)
        Dim qur As String
        Dim trialEntrysDetId As Integer = -1


        dtSubSubjectToolEntry = getSubSubjectToolMarkDetails(tranObj)

        With dgvSubSubjectToolMarkEntry
            ht = New Hashtable()

            ht.Add("SubSubjectTrialEntryId", SubSubjectTrialEntryId)
            ht.Add("AdmissionNo", .Rows(rowIndex).Cells(cxAdmissionNo).Value)
            ' Mark, percentage and grade come from the three cells after colIndex. Attendance is
            ' passed through strSQL.
            ht.Add("Mark", .Rows(rowIndex).Cells(colIndex + 1).Value)
            ht.Add("MarkInPer", .Rows(rowIndex).Cells(colIndex + 2).Value)
            ht.Add("GradeId", .Rows(rowIndex).Cells(colIndex + 3).Value)
            ht.Add("Attendance", strSQL(.Rows(rowIndex).Cells(cxAttendance).Value))


            ' With no stored detail id, the code searches for an existing row with the same term,
            ' course sub-subject trial and admission number. A student saved earlier is then
            ' updated instead of duplicated.
            If .Rows(rowIndex).Cells(cxSubSubjectTrialEntryDetId).Value = -1 Then
                qur = "Select USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntry.TermId, USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId, USASubSubjectTrialMarkEntryDet.AdmissionNo
                            From USASubSubjectTrialMarkEntry INNER Join USASubSubjectTrialMarkEntryDet On USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                            Where (((USASubSubjectTrialMarkEntry.TermId) = ?) And ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) = ?) And ((USASubSubjectTrialMarkEntryDet.AdmissionNo) = ?))"

                Dim cmd As New OleDbCommand(qur, conSchool, tranObj)
                ' OleDb binds ? markers by position, not by name, so these three must be added in
                ' the order TermId, CourseSubSubjectTrialId, AdmissionNo.
                cmd.Parameters.AddWithValue("@TermId", cboTerm.SelectedValue)
                cmd.Parameters.AddWithValue("@CourseSubSubjectTrialId", CourseSubSubjectTrialId)
                cmd.Parameters.AddWithValue("@AdmissionNo", .Rows(rowIndex).Cells(cxAdmissionNo).Value)
                dt = New DataTable()
                Using da As New OleDbDataAdapter(cmd)
                    da.Fill(dt)
                End Using

                If dt.Rows.Count > 0 Then
                    ' On every path saveRecords runs before saveSubSubjectToolDetails, because
                    ' that method replaces the shared ht.
                    saveRecords("USASubSubjectTrialMarkEntryDet", ht, "SubSubjectTrialEntryDetId=" & dt.Rows(0)("SubSubjectTrialEntryDetId"), conSchool, tranObj)
                    saveSubSubjectToolDetails(rowIndex, dt.Rows(0)("SubSubjectTrialEntryDetId"), tranObj)
                Else
                    trialEntrysDetId = getNewId("SubSubjectTrialEntryDetId", "USASubSubjectTrialMarkEntryDet", conSchool, tranObj)
                    ht.Add("SubSubjectTrialEntryDetId", trialEntrysDetId)
                    saveRecords("USASubSubjectTrialMarkEntryDet", ht, "", conSchool, tranObj)
                    saveSubSubjectToolDetails(rowIndex, trialEntrysDetId, tranObj)
                End If
            Else
                saveRecords("USASubSubjectTrialMarkEntryDet", ht, "SubSubjectTrialEntryDetId=" & .Rows(rowIndex).Cells(cxSubSubjectTrialEntryDetId).Value, conSchool, tranObj)
                saveSubSubjectToolDetails(rowIndex, .Rows(rowIndex).Cells(cxSubSubjectTrialEntryDetId).Value, tranObj)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Saves one tool mark per tool column for a student's trial detail row. This happens only when
    ''' cboPart.Tag equals gcnstPart1Id; otherwise nothing is written.
    ''' </summary>
    Private Sub saveSubSubjectToolDetails(ByVal rowIndex As Integer, ByVal trialEntrysDetId As Long, ByVal tranObj As OleDbTransaction)
        Dim qur As String
        Dim toolComboCell As New DataGridViewComboBoxCell

        Dim rows As DataRow()

        With dgvSubSubjectToolMarkEntry
            ht = New Hashtable()
            If cboPart.Tag = gcnstPart1Id Then

                ' Columns 5 through colIndex are tool columns. Row 0 holds each tool's
                ' CourseSubSubjectTrialToolId and the student's row holds the mark. For example,
                ' colIndex 7 writes the tools in columns 5, 6 and 7; if colIndex is below 5 the
                ' loop does not run.
                For j = 5 To colIndex
                    ' A fresh table for each tool keeps the SubSubjectToolEntryDetId added on an
                    ' insert from carrying into the next tool's save.
                    ht = New Hashtable
                    ht.Add("SubSubjectTrialEntryDetId", trialEntrysDetId)
                    ht.Add("CourseSubSubjectTrialToolId", .Rows(0).Cells(j).Value)
                    ht.Add("Mark", .Rows(rowIndex).Cells(j).Value)
                    ht.Add("MarkInPer", DBNull.Value)
                    ht.Add("GradeId", DBNull.Value)

                    ' The cached table is checked first. The direct query below catches pairs the
                    ' cached join did not return, for example rows outside its subject and
                    ' division filters, before a new id is allocated.
                    rows = dtSubSubjectToolEntry.Select("SubSubjectTrialEntryDetId=" & trialEntrysDetId & " AND CourseSubSubjectTrialToolId=" & .Rows(0).Cells(j).Value)
                    If rows.Count > 0 Then
                        saveRecords("USASubSubjectToolMarkEntryDet", ht, "SubSubjectToolEntryDetId=" & rows(0)("SubSubjectToolEntryDetId"), conSchool, tranObj)
                    Else
                        qur = "SELECT USASubSubjectToolMarkEntryDet.SubSubjectToolEntryDetId
                                    FROM USASubSubjectToolMarkEntryDet
                                    WHERE (((USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId)=" & trialEntrysDetId & ") AND ((USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId)=" & .Rows(0).Cells(j).Value & "))"

                        dt = getDataTable(qur, conSchool, tranObj)
                        If dt.Rows.Count > 0 Then
                            saveRecords("USASubSubjectToolMarkEntryDet", ht, "SubSubjectToolEntryDetId=" & dt.Rows(0)("SubSubjectToolEntryDetId"), conSchool, tranObj)

                        Else
                            ht.Add("SubSubjectToolEntryDetId", getNewId("SubSubjectToolEntryDetId", "USASubSubjectToolMarkEntryDet", conSchool, tranObj))
                            saveRecords("USASubSubjectToolMarkEntryDet", ht, "", conSchool, tranObj)
                        End If
                    End If
                Next

            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads the tool mark rows for the current course sub-subject trial, subject and division. The
    ''' join through the entry-by table means only entries with a saved header for that division are
    ''' returned. getCourseSubSubjectTrialId runs before the query, which reads
    ''' CourseSubSubjectTrialId.
    ''' </summary>
    Private Function getSubSubjectToolMarkDetails(ByVal tranObj As OleDbTransaction) As DataTable
        Dim dt As DataTable

        getCourseSubSubjectTrialId(tranObj)

        Dim qur As String = "SELECT USASubSubjectToolMarkEntryDet.SubSubjectToolEntryDetId, USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId
                                    FROM ((USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId
                                    WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & CourseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & "))"

        dt = getDataTable(qur, conSchool, tranObj)

        Return dt
    End Function

    ''' <summary>
    ''' Clears the dirty flag and the grid, then reloads through viewDetails, passing on the
    ''' transaction when one is given.
    ''' </summary>
    Private Sub saveRefresh(Optional ByVal tranObj As OleDbTransaction = Nothing)
        valueChanged = False
        dgvSubSubjectToolMarkEntry.Rows.Clear()
        viewDetails(tranObj)
    End Sub

    ''' <summary>
    ''' Stores the avoid-terminated-students checkbox as 1 or 0 under this form's name.
    ''' </summary>
    Private Sub saveSystemSettings()
        If chkAvoidStudents.Checked = True Then
            SaveFormSettings(Name, "AVOID_TERMINATE_STUDENTS", 1, conReg)
        Else
            SaveFormSettings(Name, "AVOID_TERMINATE_STUDENTS", 0, conReg)
        End If
    End Sub

    ''' <summary>
    ''' Runs the delete checks in order and stops at the first failure, showing a message and moving
    ''' focus. A flagDelete of 0 or an unset entry-by id means nothing has been saved to delete.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If (flagDelete = 0) Or (SubSubjectTrialEntryById = -1) Then
            uMsgE(" No data is saved to delete")
            btnView.Focus()
            Return False
        End If

        If chkAvoidStudents.Checked = True Then
            uMsgE("Can't delete by avoiding terminated students")
            chkAvoidStudents.Focus()
            Return False
        End If

        ' A "T" from getUserPowerFinal for this subject trial, subject and division blocks
        ' deletion.
        If getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue) = "T" Then
            uMsgE("Can't Delete;Mark Entry Temporary Locked")
            chkAvoidStudents.Focus()
            Return False
        End If
        If chkDateLocked() = True Then
            uMsgE("Can't Delete;Datewise Sub Subject Temporary Locked")
            chkAvoidStudents.Focus()
            Return False
        End If

        If chkDateSubjectLocked() = True Then
            uMsgE("Can't Delete;Datewise Temporary Locked")
            chkAvoidStudents.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Applies only to users whose power id is not 1. Returns True when a finalised sub-subject
    ''' lock exists for this subject trial, division and sub-subject with a lock date on or before
    ''' the server date. The date is written as MM/dd/yyyy with the invariant culture inside #
    ''' marks, the Access date literal form, so regional settings cannot swap day and month.
    ''' ExecuteScalar gives Nothing when no row matches.
    ''' </summary>
    Private Function chkDateLocked() As Boolean

        If gLoginUserPowerId <> 1 Then
            Dim qur As String = ""
            getCourseSubjectTrialId()
            qur = "Select USAUserPowerFinalSubSubject.FinalSubSubjectId
                    From USAUserPowerFinal INNER Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinalSubSubject.Finalised) = 'T') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And ((USAUserPowerFinalSubSubject.SubSubjectId) = " & cboSubSubject.SelectedValue & ") And USAUserPowerFinalSubSubject.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"
            Dim cmd As New OleDbCommand(qur, conSchool)
            If cmd.ExecuteScalar IsNot Nothing Then
                Return True
            End If

        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks for a finalised subject-level lock for the division with a lock date on or before the
    ''' server date. The left join adds any sub-subject lock rows. Only the first returned row
    ''' decides, since both branches of the loop return. A finalised subject with no sub-subject row
    ''' returns True; one with a sub-subject row returns False.
    ''' </summary>
    Private Function chkDateSubjectLocked() As Boolean

        If gLoginUserPowerId <> 1 Then
            Dim qur As String = ""
            Dim dt As New DataTable

            getCourseSubjectTrialId()
            qur = "Select USAUserPowerFinal.FinalId,USAUserPowerFinalSubSubject.FinalSubSubjectId 
                     From USAUserPowerFinal left Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinal.Finalised) = 'T') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"
            dt = getDataTable(qur, conSchool, Nothing)

            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    If Not IsDBNull(dt.Rows(i)("FinalSubSubjectId")) Then
                        Return False
                    Else
                        Return True
                    End If
                Next
            Else
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Deletes the stored rows shown in the grid. Rows with detail id -1 were never saved and are
    ''' skipped. Each student's tool rows are removed before the trial detail row they point to
    ''' through SubSubjectTrialEntryDetId.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        Dim qur As String = String.Empty
        Dim flag = 0
        With dgvSubSubjectToolMarkEntry
            For i As Integer = 0 To .Rows.Count - 1
                If .Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                    If .Rows(i).Cells(cxSubSubjectTrialEntryDetId).Value <> -1 Then
                        flag = 1
                        deleteRecords("USASubSubjectToolMarkEntryDet", "SubSubjectTrialEntryDetId=" & .Rows(i).Cells(cxSubSubjectTrialEntryDetId).Value, conSchool, tranObj)
                        deleteRecords("USASubSubjectTrialMarkEntryDet", "SubSubjectTrialEntryDetId=" & .Rows(i).Cells(cxSubSubjectTrialEntryDetId).Value, conSchool, tranObj)
                    End If
                End If
            Next
        End With

        ' The header and master are touched only if at least one detail row was deleted. The
        ' master entry is removed only when no entry-by row for another division still points to
        ' it. For example, with two divisions saved, deleting one keeps the master.
        If flag = 1 Then
            deleteRecords("USASubSubjectTrialEntryBy", "SubSubjectTrialEntryById=" & SubSubjectTrialEntryById, conSchool, tranObj)

            If Not isExistingRecord("USASubSubjectTrialEntryBy", "SubSubjectTrialEntryId=" & SubSubjectTrialEntryId, tranObj) Then
                deleteRecords("USASubSubjectTrialMarkEntry", "SubSubjectTrialEntryId=" & SubSubjectTrialEntryId, conSchool, tranObj)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reloads the grid after a delete and resets the date to gTranDate. The dirty flag is cleared
    ''' last, after both of those steps.
    ''' </summary>
    Private Sub refreshOnDelete(ByVal tranObj As OleDbTransaction)
        viewDetails(tranObj)
        dtpDate.Value = gTranDate
        valueChanged = False
    End Sub

    ''' <summary>
    ''' Formats and fills an Excel range. rowNum and colNum are passed to Range as its two corner
    ''' cells, so "A1" and "D1" give a four-cell block that merge joins into one. HAlign True
    ''' centres the text, otherwise it is left aligned; a Nothing value writes an empty string.
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, ByVal wrap As Boolean, Optional ByVal italics As Boolean = False)
        Dim xlRng As Microsoft.Office.Interop.Excel.Range = xlsheet.Range(rowNum, colNum)
        If merge Then
            xlRng.Merge()
        End If
        If bold Then
            xlRng.Font.Bold = True
        End If
        If italics Then
            xlRng.Font.Italic = True
        End If
        xlRng.Font.Size = fontSize
        If HAlign Then
            xlRng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

        Else
            xlRng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

        End If
        xlRng.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        If val Is Nothing Then
            xlRng.Value() = ""
        Else
            xlRng.Value() = val
        End If
        If wrap = True Then
            xlRng.WrapText = True
        End If

        ' Drops the local reference to the COM range once formatting is done.
        xlRng = Nothing

    End Sub
End Class
