' A programmer-only menu form that sends each button to a modal delete dialog, and can also wipe
' every RALLEREL table from the school database in one transaction. The table wipe runs through
' btnDeleteTables_Click: it opens a transaction on conSchool, hands it to delete, and commits or
' rolls back depending on whether delete throws. Inside delete, each DROP is guarded by
' isTableExists, and that check must run under the same transaction. The form shares conSchool,
' conReg and the helper routines errorTrap, uMsgI and uMsgBoxDelete with the rest of the program,
' and it opens the other dialogs through their default instances.
Imports System.Data.OleDb
Public Class frmRALLERELProgrammerMenu
    ''' <summary>
    ''' Caption text passed to uMsgBoxDelete by btnDeleteTables_Click.
    ''' </summary>
    Dim cnstFormCaption As String = "Tables"
    ''' <summary>
    ''' Reports whether tableName can be queried on cn under tranObj. It returns True when the probe
    ''' query runs, and False when anything inside the Try throws, so a missing table, a closed
    ''' connection and a bad name all look the same to the caller.
    ''' </summary>
    Private Function isTableExists(ByVal tableName As String, ByVal cn As OleDbConnection, tranObj As OleDbTransaction) As Boolean
        Try
            ' The WHERE 1=2 condition is never true, so the query returns no rows and only checks
            ' that the table name resolves. The name is put into the SQL text as is, so it must be
            ' a bare table name.
            Dim query As String = "SELECT 1 FROM " + tableName + " WHERE 1=2"
            ' The command is enlisted in tranObj because OleDb refuses to run a command on a
            ' connection with a pending local transaction unless that command carries the
            ' transaction. Without it, Fill would throw, the probe would return False, and delete
            ' would skip every table.
            Dim command As OleDbCommand = New OleDbCommand(query, cn, tranObj)
            Dim adapter As OleDbDataAdapter = New OleDbDataAdapter(command)
            Dim objData As DataSet = New DataSet
            ' Fill throws here if the table does not exist, which sends control to the Catch
            ' below.
            adapter.Fill(objData)
            objData.Dispose()
            adapter.Dispose()
            Return True
        Catch ex As Exception
            ' Swallowing the exception is what lets delete treat a failed probe as "nothing to
            ' drop" instead of aborting the whole transaction.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Drops every RALLEREL table and then removes the RALLEREL parameters. The caller must pass conSchool
    ''' together with the transaction it opened on it. Tables run from entry and detail tables down
    ''' to master tables. Where one table refers to another, the referring table must be dropped
    ''' first, or DROP fails and the whole transaction is rolled back. Add new tables with that
    ''' order in mind.
    ''' </summary>
    Private Sub delete(ByVal conSchool As OleDbConnection, tranObj As OleDbTransaction)
        Dim sql As String
        ' One sql/cmd pair is reused for every DROP. Each step follows the same pattern: probe,
        ' then DROP only if the probe succeeded, so a table that is already gone is skipped rather
        ' than throwing and rolling back the drops done so far.
        Dim cmd As New OleDbCommand
        ' Each "Det" table is dropped just before the table whose name it extends, for example
        ' USATrialRankListDet then USATrialRankList. The rank-list pairs come first of all.
        If isTableExists("USATrialRankListDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATrialRankListDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATrialRankList", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATrialRankList"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If


        ' Same pairing for the periodic rank list: detail table, then header table.
        If isTableExists("USAPeriodicRankListDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAPeriodicRankListDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAPeriodicRankList", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAPeriodicRankList"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If


        If isTableExists("USATermRankListDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATermRankListDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATermRankList", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATermRankList"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If


        ' The course promotion and course final tables are dropped one after another with no
        ' pairing between them.
        If isTableExists("USACoursePromotionSetting", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACoursePromotionSetting"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseFinalAssessment", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseFinalAssessment"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseFinalTerm", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseFinalTerm"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseFinalOverAll", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseFinalOverAll"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' USAPeriodicAssessmentFinalMarkDet, then USAPeriodicAssessmentFinalMark, then
        ' USAPeriodicAssessmentFinal, following the name chain from longest to shortest.
        If isTableExists("USAPeriodicAssessmentFinalMarkDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAPeriodicAssessmentFinalMarkDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If


        If isTableExists("USAPeriodicAssessmentFinalMark", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAPeriodicAssessmentFinalMark"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAPeriodicAssessmentFinal", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAPeriodicAssessmentFinal"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' The sub-subject trial group drops both Det tables and the EntryBy table before
        ' USASubSubjectTrialMarkEntry itself.
        If isTableExists("USASubSubjectToolMarkEntryDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USASubSubjectToolMarkEntryDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USASubSubjectTrialMarkEntryDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USASubSubjectTrialMarkEntryDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USASubSubjectTrialEntryBy", conSchool, tranObj) = True Then
            sql = "DROP TABLE USASubSubjectTrialEntryBy"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USASubSubjectTrialMarkEntry", conSchool, tranObj) = True Then
            sql = "DROP TABLE USASubSubjectTrialMarkEntry"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' The subject-level mark detail tables are dropped before USATrialEntryBy and
        ' USATrialMarkEntry, mirroring the sub-subject group just above.
        If isTableExists("USACriteriaMarkEntryDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACriteriaMarkEntryDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAToolMarkEntryDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAToolMarkEntryDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATrialMarkEntryDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATrialMarkEntryDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATrialEntryBy", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATrialEntryBy"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATrialMarkEntry", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATrialMarkEntry"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' Remarks entry detail comes before its header, and attendance detail is dropped here,
        ' long before USAAttendanceMaster near the end.
        If isTableExists("USATrialRemarksEntryDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATrialRemarksEntryDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATrialRemarksEntry", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATrialRemarksEntry"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAAttendanceDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAAttendanceDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' The user-power tables run from the three USAUserPowerFinal* children to
        ' USAUserPowerFinal, then USAUserPowerSubSubject to USAUserPower.
        If isTableExists("USAUserPowerFinalTool", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAUserPowerFinalTool"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAUserPowerFinalOption", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAUserPowerFinalOption"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAUserPowerFinalSubSubject", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAUserPowerFinalSubSubject"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAUserPowerFinal", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAUserPowerFinal"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAUserPowerSubSubject", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAUserPowerSubSubject"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAUserPower", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAUserPower"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' USAUploadMark and USATabulationMethod are standalone steps here. They sit after the
        ' entry tables and before the course setting tables.
        If isTableExists("USAUploadMark", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAUploadMark"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATabulationMethod", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATabulationMethod"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' Course setting and periodic assessment tables follow: each Det before its header, and
        ' USACoursePeriodicAssessment before USAPeriodicAssessment.
        If isTableExists("USACourseFinalSettingDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseFinalSettingDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACourseFinalSetting", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseFinalSetting"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACoursePeriodicAssessmentDet", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACoursePeriodicAssessmentDet"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACoursePeriodicAssessment", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACoursePeriodicAssessment"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAPeriodicAssessment", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAPeriodicAssessment"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' Trial and tool tables for sub-subjects and subjects are dropped before
        ' USACourseSubjectTrial, USACourseSubjectAssessment and USACourseSubject.
        ' USAStudentOptions is placed between them, before USACourseSubjectTrial.
        If isTableExists("USACourseSubSubjectTrialTool", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseSubSubjectTrialTool"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACourseSubSubjectTrial", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseSubSubjectTrial"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACourseSubjectToolCriteria", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseSubjectToolCriteria"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseSubjectTrialTool", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseSubjectTrialTool"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAStudentOptions", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAStudentOptions"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACourseSubjectTrial", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseSubjectTrial"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACourseSubjectAssessment", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseSubjectAssessment"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' USACourseSubject and USACoursePart are the last course-level tables. After them only the
        ' *Master and other lookup tables remain.
        If isTableExists("USACourseSubject", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACourseSubject"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACoursePart", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACoursePart"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' Master and lookup tables come last, because everything dropped above is removed by the
        ' time they are reached.
        If isTableExists("USAAttendanceMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAAttendanceMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATrialMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATrialMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAAssessmentMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAAssessmentMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USACriteriaMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USACriteriaMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAGradeMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAGradeMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USAGradeTypeMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAGradeTypeMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USAPartMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAPartMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' USARemarks is dropped before USARemarksCategory, keeping the same
        ' referring-before-referred order.
        If isTableExists("USARemarks", conSchool, tranObj) = True Then
            sql = "DROP TABLE USARemarks"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USARemarksCategory", conSchool, tranObj) = True Then
            sql = "DROP TABLE USARemarksCategory"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USASubjectMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USASubjectMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USATermMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USATermMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        If isTableExists("USAToolMaster", conSchool, tranObj) = True Then
            sql = "DROP TABLE USAToolMaster"
            cmd = New OleDbCommand(sql, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If
        ' Parameters are removed only once every DROP has run; if any DROP throws, control leaves
        ' delete before this point and no parameter is touched. These calls use conReg and pass
        ' Nothing instead of tranObj, so they are not enlisted in the transaction begun on
        ' conSchool. An exception here still propagates to the caller, which then rolls back the
        ' table drops.
        mdlDatabase.deleteParams("USA_SCHO_PROMOTION_MINPER", conReg, Nothing)
        mdlDatabase.deleteParams("USA_COSCHO_PROMOTION_MINPER", conReg, Nothing)
        mdlDatabase.deleteParams("USA_USER_POWER_SUBJECTS", conReg, Nothing)
        mdlDatabase.deleteParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        mdlDatabase.deleteParams("USA_ADDRESS1", conReg, Nothing)
        mdlDatabase.deleteParams("USA_ADDRESS2", conReg, Nothing)
        mdlDatabase.deleteParams("USA_ADDRESS3", conReg, Nothing)
        mdlDatabase.deleteParams("USA_ADDRESS4", conReg, Nothing)
        mdlDatabase.deleteParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing)
        mdlDatabase.deleteParams("USA_TERMINAL_PROMOTION_MINPER", conReg, Nothing)
        ' The remaining names do not all carry the USA_ prefix; each is passed to deleteParams
        ' exactly as written.
        mdlDatabase.deleteParams("SHOW_DATE_REPORTCARD", conReg, Nothing)
        mdlDatabase.deleteParams("UASASSESSMENTCONVERTIONMARK", conReg, Nothing)
        mdlDatabase.deleteParams("SHOW_REMARKS", conReg, Nothing)
        mdlDatabase.deleteParams("USA_Datewise_Locking", conReg, Nothing)
        mdlDatabase.deleteParams("1819_Special_Patch", conReg, Nothing)
        mdlDatabase.deleteParams("1819_Restore", conReg, Nothing)
    End Sub
    ''' <summary>
    ''' On load the form sets its title and icon, closes and hides frmSystemAdminLogin, and puts
    ''' focus on the first button of the Enter-key chain. Any failure is reported through errorTrap
    ''' and the form still opens.
    ''' </summary>
    Private Sub frmRALLERELProgrammerMenu_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            showTitleIcon(Me)
            ' frmSystemAdminLogin here is the default form instance, so this closes the login form
            ' shared with the rest of the program.
            frmSystemAdminLogin.Close()
            frmSystemAdminLogin.Visible = False
            btnDeleteTrasaction.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmDeleteTransaction modally. ShowDialog does not return until that dialog closes, so
    ''' the menu is blocked meanwhile. Errors are reported through errorTrap rather than thrown.
    ''' </summary>
    Private Sub btnDeleteTrasaction_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteTrasaction.Click
        Try
            frmDeleteTransaction.ShowDialog()
            frmDeleteTransaction.BringToFront()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same modal pattern for frmDeleteSettings.
    ''' </summary>
    Private Sub btnSettings_Click(sender As System.Object, e As System.EventArgs) Handles btnSettings.Click
        Try
            frmDeleteSettings.ShowDialog()
            frmDeleteSettings.BringToFront()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same modal pattern for frmDeleteSubjects.
    ''' </summary>
    Private Sub btnDeleteSubjects_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteSubjects.Click
        Try
            frmDeleteSubjects.ShowDialog()
            frmDeleteSubjects.BringToFront()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Enter moves focus along the chain btnDeleteTrasaction, btnSettings,
    ''' btnDeleteSubjects, btnDeleteTables. The chain ends at btnDeleteTables because it has no
    ''' KeyDown handler, and btnMarkEntry is not part of it.
    ''' </summary>
    Private Sub btnDeleteTrasaction_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles btnDeleteTrasaction.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSettings.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Second link of the Enter chain: from btnSettings to btnDeleteSubjects.
    ''' </summary>
    Private Sub btnSettings_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles btnSettings.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnDeleteSubjects.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Last link: from btnDeleteSubjects to btnDeleteTables.
    ''' </summary>
    Private Sub btnDeleteSubjects_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles btnDeleteSubjects.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnDeleteTables.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs the full table wipe as one unit of work. The ok flag tracks whether a transaction is
    ''' open and not yet committed, so the Catch rolls back only in that window.
    ''' </summary>
    Private Sub btnDeleteTables_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteTables.Click
        Dim tranObj As OleDbTransaction = Nothing
        ' ok starts False, so a failure before BeginTransaction (for example in uMsgBoxDelete)
        ' never calls Rollback on a Nothing transaction.
        Dim ok As Boolean = False
        Try
            ' Only a True result starts the wipe. Any other result leaves the database and the
            ' cursor unchanged.
            If uMsgBoxDelete(cnstFormCaption, "all Tables from RALLEREL") = True Then
                Me.Cursor = Cursors.WaitCursor
                ' BeginTransaction throws if conSchool is not open. Because ok is still False at
                ' that point, the Catch only resets the cursor and reports the error.
                tranObj = conSchool.BeginTransaction
                ' ok is raised only after the transaction exists, which is the precondition for
                ' the Rollback in the Catch.
                ok = True
                ' delete receives the same connection and transaction, so every probe and DROP
                ' runs inside it.
                delete(conSchool, tranObj)
                ' A commit here makes the drops permanent. After it, rolling back is no longer
                ' valid.
                tranObj.Commit()
                uMsgI("Deleted Successfully")
                ' ok is cleared right after the message so a later failure in this block cannot
                ' roll back a committed transaction.
                ok = False
                Me.Cursor = Cursors.Default

            End If
        Catch ex As Exception
            ' Rolls back only when a transaction was begun and not committed, as tracked by ok. A
            ' throwing DROP, probe or deleteParams call in delete all arrive here.
            If ok = True Then
                tranObj.Rollback()
            End If
            ' The cursor is reset on both the success and the failure path, so it never stays on
            ' WaitCursor after an error.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmDeleteMarkEntry modally, with the same error reporting as the other buttons. This
    ''' button has no place in the Enter-key focus chain.
    ''' </summary>
    Private Sub btnMarkEntry_Click(sender As Object, e As EventArgs) Handles btnMarkEntry.Click
        Try

            frmDeleteMarkEntry.ShowDialog()
            frmDeleteMarkEntry.BringToFront()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
