' Lets an operator allot sub subjects to a user, division by division, for the chosen course, and
' remove those allotments. Picking a user fills the grid with that user's stored
' USAUserPowerSubSubject rows and builds a three-level tree of divisions, subjects and sub
' subjects, with the stored rows pre-checked; picking a course rebuilds only the tree. The Allot,
' Delete and Delete All buttons first validate, then reload the shared saved-row fields
' (dtSavedSubjects, drSavedSubjects, CoursePartID), then do their writes inside one conSchool
' transaction that is committed on success and rolled back when an exception is caught. AllotSave,
' delete and deleteAll keep a row whose marks are uploaded, or whose USAUploadMarkEntryeSSOnline
' entries are still pending when the ESS_ONLINE_SCHOOL_ID parameter is set.
Imports System.Data.OleDb
Public Class frmUserwiseSubSubjectAllotment
    ''' <summary>
    ''' Form caption, passed to uMsgBoxDelete as the title of both delete confirmations.
    ''' </summary>
    Const cnstfrmCaption = "Userwise Sub Subject Allotment"
    ''' <summary>
    ''' Number of blank rows fillGrid adds before it writes the user's allotments, so a short list
    ''' still shows a full-looking grid.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' Column indexes of dgvUserPower. They must keep the same order as the header array in
    ''' initGrid, because every cell read and write uses these numbers.
    ''' </summary>
    Const cxpowerId As Byte = 0
    Const cxDivisionId As Byte = 1
    Const cxDivision As Byte = 2
    Const cxSubjectId As Byte = 3
    Const cxSubjectName As Byte = 4
    Const cxSubSubjectid As Byte = 5
    Const cxSubSubjectName As Byte = 6
    ''' <summary>
    ''' Part of the chosen course whose PartId is 1, set by getCoursePartId. A value of 0 means the
    ''' course has no such part, and the tree is then left empty.
    ''' </summary>
    Dim CoursePartID As Integer
    ''' <summary>
    ''' Every stored sub subject allotment for all users, with its CoursePartId. It is reloaded by
    ''' TreeStructure and by each button before use, and callers narrow it with Select.
    ''' </summary>
    Dim dtSavedSubjects As New DataTable
    Dim dt As New DataTable
    ''' <summary>
    ''' Key of the last USAUserPowerSubSubject row that AllotSave or deleteAll worked on.
    ''' </summary>
    Dim UserPowerSubSubjectId As Integer
    ''' <summary>
    ''' Subjects of the course part that have sub subjects. isValidSave and isValidDelete refuse to
    ''' go on while this has no rows.
    ''' </summary>
    Dim dtParent As New DataTable
    ''' <summary>
    ''' Sub subjects of the dtParent subjects, one row per SubjectId and CourseSubjectId pair.
    ''' </summary>
    Dim dtChild As New DataTable
    Dim dtLeaf As New DataTable
    ''' <summary>
    ''' Divisions of the chosen course; each becomes a top-level tree node.
    ''' </summary>
    Dim dtGrandParent As New DataTable
    ''' <summary>
    ''' Tree picks that passed isValidAllot. The field is reset on each validation, and AllotSave
    ''' inserts or updates one record per row.
    ''' </summary>
    Dim dtSaved As New DataTable
    Dim dtcheck As DataTable
    ''' <summary>
    ''' Saved rows narrowed for the current task: per division inside TreeStructure, by part and
    ''' user in the Allot and Delete handlers, and by user in deleteAll. AllotSave and delete read
    ''' it, so it must be set just before they run.
    ''' </summary>
    Dim drSavedSubjects As DataRow()
    ''' <summary>
    ''' Division node currently being filled by TreeStructure.
    ''' </summary>
    Dim GrantParent As TreeNode

    ''' <summary>
    ''' Set to 1 by AllotSave once it has written at least one row. btnAllot_Click shows its success
    ''' message and rebuilds the tree only in that case.
    ''' </summary>
    Dim status As Integer = 0
    Dim flag As Integer = 0
    ''' <summary>
    ''' Value of the ESS_ONLINE_SCHOOL_ID parameter. When it is empty, the
    ''' USAUploadMarkEntryeSSOnline checks are skipped and the two note labels are hidden.
    ''' </summary>
    Dim strEssOnlineSchoolId As String = ""

#Region "Private Methods"
    Private Sub init()
        Call showTitleIcon(Me)
        Call initForm()
    End Sub


    ''' <summary>
    ''' Builds the grid, then refreshForm rebuilds it again and reloads the combos. Focus ends on
    ''' the user combo.
    ''' </summary>
    Private Sub initForm()
        Call initGrid()
        Call refreshForm()
        cboUser.Select()
    End Sub
    ''' <summary>
    ''' Returns the form to its starting state: combos refilled, tree and checklist emptied, grid
    ''' rebuilt. The parameter is read again here, so a change to it takes effect on Refresh without
    ''' reopening the form.
    ''' </summary>
    Private Sub refreshForm()
        Call initCombo()
        chkLstSubjects.DataSource = Nothing
        tvAvoidStructure.Nodes.Clear()
        Call initGrid()
        cboUser.Select()
        strEssOnlineSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg)
        If strEssOnlineSchoolId = "" Then
            lblNote1.Visible = False
            lblNote2.Visible = False
        Else
            lblNote1.Visible = True
            lblNote2.Visible = True
        End If
    End Sub

    Private Sub initCombo()
        Call fillUser()
        Call fillCourse()
    End Sub

    Private Sub fillUser()
        cboUser.DataSource = Nothing
        ' Fills the user combo from Users, leaving out every user whose UserPowerID is 1. UserID
        ' is the value and Name is the text.
        Call ucboFillBySort("UserID", "Name", "Users where UserPowerID<>" & 1, cboUser, conReg, False, False, True, False, False, "2", "Asc", "")
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ' Fills the course combo from Courses, with CourseID as the value and Description as the
        ' text, passing CourseOrder to the helper.
        Call ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
    End Sub

    ''' <summary>
    ''' Looks up the CoursePartId that links the selected course to the part with PartId 1. The
    ''' result is stored in CoursePartID, or 0 when no row matches.
    ''' </summary>
    Private Sub getCoursePartId()
        Dim Sql As String
        Dim command As New OleDbCommand
        CoursePartID = 0
        Sql = "SELECT CoursePartId, PartName FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId
                WHERE CourseID=?" & _
                " and USAPartMaster.PartId=1"
        command = New OleDbCommand(Sql, conSchool)
        command.Parameters.AddWithValue("@CourseID", cboCourse.SelectedValue)
        ' ExecuteScalar returns Nothing when the query yields no row, so the first call tests
        ' whether a match exists and the second fetches it. For example, a course with no PartId 1
        ' row leaves CoursePartID at 0.
        If command.ExecuteScalar() IsNot Nothing Then
            CoursePartID = command.ExecuteScalar()
        Else
            CoursePartID = 0
        End If
    End Sub

    ''' <summary>
    ''' Recreates the seven grid columns. The id columns hold the keys that validAllotmentGrid reads
    ''' back, and only the sub-subject-id column stays editable.
    ''' </summary>
    Private Sub initGrid()
        dgvUserPower.Columns.Clear()
        Call uDgdfillHeader(dgvUserPower, New String() {"PowerId", "DivisionId", "Division", "SubjectId", "Subject", "SubSubjectId", "Sub Subject"})
        Call uDgdSetColumnWidthAuto(dgvUserPower, New Double() {0, 0, 1.2, 0, 1.5, 0, 2})
        Call udgdColumnAlign(dgvUserPower, DataGridViewContentAlignment.MiddleLeft, New Integer() {cxDivision, cxSubjectName})
        Call udgdColumnNotSortable(dgvUserPower, New Integer() {cxDivision, cxSubjectName, cxSubSubjectName})
        With dgvUserPower
            .Columns(cxDivision).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Rows.Clear()
            ' Shows empty rows before any user is chosen, so the grid doesn't collapse to nothing.
            .Rows.Add(23)
            .Columns(cxpowerId).ReadOnly = True
            .Columns(cxDivisionId).ReadOnly = True
            .Columns(cxSubjectId).ReadOnly = True
            .Columns(cxDivision).ReadOnly = True
            .Columns(cxSubjectName).ReadOnly = True
            .Columns(cxSubSubjectName).ReadOnly = True
        End With
    End Sub

    ''' <summary>
    ''' Loads the chosen user's allotments and writes them into the grid, ordered by course order,
    ''' division order, subject order and then sub subject. Adjacent equal names can then be merged
    ''' visually by dgvUserPower_CellPainting.
    ''' </summary>
    Private Sub fillGrid()
        dt = New DataTable
        ' Both -99999 and Nothing mean no user is chosen; in that case the grid is only reset.
        If cboUser.SelectedValue <> -99999 And cboUser.SelectedValue <> Nothing Then
            Dim sqlstr As String = "SELECT USAUserPowerSubSubject.UserPowerSubSubjectId, USAUserPowerSubSubject.UserId, USAUserPowerSubSubject.CourseSubjectId, USASubjectMaster_1.SubjectName, USAUserPowerSubSubject.SubjectId, USASubjectMaster.SubjectName AS SubSubjectName, USAUserPowerSubSubject.DivisionId, Divisions.Description
                        FROM Courses INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USASubjectMaster AS USASubjectMaster_1 ON USACourseSubject.SubjectId = USASubjectMaster_1.SubjectId) INNER JOIN (Divisions INNER JOIN USAUserPowerSubSubject ON Divisions.DivisionId = USAUserPowerSubSubject.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId) ON USASubjectMaster.SubjectId = USAUserPowerSubSubject.SubjectId) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)
                        WHERE (((USAUserPowerSubSubject.UserId)=" & cboUser.SelectedValue & "))
                        ORDER BY Courses.CourseOrder, Divisions.SlOrder, USACourseSubject.SlOrder, USAUserPowerSubSubject.SubjectId"
            dt = New DataTable
            dt = getDataTable(sqlstr, conSchool)
            With dgvUserPower
                .Rows.Clear()
                .Rows.Add(cnstGridMinRows)
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        ' The grid grows past the padding when needed. For example, with 30 saved
                        ' rows, rows 0 to 24 reuse the blank rows and rows 25 to 29 are added
                        ' here.
                        If i >= .Rows.Count Then
                            .Rows.Add()
                        End If
                        .Rows(i).Cells(cxpowerId).Value = dt.Rows(i)("UserPowerSubSubjectId")
                        .Rows(i).Cells(cxDivisionId).Value = dt.Rows(i)("DivisionId")
                        .Rows(i).Cells(cxDivision).Value = dt.Rows(i)("Description")
                        ' The grid's SubjectId column holds CourseSubjectId, and its SubSubjectId
                        ' column holds the table's SubjectId. validAllotmentGrid depends on this
                        ' mapping.
                        .Rows(i).Cells(cxSubjectId).Value = dt.Rows(i)("CourseSubjectId")
                        .Rows(i).Cells(cxSubjectName).Value = dt.Rows(i)("SubjectName")
                        .Rows(i).Cells(cxSubSubjectid).Value = dt.Rows(i)("SubjectId")
                        .Rows(i).Cells(cxSubSubjectName).Value = dt.Rows(i)("SubSubjectName")
                    Next
                End If
                dt.Dispose()
            End With
        Else
            Call initGrid()
        End If
    End Sub

#Region "Treeview"

    ''' <summary>
    ''' Builds the three data tables for the tree of the chosen course and hands them to
    ''' TreeStructure. When no course is chosen, or the course has no PartId 1 part, the tree is
    ''' only cleared.
    ''' </summary>
    Private Sub fillMenulevel()
        Dim dagr As New OleDbDataAdapter
        Dim sqlstr As String
        Dim Ids As String = ""

        ' Shows the tree and checklist again after the combo handlers hid them.
        uVisibleControls(True, tvAvoidStructure, chkLstSubjects)

        chkLstSubjects.DataSource = Nothing
        ' The tables are renewed on every call, so an empty result leaves no stale divisions or
        ' subjects from the previous course.
        dtGrandParent = New DataTable
        dtParent = New DataTable
        dtChild = New DataTable

        If cboCourse.SelectedValue <> -99999 Then
            Call getCoursePartId()

            If CoursePartID <> 0 Then
                ' Selects the course subjects of this part that have at least one sub subject
                ' trial through the assessment and trial tables, and leaves out subjects whose
                ' SubjectStatus is 'O'.
                sqlstr = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USACourseSubject.SlOrder
                        FROM USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACourseSubject.[CoursePartId])=" & CoursePartID & ") AND ((USACourseSubject.[CourseSubjectId]) In (SELECT USACourseSubjectAssessment.CourseSubjectId
                            FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                            INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId)) AND ((USASubjectMaster.SubjectStatus)<>'O'))
                        ORDER BY USACourseSubject.SlOrder"

                dtParent = getDataTable(sqlstr, conSchool)

                If dtParent.Rows.Count > 0 Then
                    Ids = ""
                    ' Builds a comma list of the subject keys for the IN clause below. For
                    ' example, keys 11, 14 and 20 give "11, 14, 20". The Count check above keeps
                    ' the list from being empty.
                    For i As Integer = 0 To dtParent.Rows.Count - 1
                        If i = 0 Then
                            Ids = dtParent.Rows(i)("CourseSubjectId").ToString
                        Else
                            Ids = Ids & ", " & dtParent.Rows(i)("CourseSubjectId").ToString
                        End If
                    Next

                    ' DISTINCT keeps one row per sub subject and course subject, even when several
                    ' trials use the same sub subject.
                    sqlstr = "SELECT DISTINCT USACourseSubSubjectTrial.SubjectId, USASubjectMaster.SubjectName, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubject.SlOrder
                        FROM USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USASubjectMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON 
                        USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                        WHERE (((USACourseSubSubjectTrial.CourseSubjectId) In (" & Ids & " )))
                        ORDER BY USACourseSubject.SlOrder"

                    dtChild = getDataTable(sqlstr, conSchool)

                    ' Divisions are loaded only when subjects exist; otherwise dtGrandParent stays
                    ' an empty new table.
                    sqlstr = "SELECT Divisions.DivisionID, Divisions.Description FROM Divisions WHERE (((Divisions.CourseID)=" & cboCourse.SelectedValue & ")) ORDER BY Divisions.SlOrder"
                    dtGrandParent = getDataTable(sqlstr, conSchool)
                End If

                ' When dtParent has no rows, dtGrandParent is empty too, so TreeStructure ends
                ' with an empty tree.
                TreeStructure(tvAvoidStructure, dtParent, dtChild, dtGrandParent)
            Else
                tvAvoidStructure.Nodes.Clear()
            End If
        Else
            tvAvoidStructure.Nodes.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Adds one node per division, then under each division the same list of subjects, and under
    ''' each subject its sub subjects. Tags hold DivisionID, CourseSubjectId and SubjectId, which
    ''' the validation and save code read back. Nodes are pre-checked from the user's saved rows for
    ''' that division.
    ''' </summary>
    Private Sub TreeStructure(ByVal treeName As TreeView, ByVal dtpar As DataTable, ByVal dtchi As DataTable, ByVal dtgrand As DataTable)

        treeName.Nodes.Clear()

        Dim dr As TreeNode, dr1 As TreeNode, chdr As TreeNode
        Dim drSaved() As DataRow
        dr = New TreeNode
        dr1 = New TreeNode
        chdr = New TreeNode

        ' Reloads the saved rows from the database, so the pre-checks match what is currently
        ' stored.
        dtSavedSubjects = getSavedSubjects()

        Call getCoursePartId()
        If CoursePartID <> 0 Then
            For PP As Integer = 0 To dtgrand.Rows.Count - 1
                ' Keeps only the saved rows of this division, this course part and the chosen
                ' user.
                drSavedSubjects = dtSavedSubjects.Select("DivisionId= " & dtgrand.Rows(PP)("DivisionID") & " and CoursePartId=" & CoursePartID & " And UserId=" & cboUser.SelectedValue)
                GrantParent = New System.Windows.Forms.TreeNode
                GrantParent.Text = dtgrand.Rows(PP)("Description")
                GrantParent.Tag = dtgrand.Rows(PP)("DivisionID")
                treeName.Nodes.Add(GrantParent)

                For i As Integer = 0 To dtpar.Rows.Count - 1
                    dr = New TreeNode
                    dr.Text = dtpar.Rows(i)("SubjectName")
                    dr.Tag = dtpar.Rows(i)("CourseSubjectId")
                    If drSavedSubjects.Count > 0 Then
                        For ii As Integer = 0 To drSavedSubjects.Count - 1
                            ' A subject is checked when any saved row of this division has its
                            ' CourseSubjectId, and the division is then checked as well.
                            If dtpar.Rows(i)("CourseSubjectId") = drSavedSubjects(ii)("CourseSubjectId") AndAlso GrantParent.Tag = drSavedSubjects(ii)("DivisionId") Then
                                dr.Checked = True
                                GrantParent.Checked = True
                            End If
                        Next
                    End If
                    GrantParent.Nodes.Add(dr)
                    Dim arrChild As DataRow() = dtchi.Select("CourseSubjectId=" & dtpar.Rows(i)("CourseSubjectId"))

                    For j As Integer = 0 To arrChild.Count - 1
                        chdr = New TreeNode
                        chdr.Text = arrChild(j)("SubjectName")
                        chdr.Tag = arrChild(j)("SubjectId")
                        If drSavedSubjects.Count > 0 Then
                            For jj As Integer = 0 To drSavedSubjects.Count - 1
                                ' A sub subject is checked only when the subject, the sub subject
                                ' (compared as text) and the division all match one saved row.
                                If dtpar.Rows(i)("CourseSubjectId") = drSavedSubjects(jj)("CourseSubjectId") AndAlso arrChild(j)("SubjectId").ToString = drSavedSubjects(jj)("SubjectId").ToString AndAlso GrantParent.Tag = drSavedSubjects(jj)("DivisionId") Then
                                    chdr.Checked = True
                                End If
                            Next
                        End If
                        dr.Nodes.Add(chdr)
                    Next
                Next
                ' Expands each division, so its subjects are visible without a click.
                GrantParent.Expand()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks upward from PPnode and unchecks each ancestor that has no checked child left, stopping
    ''' at the first one that still has one. For example, unchecking the last checked sub subject of
    ''' a subject unchecks the subject; if that was the division's only checked subject, the
    ''' division is unchecked too. The handler is detached around the change so that setting Checked
    ''' does not re-enter tvAvoidStructure_AfterCheck.
    ''' </summary>
    Public Sub UncheckParent(ByVal PPnode As TreeNode)
        If PPnode Is Nothing Then Return
        For Each node As TreeNode In PPnode.Nodes
            If node.Checked Then Return
        Next
        RemoveHandler PPnode.TreeView.AfterCheck, AddressOf tvAvoidStructure_AfterCheck
        PPnode.Checked = False
        AddHandler PPnode.TreeView.AfterCheck, AddressOf tvAvoidStructure_AfterCheck
        UncheckParent(PPnode.Parent)
    End Sub

    ''' <summary>
    ''' Sets every descendant to nodeChecked, recursing through each level. These assignments raise
    ''' AfterCheck with Action Unknown, so the handler only syncs their parents and does not cascade
    ''' again.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Dim node As TreeNode
        For Each node In treeNode.Nodes
            node.Checked = nodeChecked
            If node.Nodes.Count > 0 Then CheckAllChildNodes(node, nodeChecked)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Returns the stored allotments of all users, joined to USACourseSubject to add CoursePartId.
    ''' Callers filter the result by user, part or division.
    ''' </summary>
    Private Function getSavedSubjects() As DataTable
        'fetches SavedIetms from UserPowerSubSubject
        Dim dtGetSaved As New DataTable
        getSavedSubjects = getDataTable(" SELECT USAUserPowerSubSubject.*, USACourseSubject.CoursePartId
                    FROM (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) 
                    INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId", conSchool)
    End Function

    ''' <summary>
    ''' Checks in a fixed order: user chosen, course chosen, course has subjects, then a valid tree
    ''' selection. The first failure shows its message, moves focus and returns False.
    ''' </summary>
    Private Function isValidSave() As Boolean

        If cboUser.SelectedValue = -99999 Then
            uMsgE("Select User")
            cboUser.Focus()
            Return False
        ElseIf cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf dtParent.Rows.Count = 0 Then
            uMsgE("No Sub Subject Set for selected Course")
            cboCourse.Focus()
            Return False
        ElseIf validMenuCheck(tvAvoidStructure) Then
            uMsgE("Select Subject or Sub Subject")
            cboCourse.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when the selection is invalid. It is invalid when no division is checked, or
    ''' when a checked division that has subjects has none of them checked. Sub subject nodes are
    ''' not inspected here. For example, division A checked with none of its subjects checked gives
    ''' True.
    ''' </summary>
    Private Function validMenuCheck(ByVal treeName As TreeView) As Boolean
        Dim ValidSelect As Boolean = True
        Dim MenuLevel1Count As Integer = 0
        For PP As Integer = 0 To treeName.Nodes.Count - 1
            Dim ParentTN As New TreeNode
            ParentTN = treeName.Nodes(PP)
            If ParentTN.Checked = True Then
                MenuLevel1Count = MenuLevel1Count + 1

                Dim MenuLevel2Count As Integer = 0

                If ParentTN.Nodes.Count > 0 Then
                    For Z As Integer = 0 To ParentTN.Nodes.Count - 1
                        Dim SubTN As New TreeNode
                        If ParentTN.Nodes(Z).Checked = True Then
                            MenuLevel2Count = MenuLevel2Count + 1
                        End If
                    Next
                    If MenuLevel2Count = 0 Then
                        ValidSelect = False
                        Exit For
                    End If
                End If

            End If
        Next
        If MenuLevel1Count = 0 Then
            ValidSelect = False
        End If

        ' Reverses the internal flag, so that the caller gets True for a bad selection.
        If ValidSelect = True Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Gathers each checked leaf of the tree into dtGetSaved. A checked sub subject gives one row;
    ''' a checked subject without sub subjects gives one row with null sub subject fields. A row
    ''' whose CourseSubjectId and division already appear in USAUserPower blocks the whole save. A
    ''' sub subject that another user already holds in the same division is also refused. Every
    ''' other row is queued in dtSaved for AllotSave.
    ''' </summary>
    Private Function isValidAllot(ByVal tranObj As OleDbTransaction) As Boolean
        'checks the validity of userId and SubSubject(CourseSubjectId,DivisionId)
        Dim ParentTN As New TreeNode
        Dim SubTN As New TreeNode
        Dim SubChildTN As New TreeNode
        Dim Msg As String
        Dim AllotAlreadyMsg As String = ""
        Dim dtGetSaved As New DataTable
        Dim dtExists As DataTable
        Dim dtUserPower As New DataTable
        Dim dtExistsalready As New DataTable
        Dim ExistFlag As Integer = 0

        ' dtSaved is a form field that outlives each click, so its columns and rows are rebuilt
        ' before it is filled again.
        dtSaved.Columns.Clear()
        dtSaved.Columns.Add("CourseSubjectId")
        dtSaved.Columns.Add("SubjectId")
        dtSaved.Columns.Add("DivisionId")
        dtSaved.Rows.Clear()
        dtExistsalready.Columns.Clear()
        dtExistsalready.Columns.Add("SubjectName")
        dtExistsalready.Rows.Clear()

        dtGetSaved.Columns.Add("UserId")
        dtGetSaved.Columns.Add("CourseSubjectId")
        dtGetSaved.Columns.Add("SubName")
        dtGetSaved.Columns.Add("SubSubjectName")
        dtGetSaved.Columns.Add("SubjectId")
        dtGetSaved.Columns.Add("Division")
        dtGetSaved.Columns.Add("DivisionId")
        dtGetSaved.Columns.Add("SubjectStatus")
        dtGetSaved.Rows.Clear()

        ' Reads every user's sub subject allotments inside the same transaction, so the other-user
        ' check sees the current data.
        dtUserPower = getDataTable("SELECT USAUserPowerSubSubject.*, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus
                  FROM USASubjectMaster 
                  INNER JOIN (USACourseSubject INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId) 
                  ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId", conSchool, tranObj)

        For PP As Integer = 0 To tvAvoidStructure.Nodes.Count - 1
            ParentTN = New TreeNode
            ParentTN = tvAvoidStructure.Nodes(PP)
            If ParentTN.Checked = True Then
                For subp As Integer = 0 To ParentTN.Nodes.Count - 1
                    SubTN = New TreeNode
                    ' Each collected row carries "N" in its SubjectStatus column.
                    AllotAlreadyMsg = "N"
                    SubTN = ParentTN.Nodes(subp)
                    If SubTN.Checked = True Then
                        If SubTN.Nodes.Count > 0 Then

                            For EE As Integer = 0 To SubTN.Nodes.Count - 1
                                SubChildTN = New TreeNode
                                SubChildTN = SubTN.Nodes(EE)

                                If SubChildTN.Checked = True Then
                                    ' The values follow the dtGetSaved column order: user, subject
                                    ' key, subject name, sub subject name, sub subject key,
                                    ' division name, division key, status.
                                    dtGetSaved.Rows.Add(cboUser.SelectedValue, SubTN.Tag, SubTN.Text, SubChildTN.Text, SubChildTN.Tag, ParentTN.Text, ParentTN.Tag, AllotAlreadyMsg)
                                End If
                            Next
                        Else
                            dtGetSaved.Rows.Add(cboUser.SelectedValue, SubTN.Tag, SubTN.Text, DBNull.Value, DBNull.Value, ParentTN.Text, ParentTN.Tag, AllotAlreadyMsg)
                        End If
                    End If
                Next
            End If
        Next

        ' When no user holds any sub subject yet, the other-user check cannot match, and the
        ' branch below only checks USAUserPower.
        If dtUserPower.Rows.Count > 0 Then
            ExistFlag = 0
            'check existing allot
            For i As Integer = 0 To dtGetSaved.Rows.Count - 1
                dtExists = New DataTable
                ' Any USAUserPower row for the same subject and division, whatever its user, marks
                ' the pick as already allotted in mark entry.
                dtExists = getDataTable("SELECT USAUserPower.PowerId, USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId
                            FROM USAUserPower
                            WHERE (((USAUserPower.CourseSubjectId)=" & dtGetSaved.Rows(i)("CourseSubjectId") & ") AND ((USAUserPower.DivisionId)=" & dtGetSaved.Rows(i)("DivisionId") & "))", conSchool, tranObj)
                If dtExists.Rows.Count > 0 Then
                    If i = 0 Then
                        Msg = dtGetSaved.Rows(i)("SubName") & "(" & dtGetSaved.Rows(i)("Division") & ")"
                    Else
                        If Msg = "" Then
                            Msg = dtGetSaved.Rows(i)("SubName") & "(" & dtGetSaved.Rows(i)("Division") & ")"
                        Else
                            Msg = Msg & "," & dtGetSaved.Rows(i)("SubName") & "(" & dtGetSaved.Rows(i)("Division") & ")"
                        End If
                    End If
                    ExistFlag = 1
                Else
                    ' Matches on sub subject, subject and division, but only among rows of other
                    ' users. Re-allotting the user's own rows is not refused.
                    If dtUserPower.Select("SubjectId='" & dtGetSaved.Rows(i)("SubjectId") & "' AND CourseSubjectId='" & dtGetSaved.Rows(i)("CourseSubjectId") & "'And DivisionId='" & dtGetSaved.Rows(i)("DivisionId") & "' And UserId <> '" & cboUser.SelectedValue & "'").Count > 0 Then
                        dtExistsalready.Rows.Add(dtGetSaved.Rows(i)("SubName") & " (" & dtGetSaved.Rows(i)("SubSubjectName") & ") (" & dtGetSaved.Rows(i)("Division") & ")")
                    Else
                        dtSaved.Rows.Add(dtGetSaved.Rows(i)("CourseSubjectId"), dtGetSaved.Rows(i)("SubjectId"), dtGetSaved.Rows(i)("DivisionId"))
                    End If

                End If
            Next
            'this wiil validate alraedy alloted. if another user has alloted all the existing subsubject
            If ExistFlag = 1 Then
                ' One subject in one division repeats once for each of its checked sub subjects,
                ' so the parts are de-duplicated. For example, "Maths(A),Maths(A),Science(A)"
                ' becomes "Maths(A),Science(A)".
                Dim sValues() As String = (From value As String In Msg.Split(CChar(",")) Select value).Distinct.ToArray
                uMsgE(String.Join(",", sValues) & " are already allotted in Userwise Mark Entry Allotment")
                Return False
            Else
                Call RemoveDuplicateRows(dtcheck, "Division")

                ' A sub subject may repeat for the same subject and division, so names are
                ' de-duplicated before the message is built.
                Dim result = RemoveDuplicateRows(dtExistsalready, "SubjectName")
                If result.Rows.Count > 0 Then

                    ' A single clash gets a singular message; several are joined with commas
                    ' below.
                    If result.Rows.Count = 1 Then
                        uMsgE(result.Rows(0)(0) & " is already allotted to another user")
                        Return False
                    End If

                    For jj As Integer = 0 To result.Rows.Count - 1
                        Msg = Msg & result.Rows(jj)("SubjectName").ToString()
                        Msg = Msg & (If(jj < result.Rows.Count - 1, ",", String.Empty))
                    Next
                    uMsgE(Msg & " are already allotted to another user")
                    Return False
                Else
                    Return True
                End If

            End If
        Else
            ' With no sub subject allotments stored, every pick not blocked by USAUserPower goes
            ' straight to dtSaved.
            ExistFlag = 0
            'check existing allot
            For i As Integer = 0 To dtGetSaved.Rows.Count - 1
                dtExists = New DataTable
                dtExists = getDataTable("SELECT USAUserPower.PowerId, USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId
                            FROM USAUserPower
                            WHERE (((USAUserPower.CourseSubjectId)=" & dtGetSaved.Rows(i)("CourseSubjectId") & ") AND ((USAUserPower.DivisionId)=" & dtGetSaved.Rows(i)("DivisionId") & "))", conSchool, tranObj)
                If dtExists.Rows.Count > 0 Then
                    If i = 0 Then
                        Msg = dtGetSaved.Rows(i)("SubName") & "(" & dtGetSaved.Rows(i)("Division") & ")"
                    Else
                        If Msg = "" Then
                            Msg = dtGetSaved.Rows(i)("SubName") & "(" & dtGetSaved.Rows(i)("Division") & ")"
                        Else
                            Msg = Msg & "," & dtGetSaved.Rows(i)("SubName") & "(" & dtGetSaved.Rows(i)("Division") & ")"
                        End If
                    End If
                    ExistFlag = 1
                Else
                    dtSaved.Rows.Add(dtGetSaved.Rows(i)("CourseSubjectId"), dtGetSaved.Rows(i)("SubjectId"), dtGetSaved.Rows(i)("DivisionId"))
                End If
            Next

            If ExistFlag = 1 Then
                Dim sValues() As String = (From value As String In Msg.Split(CChar(",")) Select value).Distinct.ToArray
                uMsgE(String.Join(",", sValues) & " are already allotted in Userwise Mark Entry Allotment")
                Return False
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Keeps the first row for each value of DistinctColumn and removes the later rows from the
    ''' same table, which is also returned. For example, values X, Y, X lose the second X.
    ''' Duplicates are collected first and removed afterwards, because removing rows while looping
    ''' over Rows would break the loop. Returns Nothing if an exception occurs.
    ''' </summary>
    Function RemoveDuplicateRows(table As DataTable, DistinctColumn As String) As DataTable
        Try
            Dim uniqueCol As New ArrayList
            Dim duplicatedRows As New ArrayList
            For Each dRow As DataRow In table.Rows
                If uniqueCol.Contains(dRow(DistinctColumn)) Then
                    duplicatedRows.Add(dRow)
                Else
                    uniqueCol.Add(dRow(DistinctColumn))
                End If
            Next
            For Each dRow As DataRow In duplicatedRows
                table.Rows.Remove(dRow)
            Next
            Return table
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces the user's stored allotments for this course part with the checked ones. First it
    ''' deletes each stored row that is not locked, then it inserts or updates one record per
    ''' dtSaved row. It depends on drSavedSubjects having been narrowed by btnAllot_Click.
    ''' </summary>
    Private Sub AllotSave(ByVal tranObj As OleDbTransaction)
        Dim ht As Hashtable
        status = 0

        'Delete
        If drSavedSubjects.Count > 0 Then
            Dim dtSavedItems As DataTable
            ' Copies the saved rows into a table in the same order, so that index i below also
            ' points at drSavedSubjects(i).
            dtSavedItems = drSavedSubjects.CopyToDataTable
            For i As Integer = 0 To dtSavedItems.Rows.Count - 1
                Dim dtexisting As DataTable
                dtexisting = getDataTable("SELECT USAUploadMark.UploadId, USAUploadMark.DivisionId, USAUploadMark.CourseSubjectId, USAUploadMark.SubSubjectId, USAUploadMark.UserId, USAUploadMark.UploadStatus
                    FROM USAUploadMark
                    WHERE (((USAUploadMark.DivisionId)=" & dtSavedItems.Rows(i)("DivisionId") & ") AND ((USAUploadMark.CourseSubjectId)=" & dtSavedItems.Rows(i)("CourseSubjectId") & ") AND ((USAUploadMark.SubSubjectId)=" & dtSavedItems.Rows(i)("SubjectId") & ") AND ((USAUploadMark.UserId)=" & dtSavedItems.Rows(i)("UserId") & ") AND ((USAUploadMark.UploadStatus)='Y'))", conSchool, tranObj)
                Dim existEss As Boolean = False
                If strEssOnlineSchoolId <> "" Then
                    existEss = existEssConnect(dtSavedItems.Rows(i)("CourseSubjectId"), dtSavedItems.Rows(i)("DivisionId"), dtSavedItems.Rows(i)("SubjectId"), tranObj)
                End If
                ' A stored row is kept when its marks are uploaded with UploadStatus 'Y' for this
                ' user, or when existEssConnect reports pending online entries.
                If Not (dtexisting.Rows.Count > 0 Or existEss) Then
                    Call deleteRecords("USAUserPowerSubSubject", "UserPowerSubSubjectId=" & drSavedSubjects(i)("UserPowerSubSubjectId"), conSchool, tranObj)
                End If

            Next
        End If

        ' A row kept by the lock check above still exists, so it is updated in place. A row that
        ' was deleted or never stored gets a new key from getNewUnreservedId and is inserted.
        If dtSaved.Rows.Count > 0 Then
            For i As Integer = 0 To dtSaved.Rows.Count - 1
                ht = New Hashtable
                Dim dtUserpowerSubsubject As New DataTable

                dtUserpowerSubsubject = getDataTable("SELECT USAUserPowerSubSubject.UserPowerSubSubjectId, USAUserPowerSubSubject.CourseSubjectId, USAUserPowerSubSubject.DivisionId, USAUserPowerSubSubject.SubjectId, USAUserPowerSubSubject.UserId
                                            FROM USAUserPowerSubSubject
                                            WHERE (((USAUserPowerSubSubject.CourseSubjectId)=" & dtSaved.Rows(i)("CourseSubjectId") & ") AND ((USAUserPowerSubSubject.DivisionId)=" & dtSaved.Rows(i)("DivisionId") & ") AND ((USAUserPowerSubSubject.SubjectId)=" & dtSaved.Rows(i)("SubjectId") & ") AND ((USAUserPowerSubSubject.UserId)=" & cboUser.SelectedValue & "))", conSchool, tranObj)
                'insert
                ht.Add("UserId", cboUser.SelectedValue)
                ht.Add("CourseSubjectId", dtSaved.Rows(i)("CourseSubjectId"))
                ht.Add("DivisionId", dtSaved.Rows(i)("DivisionId"))
                ht.Add("SubjectId", dtSaved.Rows(i)("SubjectId"))

                If dtUserpowerSubsubject.Rows.Count > 0 Then
                    UserPowerSubSubjectId = dtUserpowerSubsubject.Rows(0)("UserPowerSubSubjectId")
                    Call saveRecords("USAUserPowerSubSubject", ht, "UserPowerSubSubjectId =" & UserPowerSubSubjectId, conSchool, tranObj)
                Else

                    UserPowerSubSubjectId = getNewUnreservedId("UserPowerSubSubjectId", "USAUserPowerSubSubject", conSchool, tranObj)
                    ht.Add("UserPowerSubSubjectId", UserPowerSubSubjectId)
                    Call saveRecords("USAUserPowerSubSubject", ht, "", conSchool, tranObj)
                End If
                ' Marks that at least one row was written, so btnAllot_Click reports success.
                status = 1

            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs the same checks as isValidSave, plus one more: deletion is refused when any checked sub
    ''' subject already has uploaded marks.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If cboUser.SelectedValue = -99999 Then
            uMsgE("Select User")
            cboUser.Focus()
            Return False
        ElseIf cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf dtParent.Rows.Count = 0 Then
            uMsgE("No Data to Delete")
            cboCourse.Focus()
            Return False
        ElseIf validMenuCheck(tvAvoidStructure) Then
            uMsgE("Select Subject or Sub Subject")
            cboCourse.Focus()
            Return False
        ElseIf validAllotment(tvAvoidStructure) = True Then
            uMsgE("Can't Delete; Sub Subject is already Uploaded")
            cboCourse.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when any checked leaf in the tree has a USAUploadMark row with UploadStatus 'Y'
    ''' for the chosen user. The tree walk matches the one in isValidAllot. The reads run outside
    ''' any transaction, because validation happens before one is opened.
    ''' </summary>
    Private Function validAllotment(ByVal treeName As TreeView) As Boolean
        Dim ParentTN As New TreeNode
        Dim SubTN As New TreeNode
        Dim SubChildTN As New TreeNode
        Dim dtGetSaved As New DataTable
        Dim dtexisting As New DataTable
        Dim existflag As Integer = 0

        dtGetSaved.Columns.Add("UserId")
        dtGetSaved.Columns.Add("CourseSubjectId")
        dtGetSaved.Columns.Add("SubName")
        dtGetSaved.Columns.Add("SubSubjectName")
        dtGetSaved.Columns.Add("SubjectId")
        dtGetSaved.Columns.Add("Division")
        dtGetSaved.Columns.Add("DivisionId")
        dtGetSaved.Rows.Clear()

        For PP As Integer = 0 To tvAvoidStructure.Nodes.Count - 1
            ParentTN = New TreeNode
            ParentTN = tvAvoidStructure.Nodes(PP)
            If ParentTN.Checked = True Then
                For subp As Integer = 0 To ParentTN.Nodes.Count - 1
                    SubTN = New TreeNode
                    SubTN = ParentTN.Nodes(subp)
                    If SubTN.Checked = True Then
                        If SubTN.Nodes.Count > 0 Then
                            For EE As Integer = 0 To SubTN.Nodes.Count - 1
                                SubChildTN = New TreeNode
                                SubChildTN = SubTN.Nodes(EE)
                                If SubChildTN.Checked = True Then
                                    dtGetSaved.Rows.Add(cboUser.SelectedValue, SubTN.Tag, SubTN.Text, SubChildTN.Text, SubChildTN.Tag, ParentTN.Text, ParentTN.Tag)
                                End If
                            Next
                        Else
                            dtGetSaved.Rows.Add(cboUser.SelectedValue, SubTN.Tag, SubTN.Text, DBNull.Value, DBNull.Value, ParentTN.Text, ParentTN.Tag)
                        End If

                    End If

                Next
            End If
        Next

        existflag = 0
        For i As Integer = 0 To dtGetSaved.Rows.Count - 1
            dtexisting = getDataTable("SELECT USAUploadMark.UploadId, USAUploadMark.DivisionId, USAUploadMark.CourseSubjectId, USAUploadMark.SubSubjectId, USAUploadMark.UserId, USAUploadMark.UploadStatus
                    FROM USAUploadMark
                    WHERE (((USAUploadMark.DivisionId)=" & dtGetSaved.Rows(i)("DivisionId") & ") AND ((USAUploadMark.CourseSubjectId)=" & dtGetSaved.Rows(i)("CourseSubjectId") & ") AND ((USAUploadMark.SubSubjectId)=" & dtGetSaved.Rows(i)("SubjectId") & ") AND ((USAUploadMark.UserId)=" & dtGetSaved.Rows(i)("UserId") & ") AND ((USAUploadMark.UploadStatus)='Y'))", conSchool)
            If dtexisting.Rows.Count > 0 Then
                existflag = 1
            End If
        Next

        If existflag = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Deletes the chosen user's stored record for each checked sub subject, unless existEssConnect
    ''' reports pending online entries for it. Only sub subject nodes are acted on, so a checked
    ''' subject with no sub subjects removes nothing. When drSavedSubjects has no rows for this part
    ''' and user, nothing is done.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)

        Dim ParentTN As New TreeNode
        Dim SubTN As New TreeNode
        Dim SubChildTN As New TreeNode
        Dim dtGetSaved As New DataTable

        Dim UserPowerSubSubjectId As Integer = 0

        If drSavedSubjects.Count > 0 Then
            For PP As Integer = 0 To tvAvoidStructure.Nodes.Count - 1
                ParentTN = New TreeNode
                ParentTN = tvAvoidStructure.Nodes(PP)

                If ParentTN.Checked = True Then
                    For subp As Integer = 0 To ParentTN.Nodes.Count - 1
                        SubTN = New TreeNode
                        SubTN = ParentTN.Nodes(subp)

                        If SubTN.Checked = True Then
                            For EE As Integer = 0 To SubTN.Nodes.Count - 1
                                SubChildTN = New TreeNode
                                SubChildTN = SubTN.Nodes(EE)
                                If SubChildTN.Checked = True Then
                                    Dim dtUserPower As New DataTable

                                    dtUserPower = getDataTable("SELECT USAUserPowerSubSubject.UserPowerSubSubjectId, USAUserPowerSubSubject.UserId, USAUserPowerSubSubject.CourseSubjectId, USAUserPowerSubSubject.DivisionId, USAUserPowerSubSubject.SubjectId
                                                FROM USAUserPowerSubSubject
                                                WHERE (((USAUserPowerSubSubject.UserId)=" & cboUser.SelectedValue & ") AND ((USAUserPowerSubSubject.CourseSubjectId)=" & SubTN.Tag & ") AND ((USAUserPowerSubSubject.DivisionId)=" & ParentTN.Tag & ") AND ((USAUserPowerSubSubject.SubjectId)=" & SubChildTN.Tag & "))", conSchool, tranObj)

                                    Dim existEss As Boolean = False
                                    If strEssOnlineSchoolId <> "" Then
                                        existEss = existEssConnect(SubTN.Tag, ParentTN.Tag, SubChildTN.Tag, tranObj)
                                    End If
                                    ' The record must exist for this exact user, subject, division
                                    ' and sub subject, and must not be pending online, before it
                                    ' is deleted.
                                    If dtUserPower.Rows.Count > 0 And Not existEss Then
                                        UserPowerSubSubjectId = dtUserPower.Rows(0)("UserPowerSubSubjectId")
                                        Call deleteRecords("USAUserPowerSubSubject", "UserPowerSubSubjectId=" & UserPowerSubSubjectId, conSchool, tranObj)
                                    End If

                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Needs only a user, not a course. Deletion is refused when any row in the grid has uploaded
    ''' marks.
    ''' </summary>
    Private Function isValidDeleteAll() As Boolean
        If cboUser.SelectedValue = -99999 Then
            uMsgE("Select User")
            cboUser.Focus()
            Return False
        ElseIf validAllotmentGrid(tvAvoidStructure) = True Then
            uMsgE("Can't Delete; Sub Subject is already Uploaded")
            cboCourse.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks each grid row that has division, subject and sub subject keys against USAUploadMark
    ''' for the chosen user. Padding rows have empty cells and are skipped. Returns True on the
    ''' first kind of match found.
    ''' </summary>
    Private Function validAllotmentGrid(ByVal treeName As TreeView) As Boolean
        Dim dtexisting As New DataTable
        Dim existFlag As Integer
        existFlag = 0
        For j As Integer = 0 To dgvUserPower.Rows.Count - 1
            If dgvUserPower.Rows(j).Cells(cxDivisionId).Value <> Nothing And dgvUserPower.Rows(j).Cells(cxSubSubjectid).Value <> Nothing And dgvUserPower.Rows(j).Cells(cxSubjectId).Value <> Nothing Then
                dtexisting = getDataTable("SELECT USAUploadMark.UploadId, USAUploadMark.DivisionId, USAUploadMark.CourseSubjectId, USAUploadMark.SubSubjectId, USAUploadMark.UserId, USAUploadMark.UploadStatus
                    FROM USAUploadMark
                    WHERE (((USAUploadMark.DivisionId)=" & dgvUserPower.Rows(j).Cells(cxDivisionId).Value & ") AND ((USAUploadMark.CourseSubjectId)=" & dgvUserPower.Rows(j).Cells(cxSubjectId).Value & ") AND ((USAUploadMark.SubSubjectId)=" & dgvUserPower.Rows(j).Cells(cxSubSubjectid).Value & ") AND ((USAUploadMark.UserId)=" & cboUser.SelectedValue & ") AND ((USAUploadMark.UploadStatus)='Y'))", conSchool)

                If dtexisting.Rows.Count > 0 Then
                    existFlag = 1
                End If
            End If
        Next

        If existFlag = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' When the parameter is set, each of the user's stored rows is deleted one by one, skipping
    ''' rows with pending online entries. Otherwise all of the user's rows are removed with a single
    ''' delete.
    ''' </summary>
    Private Sub deleteAll(ByVal tranObj As OleDbTransaction)
        Dim Exist As Boolean = False
        If strEssOnlineSchoolId <> "" Then
            If dtSavedSubjects.Rows.Count > 0 Then
                ' Narrows the saved rows to the chosen user across every course, replacing the
                ' part-filtered set.
                drSavedSubjects = dtSavedSubjects.Select(" UserId=" & cboUser.SelectedValue)
                For i As Integer = 0 To drSavedSubjects.Length - 1
                    Dim dtUserPower As DataTable
                    Dim sqlstr As String = "SELECT USAUserPowerSubSubject.UserPowerSubSubjectId, USAUserPowerSubSubject.UserId, USAUserPowerSubSubject.CourseSubjectId, USAUserPowerSubSubject.DivisionId, USAUserPowerSubSubject.SubjectId
                                                FROM USAUserPowerSubSubject
                                                WHERE (((USAUserPowerSubSubject.UserId)=" & cboUser.SelectedValue & ") AND ((USAUserPowerSubSubject.CourseSubjectId)=" & drSavedSubjects(i)("CourseSubjectId") & ") AND ((USAUserPowerSubSubject.DivisionId)=" & drSavedSubjects(i)("DivisionId") & ") AND ((USAUserPowerSubSubject.SubjectId)=" & drSavedSubjects(i)("SubjectId") & "))"
                    dtUserPower = New DataTable
                    dtUserPower = getDataTable(sqlstr, conSchool, tranObj)

                    Exist = False
                    Dim subjectId As Integer = 0
                    ' A null sub subject becomes 0. existEssConnect treats 0 as not given, so the
                    ' lookup then matches on subject and division only.
                    If IsDBNull(drSavedSubjects(i)("SubjectId")) Then
                        subjectId = 0
                    Else
                        subjectId = CInt(drSavedSubjects(i)("SubjectId"))
                    End If

                    Exist = existEssConnect(drSavedSubjects(i)("CourseSubjectId"), drSavedSubjects(i)("DivisionId"), subjectId, tranObj)
                    If dtUserPower.Rows.Count > 0 And Not Exist Then
                        UserPowerSubSubjectId = dtUserPower.Rows(0)("UserPowerSubSubjectId")
                        Call deleteRecords("USAUserPowerSubSubject", "UserPowerSubSubjectId=" & UserPowerSubSubjectId, conSchool, tranObj)
                    End If
                Next
            End If
        ElseIf Not Exist Then
            Call deleteRecords("USAUserPowerSubSubject", "UserId=" & cboUser.SelectedValue, conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Reports whether USAUploadMarkEntryeSSOnline has entries for the subject that are still
    ''' pending: any row with UploadStatus 'QUEUED', or any row 'COMPLETED' with DownloadStatus 'N'.
    ''' Nothing for a Long is 0, so a division or sub subject of 0 adds no filter. The function
    ''' returns False when neither case matches.
    ''' </summary>
    Private Function existEssConnect(courseSubjectId As Long, Optional divisionId As Long = Nothing, Optional subSubjectId As Long = Nothing, Optional sqlTran As OleDbTransaction = Nothing) As Boolean
        Dim dtUploadMarkEntryeSSOnline As New DataTable
        Dim _existes As Boolean = False

        Dim strsql As String = ""
        strsql = "Select * From USAUploadMarkEntryeSSOnline WHERE USAUploadMarkEntryeSSOnline.CourseSubjectId= " & courseSubjectId
        If divisionId <> Nothing Then
            strsql = strsql & " AND USAUploadMarkEntryeSSOnline.DivisionId=" & divisionId
        End If

        If subSubjectId <> Nothing Then
            strsql = strsql & " AND USAUploadMarkEntryeSSOnline.SubSubjectId=" & subSubjectId
        End If
        dtUploadMarkEntryeSSOnline = getDataTable(strsql, conSchool, sqlTran)

        If dtUploadMarkEntryeSSOnline.Rows.Count > 0 Then
            Dim drQueued() As DataRow = dtUploadMarkEntryeSSOnline.Select("UploadStatus='QUEUED'")
            Dim drCompleted() As DataRow = dtUploadMarkEntryeSSOnline.Select("UploadStatus='COMPLETED' And DownloadStatus='N'")

            If drQueued.Length > 0 Then
                _existes = True
            ElseIf drCompleted.Length > 0 Then
                _existes = True

            End If

        End If
        If _existes = True Then
            Return True
        End If
    End Function

#End Region

    ''' <summary>
    ''' Sets up the form under a wait cursor; any error is passed to errorTrap.
    ''' </summary>
    Private Sub frmUserwiseSubSubjectAllotment_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Cursor = Cursors.WaitCursor
            Call init()
            Cursor = Cursors.Default
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboUser_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUser.SelectedIndexChanged
        Try
            ' Reacts only while the user combo itself has focus, so its own refill in fillUser
            ' does not trigger a reload.
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboUser" Then
                    ' The tree is hidden first; fillMenulevel shows it again once it has been
                    ' rebuilt for the new user.
                    Call uVisibleControls(False, tvAvoidStructure, chkLstSubjects)
                    If cboUser.SelectedValue <> Nothing Then
                        Call fillGrid()
                        Call fillMenulevel()
                        cboUser.Select()
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                ' Same focus guard as the user combo. Changing course rebuilds only the tree,
                ' because the grid lists every course for the user.
                If ActiveControl.Name = "cboCourse" Then

                    Call uVisibleControls(False, tvAvoidStructure, chkLstSubjects)
                    If cboCourse.SelectedValue <> Nothing Then
                        Call fillMenulevel()
                        ' Scrolls the form back to the top after the tree has been rebuilt.
                        AutoScrollPosition = New Point(0, 0)
                        cboCourse.Select()
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Checking a node checks all its ancestors; unchecking a node clears each ancestor that no
    ''' longer has a checked child. The handler is detached around each ancestor change so that
    ''' setting Checked does not re-enter it.
    ''' </summary>
    Private Sub tvAvoidStructure_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvAvoidStructure.AfterCheck
        Try
            Dim Node As TreeNode = e.Node
            Dim ParNode As TreeNode = Node.Parent

            If Node.Checked Then
                While ParNode IsNot Nothing
                    RemoveHandler ParNode.TreeView.AfterCheck, AddressOf tvAvoidStructure_AfterCheck
                    ParNode.Checked = True
                    AddHandler ParNode.TreeView.AfterCheck, AddressOf tvAvoidStructure_AfterCheck
                    ParNode = ParNode.Parent
                End While
            Else
                UncheckParent(ParNode)
            End If

            ' A click or key press also sets every descendant to the same state. Changes made in
            ' code arrive with Action Unknown and skip this step, which stops CheckAllChildNodes
            ' from cascading again and again.
            If e.Action <> TreeViewAction.Unknown Then
                If e.Node.Nodes.Count > 0 Then
                    Call CheckAllChildNodes(e.Node, e.Node.Checked)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error !")
        End Try
    End Sub

    ''' <summary>
    ''' Order: validate, reload the saved rows for this part and user, open a transaction, validate
    ''' the picks against stored data, save, commit, then refresh the grid. flag records whether a
    ''' transaction is open, so the catch block rolls back only in that case.
    ''' </summary>
    Private Sub btnAllot_Click(sender As Object, e As EventArgs) Handles btnAllot.Click
        Dim tranObj As OleDbTransaction
        Dim flag As Boolean = False
        status = 0
        Try
            If isValidSave() Then
                Call getCoursePartId()
                dtSavedSubjects = getSavedSubjects()
                ' AllotSave deletes only among these rows, so allotments the user holds in other
                ' courses are not touched.
                drSavedSubjects = dtSavedSubjects.Select("CoursePartId=" & CoursePartID & " And UserId=" & cboUser.SelectedValue)

                Cursor = Cursors.WaitCursor
                tranObj = conSchool.BeginTransaction
                flag = True

                If isValidAllot(tranObj) Then
                    Call AllotSave(tranObj)
                End If

                ' The transaction is committed even when isValidAllot refuses; in that case
                ' nothing has been written.
                tranObj.Commit()
                flag = False
                Call fillGrid()
                cboCourse.Select()
                ' The tree is rebuilt only after a successful write, so that its checks show the
                ' stored state.
                If status = 1 Then
                    uMsgI("Successfully Allotted")
                    Call fillMenulevel()
                End If
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If flag Then tranObj.Rollback()
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Confirms with the operator, then deletes the checked sub subjects inside a transaction, and
    ''' reloads the grid and tree after the commit.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction
        Dim flg_Search As Boolean = False
        Try
            If isValidDelete() Then
                Call getCoursePartId()
                dtSavedSubjects = getSavedSubjects()
                ' delete reads these rows, so they are narrowed to this course part and user
                ' before the transaction starts.
                drSavedSubjects = dtSavedSubjects.Select("CoursePartId=" & CoursePartID & " And UserId=" & cboUser.SelectedValue)

                If uMsgBoxDelete(cnstfrmCaption, "allotment of Selected Sub subject") Then
                    Cursor = Cursors.WaitCursor

                    tranObj = conSchool.BeginTransaction
                    flg_Search = True
                    Call delete(tranObj)

                    tranObj.Commit()
                    flg_Search = False

                    Call fillGrid()
                    Call fillMenulevel()
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            If flg_Search Then tranObj.Rollback()
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the chosen user's allotments across all courses after confirmation. dtSavedSubjects
    ''' is reloaded first because deleteAll filters it by user.
    ''' </summary>
    Private Sub btnDeleteAll_Click(sender As Object, e As EventArgs) Handles btnDeleteAll.Click

        Dim tranObj As OleDbTransaction
        Dim flg_Search As Boolean = False
        Try
            If isValidDeleteAll() Then
                dtSavedSubjects = getSavedSubjects()

                If uMsgBoxDelete(cnstfrmCaption, "settings of " & cboUser.Text) Then
                    Cursor = Cursors.WaitCursor

                    tranObj = conSchool.BeginTransaction
                    flg_Search = True
                    Call deleteAll(tranObj)

                    tranObj.Commit()
                    flg_Search = False

                    Call fillGrid()
                    Call fillMenulevel()
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            If flg_Search Then tranObj.Rollback()
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the combos, tree and grid, and reads the parameter again.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Call refreshForm()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Call Close()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Paints alternate rows white and light grey, except the three name columns, whose look is set
    ''' in dgvUserPower_CellPainting.
    ''' </summary>
    Private Sub dgvUserPower_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvUserPower.CellFormatting
        Try
            If e.ColumnIndex <> cxDivision And e.ColumnIndex <> cxSubjectName And e.ColumnIndex <> cxSubSubjectName Then
                With dgvUserPower
                    If e.RowIndex Mod 2 = 0 Then
                        e.CellStyle.BackColor = Color.White
                    Else
                        e.CellStyle.BackColor = Color.FromArgb(&HE0, &HE0, &HE0)
                    End If
                End With
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Draws the division, subject and sub subject columns as merged blocks. A value is drawn only
    ''' when it differs from the cell above it. The bottom line is drawn only where the next row's
    ''' value differs, the next row is empty, or the row is the last one. For example, divisions A,
    ''' A, B show A once, with a line under the second row.
    ''' </summary>
    Private Sub dgvUserPower_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvUserPower.CellPainting
        Try

            ' Empty cells, including the padding rows, fall back to default painting.
            If Not e.FormattedValue = "" Then
                If e.ColumnIndex = cxDivision Or e.ColumnIndex = cxSubjectName Or e.ColumnIndex = cxSubSubjectName Then

                    If e.RowIndex <> -1 Then
                        Using gridLineBrush As Brush = New SolidBrush(Me.dgvUserPower.GridColor)
                            Using backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                                Using gridLinePen As Pen = New Pen(gridLineBrush)
                                    ' Erase the cell.
                                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)
                                    If e.RowIndex <> dgvUserPower.Rows.Count - 1 Then
                                        If Not dgvUserPower.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value Is Nothing Then

                                            If e.RowIndex < dgvUserPower.Rows.Count - 1 Then
                                                If dgvUserPower.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString <> e.Value.ToString Then
                                                    ' Draw the grid lines (only the bottom line).
                                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, _
                         e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, _
                         e.CellBounds.Bottom - 1)
                                                End If
                                            End If

                                        Else
                                            ' Draw the grid lines (only the bottom line).
                                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, _
                 e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, _
                 e.CellBounds.Bottom - 1)
                                        End If
                                    Else
                                        ' Draw the grid lines (only the bottom line).
                                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, _
                     e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, _
                     e.CellBounds.Bottom - 1)
                                    End If


                                    ' Draw the grid lines (only the right line).
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, _
        e.CellBounds.Top, e.CellBounds.Right - 1, _
        e.CellBounds.Bottom)
                                    ' Draw the text content of the cell, ignoring alignment.
                                    If Not e.Value Is Nothing Then
                                        If e.RowIndex <= 0 Then
                                            e.Graphics.DrawString(CStr(e.Value), _
                        e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, _
                        e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                        Else

                                            If dgvUserPower.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString <> e.Value.ToString Then
                                                e.Graphics.DrawString(CStr(e.Value), _
                                                e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, _
                                                e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                            End If

                                        End If
                                    End If
                                    ' Tells the grid the cell is fully painted, so its default
                                    ' drawing does not overwrite the merged look.
                                    e.Handled = True
                                End Using
                            End Using
                        End Using
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves from the user combo to the course combo, and from there to the Allot button.
    ''' </summary>
    Private Sub cboUser_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUser.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboCourse.Focus()
        End If
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnAllot.Focus()
        End If
    End Sub

    Private Sub chkLstSubjects_KeyDown(sender As Object, e As KeyEventArgs) Handles chkLstSubjects.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnAllot.Focus()
        End If
    End Sub
End Class
