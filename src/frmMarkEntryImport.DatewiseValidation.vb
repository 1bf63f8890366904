' Filters the users waiting for mark import for the term, trial and assessment chosen in the combo
' boxes. A user row is dropped when its subject, option, tool or sub-subject has already been
' finalised with a lock date no later than the server date. getDatewiseDetails takes the
' form-level dtUsers table as input, empties it, and refills it with only the rows that are still
' open, then returns that same table. Each row found to be locked is written instead to the
' form-level dtSubjectStatus table with a message, so every input row lands in exactly one of the
' two tables. The three combo boxes must hold selected values before the call, because their
' values are concatenated into the SQL filters.
Option Strict Off
Option Explicit On
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form
#Region "DateWise Validation"
    ''' <summary>
    ''' The function is declared without a return type, so with Option Strict Off it returns Object.
    ''' It expects dtUsers to carry UserId, DivisionId, CourseSubjectId, SubjectId, SubSubjectId and
    ''' ToolId columns. A row without a SubSubjectId is checked at subject, option or tool level,
    ''' depending on which of SubjectId and ToolId are set. A row with a SubSubjectId is checked
    ''' against the sub-subject locks first and then against the subject lock.
    ''' </summary>
    Private Function getDatewiseDetails()
        Dim dtdatewise As New DataTable
        ' The copy keeps the incoming rows while dtUsers is emptied. Clear keeps the columns, so
        ' the rows imported back later still fit the same schema.
        dtdatewise = dtUsers.Copy
        dtUsers.Clear()

        ' Sub-subject finalisation rows, later matched by CourseSubjectTrialId, FinalId and
        ' DivisionId. The filter requires only the parent final's LockDate to be set, so a
        ' sub-subject LockDate can still be null; that case is tested where it is used.
        Dim Querydatewise = "SELECT USAUserPowerFinalSubSubject.FinalSubSubjectId, USAUserPowerFinalSubSubject.FinalId, USAUserPowerFinalSubSubject.SubSubjectId, USAUserPowerFinalSubSubject.Finalised, USAUserPowerFinalSubSubject.LockDate, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USACourseSubjectTrial.TermId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId,USACourseSubjectTrial.CourseSubjectTrialId
                    FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                    WHERE  (USAUserPowerFinal.LockDate IS NOT NULL) AND (USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & ") AND (USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & ") AND (USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & ")"
        ' This table is used twice: to prune dtresult, and as the first lock test for rows that
        ' carry a SubSubjectId.
        Dim dtdatewise_Subsubject As DataTable = getDataTable(Querydatewise, conSchool, Nothing)


        ' Subject-level finals with their division and subject ordering, left-joined to their
        ' options. A final with no option appears once with null option columns, and a final with
        ' several options appears once per option.
        Dim Querydatewise_SubORTool = "SELECT USAUserPowerFinal.FinalId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, Divisions.Description, Divisions.SlOrder AS DivOrder, USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USAUserPowerFinal.Finalised, USAUserPowerFinal.LockDate, USAUserPowerFinalOption.LockDate AS OptDate, USAUserPowerFinalOption.Finalised  AS OptStatus, USASubjectMaster_1.SubjectName AS OptsubName, USASubjectMaster_1.SubjectId AS Optsubid, USACourseSubject.SlOrder AS SubOrder, USAUserPowerFinalOption.FinalOptionId
                    FROM (((USASubjectMaster RIGHT JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (Divisions RIGHT JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) LEFT JOIN USASubjectMaster AS USASubjectMaster_1 ON USAUserPowerFinalOption.SubjectId = USASubjectMaster_1.SubjectId 
                    WHERE  (USAUserPowerFinal.LockDate IS NOT NULL) AND (USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & ") AND (USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & ") AND (USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & ")"


        Dim dtdatewise_subortool As DataTable = getDataTable(Querydatewise_SubORTool, conSchool, Nothing)
        ' ToTable materialises the sorted view into a new table, so the added columns and the
        ' Clone below follow this ordering.
        dtdatewise_subortool.DefaultView.Sort = "DivOrder ASC, SubOrder ASC, SubjectName ASC, OptsubName ASC"
        dtdatewise_subortool = dtdatewise_subortool.DefaultView.ToTable
        ' The six tool columns are added without a type, so they default to String. They sit after
        ' the fifteen query columns, and that position matters because rows are later added by
        ' position.
        dtdatewise_subortool.Columns.Add("FinalToolId")
        dtdatewise_subortool.Columns.Add("ToolId")
        dtdatewise_subortool.Columns.Add("ToolDate")
        dtdatewise_subortool.Columns.Add("ToolStatus")
        dtdatewise_subortool.Columns.Add("ToolOrder")
        dtdatewise_subortool.Columns.Add("ToolName")
        ' dtresult receives the full 21-column schema but no rows.
        Dim dtresult As DataTable = dtdatewise_subortool.Clone
        ' Tool assignments for every final, with no term or trial filter; they are matched to
        ' subject rows in memory through Select.
        Dim Querydatewise_tool = "SELECT USAUserPowerFinal.FinalId, USAUserPowerFinalTool.FinalOptionId, USAUserPowerFinalTool.FinalToolId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinalTool.Finalised as ToolStatus, USAUserPowerFinalTool.LockDate as ToolDate, USAToolMaster.ToolId, USAToolMaster.ToolName
                    FROM USAToolMaster INNER JOIN (USAUserPowerFinal INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId) ON USAToolMaster.ToolId = USAUserPowerFinalTool.ToolId"
        Dim dtdatewise_tool As DataTable = getDataTable(Querydatewise_tool, conSchool, Nothing)
        If dtdatewise_subortool.Rows.Count > 0 Then
            ' Each subject or option row is expanded into one dtresult row per matching tool, or
            ' copied once unchanged when no tool matches. Example: an option row with two matching
            ' tools yields two rows that differ only in their tool columns; with no tools it
            ' yields one row whose tool columns are null.
            For i = 0 To dtdatewise_subortool.Rows.Count - 1
                If Not IsDBNull(dtdatewise_subortool.Rows(i)("FinalOptionId")) Then
                    ' When an option is present, a tool must also belong to that same
                    ' FinalOptionId.
                    Dim ToolArray As DataRow() = dtdatewise_tool.Select("CourseSubjectTrialId=" & dtdatewise_subortool.Rows(i)("CourseSubjectTrialId") & " And FinalId=" & dtdatewise_subortool.Rows(i)("FinalId") & " And DivisionId = " & dtdatewise_subortool.Rows(i)("DivisionId") & " And FinalOptionId=" & dtdatewise_subortool.Rows(i)("FinalOptionId"))
                    If ToolArray.Count > 0 Then
                        For j = 0 To ToolArray.Count - 1
                            ' Values are listed in the column order of dtresult. ToolOrder is left
                            ' null because the tool query returns no ordering column.
                            dtresult.Rows.Add(dtdatewise_subortool.Rows(i)("FinalId"), dtdatewise_subortool.Rows(i)("CourseSubjectId"), dtdatewise_subortool.Rows(i)("DivisionId"), dtdatewise_subortool.Rows(i)("Description"), dtdatewise_subortool.Rows(i)("DivOrder"), dtdatewise_subortool.Rows(i)("CourseSubjectTrialId"), dtdatewise_subortool.Rows(i)("SubjectName"), dtdatewise_subortool.Rows(i)("Finalised"), dtdatewise_subortool.Rows(i)("LockDate"), dtdatewise_subortool.Rows(i)("OptDate"), dtdatewise_subortool.Rows(i)("OptStatus"), dtdatewise_subortool.Rows(i)("OptsubName"), dtdatewise_subortool.Rows(i)("Optsubid"), dtdatewise_subortool.Rows(i)("SubOrder"), dtdatewise_subortool.Rows(i)("FinalOptionId"), ToolArray(j)("FinalToolId"), ToolArray(j)("ToolId"), ToolArray(j)("ToolDate"), ToolArray(j)("ToolStatus"), DBNull.Value, ToolArray(j)("ToolName"))
                        Next
                    Else
                        ' ImportRow carries the row over with its six tool columns still null.
                        dtresult.ImportRow(dtdatewise_subortool.Rows(i))
                    End If
                Else
                    ' Without an option, tools are matched on trial, final and division only. The
                    ' option columns are then written as null, so these rows can never satisfy the
                    ' option checks below.
                    Dim ToolArray As DataRow() = dtdatewise_tool.Select("CourseSubjectTrialId=" & dtdatewise_subortool.Rows(i)("CourseSubjectTrialId") & " And FinalId=" & dtdatewise_subortool.Rows(i)("FinalId") & " And DivisionId = " & dtdatewise_subortool.Rows(i)("DivisionId"))
                    If ToolArray.Count > 0 Then
                        For j = 0 To ToolArray.Count - 1
                            dtresult.Rows.Add(dtdatewise_subortool.Rows(i)("FinalId"), dtdatewise_subortool.Rows(i)("CourseSubjectId"), dtdatewise_subortool.Rows(i)("DivisionId"), dtdatewise_subortool.Rows(i)("Description"), dtdatewise_subortool.Rows(i)("DivOrder"), dtdatewise_subortool.Rows(i)("CourseSubjectTrialId"), dtdatewise_subortool.Rows(i)("SubjectName"), dtdatewise_subortool.Rows(i)("Finalised"), dtdatewise_subortool.Rows(i)("LockDate"), DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, dtdatewise_subortool.Rows(i)("SubOrder"), DBNull.Value, ToolArray(j)("FinalToolId"), ToolArray(j)("ToolId"), ToolArray(j)("ToolDate"), ToolArray(j)("ToolStatus"), DBNull.Value, ToolArray(j)("ToolName"))
                        Next
                    Else
                        ' A row with neither an option nor a tool still counts for the plain
                        ' subject check, which reads only the subject columns.
                        dtresult.ImportRow(dtdatewise_subortool.Rows(i))
                    End If
                End If

            Next
        End If

        ' Subject rows whose final also has sub-subject rows are removed, so a subject split into
        ' sub-subjects is judged by its sub-subject lock rather than its subject-level lock.
        ' Example: if final 7 in division 3 for a given trial appears in dtdatewise_Subsubject,
        ' every dtresult row for that trial, final 7 and division 3 is dropped here.
        If dtresult.Rows.Count > 0 Then
            If dtdatewise_Subsubject.Rows.Count > 0 Then
                ' The loop works from a copy because dtresult itself is cleared and refilled with
                ' only the surviving rows.
                Dim dtcopy As DataTable = dtresult.Copy
                dtresult.Clear()
                For i = 0 To dtcopy.Rows.Count - 1
                    Dim subjectarray As DataRow() = dtdatewise_Subsubject.Select("CourseSubjectTrialId=" & dtcopy.Rows(i)("CourseSubjectTrialId") & " And FinalId=" & dtcopy.Rows(i)("FinalId") & " And DivisionId = " & dtcopy.Rows(i)("DivisionId"))
                    ' A row is kept only when no sub-subject row shares all three keys.
                    If subjectarray.Count = 0 Then
                        dtresult.ImportRow(dtcopy.Rows(i))
                    End If
                Next
            End If
        End If


        ' The checks below only ask whether any row matches, so this ordering does not change
        ' which users are kept.
        dtresult.DefaultView.Sort = "DivOrder ASC, SubOrder ASC, SubjectName ASC, OptsubName ASC"
        dtresult = dtresult.DefaultView.ToTable
        ' Every incoming row ends up in exactly one place: back in dtUsers when no lock applies,
        ' or in dtSubjectStatus with a locking message.
        For j = 0 To dtdatewise.Rows.Count - 1
            If IsDBNull(dtdatewise.Rows(j)("SubSubjectId")) Then '-------------Subject Or Tool or Option
                ' With both SubjectId and ToolId null, the row is a plain subject row, and the
                ' lock comes from the subject-level Finalised flag and LockDate.
                If IsDBNull(dtdatewise.Rows(j)("SubjectId")) And IsDBNull(dtdatewise.Rows(j)("ToolId")) Then
                    Dim validate1 As Integer = 0
                    ' LockDate is converted without a null test because the subject query only
                    ' returns finals that have a LockDate. The non-short-circuit And evaluates
                    ' every operand, so getServerDate runs once per compared row. Example: a
                    ' dtresult row for CourseSubjectId 12, division 3, Finalised "Y" and a
                    ' LockDate one day before the server date locks a user row for subject 12 in
                    ' division 3. With a LockDate one day after the server date, the user row is
                    ' kept.
                    For i = 0 To dtresult.Rows.Count - 1
                        'Subject Validation
                        If dtresult.Rows(i)("CourseSubjectId") = dtdatewise.Rows(j)("CourseSubjectId") And dtresult.Rows(i)("Finalised") = "Y" And Convert.ToDateTime(dtresult.Rows(i)("LockDate")) <= CDate(getServerDate()) And dtresult.Rows(i)("DivisionId") = dtdatewise.Rows(j)("DivisionId") Then
                            ' validate1 acts as a flag: once it is set to 1, later rows in the
                            ' loop cannot reset it.
                            validate1 = 1
                        End If
                    Next
                    If validate1 = 0 Then
                        ' No lock applies, so the row is returned to dtUsers with its original
                        ' values.
                        dtUsers.ImportRow(dtdatewise.Rows(j))
                    Else
                        'This Subject Session 
                        If IsDBNull(dtdatewise.Rows(j)("SubjectId")) Then
                            If IsDBNull(dtdatewise.Rows(j)("SubSubjectId")) Then
                                ' Status row values are, in order: user, division, course subject,
                                ' subject, sub-subject, term, trial and message. The nested null
                                ' tests decide whether the subject or the sub-subject slot is
                                ' filled.
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            Else
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, dtdatewise.Rows(j)("SubSubjectId"), cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            End If
                        Else
                            dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), dtdatewise.Rows(j)("SubjectId"), DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                        End If
                    End If
                ElseIf Not IsDBNull(dtdatewise.Rows(j)("SubjectId")) And IsDBNull(dtdatewise.Rows(j)("ToolId")) Then

                    ' For an option row, a lock needs a dtresult row for the same course subject
                    ' and division whose option subject equals the user's SubjectId, with status
                    ' "Y" and an OptDate not after the server date.
                    Dim validate1 As Integer = 0
                    ' The outer null test keeps rows without an option, including those written
                    ' with null option columns above, out of the comparison and the date
                    ' conversion.
                    For i = 0 To dtresult.Rows.Count - 1
                        'Option Validation
                        If (Not IsDBNull(dtresult.Rows(i)("OptStatus")) And Not IsDBNull(dtresult.Rows(i)("OptDate")) And Not IsDBNull(dtresult.Rows(i)("Optsubid"))) Then
                            If dtresult.Rows(i)("CourseSubjectId") = dtdatewise.Rows(j)("CourseSubjectId") And dtresult.Rows(i)("Optsubid") = dtdatewise.Rows(j)("SubjectId") And dtresult.Rows(i)("OptStatus") = "Y" And Convert.ToDateTime(dtresult.Rows(i)("OptDate")) <= CDate(getServerDate()) And dtresult.Rows(i)("DivisionId") = dtdatewise.Rows(j)("DivisionId") Then
                                validate1 = 1
                            End If
                        End If
                    Next

                    ' The outcome follows the same rule as for subjects. A locked option row gets
                    ' a status row carrying its SubjectId.
                    If validate1 = 0 Then
                        dtUsers.ImportRow(dtdatewise.Rows(j))
                    Else
                        'This Subject Session 
                        If IsDBNull(dtdatewise.Rows(j)("SubjectId")) Then
                            If IsDBNull(dtdatewise.Rows(j)("SubSubjectId")) Then
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            Else
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, dtdatewise.Rows(j)("SubSubjectId"), cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            End If
                        Else
                            dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), dtdatewise.Rows(j)("SubjectId"), DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                        End If
                    End If

                ElseIf IsDBNull(dtdatewise.Rows(j)("SubjectId")) And Not IsDBNull(dtdatewise.Rows(j)("ToolId")) Then

                    ' For a tool row, the lock is the tool's own Finalised flag and LockDate. The
                    ' tool is matched by ToolId within the same course subject and division,
                    ' whether its dtresult row came from an option or not.
                    Dim validate1 As Integer = 0
                    For i = 0 To dtresult.Rows.Count - 1
                        'Tool validation
                        If Not IsDBNull(dtresult.Rows(i)("ToolDate")) And Not IsDBNull(dtresult.Rows(i)("ToolStatus")) And Not IsDBNull(dtresult.Rows(i)("ToolId")) Then
                            ' ToolId and ToolStatus are held in the String columns added earlier,
                            ' so these comparisons rely on Option Strict Off converting between
                            ' types.
                            If dtresult.Rows(i)("CourseSubjectId") = dtdatewise.Rows(j)("CourseSubjectId") And dtresult.Rows(i)("ToolId") = dtdatewise.Rows(j)("ToolId") And dtresult.Rows(i)("ToolStatus") = "Y" And Convert.ToDateTime(dtresult.Rows(i)("ToolDate")) <= CDate(getServerDate()) And dtresult.Rows(i)("DivisionId") = dtdatewise.Rows(j)("DivisionId") Then
                                validate1 = 1
                            End If
                        End If

                    Next
                    ' A tool that is still open sends the user row back to dtUsers even when its
                    ' parent subject is locked, because only the tool columns are checked here.
                    If validate1 = 0 Then
                        dtUsers.ImportRow(dtdatewise.Rows(j))
                    Else
                        'This Subject Session  
                        If IsDBNull(dtdatewise.Rows(j)("SubjectId")) Then
                            If IsDBNull(dtdatewise.Rows(j)("SubSubjectId")) Then
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            Else
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, dtdatewise.Rows(j)("SubSubjectId"), cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            End If
                        Else
                            dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), dtdatewise.Rows(j)("SubjectId"), DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                        End If
                    End If
                ElseIf Not IsDBNull(dtdatewise.Rows(j)("SubjectId")) And Not IsDBNull(dtdatewise.Rows(j)("ToolId")) Then
                    ' For a tool under an option, both the option subject and the tool must match.
                    ' Only the tool's status and date decide the lock; the option's own status is
                    ' not consulted.
                    Dim validate1 As Integer = 0
                    For i = 0 To dtresult.Rows.Count - 1
                        'Option tool validation
                        If Not IsDBNull(dtresult.Rows(i)("ToolDate")) And Not IsDBNull(dtresult.Rows(i)("ToolStatus")) And Not IsDBNull(dtresult.Rows(i)("ToolId")) _
                        And Not IsDBNull(dtresult.Rows(i)("Optsubid")) Then
                            If dtresult.Rows(i)("CourseSubjectId") = dtdatewise.Rows(j)("CourseSubjectId") And dtresult.Rows(i)("Optsubid") = dtdatewise.Rows(j)("SubjectId") _
                             And dtresult.Rows(i)("ToolId") = dtdatewise.Rows(j)("ToolId") And dtresult.Rows(i)("ToolStatus") = "Y" And Convert.ToDateTime(dtresult.Rows(i)("ToolDate")) <= CDate(getServerDate()) And dtresult.Rows(i)("DivisionId") = dtdatewise.Rows(j)("DivisionId") Then
                                validate1 = 1
                            End If

                        End If
                    Next
                    ' The same keep-or-report rule applies. The status row records the option
                    ' SubjectId but not the ToolId.
                    If validate1 = 0 Then
                        dtUsers.ImportRow(dtdatewise.Rows(j))
                    Else
                        'This Subject Session 
                        If IsDBNull(dtdatewise.Rows(j)("SubjectId")) Then
                            If IsDBNull(dtdatewise.Rows(j)("SubSubjectId")) Then
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            Else
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, dtdatewise.Rows(j)("SubSubjectId"), cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")

                            End If
                        Else
                            dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), dtdatewise.Rows(j)("SubjectId"), DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                        End If
                    End If
                End If
            Else '------------Subject or subSubject 
                ' A row with a SubSubjectId is checked first against the sub-subject lock table
                ' directly.
                Dim validate1 As Integer = 0


                For i = 0 To dtdatewise_Subsubject.Rows.Count - 1
                    ' AndAlso stops evaluation before Convert.ToDateTime when the sub-subject
                    ' LockDate is null. The query's LockDate filter applies only to the parent
                    ' final, so this check is needed here.
                    If dtdatewise_Subsubject.Rows(i)("CourseSubjectId") = dtdatewise.Rows(j)("CourseSubjectId") And dtdatewise_Subsubject.Rows(i)("SubSubjectId") = dtdatewise.Rows(j)("SubSubjectId") And dtdatewise_Subsubject.Rows(i)("Finalised") = "Y" AndAlso Not IsDBNull(dtdatewise_Subsubject.Rows(i)("LockDate")) AndAlso Convert.ToDateTime(dtdatewise_Subsubject.Rows(i)("LockDate")) <= CDate(getServerDate()) And dtdatewise_Subsubject.Rows(i)("DivisionId") = dtdatewise.Rows(j)("DivisionId") Then
                        validate1 = 1
                    End If
                Next
                ' When no sub-subject lock is found, the subject-level lock is tried. dtresult no
                ' longer holds rows for finals with sub-subject entries, so this can only lock
                ' through a final that has none for that trial and division.
                If validate1 = 0 Then
                    For i = 0 To dtresult.Rows.Count - 1
                        'Subject Validation
                        If dtresult.Rows(i)("CourseSubjectId") = dtdatewise.Rows(j)("CourseSubjectId") And dtresult.Rows(i)("Finalised") = "Y" And Convert.ToDateTime(dtresult.Rows(i)("LockDate")) <= CDate(getServerDate()) And dtresult.Rows(i)("DivisionId") = dtdatewise.Rows(j)("DivisionId") Then
                            validate1 = 1
                        End If
                    Next
                    ' As in the other branches, an unlocked row goes back to dtUsers.
                    If validate1 = 0 Then
                        dtUsers.ImportRow(dtdatewise.Rows(j))
                    Else
                        'This Subject Session
                        If IsDBNull(dtdatewise.Rows(j)("SubjectId")) Then
                            If IsDBNull(dtdatewise.Rows(j)("SubSubjectId")) Then
                                ' A lock found through the subject fallback carries the plain
                                ' subject message.
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            Else
                                dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, dtdatewise.Rows(j)("SubSubjectId"), cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                            End If
                        Else
                            dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), dtdatewise.Rows(j)("SubjectId"), DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise locking is done")
                        End If
                    End If
                Else
                    'This Subject Session
                    If IsDBNull(dtdatewise.Rows(j)("SubjectId")) Then
                        If IsDBNull(dtdatewise.Rows(j)("SubSubjectId")) Then
                            ' A lock found directly in the sub-subject table carries the
                            ' sub-subject message, which tells it apart from a lock found through
                            ' the subject fallback.
                            dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise sub subject locking is done")
                        Else
                            dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), DBNull.Value, dtdatewise.Rows(j)("SubSubjectId"), cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise sub subject locking is done")
                        End If
                    Else
                        'This Subject Session 
                        dtSubjectStatus.Rows.Add(dtdatewise.Rows(j)("UserId"), dtdatewise.Rows(j)("DivisionId"), dtdatewise.Rows(j)("CourseSubjectId"), dtdatewise.Rows(j)("SubjectId"), DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Datewise sub subject locking is done")
                    End If
                End If
            End If
        Next

        ' dtUsers now holds only the rows without an applicable lock, and callers receive the same
        ' table object the form already references.
        Return dtUsers
    End Function
#End Region

End Class
