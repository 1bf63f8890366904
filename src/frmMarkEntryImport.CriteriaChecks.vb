' Decides, for the current user, division, course subject, term and trial, whether uploaded marks
' are imported and at which entry level, all inside the caller's OleDb transaction. Both check
' routines first resolve ids and display names into class fields. They then look in USAUploadMark
' for an upload flagged "Y"; if one exists, they load the existing criteria-, tool- and
' trial-level entries and pick the matching file loader and import routine, and otherwise they add
' a row to dtSubjectStatus. The Temp variant restricts every upload query to a caller-supplied
' list of tool ids and never imports at trial level. State passes between steps through shared
' fields (dt, criteria, tool, markImportExcelDir and the three mark-detail tables), so the calls
' must run in the order shown.
Imports System.Data.OleDb

Partial Public Class frmMarkEntryImport
    Inherits Form

    ''' <summary>
    ''' Handles one subject for the selected assessment, term and trial: it either imports uploaded
    ''' marks or appends exactly one outcome row to dtSubjectStatus, except on the import paths,
    ''' where the import routines themselves report the result.
    ''' </summary>
    Private Sub criteriaLevelCheck(ByVal transObj As OleDbTransaction)
        ' The id lookups must run before anything else, because divisionId, courseSubid and
        ' optSubId, which every later query concatenates, are read from class fields these calls
        ' are expected to fill.
        getPartId(transObj)
        getIds(transObj)
        ' The names are cleared before the lookups, so a lookup that finds nothing leaves Nothing
        ' rather than the previous subject's name in the label and messages.
        subName = Nothing
        termName = Nothing
        assessmentName = Nothing
        divName = Nothing
        optsubname = Nothing
        getSubName(transObj)
        getTermName(transObj)
        getAssessmentName(transObj)
        getDivName(transObj)
        ' A positive optSubId selects the optional-subject path, whose queries also filter on
        ' USAUploadMark.SubjectId; zero or a negative value falls through to the course-subject
        ' path below.
        If (optSubId > 0) Then
            ' Resets the per-subject import state; the criteria and tool counters must start at 0
            ' because the fallback chain below tests them for 0 to decide whether to try the next
            ' level.
            markImportExcelDir = Nothing
            tool = 0
            criteria = 0
            ' UploadStatus "Y" marks an upload still waiting to be imported. The SelectedValue
            ' objects and ids are concatenated straight into the SQL text, so each must render as
            ' a plain numeric literal or the query will not parse.
            Dim stQry As String = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
            ' dt is a shared field and is overwritten here, so any earlier contents from another
            ' caller are lost.
            dt = getDataTable(stQry, conSchool, transObj)
            ' At least one pending upload row means there is something to import; with none, the
            ' code checks for an already-processed "N" row instead.
            If (dt.Rows.Count > 0) Then
                lblUser.Text = " "
                lblUser.Text = userName & " - " & subName & " " & "Importing"
                ' Each of these helpers refreshes a shared table (dtCriteriaMarkDet,
                ' dtToolMarkDet, dtTrialMarkDet); the return values are ignored, and the branch
                ' below reads the tables directly.
                isCriteriaMarkEntryDn(transObj)
                isToolMarkEntryDn(transObj)
                isTrialMarkEntryDn(transObj)
                getOptSubName(transObj)
                ' Existing entries fix the level: criteria entries win over tool entries, and tool
                ' entries win over trial entries. For example, 0 criteria rows and 3 tool rows
                ' lead to a tool-file import only.
                If (dtCriteriaMarkDet.Rows.Count > 0) Then
                    getCriteriaFile()
                    CriteriaImport(transObj)
                ElseIf (dtToolMarkDet.Rows.Count > 0) Then
                    getToolFile()
                    ToolImport(transObj)
                ElseIf (dtTrialMarkDet.Rows.Count > 0) Then
                    getTrialFile()
                    TrialImport(transObj)
                Else
                    ' With no existing entries at any level, the import tries criteria first, then
                    ' tool, then trial. It only moves on while the previous import left its
                    ' counter at 0, so a criteria import that changes criteria stops the chain.
                    getCriteriaFile()
                    CriteriaImport(transObj)
                    If (criteria = 0) Then
                        getToolFile()
                        ToolImport(transObj)
                        If (tool = 0) Then
                            getTrialFile()
                            TrialImport(transObj)
                        End If
                    End If
                End If
            Else
                ' The same filter, but with UploadStatus "N", distinguishes an upload that was
                ' already imported from a subject that has no upload at all.
                stQry = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                dt = getDataTable(stQry, conSchool, transObj)
                ' A hit counts towards AlreadyImported and is reported; otherwise the subject is
                ' reported as "Not Uploaded". Neither outcome touches the mark tables.
                If (dt.Rows.Count > 0) Then
                    AlreadyImported += 1
                    ' The fourth column carries optSubId on this path; the course-subject path
                    ' below writes DBNull there instead.
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
                End If
            End If
        Else
            ' When chkIfOptSub returns False, nothing is queried and the subject is reported only
            ' through the status row at the end of this branch.
            If (chkIfOptSub(transObj)) Then
                markImportExcelDir = Nothing
                tool = 0
                criteria = 0
                ' This query is the optional-subject query without the SubjectId condition, so it
                ' matches any pending upload for the course subject in this division, term and
                ' trial.
                Dim stQry As String = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
                dt = getDataTable(stQry, conSchool, transObj)
                If (dt.Rows.Count > 0) Then
                    lblUser.Text = " "
                    lblUser.Text = userName & " - " & subName & " " & "Importing"
                    isCriteriaMarkEntryDn(transObj)
                    isToolMarkEntryDn(transObj)
                    isTrialMarkEntryDn(transObj)
                    ' Uses the same level priority and fallback chain as the optional path, but
                    ' getOptSubName is not called here, so optsubname stays Nothing.
                    If (dtCriteriaMarkDet.Rows.Count > 0) Then
                        getCriteriaFile()
                        CriteriaImport(transObj)
                    ElseIf (dtToolMarkDet.Rows.Count > 0) Then
                        getToolFile()
                        ToolImport(transObj)
                    ElseIf (dtTrialMarkDet.Rows.Count > 0) Then
                        getTrialFile()
                        TrialImport(transObj)
                    Else
                        getCriteriaFile()
                        CriteriaImport(transObj)
                        If (criteria = 0) Then
                            getToolFile()
                            ToolImport(transObj)
                            If (tool = 0) Then
                                getTrialFile()
                                TrialImport(transObj)
                            End If
                        End If
                    End If
                Else
                    ' The "N" check again separates "Already Imported" from "Not Uploaded", here
                    ' with DBNull in place of the optional subject id.
                    stQry = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                    dt = getDataTable(stQry, conSchool, transObj)
                    If (dt.Rows.Count > 0) Then
                        AlreadyImported += 1
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
                    End If
                End If
            Else
                ' No mark queries run for this case; only the explanatory status row is added.
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Optional subject not set in Userwise mark entry allotment")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like criteriaLevelCheck but is limited to the tools in TempTool. That value is spliced
    ''' into an SQL IN (...) list, so it must be a non-empty, comma-separated list of numeric tool
    ''' ids. TempCouSubTrTool and TempTool are passed on unchanged to the Temp import routines.
    ''' </summary>
    Private Sub criteriaTempLevelCheck(dtTmpTol As DataTable, TempTool As String, TempCouSubTrTool As String, ByVal transObj As OleDbTransaction)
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
        ' The optional/course-subject split follows the same rule as above: a positive optSubId
        ' adds the SubjectId filter.
        If (optSubId > 0) Then
            markImportExcelDir = Nothing
            tool = 0
            criteria = 0
            ' Adds the ToolId IN filter, so only uploads for the listed tools count as pending.
            Dim stQry As String = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
            dt = getDataTable(stQry, conSchool, transObj)
            If (dt.Rows.Count > 0) Then
                lblUser.Text = " "
                lblUser.Text = userName & " - " & subName & " " & "Importing"
                isCriteriaMarkEntryDn(transObj)
                isToolMarkEntryDn(transObj)
                isTrialMarkEntryDn(transObj)
                ' Loads the optional subject's name, on this path only, before an import can run.
                getOptSubName(transObj)
                If (dtCriteriaMarkDet.Rows.Count > 0) Then
                    getCriteriaFile()
                    CriteriaTempImport(transObj, TempCouSubTrTool, TempTool)
                ElseIf (dtToolMarkDet.Rows.Count > 0) Then
                    getToolFile()
                    ToolTempImport(transObj, TempCouSubTrTool, TempTool)
                ElseIf (dtTrialMarkDet.Rows.Count = 0) Then
                    getCriteriaFile()
                    CriteriaTempImport(transObj, TempCouSubTrTool, TempTool)
                    If (criteria = 0) Then
                        getToolFile()
                        ToolTempImport(transObj, TempCouSubTrTool, TempTool)
                    End If
                ElseIf (dtTrialMarkDet.Rows.Count > 0) Then
                    ' Reached only when criteria and tool entries are both absent but trial-level
                    ' entries exist. The upload is then not imported, and the status message is
                    ' recorded instead. For example, counts of 0, 0 and 5 take this branch.
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "All tools are not alloted for this user. In software, Assessment mark entry is done")
                End If
            Else
                ' The "N" lookup is limited to the same tool list, so a subject is reported as
                ' "Already Imported" only if one of these tools was already processed.
                stQry = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                dt = getDataTable(stQry, conSchool, transObj)
                If (dt.Rows.Count > 0) Then
                    AlreadyImported += 1
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
                End If
            End If
        Else
            ' Course-subject path of the tool-limited check; the outcomes match the optional path,
            ' but DBNull is written in place of the subject id.
            If (chkIfOptSub(transObj)) Then
                markImportExcelDir = Nothing
                tool = 0
                criteria = 0
                ' Pending-upload lookup restricted to the listed tools, without any SubjectId
                ' condition.
                Dim stQry As String = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
                dt = getDataTable(stQry, conSchool, transObj)
                If (dt.Rows.Count > 0) Then
                    lblUser.Text = " "
                    lblUser.Text = userName & " - " & subName & " " & "Importing"
                    isCriteriaMarkEntryDn(transObj)
                    isToolMarkEntryDn(transObj)
                    isTrialMarkEntryDn(transObj)
                    If (dtCriteriaMarkDet.Rows.Count > 0) Then
                        getCriteriaFile()
                        CriteriaTempImport(transObj, TempCouSubTrTool, TempTool)
                    ElseIf (dtToolMarkDet.Rows.Count > 0) Then
                        getToolFile()
                        ToolTempImport(transObj, TempCouSubTrTool, TempTool)
                    ElseIf (dtTrialMarkDet.Rows.Count = 0) Then
                        getCriteriaFile()
                        CriteriaTempImport(transObj, TempCouSubTrTool, TempTool)
                        If (criteria = 0) Then
                            getToolFile()
                            ToolTempImport(transObj, TempCouSubTrTool, TempTool)
                        End If
                    ElseIf (dtTrialMarkDet.Rows.Count > 0) Then
                        ' Same outcome as the optional path when only trial-level entries exist
                        ' for the listed tools.
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "All tools are not alloted for this user. In software, Assessment mark entry is done")
                    End If
                Else
                    ' Checks whether uploads for the listed tools were already processed ("N") for
                    ' this course subject.
                    stQry = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                    dt = getDataTable(stQry, conSchool, transObj)
                    If (dt.Rows.Count > 0) Then
                        AlreadyImported += 1
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                    Else
                        dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
                    End If
                End If
            Else
                ' Recorded without querying any upload or mark table.
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Optional subject not set in Userwise mark entry allotment")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads every criteria-level mark entry for the division's students under trialEntryId into
    ''' the shared dtCriteriaMarkDet. Callers test its row count to see whether criteria-level entry
    ''' already exists. It is declared without a return type, so the result is returned as Object.
    ''' </summary>
    Private Function isCriteriaMarkEntryDn(ByVal transObj As OleDbTransaction)
        Dim stQryCriteriaMarkDet As String
        ' For an optional subject, USAStudentOptions is joined on both AdmissionNo and
        ' CourseSubjectId, which keeps only students who took that subject; otherwise, every
        ' student in the division is included.
        If (optSubId > 0) Then
            ' Access-style IIf/IsNull/CStr turn a null Mark or MarkInPer into an empty string, so
            ' the columns are always text. The LEFT JOIN to USAGradeMaster keeps entries that have
            ' no grade, leaving CriteriaGrade null.
            stQryCriteriaMarkDet = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId, 
                                   USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USACriteriaMarkEntryDet.Mark),"""",USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, 
                                   CStr(IIf(IsNull(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade
                                   FROM USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN (USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                                   (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON 
                                   (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                                   WHERE (((Students.DivisionID)=" + CStr(divisionId) + ") AND ((USATrialMarkEntry.TrialEntryId)=" + CStr(trialEntryId) + ") AND ((USAStudentOptions.SubjectId)=" + CStr(optSubId) + "))"
        Else
            ' Course-subject version: the same columns, but students are matched only through
            ' USATrialMarkEntryDet.AdmissionNo and Students.DivisionID.
            stQryCriteriaMarkDet = "SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId, 
                                   USAToolMarkEntryDet.CourseSubjectTrialToolId,CSTR(IIF(ISNULL(USACriteriaMarkEntryDet.Mark),"""", USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, 
                                   CSTR(IIF(ISNULL(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade
                                   FROM ((USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) INNER JOIN 
                                   USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN 
                                   USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId
                                   WHERE (((Students.DivisionID)=" + CStr(divisionId) + ") AND ((USATrialMarkEntry.TrialEntryId)=" + CStr(trialEntryId) + "))"
        End If
        ' Without a transaction, the overload without one is used. Inside the import, the
        ' transaction is passed so that the query can see rows written earlier in the same
        ' transaction.
        If transObj Is Nothing Then
            dtCriteriaMarkDet = getDataTable(stQryCriteriaMarkDet, conSchool)
        Else
            dtCriteriaMarkDet = getDataTable(stQryCriteriaMarkDet, conSchool, transObj)
        End If
        ' The table is also kept in the field, which is what criteriaLevelCheck and
        ' criteriaTempLevelCheck actually read after this call.
        Return dtCriteriaMarkDet
    End Function

End Class
