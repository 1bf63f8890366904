' Handles the patch form's events: loading, running the database patch, restoring settings and
' revealing the restore button through a key combination. A run starts with initialPatch, then
' applies the version steps in a fixed order, and reports success only when no step has written to
' RtbMessage. Restore and the reset checkbox exist only for one academic year, and are gated by
' Params rows in conReg. Those rows act as one-time flags: a missing row or the text "False" means
' the action is still pending. Restore asks for confirmation, then runs its three steps in a
' single conSchool transaction and marks its flag "True".
Imports System.Data.OleDb

Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds an AppObjects row only when no row with this ObjectId exists, so repeated patch runs
    ''' never duplicate an object. The existence check reads through conReg, but the insert runs on
    ''' the supplied con.
    ''' </summary>
    Private Sub addAppObjects(ByVal ObjectId As Long, ByVal ObjectCaption As String, ByVal ObjectName As String, _
                              ByVal ObjectType As Integer, ByVal AppName As String, _
                           ByVal SortOrder As Long, ByVal con As OleDbConnection, Optional ByVal ParentId As Long = 0)
        Dim dtTemp As New DataTable
        Dim strQuery As String
        ' ObjectId is numeric and concatenated without quotes. Calling twice with ObjectId 5 finds
        ' the row the second time and skips the insert.
        strQuery = "SELECT ObjectId FROM AppObjects WHERE ObjectId=" & ObjectId
        dtTemp = getDataTable(strQuery, conReg, Nothing)
        If dtTemp.Rows.Count = 0 Then
            ' The default ParentId of 0 means no parent, so the literal NULL is written. For
            ' example, ParentId 7 stores 7 instead.
            If ParentId = 0 Then
                strQuery = "INSERT INTO AppObjects " & _
                                "(ObjectId,ObjectCaption,ObjectName ,ObjectType,AppName,ParentId,SortOrder) " & _
                            "VALUES(" & _
                                strCSV(ObjectId, strSQL(ObjectCaption), strSQL(ObjectName), ObjectType, strSQL(AppName), _
                                "NULL", SortOrder) & ")"
            Else
                strQuery = "INSERT INTO AppObjects " & _
                               "(ObjectId,ObjectCaption,ObjectName ,ObjectType,AppName,ParentId,SortOrder) " & _
                           "VALUES(" & _
                               strCSV(ObjectId, strSQL(ObjectCaption), strSQL(ObjectName), ObjectType, strSQL(AppName), _
                               ParentId, SortOrder) & ")"
            End If
            ' cmd is a shared command object, so its connection is reassigned on each call before
            ' executing.
            cmd.CommandText = strQuery
            cmd.Connection = con
            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Starts with the restore button and reset checkbox hidden, clears the message box and focuses
    ''' Patch. Any exception is swallowed so the form still opens.
    ''' </summary>
    Private Sub frmPatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim dtTemp As New DataTable
            btnRestore.Visible = False
            ChkResetMrkEntry.Visible = False
            showTitleIcon(Me)
            RtbMessage.Text = ""
            btnPatch.Select()
            ' The reset checkbox is considered only for this academic year.
            If gAcademicYearDesc = "2018-2019" Then
                strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Special_Patch""))"
                dtTemp = New DataTable
                dtTemp = getDataTable(strQry, conReg, Nothing)
                ' The checkbox appears when the special-patch key is missing, or when it is
                ' present with the value "False". Any other stored value leaves it hidden.
                If dtTemp.Rows.Count > 0 Then
                    strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Special_Patch"") AND ((Params.SValue)=""False""))"
                    dtTemp = New DataTable
                    dtTemp = getDataTable(strQry, conReg, Nothing)
                    If dtTemp.Rows.Count > 0 Then
                        ChkResetMrkEntry.Visible = True
                    End If
                Else
                    ChkResetMrkEntry.Visible = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the full patch sequence with a wait cursor and hides the restore button first.
    ''' </summary>
    Private Sub btnPatch_Click() Handles btnPatch.Click
        Me.Cursor = Cursors.WaitCursor
        btnRestore.Visible = False
        ' VersionStatus is reset before initialPatch. If initialPatch leaves it at 1, none of the
        ' version steps run and only the cursor is restored.
        VersionStatus = 0
        initialPatch()
        If VersionStatus <> 1 Then
            ' The steps run oldest first, and each later step may rely on changes made by the
            ' earlier ones. Keep any new step in version order.
            version_1_0_5()
            version_1_0_10()
            version_1_0_11()
            version_1_0_13()
            ' updateVersion is placed between the 1.0.13 and 1.0.21 steps rather than at the end,
            ' so later steps run after it.
            updateVersion()
            version_1_0_21()
            version_1_0_30()
            version_1_0_40()
            version_1_0_45()
            version_1_0_51()
            version_1_0_57()
            version_1_0_63()
            version_1_0_72()
            version_1_0_87()
            version_1_0_88()
            version_1_0_95()
            version_1_1_0_3()
            version_1_1_0_27()
            version_1_1_0_32()
            version_1_1_0_33()
            version_1_1_0_34()
            version_1_1_0_42()
            version_1_1_0_53()
            version_1_1_0_58()
            version_1_1_0_70()
            version_1_1_0_85()
            addApprovedSMSFormats()
            Me.Cursor = Cursors.Default
            ' RtbMessage was cleared on load, so any text in it now can only have been written
            ' during this run and is treated as a problem report.
            If RtbMessage.Text = "" Then
                MsgBox("Patch execution completed Successfully", MsgBoxStyle.Information)
            Else
                MsgBox("Some Problems in Patch execution", MsgBoxStyle.Information)
            End If
            ' After a run, the reset checkbox is hidden regardless of outcome.
            ChkResetMrkEntry.Visible = False
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Restores the assessment master and settings once, under confirmation, then records that the
    ''' restore was done.
    ''' </summary>
    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim tran As OleDbTransaction = Nothing
        Dim blnBeginTran As Boolean = False
        Try
            Me.Cursor = Cursors.WaitCursor
            If gAcademicYearDesc = "2018-2019" Then
                ' Ensures the restore flag row exists before it is tested. A new row starts with
                ' "False".
                parameterNewEntry("1819_Restore", "False", "", "P", "USA", conReg)
                strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Restore"") AND ((Params.SValue)=""False""))"
                dt = New DataTable
                dt = getDataTable(strQry, conReg, Nothing)
                ' Proceeds only while the flag is still "False". Once set to "True", this method
                ' does nothing except hide the button.
                If dt.Rows.Count > 0 Then
                    If MessageBox.Show("Assessment Master and all Settings will be Restored." & vbCrLf & "Do you want to continue ?", cnstFormCaption2, _
                                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' DeleteSettings, Restore and DropTables share one transaction on
                        ' conSchool. A failure in any of them reaches the Catch block, which rolls
                        ' back all three.
                        tran = conSchool.BeginTransaction
                        blnBeginTran = True
                        DeleteSettings(tran)
                        Restore(tran)
                        DropTables(tran)
                        tran.Commit()
                        uMsgI("Restored successfully")
                        ' Marks the restore as done, which blocks a second restore here and stops
                        ' KeyDown from offering the button again.
                        strQry = "UPDATE Params Set Params.SValue = ""True"" WHERE (((Params.SKey)=""1819_Restore""))"
                        cmd = New OleDbCommand(strQry, conReg, tran)
                        cmd.ExecuteNonQuery()
                        blnBeginTran = False
                        btnPatch.Select()
                    End If
                End If
            End If
            btnRestore.Visible = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' blnBeginTran is True only between BeginTransaction and the end of the flag update.
            ' Rollback is therefore attempted only while the transaction is open.
            If blnBeginTran = True Then
                tran.Rollback()
            End If
            btnRestore.Visible = False
            uMsgE("Can't Restore; Mark/Remarks Entry Exists")
        End Try
    End Sub

    ''' <summary>
    ''' Lets a programmer reveal or hide the restore button by key. The behaviour depends on the two
    ''' Params flags for the same academic year.
    ''' </summary>
    Private Sub frmPatch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If gAcademicYearDesc = "2018-2019" Then
                strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Special_Patch""))"
                dt = New DataTable
                dt = getDataTable(strQry, conReg, Nothing)
                If dt.Rows.Count > 0 Then
                    strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Special_Patch"") AND ((Params.SValue)=""False""))"
                    dt = New DataTable
                    dt = getDataTable(strQry, conReg, Nothing)
                    ' While the special patch is still pending, Escape closes the admin login form
                    ' and hides the restore button.
                    If dt.Rows.Count > 0 AndAlso gIsProgrammer Then
                        Select Case e.KeyData
                            Case Keys.Escape
                                frmSystemAdminLogin.Close()
                                btnRestore.Visible = False
                        End Select
                    End If
                    strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Restore""))"
                    dt = New DataTable
                    dt = getDataTable(strQry, conReg, Nothing)
                    If dt.Rows.Count > 0 Then
                        strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Restore"") AND ((Params.SValue)=""False""))"
                        dt = New DataTable
                        dt = getDataTable(strQry, conReg, Nothing)
                        If dt.Rows.Count > 0 AndAlso gIsProgrammer Then
                            Select Case e.KeyData
                                ' KeyData holds the key together with its modifiers, so this case
                                ' matches only Ctrl+Shift+F2 pressed together.
                                Case (Keys.Control Or Keys.Shift Or Keys.F2)
                                    frmSystemAdminLogin.FromForm = cnstFormCaption2
                                    frmSystemAdminLogin.generatePwd = "turbo"
                                    frmSystemAdminLogin.ShowDialog()
                                    frmSystemAdminLogin.BringToFront()
                                    ' The restore button is shown only when the login dialog
                                    ' reports pwdValid as 1.
                                    If frmSystemAdminLogin.pwdValid = 1 Then
                                        btnRestore.Visible = True
                                        btnRestore.Select()
                                    End If
                                Case Keys.Escape
                                    frmSystemAdminLogin.Close()
                                    btnRestore.Visible = False
                            End Select
                        End If
                    ElseIf gIsProgrammer Then
                        Select Case e.KeyData
                            Case (Keys.Control Or Keys.Shift Or Keys.F2)
                                frmSystemAdminLogin.FromForm = cnstFormCaption2
                                frmSystemAdminLogin.generatePwd = "turbo"
                                frmSystemAdminLogin.ShowDialog()
                                frmSystemAdminLogin.BringToFront()
                                If frmSystemAdminLogin.pwdValid = 1 Then
                                    btnRestore.Visible = True
                                    btnRestore.Select()
                                End If
                            Case Keys.Escape
                                frmSystemAdminLogin.Close()
                                btnRestore.Visible = False
                        End Select
                    End If
                ElseIf gIsProgrammer Then
                    Select Case e.KeyData
                        Case Keys.Escape
                            frmSystemAdminLogin.Close()
                            btnRestore.Visible = False
                    End Select
                End If
            End If
        Catch ex As Exception
            ' Any failure while checking the flags keeps restore unavailable and reports the
            ' error.
            btnRestore.Visible = False
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
