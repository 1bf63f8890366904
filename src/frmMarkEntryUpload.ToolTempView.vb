' Checks whether tool marks for one subject have already been uploaded for the selected
' assessment, term and trial in the current division. If they have not, it loads the students and
' their entered trial and tool marks and passes both tables to toolTempUpload. toolTempView first
' calls getPartId and getIds, then reads USAUploadMark records flagged "Y". It loads students only
' when no record matches, or when no matching record concerns a tool in dtTmpTol and none has a
' null ToolId. A call that passes students on adds one to notUploaded, and a call that finds an
' upload adds one to alreadyUploaded and shows the user and subject name in lblUser.
Imports System.Data.OleDb
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form


#Region "Validate Individual Student Already Uploaded or not"

    ''' <summary>
    ''' TempTool and TempCouSubTrTool are pasted straight into SQL IN (...) lists, so each must be a
    ''' comma-separated list of ids. dtTmpTol must have a ToolId column. transObj is used for
    ''' getPartId, getIds and the student and mark reads.
    ''' </summary>
    Private Sub toolTempView(ByVal dtTmpTol As DataTable, ByVal TempTool As String, ByVal TempCouSubTrTool As String, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtStudent As New DataTable
        Dim dt As New DataTable
        Dim dtTempData As New DataTable
        Dim Str As String = String.Empty
        ' These run with the same transaction before any SQL is built. The queries below read
        ' divisionId, courseSubid, courseid, courseSubjectTrialId and optSubId, and this method
        ' assigns none of them.
        getPartId(transObj)
        getIds(transObj)
        ' An optSubId above zero selects the optional-subject path, where every query also filters
        ' on SubjectId. Zero or below falls through to the chkIfOptSub path.
        If optSubId > 0 Then
            ' First check: upload records for this division, course subject and subject whose
            ' ToolId is in TempTool, for the selected term, trial and assessment. The assessment
            ' is tied in through the CourseSubjectId join to USACourseSubjectAssessment.
            Str = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
            dtTempData = getDataTable(Str, conSchool, Nothing)
            ' Any hit here goes straight to the already-uploaded branch at the end. Only when
            ' there is no hit is the wider check made.
            If dtTempData.Rows.Count = 0 Then
                ' Same check without the ToolId filter, so it also finds uploads of other tools
                ' and records with a null ToolId.
                Str = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
                dtTempData = getDataTable(Str, conSchool, Nothing)
                ' No upload record of any kind exists for this subject, so the students are
                ' loaded.
                If dtTempData.Rows.Count = 0 Then
                    ' Students of the course and division. ClassNo, Name and AdmissionNoActual go
                    ' on to toolTempUpload with AdmissionNo.
                    Str = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
                    ' When chkAvoidStudents is ticked, rows with TerminationStatus True are left
                    ' out.
                    If chkAvoidStudents.Checked Then
                        Str = Str & " AND ((Students.TerminationStatus)=False)"
                    End If
                    ' Keeps only students whose USAStudentOptions row names this course subject
                    ' and this optional subject.
                    Str = Str & " AND AdmissionNo IN(" & "SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
                    ' The ClassNo, Name order is the order in which toolTempUpload receives the
                    ' students.
                    Str = Str & " ORDER BY ClassNo,Name "
                    ' Both arms pass the value of transObj, so the list is read inside the
                    ' transaction when one was given.
                    If transObj Is Nothing Then
                        dtStudent = getDataTable(Str, conSchool, Nothing)
                    Else
                        dtStudent = getDataTable(Str, conSchool, transObj)
                    End If
                    ' With no matching students nothing is read or uploaded, and neither counter
                    ' changes.
                    If dtStudent.Rows.Count > 0 Then
                        ' The count rises before the marks are read or toolTempUpload runs,
                        ' whatever toolTempUpload then does.
                        notUploaded = notUploaded + 1
                        ' Pairs each student's trial mark detail with its tool mark details for
                        ' the trial tools in TempCouSubTrTool. CStr(IIf(IsNull(x),"",x)) returns
                        ' marks and percentages as text, with an empty string where none is
                        ' stored. The two LEFT JOINs to the grade master (the second aliased
                        ' USAGradeMaster_1) keep rows without a grade and give a null grade name.
                        ' The INNER JOINs drop trial details that have no tool detail or no option
                        ' record.
                        Str = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                              CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                              USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) As ToolMark, 
                              CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) As ToolPercentage, USAToolMarkEntryDet.GradeId As ToolGradeId, USAGradeMaster_1.GradeName As ToolGradeName, USAToolMarkEntryDet.Description As ToolDescription
                              FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                              Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON 
                             (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                             WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ")) "

                        If transObj Is Nothing Then
                            dt = getDataTable(Str, conSchool, Nothing)
                        Else
                            dt = getDataTable(Str, conSchool, transObj)
                        End If

                        ' The student list and their marks reach toolTempUpload together with the
                        ' same tool id list used in the query.
                        toolTempUpload(dtStudent, dt, TempCouSubTrTool, Nothing)
                    End If
                Else
                    ' aa counts upload records whose ToolId appears in dtTmpTol. bb becomes 1 if
                    ' any record has a null ToolId.
                    Dim aa As Integer = 0
                    Dim bb As Integer = 0
                    For i As Integer = 0 To dtTempData.Rows.Count - 1
                        ' A record whose ToolId is null is not looked up in dtTmpTol and only sets
                        ' bb.
                        If IsDBNull(dtTempData.Rows(i).Item("ToolId")) = False Then
                            ' Builds a filter expression from the stored value, for example ToolId
                            ' 5 gives "ToolId = 5", and counts a hit when dtTmpTol has such a row.
                            If dtTmpTol.Select("ToolId = " & dtTempData.Rows(i).Item("ToolId")).Length > 0 Then
                                aa = aa + 1
                            End If
                        Else
                            bb = 1
                        End If
                    Next
                    ' Goes ahead only when no record matched dtTmpTol and none had a null ToolId.
                    ' Example: records with ToolId 3 and 8 and dtTmpTol holding 5 and 7 give aa =
                    ' 0 and bb = 0, so students are loaded. Adding a null-ToolId record, or 8 to
                    ' dtTmpTol, makes it count as already uploaded instead.
                    If aa = 0 And bb = 0 Then
                        ' Same student selection as in the no-record case, including the
                        ' terminated-student and USAStudentOptions filters.
                        Str = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
                        If chkAvoidStudents.Checked Then
                            Str = Str & " AND ((Students.TerminationStatus)=False)"
                        End If
                        Str = Str & " AND AdmissionNo IN(" & "SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
                        Str = Str & " ORDER BY ClassNo,Name "
                        If transObj Is Nothing Then
                            dtStudent = getDataTable(Str, conSchool, Nothing)
                        Else
                            dtStudent = getDataTable(Str, conSchool, transObj)
                        End If
                        ' An empty student list again leaves both counters unchanged.
                        If dtStudent.Rows.Count > 0 Then

                            notUploaded = notUploaded + 1
                            ' Same mark query as in the no-record case, limited to
                            ' TempCouSubTrTool.
                            Str = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                              CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                              USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) As ToolMark, 
                              CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) As ToolPercentage, USAToolMarkEntryDet.GradeId As ToolGradeId, USAGradeMaster_1.GradeName As ToolGradeName, USAToolMarkEntryDet.Description As ToolDescription
                              FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                              Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON 
                             (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                             WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ")) "
                            If transObj Is Nothing Then
                                dt = getDataTable(Str, conSchool, Nothing)
                            Else
                                dt = getDataTable(Str, conSchool, transObj)
                            End If


                            ' Upload proceeds even though other tools of this subject already have
                            ' upload records.
                            toolTempUpload(dtStudent, dt, TempCouSubTrTool, Nothing)
                        End If

                    Else
                        ' At least one record concerned a tool in dtTmpTol or had a null ToolId.
                        alreadyUploaded = alreadyUploaded + 1
                        lblUser.Text = userName & " - " & subName & " Already Uploaded"
                    End If
                End If
            Else
                ' The tool-filtered check at the top found an upload for one of the TempTool ids.
                alreadyUploaded = alreadyUploaded + 1
                lblUser.Text = userName & " - " & subName & " Already Uploaded"
            End If
        Else
            ' When chkIfOptSub returns False, nothing is queried, and neither counter nor lblUser
            ' changes.
            If chkIfOptSub() Then
                ' Same first check as the optional path but with no SubjectId condition, so any
                ' matching upload under this course subject counts.
                Str = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
                ' As above, a hit leads to the already-uploaded branch and only a miss leads to
                ' the wider check.
                dtTempData = getDataTable(Str, conSchool, Nothing)
                If dtTempData.Rows.Count = 0 Then
                    ' Wider check without the ToolId filter, which also picks up null-ToolId
                    ' records.
                    Str = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
                    dtTempData = getDataTable(Str, conSchool, Nothing)
                    If dtTempData.Rows.Count = 0 Then
                        ' All students of the course and division, with no USAStudentOptions
                        ' restriction.
                        Str = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
                        If chkAvoidStudents.Checked Then
                            Str = Str & " AND ((Students.TerminationStatus)=False)"
                        End If
                        ' Only the terminated-student filter may be added before the ClassNo, Name
                        ' ordering.
                        Str = Str & " ORDER BY ClassNo,Name "
                        If transObj Is Nothing Then
                            dtStudent = getDataTable(Str, conSchool, Nothing)
                        Else
                            dtStudent = getDataTable(Str, conSchool, transObj)
                        End If
                        ' No students means no mark read and no count.
                        If dtStudent.Rows.Count > 0 Then
                            notUploaded = notUploaded + 1
                            ' Unlike the optional-subject version, this joins Students straight to
                            ' the trial details and leaves out USAStudentOptions and any SubjectId
                            ' filter. Marks are still returned as text, with an empty string for
                            ' null, and ungraded rows are kept through the LEFT JOINs.
                            Str = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                              CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                              USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, 
                              CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription
                              FROM USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN 
                              (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                              WHERE (((Students.DivisionID)=" & divisionId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & "))"
                            If transObj Is Nothing Then
                                dt = getDataTable(Str, conSchool, Nothing)
                            Else
                                dt = getDataTable(Str, conSchool, transObj)
                            End If

                            ' Hands on the whole division's students and their marks for the
                            ' listed trial tools.
                            toolTempUpload(dtStudent, dt, TempCouSubTrTool, Nothing)
                        End If
                    Else
                        ' Same test as on the optional path: aa counts records matching dtTmpTol
                        ' and bb flags a null ToolId.
                        Dim aa As Integer = 0
                        Dim bb As Integer = 0
                        For i As Integer = 0 To dtTempData.Rows.Count - 1
                            If IsDBNull(dtTempData.Rows(i).Item("ToolId")) = False Then
                                ' The filter compares against the stored ToolId value, so it
                                ' relies on dtTmpTol's ToolId holding comparable ids.
                                If dtTmpTol.Select("ToolId = " & dtTempData.Rows(i).Item("ToolId")).Length > 0 Then
                                    aa = aa + 1
                                End If
                            Else
                                bb = 1
                            End If
                        Next
                        ' Either condition being non-zero routes the subject to the
                        ' already-uploaded count.
                        If aa = 0 And bb = 0 Then
                            ' Same student selection as the no-record case on this path.
                            Str = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
                            If chkAvoidStudents.Checked Then
                                Str = Str & " AND ((Students.TerminationStatus)=False)"
                            End If
                            Str = Str & " ORDER BY ClassNo,Name "
                            If transObj Is Nothing Then
                                dtStudent = getDataTable(Str, conSchool, Nothing)
                            Else
                                dtStudent = getDataTable(Str, conSchool, transObj)
                            End If
                            If dtStudent.Rows.Count > 0 Then
                                notUploaded = notUploaded + 1
                                ' Same mark query as the no-record case on this path.
                                Str = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                              CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                              USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, 
                              CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription
                              FROM USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN 
                              (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                              WHERE (((Students.DivisionID)=" & divisionId & ") AND USAToolMarkEntryDet.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & "))"
                                If transObj Is Nothing Then
                                    dt = getDataTable(Str, conSchool, Nothing)
                                Else
                                    dt = getDataTable(Str, conSchool, transObj)
                                End If

                                ' Marks go to toolTempUpload even though other tools already have
                                ' upload records.
                                toolTempUpload(dtStudent, dt, TempCouSubTrTool, Nothing)
                            End If

                        Else
                            ' A record for a tool in dtTmpTol, or one with a null ToolId, blocks
                            ' the upload.
                            alreadyUploaded = alreadyUploaded + 1
                            lblUser.Text = userName & " - " & subName & " Already Uploaded"
                        End If
                    End If
                Else
                    ' The tool-filtered first check found an existing upload.
                    alreadyUploaded = alreadyUploaded + 1
                    lblUser.Text = userName & " - " & subName & " Already Uploaded"
                End If
            End If
        End If
    End Sub

#End Region


End Class
