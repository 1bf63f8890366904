' Builds the rows of a mark-entry report by filtering and relabelling the rows already held in
' dtToolMarkEntryNtDn, and returns them in dtFinal. It first loads every student, subject, trial,
' tool and criteria row matching the selections on the form, then reshapes that data through
' compStudWiseToolDtsFOROption and OptionSubjectData into dtTrial. Each row of dtToolMarkEntryNtDn
' is then checked by setting the shared fields divId, criteriaCourseSubTrid and
' criteriaCourseSubTrTlid and calling getTrialCount or getToolCount, whose results are read back
' from dtTrialCount or dtToolCount. For optional subjects (SubjectStatus "O") the row's tool or
' subject name gets the option subject names appended, and some rows are kept only if an option's
' student count matches its entries in dtTrial. The source rows are edited in place before they
' are copied.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WinForms
Partial Public Class frmMarkEntryMissingRpt
    Inherits Form

    ''' <summary>
    ''' Returns dtFinal, which is also a form field, so callers and other methods see the same table
    ''' afterwards; the renames it makes to dtToolMarkEntryNtDn also persist after the call.
    ''' </summary>
    Private Function compareToolDts()
        ' Clone copies only the schema, so dtFinal starts empty but has the columns ImportRow
        ' needs for the rows copied in below.
        dtFinal = dtToolMarkEntryNtDn.Clone
        divId = 0
        ' Both filters start as " AND 1=1", which matches every row, so they can be concatenated
        ' into the WHERE clause even when no subject or division is chosen.
        Dim strCSub As String = " AND 1=1"
        Dim strDiv As String = " AND 1=1"
        Dim dtSub, dt As New DataTable
        Dim dtTrial As New DataTable
        ' -9999 is the combo value treated as "all"; any other value narrows the query to that
        ' course subject.
        If cboSubject.SelectedValue <> -9999 Then
            strCSub = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        End If
        ' As with the subject, a division filter is appended only when a specific division is
        ' selected; otherwise every division of the course is included.
        If cboDivision.SelectedValue <> -9999 Then
            strDiv = strDiv & "AND ((Students.DivisionID)=" & cboDivision.SelectedValue & ")"
        End If
        ' The LEFT and RIGHT joins around the tool and criteria tables keep a trial that has no
        ' tool, so such rows come back with null tool columns. Only students whose
        ' TerminationStatus is False are returned, and every selected combo value is concatenated
        ' straight into the SQL text.
        dt = getDataTable("SELECT Courses.CourseID, Courses.Description, 
        Divisions.DivisionID,Divisions.SlOrder as DivOrder, Divisions.Description as division, USACoursePart.CoursePartId, 
        Students.ClassNo, Students.AdmissionNo, Students.Name, USASubjectMaster.SubjectId,
        USASubjectMaster.SubjectName, USACourseSubject.CourseSubjectId, 
        USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.CourseSubjectTrialId,
         USAToolMaster.ToolName, 
        USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACriteriaMaster.CriteriaName,
        USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USATrialMaster.TrialId, 
        USATrialMaster.TrialName,USACourseSubject.SlOrder,USACourseSubjectTrialTool.ToolOrder,USACourseSubjectToolCriteria.CriteriaOrder ,USACourseSubjectTrialTool.ToolId, USASubjectMaster.SubjectStatus
        FROM USATrialMaster INNER JOIN (USAToolMaster RIGHT JOIN (USASubjectMaster INNER JOIN ((((((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseId = USACoursePart.CourseId) AND (Divisions.DivisionId = Students.DivisionId)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN (USACourseSubjectTrialTool LEFT JOIN (USACriteriaMaster RIGHT JOIN USACourseSubjectToolCriteria ON USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId) ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
        where Students.CourseID= " & cboCourse.SelectedValue & strDiv & " and USACoursePart.PartId= " & cboPart.SelectedValue & " and 
         USACourseSubjectAssessment.AssessmentId = " & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId = " & cboTrial.SelectedValue & strCSub & " AND Students.TerminationStatus=False ", conSchool, Nothing)
        ' dt goes through two reshaping steps; the result dtTrial must expose SubjectId,
        ' DivisionID, CourseSubjectTrialId and CourseSubjectTrialToolId, because the option checks
        ' below call Select on those columns.
        dtSub = compStudWiseToolDtsFOROption(dt)
        dtTrial = OptionSubjectData(dtSub)
        ' Each source row takes exactly one of two paths: rows with no tool id are checked at
        ' trial level, and rows with a tool id are checked at tool level first, then trial level.
        For i As Integer = 0 To dtToolMarkEntryNtDn.Rows.Count - 1
            divId = 0
            ' Value stays 1 while rows are being processed and is set to 0 once the loop ends.
            Value = 1
            ' A null tool id means the row stands for a whole trial, so only the trial count
            ' applies.
            If IsDBNull(dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) Then
                divId = dtToolMarkEntryNtDn.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")
                ' getTrialCount reads divId and criteriaCourseSubTrid, which is why both are
                ' assigned just before it, and its result is read from dtTrialCount.
                getTrialCount()
                ' An empty trial count keeps the row for every subject type. Optional subjects
                ' only get their option names added before the row is copied.
                If dtTrialCount.Rows.Count = 0 Then
                    Dim optionSub As String = ""
                    Dim dtOptionSub As New DataTable
                    ' The query lists each subject that students have chosen for this course
                    ' subject. If none have been chosen, the row is still copied, but without a
                    ' name suffix.
                    If dtToolMarkEntryNtDn.Rows(i)("SubjectStatus") = "O" Then
                        dtOptionSub = getDataTable("SELECT Distinct USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus, USAStudentOptions.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectId") & "))", conSchool, Nothing)
                        If dtOptionSub.Rows.Count > 0 Then
                            ' Every name gets a trailing comma and TrimEnd removes the last one.
                            ' For options A and B the text becomes "A,B,", then "A,B", and a tool
                            ' named "Oral" becomes "Oral- (A,B)".
                            For k = 0 To dtOptionSub.Rows.Count - 1
                                If k = 0 Then
                                    optionSub += dtOptionSub.Rows(k)("SubjectName") & ","
                                Else
                                    optionSub += dtOptionSub.Rows(k)("SubjectName") & ","
                                End If
                            Next
                            optionSub = optionSub.TrimEnd(",")
                            ' The suffix goes on ToolName when the row has a tool name; otherwise
                            ' it goes on SubjectName. If both are null, nothing is renamed.
                            If Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("ToolName")) Then
                                If optionSub <> "" Then
                                    dtToolMarkEntryNtDn.Rows(i)("ToolName") = dtToolMarkEntryNtDn.Rows(i)("ToolName") & "- (" & optionSub & ")"
                                End If
                            ElseIf Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("SubjectName")) Then
                                If optionSub <> "" Then
                                    dtToolMarkEntryNtDn.Rows(i)("SubjectName") = dtToolMarkEntryNtDn.Rows(i)("SubjectName") & "- (" & optionSub & ")"
                                End If
                            End If

                        End If
                    End If
                    ' The rename above changes the source row itself, so both dtToolMarkEntryNtDn
                    ' and the copy imported into dtFinal carry the longer name.
                    drFinalMarkEntryTool = dtToolMarkEntryNtDn.Rows(i)
                    dtFinal.ImportRow(drFinalMarkEntryTool)
                Else
                    ' When the trial count has rows, only optional subjects are considered here; a
                    ' non-optional row on this path is not copied into dtFinal.
                    If dtToolMarkEntryNtDn.Rows(i)("SubjectStatus") = "O" Then
                        Dim pass As Integer = 0
                        Dim stuCount As Integer = 0
                        Dim dtStudent As Integer = 0
                        Dim OptionSubNames As String = ""
                        Dim OptionSubId As String = ""
                        Dim dtOptionSub As New DataTable
                        Dim dtOptionStu As New DataTable
                        divId = dtToolMarkEntryNtDn.Rows(i)("DivisionID")
                        dtOptionSub = getDataTable("SELECT Distinct USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus, USAStudentOptions.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectId") & "))", conSchool, Nothing)
                        If dtOptionSub.Rows.Count > 0 Then
                            For k = 0 To dtOptionSub.Rows.Count - 1
                                ' Counts the students in this course and division who chose option
                                ' k. Because the count query returns one row, stuCount is replaced
                                ' on each pass.
                                dtOptionStu = getDataTable("SELECT Count(USAStudentOptions.AdmissionNo) AS [Count]
                                    FROM USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectId") & ") AND ((USAStudentOptions.SubjectId)=" & dtOptionSub.Rows(k)("SubjectId") & ") AND ((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID)=" & divId & "))", conSchool, Nothing)
                                If dtOptionStu.Rows.Count > 0 Then
                                    stuCount = dtOptionStu.Rows(0)("Count")
                                End If
                                ' On this path the tool id is null, so the trial-id filter is the
                                ' one that applies; dtStudent is the number of dtTrial rows for
                                ' this option, trial and division.
                                If Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) Then
                                    dtStudent = dtTrial.Select("SubjectId=" & dtOptionSub.Rows(k)("SubjectId") & "AND CourseSubjectTrialToolId=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId") & " AND DivisionID =" & divId).Length()
                                ElseIf Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")) Then
                                    dtStudent = dtTrial.Select("SubjectId=" & dtOptionSub.Rows(k)("SubjectId") & "AND CourseSubjectTrialId=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialId") & " AND DivisionID =" & divId).Length()
                                End If
                                ' An option counts only when its number of dtTrial rows equals the
                                ' number of students who chose it. For example, 12 students and 12
                                ' rows adds the option's name and id, while 12 students and 10
                                ' rows skips it.
                                If (stuCount = dtStudent) Then
                                    pass = 1
                                    If k = 0 Then
                                        OptionSubNames += dtOptionSub.Rows(k)("SubjectName") & ","
                                        OptionSubId += dtOptionSub.Rows(k)("SubjectId") & ","
                                    Else
                                        OptionSubNames += dtOptionSub.Rows(k)("SubjectName") & ","
                                        OptionSubId += dtOptionSub.Rows(k)("SubjectId") & ","
                                    End If
                                End If
                            Next
                            ' OptionSubjectID receives the matched ids in the same comma-separated
                            ' form as the names, for example "3,7".
                            OptionSubNames = OptionSubNames.TrimEnd(",")
                            OptionSubId = OptionSubId.TrimEnd(",")
                            ' The name suffix and OptionSubjectID are written only when at least
                            ' one option matched, because otherwise OptionSubNames is empty.
                            If Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("ToolName")) Then
                                If OptionSubNames <> "" Then
                                    dtToolMarkEntryNtDn.Rows(i)("ToolName") = dtToolMarkEntryNtDn.Rows(i)("ToolName") & "- (" & OptionSubNames & ")"
                                    dtToolMarkEntryNtDn.Rows(i)("OptionSubjectID") = OptionSubId
                                End If
                            ElseIf Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("SubjectName")) Then
                                If OptionSubNames <> "" Then
                                    dtToolMarkEntryNtDn.Rows(i)("SubjectName") = dtToolMarkEntryNtDn.Rows(i)("SubjectName") & "- (" & OptionSubNames & ")"
                                    dtToolMarkEntryNtDn.Rows(i)("OptionSubjectID") = OptionSubId
                                End If
                            End If
                            ' pass is 1 only if some option matched above. If none matched, the
                            ' row is left out of dtFinal and its names stay unchanged.
                            If pass = 1 Then
                                drFinalMarkEntryTool = dtToolMarkEntryNtDn.Rows(i)
                                dtFinal.ImportRow(drFinalMarkEntryTool)
                            End If
                        End If
                    End If
                End If
            ElseIf Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) Then
                ' A row with a tool is checked against the tool count for this trial, tool and
                ' division first.
                divId = dtToolMarkEntryNtDn.Rows(i)("DivisionID")
                criteriaCourseSubTrid = dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")
                criteriaCourseSubTrTlid = dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")
                getToolCount()
                If dtToolCount.Rows.Count = 0 Then
                    ' If the tool has no count, the check is repeated with the tool id set to 0
                    ' while divId and the trial id stay the same.
                    criteriaCourseSubTrTlid = 0
                    getToolCount()
                    ' If neither tool-level check finds rows, the trial count decides: an empty
                    ' result keeps the row with option names added, and a non-empty result drops
                    ' the row.
                    If dtToolCount.Rows.Count = 0 Then
                        getTrialCount()
                        If dtTrialCount.Rows.Count = 0 Then
                            Dim optionSub As String = ""
                            Dim dtOptionSub As New DataTable
                            ' This renaming matches the trial-only path above: every chosen option
                            ' name is appended, with no per-option student comparison.
                            If dtToolMarkEntryNtDn.Rows(i)("SubjectStatus") = "O" Then
                                dtOptionSub = getDataTable("SELECT Distinct USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus, USAStudentOptions.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectId") & "))", conSchool, Nothing)
                                If dtOptionSub.Rows.Count > 0 Then
                                    For k = 0 To dtOptionSub.Rows.Count - 1
                                        If k = 0 Then
                                            optionSub += dtOptionSub.Rows(k)("SubjectName") & ","
                                        Else
                                            optionSub += dtOptionSub.Rows(k)("SubjectName") & ","
                                        End If
                                    Next
                                    optionSub = optionSub.TrimEnd(",")
                                    If Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("ToolName")) Then
                                        If optionSub <> "" Then
                                            dtToolMarkEntryNtDn.Rows(i)("ToolName") = dtToolMarkEntryNtDn.Rows(i)("ToolName") & "- (" & optionSub & ")"
                                        End If
                                    ElseIf Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("SubjectName")) Then
                                        If optionSub <> "" Then
                                            dtToolMarkEntryNtDn.Rows(i)("SubjectName") = dtToolMarkEntryNtDn.Rows(i)("SubjectName") & "- (" & optionSub & ")"
                                        End If
                                    End If
                                End If
                            End If
                            drFinalMarkEntryTool = dtToolMarkEntryNtDn.Rows(i)
                            dtFinal.ImportRow(drFinalMarkEntryTool)
                            ' Resetting optionSub has no effect outside this block, since the
                            ' variable is declared inside it.
                            optionSub = ""
                        End If
                    Else
                        ' When the tool-id-0 check finds rows, the row is always copied; optional
                        ' subjects just get their option names appended first.
                        Dim optionSub As String = ""
                        Dim dtOptionSub As New DataTable
                        If dtToolMarkEntryNtDn.Rows(i)("SubjectStatus") = "O" Then
                            dtOptionSub = getDataTable("SELECT Distinct USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus, USAStudentOptions.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectId") & "))", conSchool, Nothing)
                            If dtOptionSub.Rows.Count > 0 Then
                                For k = 0 To dtOptionSub.Rows.Count - 1
                                    If k = 0 Then
                                        optionSub += dtOptionSub.Rows(k)("SubjectName") & ","
                                    Else
                                        optionSub += dtOptionSub.Rows(k)("SubjectName") & ","
                                    End If
                                Next
                                optionSub = optionSub.TrimEnd(",")
                                If Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("ToolName")) Then
                                    If optionSub <> "" Then
                                        dtToolMarkEntryNtDn.Rows(i)("ToolName") = dtToolMarkEntryNtDn.Rows(i)("ToolName") & "- (" & optionSub & ")"
                                    End If
                                ElseIf Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("SubjectName")) Then
                                    If optionSub <> "" Then
                                        dtToolMarkEntryNtDn.Rows(i)("SubjectName") = dtToolMarkEntryNtDn.Rows(i)("SubjectName") & "- (" & optionSub & ")"
                                    End If
                                End If
                            End If
                        End If
                        ' The copy happens whether or not the subject is optional or any option
                        ' names were found.
                        drFinalMarkEntryTool = dtToolMarkEntryNtDn.Rows(i)
                        dtFinal.ImportRow(drFinalMarkEntryTool)
                        optionSub = ""
                    End If
                Else
                    ' When the tool itself has a count, only optional subjects are checked
                    ' further; non-optional rows on this path are not copied.
                    If dtToolMarkEntryNtDn.Rows(i)("SubjectStatus") = "O" Then
                        Dim pass As Integer = 0
                        Dim stuCount As Integer = 0
                        Dim dtStudent As Integer = 0
                        Dim OptionSubNames As String = ""
                        Dim OptionSubId As String = ""
                        Dim dtOptionSub As New DataTable
                        Dim dtOptionStu As New DataTable
                        divId = dtToolMarkEntryNtDn.Rows(i)("DivisionID")

                        dtOptionSub = getDataTable("SELECT Distinct USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectStatus, USAStudentOptions.CourseSubjectId
                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectId") & "))", conSchool, Nothing)
                        If dtOptionSub.Rows.Count > 0 Then
                            For k = 0 To dtOptionSub.Rows.Count - 1
                                ' stuCount is the number of students in this course and division
                                ' who chose option k for the row's course subject.
                                dtOptionStu = getDataTable("SELECT Count(USAStudentOptions.AdmissionNo) AS [Count]
                                    FROM USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectId") & ") AND ((USAStudentOptions.SubjectId)=" & dtOptionSub.Rows(k)("SubjectId") & ") AND ((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID)=" & divId & "))", conSchool, Nothing)
                                If dtOptionStu.Rows.Count > 0 Then
                                    stuCount = dtOptionStu.Rows(0)("Count")
                                End If
                                ' Here the tool id is present, so dtStudent counts dtTrial rows
                                ' for this option, this tool and this division.
                                If Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId")) Then
                                    dtStudent = dtTrial.Select("SubjectId=" & dtOptionSub.Rows(k)("SubjectId") & "AND CourseSubjectTrialToolId=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialToolId") & " AND DivisionID =" & divId).Length()
                                ElseIf Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialId")) Then
                                    dtStudent = dtTrial.Select("SubjectId=" & dtOptionSub.Rows(k)("SubjectId") & "AND CourseSubjectTrialId=" & dtToolMarkEntryNtDn.Rows(i)("CourseSubjectTrialId") & " AND DivisionID =" & divId).Length()
                                End If
                                ' As on the trial path, an option is listed only when its dtTrial
                                ' row count equals its student count, and pass records that at
                                ' least one did.
                                If (stuCount = dtStudent) Then
                                    pass = 1
                                    If k = 0 Then
                                        OptionSubNames += dtOptionSub.Rows(k)("SubjectName") & ","
                                        OptionSubId += dtOptionSub.Rows(k)("SubjectId") & ","
                                    Else
                                        OptionSubNames += dtOptionSub.Rows(k)("SubjectName") & ","
                                        OptionSubId += dtOptionSub.Rows(k)("SubjectId") & ","
                                    End If
                                End If
                            Next
                            OptionSubNames = OptionSubNames.TrimEnd(",")
                            OptionSubId = OptionSubId.TrimEnd(",")
                            If Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("ToolName")) Then
                                If OptionSubNames <> "" Then
                                    dtToolMarkEntryNtDn.Rows(i)("ToolName") = dtToolMarkEntryNtDn.Rows(i)("ToolName") & "- (" & OptionSubNames & ")"
                                    dtToolMarkEntryNtDn.Rows(i)("OptionSubjectID") = OptionSubId
                                End If
                            ElseIf Not IsDBNull(dtToolMarkEntryNtDn.Rows(i)("SubjectName")) Then
                                If OptionSubNames <> "" Then
                                    dtToolMarkEntryNtDn.Rows(i)("SubjectName") = dtToolMarkEntryNtDn.Rows(i)("SubjectName") & "- (" & OptionSubNames & ")"
                                    dtToolMarkEntryNtDn.Rows(i)("OptionSubjectID") = OptionSubId
                                End If
                            End If
                            ' Rows where no option's counts matched are not copied, which keeps
                            ' them out of the returned dtFinal.
                            If pass = 1 Then
                                drFinalMarkEntryTool = dtToolMarkEntryNtDn.Rows(i)
                                dtFinal.ImportRow(drFinalMarkEntryTool)
                            End If
                        End If
                    End If
                End If
            End If

            ' The shared criteria ids are returned to 0 after every row, so they do not carry one
            ' row's trial or tool into a later count call, and they end at 0 when the method
            ' returns.
            drFinalMarkEntryTool = Nothing
            criteriaCourseSubTrid = 0
            criteriaCourseSubTrTlid = 0
        Next
        ' Value returns to 0 only after all rows are done; an exception thrown in the loop would
        ' leave it at 1.
        Value = 0
        Return dtFinal
    End Function

End Class
