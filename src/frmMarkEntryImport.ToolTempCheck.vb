' Decides, for the current division, course subject, term and trial, whether uploaded tool-level
' marks for the selected assessment should be imported, and otherwise records why not as a row in
' dtSubjectStatus. toolTempLevelCheck refreshes form-level ids and names, then queries
' USAUploadMark by UploadStatus. Where matching "Y" rows exist, it calls isToolMarkEntryDn and
' isTrialMarkEntryDn to see what marks are already entered, and only then runs getToolFile
' followed by ToolTempImport. Results pass between methods through form fields such as dt,
' dtToolMarkDet, dtTrialMarkDet and AlreadyImported. checkCriteria separately loads the configured
' tool criteria for the chosen selection into dtCrtCount.
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports System.ComponentModel

Imports System.Math

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

#Region "Tool temp Level check"
    ''' <summary>
    ''' TempTool is placed inside "ToolId IN (...)", so it must be a non-empty comma-separated list
    ''' of tool ids. TempCouSubTrTool is only passed through to ToolTempImport.
    ''' </summary>
    Private Sub toolTempLevelCheck(dtTmpTol As DataTable, TempTool As String, TempCouSubTrTool As String, transObj As OleDbTransaction)
        Dim str As String

        getPartId(transObj)
        getIds(transObj)
        ' The name fields are cleared before the lookups so that a lookup which assigns nothing
        ' cannot leave the previous subject's name in the label or status.
        subName = Nothing
        termName = Nothing
        assessmentName = Nothing
        divName = Nothing
        optsubname = Nothing
        getSubName(transObj)
        getTermName(transObj)
        getAssessmentName(transObj)
        getDivName(transObj)

        ' Three cases follow. A positive optSubId filters uploads by that optional subject. If
        ' chkIfOptSub returns True, uploads are read without a subject filter. Otherwise only an
        ' allotment message is recorded.
        If optSubId > 0 Then
            ' tool and markImportExcelDir are reset so the coming import starts without the
            ' previous subject's tool or file location.
            tool = 0
            markImportExcelDir = Nothing
            ' Rows with UploadStatus "Y" are treated as uploaded and waiting to be imported, and
            ' only they lead to an import.
            str = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND ((USAUploadMark.UploadStatus )=""Y""))"
            dt = getDataTable(str, conSchool, transObj)
            If dt.Rows.Count > 0 Then

                lblUser.Text = " "
                lblUser.Text = userName + " - " + subName + " Importing"

                ' These calls refill dtToolMarkDet and dtTrialMarkDet. The If below reads both
                ' tables, so the calls must come first.
                isToolMarkEntryDn(transObj)
                isTrialMarkEntryDn(transObj)

                getOptSubName(transObj)

                ' Import proceeds when tool-level entries already exist, or when no trial-level
                ' entries exist at all. For example, 0 tool rows with 5 trial rows means marks
                ' were entered at assessment level only, so nothing is imported and a message row
                ' is added instead.
                If dtToolMarkDet.Rows.Count > 0 Then
                    getToolFile()
                    ToolTempImport(transObj, TempCouSubTrTool, TempTool)
                ElseIf dtTrialMarkDet.Rows.Count = 0 Then
                    getToolFile()
                    ToolTempImport(transObj, TempCouSubTrTool, TempTool)
                ElseIf dtTrialMarkDet.Rows.Count > 0 Then
                    ' Values are added by position, so their order must match dtSubjectStatus's
                    ' columns: user, division, course subject, optional subject, an always-null
                    ' column, term, trial, message.
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "All tools are not alloted for this user. In software, Assessment mark entry is done")
                End If

            Else
                ' With no "Y" rows, matching "N" rows are reported as already imported. If there
                ' are no rows of either status, the subject is reported as not uploaded.
                str = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND ((USAUploadMark.SubjectId)= " & optSubId & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                dt = getDataTable(str, conSchool, transObj)
                If dt.Rows.Count > 0 Then
                    ' AlreadyImported rises by one per subject checked, not per upload row found.
                    AlreadyImported = AlreadyImported + 1
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")

                End If
            End If
        ElseIf chkIfOptSub(transObj) Then
            markImportExcelDir = Nothing
            tool = 0

            ' This query is the same as the optional-subject one but has no SubjectId condition,
            ' so it matches uploads for every tool in TempTool under the course subject.
            str = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""Y""))"

            dt = getDataTable(str, conSchool, transObj)
            If dt.Rows.Count > 0 Then
                lblUser.Text = " "
                lblUser.Text = userName + " - " + subName + " Importing"

                isToolMarkEntryDn(transObj)
                isTrialMarkEntryDn(transObj)

                ' This applies the same import-or-report rule as the optional-subject branch, but
                ' getOptSubName is not called here.
                If dtToolMarkDet.Rows.Count > 0 Then
                    getToolFile()
                    ToolTempImport(transObj, TempCouSubTrTool, TempTool)
                ElseIf dtTrialMarkDet.Rows.Count = 0 Then
                    getToolFile()
                    ToolTempImport(transObj, TempCouSubTrTool, TempTool)
                ElseIf dtTrialMarkDet.Rows.Count > 0 Then
                    ' The optional-subject column is written as DBNull because no optional subject
                    ' applies in this branch.
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "All tools are not alloted for this user. In software, Assessment mark entry is done")
                End If
            Else
                str = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON 
            USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 
            (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND 
            ((USAUploadMark.DivisionId)= " & divisionId & ") AND ((USAUploadMark.CourseSubjectId)= " & courseSubid & ")
            AND ((USAUploadMark.TermId)= " & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)= " & cboTrial.SelectedValue & ") AND USAUploadMark.ToolId IN" & "(" & TempTool & ") AND ((USAUploadMark.UploadStatus )=""N""))"
                dt = getDataTable(str, conSchool, transObj)
                If dt.Rows.Count > 0 Then
                    AlreadyImported = AlreadyImported + 1
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
                End If
            End If
        Else
            ' The row records that no optional subject was found for this course subject, so no
            ' upload query is run.
            dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Optional subject not set in Userwise mark entry allotment")
        End If


    End Sub
#End Region

#Region "isToolMarkEntryDn"
    ''' <summary>
    ''' Returns each student's trial mark joined to their tool marks. Because USAToolMarkEntryDet is
    ''' inner-joined, trial rows without any tool rows are dropped, so this table can be empty while
    ''' trial entries exist. The result is also stored in dtToolMarkDet, which toolTempLevelCheck
    ''' reads after the call.
    ''' </summary>
    Private Function isToolMarkEntryDn(transObj As OleDbTransaction)
        Dim str As String
        If optSubId > 0 Then

            ' Null marks and percentages are returned as empty strings through
            ' CStr(IIf(IsNull(...))), so Mark, Percentage, ToolMark and ToolPercentage are text
            ' columns. The grade master is left-joined twice, once per level, so a missing grade
            ' gives a null name without dropping the row.
            str = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                              CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) As Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                              USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) As ToolMark, 
                              CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) As ToolPercentage, USAToolMarkEntryDet.GradeId As ToolGradeId, USAGradeMaster_1.GradeName As ToolGradeName, USAToolMarkEntryDet.Description As ToolDescription
                              FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN 
                              Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON 
                             (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)
                             WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") AND ((USAStudentOptions.SubjectId)=" & optSubId & ")) "
        Else
            ' Without an optional subject, students are matched through Students only, with no
            ' USAStudentOptions join. Every student in the division with entries for this course
            ' subject trial is therefore included.
            str = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, 
                              CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS Percentage, 
                              USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, 
                              CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription
                              FROM USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN 
                              (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                              WHERE (((Students.DivisionID)=" & divisionId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & "))"
        End If

        ' When no transaction is given, the query runs on conSchool with Nothing as the
        ' transaction.
        If transObj Is Nothing Then
            dtToolMarkDet = getDataTable(str, conSchool, Nothing)
        Else
            dtToolMarkDet = getDataTable(str, conSchool, transObj)
        End If

        Return dtToolMarkDet

    End Function
#End Region

#Region "checkCriteria"
    ''' <summary>
    ''' Produces one row per tool criterion configured for the selected course subject, assessment,
    ''' term, trial and part. Every join is inner, so the table is empty when any link in the chain,
    ''' down to USACourseSubjectToolCriteria, is missing. The result is kept in dtCrtCount and also
    ''' returned.
    ''' </summary>
    Private Function checkCriteria(tranObj As OleDbTransaction)
        Dim str As String = "Select USACourseSubject.CourseSubjectId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACoursePart.PartId
            FROM USACoursePart INNER JOIN ((((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial
            ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId)
            INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
            where (((USACourseSubject.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)= " & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & "))"
        dtCrtCount = getDataTable(str, conSchool, tranObj)
        Return dtCrtCount
    End Function
#End Region
End Class
