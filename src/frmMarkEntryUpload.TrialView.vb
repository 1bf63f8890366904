' Uploads the saved trial marks of one course subject and division, and checks how the chosen
' trial is set up. The selected assessment, term and trial come from the form's combo boxes.
' trialView is the main path. It first looks in USAUploadMark for a row flagged "Y". If none
' exists, it calls getIds to resolve courseSubjectTrialId and the entry ids, then loads the
' division's students, overlays any saved trial marks by admission number, and passes the merged
' table to trialUpload. The check functions each run one joined query from the same selections and
' return a DataTable, which they also keep in a class field. getIds must run before the marks
' query, because that query reads courseSubjectTrialId.
Imports System.Data.OleDb

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the distinct optional subject ids last loaded by chkOptSub for the current
    ''' courseSubid.
    ''' </summary>
    Dim dtOpt As DataTable
    ''' <summary>
    ''' getIds resets both to -1 on each call, and they stay -1 when no matching entry or entry-by
    ''' row exists.
    ''' </summary>
    Dim trialEntryId, trialEntryById As Long
    ''' <summary>
    ''' Set by getCourseSubjectTrialId and read by getIds and by both marks queries in trialView, so
    ''' it always reflects the last subject resolved.
    ''' </summary>
    Dim courseSubjectTrialId As Long

    ''' <summary>
    ''' Returns the assessment-tool rows for the sub-subject trial matching courseSubid, the
    ''' selected assessment, term and trial, the part fixed to gcnstPart1Id rather than cboPart, and
    ''' SubSubjectId. An empty table means no tool is defined. The result is also kept in
    ''' dttolCount.
    ''' </summary>
    Private Function checkSubSubjectTool()
        Dim stmt As String = "SELECT USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId
                                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                    WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue _
                                                    & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & SubSubjectId _
                                                    & "))"

        dttolCount = getDataTable(stmt, conSchool)
        Return dttolCount

    End Function

    ''' <summary>
    ''' Returns one row per trial that matches courseSubid, the selected assessment, term and trial,
    ''' and the part chosen in cboPart. An empty table means this trial is not set up for the
    ''' subject. The result is stored in dttrlCount.
    ''' </summary>
    Private Function checkTrial()
        Dim stmt As String = "SELECT USACourseSubject.CourseSubjectId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACoursePart.PartId
        FROM USACoursePart INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
        INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
        where (((USACourseSubject.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)= " & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & "))"

        dttrlCount = getDataTable(stmt, conSchool)
        Return dttrlCount

    End Function

    ''' <summary>
    ''' Returns full USACourseSubSubjectTrial rows for SubSubjectId, using the same filters as
    ''' checkSubSubjectTool. It writes dttrlCount too, so whichever of this and checkTrial ran last
    ''' determines that field.
    ''' </summary>
    Private Function checkSubSubjectTrial()
        Dim stmt As String = "SELECT USACourseSubSubjectTrial.*
                                    FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
                                    WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue _
            & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue _
            & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & SubSubjectId & "))"

        dttrlCount = getDataTable(stmt, conSchool)
        Return dttrlCount

    End Function

    ''' <summary>
    ''' Handles two cases: a specific optional subject (optSubId &gt; 0), or a subject for which
    ''' chkIfOptSub returns True. When neither holds, nothing is read or counted. The transaction
    ''' applies to getIds and to the student and mark reads, but not to the upload-status check, and
    ''' trialUpload is always given Nothing.
    ''' </summary>
    Private Sub trialView(Optional tranObj As OleDbTransaction = Nothing)
        Dim stmt As String
        Dim dtStudents As New DataTable
        Dim dtTrialMarks As New DataTable
        Dim dvTrialMarks As New DataTable
        Dim foundrows As DataRow()

        If optSubId > 0 Then
            ' A matching USAUploadMark row with UploadStatus "Y" marks this subject, division,
            ' term and trial as already uploaded for optSubId.
            stmt = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
            ' Zero rows means nothing is uploaded yet. Any row sends control to the
            ' already-uploaded branch, which only updates the label and a counter.
            If getDataTable(stmt, conSchool).Rows.Count = 0 Then

                ' Must run before the marks query below, because it sets courseSubjectTrialId.
                getIds(tranObj)

                ' The empty-string aliases add blank text columns, which the loop fills from saved
                ' marks before the table is handed to trialUpload.
                stmt = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId FROM Students  WHERE Students.CourseID=" & courseid _
                    & " AND Students.DivisionID=" & divisionId
                ' Terminated students are left out only when the checkbox is ticked; otherwise
                ' every student in the course and division is listed.
                If chkAvoidStudents.Checked = True Then stmt = stmt & " AND ((Students.TerminationStatus)=False)"
                ' Limits the list to students who picked optSubId as their option within this
                ' course subject.
                stmt = stmt & " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid _
                                   & " And USAStudentOptions.SubjectId=" & optSubId & ")"
                stmt = stmt & " ORDER BY ClassNo,Name "

                If tranObj Is Nothing Then dtStudents = getDataTable(stmt, conSchool) Else dtStudents = getDataTable(stmt, conSchool, tranObj)

                ' With no students, nothing is uploaded and neither counter changes.
                If dtStudents.Rows.Count > 0 Then

                    lblUser.Text = userName & " - " & subName & " Uploading"
                    ' notUploaded counts subjects that reach trialUpload during this run;
                    ' alreadyUploaded counts those skipped.
                    notUploaded = notUploaded + 1

                    ' IIF(ISNULL(...)) turns a missing Mark or MarkInPer into an empty string, so
                    ' those two columns arrive as text. The LEFT JOIN keeps marks that have no
                    ' grade, with GradeName then null.
                    stmt = "SELECT USATrialMarkEntry.TrialEntryId,USATrialEntryBy.TrialEntryById,USATrialMarkEntryDet.TrialEntryDetId,USATrialEntryBy.EntryDate,USATrialEntryBy.StaffId, " & _
                        " USATrialMarkEntryDet.AdmissionNo,CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark,CSTR(IIF(ISNULL(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS MarkPercentage," & _
                        " USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description " & _
                        " FROM ((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) " & _
                        " LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId" & _
                        " WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId & " AND USATrialEntryBy.DivisionId=" & divisionId
                    ' Restricts saved marks to the entry-by rows recorded for this optional
                    ' subject.
                    stmt = stmt & " And USATrialEntryBy.SubjectId =" & optSubId

                    If tranObj Is Nothing Then dtTrialMarks = getDataTable(stmt, conSchool) Else dtTrialMarks = getDataTable(stmt, conSchool, tranObj)

                    If dtStudents.Rows.Count > 0 Then
                        For r As Integer = 0 To dtStudents.Rows.Count - 1
                            ' Every student defaults to present, and a saved row overrides this
                            ' below.
                            dtStudents.Rows(r).Item("Attendance") = "P"
                            If dtTrialMarks.Rows.Count > 0 Then
                                ' The filter compares the admission number as an unquoted literal;
                                ' for admission number 1024 the expression is "AdmissionNo=1024".
                                foundrows = dtTrialMarks.Select("AdmissionNo=" & dtStudents.Rows(r).Item("AdmissionNo"))
                                ' If a student has several saved rows, only the first one returned
                                ' is copied.
                                If foundrows.Count > 0 Then
                                    dtStudents.Rows(r).Item("Attendance") = foundrows(0).Item("Attendance")
                                    dtStudents.Rows(r).Item("Mark") = foundrows(0).Item("Mark")
                                    dtStudents.Rows(r).Item("Percentage") = foundrows(0).Item("MarkPercentage")
                                    dtStudents.Rows(r).Item("Grade") = foundrows(0).Item("GradeName")
                                    dtStudents.Rows(r).Item("GradeId") = foundrows(0).Item("GradeId")
                                    dtStudents.Rows(r).Item("Description") = foundrows(0).Item("Description")
                                    dtStudents.Rows(r).Item("TrialEntryDetId") = foundrows(0).Item("TrialEntryDetId")
                                Else
                                    dtStudents.Rows(r).Item("Attendance") = "P"
                                End If
                            End If
                        Next
                    End If
                    ' trialUpload receives one row per listed student, whether or not a saved mark
                    ' was found.
                    trialUpload(dtStudents, Nothing)
                End If
            Else
                lblUser.Text = userName & " - " & subName & " Already Uploaded"
                alreadyUploaded = alreadyUploaded + 1
            End If
        ElseIf chkIfOptSub() Then
            stmt = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""Y""))"

            ' Any "Y" upload row for this subject, term, trial and division, whatever its
            ' SubjectId, counts as already uploaded.
            If getDataTable(stmt, conSchool).Rows.Count = 0 Then

                getIds(tranObj)

                stmt = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId FROM Students  WHERE Students.CourseID=" & courseid _
                    & " AND Students.DivisionID=" & divisionId
                If chkAvoidStudents.Checked = True Then stmt = stmt & " AND ((Students.TerminationStatus)=False)"
                stmt = stmt & " ORDER BY ClassNo,Name "

                If tranObj Is Nothing Then dtStudents = getDataTable(stmt, conSchool) Else dtStudents = getDataTable(stmt, conSchool, tranObj)

                If dtStudents.Rows.Count > 0 Then

                    lblUser.Text = userName & " - " & subName & " Uploading"
                    notUploaded = notUploaded + 1

                    stmt = "SELECT USATrialMarkEntry.TrialEntryId,USATrialEntryBy.TrialEntryById,USATrialMarkEntryDet.TrialEntryDetId,USATrialEntryBy.EntryDate,USATrialEntryBy.StaffId, " & _
                        " USATrialMarkEntryDet.AdmissionNo,CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark,CSTR(IIF(ISNULL(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS MarkPercentage," & _
                        " USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description " & _
                        " FROM ((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) " & _
                        " LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId" & _
                        " WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId & " AND USATrialEntryBy.DivisionId=" & divisionId

                    ' These marks come from every entry-by row of this division for the trial, so
                    ' a student's first matching row may belong to any subject entry.
                    If tranObj Is Nothing Then dtTrialMarks = getDataTable(stmt, conSchool) Else dtTrialMarks = getDataTable(stmt, conSchool, tranObj)

                    If dtStudents.Rows.Count > 0 Then
                        For r As Integer = 0 To dtStudents.Rows.Count - 1
                            ' Stays "P" when no saved row matches, since this branch has no Else
                            ' that resets it.
                            dtStudents.Rows(r).Item("Attendance") = "P"
                            If dtTrialMarks.Rows.Count > 0 Then
                                foundrows = dtTrialMarks.Select("AdmissionNo=" & dtStudents.Rows(r).Item("AdmissionNo"))
                                If foundrows.Count > 0 Then
                                    dtStudents.Rows(r).Item("Attendance") = foundrows(0).Item("Attendance")
                                    dtStudents.Rows(r).Item("Mark") = foundrows(0).Item("Mark")
                                    dtStudents.Rows(r).Item("Percentage") = foundrows(0).Item("MarkPercentage")
                                    dtStudents.Rows(r).Item("Grade") = foundrows(0).Item("GradeName")
                                    dtStudents.Rows(r).Item("GradeId") = foundrows(0).Item("GradeId")
                                    dtStudents.Rows(r).Item("Description") = foundrows(0).Item("Description")
                                    dtStudents.Rows(r).Item("TrialEntryDetId") = foundrows(0).Item("TrialEntryDetId")
                                End If
                            End If
                        Next
                    End If
                    ' The merged student table goes to trialUpload without a transaction, as in
                    ' the first branch.
                    trialUpload(dtStudents, Nothing)
                End If
            Else
                ' The subject is only reported and counted here, and no data is read or written.
                lblUser.Text = userName & " - " & subName & " Already Uploaded"
                alreadyUploaded = alreadyUploaded + 1

            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves the ids in sequence: courseSubjectTrialId, then the TrialEntryId for that trial,
    ''' then the TrialEntryById for that entry and division. Each later step depends on the value
    ''' found by the one before.
    ''' </summary>
    Private Sub getIds(Optional tranObj As OleDbTransaction = Nothing)
        Dim stmt As String

        Dim cmdTmp As New OleDbCommand

        ' Resetting first keeps ids from a previously processed subject from carrying over when no
        ' row is found now.
        trialEntryId = -1
        trialEntryById = -1

        ' Must precede the query below, which embeds courseSubjectTrialId.
        getCourseSubjectTrialId(tranObj)

        stmt = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId

        If tranObj Is Nothing Then cmdTmp = New OleDbCommand(stmt, conSchool) Else cmdTmp = New OleDbCommand(stmt, conSchool, tranObj)

        ' ExecuteScalar returns Nothing when the query yields no rows, so trialEntryId stays -1
        ' and the entry-by lookup is skipped. The command runs a second time to fetch the value.
        If cmdTmp.ExecuteScalar IsNot Nothing Then
            trialEntryId = cmdTmp.ExecuteScalar

            stmt = "Select USATrialEntryBy.TrialEntryById FROM USATrialEntryBy WHERE USATrialEntryBy.TrialEntryId=" & trialEntryId & " And USATrialEntryBy.DivisionId=" & divisionId
            ' The subject filter applies only when a specific optional subject is being processed,
            ' matching the first branch of trialView.
            If optSubId > 0 Then
                stmt = stmt & " And USATrialEntryBy.SubjectId =" & optSubId
            End If
            If tranObj Is Nothing Then cmdTmp = New OleDbCommand(stmt, conSchool) Else cmdTmp = New OleDbCommand(stmt, conSchool, tranObj)
            ' When the entry has no entry-by row for this division (and subject), trialEntryById
            ' stays -1.
            If cmdTmp.ExecuteScalar IsNot Nothing Then
                trialEntryById = cmdTmp.ExecuteScalar
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the distinct SubjectIds that students chose under courseSubid and keeps them in
    ''' dtOpt. An empty table means no student has an option recorded for this subject.
    ''' </summary>
    Private Function chkOptSub()
        Dim stmt As String

        stmt = "SELECT distinct USAStudentOptions.SubjectId
                  FROM USAStudentOptions
                  WHERE (((USAStudentOptions.CourseSubjectId)=" & courseSubid & "))"

        dtOpt = getDataTable(stmt, conSchool)
        Return dtOpt
    End Function

    ''' <summary>
    ''' Finds the USACourseSubjectTrial row for courseSubid and the selected assessment, term and
    ''' trial, and stores its id in courseSubjectTrialId. Only the first row is used. When no row
    ''' matches, Rows(0) raises an exception that propagates to getIds and trialView.
    ''' </summary>
    Private Sub getCourseSubjectTrialId(Optional tranObj As OleDbTransaction = Nothing)
        Dim stmt As String = "Select USACourseSubjectTrial.CourseSubjectTrialId FROM USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId Where " & _
            " USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & _
            " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue & " AND USACourseSubjectAssessment.CourseSubjectId = " & courseSubid
        ' dt is a class-level table and is overwritten here, as it is in
        ' getCourseSubSubjectTrialId.
        If tranObj Is Nothing Then dt = getDataTable(stmt, conSchool) Else dt = getDataTable(stmt, conSchool, tranObj)
        courseSubjectTrialId = dt.Rows(0).Item("CourseSubjectTrialId")
    End Sub

    ''' <summary>
    ''' Uses the same filters as checkSubSubjectTrial to set courseSubSubjectTrialId from the first
    ''' matching row. When nothing matches, the field keeps its previous value.
    ''' </summary>
    Private Sub getCourseSubSubjectTrialId(Optional tranObj As OleDbTransaction = Nothing)

        Dim stmt As String
        stmt = "Select USACourseSubSubjectTrial.CourseSubSubjectTrialId FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
                                   WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & SubSubjectId & "))"
        If tranObj Is Nothing Then dt = getDataTable(stmt, conSchool) Else dt = getDataTable(stmt, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            courseSubSubjectTrialId = dt.Rows(0).Item("CourseSubSubjectTrialId")
        End If
    End Sub

End Class
