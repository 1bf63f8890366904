' Turns the checked state of tvAvoidStructure into three DataTables and then tests them against
' dtFill for records that already exist. getSubjects must run first: it clears and refills
' dtUsrPwrFnl (one row per checked subject), dtUsrPwrFnlOpt (one row per checked option of an
' optional subject) and dtUsrPwrFnlTool (one row per checked tool). chkIfExist then reads those
' tables and matches their rows against dtFill. A subject counts as optional when
' checkOptionalSubject says so; in that case its children are options and its grandchildren are
' tools. For any other subject the children are tools. uMsgBoxDelete is a separate Yes/No
' confirmation for unlocking.
Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form


    Private Sub getSubjects()
        Dim tnChild As New System.Windows.Forms.TreeNode
        Dim tnOptChild As New System.Windows.Forms.TreeNode
        Dim tnTool As New System.Windows.Forms.TreeNode
        Dim subjectId As Integer
        Dim SubOrOpt As String = ""
        ' The schema is rebuilt on every call, so the tables hold only the current tree state. The
        ' columns are added without a type, so they are String columns and every value, flags
        ' included, is stored as text.
        dtUsrPwrFnl.Columns.Clear()
        dtUsrPwrFnl.Columns.Add("CourseSubjectTrialId")
        dtUsrPwrFnl.Columns.Add("CourseSubjectId")
        dtUsrPwrFnl.Columns.Add("Option")
        dtUsrPwrFnl.Columns.Add("Tool")
        dtUsrPwrFnl.Rows.Clear()

        dtUsrPwrFnlOpt.Columns.Clear()
        dtUsrPwrFnlOpt.Columns.Add("CourseSubjectTrialId")
        dtUsrPwrFnlOpt.Columns.Add("CourseSubjectId")
        dtUsrPwrFnlOpt.Columns.Add("SubjectId")
        dtUsrPwrFnlOpt.Columns.Add("Tool")
        dtUsrPwrFnlOpt.Rows.Clear()

        dtUsrPwrFnlTool.Columns.Clear()
        dtUsrPwrFnlTool.Columns.Add("CourseSubjectTrialId")
        dtUsrPwrFnlTool.Columns.Add("CourseSubjectId")
        dtUsrPwrFnlTool.Columns.Add("SubjectId")
        dtUsrPwrFnlTool.Columns.Add("ToolId")
        dtUsrPwrFnlTool.Rows.Clear()

        ' Each top-level node is one subject entry, and its Tag holds the CourseSubjectTrialId.
        For j As Integer = 0 To tvAvoidStructure.Nodes.Count - 1
            Dim parentOption As Integer = 0
            Dim parentTool As Integer = 0
            subjectId = 0
            tnChild = New System.Windows.Forms.TreeNode
            SubOrOpt = "N"

            tnChild = tvAvoidStructure.Nodes(j)
            ' The Tag is pasted straight into the filter. If dtParent has no matching row,
            ' subjectId stays 0 and that 0 is what checkOptionalSubject receives.
            Dim Rows() As DataRow = Me.dtParent.Select("CourseSubjectTrialId=" & tnChild.Tag)
            If Rows.Count > 0 Then subjectId = Rows(0)("CourseSubjectId")

            If checkOptionalSubject(subjectId) = True Then
                SubOrOpt = "O"
            Else

                SubOrOpt = "N"
            End If

            If SubOrOpt = "O" Then
                ' An unchecked subject node adds nothing to any of the three tables, whatever its
                ' children's state.
                If tnChild.Checked = True Then
                    If tnChild.Nodes.Count > 0 Then

                        ' parentOption becomes 1 whenever the node has children, even if none of
                        ' those children is checked.
                        parentOption = 1
                        For i As Integer = 0 To tnChild.Nodes.Count - 1
                            tnOptChild = New System.Windows.Forms.TreeNode
                            tnOptChild = tnChild.Nodes(i)
                            If tnOptChild.Checked = True Then
                                If tnOptChild.Nodes.Count > 0 Then

                                    ' For example, subject Tag 5 (course subject 12) with option
                                    ' 30 checked and tool 7 checked gives the option row
                                    ' (5,12,30,1) and the tool row (5,12,30,7).
                                    parentTool = 1
                                    dtUsrPwrFnlOpt.Rows.Add(tnChild.Tag, subjectId, tnOptChild.Tag, parentTool)
                                    For k As Integer = 0 To tnOptChild.Nodes.Count - 1
                                        tnTool = New System.Windows.Forms.TreeNode
                                        tnTool = tnOptChild.Nodes(k)
                                        If tnTool.Checked = True Then
                                            dtUsrPwrFnlTool.Rows.Add(tnChild.Tag, subjectId, tnOptChild.Tag, tnTool.Tag)
                                        End If
                                    Next
                                Else

                                    ' A checked option without children still gets a row, with its
                                    ' tool flag set to 0.
                                    parentTool = 0
                                    dtUsrPwrFnlOpt.Rows.Add(tnChild.Tag, subjectId, tnOptChild.Tag, parentTool)
                                End If
                            End If
                        Next
                    Else
                        parentOption = 0
                    End If

                    ' parentTool here holds the value set by the last checked option in the loop.
                    ' It is 0 if no option was checked or the node had no children, so the earlier
                    ' example yields (5,12,1,1).
                    dtUsrPwrFnl.Rows.Add(tnChild.Tag, subjectId, parentOption, parentTool)
                End If
            Else
                If tnChild.Checked = True Then
                    parentOption = 0
                    parentTool = 0
                    If tnChild.Nodes.Count > 0 Then
                        ' For a non-optional subject, parentTool is 1 as soon as the node has
                        ' children, even if none of the tools is checked.
                        parentTool = 1
                        For k As Integer = 0 To tnChild.Nodes.Count - 1
                            tnTool = New System.Windows.Forms.TreeNode
                            tnTool = tnChild.Nodes(k)
                            If tnTool.Checked = True Then
                                ' DBNull in SubjectId marks a tool that belongs directly to a
                                ' subject. chkIfExist uses this to decide whether to filter on
                                ' Optsubid.
                                dtUsrPwrFnlTool.Rows.Add(tnChild.Tag, subjectId, DBNull.Value, tnTool.Tag)
                            End If
                        Next

                    End If
                    dtUsrPwrFnl.Rows.Add(tnChild.Tag, subjectId, parentOption, parentTool)
                End If
            End If
        Next
    End Sub
    Public Function uMsgBoxDelete(ByVal DeleteName As String) As Boolean
        Dim bReturn As Boolean
        ' Returns True only when Yes is pressed. DefaultButton2 makes No the default button, so
        ' pressing Enter does not confirm.
        If MsgBox("Are you sure you want to Unlock ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm Datewise Locking Unlock") = MsgBoxResult.Yes Then
            bReturn = True
        Else
            bReturn = False
        End If
        uMsgBoxDelete = bReturn
    End Function

    ''' <summary>
    ''' Returns True if dtFill already holds a record covering the current selection. Only the most
    ''' specific non-empty table is checked: tools first, then options, then subjects, because of
    ''' the ElseIf chain.
    ''' </summary>
    Private Function chkIfExist() As Boolean
        Dim result As Boolean
        Dim count As Integer = 0
        If (dtUsrPwrFnlTool.Rows.Count > 0) Then
            For i As Integer = 0 To dtUsrPwrFnlTool.Rows.Count - 1
                Dim Rows() As DataRow
                If Not (IsDBNull(dtUsrPwrFnlTool.Rows(i).Item("SubjectId"))) Then
                    ' The filter is built by concatenation, e.g. "CourseSubjectTrialId = 5 And
                    ' CourseSubjectId=12 And Optsubid=30 And ToolId=7". Because the values are
                    ' inserted unquoted, they must be numeric text.
                    Rows = dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectId") & " And Optsubid=" & dtUsrPwrFnlTool.Rows(i).Item("SubjectId") & " And ToolId=" & dtUsrPwrFnlTool.Rows(i).Item("ToolId"))
                Else
                    Rows = dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectId") & " And ToolId=" & dtUsrPwrFnlTool.Rows(i).Item("ToolId"))
                End If
                If Rows.Count > 0 Then
                    count = 1
                Else
                    ' When a tool has no exact match, it still counts as existing if dtFill has
                    ' rows for the same subject or option but none of them carries a ToolId. Such
                    ' a row covers the whole subject or option.
                    If Not (IsDBNull(dtUsrPwrFnlTool.Rows(i).Item("SubjectId"))) Then
                        If (dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectId") & " And Optsubid=" & dtUsrPwrFnlTool.Rows(i).Item("SubjectId") & " And ToolId is not null").Count = 0) Then
                            If (dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectId") & " And Optsubid=" & dtUsrPwrFnlTool.Rows(i).Item("SubjectId")).Count > 0) Then
                                count = 1
                            End If
                        End If
                    Else
                        If (dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectId") & " And ToolId is not null").Count = 0) Then
                            If (dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlTool.Rows(i).Item("CourseSubjectId")).Count > 0) Then
                                count = 1
                            End If
                        End If
                    End If

                End If
            Next
        ElseIf (dtUsrPwrFnlOpt.Rows.Count > 0) Then
            For i As Integer = 0 To dtUsrPwrFnlOpt.Rows.Count - 1
                ' The first pass looks for an exact option match. Any single hit is enough.
                Dim Rows() As DataRow = dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlOpt.Rows(i).Item("CourseSubjectId") & " And Optsubid=" & dtUsrPwrFnlOpt.Rows(i).Item("SubjectId"))

                If Rows.Count > 0 Then
                    count = 1
                End If
            Next
            ' The fallback runs only when no option matched exactly. A subject-level record counts
            ' only if dtFill has no option-specific row for that subject.
            If count = 0 Then
                For i As Integer = 0 To dtUsrPwrFnlOpt.Rows.Count - 1
                    If (dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlOpt.Rows(i).Item("CourseSubjectId") & " And Optsubid is not null").Count = 0) Then
                        If (dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnlOpt.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnlOpt.Rows(i).Item("CourseSubjectId")).Count > 0) Then
                            count = 1
                        End If
                    End If

                Next
            End If
        ElseIf (dtUsrPwrFnl.Rows.Count > 0) Then
            ' At subject level, any dtFill row with the same trial and course subject ids counts,
            ' whether or not it names an option or tool.
            For i As Integer = 0 To dtUsrPwrFnl.Rows.Count - 1
                Dim Rows() As DataRow = dtFill.Select("CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i).Item("CourseSubjectTrialId") & " And CourseSubjectId=" & dtUsrPwrFnl.Rows(i).Item("CourseSubjectId"))
                If Rows.Count > 0 Then
                    count = 1
                End If
            Next
        End If
        ' count works as a flag; it is only ever set to 1, never incremented.
        If count > 0 Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function
End Class
