' Builds the tool-level mark grid for one division, course subject and trial by querying the
' database through OleDb. toolView first calls getPartId and getIds, then takes one of two paths:
' an optional-subject path when optSubId is positive, or a general path when chkIfOptSub returns
' True. Each path checks USAUploadMark for a finished upload, loads the student list and the
' joined trial and tool mark rows, and hands both tables to toolUpload. If an upload already
' exists, only the status label changes.
Imports System.Data.OleDb

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads students and their trial and tool marks, then passes them to toolUpload; when transObj
    ''' is supplied, the student and mark queries run inside that transaction.
    ''' </summary>
    Private Sub toolView(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dt, toolDt As New DataTable
        Dim sqlMain, sqlSubName As String
        sqlSubName = String.Empty
        ' These run before any SQL is built, because the branch test and every query below read
        ' class-level values such as optSubId, divisionId and courseSubid.
        Call getPartId(transObj)
        Call getIds(transObj)
        ' A positive optSubId selects the optional-subject path; if it is zero or less and
        ' chkIfOptSub returns False, the method does nothing.
        If optSubId > 0 Then    ''''''''''''''''' Optional subject
            ' Looks for an upload record with UploadStatus "Y" for the selected assessment, term
            ' and trial, this division and course subject, and this optional subject; the doubled
            ' quotes become a quoted Y in the SQL text.
            sqlSubName = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
            ' Zero rows means this subject has not been uploaded yet, so the grid is built; any
            ' matching row leads straight to the label message.
            If (getDataTable(sqlSubName, conSchool, Nothing)).Rows.Count = 0 Then
                sqlMain = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
                ' When the box is checked, students whose TerminationStatus is True are left out
                ' of the list.
                If chkAvoidStudents.Checked Then
                    sqlMain &= " AND ((Students.TerminationStatus)=False)"
                End If
                ' Keeps only students who chose this optional subject for the course subject, as
                ' recorded in USAStudentOptions.
                sqlMain &= " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
                ' ClassNo then Name fixes the row order that toolUpload receives.
                sqlMain &= " ORDER BY ClassNo,Name "
                If transObj Is Nothing Then
                    dt = getDataTable(sqlMain, conSchool, Nothing)
                Else
                    dt = getDataTable(sqlMain, conSchool, transObj)
                End If
                ' With no students there is nothing to show, so the mark query and toolUpload are
                ' skipped.
                If dt.Rows.Count > 0 Then
                    ' Joins each trial mark detail to its tool mark details and both grade names;
                    ' the LEFT JOINs keep rows without a grade, and IIf(IsNull(...),"",...) turns
                    ' a missing mark into an empty string, so a null Mark yields "" while 45
                    ' yields "45". Students and USAStudentOptions limit rows to this division's
                    ' students of this subject.
                    sqlMain = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                              CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                              USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) As ToolMark, 
                              CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) As ToolPercentage, USAToolMarkEntryDet.GradeId As ToolGradeId, USAGradeMaster_1.GradeName As ToolGradeName, USAToolMarkEntryDet.Description As ToolDescription
                              FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                              Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON 
                             (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                             WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ")) "
                    If transObj Is Nothing Then
                        toolDt = getDataTable(sqlMain, conSchool, Nothing)
                    Else
                        toolDt = getDataTable(sqlMain, conSchool, transObj)
                    End If
                    ' The student list dt and the mark rows toolDt go to toolUpload together.
                    Call toolUpload(dt, toolDt, Nothing)
                End If
            Else
                ' Shown instead of loading marks when the upload already exists.
                lblUser.Text = userName & " - " & subName & " Already Uploaded"
            End If
        ElseIf chkIfOptSub() Then
            ' Same upload check but with no SubjectId condition, so any finished upload for this
            ' course subject, term and trial counts.
            sqlSubName = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
            If (getDataTable(sqlSubName, conSchool, Nothing)).Rows.Count = 0 Then
                ' Same student list as the optional path but without the USAStudentOptions filter,
                ' so every student of the course and division is included.
                sqlMain = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
                If chkAvoidStudents.Checked Then
                    sqlMain &= " AND ((Students.TerminationStatus)=False)"
                End If
                sqlMain &= " ORDER BY ClassNo,Name "
                If transObj Is Nothing Then
                    dt = getDataTable(sqlMain, conSchool, Nothing)
                Else
                    dt = getDataTable(sqlMain, conSchool, transObj)
                End If
                If dt.Rows.Count > 0 Then
                    ' Same columns as the optional-subject query, but Students joins the trial
                    ' details directly and there is no USAStudentOptions join or subject filter.
                    sqlMain = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                              CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                              USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, 
                              CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription
                              FROM USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN 
                              (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                              WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & "))"
                    If transObj Is Nothing Then
                        toolDt = getDataTable(sqlMain, conSchool, Nothing)
                    Else
                        toolDt = getDataTable(sqlMain, conSchool, transObj)
                    End If
                    ' Hands over the same pair of tables as the optional-subject path.
                    Call toolUpload(dt, toolDt, Nothing)
                End If
            Else
                lblUser.Text = userName & " - " & subName & " Already Uploaded"
            End If
        End If
    End Sub
End Class
