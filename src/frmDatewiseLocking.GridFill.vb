' Builds the datewise locking grid in dgvUserPower from the locked final records for the chosen
' term, trial, assessment and divisions. fillGrid runs several queries through getDataTable on
' conSchool and expands each final record into one row per option and per tool. It orders the rows
' by division, subject, option subject and tool order, and when a user is chosen it keeps only the
' rows that user's USAUserPower entries allow. It then drops subjects that have sub-subject
' records, collapses duplicate rows, and shows the lock date and status of the most specific level
' each row has. The form-level dtFill table carries the rows between these stages and is replaced
' several times; initGrid is called whenever there is nothing to show.
Partial Public Class frmDatewiseLocking
    Inherits Form

    ''' <summary>
    ''' Each call starts with a new empty dtFill, and clears the grid before refilling it when rows
    ''' are found. The term, trial, assessment and user values are read straight from their combos
    ''' and concatenated into SQL and Select filters, so they must be numeric ids.
    ''' </summary>
    Private Sub fillGrid()
        ' Tag is cleared first so that a division list left from an earlier call cannot pass the
        ' check below if getDivisionId leaves it unset.
        cboDivision.Tag = Nothing
        getDivisionId()
        dtFill = New DataTable
        ' -99999 marks no trial chosen. With no trial or no division list, no query runs and the
        ' grid is reset through initGrid at the end.
        If cboTrial.SelectedValue <> -99999 And cboDivision.Tag <> Nothing Then
            ' Returns one row per locked final record (LockDate not null) for the chosen term,
            ' trial and assessment in the listed divisions. The left joins add one row per option
            ' of that record, with its option subject, lock date and status, and leave those
            ' option columns null when the record has no options.
            Dim dtData As DataTable = getDataTable("SELECT USAUserPowerFinal.FinalId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, Divisions.Description, Divisions.SlOrder AS DivOrder, USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USAUserPowerFinal.Finalised, USAUserPowerFinal.LockDate, USAUserPowerFinalOption.LockDate AS OptDate, USAUserPowerFinalOption.Finalised  AS OptStatus, USASubjectMaster_1.SubjectName AS OptsubName, USASubjectMaster_1.SubjectId AS Optsubid, USACourseSubject.SlOrder AS SubOrder, USAUserPowerFinalOption.FinalOptionId
                    FROM (((USASubjectMaster RIGHT JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (Divisions RIGHT JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) LEFT JOIN USASubjectMaster AS USASubjectMaster_1 ON USAUserPowerFinalOption.SubjectId = USASubjectMaster_1.SubjectId 
                    WHERE   (USAUserPowerFinal.DivisionId in (" & cboDivision.Tag & ")) AND (USAUserPowerFinal.LockDate IS NOT NULL) AND (USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & ") AND (USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & ") AND (USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & ")", conSchool, Nothing)
            ' Sorting the view and copying it back with ToTable gives a table whose physical row
            ' order is division, subject order, subject name, then option subject name; the
            ' expansion loop below keeps that order.
            dtData.DefaultView.Sort = "DivOrder ASC, SubOrder ASC, SubjectName ASC, OptsubName ASC"
            dtData = dtData.DefaultView.ToTable
            ' Six tool columns are appended after the 15 query columns. The positional Rows.Add
            ' calls below pass 21 values in exactly this column order, so the SELECT list and
            ' these Add calls must change together.
            dtData.Columns.Add("FinalToolId") : dtData.Columns.Add("ToolId")
            dtData.Columns.Add("ToolDate") : dtData.Columns.Add("ToolStatus")
            dtData.Columns.Add("ToolOrder", GetType(Decimal)) : dtData.Columns.Add("ToolName")
            ' Clone copies only the schema, so dtFill starts empty with the same 21 columns.
            dtFill = dtData.Clone
            ' Loads every tool entry of every final record without a filter; each dtData row is
            ' matched against it in memory below.
            Dim dtTool As DataTable = getDataTable("SELECT USAUserPowerFinal.FinalId, USAUserPowerFinalTool.FinalOptionId, USAUserPowerFinalTool.FinalToolId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinalTool.Finalised as ToolStatus, USAUserPowerFinalTool.LockDate as ToolDate, USAToolMaster.ToolId, USAToolMaster.ToolName
                    FROM USAToolMaster INNER JOIN (USAUserPowerFinal INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId) ON USAToolMaster.ToolId = USAUserPowerFinalTool.ToolId", conSchool, Nothing)
            If dtData.Rows.Count > 0 Then
                For f As Integer = 0 To dtData.Rows.Count - 1
                    ' A row with an option takes only the tools linked to that option. A row
                    ' without one takes every tool of the final record, whatever its
                    ' FinalOptionId.
                    If IsDBNull(dtData.Rows(f).Item("FinalOptionId")) = False Then
                        ' The filter is built by concatenating ids, so each must be numeric. For
                        ' example, trial 12, final 40, division 3 and option 8 give
                        ' "CourseSubjectTrialId=12 And FinalId=40 And DivisionId = 3 And
                        ' FinalOptionId=8".
                        Dim dtRows() As DataRow = dtTool.Select("CourseSubjectTrialId=" & dtData.Rows(f).Item("CourseSubjectTrialId") & " And FinalId=" & dtData.Rows(f).Item("FinalId") & " And DivisionId = " & dtData.Rows(f).Item("DivisionId") & " And FinalOptionId=" & dtData.Rows(f).Item("FinalOptionId"))
                        If dtRows.Count > 0 Then
                            For l As Integer = 0 To dtRows.Count - 1
                                ' Adds one output row per matching tool. The dtData columns are
                                ' copied, the tool's id, date, status and name fill the tool
                                ' columns, and ToolOrder is left DBNull until it is filled from
                                ' dtSubTool. An option row with three tools becomes three rows.
                                dtFill.Rows.Add(dtData.Rows(f).Item("FinalId"), dtData.Rows(f).Item("CourseSubjectId"), dtData.Rows(f).Item("DivisionId"), dtData.Rows(f).Item("Description"), dtData.Rows(f).Item("DivOrder"), dtData.Rows(f).Item("CourseSubjectTrialId"), dtData.Rows(f).Item("SubjectName"), dtData.Rows(f).Item("Finalised"), dtData.Rows(f).Item("LockDate"), dtData.Rows(f).Item("OptDate"), dtData.Rows(f).Item("OptStatus"), dtData.Rows(f).Item("OptsubName"), dtData.Rows(f).Item("Optsubid"), dtData.Rows(f).Item("SubOrder"), dtData.Rows(f).Item("FinalOptionId"), dtRows(l).Item("FinalToolId"), dtRows(l).Item("ToolId"), dtRows(l).Item("ToolDate"), dtRows(l).Item("ToolStatus"), DBNull.Value, dtRows(l).Item("ToolName"))
                            Next
                        Else
                            ' With no tools, the option row is kept once and its tool columns stay
                            ' null.
                            dtFill.ImportRow(dtData.Rows(f))
                        End If
                    Else
                        Dim dtRows() As DataRow = dtTool.Select("CourseSubjectTrialId=" & dtData.Rows(f).Item("CourseSubjectTrialId") & " And FinalId=" & dtData.Rows(f).Item("FinalId") & " And DivisionId = " & dtData.Rows(f).Item("DivisionId"))
                        If dtRows.Count > 0 Then
                            For l As Integer = 0 To dtRows.Count - 1
                                ' Same expansion for a record without options. The option columns
                                ' are forced to DBNull, so the display code falls through to the
                                ' final record's own date and status whenever the row has no tool.
                                dtFill.Rows.Add(dtData.Rows(f).Item("FinalId"), dtData.Rows(f).Item("CourseSubjectId"), dtData.Rows(f).Item("DivisionId"), dtData.Rows(f).Item("Description"), dtData.Rows(f).Item("DivOrder"), dtData.Rows(f).Item("CourseSubjectTrialId"), dtData.Rows(f).Item("SubjectName"), dtData.Rows(f).Item("Finalised"), dtData.Rows(f).Item("LockDate"), DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, dtData.Rows(f).Item("SubOrder"), DBNull.Value, dtRows(l).Item("FinalToolId"), dtRows(l).Item("ToolId"), dtRows(l).Item("ToolDate"), dtRows(l).Item("ToolStatus"), DBNull.Value, dtRows(l).Item("ToolName"))
                            Next
                        Else
                            dtFill.ImportRow(dtData.Rows(f))
                        End If

                    End If
                Next
            End If
            ' Reads the tool order for each course-subject trial and tool under the selected term,
            ' trial and assessment; Distinct drops duplicate rows.
            Dim dtSubTool As DataTable = getDataTable("SELECT Distinct USACourseSubjectTrialTool.ToolOrder, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrialTool.CourseSubjectTrialId, USACourseSubjectTrialTool.ToolId
                         FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                         WHERE  (USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & ") AND (USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & ") AND (USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & ")", conSchool, Nothing)

            ' When there are no order rows at all, ToolOrder stays null and the extra sort is
            ' skipped, so dtFill keeps the order built above.
            If dtSubTool.Rows.Count > 0 Then
                For x As Integer = 0 To dtFill.Rows.Count - 1
                    If IsDBNull(dtFill.Rows(x).Item("ToolId")) = False Then
                        ' Only the first match's ToolOrder is used if a trial/tool pair appears
                        ' more than once.
                        Dim dtRows() As DataRow = dtSubTool.Select("CourseSubjectTrialId=" & dtFill.Rows(x).Item("CourseSubjectTrialId") & " And ToolId = " & dtFill.Rows(x).Item("ToolId"))
                        If dtRows.Count > 0 Then
                            dtFill.Rows(x).Item("ToolOrder") = dtRows(0).Item("ToolOrder")
                        End If
                    End If
                Next
                ' ToolOrder was added as a Decimal column, so it sorts by value: 2 comes before
                ' 10.
                dtFill.DefaultView.Sort = "DivOrder ASC, SubOrder ASC, SubjectName ASC, OptsubName ASC,ToolOrder ASC,ToolName ASC"
                ' ToTable materialises the sorted view, so rows now follow division, subject and
                ' option subject, then tool order with tool name breaking ties. Within a group,
                ' rows with a null ToolOrder sort ahead of numbered ones.
                dtFill = dtFill.DefaultView.ToTable
            End If

            ' -9999 means no user filter. Any other value restricts the rows to those allowed by
            ' that user's USAUserPower entries.
            If cboUser.SelectedValue <> -9999 Then
                ' The copy holds the rows while dtFill is emptied and refilled, in the same order,
                ' with only the allowed rows. If the user has no USAUserPower rows, dtFill stays
                ' empty.
                Dim dt As DataTable = dtFill.Copy()
                dtFill.Rows.Clear()
                'Fill this table with the new view of subject
                Dim dtPower As DataTable = getDataTable("Select *
                        From USAUserPower where UserId = " & cboUser.SelectedValue, conSchool, Nothing)
                If dtPower.Rows.Count > 0 Then
                    If dt.Rows.Count > 0 Then
                        For f As Integer = 0 To dt.Rows.Count - 1
                            Dim intF As Integer = 0
                            ' Four cases, split by whether the row has a tool and an option
                            ' subject. With both, access needs a power row for the same course
                            ' subject, option subject, division and tool. Failing that, a
                            ' subject-level row grants access only when the user has no tool-level
                            ' row for that subject and division.
                            If IsDBNull(dt.Rows(f).Item("ToolId")) = False And IsDBNull(dt.Rows(f).Item("Optsubid")) = False Then
                                Dim dtSubRow() As DataRow = dtPower.Select("CourseSubjectId =" & dt.Rows(f).Item("CourseSubjectId") & " And SubjectId=" & dt.Rows(f).Item("Optsubid") & "And DivisionId=" & dt.Rows(f).Item("DivisionId") & " And ToolId = " & dt.Rows(f).Item("ToolId"))
                                If dtSubRow.Count > 0 Then
                                    ' Re-checks the selected matches by direct comparison; intF =
                                    ' 1 marks the row as allowed.
                                    For r As Integer = 0 To dtPower.Rows.Count - 1
                                        If IsDBNull(dtPower.Rows(r).Item("ToolId")) = False And IsDBNull(dtPower.Rows(r).Item("SubjectId")) = False Then
                                            If dtPower.Rows(r).Item("CourseSubjectId") = dt.Rows(f).Item("CourseSubjectId") And dtPower.Rows(r).Item("ToolId") = dt.Rows(f).Item("ToolId") And dtPower.Rows(r).Item("SubjectId") = dt.Rows(f).Item("Optsubid") And dtPower.Rows(r).Item("DivisionId") = dt.Rows(f).Item("DivisionId") Then
                                                intF = 1
                                            End If
                                        End If
                                    Next
                                End If
                                If intF = 0 Then
                                    ' The fallback is tried only when no exact tool row exists.
                                    If dtSubRow.Count = 0 Then
                                        ' Any tool row for this subject and division limits the
                                        ' user to those tools, so this row is dropped. For
                                        ' example, a user holding only tool 5 for subject 9 does
                                        ' not see tool 6 of subject 9.
                                        Dim dtToolRows As DataRow() = dtPower.Select("CourseSubjectId =" & dt.Rows(f).Item("CourseSubjectId") & " And SubjectId=" & dt.Rows(f).Item("Optsubid") & "And DivisionId=" & dt.Rows(f).Item("DivisionId") & " And ToolId is not null")
                                        If dtToolRows.Count = 0 Then
                                            ' With no tool rows at all, a power row naming the
                                            ' same course subject, subject and division grants
                                            ' every tool under it.
                                            For r As Integer = 0 To dtPower.Rows.Count - 1
                                                If IsDBNull(dtPower.Rows(r).Item("SubjectId")) = False Then
                                                    If dtPower.Rows(r).Item("CourseSubjectId") = dt.Rows(f).Item("CourseSubjectId") And dtPower.Rows(r).Item("SubjectId") = dt.Rows(f).Item("Optsubid") And dtPower.Rows(r).Item("DivisionId") = dt.Rows(f).Item("DivisionId") Then
                                                        intF = 1
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                    ' Rows still at intF = 0 are not imported.
                                    If intF > 0 Then
                                        dtFill.ImportRow(dt.Rows(f))
                                    End If
                                Else
                                    dtFill.ImportRow(dt.Rows(f))
                                End If
                            ElseIf IsDBNull(dt.Rows(f).Item("ToolId")) And IsDBNull(dt.Rows(f).Item("Optsubid")) = False Then
                                ' Option row without tools: it is kept when any power row names
                                ' the same course subject, option subject and division, whatever
                                ' that row's ToolId.
                                For r As Integer = 0 To dtPower.Rows.Count - 1
                                    If IsDBNull(dtPower.Rows(r).Item("SubjectId")) = False Then
                                        If dtPower.Rows(r).Item("CourseSubjectId") = dt.Rows(f).Item("CourseSubjectId") And dtPower.Rows(r).Item("SubjectId") = dt.Rows(f).Item("Optsubid") And dtPower.Rows(r).Item("DivisionId") = dt.Rows(f).Item("DivisionId") Then
                                            intF = 1
                                        End If
                                    End If
                                Next
                                If intF > 0 Then
                                    dtFill.ImportRow(dt.Rows(f))
                                End If
                            ElseIf IsDBNull(dt.Rows(f).Item("ToolId")) = False And IsDBNull(dt.Rows(f).Item("Optsubid")) Then
                                ' Tool row without an option subject: same two-step rule as above,
                                ' but keyed only on course subject, division and tool, ignoring
                                ' SubjectId.
                                Dim dtSubRow() As DataRow = dtPower.Select("CourseSubjectId =" & dt.Rows(f).Item("CourseSubjectId") & "And DivisionId=" & dt.Rows(f).Item("DivisionId") & " And ToolId = " & dt.Rows(f).Item("ToolId"))
                                If dtSubRow.Count > 0 Then
                                    For r As Integer = 0 To dtPower.Rows.Count - 1
                                        If IsDBNull(dtPower.Rows(r).Item("ToolId")) = False Then
                                            If dtPower.Rows(r).Item("CourseSubjectId") = dt.Rows(f).Item("CourseSubjectId") And dtPower.Rows(r).Item("ToolId") = dt.Rows(f).Item("ToolId") And dtPower.Rows(r).Item("DivisionId") = dt.Rows(f).Item("DivisionId") Then
                                                intF = 1
                                            End If
                                        End If
                                    Next
                                End If
                                If intF = 0 Then
                                    If dtSubRow.Count = 0 Then
                                        ' Any tool row for this course subject and division limits
                                        ' access to those tools. With none, any power row for the
                                        ' course subject and division grants access.
                                        Dim dtToolRows As DataRow() = dtPower.Select("CourseSubjectId =" & dt.Rows(f).Item("CourseSubjectId") & "And DivisionId=" & dt.Rows(f).Item("DivisionId") & " And ToolId is not null")
                                        If dtToolRows.Count = 0 Then
                                            For r As Integer = 0 To dtPower.Rows.Count - 1
                                                If dtPower.Rows(r).Item("CourseSubjectId") = dt.Rows(f).Item("CourseSubjectId") And dtPower.Rows(r).Item("DivisionId") = dt.Rows(f).Item("DivisionId") Then
                                                    intF = 1
                                                End If
                                            Next
                                        End If
                                        If intF > 0 Then
                                            dtFill.ImportRow(dt.Rows(f))
                                        End If
                                    End If
                                Else
                                    dtFill.ImportRow(dt.Rows(f))
                                End If
                            ElseIf IsDBNull(dt.Rows(f).Item("ToolId")) And IsDBNull(dt.Rows(f).Item("Optsubid")) Then
                                ' Plain final record with neither tool nor option: it is kept when
                                ' any power row matches its course subject and division.
                                For r As Integer = 0 To dtPower.Rows.Count - 1
                                    If dtPower.Rows(r).Item("CourseSubjectId") = dt.Rows(f).Item("CourseSubjectId") And dtPower.Rows(r).Item("DivisionId") = dt.Rows(f).Item("DivisionId") Then
                                        intF = 1
                                    End If
                                Next
                                If intF > 0 Then
                                    dtFill.ImportRow(dt.Rows(f))
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Dim dtSubjects As New DataTable
            ' Reads the same locked final records, left-joined to their sub-subject rows, so
            ' FinalSubSubjectId is non-null only for records that have sub-subjects.
            dtSubjects = getDataTable("SELECT USAUserPowerFinal.CourseSubjectTrialId, USAUserPowerFinal.FinalId, USAUserPowerFinal.CourseSubjectId, USAUserPowerFinal.DivisionId, USAUserPowerFinal.LockDate, USAUserPowerFinalSubSubject.FinalSubSubjectId
                   FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) LEFT JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    WHERE (((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUserPowerFinal.DivisionId) In (" & cboDivision.Tag & ")) AND ((USAUserPowerFinal.LockDate) Is Not Null))", conSchool, Nothing)
            If dtSubjects.Rows.Count > 0 Then
                Dim dtCopy As DataTable = dtFill.Copy
                ' Rows are re-imported in order, skipping each row whose trial, course subject and
                ' division have a sub-subject entry. When dtSubjects is empty this step is skipped
                ' and every row stays.
                dtFill.Rows.Clear()
                For g As Integer = 0 To dtCopy.Rows.Count - 1
                    Dim dtRows() As DataRow = dtSubjects.Select("CourseSubjectTrialId = " & dtCopy.Rows(g).Item("CourseSubjectTrialId") & " And CourseSubjectId = " & dtCopy.Rows(g).Item("CourseSubjectId") & " And DivisionId=" & dtCopy.Rows(g).Item("DivisionId") & " And FinalSubSubjectId Is Not Null")
                    If dtRows.Count = 0 Then dtFill.ImportRow(dtCopy.Rows(g))
                Next
            End If
            ' ToTable with distinct set to True keeps one row per unique combination of the listed
            ' columns, which collapses identical rows left by the expansions. It also fixes the
            ' table's column order to this list.
            dtFill = dtFill.DefaultView.ToTable(True, "FinalId", "CourseSubjectId", "DivisionId", "Description", "DivOrder", "CourseSubjectTrialId", "SubjectName", "Finalised", "LockDate", "OptStatus", "OptDate", "Optsubid", "OptsubName", "FinalOptionId", "SubOrder", "FinalToolId", "ToolId", "ToolDate", "ToolStatus", "ToolOrder", "ToolName")

            If dtFill.Rows.Count > 0 Then
                With dgvUserPower
                    .Rows.Clear()
                    ' The grid gets 25 blank rows up front, and more rows are added only when
                    ' dtFill has more than 25. With 10 data rows, rows 10 to 24 stay blank.
                    .Rows.Add(25)
                    If dtFill.Rows.Count > 0 Then
                        For i As Integer = 0 To dtFill.Rows.Count - 1
                            If i >= .Rows.Count Then .Rows.Add()
                            ' Each value is stored as a string; a DBNull becomes an empty string
                            ' through ToString.
                            .Rows(i).Cells(cxFinalId).Value = dtFill.Rows(i).Item("FinalId").ToString 'FinalId
                            .Rows(i).Cells(cxSubjectTrialId).Value = dtFill.Rows(i).Item("CourseSubjectTrialId").ToString
                            .Rows(i).Cells(cxDivision).Value = dtFill.Rows(i).Item("Description").ToString
                            .Rows(i).Cells(cxFinalOptid).Value = dtFill.Rows(i).Item("FinalOptionId").ToString
                            .Rows(i).Cells(cxDivisionId).Value = dtFill.Rows(i).Item("DivisionID").ToString
                            .Rows(i).Cells(cxSubjectName).Value = dtFill.Rows(i).Item("SubjectName").ToString
                            .Rows(i).Cells(cxFinalToolid).Value = dtFill.Rows(i).Item("FinalToolId").ToString
                            .Rows(i).Cells(cxOptSubjectid).Value = dtFill.Rows(i).Item("Optsubid").ToString
                            .Rows(i).Cells(cxOptSubjectName).Value = dtFill.Rows(i).Item("OptsubName").ToString
                            .Rows(i).Cells(cxToolid).Value = dtFill.Rows(i).Item("ToolId").ToString
                            .Rows(i).Cells(cxToolName).Value = dtFill.Rows(i).Item("ToolName").ToString
                            ' Date and status come from the most specific level present: the
                            ' tool's when ToolId is set, otherwise the option's when Optsubid is
                            ' set, otherwise the final record's.
                            If IsDBNull(dtFill.Rows(i).Item("ToolId")) = False Then
                                .Rows(i).Cells(cxDate).Value = Convert.ToDateTime(dtFill.Rows(i).Item("ToolDate")).ToShortDateString()
                                ' "Y" shows as Locked and "T" as Temporarily Unlocked; any other
                                ' value leaves the status cell empty.
                                If dtFill.Rows(i).Item("ToolStatus").ToString = "Y" Then
                                    .Rows(i).Cells(cxStatus).Value = "Locked"
                                ElseIf dtFill.Rows(i).Item("ToolStatus").ToString = "T" Then
                                    .Rows(i).Cells(cxStatus).Value = "Temporarily Unlocked"
                                End If
                            ElseIf IsDBNull(dtFill.Rows(i).Item("Optsubid")) = False Then
                                .Rows(i).Cells(cxDate).Value = Convert.ToDateTime(dtFill.Rows(i).Item("OptDate")).ToShortDateString()
                                If dtFill.Rows(i).Item("OptStatus").ToString = "Y" Then
                                    .Rows(i).Cells(cxStatus).Value = "Locked"
                                ElseIf dtFill.Rows(i).Item("OptStatus").ToString = "T" Then
                                    .Rows(i).Cells(cxStatus).Value = "Temporarily Unlocked"
                                End If
                            Else
                                .Rows(i).Cells(cxDate).Value = Convert.ToDateTime(dtFill.Rows(i).Item("LockDate")).ToShortDateString()
                                If dtFill.Rows(i).Item("Finalised").ToString = "Y" Then
                                    .Rows(i).Cells(cxStatus).Value = "Locked"
                                ElseIf dtFill.Rows(i).Item("Finalised").ToString = "T" Then
                                    .Rows(i).Cells(cxStatus).Value = "Temporarily Unlocked"
                                End If
                            End If

                        Next
                        ' Auto-sizing to all cells is applied after filling, so column widths fit
                        ' the loaded text.
                        For f As Integer = 0 To dgvUserPower.Columns.Count - 1
                            dgvUserPower.Columns(f).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                        Next
                    End If
                    dtFill.Dispose()
                End With
            Else
                ' No rows survived the filters, so the grid is reset through initGrid.
                initGrid()
            End If
        Else
            ' Reached when no trial is chosen or the division list is Nothing.
            initGrid()
        End If
    End Sub

End Class
