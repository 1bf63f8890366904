Imports System.Data.OleDb
''' <summary>
''' Userwise mark entry allotment (frmMarkEntryControlSystem's "Userwise Allotment" opens it):
''' the subjects of a course a user may enter marks for in a division, kept in USAUserPower as
''' the mark entry, upload and import screens read them.
''' </summary>
Public Class frmUserwiseMarkEntryControlSystem

    Private Sub frmUserwiseMarkEntryControlSystem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            showTitleIcon(Me)
            ' Every user whose UserPowerID is not 1 is listed, sorted ascending by the second
            ' column, the name.
            ucboFillBySort("UserID", "Name", "Users where UserPowerID<>" & 1, cboUser, conReg, False, False, True, False, False, "2", "Asc", "")
            ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
            refreshLists()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all three lists. Only a course change refills the divisions, and it
    ''' clears the old list first so no division from the previous course stays selected. Every
    ''' change then reloads both lists.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged, cboDivision.SelectedIndexChanged, cboUser.SelectedIndexChanged
        Try
            If sender Is cboCourse Then
                cboDivision.DataSource = Nothing
                ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & selId(cboCourse), cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "")
            End If
            refreshLists()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>The course's subjects to tick and the grid of the user's allotted subjects.</summary>
    Private Sub refreshLists()
        ' The subjects come from every part of the chosen course, in SlOrder. With no course
        ' chosen, selId gives 0, so the list comes back empty.
        chkLstSubjects.DataSource = getRows("SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE USACoursePart.CourseId=? ORDER BY USACourseSubject.SlOrder", selId(cboCourse))
        chkLstSubjects.DisplayMember = "SubjectName"
        chkLstSubjects.ValueMember = "CourseSubjectId"
        ' The grid is keyed by user and division only. PowerId is fetched but hidden, so each row
        ' still carries its key.
        dgvAllotted.DataSource = getRows("SELECT USAUserPower.PowerId, USASubjectMaster.SubjectName AS Subject FROM (USAUserPower INNER JOIN USACourseSubject ON USAUserPower.CourseSubjectId = USACourseSubject.CourseSubjectId) INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE USAUserPower.UserId=? AND USAUserPower.DivisionId=?", selId(cboUser), selId(cboDivision))
        If dgvAllotted.Columns.Contains("PowerId") Then dgvAllotted.Columns("PowerId").Visible = False
    End Sub

    Private Function getRows(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim cmd As New OleDbCommand(sql, conSchool)
        For Each v As Object In values
            ' Each value goes through CLng, so a value that cannot become a Long throws before the
            ' query runs.
            cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, CLng(v))
        Next
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    ''' <summary>
    ''' The checks run in order: user, then division, then ticked subjects. The first one that fails
    ''' focuses its control. A missing course shows up as "Select Subjects", because the subject
    ''' list is then empty.
    ''' </summary>
    Private Function isValidAllot() As Boolean
        If selId(cboUser) <= 0 Then
            uMsgE("Select User") : cboUser.Focus() : Return False
        ElseIf selId(cboDivision) <= 0 Then
            uMsgE("Select Division") : cboDivision.Focus() : Return False
        ElseIf chkLstSubjects.CheckedItems.Count = 0 Then
            uMsgE("Select Subjects") : chkLstSubjects.Focus() : Return False
        End If
        Return True
    End Function

    ''' <summary>Allots (or, with allot False, takes back) the ticked subjects.</summary>
    Private Sub saveAllotment(ByVal allot As Boolean)
        If Not isValidAllot() Then Exit Sub
        Dim tranObj As OleDbTransaction = conSchool.BeginTransaction
        Try
            For Each item As DataRowView In chkLstSubjects.CheckedItems
                ' The lookup runs inside the transaction, so it sees rows already inserted earlier
                ' in this loop.
                Dim cmd As New OleDbCommand("SELECT PowerId FROM USAUserPower WHERE UserId=? AND CourseSubjectId=? AND DivisionId=?", conSchool, tranObj)
                cmd.Parameters.AddWithValue("@UserId", selId(cboUser))
                cmd.Parameters.AddWithValue("@CourseSubjectId", CLng(item("CourseSubjectId")))
                cmd.Parameters.AddWithValue("@DivisionId", selId(cboDivision))
                ' ExecuteScalar returns Nothing when no row matches. Allotting inserts only a
                ' missing row, so ticking an allotted subject again adds no duplicate. Deleting
                ' touches only rows that exist.
                Dim powerId As Object = cmd.ExecuteScalar()
                If allot AndAlso powerId Is Nothing Then
                    Dim ht As New Hashtable
                    ' getNewId gets the same transaction as the insert that follows.
                    ht.Add("PowerId", getNewId("PowerId", "USAUserPower", conSchool, tranObj))
                    ht.Add("UserId", selId(cboUser))
                    ht.Add("CourseSubjectId", item("CourseSubjectId"))
                    ht.Add("DivisionId", selId(cboDivision))
                    saveRecords("USAUserPower", ht, "", conSchool, tranObj)
                ElseIf Not allot AndAlso powerId IsNot Nothing Then
                    deleteRecords("USAUserPower", "PowerId=" & CLng(powerId), conSchool, tranObj)
                End If
            Next
            ' All ticked subjects are committed together. One failure rolls back every change from
            ' this click.
            tranObj.Commit()
            uMsgI(If(allot, "Successfully Allotted", "Successfully Deleted"))
        Catch ex As Exception
            tranObj.Rollback()
            errorTrap(ex.Message, "Item")
        End Try
        ' The lists reload after either commit or rollback, so the grid shows what is stored.
        refreshLists()
    End Sub

    Private Sub btnAllot_Click(sender As Object, e As EventArgs) Handles btnAllot.Click
        saveAllotment(True)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        saveAllotment(False)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>The id a list shows, 0 while it is empty or being filled.</summary>
    Private Function selId(ByVal cbo As ComboBox) As Long
        ' While a list is being bound, SelectedValue can still be the row object rather than the
        ' id. Returning 0 then makes the queries match nothing, and isValidAllot rejects the
        ' choice.
        If cbo.SelectedValue Is Nothing OrElse TypeOf cbo.SelectedValue Is DataRowView Then Return 0
        Return CLng(cbo.SelectedValue)
    End Function
End Class
