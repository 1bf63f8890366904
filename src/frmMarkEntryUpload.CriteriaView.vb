' Builds three tables (students, trial-and-tool marks, and criteria marks) for one division and
' trial entry, then hands them to criteriaUpload. This happens only when no USAUploadMark row with
' UploadStatus "Y" already exists for the selected assessment, term and trial. The queries read
' shared fields (divisionId, courseSubid, optSubId, courseid, trialEntryId), which are set only
' after getPartId and getIds run. One path serves an optional subject and narrows students to
' those listed in USAStudentOptions for it. The other runs only when chkIfOptSub returns True and
' takes every student in the division.
Imports System.Data.OleDb

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When transObj is supplied, the student, trial and criteria reads run inside it. The
    ''' upload-status checks always pass Nothing, so they run outside any transaction.
    ''' </summary>
    Private Sub criteriaView(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtStudents As New DataTable
        Dim dtTrials As New DataTable
        Dim dtCriteria As New DataTable
        Dim dtTools As New DataTable

        Dim strConditionA As String = String.Empty

        ' These two calls come before any query string is built, because every query below reads
        ' divisionId, courseSubid, optSubId or trialEntryId.
        getPartId(transObj)
        getIds(transObj)
        Dim strQuery As String
        Dim strQueryT As String
        Dim strQueryTC As String
        ' An optSubId above zero selects the optional-subject path. Zero or a negative value falls
        ' to the else branch, which adds no SubjectId filter anywhere.
        If optSubId > 0 Then

            ' exists is True only when the lookup returns no rows, meaning nothing is marked
            ' uploaded for this assessment, division, course subject, term, trial and subject. For
            ' example, a count of 0 gives True and the tables are built, while a count of 1 gives
            ' False and only the label is set.
            Dim exists As Boolean = IIf(getDataTable("SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))", conSchool, Nothing).Rows.Count = 0,
                True, False)
            If exists Then

                ' Starts from every student in the course and division; the conditions appended
                ' below narrow this further.
                strQuery = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students " & _
                " WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
                ' When the box is ticked, students whose TerminationStatus is True are left out.
                If chkAvoidStudents.Checked Then
                    strQuery = strQuery & " AND ((Students.TerminationStatus)=False)"
                End If
                ' The subquery keeps only students who chose this optional subject under the
                ' current course subject.
                strQuery = strQuery & " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
                ' The sort by ClassNo and then Name fixes the row order of dtStudents as passed to
                ' criteriaUpload.
                strQuery = strQuery & " ORDER BY ClassNo,Name "

                ' Both branches pass transObj in effect, since the first branch only runs when it
                ' is Nothing.
                If transObj Is Nothing Then
                    dtStudents = getDataTable(strQuery, conSchool, Nothing)
                Else
                    dtStudents = getDataTable(strQuery, conSchool, transObj)
                End If

                ' With no matching students the method returns silently, leaving lblUser unchanged
                ' and skipping criteriaUpload.
                If dtStudents.Rows.Count > 0 Then
                    ' Yields one row per tool entry, repeating the trial columns on each. For
                    ' example, a student with three tool entries gives three rows sharing one
                    ' TrialEntryDetId. Null marks come back as empty strings, and the left joins
                    ' leave grade names null when GradeId has no match. Trial entries with no tool
                    ' rows drop out through the inner join.
                    strQueryT = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                               CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS TrialMarkInPer, 
                               USATrialMarkEntryDet.GradeId AS TrialGradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, 
                               USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                               FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                               Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON (USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                               WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & "))"

                    If transObj Is Nothing Then
                        dtTrials = getDataTable(strQueryT, conSchool, Nothing)
                    Else
                        dtTrials = getDataTable(strQueryT, conSchool, transObj)
                    End If

                    ' Yields one row per criteria mark, keyed by ToolEntryDetId so it can be
                    ' matched to the tool rows in dtTrials. It is filtered only by division and
                    ' trialEntryId, not by subject option, and is sorted by CriteriaOrder.
                    strQueryTC = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId,
                        USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USACriteriaMarkEntryDet.Mark),"""",USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, 
                        CStr(IIf(IsNull(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade, USACourseSubjectToolCriteria.CriteriaOrder
                        FROM USACourseSubjectToolCriteria INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo)
                        INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId)
                        ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId
                        WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & "))
                        ORDER BY USACourseSubjectToolCriteria.CriteriaOrder"
                    If transObj Is Nothing Then
                        dtCriteria = getDataTable(strQueryTC, conSchool, Nothing)
                    Else
                        dtCriteria = getDataTable(strQueryTC, conSchool, transObj)
                    End If

                    ' The fourth argument is Nothing whatever transObj holds.
                    criteriaUpload(dtStudents, dtTrials, dtCriteria, Nothing)
                Else
                    Exit Sub
                End If
            Else
                ' Reached when an uploaded row already exists; no tables are read and
                ' criteriaUpload is not called.
                lblUser.Text = userName & " - " & subName & " Already Uploaded"
            End If
        Else
            ' When chkIfOptSub returns False the method ends without querying anything or setting
            ' the label.
            If chkIfOptSub() Then
                ' This is the same status lookup as the optional-subject path, minus the SubjectId
                ' condition. Any uploaded row for this course subject, term and trial therefore
                ' blocks the rebuild.
                Dim exists As Boolean = IIf(getDataTable("SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""Y""))", conSchool, Nothing).Rows.Count = 0,
                True, False)
                If exists Then

                    ' No USAStudentOptions filter is applied here, so every student in the course
                    ' and division (minus terminated ones if the box is ticked) is included.
                    strQuery = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students " & _
                    " WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
                    If chkAvoidStudents.Checked Then
                        strQuery = strQuery & " AND ((Students.TerminationStatus)=False)"
                    End If
                    strQuery = strQuery & " ORDER BY ClassNo,Name "
                    If transObj Is Nothing Then
                        dtStudents = getDataTable(strQuery, conSchool, Nothing)
                    Else
                        dtStudents = getDataTable(strQuery, conSchool, transObj)
                    End If

                    If dtStudents.Rows.Count > 0 Then
                        ' Unlike the optional-subject version, this query does not join
                        ' USAStudentOptions. It returns every trial and tool row for the division
                        ' and trial entry, with the same empty-string mark handling and the same
                        ' one-row-per-tool layout.
                        strQueryT = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, 
                               USATrialMarkEntryDet.Attendance, CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, 
                               CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS TrialMarkInPer, USATrialMarkEntryDet.GradeId AS TrialGradeId, 
                               USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, 
                               CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription
                               FROM (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN (USAToolMarkEntryDet LEFT JOIN 
                               USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) 
                               INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo
                               WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & "))"

                        If transObj Is Nothing Then
                            dtTrials = getDataTable(strQueryT, conSchool, Nothing)
                        Else
                            dtTrials = getDataTable(strQueryT, conSchool, transObj)
                        End If

                        ' This text is identical to the optional-subject criteria query, so
                        ' criteria rows are narrowed only by division and trialEntryId, sorted by
                        ' CriteriaOrder.
                        strQueryTC = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId,
                        USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USACriteriaMarkEntryDet.Mark),"""",USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, 
                        CStr(IIf(IsNull(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade, USACourseSubjectToolCriteria.CriteriaOrder
                        FROM USACourseSubjectToolCriteria INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo)
                        INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId)
                        ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId = USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId
                        WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & "))
                        ORDER BY USACourseSubjectToolCriteria.CriteriaOrder"
                        If transObj Is Nothing Then
                            dtCriteria = getDataTable(strQueryTC, conSchool, Nothing)
                        Else
                            dtCriteria = getDataTable(strQueryTC, conSchool, transObj)
                        End If

                        ' As in the other path, no transaction is passed on, and the student table
                        ' here is unfiltered by subject option.
                        criteriaUpload(dtStudents, dtTrials, dtCriteria, Nothing)
                    Else
                        ' An empty student list ends the method quietly, without a label message.
                        Exit Sub
                    End If
                Else
                    ' The label is the only feedback when the course subject is already marked
                    ' uploaded for this term and trial.
                    lblUser.Text = userName & " - " & subName & " Already Uploaded"
                End If
            End If
        End If
    End Sub

End Class
