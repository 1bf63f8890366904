' Decides, for the selected assessment, term and trial and the current division and course
' subject, whether uploaded marks should be imported, and by which route. trialLevelCheck and
' toolLevelCheck follow the same sequence. They refresh the shared id and name fields, then look
' for a USAUploadMark row with UploadStatus "Y"; if one exists they load existing entries and call
' the file lookup and import routines. Otherwise a row with status "N" is logged in
' dtSubjectStatus as already imported, and no row at all is logged as not uploaded. A positive
' optSubId adds a SubjectId filter, while zero or less requires chkIfOptSub to pass first. Every
' query runs on the caller's transaction.
Imports System.Data.OleDb
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Trial-level route. It only runs the trial file lookup and import, or records why the subject
    ''' was skipped.
    ''' </summary>
    Private Sub trialLevelCheck(ByVal tranObj As OleDbTransaction)
        ' Runs before anything else because every query below reads the shared id fields
        ' (divisionId, courseSubid, optSubId).
        getPartId(tranObj)
        getIds(tranObj)
        ' Cleared before reloading so that names from the previously processed subject do not
        ' carry into this subject's label or status.
        subName = Nothing
        termName = Nothing
        assessmentName = Nothing
        divName = Nothing
        optsubname = Nothing
        getSubName(tranObj)
        getTermName(tranObj)
        getAssessmentName(tranObj)
        getDivName(tranObj)
        Dim sql As String
        ' A positive optSubId means a specific optional subject is being processed, so each query
        ' adds a SubjectId filter and the status rows carry its id.
        If (optSubId > 0) Then
            ' Cleared before the file lookup so that a directory left by an earlier subject does
            ' not linger.
            markImportExcelDir = Nothing
            ' For example, with assessment 2, division 5, courseSubid 40, term 1, trial 3 and
            ' optSubId 12, only subject 12's upload rows with status "Y" match. Any match sends
            ' the subject to import.
            sql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))"

            ' The result goes into the shared dt field, so it is overwritten by the status "N"
            ' query below when there is no match.
            dt = getDataTable(sql, conSchool, tranObj)

            If dt.Rows.Count > 0 Then
                lblUser.Text = " "
                ' The first assignment blanks the label before the user, subject text is written.
                lblUser.Text = userName & " - " & subName & " Importing"
                ' Fills dtTrialMarkDet with any trial mark entries already stored for this trial,
                ' division and optional subject.
                isTrialMarkEntryDn(tranObj)
                ' Only fetched on the optional-subject route; the non-optional branch below never
                ' calls it.
                getOptSubName(tranObj)
                ' Both outcomes run getTrialFile and then TrialImport, so the import happens
                ' whether or not entries already exist.
                If dtTrialMarkDet.Rows.Count > 0 Then
                    getTrialFile()
                    TrialImport(tranObj)
                Else
                    getTrialFile()
                    TrialImport(tranObj)
                End If

            Else
                ' Same filters as above but with UploadStatus "N". The code reports a match as
                ' already imported rather than importing again.
                sql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                dt = getDataTable(sql, conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    ' Counts skipped subjects across calls. With 3 already counted, a match here
                    ' makes it 4, and the status row carries optSubId, for example 12, in its
                    ' fourth column.
                    AlreadyImported = AlreadyImported + 1
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                Else
                    ' Neither a "Y" nor an "N" upload row exists for this combination.
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")

                End If
            End If

        Else

            ' With no optional subject id, import proceeds only if chkIfOptSub returns True;
            ' otherwise the status row at the end explains the skip.
            If (chkIfOptSub(tranObj)) Then
                markImportExcelDir = Nothing
                ' This query has no SubjectId condition, so it matches any subject's "Y" upload
                ' for the course subject, division, term and trial.
                sql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
                USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
                (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
                ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
                AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""Y""))"

                dt = getDataTable(sql, conSchool, tranObj)

                ' This path does not call getOptSubName, so optsubname stays Nothing after the
                ' reset above.
                If dt.Rows.Count > 0 Then
                    lblUser.Text = " "
                    lblUser.Text = userName & " - " & subName & " Importing"

                    isTrialMarkEntryDn(tranObj)
                    ' As in the optional branch, both outcomes run the trial file lookup and
                    ' import.
                    If dtTrialMarkDet.Rows.Count > 0 Then
                        getTrialFile()
                        TrialImport(tranObj)
                    Else
                        getTrialFile()
                        TrialImport(tranObj)
                    End If
                Else
                    ' Checks for an "N" upload with no subject filter, to tell "Already Imported"
                    ' apart from "Not Uploaded".
                    sql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
                USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
                (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
                ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
                AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                    dt = getDataTable(sql, conSchool, tranObj)
                    If dt.Rows.Count > 0 Then
                        AlreadyImported = AlreadyImported + 1
                        ' The subject column is DBNull here because no optional subject id
                        ' applies.
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
                    End If
                End If
            Else
                ' No upload query runs on this path, and AlreadyImported is left unchanged.
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Optional subject not set in Userwise mark entry allotment")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Declared without an As clause, so it returns Object. Its result is also kept in
    ''' dtTrialMarkDet, which the callers in this file read instead of the return value.
    ''' </summary>
    Private Function isTrialMarkEntryDn(ByVal transObj As OleDbTransaction)
        Dim str As String
        ' Adds a SubjectId filter only when an optional subject is active; otherwise every
        ' subject's entries for the trial and division are returned.
        If optSubId > 0 Then
            ' CSTR(IIF(ISNULL(...),"",...)) turns null marks and percentages into empty strings,
            ' so both columns come back as text. The LEFT JOIN keeps entries that have no matching
            ' grade, leaving GradeName null.
            str = "SELECT USATrialMarkEntry.TrialEntryId,USATrialEntryBy.TrialEntryById,USATrialMarkEntryDet.TrialEntryDetId,USATrialEntryBy.EntryDate,USATrialEntryBy.StaffId,  USATrialMarkEntryDet.AdmissionNo,CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark,CSTR(IIF(ISNULL(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS MarkPercentage, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description  FROM ((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)  LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId & " AND USATrialEntryBy.DivisionId=" & divisionId
            str = str & " And USATrialEntryBy.SubjectId =" & optSubId
        Else

            str = "SELECT USATrialMarkEntry.TrialEntryId,USATrialEntryBy.TrialEntryById,USATrialMarkEntryDet.TrialEntryDetId,USATrialEntryBy.EntryDate,USATrialEntryBy.StaffId,  USATrialMarkEntryDet.AdmissionNo,CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark,CSTR(IIF(ISNULL(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS MarkPercentage, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description  FROM ((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)  LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId & " AND USATrialEntryBy.DivisionId=" & divisionId

        End If
        ' Both branches call getDataTable with the connection and whatever transaction was passed;
        ' a Nothing argument reaches getDataTable as Nothing.
        If (transObj Is Nothing) Then
            dtTrialMarkDet = getDataTable(str, conSchool, Nothing)
        Else
            dtTrialMarkDet = getDataTable(str, conSchool, transObj)
        End If
        Return dtTrialMarkDet

    End Function

    ''' <summary>
    ''' Lists the CourseSubjectTrialToolId rows set up for the course subject, selected assessment,
    ''' term and trial. It also filters on the part chosen in cboPart, through USACoursePart. The
    ''' result is stored in dttolCount as well as being returned.
    ''' </summary>
    Private Function checkTool(ByVal tranObj As OleDbTransaction)
        Dim sql As String
        ' The nested INNER JOINs require every link from part to course subject, assessment, trial
        ' and tool to exist, so a trial with no tools returns zero rows.
        sql = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId
        FROM USACoursePart INNER JOIN (((USACourseSubject INNER JOIN USACourseSubjectAssessment 
        ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
        INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
        INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) 
        ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
        where (((USACourseSubject.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)= " & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & "))"
        dttolCount = getDataTable(sql, conSchool, tranObj)
        Return dttolCount
    End Function

    ''' <summary>
    ''' Tool-level route. Tool marks are preferred, and the trial import is used when tool marks are
    ''' absent and trial marks exist, or when the tool attempt leaves tool at 0.
    ''' </summary>
    Private Sub toolLevelCheck(ByVal transObj As OleDbTransaction)
        getPartId(transObj)
        getIds(transObj)
        subName = Nothing
        termName = Nothing
        assessmentName = Nothing
        divName = Nothing
        optsubname = Nothing

        getSubName(transObj)
        getTermName(transObj)
        getAssessmentName(transObj)
        getDivName(transObj)
        Dim sql As String

        ' Same split as trialLevelCheck: a positive optSubId filters by subject; otherwise
        ' chkIfOptSub decides whether to continue.
        If optSubId > 0 Then
            ' Reset so that the check after ToolImport below reflects only this subject's attempt.
            tool = 0
            markImportExcelDir = Nothing
            sql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))"

            dt = getDataTable(sql, conSchool, transObj)

            If dt.Rows.Count > 0 Then

                lblUser.Text = " "
                lblUser.Text = userName & " - " & subName & " Importing"

                ' Both lookups run before the decision below, which reads dtToolMarkDet and then
                ' dtTrialMarkDet.
                isToolMarkEntryDn(transObj)
                isTrialMarkEntryDn(transObj)
                getOptSubName(transObj)

                ' Existing tool entries take priority: the tool file is imported and no trial
                ' import happens.
                If dtToolMarkDet.Rows.Count > 0 Then
                    getToolFile()
                    ToolImport(transObj)
                Else
                    ' With no tool entries but existing trial entries, only the trial file is
                    ' imported.
                    If dtTrialMarkDet.Rows.Count > 0 Then
                        getTrialFile()
                        TrialImport(transObj)
                    Else
                        ' Neither kind of entry exists yet, so the tool import is tried first.
                        getToolFile()
                        ToolImport(transObj)
                        ' If tool is still 0 after ToolImport, the trial import runs as a
                        ' fallback. For example, with no entries of either kind and tool left at
                        ' 0, both imports are attempted; if tool became 1, TrialImport is skipped.
                        If tool = 0 Then
                            getTrialFile()
                            TrialImport(transObj)
                        End If
                    End If

                End If
            Else
                ' As in trialLevelCheck, a status "N" row for the subject means the marks are
                ' recorded as already imported instead of being imported again.
                sql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                dt = getDataTable(sql, conSchool, transObj)
                If dt.Rows.Count > 0 Then
                    AlreadyImported = AlreadyImported + 1
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
                End If
            End If

        Else

            ' Same gate as in trialLevelCheck; when it fails, only the explanatory status row is
            ' added.
            If (chkIfOptSub(transObj)) Then
                markImportExcelDir = Nothing
                ' Reset here as well, since the fallback check below compares against 0.
                tool = 0
                ' This query has no SubjectId condition, so a "Y" upload for any subject of this
                ' course subject, division, term and trial qualifies.
                sql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""Y""))"

                dt = getDataTable(sql, conSchool, transObj)

                If dt.Rows.Count > 0 Then

                    lblUser.Text = " "
                    lblUser.Text = userName & " - " & subName & " Importing"
                    ' getOptSubName is not called on this path, unlike the optional-subject
                    ' branch.
                    isToolMarkEntryDn(transObj)
                    isTrialMarkEntryDn(transObj)

                    ' Same three-way choice as the optional branch: tool entries first, then trial
                    ' entries, then a tool attempt with trial as the fallback.
                    If dtToolMarkDet.Rows.Count > 0 Then
                        getToolFile()
                        ToolImport(transObj)
                    Else
                        If dtTrialMarkDet.Rows.Count > 0 Then
                            getTrialFile()
                            TrialImport(transObj)
                        Else
                            getToolFile()
                            ToolImport(transObj)
                            ' Trial import runs only when the tool attempt left tool at its reset
                            ' value of 0.
                            If tool = 0 Then
                                getTrialFile()
                                TrialImport(transObj)
                            End If
                        End If
                    End If

                Else
                    ' Uses the UploadStatus "N" check to choose between the "Already Imported" and
                    ' "Not Uploaded" messages.
                    sql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                    dt = getDataTable(sql, conSchool, transObj)
                    If dt.Rows.Count > 0 Then
                        AlreadyImported = AlreadyImported + 1
                        ' Both id columns after courseSubid are DBNull because no optional subject
                        ' applies on this path.
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
                    End If
                End If

            Else
                ' Recorded when chkIfOptSub returns False. No import or upload query runs for this
                ' subject.
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Optional subject not set in Userwise mark entry allotment")

            End If
        End If

    End Sub

End Class
