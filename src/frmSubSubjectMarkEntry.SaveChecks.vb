' Holds the checks and writes the sub-subject mark entry form runs around saving, exporting,
' deleting, importing and viewing marks. The check functions read the selection combo boxes and
' the dgvTrialMarkEntry grid, query the school database through conSchool, and report a blocking
' condition with uMsgE or a MsgBox before returning a Boolean. Several of them call getIds before
' building queries that read trialEntryId or SubSubjectTrialEntryId. The save routines take the
' caller's OleDb transaction and write the entry header, the EntryBy row and the per-student
' detail rows, refilling the shared ht Hashtable for each write.
Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form

    '----------------------------------------------- check any required data is omitted ------------------------------------------------------------------
    Private Function isAllDataEntered() As Boolean
        ' dr starts as Nothing, which matches neither Yes nor No, so rows are passed over until
        ' the user has answered the prompt once.
        Dim dr As Object
        Dim columnIndex As Integer
        With dgvTrialMarkEntry
            Dim rowIndex As Integer
            ' The row that is current before the scan is remembered so its colour can be reset if
            ' focus moves to a row with a missing mark.
            rowIndex = .CurrentCell.RowIndex
            For i = 0 To .Rows.Count - 1
                ' Only rows marked present need a mark; absent rows and other attendance values
                ' are skipped.
                If .Rows(i).Cells(cxAttendance).Value = "P" Then
                    If entryMethod = "M" Then
                        If String.IsNullOrWhiteSpace(.Rows(i).Cells(cxMark).Value) Then
                            ' Column index 5 is the cell that gets focus if the user answers No.
                            columnIndex = 5
                            ' DefaultButton2 makes No the default, so pressing Enter stops the
                            ' save instead of going on with missing marks.
                            dr = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Confirm " & cnstFormCaption & " Replace ")
                        End If
                    End If
                    ' The first answer ends the scan either way, so the user is asked at most
                    ' once, about the first present row with a blank mark.
                    If dr = MsgBoxResult.Yes Then
                        isAllDataEntered = True
                        GoTo returnZ
                    ElseIf dr = MsgBoxResult.No Then
                        .ClearSelection()
                        ' Moves the grid's current cell to the row that lacks a mark so the user
                        ' can fill it in at once.
                        .CurrentCell = .Rows(i).Cells(columnIndex)
                        .CurrentCell.Selected = True
                        .Focus()
                        SetRowDefaultColor(rowIndex)
                        SetSelectionColor(i)
                        isAllDataEntered = False
                        GoTo returnZ
                    End If
                End If
            Next
        End With
        ' Reached when no present row has a blank mark, or when marks are not entered manually, so
        ' the data counts as complete.
        isAllDataEntered = True
