' Cancels an earlier mark upload for the term, trial, assessment and part chosen on the form,
' working row by row over the user table dtUsers. A first pass only looks up and counts the rows
' for which isExistingRecord returns True on a USAUploadMark condition with status Y. That
' condition is narrowed by sub-subject, by subject or by the tools that match a trial tool. A
' second pass repeats the same per-row matching, advances a progress bar and, for each row whose
' user and subject names resolve, calls deleteUploadedFiles and then, depending on CancelStatus,
' deleteUpldMrk. Each row hands its identifiers to these helpers through form fields such as
' optSubId, courseSubid, divisionId, userId, ToolId, SubSubjectId, dtTempTool, list and
' CancelStatus, so those fields must be set before the helpers run. The first pass's count then
' chooses between the success path (log, message, refill) and the "nothing to remove" message.
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WinForms
Imports System.Collections.Generic
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both passes decode each row the same way and match tools the same way, so a change to the
    ''' matching rules belongs in both. Otherwise the first pass's count, which picks the closing
    ''' message, no longer describes what the second pass deleted.
    ''' </summary>
    Private Sub CancelUploading()

        ' Counts the dtUsers rows for which the first pass found an upload record. Only whether it
        ' is above zero matters at the end: with two such rows it is 2 and the success path runs.
        Dim deletedFileCount As Integer = 0
        ' step1 is the share of the bar each row adds and step2 is the running total. Both are
        ' Decimal so the sum ends close to 100 after the last row.
        Dim step1 As Decimal = CDec(0)
        Dim step2 As Decimal = CDec(0)
        ' Holds step2 rounded to a whole percent for the bar and its label.
        Dim iVal As Integer = 0
        ' An empty table skips both passes, so the division that sets step1 is not reached with a
        ' row count of zero.
        If dtUsers.Rows.Count > 0 Then
            deletedFileCount = 0
            courseSubid = 0
            courseid = 0
            userId = 0
            divisionId = 0
            coursePartid = 0
            ' First pass: it only calls lookups and isExistingRecord. All the deleting calls sit
            ' in the second pass.
            For i = 0 To dtUsers.Rows.Count - 1
                ' Each row starts from zero, so a DBNull SubjectId, ToolId or SubSubjectId leaves
                ' 0 instead of the previous row's value. That 0 then selects the no-subject,
                ' no-tool or no-sub-subject branch.
                optSubId = 0
                list.Clear()
                ToolId = 0
                courseSubid = 0
                SubSubjectId = 0
                If IsDBNull(dtUsers.Rows(i).Item("SubjectId")) = False Then
                    optSubId = CInt(dtUsers.Rows(i).Item("SubjectId"))
                End If
                If IsDBNull(dtUsers.Rows(i).Item("ToolId")) = False Then
                    ToolId = CInt(dtUsers.Rows(i).Item("ToolId"))
                End If
                ' These five columns are converted with CInt and no DBNull check, so the code
                ' expects them to be filled in every row.
                courseSubid = CInt(dtUsers.Rows(i).Item("CourseSubjectId"))
                courseid = CInt(dtUsers.Rows(i).Item("CourseId"))
                userId = CInt(dtUsers.Rows(i).Item("UserId"))
                divisionId = CInt(dtUsers.Rows(i).Item("DivisionId"))
                coursePartid = CInt(dtUsers.Rows(i).Item("CoursePartId"))
                If IsDBNull(dtUsers.Rows(i).Item("SubSubjectId")) = False Then
                    SubSubjectId = CInt(dtUsers.Rows(i).Item("SubSubjectId"))
                End If
                ' Branch order: a non-zero SubSubjectId filters by sub-subject. Otherwise a
                ' positive ToolId starts tool matching. Otherwise only subject and course subject
                ' narrow the check.
                If SubSubjectId = 0 Then
                    If ToolId > 0 Then
                        Dim toolidVal As String = ""
                        Dim coursesubtooltrialidVal As String = ""
                        ' dtTempTool is a form field rebuilt for each tool row. Its ToolId column
                        ' is added without a type, so it holds text and the values are turned back
                        ' into numbers with CInt.
                        dtTempTool = New DataTable
                        dtTempTool.Columns.Add("ToolId")

                        ' Gathers the tools of every dtUsers row that shares this row's course
                        ' subject, course, user, division and course part, this row included. For
                        ' example, a user with rows for tools 4 and 7 on one course subject yields
                        ' two tool rows, whichever of the two rows is being visited.
                        For j = 0 To dtUsers.Rows.Count - 1
                            If optSubId > 0 Then
                                ' With a subject set, a row must also have the same non-null
                                ' SubjectId and a non-null ToolId to add its tool.
                                If IsDBNull(dtUsers.Rows(j).Item("SubjectId")) = False AndAlso courseSubid = dtUsers.Rows(j).Item("CourseSubjectId") And courseid = dtUsers.Rows(j).Item("CourseId") And userId = dtUsers.Rows(j).Item("UserId") And divisionId = dtUsers.Rows(j).Item("DivisionId") And coursePartid = dtUsers.Rows(j).Item("CoursePartId") AndAlso optSubId = dtUsers.Rows(j).Item("SubjectId") And (Not IsDBNull(dtUsers.Rows(j).Item("ToolId"))) Then
                                    dtTempTool.Rows.Add(dtUsers.Rows(j).Item("ToolId"))
                                End If
                            Else
                                ' Without a subject, SubjectId is not compared, so tools from rows
                                ' of any subject under the same course subject are gathered.
                                If courseSubid = dtUsers.Rows(j).Item("CourseSubjectId") And courseid = dtUsers.Rows(j).Item("CourseId") And userId = dtUsers.Rows(j).Item("UserId") And divisionId = dtUsers.Rows(j).Item("DivisionId") And coursePartid = dtUsers.Rows(j).Item("CoursePartId") And (Not IsDBNull(dtUsers.Rows(j).Item("ToolId"))) Then
                                    dtTempTool.Rows.Add(dtUsers.Rows(j).Item("ToolId"))
                                End If
                            End If
                        Next
                        ' This column is added after the tool rows exist, so each row holds DBNull
                        ' here until the lookup below fills it.
                        dtTempTool.Columns.Add("CourseSubjectTrialToolId")

                        Dim cmdLgTrlToolId As New OleDbCommand
                        For k = 0 To dtTempTool.Rows.Count - 1
                            ' Finds the trial tool id for this tool under the selected assessment,
                            ' term, trial and part. It does so by joining course part, course
                            ' subject, assessment, trial and trial tool.
                            cmdLgTrlToolId = New OleDbCommand("SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId
                                                FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
                                                WHERE (((USACourseSubjectTrialTool.ToolId)=?) AND ((USACourseSubject.CourseSubjectId)=?) AND ((USACourseSubjectAssessment.AssessmentId)=?) AND ((USACourseSubjectTrial.TermId)=?) AND ((USACourseSubjectTrial.TrialId)=?) AND ((USACoursePart.PartId)=?))", conSchool)
                            ' OleDb binds the ? markers by position and ignores these names, so
                            ' the six AddWithValue calls must stay in the same order as the WHERE
                            ' clause.
                            cmdLgTrlToolId.Parameters.AddWithValue("@ToolId", CInt(dtTempTool.Rows(k)("ToolId")))
                            cmdLgTrlToolId.Parameters.AddWithValue("@CourseSubjectId", courseSubid)
                            cmdLgTrlToolId.Parameters.AddWithValue("@AssessmentId", CInt(cboAssessment.SelectedValue))
                            cmdLgTrlToolId.Parameters.AddWithValue("@TermId", CInt(cboTerm.SelectedValue))
                            cmdLgTrlToolId.Parameters.AddWithValue("@TrialId", CInt(cboTrial.SelectedValue))
                            cmdLgTrlToolId.Parameters.AddWithValue("@PartId", CInt(cboPart.SelectedValue))
                            ' ExecuteScalar returns Nothing when the join finds no row, and such
                            ' tools keep DBNull and are dropped below. Matched ToolIds also go
                            ' into the shared list, which was cleared at the top of this row, so
                            ' it holds only this row's matches.
                            If cmdLgTrlToolId.ExecuteScalar IsNot Nothing Then
                                dtTempTool.Rows(k)("CourseSubjectTrialToolId") = cmdLgTrlToolId.ExecuteScalar
                                list.Add(CInt(dtTempTool.Rows(k)("ToolId")))
                            End If
                        Next
                        ' cnt is the number of tools that found a trial tool. After the filtering
                        ' below it equals the row count of dtTempTool, and it decides where commas
                        ' go.
                        Dim cnt As Integer = 0
                        For k = 0 To dtTempTool.Rows.Count - 1
                            If IsDBNull(dtTempTool.Rows(k)("CourseSubjectTrialToolId")) = False Then
                                cnt += 1
                            End If

                        Next
                        ' Keeps only the matched tools by copying, clearing and re-importing
                        ' rather than removing rows while looping. dtTempTool stays the same
                        ' object with its columns intact.
                        Dim dttoolTemp2 As DataTable = dtTempTool.Copy

                        dtTempTool.Rows.Clear()
                        If dttoolTemp2.Rows.Count > 0 Then
                            For m = 0 To dttoolTemp2.Rows.Count - 1
                                If IsDBNull(dttoolTemp2.Rows(m).Item("CourseSubjectTrialToolId")) = False Then
                                    dtTempTool.ImportRow(dttoolTemp2.Rows(m))
                                End If
                            Next
                        End If

                        ' When no tool matched, the Else branch falls back to the plain check with
                        ' no tool filter.
                        If dtTempTool.Rows.Count > 0 Then
                            For n = 0 To dtTempTool.Rows.Count - 1
                                If IsDBNull(dtTempTool.Rows(n)("CourseSubjectTrialToolId")) = False Then
                                    toolidVal += dtTempTool.Rows(n)("ToolId").ToString()
                                    ' A comma follows each entry but the last. With tools 4 and 7
                                    ' matched, cnt is 2: n = 0 adds "4," and n = 1 adds "7",
                                    ' giving "4,7" for the IN list. Trial tool ids are joined the
                                    ' same way.
                                    toolidVal += If(n < cnt - 1, ",", String.Empty)

                                    coursesubtooltrialidVal += dtTempTool.Rows(n)("CourseSubjectTrialToolId").ToString()
                                    coursesubtooltrialidVal += If(n < cnt - 1, ",", String.Empty)

                                End If

                            Next
                            ' dttolCount is compared as it stands after checkTool() runs. When it
                            ' has no more rows than the matched tools, the check ignores tools;
                            ' otherwise it is limited to the matched ToolIds.
                            checkTool()
                            If dttolCount.Rows.Count <= dtTempTool.Rows.Count Then
                                If optSubId = CDec(0) Then
                                    ' Values are joined into the condition text, and Chr(34) wraps
                                    ' the status in double quotes, so the condition ends with
                                    ' UploadStatus="Y".
                                    If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                        deletedFileCount = deletedFileCount + 1
                                    End If
                                Else
                                    If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                        deletedFileCount = deletedFileCount + 1
                                    End If
                                End If
                            Else
                                If optSubId = CDec(0) Then
                                    ' First looks for records of the matched tools. If none exist,
                                    ' it tries records with a null ToolId, so uploads made without
                                    ' a tool still count.
                                    If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " And USAUploadMark.ToolId IN " & "(" & toolidVal & ") AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                        deletedFileCount = deletedFileCount + 1
                                    ElseIf isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " And ToolId IS Null AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                        deletedFileCount = deletedFileCount + 1

                                    End If
                                Else
                                    If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " And USAUploadMark.ToolId IN " & "(" & toolidVal & ") AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                        deletedFileCount = deletedFileCount + 1
                                    ElseIf isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " And ToolId IS Null AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                        deletedFileCount = deletedFileCount + 1
                                    End If
                                End If

                            End If
                        Else
                            ' No tool matched a trial tool for the selected combos, so this row is
                            ' counted with the same condition as a row with no tool.
                            If optSubId = CDec(0) Then
                                If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                    deletedFileCount = deletedFileCount + 1
                                End If
                            Else
                                If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                    deletedFileCount = deletedFileCount + 1
                                End If
                            End If
                        End If
                    Else
                        ' Row without a tool: counted by division, course subject, term and trial,
                        ' with SubjectId added only when one is set.
                        If optSubId = CDec(0) Then
                            If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                deletedFileCount = deletedFileCount + 1
                            End If
                        Else
                            If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND SubjectId=" & optSubId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                                deletedFileCount = deletedFileCount + 1
                            End If
                        End If
                    End If
                Else
                    ' A sub-subject row is checked by SubSubjectId in place of SubjectId and does
                    ' not go through tool matching.
                    If isExistingRecord("USAUploadMark", "DivisionId=" & divisionId & " AND CourseSubjectId=" & courseSubid & " AND SubSubjectId=" & SubSubjectId & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND UploadStatus=" & Chr(34) & "Y" & Chr(34) & " ", Nothing) = True Then
                        deletedFileCount = deletedFileCount + 1
                    End If
                End If
            Next
            ' Second pass: the same per-row decoding and tool matching as above, now with progress
            ' display and the deleting calls.
            step1 = CDec(0)
            step2 = CDec(0)
            ' Each row adds an equal share. With 3 rows step1 is about 33.33, so step2 reaches
            ' about 33.33, 66.67 and just under 100, shown after rounding as 33%, 67% and 100%.
            step1 = 100 / dtUsers.Rows.Count
            ' The progress controls stay hidden until the first row is processed, and the label is
            ' reset to 0% so an earlier run's value is not shown.
            pgbUpldMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            pgbUpldMrk.Minimum = 0
            pgbUpldMrk.Maximum = 100
            lblPer.Text = CStr(0) & "%"
            userId = 0
            For i = 0 To dtUsers.Rows.Count - 1
                list.Clear()
                optSubId = 0
                ToolId = 0
                courseSubid = 0
                SubSubjectId = 0
                If IsDBNull(dtUsers.Rows(i).Item("SubjectId")) = False Then
                    optSubId = CInt(dtUsers.Rows(i).Item("SubjectId"))
                End If
                If IsDBNull(dtUsers.Rows(i).Item("ToolId")) = False Then
                    ToolId = CInt(dtUsers.Rows(i).Item("ToolId"))
                End If
                courseSubid = CInt(dtUsers.Rows(i).Item("CourseSubjectId"))
                courseid = CInt(dtUsers.Rows(i).Item("CourseId"))
                userId = CInt(dtUsers.Rows(i).Item("UserId"))
                divisionId = CInt(dtUsers.Rows(i).Item("DivisionId"))
                coursePartid = CInt(dtUsers.Rows(i).Item("CoursePartId"))
                If IsDBNull(dtUsers.Rows(i).Item("SubSubjectId")) = False Then
                    SubSubjectId = CInt(dtUsers.Rows(i).Item("SubSubjectId"))
                End If
                ' Reset for each row, so deleteUpldMrk below runs for this row only if one of the
                ' calls made for this row sets CancelStatus to 1.
                CancelStatus = 0
                If SubSubjectId = 0 Then
                    If ToolId > 0 Then
                        ' Cleared first, so if getSubName or getUser leave them unset, the name
                        ' check below skips the row instead of reusing the previous row's names.
                        userName = Nothing
                        subName = Nothing
                        getSubName()
                        getUser(Nothing)
                        pgbUpldMrk.Visible = True
                        lblPer.Visible = True
                        ' Progress advances for every row, including one later skipped for missing
                        ' names, so the bar still ends near 100%.
                        step2 = step2 + step1
                        iVal = Convert.ToInt32(step2)
                        ' The cap keeps Value within Maximum, since a ProgressBar throws when
                        ' Value is set above it.
                        If step2 < CDec(100) Then
                            pgbUpldMrk.Value = iVal
                            lblPer.Text = CStr(iVal) & "%"
                        Else
                            pgbUpldMrk.Value = 100
                            lblPer.Text = CStr(100) & "%"
                        End If
                        ' In VB a string compared with Nothing is compared with the empty string,
                        ' so the row is processed only when both names are non-empty.
                        If userName <> Nothing And subName <> Nothing Then
                            lblUser.Visible = True
                            lblUser.Text = " "
                            lblUser.Text = userName & " - " & subName & " Processing"
                            Dim toolidVal As String = ""
                            Dim coursesubtooltrialidVal As String = ""
                            ' Rebuilds this row's tool table the same way as the first pass, so
                            ' both passes agree on which tools matched.
                            dtTempTool = New DataTable
                            dtTempTool.Columns.Add("ToolId")

                            For j = 0 To dtUsers.Rows.Count - 1
                                If optSubId > 0 Then
                                    If IsDBNull(dtUsers.Rows(j).Item("SubjectId")) = False AndAlso courseSubid = dtUsers.Rows(j).Item("CourseSubjectId") And courseid = dtUsers.Rows(j).Item("CourseId") And userId = dtUsers.Rows(j).Item("UserId") And divisionId = dtUsers.Rows(j).Item("DivisionId") And coursePartid = dtUsers.Rows(j).Item("CoursePartId") AndAlso optSubId = dtUsers.Rows(j).Item("SubjectId") And (Not IsDBNull(dtUsers.Rows(j).Item("ToolId"))) Then
                                        dtTempTool.Rows.Add(dtUsers.Rows(j).Item("ToolId"))
                                    End If
                                Else
                                    If courseSubid = dtUsers.Rows(j).Item("CourseSubjectId") And courseid = dtUsers.Rows(j).Item("CourseId") And userId = dtUsers.Rows(j).Item("UserId") And divisionId = dtUsers.Rows(j).Item("DivisionId") And coursePartid = dtUsers.Rows(j).Item("CoursePartId") And (Not IsDBNull(dtUsers.Rows(j).Item("ToolId"))) Then
                                        dtTempTool.Rows.Add(dtUsers.Rows(j).Item("ToolId"))
                                    End If
                                End If
                            Next
                            dtTempTool.Columns.Add("CourseSubjectTrialToolId")

                            Dim cmdLgTrlToolId As New OleDbCommand
                            For k = 0 To dtTempTool.Rows.Count - 1
                                cmdLgTrlToolId = New OleDbCommand("SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId
                                                FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
                                                WHERE (((USACourseSubjectTrialTool.ToolId)=?) AND ((USACourseSubject.CourseSubjectId)=?) AND ((USACourseSubjectAssessment.AssessmentId)=?) AND ((USACourseSubjectTrial.TermId)=?) AND ((USACourseSubjectTrial.TrialId)=?) AND ((USACoursePart.PartId)=?))", conSchool)
                                cmdLgTrlToolId.Parameters.AddWithValue("@ToolId", CInt(dtTempTool.Rows(k)("ToolId")))
                                cmdLgTrlToolId.Parameters.AddWithValue("@CourseSubjectId", courseSubid)
                                cmdLgTrlToolId.Parameters.AddWithValue("@AssessmentId", CInt(cboAssessment.SelectedValue))
                                cmdLgTrlToolId.Parameters.AddWithValue("@TermId", CInt(cboTerm.SelectedValue))
                                cmdLgTrlToolId.Parameters.AddWithValue("@TrialId", CInt(cboTrial.SelectedValue))
                                cmdLgTrlToolId.Parameters.AddWithValue("@PartId", CInt(cboPart.SelectedValue))
                                If cmdLgTrlToolId.ExecuteScalar IsNot Nothing Then
                                    dtTempTool.Rows(k)("CourseSubjectTrialToolId") = cmdLgTrlToolId.ExecuteScalar
                                    list.Add(CInt(dtTempTool.Rows(k)("ToolId")))
                                End If
                            Next
                            Dim cnt As Integer = 0
                            For k = 0 To dtTempTool.Rows.Count - 1
                                If IsDBNull(dtTempTool.Rows(k)("CourseSubjectTrialToolId")) = False Then
                                    cnt += 1
                                End If

                            Next
                            Dim dttoolTemp2 As DataTable = dtTempTool.Copy

                            dtTempTool.Rows.Clear()
                            If dttoolTemp2.Rows.Count > 0 Then
                                For m = 0 To dttoolTemp2.Rows.Count - 1
                                    If IsDBNull(dttoolTemp2.Rows(m).Item("CourseSubjectTrialToolId")) = False Then
                                        dtTempTool.ImportRow(dttoolTemp2.Rows(m))
                                    End If
                                Next
                            End If

                            ' With no matched tools, the row goes to deleteUpldMrk(Nothing), as a
                            ' row without a tool does.
                            If dtTempTool.Rows.Count > 0 Then
                                For n = 0 To dtTempTool.Rows.Count - 1
                                    If IsDBNull(dtTempTool.Rows(n)("CourseSubjectTrialToolId")) = False Then
                                        toolidVal += dtTempTool.Rows(n)("ToolId").ToString()
                                        toolidVal += If(n < cnt - 1, ",", String.Empty)

                                        coursesubtooltrialidVal += dtTempTool.Rows(n)("CourseSubjectTrialToolId").ToString()
                                        coursesubtooltrialidVal += If(n < cnt - 1, ",", String.Empty)

                                    End If

                                Next
                                ' deleteUpldMrk gets Nothing when dttolCount has no more rows than
                                ' the matched tools, and the comma-separated toolidVal otherwise.
                                ' This mirrors the tool conditions the first pass counted with.
                                checkTool()
                                If dttolCount.Rows.Count <= dtTempTool.Rows.Count Then
                                    'If nomore records,then delete files as well clear upload marks
                                    If optSubId = CDec(0) Then
                                        ' Both subject branches make the same two calls. The row's
                                        ' identifiers reach them through the form fields set at
                                        ' the top of the loop.
                                        deleteUploadedFiles()
                                        If CancelStatus = 1 Then
                                            deleteUpldMrk(Nothing)
                                        End If
                                    Else
                                        deleteUploadedFiles()
                                        If CancelStatus = 1 Then
                                            deleteUpldMrk(Nothing)
                                        End If
                                    End If
                                Else
                                    'clear upload marks
                                    If optSubId = CDec(0) Then
                                        deleteUploadedFiles()
                                        If CancelStatus = 1 Then
                                            deleteUpldMrk(toolidVal)
                                        End If
                                    Else
                                        deleteUploadedFiles()
                                        If CancelStatus = 1 Then
                                            deleteUpldMrk(toolidVal)
                                        End If
                                    End If

                                End If
                            Else
                                If optSubId = CDec(0) Then
                                    deleteUploadedFiles()
                                    If CancelStatus = 1 Then
                                        deleteUpldMrk(Nothing)
                                    End If
                                Else
                                    deleteUploadedFiles()
                                    If CancelStatus = 1 Then
                                        deleteUpldMrk(Nothing)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Row with no tool: the same progress step and name check as above, then
                        ' the same delete calls with no tool list.
                        userName = Nothing
                        subName = Nothing
                        getSubName()
                        getUser(Nothing)
                        pgbUpldMrk.Visible = True
                        lblPer.Visible = True
                        step2 = step2 + step1
                        iVal = Convert.ToInt32(step2)
                        If step2 < CDec(100) Then
                            pgbUpldMrk.Value = iVal
                            lblPer.Text = CStr(iVal) & "%"
                        Else
                            pgbUpldMrk.Value = 100
                            lblPer.Text = CStr(100) & "%"
                        End If
                        If userName <> Nothing And subName <> Nothing Then
                            lblUser.Visible = True
                            lblUser.Text = " "
                            lblUser.Text = userName & " - " & subName & " Processing"
                            If optSubId = CDec(0) Then
                                deleteUploadedFiles()
                                If CancelStatus = 1 Then
                                    deleteUpldMrk(Nothing)
                                End If
                            Else
                                deleteUploadedFiles()
                                If CancelStatus = 1 Then
                                    deleteUpldMrk(Nothing)
                                End If
                            End If
                        End If

                    End If
                Else
                    ' Sub-subject row: handled like a row without a tool, with SubSubjectId left
                    ' set in the shared field while the calls below run.
                    userName = Nothing
                    subName = Nothing
                    getSubName()
                    getUser(Nothing)
                    pgbUpldMrk.Visible = True
                    lblPer.Visible = True
                    step2 = step2 + step1
                    iVal = Convert.ToInt32(step2)
                    If step2 < CDec(100) Then
                        pgbUpldMrk.Value = iVal
                        lblPer.Text = CStr(iVal) & "%"
                    Else
                        pgbUpldMrk.Value = 100
                        lblPer.Text = CStr(100) & "%"
                    End If
                    If userName <> Nothing And subName <> Nothing Then
                        lblUser.Visible = True
                        lblUser.Text = " "
                        lblUser.Text = userName & " - " & subName & " Processing"
                        deleteUploadedFiles()
                        If CancelStatus = 1 Then
                            deleteUpldMrk(Nothing)
                        End If
                    End If

                End If

            Next
            ' The progress controls are hidden whatever the outcome.
            pgbUpldMrk.Visible = False
            lblPer.Visible = False
            lblUser.Visible = False
            ' Rests on the first pass's count, which was taken before any deleting. The success
            ' path runs when at least one row had an upload record.
            If deletedFileCount > 0 Then
                OpenLogFile()

                ' The log is opened before sendMsg, which receives the display texts of the user,
                ' course, part, term and trial combos.
                sendMsg(cboUser.Text, cboCourse.Text, cboPart.Text, cboTerm.Text, cboTrial.Text)
                uMsgI("Uploaded details deleted successfully")
                ' Only when the user combo's selected value is -9999 are the assessment, term and
                ' trial lists refilled and focus returned to the user combo.
                If cboUser.SelectedValue = -9999 Then
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    cboUser.Select()
                    pgbUpldMrk.Visible = False
                    lblPer.Visible = False
                    lblUser.Visible = False
                End If
            Else
                ' Reached when no row had an upload record with status Y for the selected term and
                ' trial.
                uMsgE("No uploaded details to remove")
            End If
        Else
            ' A dtUsers with no rows ends here, with no lookups or deletions.
            uMsgE("Subjects are not allotted to users")
        End If
    End Sub

End Class
