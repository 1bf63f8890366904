Imports System.Data.OleDb

Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds or creates the USATrialEntryBy row recording who entered marks for the current trial
    ''' and division. It first re-reads TrialEntryId from USATrialMarkEntry because
    ''' saveTrialMarkEntry puts a new id only into the hashtable and leaves the trialEntryId field
    ''' at -1. If either lookup finds nothing, its field keeps whatever value it held before, so
    ''' trialEntryById must already be -1 for a new row to be inserted.
    ''' </summary>
    Private Sub saveTrialMarkentryBy(ByVal tranObj As OleDb.OleDbTransaction)
        Dim str As String
        Dim cmd As New OleDb.OleDbCommand
        'check for already entry
        str = "Select USATrialMarkEntry.TrialEntryId" & " " & _
                "FROM USATrialMarkEntry" & " " & _
                "WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId & ""
        ' A command on a connection with a pending OleDb transaction must be given that
        ' transaction, and it can then also read rows inserted earlier in the same transaction.
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(str, conSchool)
        Else
            cmd = New OleDbCommand(str, conSchool, tranObj)
        End If
        ' ExecuteScalar returns Nothing when no row matches; the query then runs a second time to
        ' read the value.
        If cmd.ExecuteScalar() IsNot Nothing Then
            trialEntryId = CType(cmd.ExecuteScalar(), Long)
        End If
        str = "Select USATrialEntryBy.TrialEntryById" & " " & _
              "FROM USATrialEntryBy" & " " & _
              "WHERE USATrialEntryBy.TrialEntryId=" & trialEntryId & "" & _
              " And USATrialEntryBy.DivisionId=" & divisionId
        ' A subject filter is added only for a positive optSubId, so with optSubId 0 any entry-by
        ' row for this trial and division matches.
        If optSubId > 0 Then
            str = str & " And USATrialEntryBy.SubjectId =" & optSubId
        End If
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(str, conSchool)
        Else
            cmd = New OleDbCommand(str, conSchool, tranObj)
        End If
        If cmd.ExecuteScalar() IsNot Nothing Then
            trialEntryById = CType(cmd.ExecuteScalar(), Long)
        End If

        'entry mode
        ht = New Hashtable
        ' The hashtable maps column names to values for saveRecords, and this method replaces the
        ' shared ht field with a fresh one.
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("DivisionId", divisionId)
        ht.Add("StaffId", DBNull.Value)
        ht.Add("UserId", userId)
        ht.Add("EntryDate", strSQL(gTranDate))
        ' SubjectId is stored as DBNull when no subject is chosen, which matches the lookup above
        ' that skips the subject filter in that case.
        If optSubId > 0 Then
            ht.Add("SubjectId", optSubId)
        Else
            ht.Add("SubjectId", DBNull.Value)
        End If
        ' -1 means no existing row: a new id from getNewId is added and an empty condition is
        ' passed for a new row. Any other value updates the row that has that TrialEntryById.
        If trialEntryById = -1 Then
            ht.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))
            saveRecords("USATrialEntryBy", ht, "", conSchool, tranObj)
        Else
            saveRecords("USATrialEntryBy", ht, "TrialEntryById=" & trialEntryById, conSchool, tranObj)
        End If
    End Sub
    ''' <summary>
    ''' Upserts one student's USATrialMarkEntryDet row, using the admnno, attendance, mark, markPer,
    ''' grade and trialEntryId fields. The join finds an existing detail row for this student under
    ''' the current CourseSubjectTrialId, whatever its TrialEntryId.
    ''' </summary>
    Private Sub saveTrialMarkEntryDet(ByVal entry As Integer, ByVal tranObj As OleDb.OleDbTransaction)
        Dim str As String = "Select USATrialMarkEntryDet.TrialEntryDetId" &
            " From USATrialMarkEntry" &
            " INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId  " &
            "Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ")" &
            " And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )) "
        dt = getDataTable(str, conSchool, tranObj)

        ht = New Hashtable
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("AdmissionNo", admnno)
        ' The entry mode picks which columns get values: 1 stores attendance only, 2 stores mark,
        ' percentage and grade, 3 stores mark and grade, and 4 stores grade only. With any other
        ' value no Attendance, Mark, MarkInPer or GradeId key is added, so saveRecords receives
        ' only the keys and Description.
        If entry = 1 Then
            ht.Add("Attendance", strSQL(attendance))
            ht.Add("Mark", DBNull.Value)
            ht.Add("MarkInPer", DBNull.Value)
            ht.Add("GradeId", DBNull.Value)
        ElseIf entry = 2 Then
            ht.Add("Attendance", strSQL(attendance))
            ht.Add("Mark", mark)
            ht.Add("MarkInPer", markPer)
            ht.Add("GradeId", grade)

        ElseIf entry = 3 Then
            ht.Add("Attendance", strSQL(attendance))
            ht.Add("Mark", mark)
            ht.Add("MarkInPer", DBNull.Value)
            ht.Add("GradeId", grade)
        ElseIf entry = 4 Then
            ht.Add("Attendance", strSQL(attendance))
            ht.Add("Mark", DBNull.Value)
            ht.Add("MarkInPer", DBNull.Value)
            ht.Add("GradeId", grade)
        End If
        ht.Add("Description", DBNull.Value)
        ' Only the first matching row is updated. When there is none, a new TrialEntryDetId is
        ' generated and added before the row is saved.
        If dt.Rows.Count > 0 Then
            saveRecords("USATrialMarkEntryDet", ht, "TrialEntryDetId=" & dt.Rows(0)("TrialEntryDetId"), conSchool, tranObj)
        Else
            ht.Add("TrialEntryDetId", getNewId("TrialEntryDetId", "USATrialMarkEntryDet", conSchool, tranObj))
            saveRecords("USATrialMarkEntryDet", ht, "", conSchool, tranObj)
        End If
    End Sub
    ''' <summary>
    ''' Writes the USATrialMarkEntry header row for this course subject trial and the term chosen in
    ''' cboTerm. The id generated for a new row goes only into ht and is not written back to
    ''' trialEntryId.
    ''' </summary>
    Private Sub saveTrialMarkEntry(ByVal tranObj As OleDb.OleDbTransaction)
        'entry mode
        ht = New Hashtable
        ht.Add("CourseSubjectTrialId", courseSubjectTrialId)
        ht.Add("CourseSubjectId", courseSubid)
        ht.Add("TermId", cboTerm.SelectedValue)


        If trialEntryId = -1 Then
            ht.Add("TrialEntryId", getNewId("TrialEntryId", "USATrialMarkEntry", conSchool, tranObj))
            saveRecords("USATrialMarkEntry", ht, "", conSchool, tranObj)
        Else
            saveRecords("USATrialMarkEntry", ht, "TrialEntryId=" & trialEntryId, conSchool, tranObj)
        End If
    End Sub
    ''' <summary>
    ''' Upserts one USAToolMarkEntryDet row per row of dttolMark for the current student. Each row
    ''' must supply CourseSubjectTrialToolId and Entry, plus Mark or Grade for the modes that read
    ''' them. The student's USATrialMarkEntryDet row must already exist (for example, saved by
    ''' saveTrialMarkEntryDet); otherwise Rows(0) throws.
    ''' </summary>
    Private Sub saveToolDetails(ByVal dttolMark As DataTable, ByVal tranObj As OleDb.OleDbTransaction)
        Dim tooltrialentrydet As Integer = 0
        Dim toolentrydet As Integer = 0
        Dim str As String
        ht = New Hashtable
        ' One hashtable is cleared and refilled on each pass. The shared dt field is overwritten
        ' by both queries in the loop.
        For cnt As Integer = 0 To dttolMark.Rows.Count - 1
            ' This query does not depend on cnt, so every pass finds the same trial detail row for
            ' admnno and courseSubjectTrialId.
            str = "SELECT USATrialMarkEntryDet.TrialEntryDetId" &
            " From USATrialMarkEntry" &
            " INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId  " &
            "Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ")" &
            " And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )) "
            dt = getDataTable(str, conSchool, tranObj)
            tooltrialentrydet = dt.Rows(0)(0)
            ht.Clear()
            ht.Add("TrialEntryDetId", tooltrialentrydet)
            ht.Add("CourseSubjectTrialToolId", dttolMark.Rows(cnt)("CourseSubjectTrialToolId"))

            'entry mode
            If dttolMark.Rows(cnt)("Entry") = 1 Then
                ht.Add("Mark", DBNull.Value)
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", DBNull.Value)
            ElseIf dttolMark.Rows(cnt)("Entry") = 2 Then
                ht.Add("Mark", dttolMark.Rows(cnt)("Mark"))
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", DBNull.Value)
            ElseIf dttolMark.Rows(cnt)("Entry") = 3 Then
                ht.Add("Mark", dttolMark.Rows(cnt)("Mark"))
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", dttolMark.Rows(cnt)("Grade"))
            ElseIf dttolMark.Rows(cnt)("Entry") = 4 Then
                ht.Add("Mark", DBNull.Value)
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", dttolMark.Rows(cnt)("Grade"))
            End If
            ht.Add("Description", DBNull.Value)

            ' A tool row is identified by the pair of trial detail id and tool id. For example,
            ' detail 12 and tool 3 updates the row with that pair, or inserts one if no such row
            ' exists.
            str = "SELECT USAToolMarkEntryDet.ToolEntryDetId
                    From USAToolMarkEntryDet
                    Where (((USAToolMarkEntryDet.TrialEntryDetId) = " & tooltrialentrydet & ")" &
                    " And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) = " & dttolMark.Rows(cnt)("CourseSubjectTrialToolId") & "))"
            dt = getDataTable(str, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                toolentrydet = dt.Rows(0)(0)
                saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId= " & toolentrydet, conSchool, tranObj)
            Else
                ht.Add("ToolEntryDetId", getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj))
                saveRecords("USAToolMarkEntryDet", ht, "", conSchool, tranObj)
            End If

        Next cnt
    End Sub
    ''' <summary>
    ''' Upserts USACriteriaMarkEntryDet rows, one per row of dtCrtMark, under the tool entry row of
    ''' the criterion's tool. Both the student's trial detail row and that tool row must already
    ''' exist (for example, from saveTrialMarkEntryDet and saveToolDetails); otherwise the Rows(0)
    ''' reads throw.
    ''' </summary>
    Private Sub saveCriteriaDetails(ByVal dtCrtMark As DataTable, ByVal tranObj As OleDb.OleDbTransaction)
        Dim str As String

        ht = New Hashtable
        For cnt As Integer = 0 To dtCrtMark.Rows.Count - 1
            ht.Clear()
            str = "Select USATrialMarkEntryDet.TrialEntryDetId" &
            " From USATrialMarkEntry" &
            " INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId  " &
            "Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ")" &
            " And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )) "
            dt = getDataTable(str, conSchool, tranObj)
            ' The id is kept in the trialEntrysDetId field, which is then used to find the tool
            ' entry row.
            trialEntrysDetId = dt.Rows(0)("TrialEntryDetId")
            str = "Select USAToolMarkEntryDet.ToolEntryDetId" &
                  " From USAToolMarkEntryDet" &
                  " Where (((USAToolMarkEntryDet.TrialEntryDetId) =" & trialEntrysDetId & ")" &
                  " And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) =" & dtCrtMark.Rows(cnt)("CourseSubjectTrialToolId") & ")) "
            dt = getDataTable(str, conSchool, tranObj)
            ht.Add("ToolEntryDetId", dt.Rows(0)("ToolEntryDetId"))
            ht.Add("CourseSubjectToolCriteriaId", dtCrtMark.Rows(cnt)("CourseSubjectToolCriteriaId"))

            'entry mode
            If dtCrtMark.Rows(cnt)("Entry") = 1 Then
                ht.Add("Mark", DBNull.Value)
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", DBNull.Value)
            ElseIf dtCrtMark.Rows(cnt)("Entry") = 2 Then
                ht.Add("Mark", dtCrtMark.Rows(cnt)("Mark"))
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", DBNull.Value)
            ElseIf dtCrtMark.Rows(cnt)("Entry") = 3 Then
                ht.Add("Mark", dtCrtMark.Rows(cnt)("Mark"))
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", dtCrtMark.Rows(cnt)("Grade"))
            ElseIf dtCrtMark.Rows(cnt)("Entry") = 4 Then
                ht.Add("Mark", DBNull.Value)
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", dtCrtMark.Rows(cnt)("Grade"))
            End If
            ht.Add("Description", DBNull.Value)
            ' The string is built while dt still holds the tool lookup result. The next line
            ' replaces dt, so this read has to come before it.
            str = "Select USACriteriaMarkEntryDet.CriteriaEntryDetId" &
                 " From USACriteriaMarkEntryDet" &
                 " Where (((USACriteriaMarkEntryDet.ToolEntryDetId) =" & dt.Rows(0)("ToolEntryDetId") & ")" &
                 " And ((USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId) =" & dtCrtMark.Rows(cnt)("CourseSubjectToolCriteriaId") & ")) "
            dt = getDataTable(str, conSchool, tranObj)
            ' An existing criterion row is matched by the pair of tool entry id and criterion id.
            ' Otherwise a new CriteriaEntryDetId is generated and the row is inserted.
            If dt.Rows.Count > 0 Then
                saveRecords("USACriteriaMarkEntryDet", ht, "CriteriaEntryDetId=" & dt.Rows(0)("CriteriaEntryDetId"), conSchool, tranObj)
            Else

                ht.Add("CriteriaEntryDetId", getNewId("CriteriaEntryDetId", "USACriteriaMarkEntryDet", conSchool, tranObj))
                saveRecords("USACriteriaMarkEntryDet", ht, "", conSchool, tranObj)
            End If
        Next cnt
    End Sub
    '-------------------- Subsubject Trial Mark Entry ------------------------'
    Private Sub saveSubSubjectTrialMarkEntry(ByVal tranObj As OleDb.OleDbTransaction)
        'entry mode
        ht = New Hashtable
        ' Sub-subject version of saveTrialMarkEntry. A new id goes only into ht, and
        ' SubSubjectTrialEntryId stays -1 until saveSubSubjectTrialMarkentryBy reads it back.
        ht.Add("CourseSubSubjectTrialId", courseSubSubjectTrialId)
        ht.Add("CourseSubjectId", courseSubid)
        ht.Add("TermId", cboTerm.SelectedValue)
        If SubSubjectTrialEntryId = -1 Then
            ht.Add("SubSubjectTrialEntryId", getNewId("SubSubjectTrialEntryId", "USASubSubjectTrialMarkEntry", conSchool, tranObj))
            saveRecords("USASubSubjectTrialMarkEntry", ht, "", conSchool, tranObj)
        Else
            saveRecords("USASubSubjectTrialMarkEntry", ht, "SubSubjectTrialEntryId=" & SubSubjectTrialEntryId, conSchool, tranObj)
        End If
    End Sub
    ''' <summary>
    ''' Finds or creates the USASubSubjectTrialEntryBy row for the current sub-subject trial and
    ''' division. Unlike the subject version, it looks up the entry-by row only when a header row is
    ''' found, and it has no subject filter and no SubjectId column.
    ''' </summary>
    Private Sub saveSubSubjectTrialMarkentryBy(ByVal transObj As OleDb.OleDbTransaction)
        Dim Str As String
        Dim cmd As New OleDbCommand
        'check for already entry
        Str = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId
                    FROM USASubSubjectTrialMarkEntry
                    WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & "))"
        If transObj Is Nothing Then
            cmd = New OleDbCommand(Str, conSchool)
        Else
            cmd = New OleDbCommand(Str, conSchool, transObj)
        End If
        ' If no header exists, both SubSubjectTrialEntryId and SubSubjectTrialEntryById keep their
        ' previous values, so the insert below happens only when the latter was already -1.
        If cmd.ExecuteScalar() IsNot Nothing Then
            SubSubjectTrialEntryId = CType(cmd.ExecuteScalar(), Long)
            Str = "SELECT USASubSubjectTrialEntryBy.SubSubjectTrialEntryById
                        FROM USASubSubjectTrialEntryBy
                        WHERE (((USASubSubjectTrialEntryBy.SubSubjectTrialEntryId)=" & SubSubjectTrialEntryId & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & divisionId & "))"
            If transObj Is Nothing Then
                cmd = New OleDbCommand(Str, conSchool)
            Else
                cmd = New OleDbCommand(Str, conSchool, transObj)
            End If
            If cmd.ExecuteScalar() IsNot Nothing Then
                SubSubjectTrialEntryById = CType(cmd.ExecuteScalar(), Long)
            End If
        End If
        'entry mode
        ht = New Hashtable
        ht.Add("SubSubjectTrialEntryId", SubSubjectTrialEntryId)
        ht.Add("DivisionId", divisionId)
        ht.Add("StaffId", DBNull.Value)
        ht.Add("UserId", userId)
        ht.Add("EntryDate", strSQL(gTranDate))
        If SubSubjectTrialEntryById = -1 Then
            ht.Add("SubSubjectTrialEntryById", getNewId("SubSubjectTrialEntryById", "USASubSubjectTrialEntryBy", conSchool, transObj))
            saveRecords("USASubSubjectTrialEntryBy", ht, "", conSchool, transObj)
        Else
            saveRecords("USASubSubjectTrialEntryBy", ht, "SubSubjectTrialEntryById=" & SubSubjectTrialEntryById, conSchool, transObj)
        End If
    End Sub
    ''' <summary>
    ''' Upserts the student's USASubSubjectTrialMarkEntryDet row. The lookup also filters by the
    ''' selected term, so the same student and trial in another term produces a separate row.
    ''' </summary>
    Private Sub saveSubSubjectTrialMarkEntryDet(ByVal entry As Integer, ByVal tranObj As OleDb.OleDbTransaction)
        Dim str As String = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId
                                    FROM USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                                    WHERE (((USASubSubjectTrialMarkEntryDet.AdmissionNo)=" & admnno & ") AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
        dt = getDataTable(str, conSchool, tranObj)

        ht = New Hashtable
        ht.Add("SubSubjectTrialEntryId", SubSubjectTrialEntryId)
        ht.Add("AdmissionNo", admnno)
        ' Only modes 1 (attendance only) and 2 (attendance, mark, percentage, grade) are handled.
        ' Other values save only SubSubjectTrialEntryId and AdmissionNo, and this table gets no
        ' Description column.
        If entry = 1 Then
            ht.Add("Attendance", strSQL(attendance))
            ht.Add("Mark", DBNull.Value)
            ht.Add("MarkInPer", DBNull.Value)
            ht.Add("GradeId", DBNull.Value)
        ElseIf entry = 2 Then
            ht.Add("Attendance", strSQL(attendance))
            ht.Add("Mark", mark)
            ht.Add("MarkInPer", markPer)
            ht.Add("GradeId", grade)
        End If
        If dt.Rows.Count > 0 Then
            saveRecords("USASubSubjectTrialMarkEntryDet", ht, "SubSubjectTrialEntryDetId=" & dt.Rows(0)("SubSubjectTrialEntryDetId"), conSchool, tranObj)
        Else
            ht.Add("SubSubjectTrialEntryDetId", getNewId("SubSubjectTrialEntryDetId", "USASubSubjectTrialMarkEntryDet", conSchool, tranObj))
            saveRecords("USASubSubjectTrialMarkEntryDet", ht, "", conSchool, tranObj)
        End If
    End Sub
    ''' <summary>
    ''' Upserts USASubSubjectToolMarkEntryDet rows for the current student, one per row of
    ''' dttolMark. It handles only entry modes 1 and 2, and it has no Description column.
    ''' </summary>
    Private Sub saveSubSubjectToolDetails(ByVal dttolMark As DataTable, ByVal tranObj As OleDb.OleDbTransaction)
        Dim tooltrialentrydet As Integer = 0
        ht = New Hashtable
        For cnt As Integer = 0 To dttolMark.Rows.Count - 1
            Dim str As String = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId, USASubSubjectTrialMarkEntry.TermId
                                    FROM USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                                    WHERE (((USASubSubjectTrialMarkEntryDet.AdmissionNo)=" & admnno & ") AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
            dt = getDataTable(str, conSchool, tranObj)
            ' If the student has no detail row for this term, tooltrialentrydet keeps 0 on the
            ' first pass or the value from the previous pass. That value is then used as the
            ' parent id.
            If dt.Rows.Count > 0 Then
                tooltrialentrydet = dt.Rows(0)(0)
            End If
            ht.Clear()
            ht.Add("SubSubjectTrialEntryDetId", tooltrialentrydet)
            ' The value is read from the table's CourseSubjectTrialToolId column and written to
            ' CourseSubSubjectTrialToolId, so callers pass tool tables with the subject column
            ' name.
            ht.Add("CourseSubSubjectTrialToolId", dttolMark.Rows(cnt)("CourseSubjectTrialToolId"))

            'entry mode
            If dttolMark.Rows(cnt)("Entry") = 1 Then
                ht.Add("Mark", DBNull.Value)
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", DBNull.Value)
            ElseIf dttolMark.Rows(cnt)("Entry") = 2 Then
                ht.Add("Mark", dttolMark.Rows(cnt)("Mark"))
                ht.Add("MarkInPer", DBNull.Value)
                ht.Add("GradeId", DBNull.Value)
            End If
            str = "SELECT USASubSubjectToolMarkEntryDet.SubSubjectToolEntryDetId
                    From USASubSubjectToolMarkEntryDet
                    Where (((USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId) = " & tooltrialentrydet & ")" &
                    " And ((USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId) = " & dttolMark.Rows(cnt)("CourseSubjectTrialToolId") & "))"
            dt = getDataTable(str, conSchool, tranObj)
            ' The existing row id is stored in the toolEntryDetId field before the update. The
            ' insert branch leaves that field unchanged.
            If dt.Rows.Count > 0 Then
                toolEntryDetId = dt.Rows(0)(0)
                saveRecords("USASubSubjectToolMarkEntryDet", ht, "SubSubjectToolEntryDetId= " & toolEntryDetId, conSchool, tranObj)
            Else
                ht.Add("SubSubjectToolEntryDetId", getNewId("SubSubjectToolEntryDetId", "USASubSubjectToolMarkEntryDet", conSchool, tranObj))
                saveRecords("USASubSubjectToolMarkEntryDet", ht, "", conSchool, tranObj)
            End If
        Next cnt
    End Sub
    ''' <summary>
    ''' Treats the sheet as a mark import template only when the fourth row's first two cells read
    ''' exactly "Class No." and "Name". Range called on UsedRange is relative to the used range's
    ''' top-left cell, so these are the sheet's A4 and B4 only when the used range starts at A1. The
    ''' function has no declared return type, so it returns a boxed Boolean.
    ''' </summary>
    Private Function checkValidExcel(ByVal xlSheet As Excel.Worksheet)
        If xlSheet.UsedRange.Range("A4").Value = "Class No." And xlSheet.UsedRange.Range("B4").Value = "Name" Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
