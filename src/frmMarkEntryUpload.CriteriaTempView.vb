' Decides whether marks for the chosen assessment, term and trial can still be loaded for a
' division's course subject. If they can, it gathers three tables and hands them to
' criteriaTempUpload: the student list, the trial/tool mark lines and the criteria mark lines.
' There are two parallel branches. When optSubId is positive, the student list and trial lines are
' limited to students registered for that subject in USAStudentOptions; otherwise the path is
' gated by chkIfOptSub and covers the whole division. Each branch first looks in USAUploadMark for
' rows with UploadStatus "Y", first limited to the tool list and then for any tool, and proceeds
' only when no such row blocks it; otherwise lblUser reports the subject as already uploaded.
' Every query reads form-level values such as divisionId, courseSubid, courseid, trialEntryId and
' optSubId, so getPartId and getIds are called before any query is built.
Imports System.Data.OleDb

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' dtTmpTol must have a ToolId column, because it is filtered with Select("ToolId = ...").
    ''' TempTool and TempCouSubTrTool are spliced verbatim inside SQL IN (...) clauses, so each must
    ''' be a non-empty, comma-separated list of numeric ids. transObj, when supplied, is used only
    ''' for the student, trial-line and criteria-line reads.
    ''' </summary>
    Private Sub criteriaTempView(ByVal dtTmpTol As DataTable, ByVal TempTool As String, ByVal TempCouSubTrTool As String, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtMembers As New DataTable
        Dim dtTrLines As New DataTable
        Dim dtToolLines As New DataTable
        Dim dtTmpTblSchool As New DataTable
        Dim strQry As String = String.Empty
        ' Both calls run before any query text is assembled. The form fields read below
        ' (divisionId, courseSubid, courseid, trialEntryId, optSubId) are therefore used as they
        ' stand after these two calls return.
        getPartId(transObj)
        getIds(transObj)
        Dim Qry As String
        Dim trQry As String
        Dim toolQry As String
        ' A positive optSubId selects the per-subject path, where students and trial lines are
        ' limited to those with that SubjectId in USAStudentOptions. Zero or a negative value
        ' falls through to the chkIfOptSub path.
        If optSubId > 0 Then
            ' First upload check: a row with status "Y" for this assessment, division, course
            ' subject, term, trial and subject, whose ToolId is in TempTool, sends control to the
            ' already-uploaded message at the end of this branch. The combo values are
            ' concatenated directly, so each SelectedValue must render as a number. This read uses
            ' conSchool with no transaction even when transObj is set.
            dtTmpTblSchool = getDataTable("SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""Y""))", conSchool, Nothing)
            ' No requested tool has an upload row, so the same filter is repeated without the
            ' ToolId condition to see what else has been uploaded for this subject.
            If dtTmpTblSchool.Rows.Count = 0 Then
                ' Same conditions as the first check, only without the ToolId IN clause.
                dtTmpTblSchool = getDataTable("SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))", conSchool, Nothing)
                ' Nothing at all is uploaded for the subject, so the data load goes ahead without
                ' any per-tool comparison.
                If dtTmpTblSchool.Rows.Count = 0 Then
                    ' Student list for the course and division, narrowed below. ClassNo,
                    ' AdmissionNo, Name and AdmissionNoActual are the columns that reach
                    ' criteriaTempUpload.
                    Qry = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId

                    ' When the box is ticked, students whose TerminationStatus is True are left
                    ' out of the list.
                    If chkAvoidStudents.Checked = True Then
                        Qry = Qry & " AND ((Students.TerminationStatus)=False)"
                    End If
                    ' The subquery keeps only admission numbers registered in USAStudentOptions
                    ' for this course subject and optSubId, so students who did not take the
                    ' subject get no row.
                    Qry = Qry & " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"


                    ' Ordering by ClassNo then Name fixes the order in which students reach
                    ' criteriaTempUpload.
                    Qry = Qry & " ORDER BY ClassNo,Name "
                    ' Passes the caller's transaction on when one was given; otherwise the read
                    ' runs without one. The same pattern repeats for every later read.
                    If transObj Is Nothing Then
                        dtMembers = getDataTable(Qry, conSchool, Nothing)
                    Else
                        dtMembers = getDataTable(Qry, conSchool, transObj)
                    End If
                    ' With no students there is nothing to load, and this branch ends without
                    ' changing lblUser.
                    If dtMembers.Rows.Count > 0 Then
                        ' Trial and tool mark lines for the saved trial entry, one row per
                        ' trial-detail and tool-detail pair. Rows are restricted to the division,
                        ' to students holding optSubId in USAStudentOptions for the trial's course
                        ' subject, and to the tool ids in TempCouSubTrTool. Null marks and
                        ' percentages come back as empty strings through IIf, IsNull and CStr, so
                        ' consumers see text rather than DBNull. Both grade tables are LEFT
                        ' JOINed, so an entry without a grade still appears, with a null grade
                        ' name.
                        trQry = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                               CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS TrialMarkInPer, 
                               USATrialMarkEntryDet.GradeId AS TrialGradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, 
                               USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                               FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                               Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON (USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                               WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN" & "(" & TempCouSubTrTool & "))"

                        If transObj Is Nothing Then
                            dtTrLines = getDataTable(trQry, conSchool, Nothing)
                        Else
                            dtTrLines = getDataTable(trQry, conSchool, transObj)
                        End If

                        ' Criteria mark lines under each tool entry, filtered by division, trial
                        ' entry and TempCouSubTrTool but not by subject, and sorted by
                        ' CriteriaOrder. The inner joins drop tool entries that have no criteria
                        ' rows. The LEFT JOIN to USAGradeMaster keeps ungraded criteria rows.
                        ' Marks are again turned into strings, with empty text for null.
                        toolQry = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId,
                        USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USACriteriaMarkEntryDet.Mark),"""",USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, 
                        CStr(IIf(IsNull(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade, USACourseSubjectToolCriteria.CriteriaOrder
                        FROM USACourseSubjectToolCriteria INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo)
                        INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId)
                        ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId
                        WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN" & "(" & TempCouSubTrTool & "))
                        ORDER BY USACourseSubjectToolCriteria.CriteriaOrder"

                        If transObj Is Nothing Then
                            dtToolLines = getDataTable(toolQry, conSchool, Nothing)
                        Else
                            dtToolLines = getDataTable(toolQry, conSchool, transObj)
                        End If

                        ' Hands over the three tables and the tool list. The last argument is
                        ' Nothing, so transObj is not passed on.
                        Call criteriaTempUpload(dtMembers, dtTrLines, dtToolLines, TempCouSubTrTool, Nothing)
                        Exit Sub
                    End If
                Else
                    ' Some upload rows exist for the subject, but none for the requested tools.
                    ' toolId counts upload rows whose ToolId also appears in dtTmpTol; toolIdNull
                    ' becomes 1 if any upload row has no ToolId.
                    Dim toolId As Integer = 0
                    Dim toolIdNull As Integer = 0

                    ' Walks every row from the unfiltered check. Rows are not deduplicated, so two
                    ' upload rows carrying the same matching ToolId add 2.
                    For i As Integer = 0 To dtTmpTblSchool.Rows.Count - 1
                        If Not (IsDBNull(dtTmpTblSchool.Rows(i).Item("ToolId"))) Then
                            ' Select returns the dtTmpTol rows with that ToolId, so a non-empty
                            ' result means this uploaded tool is one of dtTmpTol's tools. Example:
                            ' upload rows with ToolId 4 and 9, checked against a dtTmpTol holding
                            ' 9, give toolId = 1.
                            If Not dtTmpTol.Select("ToolId = " & dtTmpTblSchool.Rows(i).Item("ToolId")).Length = 0 Then
                                toolId = toolId + 1
                            End If
                        Else
                            ' A single null ToolId is enough to set the flag, and nothing later in
                            ' the loop clears it.
                            toolIdNull = 1
                        End If
                    Next


                    ' The load runs only when no upload row matches dtTmpTol and none has a null
                    ' ToolId. Example: upload rows with ToolId 4 and 6 and a dtTmpTol holding only
                    ' 9 give 0 and 0, so marks load. Adding one row with a null ToolId sets
                    ' toolIdNull to 1, and the subject is reported as uploaded instead.
                    If toolId = 0 And toolIdNull = 0 Then

                        ' From here the steps match the nothing-uploaded path: the same
                        ' optSubId-restricted student list, trial lines, criteria lines and
                        ' hand-off.
                        Qry = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId

                        If chkAvoidStudents.Checked = True Then
                            Qry = Qry & " AND ((Students.TerminationStatus)=False)"
                        End If
                        Qry = Qry & " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"


                        Qry = Qry & " ORDER BY ClassNo,Name "
                        If transObj Is Nothing Then
                            dtMembers = getDataTable(Qry, conSchool, Nothing)
                        Else
                            dtMembers = getDataTable(Qry, conSchool, transObj)
                        End If
                        ' As before, an empty student list ends the branch with lblUser unchanged.
                        If dtMembers.Rows.Count > 0 Then

                            trQry = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                               CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS TrialMarkInPer, 
                               USATrialMarkEntryDet.GradeId AS TrialGradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, 
                               USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                               FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                               Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON (USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                               WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN" & "(" & TempCouSubTrTool & "))"

                            If transObj Is Nothing Then
                                dtTrLines = getDataTable(trQry, conSchool, Nothing)
                            Else
                                dtTrLines = getDataTable(trQry, conSchool, transObj)
                            End If


                            toolQry = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId,
                        USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USACriteriaMarkEntryDet.Mark),"""",USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, 
                        CStr(IIf(IsNull(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade, USACourseSubjectToolCriteria.CriteriaOrder
                        FROM USACourseSubjectToolCriteria INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo)
                        INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId)
                        ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId
                        WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN" & "(" & TempCouSubTrTool & "))
                        ORDER BY USACourseSubjectToolCriteria.CriteriaOrder"

                            If transObj Is Nothing Then
                                dtToolLines = getDataTable(toolQry, conSchool, Nothing)
                            Else
                                dtToolLines = getDataTable(toolQry, conSchool, transObj)
                            End If

                            Call criteriaTempUpload(dtMembers, dtTrLines, dtToolLines, TempCouSubTrTool, Nothing)
                            Exit Sub
                        End If
                    Else
                        ' Either an upload row's ToolId is in dtTmpTol or one has a null ToolId,
                        ' so nothing is loaded and the label reports the subject as uploaded.
                        lblUser.Text = userName & " - " & subName & " Already Uploaded"
                        Exit Sub
                    End If
                End If
            Else
                ' Reached when the first, tool-filtered check found rows for a requested tool.
                lblUser.Text = userName & " - " & subName & " Already Uploaded"
                Exit Sub
            End If
        Else
            ' Without a positive optSubId, work continues only if chkIfOptSub returns True.
            ' Otherwise the method ends with no further query and lblUser untouched.
            If chkIfOptSub() Then
                ' Same two-stage upload check as the per-subject path, but without the SubjectId
                ' condition, so any upload row for the course subject counts.
                dtTmpTblSchool = getDataTable("SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""Y""))", conSchool, Nothing)
                ' An empty result means none of the requested tools is uploaded for the course
                ' subject yet.
                If dtTmpTblSchool.Rows.Count = 0 Then
                    dtTmpTblSchool = getDataTable("SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""Y""))", conSchool, Nothing)
                    ' Nothing is uploaded for the course subject, so marks load for the whole
                    ' division.
                    If dtTmpTblSchool.Rows.Count = 0 Then

                        ' No USAStudentOptions filter on this path: every student of the course
                        ' and division is listed.
                        Qry = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId

                        If chkAvoidStudents.Checked = True Then
                            Qry = Qry & " AND ((Students.TerminationStatus)=False)"
                        End If
                        ' Same ClassNo, Name ordering as the per-subject list.
                        Qry = Qry & " ORDER BY ClassNo,Name "
                        If transObj Is Nothing Then
                            dtMembers = getDataTable(Qry, conSchool, Nothing)
                        Else
                            dtMembers = getDataTable(Qry, conSchool, transObj)
                        End If
                        If dtMembers.Rows.Count > 0 Then


                            ' Unlike the per-subject query, this one does not join
                            ' USAStudentOptions. Trial detail rows are tied to students only by
                            ' AdmissionNo and are filtered by division, trial entry and
                            ' TempCouSubTrTool. Empty-string marks and LEFT JOINed grades behave
                            ' as in the per-subject query.
                            trQry = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, 
                               USATrialMarkEntryDet.Attendance, CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, 
                               CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS TrialMarkInPer, USATrialMarkEntryDet.GradeId AS TrialGradeId, 
                               USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, 
                               CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                               FROM (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN (USAToolMarkEntryDet LEFT JOIN 
                               USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) 
                               INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo
                               WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN" & "(" & TempCouSubTrTool & "))"

                            If transObj Is Nothing Then
                                dtTrLines = getDataTable(trQry, conSchool, Nothing)
                            Else
                                dtTrLines = getDataTable(trQry, conSchool, transObj)
                            End If

                            ' Identical to the per-subject criteria query: filtered by division,
                            ' trial entry and tool list, and ordered by CriteriaOrder.
                            toolQry = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId,
                        USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USACriteriaMarkEntryDet.Mark),"""",USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, 
                        CStr(IIf(IsNull(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade, USACourseSubjectToolCriteria.CriteriaOrder
                        FROM USACourseSubjectToolCriteria INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo)
                        INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId)
                        ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId
                        WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN" & "(" & TempCouSubTrTool & "))
                        ORDER BY USACourseSubjectToolCriteria.CriteriaOrder"

                            If transObj Is Nothing Then
                                dtToolLines = getDataTable(toolQry, conSchool, Nothing)
                            Else
                                dtToolLines = getDataTable(toolQry, conSchool, transObj)
                            End If

                            ' transObj is not passed on here either; the last argument is Nothing.
                            Call criteriaTempUpload(dtMembers, dtTrLines, dtToolLines, TempCouSubTrTool, Nothing)
                            ' This exit keeps the following lblUser line from running after a
                            ' successful hand-off.
                            Exit Sub
                        End If
                        ' Reached only when the student query returned no rows. The label then
                        ' shows the same already-uploaded text as the blocked cases.
                        lblUser.Text = userName & " - " & subName & " Already Uploaded"

                        Exit Sub
                    Else
                        ' Same tally as the per-subject path: count upload rows whose ToolId is in
                        ' dtTmpTol, and flag any row with a null ToolId.
                        Dim toolId As Integer = 0
                        Dim toolIdNull As Integer = 0

                        ' Covers every upload row for the course subject regardless of SubjectId,
                        ' because the check above had no subject filter.
                        For i As Integer = 0 To dtTmpTblSchool.Rows.Count - 1
                            If Not (IsDBNull(dtTmpTblSchool.Rows(i).Item("ToolId"))) Then
                                If Not dtTmpTol.Select("ToolId = " & dtTmpTblSchool.Rows(i).Item("ToolId")).Length = 0 Then
                                    toolId = toolId + 1
                                End If
                            Else
                                toolIdNull = 1
                            End If
                        Next


                        ' Both tallies at zero means no uploaded row conflicts with dtTmpTol, so
                        ' the whole-division load runs.
                        If toolId = 0 And toolIdNull = 0 Then

                            ' Whole-division student list, with the optional TerminationStatus
                            ' filter and no subject restriction.
                            Qry = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId

                            If chkAvoidStudents.Checked = True Then
                                Qry = Qry & " AND ((Students.TerminationStatus)=False)"
                            End If

                            Qry = Qry & " ORDER BY ClassNo,Name "
                            If transObj Is Nothing Then
                                dtMembers = getDataTable(Qry, conSchool, Nothing)
                            Else
                                dtMembers = getDataTable(Qry, conSchool, transObj)
                            End If
                            ' An empty list ends the method here with lblUser unchanged.
                            If dtMembers.Rows.Count > 0 Then

                                ' Same trial/tool line query as the nothing-uploaded
                                ' whole-division case: no USAStudentOptions join and the same
                                ' empty-string conversion of marks.
                                trQry = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, 
                               USATrialMarkEntryDet.Attendance, CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, 
                               CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS TrialMarkInPer, USATrialMarkEntryDet.GradeId AS TrialGradeId, 
                               USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, 
                               CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                               FROM (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN (USAToolMarkEntryDet LEFT JOIN 
                               USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) 
                               INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo
                               WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN" & "(" & TempCouSubTrTool & "))"

                                If transObj Is Nothing Then
                                    dtTrLines = getDataTable(trQry, conSchool, Nothing)
                                Else
                                    dtTrLines = getDataTable(trQry, conSchool, transObj)
                                End If

                                ' Same criteria query as the other paths, ordered by
                                ' CriteriaOrder.
                                toolQry = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId,
                        USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USACriteriaMarkEntryDet.Mark),"""",USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, 
                        CStr(IIf(IsNull(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade, USACourseSubjectToolCriteria.CriteriaOrder
                        FROM USACourseSubjectToolCriteria INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo)
                        INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId)
                        ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId
                        WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN" & "(" & TempCouSubTrTool & "))
                        ORDER BY USACourseSubjectToolCriteria.CriteriaOrder"

                                If transObj Is Nothing Then
                                    dtToolLines = getDataTable(toolQry, conSchool, Nothing)
                                Else
                                    dtToolLines = getDataTable(toolQry, conSchool, transObj)
                                End If

                                ' Hand-off with Nothing in place of transObj, as on every other
                                ' load path.
                                Call criteriaTempUpload(dtMembers, dtTrLines, dtToolLines, TempCouSubTrTool, Nothing)
                                Exit Sub
                            End If
                        Else
                            ' An uploaded tool appears in dtTmpTol, or an upload row lacks a
                            ' ToolId, so nothing is loaded.
                            lblUser.Text = userName & " - " & subName & " Already Uploaded"

                            Exit Sub
                        End If
                    End If
                Else
                    ' The tool-filtered check found at least one uploaded row for a requested
                    ' tool, so the subject is reported as uploaded.
                    lblUser.Text = userName & " - " & subName & " Already Uploaded"
                End If
            End If
        End If

    End Sub

End Class
