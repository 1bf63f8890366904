' Loads the students and saved assessment marks for the chosen course, division, subject and
' optional option, and works out which assessment tools the logged-in user may still edit.
' checkDateAndUserLock gathers tools from a finalised closing whose lock date has passed, removes
' them from the user's granted tools and keeps only tools set up for the current trial.
' viewDetails runs getPartId and getIds first, then the student, mark and permission queries, and
' fills the form-level Tool string and dtToolLck before choosing a grid fill routine.
' checkToolMarkEntryDone decides whether viewing is blocked. dtUserLck, dtToolLck and Tool are
' shared form state that both lock routines clear and rebuild.
Imports System.Data.OleDb
Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the user is left with no editable tool for the current trial, False
    ''' otherwise. It has no As clause, so the Boolean comes back as Object. For a user whose power
    ''' id is 1 no query runs, dtUserLck stays empty after the reset below, and the result is True.
    ''' </summary>
    Private Function checkDateAndUserLock()
        Dim sSql As String = String.Empty
        Dim Toolslck As String = ""
        Dim tplck As New DataTable
        Dim cmd As OleDbCommand

        If gLoginUserPowerId <> 1 Then
            ' -1 marks "no record found" for both ids, so later steps can tell a missing closing
            ' or option from a real id.
            Dim FinalId As Integer = -1
            Dim FinalOptId As Integer = -1

            'checking any final closing according to course sub, sub and sub-sub
            'checking in usauserpowerfinal
            sSql = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
            cmd = New OleDbCommand(sSql, conSchool)
            ' ExecuteScalar returns Nothing when no closing row matches. FinalId then stays -1 and
            ' every lock lookup below is skipped, leaving tplck empty.
            If Not cmd.ExecuteScalar Is Nothing Then
                FinalId = cmd.ExecuteScalar
            End If
            If Not FinalId = -1 Then
                ' Tool locks are collected only when the closing has no sub-subject rows. If any
                ' exist, ExecuteScalar returns 1, this branch is skipped and tplck stays empty.
                sSql = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & FinalId & "))"
                cmd = New OleDbCommand(sSql, conSchool)
                If cmd.ExecuteScalar Is Nothing Then
                    ' With the option combo active, the lock lookup is narrowed to the closing's
                    ' option row for the selected option. Without it, every tool row under the
                    ' closing is considered.
                    If cboOption.Enabled = True Then
                        sSql = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE  (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")" & _
                                            " And (USAUserPowerFinalOption.FinalId = " & FinalId & ")" & _
                                            " And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
                        cmd = New OleDbCommand(sSql, conSchool)
                        If Not cmd.ExecuteScalar Is Nothing Then
                            FinalOptId = cmd.ExecuteScalar
                            If Not FinalOptId = -1 Then
                                ' A tool counts as locked only if it is marked Finalised = 'Y' and
                                ' its LockDate is on or before the server date. The date is
                                ' written as MM/dd/yyyy in the invariant culture between # signs,
                                ' so the literal does not depend on the machine's regional
                                ' settings.
                                sSql = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & FinalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & FinalOptId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & _
                                           " AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                tplck = getDataTable(sSql, conSchool)
                            End If
                        End If
                    Else
                        ' Same finalised-and-past-lock-date test as the option branch, but across
                        ' every tool of the closing, with no option filter.
                        sSql = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & FinalId & ")" & _
                                                "  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " & _
                                                " AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        tplck = getDataTable(sSql, conSchool)

                    End If
                End If
            End If
        End If

        ' The locked ToolIds are joined into a comma list for a NOT IN clause. For example, rows
        ' with ToolId 3 and 7 give "3,7".
        If tplck.Rows.Count > 0 Then
            For i As Integer = 0 To tplck.Rows.Count - 1
                If Not IsDBNull(tplck.Rows(i)("ToolId")) Then
                    Toolslck += tplck.Rows(i)("ToolId").ToString
                    Toolslck += If(i < (tplck.Rows.Count - 1), ",", String.Empty)
                End If

            Next
        End If

        ' Shared lock state is reset before it is rebuilt. dtcolCount is left with just an empty
        ' ColIndex column.
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""
        dtcolCount.Columns.Clear()
        dtcolCount.Columns.Add("ColIndex")
        dtcolCount.Rows.Clear()
        If cboOption.Enabled Then
            If gLoginUserPowerId <> 1 Then
                ' When nothing is locked, the NOT IN clause is left out, since an empty "NOT IN
                ' ()" list cannot be built from an empty Toolslck.
                If Toolslck = "" Then
                    sSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & _
                               ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"

                Else
                    ' The user's granted tools for this subject, option and division, minus the
                    ' locked ones.
                    sSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & _
                               ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & Toolslck & ") )"

                End If
                dtUserLck = getDataTable(sSql, conSchool)
            End If
        Else
            If gLoginUserPowerId <> 1 Then
                If Toolslck = "" Then
                    sSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & _
                                ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"

                Else
                    sSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & _
                                ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & Toolslck & ") )"
                End If
                dtUserLck = getDataTable(sSql, conSchool)
            End If
        End If
        'oraganize subject lock wise
        If dtUserLck.Rows.Count > 0 Then
            ' The Copy keeps the fetched rows while the Clone supplies an empty table with the
            ' same columns. dtUserLck is then rebuilt only from rows that pass the trial check.
            Dim dtCopyUserLock As DataTable = dtUserLck.Copy
            Dim dtClone As DataTable = dtUserLck.Clone
            dtUserLck.Rows.Clear()
            For iC As Integer = 0 To dtCopyUserLock.Rows.Count - 1
                If Not IsDBNull(dtCopyUserLock.Rows(iC)("ToolId")) Then
                    ' A granted tool is kept only if it has a USACourseSubjectTrialTool row for
                    ' the current trial. ExecuteScalar gives the first column of that TOP 1 row,
                    ' or Nothing when there is none.
                    sSql = "SELECT  top 1 USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolName,MaxMark  FROM USACourseSubjectTrialTool INNER JOIN USAToolMaster On USACourseSubjectTrialTool.ToolId = USAToolMaster.ToolId   WHERE(((USACourseSubjectTrialTool.ToolId) = " & dtCopyUserLock.Rows(iC)("ToolId") & ") And ((USACourseSubjectTrialTool.CourseSubjectTrialId) = " & courseSubjectTrialId & "))"
                    cmd = New OleDbCommand(sSql, conSchool)
                    If Not cmd.ExecuteScalar Is Nothing Then
                        dtClone.ImportRow(dtCopyUserLock.Rows(iC))
                    End If
                End If
            Next
            dtUserLck = dtClone.Copy
        End If
        ' Any surviving row means at least one unlocked tool the user may edit.
        If dtUserLck.Rows.Count > 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' When transObj is supplied, the queries pass it to getDataTable so they run inside the
    ''' caller's pending transaction.
    ''' </summary>
    Private Sub viewDetails(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtSub As New DataTable
        Dim dtStTrial As New DataTable
        Dim dtStmtDet As New DataTable
        Dim sSql As String = String.Empty
        Dim num As Integer = 0

        ' These two calls run before any query here. The queries below read courseSubjectTrialId,
        ' and the later branching reads cboPart.Tag, neither of which is set in this file.
        getPartId(transObj)
        getIds(transObj)
        sSql = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students " & _
                " WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" & cboDivision.SelectedValue

        ' Concatenating the Boolean False produces the text " AND TerminationStatus=False" in the
        ' SQL.
        If chkAvoidStudents.Checked Then sSql &= " AND TerminationStatus=" & False
        'check for option also
        If cboOption.Enabled Then
            ' For option subjects, the student list is limited to students registered for the
            ' selected option under the selected subject.
            sSql &= " AND AdmissionNo IN(" & _
                    "SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions " & _
                    "WHERE USAStudentOptions.CourseSubjectId=" & cboSubject.SelectedValue & " And USAStudentOptions.SubjectId=" & cboOption.SelectedValue & ")"
        End If
        ' Ordering by ClassNo then Name sets the row order the fill routines receive.
        sSql &= " ORDER BY ClassNo,Name "
        If transObj Is Nothing Then
            dtSub = getDataTable(sSql, conSchool)
        Else
            dtSub = getDataTable(sSql, conSchool, transObj)
        End If

        If Not cboOption.Enabled Then
            ' Saved trial and tool marks. IIf/IsNull turns null marks and percentages into empty
            ' strings. The INNER JOIN to USAToolMarkEntryDet returns only trial detail rows that
            ' have tool rows, one row per tool mark per student.
            sSql = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                      CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                      USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, 
                      CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription
                      FROM USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN 
                      (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                      WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ")" & _
                        " AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ")" & _
                        " AND ((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
        Else
            ' The option variant joins USAStudentOptions, matching the trial entry's
            ' CourseSubjectId to the option record, and keeps only students of the selected
            ' option.
            sSql = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                      CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                      USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) As ToolMark, 
                      CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) As ToolPercentage, USAToolMarkEntryDet.GradeId As ToolGradeId, USAGradeMaster_1.GradeName As ToolGradeName, USAToolMarkEntryDet.Description As ToolDescription
                      FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                      Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON 
                     (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                     WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ")" & _
                      " AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ")" & _
                      " AND ((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ")" & _
                      " AND ((USAStudentOptions.SubjectId)=" & cboOption.SelectedValue & ")) "
        End If


        If transObj Is Nothing Then
            dtStmtDet = getDataTable(sSql, conSchool)
        Else
            dtStmtDet = getDataTable(sSql, conSchool, transObj)
        End If

        num = 0
        ' If none of the loaded students matches a mark row, the marks are discarded and the grid
        ' is treated as a fresh entry. Example: students 101 and 102 with marks only for 205 leave
        ' num at 0, so dtStmtDet is cleared.
        If dtSub.Rows.Count > 0 And dtStmtDet.Rows.Count > 0 Then
            For i As Integer = 0 To dtSub.Rows.Count - 1
                If dtStmtDet.Select("AdmissionNo = " & dtSub.Rows(i)("AdmissionNo")).Count > 0 Then
                    num = 1 : Exit For
                End If
            Next
            If num = 0 Then dtStmtDet.Rows.Clear()
        End If
        ' Per-view state is reset, including flagDelete, before permissions are reloaded.
        num = 0
        dtUserLck.Clear()
        dtToolLck.Clear()
        Tool = ""
        flagDelete = 0
        If cboOption.Enabled Then
            If gLoginUserPowerId <> 1 Then
                ' Unlike checkDateAndUserLock, this query applies no lock-date exclusion. It lists
                ' every tool granted to the user for the subject, option and division.
                sSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & _
                        ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"

                If transObj Is Nothing Then
                    dtUserLck = getDataTable(sSql, conSchool)
                Else
                    dtUserLck = getDataTable(sSql, conSchool, transObj)
                End If
            End If
        Else
            If gLoginUserPowerId <> 1 Then
                sSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                        From USAUserPower
                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & _
                         ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"

                If transObj Is Nothing Then
                    dtUserLck = getDataTable(sSql, conSchool)
                Else
                    dtUserLck = getDataTable(sSql, conSchool, transObj)
                End If
            End If
        End If

        ' Tool becomes a comma list of the granted ToolIds, built the same way as Toolslck.
        If dtUserLck.Rows.Count > 0 Then
            For i As Integer = 0 To dtUserLck.Rows.Count - 1
                If Not IsDBNull(dtUserLck.Rows(i)("ToolId")) Then
                    Tool &= dtUserLck.Rows(i)("ToolId").ToString
                    Tool &= If(i < (dtUserLck.Rows.Count - 1), ",", String.Empty)
                End If

            Next
        End If
        'generate grdTool columns
        If Tool = "" Then
            ' Tool is empty for a power id 1 user or a user with no grants, and an empty string is
            ' passed in that case.
            dtToolLck = getCourseSubjectTrialTools(transObj, "")
        Else
            dtToolLck = getCourseSubjectTrialTools(transObj, Tool)
        End If
        getCourseSubjectTrialTools(transObj, "")
        ' With no students for the filters, the form is reset and a message shown instead of
        ' filling a grid.
        If dtSub.Rows.Count > 0 Then
            ' A True result blocks viewing. A False or Nothing result lets the grid be filled.
            If checkToolMarkEntryDone(dtSub, dtStmtDet, transObj) Then
                initSet()
                uMsgE("Cannot View; Assessment Mark entry already done")
                btnView.Focus()
            Else
                Dim row As Integer = 0
                row = dtStmtDet.Rows.Count
                ' Part 1 uses the detail grid. Otherwise entryMethod "M" selects the mark grid,
                ' and any other value selects the grade grid.
                If cboPart.Tag = gcnstPart1Id Then
                    fillGridDetails(dtSub, dtStmtDet, transObj)
                ElseIf entryMethod = "M" Then
                    fillGridMarkEntry(dtSub, dtStmtDet, transObj)
                Else
                    fillGridGradeEntry(dtSub, dtStmtDet, transObj)
                End If
                ' The flag is cleared after filling, so the freshly loaded values are not seen as
                ' user edits.
                valueChanged = False
            End If
        Else
            initSet()
            uMsgE("No data for specified condition")
            btnView.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Returns False as soon as any listed student's trial detail row has tool rows in the
    ''' database. If no student does, it returns True when trialEntryById is not -1. When both the
    ''' mark table has rows and trialEntryById is -1, it falls off the end returning Nothing, which
    ''' the caller's If treats as False.
    ''' </summary>
    Private Function checkToolMarkEntryDone(ByVal dtStuds As DataTable, ByVal dtToolMark As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        'entry done according to student record, either student having with marks or reuse of dt
        Dim dtStud As New DataTable, rowToolMark() As DataRow, sSql As String, flg As Integer = 0
        If dtToolMark.Rows.Count > 0 Then
            ' ToTable with distinct = True reduces the students to unique admission numbers, so
            ' each student is checked once.
            dtStud = dtStuds.DefaultView.ToTable(True, "AdmissionNo")
            For i = 0 To dtStud.Rows.Count - 1
                rowToolMark = dtToolMark.Select("AdmissionNo=" & dtStud.Rows(i)("AdmissionNo"))
                If rowToolMark.Count > 0 Then
                    ' Only the first matching row's TrialEntryDetId is checked, since each of that
                    ' student's mark rows carries the detail id of their trial row.
                    sSql = "SELECT 1 FROM USAToolMarkEntryDet WHERE USAToolMarkEntryDet.TrialEntryDetId=" & rowToolMark(0)("TrialEntryDetId")
                    Dim comm As New OleDbCommand(sSql, conSchool, transObj)
                    ' ExecuteScalar yields 1 when a tool row exists and Nothing otherwise. Nothing
                    ' = 1 evaluates False, so a missing row does not stop the loop.
                    If comm.ExecuteScalar = 1 Then
                        flg = 1 : Return False
                    End If
                End If
            Next
            ' No student had tool rows. Viewing is blocked only when a trial entry id is known.
            If flg = 0 And trialEntryById <> -1 Then Return True
        Else
            ' With no saved marks at all, the result depends only on whether trialEntryById holds
            ' an id.
            If trialEntryById <> -1 Then Return True Else Return False
        End If
    End Function
End Class
