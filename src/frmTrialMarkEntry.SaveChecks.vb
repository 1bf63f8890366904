' Runs the checks that must pass before trial marks are saved, imported or deleted, and writes the
' marks inside a caller's transaction. isValidSave runs its checks in a fixed order and stops at
' the first failure. The rank checks look for generated assessment, periodic or term rank lists,
' but only when the selected course part is the one equal to gcnstPart1Id. checkMarkEntryDone
' looks for criteria or tool mark entries already built on this entry. The save routines write the
' header, then the entry-by row, then one detail row per student, sharing trialEntryId,
' courseSubjectTrialId and the form-level ht and dt fields.
Imports System.Data.OleDb
Imports eSSLibrary

'Table: USATrialMarkEntry     USATrialMarkEntryDet:
'Table: USATrialEntryBy	     USATrialEntryByDet:  Not Used
Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    'Check is Any Rank Generated
    Private Function isValidSave() As Boolean
        ' Checks run in order and the first failing one sets False; isValidSave returns True only
        ' from the final Else branch.
        If String.IsNullOrWhiteSpace(dtpDate.Value) Then
            uMsgE(" Select Date")
            cboDivision.Focus()
            isValidSave = False
        ElseIf isLocked() Then
            btnSave.Focus()
            isValidSave = False
        ElseIf IsRankGeneratedSave() Then
            btnSave.Focus()
            isValidSave = False
        ElseIf isSubSubjectSettingsDone() Then
            uMsgE("Cannot Save; Sub Subject Mark Entry already done")
            btnSave.Focus()
            isValidSave = False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' isImport 0 shows a Save message and 1 shows an Import message; any other value shows nothing
    ''' but still returns True when a rank exists. If the course part lookup finds no row, the
    ''' function reaches End Function and returns the default False.
    ''' </summary>
    Private Function IsRankGeneratedSave(Optional ByVal isImport As Integer = 0) As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPartMaster.PartId
                    FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId
                    WHERE (((USACoursePart.CoursePartId)=" & cboPart.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            ' Ranks only block the save when the selected part is the one equal to gcnstPart1Id;
            ' every other part returns False at once. The three rank queries also hard-code
            ' PartId=1 in their own filters.
            If dt.Rows(0).Item("PartId") = gcnstPart1Id Then
                ' Assessment, periodic and term ranks are checked in that order, so only the first
                ' one found is reported.
                If IsAssessmentRankSave() Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Assessment Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Assessment Rank is already Generated")
                    End If
                    Return True
                ElseIf IsPeriodicRankSave() Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Periodic Assessment Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Periodic Assessment Rank is already Generated")
                    End If
                    Return True
                ElseIf IsTermRankSave() Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Term Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Term Rank is already Generated")
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True if any rank detail row exists for the selected term, course and trial whose
    ''' subject belongs to part 1.
    ''' </summary>
    Private Function IsAssessmentRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Unlike the assessment check, this query does not filter by trial, so a periodic rank for the
    ''' same course and term blocks every trial.
    ''' </summary>
    Private Function IsPeriodicRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same shape as the periodic check, but against the term rank tables; it filters by course and
    ''' term only, not by trial.
    ''' </summary>
    Private Function IsTermRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Mirrors IsRankGeneratedSave with Delete messages and no isImport choice; a missing course
    ''' part row again returns the default False.
    ''' </summary>
    Private Function IsRankGeneratedDelete() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPartMaster.PartId
                    FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId
                    WHERE (((USACoursePart.CoursePartId)=" & cboPart.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            If dt.Rows(0).Item("PartId") = gcnstPart1Id Then
                If IsAssessmentRankDelete() Then
                    uMsgE("Can't Delete; Assessment Rank is already Generated")
                    Return True
                ElseIf IsPeriodicRankDelete() Then
                    uMsgE("Can't Delete; Periodic Assessment Rank is already Generated")
                    Return True
                ElseIf IsTermRankDelete() Then
                    uMsgE("Can't Delete; Term Rank is already Generated")
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Same query as IsAssessmentRankSave; it is kept separate for the delete path.
    ''' </summary>
    Private Function IsAssessmentRankDelete() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same query as IsPeriodicRankSave, used before a delete.
    ''' </summary>
    Private Function IsPeriodicRankDelete() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same query as IsTermRankSave, used before a delete.
    ''' </summary>
    Private Function IsTermRankDelete() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    'Check is Any Mark Entry Done
    Private Function checkMarkEntryDone(Optional ByVal isImport As Integer = 0) As Boolean
        ' This function returns True when it is free to proceed, the opposite sense from the rank
        ' checks. Criteria entries are tested before tool entries, so only one message appears.
        ' For the message, isImport 0 means Save, 1 means Export and any other value means Import.
        If isCriteriaMarkEntryDone() Then
            If isImport = 0 Then
                uMsgE("Cannot Save; Criteria Mark entry already done")
            ElseIf isImport = 1 Then
                uMsgE("Cannot Export; Criteria Mark entry already done")
            Else
                uMsgE("Cannot Import; Criteria Mark entry already done")
            End If

            Return False
        ElseIf isToolMarkEntryDone() Then
            If isImport = 0 Then
                uMsgE("Cannot Save; Tool Mark entry already done")
            ElseIf isImport = 1 Then
                uMsgE("Cannot Export; Tool Mark entry already done")
            Else
                uMsgE("Cannot Import; Tool Mark entry already done")
            End If

            Return False
        Else
            Return True
        End If
    End Function
    Private Function isToolMarkEntryDone() As Boolean
        Dim strCheckSql As String
        ' getIds is called with Nothing before the query below reads trialEntryId; the save
        ' routines, by contrast, receive a transaction.
        getIds(Nothing)
        Dim flag As Integer = 0
        ' One query runs per grid row that has an admission number in Cells(2), and the loop
        ' returns at the first student who has tool marks tied to this entry's details.
        For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
            If dgvTrialMarkEntry.Rows(i).Cells(2).Value IsNot Nothing Then
                strCheckSql = "Select 1 FROM USAToolMarkEntryDet WHERE USAToolMarkEntryDet.TrialEntryDetId IN (SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntryDet
                              WHERE (((USATrialMarkEntryDet.TrialEntryId) =" & trialEntryId & ") And ((USATrialMarkEntryDet.AdmissionNo) = ?)))"
                Dim cmdCheck As New OleDbCommand(strCheckSql, conSchool)
                ' CLng throws if the admission number cell holds text that is not numeric.
                cmdCheck.Parameters.AddWithValue("@AdmissionNo", CLng(dgvTrialMarkEntry.Rows(i).Cells(2).Value))
                ' ExecuteScalar yields 1 when a row matches and Nothing when none does, and
                ' Nothing does not equal 1. For example, with three students and tool marks only
                ' for the second, the second query returns True.
                If cmdCheck.ExecuteScalar = 1 Then
                    flag = 1
                    Return True
                End If
            End If
        Next
        ' flag is still 0 whenever the loop finishes, so reaching this point always returns False.
        If flag = 0 Then
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the header row for trialEntryId; the empty condition is the same form used below when
    ''' inserting new rows.
    ''' </summary>
    Private Sub saveTrialMarkEntry(ByVal tranObj As OleDbTransaction)

        ht = New Hashtable
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("CourseSubjectTrialId", courseSubjectTrialId)
        ht.Add("CourseSubjectId", cboSubject.SelectedValue)
        ht.Add("TermId", cboTerm.SelectedValue)
        saveRecords("USATrialMarkEntry", ht, "", conSchool, tranObj)

    End Sub
    ''' <summary>
    ''' Builds the entry-by row from the division, teacher, checker, user, date and optional
    ''' subject, then updates or inserts it by TrialEntryById.
    ''' </summary>
    Private Sub saveTrialMarkentryBy(ByVal tranObj As OleDbTransaction)

        ht = New Hashtable

        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("DivisionId", cboDivision.SelectedValue)
        ' -99999 is the combo value for no selection, and it is stored as NULL. The checker combo
        ' below follows the same rule.
        If cboTeacher.SelectedValue <> -99999L Then
            ht.Add("StaffId", cboTeacher.SelectedValue)
        Else
            ht.Add("StaffId", DBNull.Value)
        End If

        If cboCheckedBy.SelectedValue <> -99999L Then
            ht.Add("CheckStaffId", cboCheckedBy.SelectedValue)
        Else
            ht.Add("CheckStaffId", DBNull.Value)
        End If

        ht.Add("UserId", gLoginUserId)
        ht.Add("EntryDate", sqlDate(dtpDate.Value, True))
        ' SubjectId is stored only while the option combo is enabled; otherwise it is NULL, and
        ' the lookup below matches on IS NULL to stay consistent.
        If cboOption.Enabled Then
            ht.Add("SubjectId", cboOption.SelectedValue)
        Else
            ht.Add("SubjectId", DBNull.Value)
        End If
        ' -1 means no TrialEntryById is known yet, so the row is looked up by entry, division and
        ' subject. For example, a match with id 42 sets the field to 42, and later saves update
        ' TrialEntryById=42 directly.
        If trialEntryById = -1 Then
            'check where trialEntryById
            Dim strSql As String = "SELECT USATrialEntryBy.TrialEntryById FROM USATrialEntryBy
                      WHERE (((USATrialEntryBy.TrialEntryId)=" & trialEntryId & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") "
            If cboOption.Enabled Then
                strSql = strSql & " AND ((USATrialEntryBy.SubjectId)=" & cboOption.SelectedValue & ")"
            Else
                strSql = strSql & " AND (USATrialEntryBy.SubjectId IS NULL)"
            End If
            ' Closes the parenthesis opened at the start of the WHERE clause; the subject
            ' condition must be added before it.
            strSql = strSql & ")"

            ' The lookup uses tranObj, so it sees rows written earlier in the same transaction.
            dt = getDataTable(strSql, conSchool, tranObj)
            If dt.Rows.Count > 0 Then 'update existing record
                trialEntryById = dt.Rows(0)("TrialEntryById")
                saveRecords("USATrialEntryBy", ht, "TrialEntryById=" & trialEntryById, conSchool, tranObj)
            Else
                'save new record
                ht.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))
                saveRecords("USATrialEntryBy", ht, "", conSchool, tranObj)
            End If
        Else
            saveRecords("USATrialEntryBy", ht, "TrialEntryById=" & trialEntryById, conSchool, tranObj)
        End If
    End Sub



    'save the student wise marks
    Private Sub saveTrialMarkEntryDet(ByVal tranObj As OleDbTransaction)

        ' Cell indexes: 0 is TrialEntryDetId (-1 when unsaved), 2 is the admission number, 4 is
        ' attendance, 5 is the mark, 6 is the mark percentage and 7 is the grade id (-99999 when
        ' none).
        With dgvTrialMarkEntry
            For i As Integer = 0 To .Rows.Count - 1
                'if admission no available at cells(2) index
                If .Rows(i).Cells(2).Value IsNot Nothing Then
                    'if Attendance A-then save,'if mark available-then save

                    If .Rows(i).Cells(4).Value = "A" Then
                        saveDetails(i, tranObj)
                    ElseIf Not String.IsNullOrWhiteSpace(.Rows(i).Cells(5).Value) Then
                        saveDetails(i, tranObj)
                    ElseIf entryMethod = "G" AndAlso .Rows(i).Cells(7).Value <> -99999L Then
                        saveDetails(i, tranObj)
                    Else
                        ' Only rows that were saved before have a real id to delete; unsaved empty
                        ' rows are skipped.
                        If .Rows(i).Cells(0).Value <> -1 Then
                            'if any existing records-delete 
                            deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" & .Rows(i).Cells(0).Value, conSchool, tranObj)
                        End If
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Saves one grid row, updating it when its id is known or an existing row is found, and
    ''' inserting it otherwise. It rebuilds the shared ht and dt fields on each call.
    ''' </summary>
    Private Sub saveDetails(ByVal rowIndex As Integer, ByVal tranObj As OleDbTransaction)
        Dim strQuery As String
        Dim admnNo As Long
        With dgvTrialMarkEntry
            ht = New Hashtable
            ht.Add("TrialEntryId", trialEntryId)
            ht.Add("AdmissionNo", .Rows(rowIndex).Cells(2).Value)
            ht.Add("Mark", .Rows(rowIndex).Cells(5).Value)
            ht.Add("MarkInPer", .Rows(rowIndex).Cells(6).Value)
            ht.Add("GradeId", .Rows(rowIndex).Cells(7).Value)
            ht.Add("Attendance", strSQL(.Rows(rowIndex).Cells(4).Value))

            'Add description
            If cboPart.Tag = gcnstPart1Id Then
                ht.Add("Description", DBNull.Value)
            Else
                admnNo = .Rows(rowIndex).Cells(2).Value
                If htdesList.ContainsKey(admnNo) Then
                    ht.Add("Description", strSQL(htdesList(admnNo)))
                Else
                    ht.Add("Description", DBNull.Value)
                End If
            End If

            ' An id of -1 does not prove the row is new, so the query looks for any detail under
            ' the same course-subject-trial with this admission number. If one is found, it is
            ' updated and its TrialEntryId is set to the current entry.
            If .Rows(rowIndex).Cells(0).Value = -1 Then
                'check if already saved-if none insert new
                strQuery = "SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " _
                            & " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USATrialMarkEntryDet.AdmissionNo) = ? )) "
                dt = New DataTable
                ' The query runs on tranObj so it sees inserts made earlier in this save, which
                ' prevents a second row for the same student.
                Using cmdQuery As New OleDbCommand(strQuery, conSchool, tranObj)
                    cmdQuery.Parameters.AddWithValue("@AdmissionNo", CLng(.Rows(rowIndex).Cells(2).Value))
                    Using da As New OleDbDataAdapter(cmdQuery)
                        da.Fill(dt)
                    End Using
                End Using
                If dt.Rows.Count > 0 Then
                    saveRecords("USATrialMarkEntryDet", ht, "TrialEntryDetId=" & dt.Rows(0).Item("TrialEntryDetId"), conSchool, tranObj)
                Else
                    ' The new key is taken from getNewId within the same transaction before the
                    ' insert.
                    ht.Add("TrialEntryDetId", getNewId("TrialEntryDetId", "USATrialMarkEntryDet", conSchool, tranObj))
                    saveRecords("USATrialMarkEntryDet", ht, "", conSchool, tranObj)
                End If
            Else
                'if previously saved-update
                saveRecords("USATrialMarkEntryDet", ht, "TrialEntryDetId=" & .Rows(rowIndex).Cells(0).Value, conSchool, tranObj)
            End If
        End With
    End Sub

End Class
