Imports System.Data.OleDb
''' <summary>
''' Datewise sub subject locking (frmMarkEntryControlSystem's "Datewise Sub Subject Locking"
''' opens it): locks the mark entry of a division's sub subjects
''' of an assessment from a date, as USAUserPowerFinalSubSubject rows (Finalised 'Y', LockDate)
''' under the USAUserPowerFinal row of the subject, division and assessment; Unlock removes them.
''' </summary>
Public Class frmDatewiseSubSubjectLocking

    ''' <summary>
    ''' Marks sub subjects of a course as locked for one division from a chosen date, and removes
    ''' those marks again. Loading fills the course list, and choosing a course refills the
    ''' divisions. Any course or division change rebuilds, through refreshLists, the checked list of
    ''' sub subjects and the grid of the division's current locks. Lock and Unlock both run
    ''' saveLocks, which writes every ticked item in one transaction and then refreshes both lists.
    ''' Reads go through getRows, work inside the transaction goes through scalar, and selId turns
    ''' each combo's selection into an id.
    ''' </summary>
    Private Sub frmDatewiseSubSubjectLocking_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            showTitleIcon(Me)
            dtpDate.Value = getServerDate()
            ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged, cboDivision.SelectedIndexChanged
        Try
            ' This handler is shared with cboDivision, so only a course change refills the
            ' divisions, while both changes rebuild the lists.
            If sender Is cboCourse Then
                cboDivision.DataSource = Nothing
                ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & selId(cboCourse), cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "")
            End If
            refreshLists()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>The course's sub subjects per assessment, and the grid of the division's locks.</summary>
    Private Sub refreshLists()
        ' The list depends on the course alone, so it shows every sub subject of the course across
        ' all its assessments, whatever division is chosen.
        Dim dt As DataTable = getRows("SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId, USATermMaster.TermName, USATrialMaster.TrialName, USASubjectMaster.SubjectName FROM (((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) INNER JOIN USASubjectMaster ON USACourseSubSubjectTrial.SubjectId = USASubjectMaster.SubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN USATermMaster ON USACourseSubjectTrial.TermId = USATermMaster.TermId) INNER JOIN USATrialMaster ON USACourseSubjectTrial.TrialId = USATrialMaster.TrialId WHERE USACoursePart.CourseId=?", selId(cboCourse))
        ' This expression column builds each item's text, for example "Term 1 - Unit Test -
        ' Grammar" from a term, trial and subject name.
        dt.Columns.Add("SubSubject", GetType(String), "TermName + ' - ' + TrialName + ' - ' + SubjectName")
        chkLstSubSubjects.DataSource = dt
        chkLstSubSubjects.DisplayMember = "SubSubject"
        ' saveLocks reads CourseSubjectId, CourseSubjectTrialId and SubjectId from these rows, so
        ' the query must keep those columns.
        chkLstSubSubjects.ValueMember = "CourseSubSubjectTrialId"
        ' Only locks still marked 'Y' in the chosen division are listed. The Assessment column
        ' shows the raw CourseSubjectTrialId.
        dgvLocked.DataSource = getRows("SELECT USAUserPowerFinalSubSubject.FinalSubSubjectId, USASubjectMaster.SubjectName AS SubSubject, USAUserPowerFinal.CourseSubjectTrialId AS Assessment, USAUserPowerFinalSubSubject.LockDate FROM (USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId) INNER JOIN USASubjectMaster ON USAUserPowerFinalSubSubject.SubSubjectId = USASubjectMaster.SubjectId WHERE USAUserPowerFinal.DivisionId=? AND USAUserPowerFinalSubSubject.Finalised='Y'", selId(cboDivision))
        If dgvLocked.Columns.Contains("FinalSubSubjectId") Then dgvLocked.Columns("FinalSubSubjectId").Visible = False
    End Sub

    Private Function getRows(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim cmd As New OleDbCommand(sql, conSchool)
        For Each v As Object In values
            ' OLE DB binds ? markers by position, so values must come in marker order, and the
            ' generated names only need to differ. CLng makes every value a Long, so only numeric
            ' ids can be passed here.
            cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, CLng(v))
        Next
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    Private Function scalar(ByVal sql As String, ByVal tranObj As OleDbTransaction, ByVal ParamArray values() As Object) As Object
        ' The command carries the caller's transaction, and values pass unchanged, so a Date stays
        ' a date. It also runs INSERT and DELETE statements, whose result is ignored.
        Dim cmd As New OleDbCommand(sql, conSchool, tranObj)
        For Each v As Object In values
            cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
        Next
        Return cmd.ExecuteScalar()
    End Function

    ''' <summary>Locks (from dtpDate) or, with lock False, unlocks the ticked sub subjects.</summary>
    Private Sub saveLocks(ByVal lock As Boolean)
        ' Both checks run before the transaction opens, so a missing choice changes nothing.
        If selId(cboDivision) <= 0 Then
            uMsgE("Select Division") : cboDivision.Focus() : Exit Sub
        ElseIf chkLstSubSubjects.CheckedItems.Count = 0 Then
            uMsgE("Select Sub Subjects") : chkLstSubSubjects.Focus() : Exit Sub
        End If
        Dim divisionId As Long = selId(cboDivision)
        ' Every ticked item shares this one transaction, so a failure on any item rolls back the
        ' changes made for all the others.
        Dim tranObj As OleDbTransaction = conSchool.BeginTransaction
        Try
            For Each item As DataRowView In chkLstSubSubjects.CheckedItems
                Dim finalId As Object = scalar("SELECT FinalId FROM USAUserPowerFinal WHERE CourseSubjectId=? AND DivisionId=? AND CourseSubjectTrialId=?", tranObj, CLng(item("CourseSubjectId")), divisionId, CLng(item("CourseSubjectTrialId")))
                ' When locking a subject that has no permission row for this division, one is
                ' created with Finalised 'N', so only the sub subject is finalised.
                If lock AndAlso finalId Is Nothing Then
                    finalId = getNewId("FinalId", "USAUserPowerFinal", conSchool, tranObj)
                    scalar("INSERT INTO USAUserPowerFinal (FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised) VALUES (?, ?, ?, ?, 'N')", tranObj, CLng(finalId), CLng(item("CourseSubjectId")), divisionId, CLng(item("CourseSubjectTrialId")))
                End If
                ' When unlocking and no permission row exists, there is nothing to remove, so the
                ' item is skipped.
                If finalId Is Nothing Then Continue For
                ' Deleting first means a re-lock replaces the old row and date instead of adding a
                ' second one. For an unlock, this delete is the whole change.
                scalar("DELETE FROM USAUserPowerFinalSubSubject WHERE FinalId=? AND SubSubjectId=?", tranObj, CLng(finalId), CLng(item("SubjectId")))
                If lock Then
                    ' Only the date part of dtpDate is stored, so the time of day is dropped.
                    scalar("INSERT INTO USAUserPowerFinalSubSubject (FinalSubSubjectId, FinalId, SubSubjectId, Finalised, LockDate) VALUES (?, ?, ?, 'Y', ?)", tranObj, getNewId("FinalSubSubjectId", "USAUserPowerFinalSubSubject", conSchool, tranObj), CLng(finalId), CLng(item("SubjectId")), dtpDate.Value.Date)
                End If
            Next
            tranObj.Commit()
            uMsgI(If(lock, "Successfully Locked", "Successfully Unlocked"))
        Catch ex As Exception
            tranObj.Rollback()
            errorTrap(ex.Message, "Item")
        End Try
        ' This runs after a commit or a rollback alike, so both lists show what is actually
        ' stored.
        refreshLists()
    End Sub

    Private Sub btnLock_Click(sender As Object, e As EventArgs) Handles btnLock.Click
        saveLocks(True)
    End Sub

    Private Sub btnUnlock_Click(sender As Object, e As EventArgs) Handles btnUnlock.Click
        saveLocks(False)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>The id a list shows, 0 while it is empty or being filled.</summary>
    Private Function selId(ByVal cbo As ComboBox) As Long
        ' While a combo is being bound, SelectedValue can be the DataRowView itself. Returning 0
        ' then keeps CLng from failing, and it also makes the division check in saveLocks reject
        ' the choice.
        If cbo.SelectedValue Is Nothing OrElse TypeOf cbo.SelectedValue Is DataRowView Then Return 0
        Return CLng(cbo.SelectedValue)
    End Function
End Class