returnZ:
    End Function
    Private Function isAssessmentMarkEntryDone1() As Boolean
        Dim dtmark, dtCriteria As New DataTable
        Dim count As Integer = 0
        ' getIds is called before the selection values are read into the query.
        getIds(Nothing)
        dtmark = getDataTable("Select USATrialMarkEntry.TrialEntryId, USATrialEntryBy.TrialEntryById, USATrialMarkEntryDet.TrialEntryDetId, USATrialEntryBy.EntryDate, USATrialEntryBy.StaffId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description
                    From USACourseSubjectTrial INNER Join (USATrialMarkEntry INNER Join ((USATrialEntryBy INNER Join USATrialMarkEntryDet On USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT Join USAGradeMaster On USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId
                    Where (((USATrialMarkEntry.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USATrialMarkEntry.TermId) = " & cboTerm.SelectedValue & ") And ((USATrialEntryBy.DivisionId) = " & cboDivision.SelectedValue & ") And ((USACourseSubjectTrial.TrialId) = " & cboTrial.SelectedValue & ") And ((USACourseSubjectTrial.CourseSubjectAssessmentId) = " & cboAssessment.SelectedValue & "))", conSchool, Nothing)

        ' Returns True only when more than one row matches the selection, so a single matching row
        ' gives False; count is still 0 at the ElseIf, so every other case falls to False.
        If dtmark.Rows.Count > 1 Then
            count = 1
            isAssessmentMarkEntryDone1 = True
        ElseIf count = 0 Then
            isAssessmentMarkEntryDone1 = False
        End If

    End Function
    Private Function isCriteriaMarkEntryDone() As Boolean
        getIds(Nothing)
        Dim query As String
        Dim count As Integer = 0
        Dim result As Object
        ' The subquery limits the check to tool details whose trial detail belongs to
        ' trialEntryId, and the join keeps only those that already have criteria marks.
        query = "Select 1 " _
               & "FROM USAToolMarkEntryDet INNER JOIN USACriteriaMarkEntryDet On USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId " _
               & "WHERE (((USAToolMarkEntryDet.TrialEntryDetId) In (Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntryDet
                              WHERE (((USATrialMarkEntryDet.TrialEntryId) =" & trialEntryId & ")))))"

        ' ExecuteScalar returns the first column of the first row, or Nothing when no row matches;
        ' Nothing does not equal 1, so an empty result gives False.
        result = New OleDb.OleDbCommand(query, conSchool).ExecuteScalar
        If result = 1 Then
            count = 1
            isCriteriaMarkEntryDone = True
        ElseIf count = 0 Then
            isCriteriaMarkEntryDone = False
        End If
    End Function
    Private Function isToolMarkEntryDone() As Boolean
        getIds(Nothing)
        Dim query As String
        Dim result As Object
        Dim count As Integer = 0
        ' Any tool detail row hanging off a trial detail of trialEntryId counts as a tool mark
        ' entry, whether or not criteria marks exist.
        query = "Select 1 " _
               & "FROM USAToolMarkEntryDet WHERE USAToolMarkEntryDet.TrialEntryDetId IN (SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntryDet
                              WHERE (((USATrialMarkEntryDet.TrialEntryId) =" & trialEntryId & ")))"

        result = New OleDb.OleDbCommand(query, conSchool).ExecuteScalar
        If result = 1 Then
            count = 1
            isToolMarkEntryDone = True
        ElseIf count = 0 Then
            isToolMarkEntryDone = False
        End If
    End Function
    Private Function isAssessmentMarkEntryDone() As Boolean
        Dim dtTrialMarkEntry, dtToolMarkEntry, dtCriteriaMarkEntry, dtAssessmentMarkEntry As New DataTable
        ' Sub-subject trial entries for the selected subject, assessment, division, trial and
        ' term; rows here mean the selection already has sub-subject data and may be viewed.
        dtTrialMarkEntry = getDataTable("SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntry.CourseSubjectId, USACourseSubjectTrial.CourseSubjectAssessmentId, USASubSubjectTrialEntryBy.DivisionId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.SubjectId
                    FROM USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN  ((USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId
                    WHERE (((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))", conSchool, Nothing)
        ' The criteria and tool queries filter by the student's division in Students, while the
        ' assessment query below filters by the division stored on USATrialEntryBy.
        dtCriteriaMarkEntry = getDataTable("SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId, USAToolMarkEntryDet.CourseSubjectTrialToolId, USACriteriaMarkEntryDet.Mark, USACriteriaMarkEntryDet.MarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade
                    FROM USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId 
                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((Students.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))", conSchool, Nothing)
        dtToolMarkEntry = getDataTable("SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark, USAToolMarkEntryDet.MarkInPer, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription
                    FROM USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId 
                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((Students.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))", conSchool, Nothing)
        dtAssessmentMarkEntry = getDataTable("SELECT USATrialMarkEntry.TrialEntryId, USATrialEntryBy.TrialEntryById, USATrialMarkEntryDet.TrialEntryDetId, USATrialEntryBy.EntryDate, USATrialEntryBy.StaffId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description
                    FROM USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId
                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))", conSchool, Nothing)
        ' Viewing is blocked only when the selection has no sub-subject entries but marks already
        ' exist at a level that rules them out. Criteria is checked before tool and tool before
        ' assessment, so only the first level found is reported; for example, no criteria rows but
        ' some tool rows gives the tool message and True.
        If dtTrialMarkEntry.Rows.Count = 0 Then
            If dtCriteriaMarkEntry.Rows.Count > 0 Then
                ' initSet is called before each message, before True is returned to the caller.
                initSet()
                uMsgE("Cannot View; Criteria mark entry already done")
                isAssessmentMarkEntryDone = True
            ElseIf dtToolMarkEntry.Rows.Count > 0 Then
                initSet()
                uMsgE("Cannot View; Tool mark entry already done")
                isAssessmentMarkEntryDone = True
            ElseIf dtAssessmentMarkEntry.Rows.Count > 0 Then
                initSet()
                uMsgE("Cannot View; Assessment mark entry already done")
                isAssessmentMarkEntryDone = True
            Else
                isAssessmentMarkEntryDone = False
            End If
        Else
            ' Existing sub-subject entries mean the selection was already entered this way, so
            ' viewing is allowed.
            isAssessmentMarkEntryDone = False
        End If
    End Function
    Private Function isSubSubjectToolMarkEntryDone() As Boolean
        getIds(Nothing)
        Dim count As Integer = 0
        ' Runs one query per grid row that has an admission number and stops at the first student
        ' who already has sub-subject tool marks.
        For i As Integer = 0 To dgvTrialMarkEntry.Rows.Count - 1
            If dgvTrialMarkEntry.Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                Dim query As String
                Dim result As Object
                ' The ? placeholder is filled by position in OleDb, so the parameter name added
                ' below is not used to match it.
                query = "Select 1 " _
               & "FROM USASubSubjectToolMarkEntryDet WHERE USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId IN (SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId From USASubSubjectTrialMarkEntryDet
                              WHERE (((USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) =" & SubSubjectTrialEntryId & ") And ((USASubSubjectTrialMarkEntryDet.AdmissionNo) =?)))"
                Dim cmd As New OleDb.OleDbCommand(query, conSchool)
                cmd.Parameters.AddWithValue("@AdmissionNo", dgvTrialMarkEntry.Rows(i).Cells(cxAdmissionNo).Value)
                result = cmd.ExecuteScalar
                If result = 1 Then
                    count = 1
                    isSubSubjectToolMarkEntryDone = True
                    Exit Function
                End If
            End If
        Next
        ' count only becomes 1 just before Exit Function, so reaching this line always means no
        ' tool marks were found and False is returned.
        If count = 0 Then
            isSubSubjectToolMarkEntryDone = False
        End If
    End Function
    ''' <summary>
    ''' isImport picks the wording of the message: 0 (the default) is Save, 1 Export, 2 Delete and
    ''' any other value Import.
    ''' </summary>
    Private Function checkMarkEntryDone(Optional ByVal isImport As Integer = 0) As Boolean
        If isSubSubjectToolMarkEntryDone() Then
            If isImport = 0 Then
                uMsgE("Cannot Save; Sub Subject Tool Mark entry already done")
            ElseIf isImport = 1 Then
                uMsgE("Cannot Export; Sub Subject Tool Mark entry already done")
            ElseIf isImport = 2 Then
                uMsgE("Cannot Delete; Sub Subject Tool Mark entry already done")
            Else
                uMsgE("Cannot Import; Sub Subject Tool Mark entry already done")
            End If
            ' The result is the inverse of isSubSubjectToolMarkEntryDone: False means the action
            ' must stop, True means it may go ahead.
            checkMarkEntryDone = False
        Else
            checkMarkEntryDone = True
        End If
    End Function

    Private Function delConversionChecking() As Boolean
        Dim cmd As New OleDb.OleDbCommand
        Dim dt As New DataTable
        ' existConvert is cleared first so it only reports what this call finds; for any part
        ' other than gcnstPart1Id it stays False.
        existConvert = False
        ' Only the part whose Tag equals gcnstPart1Id is checked against the main subject trial
        ' entry tables.
        If cboPart.Tag = gcnstPart1Id Then
            dt = getDataTable("SELECT USATrialMarkEntry.CourseSubjectId, USATrialEntryBy.DivisionId
FROM USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId
WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))", conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                existConvert = True
            End If
            If existConvert Then
                ' When marks already exist in the main trial entry tables for this selection, the
                ' form is reloaded through view and False tells the caller not to go on.
                view(Nothing)
                delConversionChecking = False
            Else
                delConversionChecking = True
            End If
        Else
            ' Other parts are never checked here, so the caller may always go on.
            delConversionChecking = True
        End If
    End Function

    '------------------------------ check atleat one record should be default for '--' at final save --------------------------------------------
    Private Function isValidEntry(ByVal dataExistCheck As Integer) As Boolean
        With dgvTrialMarkEntry
            For i = 0 To .Rows.Count - 1
                ' One absent student, or one student with a non-blank mark under manual entry, is
                ' enough for the grid to count as having something to save.
                If .Rows(i).Cells(cxAttendance).Value = "A" Then
                    isValidEntry = True
                    GoTo ReturnZ
                ElseIf entryMethod = "M" Then
                    If Not String.IsNullOrWhiteSpace(.Rows(i).Cells(cxMark).Value) Then
                        isValidEntry = True
                        GoTo ReturnZ
                    End If
                End If
            Next
        End With
        ' The "No data to save" message is shown only when dataExistCheck is 1; any other value
        ' returns False without a message.
        If dataExistCheck = 1 Then
            uMsgE("No data to save")
            btnSave.Focus()
            GoTo ReturnY
        End If
        isValidEntry = False
        GoTo ReturnZ
ReturnY:
        isValidEntry = False
        GoTo ReturnZ
ReturnZ:
    End Function

    '---------------------------------------------- date checking -------------------------------------------------------
    Private Function isValidSave() As Boolean
        ' An empty date stops the save; focus goes to the division combo box rather than to the
        ' date picker.
        If String.IsNullOrWhiteSpace(dtpDate.Value) Then
            uMsgE(" Select Date")
            cboDivision.Focus()
            GoTo ReturnY
        ElseIf isLocked() Then
            btnSave.Focus()
            GoTo ReturnY
        End If
        isValidSave = True
        GoTo ReturnZ
ReturnY:
        isValidSave = False
ReturnZ:
    End Function

    '------------------------------------------------- save trial mark entry ---------------------------------------------------------
    Private Sub saveTrialMarkEntry(ByVal tranObj As OleDb.OleDbTransaction)
        ' ht is shared with the other save routines, so it is replaced with a new table before
        ' each write rather than cleared.
        ht = New Hashtable
        ht.Add("SubSubjectTrialEntryId", SubSubjectTrialEntryId)
        ht.Add("CourseSubSubjectTrialId", courseSubSubjectTrialId)
        ht.Add("CourseSubjectId", cboSubject.SelectedValue)
        ht.Add("TermId", cboTerm.SelectedValue)
        ' The empty condition is the same form this file uses when it inserts a new EntryBy row.
        saveRecords("USASubSubjectTrialMarkEntry", ht, "", conSchool, tranObj)
    End Sub
    Private Sub saveTrialMarkentryBy(ByVal tranObj As OleDb.OleDbTransaction)
        ht = New Hashtable
        ht.Add("SubSubjectTrialEntryId", SubSubjectTrialEntryId)
        ht.Add("DivisionId", cboDivision.SelectedValue)
        ' A teacher or checker value of -99999 is written as NULL instead of as a staff id.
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
        ' sqlDate is given the picker value and True, and its result is stored as EntryDate.
        ht.Add("EntryDate", sqlDate(dtpDate.Value, True))
        ' An id of -1 means no EntryBy row is known yet, so one for this entry and division is
        ' looked up inside the same transaction before deciding to update or insert.
        If SubSubjectTrialEntryById = -1 Then
            Dim strSelect As String = "SELECT USASubSubjectTrialEntryBy.SubSubjectTrialEntryById FROM USASubSubjectTrialEntryBy
                      WHERE (((USASubSubjectTrialEntryBy.SubSubjectTrialEntryId)=" & SubSubjectTrialEntryId & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") "
            ' The WHERE clause opens five parentheses and closes four before this point, so the
            ' appended bracket closes it.
            strSelect = strSelect + ")"
            ' dt is not declared in this method, so this lookup replaces a table held outside it.
            dt = getDataTable(strSelect, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                ' The id found is stored in SubSubjectTrialEntryById, so later saves skip the
                ' lookup and update the row directly.
                SubSubjectTrialEntryById = dt.Rows(0).Item("SubSubjectTrialEntryById")
                saveRecords("USASubSubjectTrialEntryBy", ht, "SubSubjectTrialEntryById=" & SubSubjectTrialEntryById, conSchool, tranObj)
            Else
                ' No row exists for this entry and division, so a new id from getNewId is added to
                ' ht and the row is inserted.
                ht.Add("SubSubjectTrialEntryById", getNewId("SubSubjectTrialEntryById", "USASubSubjectTrialEntryBy", conSchool, tranObj))
                saveRecords("USASubSubjectTrialEntryBy", ht, "", conSchool, tranObj)
            End If
        Else
            saveRecords("USASubSubjectTrialEntryBy", ht, "SubSubjectTrialEntryById=" & SubSubjectTrialEntryById, conSchool, tranObj)
        End If
    End Sub

    '-------------------------------------------------- save trial mark entry detail -----------------------------------------------------------
    Private Sub saveTrialMarkEntryDet(ByVal tranObj As OleDb.OleDbTransaction)
        With dgvTrialMarkEntry
            For i = 0 To .Rows.Count - 1
                ' Rows without an admission number are not written or deleted.
                If .Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                    ' Absent students are saved even with no mark, so their attendance is kept.
                    If .Rows(i).Cells(cxAttendance).Value = "A" Then
                        saveDetails(i, tranObj)
                    ElseIf Not String.IsNullOrWhiteSpace(.Rows(i).Cells(cxMark).Value) Then
                        saveDetails(i, tranObj)
                    ' A present student whose mark was cleared has any saved detail row deleted;
                    ' with an id of -1 nothing was saved, so the row is skipped. For example, id
                    ' 42 with a blank mark deletes detail 42.
                    ElseIf .Rows(i).Cells(cxTrialEntryDetId).Value <> -1 Then
                        deleteRecords("USASubSubjectTrialMarkEntryDet", "SubSubjectTrialEntryDetId=" & .Rows(i).Cells(cxTrialEntryDetId).Value, conSchool, tranObj)
                    End If
                End If
            Next
        End With
    End Sub


End Class
