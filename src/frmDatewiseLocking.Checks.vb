' Validates the date-wise locking form's selections before an unlock or a save. isValidUnlock and
' isValidSave check, in order, the course, assessment type, term and assessment combo boxes, then
' the parent data and the subject tree. Each stops at the first failed rule, shows a message
' through uMsgE, focuses a control and returns False. Subject-status queries on conSchool decide
' whether a subject counts as optional ("O"), and validMenuCheck then checks one level deeper in
' the tree. dtParent, dtFill and tvAvoidStructure must already be filled when these run.
Imports System.Data.OleDb
Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when at least one student in the divisions listed in cboDivision.Tag has an
    ''' option row for this course subject. The Tag text is placed straight into an IN list, so it
    ''' must hold comma-separated division IDs.
    ''' </summary>
    Private Function chkOptAlloted(ByVal courseSubId As Int64) As Boolean

        Dim oleCmd As New OleDbCommand
        Dim strSlt As String = "SELECT USAStudentOptions.CourseSubjectId, Students.DivisionID" & vbCrLf & _
                               "FROM USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo" & vbCrLf & _
                               "WHERE (((USAStudentOptions.CourseSubjectId)=" & courseSubId & ") AND ((Students.DivisionID) in (" & cboDivision.Tag & ")))"
        ' Only whether any row exists matters; the selected columns are never read.
        If getDataTable(strSlt, conSchool, Nothing).Rows.Count > 0 Then

            Return True

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads the SubjectStatus of the subject behind a course subject. ExecuteScalar returns the
    ''' first column of the first row, and only status "O" yields True.
    ''' </summary>
    Private Function checkOptionalSubject(ByVal courseSubId As Int64) As Boolean
        Dim sltStr As String = "SELECT USASubjectMaster.SubjectStatus" & vbCrLf & _
                "                FROM USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf & _
                "                WHERE (((USACourseSubject.CourseSubjectId)=" & courseSubId & "))"
        Dim oledbCommand As New OleDbCommand(sltStr, conSchool)
        Dim state As Object = oledbCommand.ExecuteScalar
        If state = "O" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Does the same optional-subject test as checkOptionalSubject, but starts from a trial id and
    ''' joins back through assessment and course subject to the subject master.
    ''' </summary>
    Private Function checkOptSubject(ByVal courseSubTrId As Int64) As Boolean

        Dim sltStr As String = "SELECT Distinct USASubjectMaster.SubjectStatus" & vbCrLf & _
                         "                         FROM USASubjectMaster RIGHT JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf & _
                         "                         WHERE  (USACourseSubjectTrial.CourseSubjectTrialId = " & courseSubTrId & ") "

        Dim oledbCommand As New OleDbCommand(sltStr, conSchool)
        ' DISTINCT removes duplicate statuses, but only the first returned row is read.
        Dim state As Object = oledbCommand.ExecuteScalar

        If state = "O" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''TOT subject wise sel chk
    Private Function isValidUnlock() As Boolean

        ' A SelectedValue of -99999 is rejected in the same way for each of the four combos, in
        ' this fixed order.
        If cboCourse.SelectedValue = -99999L Then
            uMsgE("Select Course")
            cboCourse.Select()
            Return False
        End If

        If cboAssessment.SelectedValue = -99999L Then
            uMsgE("Select Assessment Type")
            cboAssessment.Select()
            Return False
        End If

        If cboTerm.SelectedValue = -99999L Then
            uMsgE("Select Term")
            cboTerm.Select()
            Return False
        End If

        If cboTrial.SelectedValue = -99999L Then
            uMsgE("Select Assessment")
            cboTrial.Select()
            Return False
        End If

        ' isParent returns True when dtParent is empty, so True here means there is nothing to
        ' work on.
        If isParent() = True Then
            uMsgE("No data for specified conditon")
            Return False
        End If

        ''TOT subject wise sel chk
        If validMenuCheck(tvAvoidStructure) = True Then
            ' validMenuCheck returns True when the tree selection is incomplete, so True blocks
            ' the unlock.
            uMsgE("Select Subject Or Tool")
            btnUnlock.Focus()
            Return False
        End If

        ' Unlocking also needs rows in dtFill, which isValidSave does not check.
        If dtFill.Rows.Count = 0 Then
            uMsgE("No data for specified conditon")
            btnUnlock.Focus()
            Return False
        End If

        Return True

    End Function

    Private Function isValidSave() As Boolean

        If cboCourse.SelectedValue = -99999L Then
            uMsgE("Select Course")
            cboCourse.Select()
            Return False
        End If

        If cboAssessment.SelectedValue = -99999L Then
            uMsgE("Select Assessment Type")
            cboAssessment.Select()
            Return False
        End If

        If cboTerm.SelectedValue = -99999L Then
            uMsgE("Select Term")
            cboTerm.Select()
            Return False
        End If

        If cboTrial.SelectedValue = -99999L Then
            uMsgE("Select Assessment")
            cboTrial.Select()
            Return False
        End If

        ' Date.Compare is positive when the server date is later than the picked date. For
        ' example, picking the day before the server date is rejected, and the picker is reset to
        ' the server date.
        If Date.Compare(CDate(getServerDate()), Convert.ToDateTime(dtpDate.Value)) > 0 Then
            uMsgE("Invalid Date")
            dtpDate.Select()
            dtpDate.Value = CDate(getServerDate())
            Return False
        End If

        If isParent() = True Then
            uMsgE("No data for specified conditon")
            Return False
        End If

        ''TOT subject wise sel chk
        If validMenuCheck(tvAvoidStructure) = True Then
            uMsgE("Select Subject Or Tool")
            btnUnlock.Focus()
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Returns True when dtParent has no rows.
    ''' </summary>
    Private Function isParent() As Boolean
        If dtParent.Rows.Count = 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Walks the top-level nodes, whose Tag is passed as a trial id. A checked node with children
    ''' needs at least one checked child. For optional subjects, each checked child that has
    ''' children also needs a checked grandchild. Returns True on the first failure, or when no top
    ''' node is checked.
    ''' </summary>
    Private Function validMenuCheck(ByVal treeName As TreeView) As Boolean
        Dim voidStr As Boolean : Dim checkOpt As String = ""
        Dim nodeExpand As TreeNode
        Dim nodeExpandChild As TreeNode
        Dim count As Boolean = True
        Dim modCount As Integer = 0
        For i As Integer = 0 To treeName.Nodes.Count - 1
            checkOpt = "N"
            nodeExpand = New TreeNode
            nodeExpand = treeName.Nodes(i)
            ' Runs one database query for each top-level node, checked or not.
            If checkOptSubject(nodeExpand.Tag) = True Then
                checkOpt = "O"
            Else
                checkOpt = "N"
            End If
            If checkOpt = "O" Then
                If nodeExpand.Checked = True Then
                    ' modCount counts the checked top-level nodes.
                    modCount = modCount + 1
                    Dim selCheck As Int32 = 0
                    If nodeExpand.Nodes.Count > 0 Then
                        For k As Integer = 0 To nodeExpand.Nodes.Count - 1
                            nodeExpandChild = New TreeNode
                            nodeExpandChild = nodeExpand.Nodes(k)
                            If nodeExpandChild.Checked = True Then
                                selCheck = selCheck + 1
                                Dim trCheck As Int32 = 0
                                ' Only the optional branch looks at this third level.
                                If nodeExpandChild.Nodes.Count > 0 Then
                                    For l As Integer = 0 To nodeExpandChild.Nodes.Count - 1
                                        Dim nodeExpandTr As New TreeNode
                                        If nodeExpandChild.Nodes(l).Checked = True Then
                                            trCheck = trCheck + 1
                                        End If
                                    Next
                                    If trCheck = 0 Then
                                        count = False
                                        ' The jump skips the remaining nodes, because one failure
                                        ' is enough.
                                        GoTo ExtVal
                                    End If
                                End If
                            End If
                        Next
                        If selCheck = 0 Then
                            count = False
                            GoTo ExtVal
                        End If
                    End If
                End If
            Else
                ' For non-optional subjects only the first two levels are checked.
                If nodeExpand.Checked = True Then
                    modCount = modCount + 1
                    Dim selCheck As Int32 = 0
                    If nodeExpand.Nodes.Count > 0 Then
                        For k As Integer = 0 To nodeExpand.Nodes.Count - 1
                            nodeExpandChild = New TreeNode
                            nodeExpandChild = nodeExpand.Nodes(k)
                            If nodeExpandChild.Checked = True Then
                                selCheck = selCheck + 1
                            End If
                        Next
                        If selCheck = 0 Then
                            count = False
                            GoTo ExtVal
                        End If
                    End If
                End If
            End If
        Next
ExtVal:
        ' Example: if no top-level node is checked, modCount stays 0, count becomes False and the
        ' function returns True, so the caller shows "Select Subject Or Tool".
        If modCount = 0 Then
            count = False
        End If
        ' The result is inverted: True means invalid.
        If count = False Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
