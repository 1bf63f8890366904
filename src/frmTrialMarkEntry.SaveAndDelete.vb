' Saves and deletes the form's trial mark entries inside a transaction supplied by the caller, and
' checks whether a delete is allowed under the lock rules. save finds or creates the header row
' for the current course-subject-trial and term. It then writes the entered-by and detail rows,
' and for users whose power id is not 1 it marks matching lock rows as finalised. isValidDelete
' runs a chain of checks, and one of them, chkDateLocked, walks the final, option and tool lock
' tables. delete removes detail rows taken from the grid, then the entered-by row, then the header
' once nothing refers to it. All of these share form-level state such as trialEntryId,
' trialEntryById, courseSubjectTrialId and toolNo.
Imports System.Data.OleDb

Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Declarations"

#End Region

#Region "Save Functions"
    ''' <summary>
    ''' Every statement runs on conSchool inside tranObj, so the caller's commit or rollback covers
    ''' the header, the detail rows and the lock updates together. trialEntryId is read only after
    ''' getIds has run. A value of -1 at that point means no header is known for this entry yet.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDb.OleDbTransaction)
        ' Cleared first so a lock value from an earlier save cannot carry over, since the lock
        ' lookup below runs only for users whose power id is not 1.
        userPowerLock = String.Empty

        Dim cmd As New OleDbCommand
        Dim q As String

        getIds(tranObj)
        If trialEntryId = -1 Then
            ' Looks for an existing header for the same course-subject-trial and term before
            ' creating one, so two entries for that pair share one header row instead of producing
            ' duplicates.
            q = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry
                      WHERE (((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"

            dt = getDataTable(q, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                trialEntryId = CLng(dt.Rows(0)("TrialEntryId"))
            Else
                ' No header exists yet, so a new id is taken from getNewId and the header row is
                ' inserted under that id in the same transaction.
                trialEntryId = getNewId("TrialEntryId", "USATrialMarkEntry", conSchool, tranObj)
                saveTrialMarkEntry(tranObj)
            End If
        End If

        ' These writes come after trialEntryId is settled, because the entered-by and detail rows
        ' are saved against that header.
        saveTrialMarkentryBy(tranObj)
        saveTrialMarkEntryDet(tranObj)

        ' A status of 1 also triggers UpdtUploadMark, still inside the same transaction.
        If status = 1 Then
            UpdtUploadMark(tranObj)
        End If

        If gLoginUserPowerId <> 1 Then
            ' A lock value of "T" from getUserPowerFinal for this trial, subject and division
            ' causes updateUserPowerFinal to run. Any other value leaves that record as it is.
            userPowerLock = getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, tranObj)
            If userPowerLock = "T" Then
                updateUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, tranObj)
            End If

            ' When an option subject can be chosen, finalisation is limited to the option rows and
            ' tool rows for the selected option subject. Without one, it applies to every tool row
            ' of the division and trial.
            If cboOption.Enabled Then
                ' Only rows whose LockDate is on or before the server date become 'Y'. The date is
                ' written as an Access literal between # signs, formatted MM/dd/yyyy with the
                ' invariant culture, so the month always comes first whatever the machine's
                ' regional settings are.
                q = "UPDATE (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId SET USAUserPowerFinalTool.Finalised = 'Y'
                         Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                cmd = New OleDb.OleDbCommand(q, conSchool, tranObj)
                cmd.ExecuteNonQuery()

                q = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId SET USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ") And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                cmd = New OleDb.OleDbCommand(q, conSchool, tranObj)
                cmd.ExecuteNonQuery()

                ' The parent final row is finalised only if no option row and no sub-subject row
                ' for this division and trial is still different from 'Y'. One pending row of
                ' either kind keeps the parent open.
                If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & " AND (USAUserPowerFinalOption.Finalised <> 'Y')", tranObj) Then
                    If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & " AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                        q = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        cmd = New OleDb.OleDbCommand(q, conSchool, tranObj)
                        cmd.ExecuteNonQuery()

                        Exit Sub
                    End If
                End If
            Else
                ' Without an option, every tool row joined to this division and trial whose
                ' LockDate has passed is set to 'Y'.
                q = "  Update   USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                cmd = New OleDb.OleDbCommand(q, conSchool, tranObj)
                cmd.ExecuteNonQuery()

                ' Here only sub-subject rows can hold the parent back, because option rows play no
                ' part when the option combo is disabled.
                If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & " AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then
                    q = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    cmd = New OleDb.OleDbCommand(q, conSchool, tranObj)
                    cmd.ExecuteNonQuery()
                End If
            End If
        End If
    End Sub
#End Region

#Region "Validation Functions"
    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first one that fails. For the checks that
    ''' show a message, it shows it, moves focus to a related control and returns False. True means
    ''' every check passed.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        ' flagDelete equal to 0 or trialEntryById equal to -1 means nothing saved is loaded, so
        ' there is nothing to delete.
        If flagDelete = 0 Or trialEntryById = -1 Then
            uMsgE(" No data is saved to delete")
            btnView.Focus()

            Return False
        End If

        If chkAvoidStudents.Checked Then
            uMsgE("Can't delete by avoiding terminated students")
            chkAvoidStudents.Focus()

            Return False
        End If

        If isLocked() Then
            btnDelete.Focus()
            Return False
        End If

        If IsRankGeneratedDelete() Then
            btnSave.Focus()
            Return False
        End If

        ' Passing Nothing as the transaction makes this lookup run outside any transaction, since
        ' validation happens before the delete transaction starts.
        If getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, Nothing) = "T" Then
            uMsgE("Can't Delete;Mark Entry Temporary Locked")
            btnDelete.Focus()

            Return False
        End If

        If chkDateLocked() Then
            uMsgE("Can't Delete;Datewise Temporary Locked")
            btnDelete.Focus()

            Return False
        End If

        If isSubSubjectSettingsDone() Then
            uMsgE("Can't Delete;Sub Subject Mark Entry already done")
            btnDelete.Focus()

            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True when a date-based temporary lock applies to the current trial and division. For
    ''' power id 1 the early Exit Function returns the Boolean default, False, so those users are
    ''' never date-locked.
    ''' </summary>
    Private Function chkDateLocked() As Boolean
        If gLoginUserPowerId = 1 Then Exit Function
        Dim q As String = ""
        Dim finalid As Integer = -1
        Dim finaloptionId As Integer = -1
        Dim cmd As OleDbCommand

        ' courseSubjectTrialId is refreshed before any query uses it. toolNo is then set to the
        ' number of tools for the trial, and later steps compare locked tool counts against that
        ' number.
        getCourseSubjectTrialId(Nothing)
        Dim dtTool As DataTable = getCourseSubjectTrialTools(Nothing)
        toolNo = dtTool.Rows.Count

        q = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"

        cmd = New OleDbCommand(q, conSchool)
        ' ExecuteScalar runs once to test for a row and again to read the value. finalid stays -1
        ' when no final row with a LockDate exists, and the method then returns False.
        If Not cmd.ExecuteScalar Is Nothing Then finalid = cmd.ExecuteScalar

        If finalid <> -1 Then
            ' Any sub-subject row under this final row makes the result False, so the date lock is
            ' judged here only for finals without sub-subjects.
            q = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalid & "))"
            cmd = New OleDbCommand(q, conSchool)
            If cmd.ExecuteScalar Is Nothing Then
                If cboOption.Enabled Then
                    ' Finds the option row for the selected option subject under this final. If
                    ' there is none, the result is False.
                    q = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue &
                             ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalid & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                    cmd = New OleDbCommand(q, conSchool)
                    If Not cmd.ExecuteScalar Is Nothing Then
                        finaloptionId = cmd.ExecuteScalar

                        If finaloptionId <> -1 Then
                            ' Collects this option's tool rows that are still 'T' and whose
                            ' LockDate is on or before the server date.
                            q = "Select USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                          USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalid & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finaloptionId & ") AND (USAUserPowerFinal.DivisionId = " &
                             cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & " AND (USAUserPowerFinalTool.Finalised = 'T') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                            Dim dtTmp As DataTable = getDataTable(q, conSchool, Nothing)

                            ' Every tool counts as locked when the number of matching rows equals
                            ' toolNo. For example, toolNo 3 with 3 rows returns True. With 2 rows
                            ' the decision passes to the option row itself, which must be 'T' with
                            ' its LockDate reached.
                            If toolNo > 0 Then 'If the no. of tools is zero then it will skip
                                If dtTmp.Rows.Count = toolNo Then
                                    Return True
                                Else
                                    q = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE  (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue &
                                        ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalid & ") And (USAUserPowerFinalOption.FinalOptionId = " & finaloptionId & ") AND (USAUserPowerFinalOption.Finalised = 'T') And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                    dtTmp = getDataTable(q, conSchool, Nothing)

                                    If dtTmp.Rows.Count > 0 Then
                                        Return True
                                    Else
                                        Return False
                                    End If
                                End If
                            Else
                                ' With no tools defined, only the option row's own 'T' status and
                                ' LockDate decide the result.
                                q = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE  (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue &
                                    ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalid & ") And (USAUserPowerFinalOption.FinalOptionId = " & finaloptionId & ") AND (USAUserPowerFinalOption.Finalised = 'T') And USAUserPowerFinalOption.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                                dtTmp = getDataTable(q, conSchool, Nothing)

                                If dtTmp.Rows.Count > 0 Then
                                    Return True
                                Else
                                    Return False
                                End If
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    ' Without an option, the same rule applies one level up. The check counts this
                    ' final's tool rows that are 'T' with LockDate reached, and falls back to the
                    ' final row itself when not every tool matched or when toolNo is 0.
                    q = "Select   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinal.FinalId = " & finalid & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue &
                                        ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'T') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    Dim dtTmp As DataTable = getDataTable(q, conSchool, Nothing)

                    If toolNo > 0 Then 'If the no. of tools is zero then it will skip
                        ' Example: toolNo 4 with 4 matching tool rows gives True. With 3 matching
                        ' rows, True comes only if the final row is 'T' with its LockDate reached.
                        If dtTmp.Rows.Count = toolNo Then
                            Return True
                        Else
                            q = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & finalid & ") AND (DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'T') And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                            cmd = New OleDbCommand(q, conSchool)
                            If Not cmd.ExecuteScalar Is Nothing Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    Else
                        q = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & finalid & ") AND (DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'T') And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        cmd = New OleDbCommand(q, conSchool)
                        If Not cmd.ExecuteScalar Is Nothing Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

#End Region

#Region "Load And Drilldown Functions"
    ''' <summary>
    ''' valueChanged is cleared before view reloads the grid. view is given the same transaction, so
    ''' the reload can see rows written but not yet committed.
    ''' </summary>
    Private Sub saveRefresh(ByVal tranObj As OleDb.OleDbTransaction)
        valueChanged = False
        view(tranObj)
    End Sub
#End Region

#Region "Settings Function"
    ''' <summary>
    ''' Stores the avoid-terminated-students checkbox under this form's name as 1 when checked and 0
    ''' otherwise, using conReg rather than conSchool.
    ''' </summary>
    Private Sub saveSystemSettings()
        If chkAvoidStudents.Checked Then
            SaveFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", 1, conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", 0, conReg, Nothing)
        End If
    End Sub

#End Region

#Region "Transaction Functions"
    ''' <summary>
    ''' Grid rows are visited first so detail rows are removed before the entered-by and header rows
    ''' they belong to. The deletes run inside tranObj, so a failure can be rolled back as one unit.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDb.OleDbTransaction)
        Dim q As String = String.Empty
        Dim flagDet As Integer = 0

        With dgvTrialMarkEntry
            For i As Integer = 0 To .Rows.Count - 1
                ' Cell 0 holds the detail id. A row is deleted only when cell 2 has a value and
                ' cell 0 is not -1, which skips rows that were never saved.
                If Not .Rows(i).Cells(2).Value Is Nothing Then
                    If .Rows(i).Cells(0).Value <> -1 Then
                        flagDet = 1
                        deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" & .Rows(i).Cells(0).Value, conSchool, tranObj)
                    End If
                End If
            Next
        End With

        ' The parent rows are touched only when at least one detail row was actually deleted. A
        ' grid with no saved rows leaves them unchanged.
        If flagDet = 1 Then

            ' The entered-by row is removed before the existence check below. Otherwise it would
            ' still count as a reference and the header would never be deleted.
            deleteRecords("USATrialEntryBy", "TrialEntryById=" & trialEntryById, conSchool, tranObj)

            ' The header survives while any other entered-by row still refers to it, so only the
            ' last entry for a header removes it.
            If Not isExistingRecord("USATrialEntryBy", "TrialEntryId=" & trialEntryId, tranObj) Then
                deleteRecords("USATrialMarkEntry", "TrialEntryId=" & trialEntryId, conSchool, tranObj)
            End If
        End If
    End Sub
#End Region

#Region "Teacher Select"
    ''' <summary>
    ''' Sets up the shared frmSelect popup to list staff where TeachingStaff is non-zero, ordered by
    ''' Name, and shows it modally. popupPosition equal to "EnteredBy" places the popup 350 pixels
    ''' right of this form and captions it "Entered By". Any other value places it at 625 pixels
    ''' with the caption "Checked By".
    ''' </summary>
    Private Sub SelectTeacher()
        With frmSelect
            .LoadSelectDet("StaffID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Staffs"
            .currOrderBy = "Name"
            .IsExtendedSearch = False
            If popupPosition = "EnteredBy" Then
                .currLeft = Me.Location.X + 350
            Else
                .currLeft = Me.Location.X + 625
            End If
            ' The popup's top is 360 pixels below this form's top, and its size is set by
            ' currFormHW.
            .currTop = Me.Location.Y + 360
            .currConn = conSchool
            .currWhere = "TeachingStaff<>0"
            .currFormHW(295, 350)

            If popupPosition = "EnteredBy" Then
                .currCapName1 = "Entered By"
            Else
                .currCapName1 = "Checked By"
            End If

            .currColWidth(8, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub
#End Region

End Class
