' Fills the tvAvoidStructure tree with the subjects, optional subjects and tools defined for the
' selected term, trial, assessment and course. The tree is limited to the chosen divisions and,
' when a user is chosen, to that user's rows in USAUserPower. fillMenulevel first calls
' getDivisionId, which leaves a comma-separated division list in cboDivision.Tag that every query
' splices into an IN clause. It then loads the form-level tables dtParent, dtChild and dtLeaf and
' hands them to TreeStructure. UncheckParent carries unchecking up the tree, and customOKk and
' customok reset the form's custom-selection array and dataset.
Imports System.Data.OleDb
Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the tree from the current combo selections. The value -9999 in cboUser means no
    ''' single user, and it switches between the user-filtered queries and the unfiltered ones.
    ''' </summary>
    Private Sub fillMenulevel()
        Dim query As String
        cboDivision.Tag = Nothing
        getDivisionId()
        Dim adb As New OleDbDataAdapter
        uVisibleControls(True, tvAvoidStructure)
        ' The tree is built only when a trial is selected and a division list is present in the
        ' tag; otherwise the tree is just emptied.
        If cboTrial.SelectedValue <> -99999 And cboDivision.Tag <> Nothing Then

            If cboUser.SelectedValue <> -9999 Then
                ' Parent rows: one per course-subject trial the user holds powers for in the
                ' chosen divisions, ordered by SlOrder then subject name. CourseSubjectId is kept
                ' so TreeStructure can test whether the subject is optional.
                query = "SELECT DISTINCT USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubject.SlOrder, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                          FROM (USASubjectMaster RIGHT JOIN ((((Divisions RIGHT JOIN USACoursePart ON Divisions.CourseID = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId
                          WHERE (((USACourseSubjectTrial.TermId) = " & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId) = " & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId) = " & cboAssessment.SelectedValue & ") AND ((USACoursePart.CourseId) = " & cboCourse.SelectedValue & ") AND ((USAUserPower.DivisionID) in (" & cboDivision.Tag & ")) AND 
                         ((USAUserPower.UserId) = " & cboUser.SelectedValue & "))
                         ORDER BY USACourseSubject.SlOrder, USASubjectMaster.SubjectName"
                dtParent = getDataTable(query, conSchool, Nothing)

                ' Child rows are the subjects reachable through USAStudentOptions for the same
                ' trials, under the same user and division limits. TreeStructure attaches them to
                ' their parent by CourseSubjectTrialId.
                query = "SELECT DISTINCT USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM (USASubjectMaster RIGHT JOIN (((((USACoursePart LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) INNER JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId
                        WHERE (((USACourseSubjectTrial.TermId) = " & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId) = " & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId) = " & cboAssessment.SelectedValue & ") AND ((USACoursePart.CourseId) = " & cboCourse.SelectedValue & ") AND ((USAUserPower.DivisionID) in (" & cboDivision.Tag & ")) AND 
                         ((USAUserPower.UserId) = " & cboUser.SelectedValue & "))"
                dtChild = getDataTable(query, conSchool, Nothing)

                ' Tool rows cover every trial of the selection and are not yet limited to the
                ' user. CourseSubjectId is selected here so each tool can be matched against the
                ' user's powers below.
                query = "SELECT Distinct USACourseSubjectTrialTool.CourseSubjectTrialId,USACourseSubject.CourseSubjectId, USAToolMaster.ToolId, USAToolMaster.ToolName, USACourseSubjectTrialTool.ToolOrder
                        FROM USAToolMaster RIGHT JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId 
                        WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))
                        ORDER BY USACourseSubjectTrialTool.ToolOrder, USAToolMaster.ToolName"
                Dim dtTools As DataTable = getDataTable(query, conSchool, Nothing)
                ' The user's power rows for the chosen divisions serve as the lookup set for the
                ' tool filter that follows.
                query = " SELECT        UserId, DivisionId,ToolId,CourseSubjectId
                            FROM            USAUserPower
                            WHERE        (UserId = " & cboUser.SelectedValue & ") AND (DivisionId in (" & cboDivision.Tag & "))"
                Dim dtStud = getDataTable(query, conSchool, Nothing)
                ' dtLeaf is form-level state shared with the other branch. It is emptied and then
                ' replaced by an empty copy of the tool schema, so only matching rows get
                ' imported.
                dtLeaf.Clear()
                dtLeaf = dtTools.Clone
                If dtTools.Rows.Count > 0 Then
                    For i As Integer = 0 To dtTools.Rows.Count - 1
                        ' A tool is kept only when the user has a power row with the same
                        ' CourseSubjectId and ToolId. For example, tool 4 on subject 10 stays only
                        ' if dtStud holds a row with CourseSubjectId 10 and ToolId 4.
                        If dtStud.Select("CourseSubjectId= " & dtTools.Rows(i)!CourseSubjectId & "And ToolId=" & dtTools.Rows(i)!ToolId).Count > 0 Then
                            dtLeaf.ImportRow(dtTools.Rows(i))
                        End If
                    Next
                End If
                ' ImportRow appends rows in loop order, so the view is sorted again. ToTable then
                ' copies it out, fixing that order in the table TreeStructure reads.
                dtLeaf.DefaultView.Sort = "ToolOrder ASC, ToolName ASC"
                dtLeaf = dtLeaf.DefaultView.ToTable

            Else


                ' Without a user, parents are limited through Divisions.DivisionID instead of
                ' USAUserPower, so every subject of the course in those divisions is listed.
                query = "SELECT DISTINCT USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubject.SlOrder, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM USASubjectMaster RIGHT JOIN ((((Divisions RIGHT JOIN USACoursePart ON Divisions.CourseID = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((Divisions.DivisionID) in (" & cboDivision.Tag & ")))
                        ORDER BY USACourseSubject.SlOrder, USASubjectMaster.SubjectName"
                dtParent = getDataTable(query, conSchool, Nothing)

                ' Optional-subject children for the same trials are limited by division only.
                query = "SELECT DISTINCT USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId
                        FROM (USASubjectMaster RIGHT JOIN ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID
                        WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((Divisions.DivisionID) in (" & cboDivision.Tag & ")))"
                dtChild = getDataTable(query, conSchool, Nothing)

                query = "SELECT Distinct USACourseSubjectTrialTool.CourseSubjectTrialId, USAToolMaster.ToolId, USAToolMaster.ToolName, USACourseSubjectTrialTool.ToolOrder
                        FROM USAToolMaster RIGHT JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId 
                        WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))
                        ORDER BY USACourseSubjectTrialTool.ToolOrder, USAToolMaster.ToolName"
                ' Leaf tools are used unfiltered here, in the query's ToolOrder, ToolName order.
                dtLeaf = getDataTable(query, conSchool, Nothing)
            End If

            ' Both branches end in the same builder. TreeStructure applies the user's powers again
            ' to optional subjects and their tools.
            TreeStructure(tvAvoidStructure, dtParent, dtChild, dtLeaf)
        Else
            tvAvoidStructure.Nodes.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Builds a tree of up to three levels: subject, then optional subjects, then tools. Node tags
    ''' differ by level: a subject node holds its CourseSubjectTrialId, an option node its SubjectId
    ''' and a tool node its ToolId. Code reading Tag must therefore know the node's depth.
    ''' </summary>
    Private Sub TreeStructure(ByVal treeName As TreeView, ByVal dtp As DataTable, ByVal dtc As DataTable, ByVal dtl As DataTable)
        treeName.Nodes.Clear()
        Dim pnode As New TreeNode, cnode As New TreeNode, lnode As New TreeNode
        Dim crow() As DataRow, lrow() As DataRow

        If cboUser.SelectedValue <> -9999 Then
            Dim dtStud As New DataTable
            ' These are the full power rows of the selected user in the chosen divisions. They
            ' decide which optional subjects, and which of their tools, appear.
            dtStud = getDataTable("SELECT        USAUserPower.*
                                FROM            USAUserPower
                                WHERE        (UserId = " & cboUser.SelectedValue & ") AND (DivisionId in (" & cboDivision.Tag & "))", conSchool, Nothing)
            For i As Integer = 0 To dtp.Rows.Count - 1
                Dim flag As Integer = 0
                Dim flag2 As Integer = 0
                ' flag marks an optional subject that chkOptAlloted accepts, and flag2 marks a
                ' subject that is not optional. An optional subject that is not accepted leaves
                ' both at 0 and gets no node. Both flags can never be 1 together, so the test
                ' below means exactly one flag is set.
                If checkOptionalSubject(dtp.Rows(i)!CourseSubjectId) Then
                    If chkOptAlloted(dtp.Rows(i)!CourseSubjectId) Then
                        flag = 1
                    End If

                Else
                    flag2 = 1
                End If

                If (flag = 1 And flag2 = 0) Or (flag2 = 1 And flag = 0) Then
                    pnode = New TreeNode
                    pnode.Text = dtp.Rows(i)!SubjectName
                    pnode.Tag = dtp.Rows(i)!CourseSubjectTrialId
                    treeName.Nodes.Add(pnode)

                    If flag = 1 And flag2 = 0 Then
                        ' Optional subjects take their option subjects from dtc, matched on the
                        ' parent's CourseSubjectTrialId. Each option is shown only when the user
                        ' has a power row for this CourseSubjectId and SubjectId.
                        crow = dtc.Select("CourseSubjectTrialId=" & dtp.Rows(i)!CourseSubjectTrialId)
                        For j As Integer = 0 To crow.Count - 1
                            If dtStud.Select("CourseSubjectId=" & dtp.Rows(i)!CourseSubjectId & " And SubjectId=" & crow(j)!SubjectId).Count > 0 Then
                                cnode = New TreeNode
                                cnode.Text = crow(j)!SubjectName
                                cnode.Tag = crow(j)!SubjectId
                                pnode.Nodes.Add(cnode)

                                ' Every option node draws on the same trial's tool rows, and a
                                ' tool is kept only where the power row also matches ToolId. With
                                ' two options and three tools, each option can get up to three
                                ' tool nodes.
                                lrow = dtl.Select("CourseSubjectTrialId=" & dtp.Rows(i)!CourseSubjectTrialId)
                                For k As Integer = 0 To lrow.Count - 1
                                    If dtStud.Select("CourseSubjectId=" & dtp.Rows(i)!CourseSubjectId & " And SubjectId=" & crow(j)!SubjectId & " And ToolId=" & lrow(k)!ToolId).Count > 0 Then
                                        lnode = New TreeNode
                                        lnode.Text = lrow(k)!ToolName
                                        lnode.Tag = lrow(k)!ToolId
                                        cnode.Nodes.Add(lnode)
                                    End If
                                Next
                            End If
                        Next
                    ElseIf flag = 0 And flag2 = 1 Then
                        ' Tools of a subject that is not optional go straight under the subject
                        ' node. In fillMenulevel's user branch dtl was already limited to the
                        ' user's tools, so no check is made here.
                        lrow = dtl.Select("CourseSubjectTrialId=" & dtp.Rows(i)!CourseSubjectTrialId)
                        For l As Integer = 0 To lrow.Count - 1
                            lnode = New TreeNode
                            lnode.Text = lrow(l)!ToolName
                            lnode.Tag = lrow(l)!ToolId
                            pnode.Nodes.Add(lnode)
                        Next
                    End If
                End If
            Next
        Else
            ' Without a selected user the same layout is built, but every option and tool row
            ' found for the trial is added.
            For i As Integer = 0 To dtp.Rows.Count - 1
                Dim flag As Integer = 0
                Dim flag2 As Integer = 0
                If checkOptionalSubject(dtp.Rows(i)!CourseSubjectId) Then
                    If chkOptAlloted(dtp.Rows(i)!CourseSubjectId) Then
                        flag = 1
                    End If

                Else
                    flag2 = 1
                End If

                If (flag = 1 And flag2 = 0) Or (flag2 = 1 And flag = 0) Then
                    pnode = New TreeNode
                    pnode.Text = dtp.Rows(i)!SubjectName
                    pnode.Tag = dtp.Rows(i)!CourseSubjectTrialId
                    treeName.Nodes.Add(pnode)

                    If flag = 1 And flag2 = 0 Then
                        crow = dtc.Select("CourseSubjectTrialId=" & dtp.Rows(i)!CourseSubjectTrialId)
                        For j As Integer = 0 To crow.Count - 1
                            cnode = New TreeNode
                            cnode.Text = crow(j)!SubjectName
                            cnode.Tag = crow(j)!SubjectId
                            pnode.Nodes.Add(cnode)

                            lrow = dtl.Select("CourseSubjectTrialId=" & dtp.Rows(i)!CourseSubjectTrialId)
                            For k As Integer = 0 To lrow.Count - 1
                                lnode = New TreeNode
                                lnode.Text = lrow(k)!ToolName
                                lnode.Tag = lrow(k)!ToolId
                                cnode.Nodes.Add(lnode)

                            Next
                        Next
                    ElseIf flag = 0 And flag2 = 1 Then
                        lrow = dtl.Select("CourseSubjectTrialId=" & dtp.Rows(i)!CourseSubjectTrialId)
                        For l As Integer = 0 To lrow.Count - 1
                            lnode = New TreeNode
                            lnode.Text = lrow(l)!ToolName
                            lnode.Tag = lrow(l)!ToolId
                            pnode.Nodes.Add(lnode)
                        Next
                    End If
                End If
            Next
        End If
        ' Collapsing leaves only the subject level open after each rebuild.
        If treeName.Nodes.Count > 0 Then treeName.CollapseAll()
    End Sub
    ''' <summary>
    ''' Stops at the first node that still has a checked direct child; otherwise it unchecks the
    ''' node and moves to the parent. The walk ends after the root, whose Parent is Nothing.
    ''' </summary>
    Public Sub UncheckParent(ByVal PPnode As TreeNode)
        'If no child node is checked, uncheck this node and walk up to its parents.
        Dim pnode As TreeNode = PPnode
        If (pnode IsNot Nothing) Then
            For Each enode As TreeNode In pnode.Nodes
                If (enode.Checked) Then
                    Exit Sub
                End If
            Next
            ' The AfterCheck handler is detached while Checked is cleared, so this change does not
            ' run tvAvoidStructure_AfterCheck again. It is reattached before the recursion
            ' continues upward.
            RemoveHandler pnode.TreeView.AfterCheck, AddressOf tvAvoidStructure_AfterCheck
            pnode.Checked = False
            AddHandler pnode.TreeView.AfterCheck, AddressOf tvAvoidStructure_AfterCheck
            UncheckParent(pnode.Parent)
        End If
    End Sub
    ''' <summary>
    ''' Builds the division list used in the SQL IN clauses. For -9999 it lists every listed
    ''' division, for -9998 it uses customCourseId, and otherwise it takes the single selected
    ''' value.
    ''' </summary>
    Private Sub getDivisionId()
        cboDivision.Tag = ""
        If cboDivision.SelectedValue = -9999 Then
            ' Items 0 and 1 are skipped, and from index 2 the Id values are joined with ", ". Ids
            ' 3, 5 and 7 at indexes 2 to 4 give "3, 5, 7".
            For i As Integer = 2 To cboDivision.Items.Count - 1

                If i = 2 Then
                    Dim row As System.Data.DataRowView = CType(cboDivision.Items(i), System.Data.DataRowView)
                    cboDivision.Tag = row("Id").ToString
                Else
                    Dim row As System.Data.DataRowView = CType(cboDivision.Items(i), System.Data.DataRowView)
                    cboDivision.Tag += ", " & row("Id").ToString
                End If
            Next
        ElseIf cboDivision.SelectedValue = -9998 Then
            cboDivision.Tag = customCourseId
        Else
            cboDivision.Tag = cboDivision.SelectedValue
        End If
    End Sub
    Private Sub customOKk()
        ' strarray is grown to the number of items when it is shorter.
        ' After the loop, index is that count, and entries beyond it stay 0.
        Array.Clear(strarray, 0, strarray.Length)
        ' ReDim without Preserve creates a fresh array sized to the item count, so every checked
        ' item has a slot.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        ' Checked items are packed at the front. With five items where the second and fourth are
        ' checked, their second-column texts land in strarray(0) and strarray(1), and index ends
        ' at 2.
        For i As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then
                strarray(index) = lstCustom.Items(i).SubItems(1).Text
                index += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clear removes the rows of every table in dsCustom, and then one more table is added on each
    ''' call. Tables(0) gets the Name, Condition and Id columns only while it has no columns, so its
    ''' schema is set once.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        If dsCustom.Tables(0).Columns.Count <= 0 Then
            dsCustom.Tables(0).Columns.Add("Name")
            dsCustom.Tables(0).Columns.Add("Condition")
            dsCustom.Tables(0).Columns.Add("Id")
        End If
    End Sub
End Class
