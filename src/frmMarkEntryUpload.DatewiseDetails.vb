' Narrows the form's shared dtUsers table of mark-entry rows to those still open for entry. It
' drops any row whose final, option subject, tool or sub-subject is finalised with a lock date on
' or before the server date. getDatewiseDetails loads lock records for the term, trial and
' assessment chosen in cboTerm, cboTrial and cboAssessment. It flattens finals, options and tools
' into one row per tool and sets aside finals covered by sub-subject locks. Each saved row is then
' tested against the lock record for its kind and kept only when none applies. dtUsers must be
' filled and the three combos set before the call, since that same table is emptied, refilled and
' returned.
Imports Amazon.S3
Imports Microsoft.Win32
Imports Amazon.S3.Model
Imports Amazon.S3.Transfer
Imports System.ComponentModel
Imports Newtonsoft.Json

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

#Region " Cascading Combos "
    '****************** Section for cascade comboes ***********************


    '****************** Get Datewise Subject Combo Details ***********************
    Private Function getDatewiseDetails()

        Dim dtDatewise As New DataTable
        dtDatewise = dtUsers.Copy
        ' Clear keeps dtUsers' columns, so rows imported back from the copy below match by column
        ' name; dtDatewise is the only place the incoming rows survive from here on.
        dtUsers.Clear()

        'Col Sequence
        'FinalSubSubjectId	FinalId	SubSubjectId	Finalised	LockDate	CourseSubjectId	DivisionId	TermId	AssessmentId	TrialId	CourseSubjectTrialId
        Dim dtUnlockFinalSub As DataTable = getDataTable("SELECT USAUserPowerFinalSubSubject.FinalSubSubjectId, USAUserPowerFinalSubSubject.FinalId, USAUserPowerFinalSubSubject.SubSubjectId, USAUserPowerFinalSubSubject.Finalised, USAUserPowerFinalSubSubject.LockDate, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USACourseSubjectTrial.TermId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId,USACourseSubjectTrial.CourseSubjectTrialId" & vbCrLf & "                    FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf & "                    WHERE  (USAUserPowerFinal.LockDate IS NOT NULL) AND (USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & ") AND (USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & ") AND (USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & ")", conSchool, Nothing)

        ' Returns one row per final and option; the LEFT JOIN gives a single row with null option
        ' columns when a final has no option. Like the sub-subject query above, it keeps only
        ' finals whose LockDate is set and that belong to the selected term, trial and assessment.
        Dim dtUnlockFinalOpt As DataTable = getDataTable("SELECT USAUserPowerFinal.FinalId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, Divisions.Description, Divisions.SlOrder AS DivOrder, USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USAUserPowerFinal.Finalised, USAUserPowerFinal.LockDate, USAUserPowerFinalOption.LockDate AS OptDate, USAUserPowerFinalOption.Finalised  AS OptStatus, USASubjectMaster_1.SubjectName AS OptsubName, USASubjectMaster_1.SubjectId AS Optsubid, USACourseSubject.SlOrder AS SubOrder, USAUserPowerFinalOption.FinalOptionId" & vbCrLf & "                    FROM (((USASubjectMaster RIGHT JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (Divisions RIGHT JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) LEFT JOIN USASubjectMaster AS USASubjectMaster_1 ON USAUserPowerFinalOption.SubjectId = USASubjectMaster_1.SubjectId " & vbCrLf & "                    WHERE  (USAUserPowerFinal.LockDate IS NOT NULL) AND (USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & ") AND (USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & ") AND (USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & ")", conSchool, Nothing)

        dtUnlockFinalOpt.DefaultView.Sort = "DivOrder ASC, SubOrder ASC, SubjectName ASC, OptsubName ASC"
        ' Sorting DefaultView alone does not reorder Rows; ToTable builds a new table in the
        ' sorted order.
        dtUnlockFinalOpt = dtUnlockFinalOpt.DefaultView.ToTable
        ' The six tool columns come after the fifteen query columns, so the positional Rows.Add
        ' calls below must pass the query columns in SELECT order, then FinalToolId, ToolId,
        ' ToolDate, ToolStatus, ToolOrder, ToolName; reordering the SELECT would shift values into
        ' the wrong columns.
        dtUnlockFinalOpt.Columns.Add("FinalToolId")
        dtUnlockFinalOpt.Columns.Add("ToolId")
        dtUnlockFinalOpt.Columns.Add("ToolDate")
        dtUnlockFinalOpt.Columns.Add("ToolStatus")
        dtUnlockFinalOpt.Columns.Add("ToolOrder")
        dtUnlockFinalOpt.Columns.Add("ToolName")
        ' Clone copies only the schema, giving an empty 21-column table to receive the flattened
        ' rows.
        Dim dtUnlockFinal As DataTable = dtUnlockFinalOpt.Clone

        ' Tool locks are loaded for every final with no term, trial or assessment filter; Select
        ' narrows them per final row inside the loop.
        Dim dtUnlockTool As DataTable = getDataTable("SELECT USAUserPowerFinal.FinalId, USAUserPowerFinalTool.FinalOptionId, USAUserPowerFinalTool.FinalToolId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinalTool.Finalised as ToolStatus, USAUserPowerFinalTool.LockDate as ToolDate, USAToolMaster.ToolId, USAToolMaster.ToolName" & vbCrLf & "                    FROM USAToolMaster INNER JOIN (USAUserPowerFinal INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId) ON USAToolMaster.ToolId = USAUserPowerFinalTool.ToolId", conSchool, Nothing)

        If dtUnlockFinalOpt.Rows.Count > 0 Then

            For dtUnlockFinalOpt_Index As Integer = 0 To dtUnlockFinalOpt.Rows.Count - 1

                ' A row with an option attaches only the tools tied to that option, while a row
                ' without one (FinalOptionId null from the LEFT JOIN) attaches every tool of its
                ' final whatever their FinalOptionId.
                If IsDBNull(dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("FinalOptionId")) = False Then

                    Dim drUnlockTool() As DataRow = dtUnlockTool.Select("CourseSubjectTrialId=" & dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("CourseSubjectTrialId") & " And FinalId=" & dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("FinalId") & " And DivisionId = " & dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("DivisionId") & " And FinalOptionId=" & dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("FinalOptionId"))

                    If drUnlockTool.Count > 0 Then

                        For drUnlockTool_Index As Integer = 0 To drUnlockTool.Count - 1

                            ' Example: an option row with two matching tools becomes two rows that
                            ' share the first fifteen values and differ in the tool columns;
                            ' ToolOrder is always written as null.
                            dtUnlockFinal.Rows.Add(dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("FinalId"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("CourseSubjectId"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("DivisionId"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("Description"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("DivOrder"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("CourseSubjectTrialId"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("SubjectName"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("Finalised"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("LockDate"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("OptDate"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("OptStatus"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("OptsubName"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("Optsubid"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("SubOrder"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("FinalOptionId"), drUnlockTool(drUnlockTool_Index).Item("FinalToolId"), drUnlockTool(drUnlockTool_Index).Item("ToolId"), drUnlockTool(drUnlockTool_Index).Item("ToolDate"), drUnlockTool(drUnlockTool_Index).Item("ToolStatus"), DBNull.Value, drUnlockTool(drUnlockTool_Index).Item("ToolName"))
                        Next
                    Else

                        ' With no matching tool the option row is copied once unchanged, its six
                        ' tool columns left null.
                        dtUnlockFinal.ImportRow(dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index))
                    End If

                Else

                    Dim drUnlockTool() As DataRow = dtUnlockTool.Select("CourseSubjectTrialId=" & dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("CourseSubjectTrialId") & " And FinalId=" & dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("FinalId") & " And DivisionId = " & dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("DivisionId"))

                    If drUnlockTool.Count > 0 Then

                        For drUnlockTool_Index As Integer = 0 To drUnlockTool.Count - 1

                            ' The five option columns are written as DBNull, as they already are
                            ' in the source row, and only the tool columns are filled.
                            dtUnlockFinal.Rows.Add(dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("FinalId"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("CourseSubjectId"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("DivisionId"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("Description"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("DivOrder"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("CourseSubjectTrialId"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("SubjectName"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("Finalised"), dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("LockDate"), DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index).Item("SubOrder"), DBNull.Value, drUnlockTool(drUnlockTool_Index).Item("FinalToolId"), drUnlockTool(drUnlockTool_Index).Item("ToolId"), drUnlockTool(drUnlockTool_Index).Item("ToolDate"), drUnlockTool(drUnlockTool_Index).Item("ToolStatus"), DBNull.Value, drUnlockTool(drUnlockTool_Index).Item("ToolName"))
                        Next
                    Else
                        dtUnlockFinal.ImportRow(dtUnlockFinalOpt.Rows(dtUnlockFinalOpt_Index))
                    End If

                End If

            Next

        End If

        ' Removes every flattened row whose trial, final and division appear in dtUnlockFinalSub,
        ' so those finals are judged only through the sub-subject check further down; nothing is
        ' removed when either table is empty.
        If dtUnlockFinal.Rows.Count > 0 Then
            If dtUnlockFinalSub.Rows.Count > 0 Then
                ' Copying then clearing lets the loop read the old rows while refilling the same
                ' table with the survivors.
                Dim dtCopylDays As DataTable = dtUnlockFinal.Copy
                dtUnlockFinal.Clear()
                For dtcopyDays_Index As Integer = 0 To dtCopylDays.Rows.Count - 1
                    If dtUnlockFinalSub.Select("CourseSubjectTrialId=" & dtCopylDays.Rows(dtcopyDays_Index).Item("CourseSubjectTrialId") & " And FinalId=" & dtCopylDays.Rows(dtcopyDays_Index).Item("FinalId") & " And DivisionId = " & dtCopylDays.Rows(dtcopyDays_Index).Item("DivisionId")).Count = 0 Then
                        dtUnlockFinal.ImportRow(dtCopylDays.Rows(dtcopyDays_Index))
                    End If
                Next
            End If
        End If

        ' Each check below scans every row and only raises a flag, so the order here does not
        ' change which saved rows are kept.
        dtUnlockFinal.DefaultView.Sort = "DivOrder ASC, SubOrder ASC, SubjectName ASC, OptsubName ASC"
        dtUnlockFinal = dtUnlockFinal.DefaultView.ToTable

        ' Each saved row is classed by which of SubSubjectId, SubjectId and ToolId are null, and
        ' each class is checked against different lock columns: final (Finalised, LockDate),
        ' option (OptStatus, OptDate), tool (ToolStatus, ToolDate) or sub-subject.
        For dtCopyAll_Index As Integer = 0 To dtDatewise.Rows.Count - 1

            'check the sub subject id is empty
            If IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("SubSubjectId")) Then

                'If the Sub Subject Id and tool id is empty then check the combination subject and finalised data with the last data time.
                If IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("SubjectId")) And IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("ToolId")) Then

                    'if only final subject taken lessthen equal to server date then that subject should not enter the list
                    Dim intFilledDatewise As Integer = 0

                    ' A plain final row is blocked when any flattened row with the same
                    ' CourseSubjectId and DivisionId has Finalised "Y" and a LockDate not later
                    ' than the server date. Example: CourseSubjectId 12, DivisionId 3 with
                    ' LockDate yesterday blocks the row; LockDate tomorrow keeps it.
                    For dtDatewise_Index = 0 To dtUnlockFinal.Rows.Count - 1

                        ' LockDate needs no null guard because the query returns only finals with
                        ' LockDate set. The plain And evaluates every operand, so getServerDate is
                        ' called on each iteration.
                        If dtUnlockFinal.Rows(dtDatewise_Index)("CourseSubjectId") = dtDatewise.Rows(dtCopyAll_Index)("CourseSubjectId") And dtUnlockFinal.Rows(dtDatewise_Index)("Finalised") = "Y" And Convert.ToDateTime(dtUnlockFinal.Rows(dtDatewise_Index)("LockDate")) <= getServerDate() And dtUnlockFinal.Rows(dtDatewise_Index)("DivisionId") = dtDatewise.Rows(dtCopyAll_Index)("DivisionId") Then

                            intFilledDatewise = 1

                        End If

                    Next

                    ' The flag is only ever set, never reset, so one matching lock row is enough
                    ' to drop the saved row.
                    If intFilledDatewise = 0 Then

                        ' Only rows re-imported here reach the result; any other saved row is left
                        ' out of dtUsers.
                        dtUsers.ImportRow(dtDatewise.Rows(dtCopyAll_Index))
                    End If


                    'if only option subject taken lessthen equal to server date then that subject should not enter the list
                ElseIf IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("SubjectId")) = False And IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("ToolId")) Then

                    Dim intFilled As Integer = 0
                    For dtOption_Index = 0 To dtUnlockFinal.Rows.Count - 1

                        ' The null guards sit in their own If because VB's And does not
                        ' short-circuit. Folding them into the next condition would still run
                        ' Convert.ToDateTime on a DBNull OptDate, which throws.
                        If IsDBNull(dtUnlockFinal.Rows(dtOption_Index)("OptStatus")) = False And IsDBNull(dtUnlockFinal.Rows(dtOption_Index)("OptDate")) = False And IsDBNull(dtUnlockFinal.Rows(dtOption_Index)("Optsubid")) = False Then

                            ' Option rows match on the option's subject (Optsubid against the
                            ' saved SubjectId) and on the option's own status and date rather than
                            ' the final's.
                            If dtUnlockFinal.Rows(dtOption_Index)("CourseSubjectId") = dtDatewise.Rows(dtCopyAll_Index)("CourseSubjectId") And dtUnlockFinal.Rows(dtOption_Index)("Optsubid") = dtDatewise.Rows(dtCopyAll_Index)("SubjectId") And dtUnlockFinal.Rows(dtOption_Index)("OptStatus") = "Y" And Convert.ToDateTime(dtUnlockFinal.Rows(dtOption_Index)("OptDate")) <= getServerDate() And dtUnlockFinal.Rows(dtOption_Index)("DivisionId") = dtDatewise.Rows(dtCopyAll_Index)("DivisionId") Then

                                intFilled = 1

                            End If
                        End If
                    Next

                    If intFilled = 0 Then
                        dtUsers.ImportRow(dtDatewise.Rows(dtCopyAll_Index))
                    End If

                    'if only Tool taken lessthen equal to server date then that subject should not enter the list
                ElseIf IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("SubjectId")) And IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("ToolId")) = False Then

                    Dim intFilled As Integer = 0
                    ' Tool-only rows do not test Optsubid, so a locked tool under any option of
                    ' the same course subject and division blocks the row.
                    For dtTool_Index = 0 To dtUnlockFinal.Rows.Count - 1

                        If IsDBNull(dtUnlockFinal.Rows(dtTool_Index)("ToolDate")) = False And IsDBNull(dtUnlockFinal.Rows(dtTool_Index)("ToolStatus")) = False And IsDBNull(dtUnlockFinal.Rows(dtTool_Index)("ToolId")) = False Then

                            If dtUnlockFinal.Rows(dtTool_Index)("CourseSubjectId") = dtDatewise.Rows(dtCopyAll_Index)("CourseSubjectId") And dtUnlockFinal.Rows(dtTool_Index)("ToolId") = dtDatewise.Rows(dtCopyAll_Index)("ToolId") And dtUnlockFinal.Rows(dtTool_Index)("ToolStatus") = "Y" And Convert.ToDateTime(dtUnlockFinal.Rows(dtTool_Index)("ToolDate")) <= getServerDate() And dtUnlockFinal.Rows(dtTool_Index)("DivisionId") = dtDatewise.Rows(dtCopyAll_Index)("DivisionId") Then

                                intFilled = 1

                            End If
                        End If
                    Next

                    If intFilled = 0 Then
                        dtUsers.ImportRow(dtDatewise.Rows(dtCopyAll_Index))
                    End If


                    'if only Tool taken lessthen equal to server date and sub taken then that subject should not enter the list
                ElseIf IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("SubjectId")) = False And IsDBNull(dtDatewise.Rows(dtCopyAll_Index)("ToolId")) = False Then

                    Dim intFilled As Integer = 0
                    For dtTool_Index = 0 To dtUnlockFinal.Rows.Count - 1

                        ' The extra Optsubid guard limits this class to tools attached through an
                        ' option; tools of finals without an option carry a null Optsubid and
                        ' never match here.
                        If IsDBNull(dtUnlockFinal.Rows(dtTool_Index)("ToolDate")) = False And IsDBNull(dtUnlockFinal.Rows(dtTool_Index)("ToolStatus")) = False And IsDBNull(dtUnlockFinal.Rows(dtTool_Index)("ToolId")) = False And IsDBNull(dtUnlockFinal.Rows(dtTool_Index)("Optsubid")) = False Then

                            ' Both the option subject and the tool must match, and the tool's
                            ' status and date decide the lock, not the option's.
                            If dtUnlockFinal.Rows(dtTool_Index)("CourseSubjectId") = dtDatewise.Rows(dtCopyAll_Index)("CourseSubjectId") And dtUnlockFinal.Rows(dtTool_Index)("Optsubid") = dtDatewise.Rows(dtCopyAll_Index)("SubjectId") And dtUnlockFinal.Rows(dtTool_Index)("ToolId") = dtDatewise.Rows(dtCopyAll_Index)("ToolId") And dtUnlockFinal.Rows(dtTool_Index)("ToolStatus") = "Y" And Convert.ToDateTime(dtUnlockFinal.Rows(dtTool_Index)("ToolDate")) <= getServerDate() And dtUnlockFinal.Rows(dtTool_Index)("DivisionId") = dtDatewise.Rows(dtCopyAll_Index)("DivisionId") Then

                                intFilled = 1

                            End If
                        End If
                    Next

                    If intFilled = 0 Then
                        dtUsers.ImportRow(dtDatewise.Rows(dtCopyAll_Index))
                    End If


                End If
            Else

                ' Sub-subject rows are first checked against their own lock rows. The AndAlso
                ' guards skip rows with a null Finalised or LockDate before the date conversion
                ' runs.
                Dim intsubIncluded As Integer = 0

                For dtsubIncluded_Index As Integer = 0 To dtUnlockFinalSub.Rows.Count - 1

                    If IsDBNull(dtUnlockFinalSub.Rows(dtsubIncluded_Index)("Finalised")) = False AndAlso IsDBNull(dtUnlockFinalSub.Rows(dtsubIncluded_Index)("LockDate")) = False AndAlso (dtUnlockFinalSub.Rows(dtsubIncluded_Index)("CourseSubjectId") = dtDatewise.Rows(dtCopyAll_Index)("CourseSubjectId") And dtUnlockFinalSub.Rows(dtsubIncluded_Index)("SubSubjectId") = dtDatewise.Rows(dtCopyAll_Index)("SubSubjectId") And dtUnlockFinalSub.Rows(dtsubIncluded_Index)("Finalised") = "Y" And Convert.ToDateTime(dtUnlockFinalSub.Rows(dtsubIncluded_Index)("LockDate")) <= getServerDate() And dtUnlockFinalSub.Rows(dtsubIncluded_Index)("DivisionId") = dtDatewise.Rows(dtCopyAll_Index)("DivisionId")) Then
                        intsubIncluded = 1
                    End If
                Next

                ' With no sub-subject lock, a lock on the whole final still blocks the row.
                ' Because finals with rows in dtUnlockFinalSub were removed from dtUnlockFinal
                ' earlier, this fallback only finds finals that have no sub-subject lock rows.
                If intsubIncluded = 0 Then
                    For dtDatewise_Index = 0 To dtUnlockFinal.Rows.Count - 1

                        If dtUnlockFinal.Rows(dtDatewise_Index)("CourseSubjectId") = dtDatewise.Rows(dtCopyAll_Index)("CourseSubjectId") And dtUnlockFinal.Rows(dtDatewise_Index)("Finalised") = "Y" And Convert.ToDateTime(dtUnlockFinal.Rows(dtDatewise_Index)("LockDate")) <= getServerDate() And dtUnlockFinal.Rows(dtDatewise_Index)("DivisionId") = dtDatewise.Rows(dtCopyAll_Index)("DivisionId") Then
                            intsubIncluded = 1
                        End If

                    Next

                    If intsubIncluded = 0 Then
                        dtUsers.ImportRow(dtDatewise.Rows(dtCopyAll_Index))
                    End If
                End If
            End If

        Next

        ' Returns the same dtUsers instance, now holding only the rows that passed; it is empty
        ' when every row was blocked or none came in.
        Return dtUsers
    End Function

#End Region

End Class
