' Builds the tool-wise report grid for the selected course, division, part, subject, assessment,
' trial and term. viewGrid runs two guard queries, first that tools are set up for the assessment
' and then that tool marks have been entered for the division and part, before building the full
' student query. It calls getPartId, then stores the joined result in the form-level dtStud and
' hands it to fillGridDetails, fillGridMarkEntry or fillGridGradeEntry. getPartId and viewGrid
' both write the shared fields entryMethod, gradeTypeId, dt and cboPart.Tag.
Imports System.Data.OleDb
Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

    Private Sub viewGrid(Optional transObj As OleDbTransaction = Nothing)
        Dim strOrderby As String = ""
        ' The " AND 1=1" default keeps the later WHERE clause valid when no subject filter is
        ' added.
        Dim strAssmtCondition As String = " AND 1=1"
        Dim vSubjectConditionArray(50) As String
        ' Resetting entryMethod and clearing dtStud means an early exit through either message
        ' leaves no rows behind from an earlier selection.
        entryMethod = ""
        dtStud.Clear()
        Dim dtMarks As New DataTable
        Dim strMarkSql As String = ""
        ' Lists each tool configured for the selected subject, assessment, trial and term, with
        ' its maximum mark. The result is kept in the form-level dtTool, and an empty result stops
        ' the report.
        strMarkSql = "Select USAToolMaster.ToolName, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrialTool.MaxMark" & vbCrLf
        strMarkSql = strMarkSql & "                    From USACourseSubjectAssessment INNER Join (USACourseSubjectTrial INNER Join (USAToolMaster INNER Join USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf
        strMarkSql = strMarkSql & "                    Where (((USACourseSubjectAssessment.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USACourseSubjectAssessment.AssessmentId) = " & cboAssessment.SelectedValue & ") And ((USACourseSubjectTrial.TrialId) = " & cboTrial.SelectedValue & ") And ((USACourseSubjectTrial.TermId) = " & cboTerm.SelectedValue & "))"
        dtTool = mdlDatabase.getDataTable(strMarkSql, conSchool, Nothing)
        If dtTool.Rows.Count > 0 Then
            Dim dt1 As New DataTable
            ' Only the row count of this DISTINCT query is used. It checks that at least one tool
            ' mark entry exists for the selection, including division and part.
            Dim sql As String = "SELECT DISTINCT USATrialMarkEntry.CourseSubjectId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.TermId, USACourseSubjectAssessment.AssessmentId, USACoursePart.PartId" & vbCrLf
            sql = sql & "                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (((USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf
            sql = sql & "                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & CboDivison.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & "))"
            dt1 = mdlDatabase.getDataTable(sql, conSchool, Nothing)
            If dt1.Rows.Count > 0 Then
                ' Refreshes cboPart.Tag, gradeTypeId and entryMethod inside the caller's
                ' transaction, if one was passed. entryMethod is overwritten again from dtStud
                ' further down.
                getPartId(transObj)
                ' The absent character replaces every mark and grade column of a student whose
                ' Attendance is "A".
                Dim absent As String = mdlDatabase.getParams("USA_ABSENT_CHARACTER", conReg, Nothing)

                ' The subject filter is added only when the selected subject is not -9999.
                ' Otherwise Q1 covers every subject of the course part.
                If cboSubject.SelectedValue <> -9999L Then
                    strAssmtCondition = " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
                End If
                ' Q1 yields one row per CourseSubjectTrialToolId configured for the course, term,
                ' trial, part and assessment, carrying tool and trial maximum marks and ordering
                ' fields.
                Dim sql1 As String = "SELECT * FROM ( SELECT USACourseSubjectTrial.CourseSubjectTrialId,CourseSubjectTrialToolId,USAToolMaster.ToolName,USAToolMaster.ToolId, USASubjectMaster.ShortName,USASubjectMaster.SubjectName,USACourseSubject.SlOrder , USACourseSubjectTrialTool.MaxMark,USACourseSubjectTrial.MaxMark as TMaxMark, USACourseSubject.CourseSubjectId as CourseSubjectId1, USACourseSubjectAssessment.AssessmentId,ToolOrder "
                sql1 = sql1 & "FROM USAToolMaster INNER JOIN ((USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) "
                sql1 = sql1 & " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial  ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) "
                sql1 = sql1 & " INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId "
                sql1 = sql1 & " WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & strAssmtCondition & " AND USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue & " AND USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " ) AS Q1 LEFT JOIN"

                ' Q2 holds the entered tool marks for students of the division. A null tool or
                ' trial mark becomes an empty string, and the tool grade comes from USAGradeMaster
                ' while the trial grade comes from the alias USAGradeMaster_1.
                sql1 = sql1 & " (SELECT Students.Name, Students.AdmissionNo, Students.ClassNo,CourseSubjectTrialToolId,USATrialMarkEntryDet.Attendance,USAToolMarkEntryDet.TrialEntryDetId, USATrialMarkEntry.TrialEntryId, Students.AdmissionNoActual,"
                sql1 = sql1 & "  Students.GName, Students.GMobileno, USATrialMarkEntryDet.GradeId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId,IIf([Attendance]=""A""," & mdlGeneral.strSQL(absent) & "," & " CSTR(IIF (ISNULL(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark))) as Mark , IIf([Attendance]=""A""," & mdlGeneral.strSQL(absent) & ",[USAToolMarkEntryDet.MarkInPer]) AS MarkInPer,"
                sql1 = sql1 & " IIf([Attendance]=""A""," & mdlGeneral.strSQL(absent) & ",[USAGradeMaster.GradeName]) AS GradeName,IIf([Attendance]=""A""," & mdlGeneral.strSQL(absent) & "," & " CSTR(IIF (ISNULL(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark))) as TMark , IIf([Attendance]=""A""," & mdlGeneral.strSQL(absent) & ",[USATrialMarkEntryDet.MarkInPer]) AS TMarkInPer,"
                sql1 = sql1 & " IIf([Attendance]=""A""," & mdlGeneral.strSQL(absent) & ",[USAGradeMaster_1.GradeName]) AS TGradeName"
                sql1 = sql1 & " FROM (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet LEFT JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAGradeMaster RIGHT JOIN "
                sql1 = sql1 & " USAToolMarkEntryDet ON USAGradeMaster.GradeId = USAToolMarkEntryDet.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId "
                sql1 = sql1 & " = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USATrialMarkEntryDet.GradeId = USAGradeMaster_1.GradeId"
                ' Q1 is LEFT JOINed to Q2 on the tool id, so a configured tool with no entries
                ' still gives a row with null student columns.
                sql1 = sql1 & " WHERE Students.DivisionID=" & CboDivison.SelectedValue & " ) AS Q2 ON Q1.CourseSubjectTrialToolId = Q2.CourseSubjectTrialToolId"
                sql1 = sql1 & " ORDER BY Q2.ClassNo, Q2.Name"

                'v1.1.0.15 added PartId 
                Dim sql2 As String = "SELECT Students.AdmissionNo, Students.ClassNo, Students.Name,Students.AdmissionNoActual, USACoursePart.EntryMethod FROM (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId" & vbCrLf
                sql2 = sql2 & "WHERE (((Courses.CourseID)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID)=" & CboDivison.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & "))"

                ' Students are LEFT JOINed to the marks by AdmissionNo, so an unmarked student
                ' still gets one row with null P2 columns. A marked student gets one row per tool
                ' entry, so 30 students each marked on 3 tools give 90 rows.
                Dim sql3 As String = "SELECT P1.AdmissionNo As AdmissionNo, P1.ClassNo As ClassNo, P1.Name As Name, P1.AdmissionNoActual As AdmissionNoActual,P1.EntryMethod As EntryMethod,P2.* FROM ( " & sql2 & ")P1 LEFT JOIN (" & sql1 & ") P2 ON P1.AdmissionNo=P2.AdmissionNo ORDER BY P1.ClassNo, P1.Name"

                dtStud = mdlDatabase.getDataTable(sql3, conSchool, Nothing)

                If dtStud.Rows.Count > 0 Then
                    Dim dtEntryMethod As New DataTable
                    ' Only the first distinct EntryMethod value is used. It replaces the value
                    ' read by getPartId.
                    dtEntryMethod = dtStud.DefaultView.ToTable(True, "EntryMethod")
                    entryMethod = dtEntryMethod.Rows(0)("EntryMethod")
                    ' The part check is tested first, so gcnstPart1Id always goes to
                    ' fillGridDetails whatever the entry method. Otherwise "M" selects mark entry
                    ' and any other value selects grade entry.
                    If cboPart.SelectedValue = gcnstPart1Id Then
                        fillGridDetails(dtStud, transObj)
                    ElseIf entryMethod = "M" Then
                        fillGridMarkEntry(dtStud, transObj)
                    Else
                        fillGridGradeEntry(dtStud, transObj)
                    End If
                End If
            Else
                uMsgE("No Data For Specified Condition")
            End If
        Else
            uMsgE("Set Tool for selected assessment")
        End If
    End Sub
    ''' <summary>
    ''' Resets cboPart.Tag to "", gradeTypeId to -1 and entryMethod to empty, then reads the
    ''' USACoursePart row for the selected course and part. When no row matches, those reset values
    ''' remain for callers to test.
    ''' </summary>
    Private Sub getPartId(Optional tranObj As OleDbTransaction = Nothing)
        cboPart.Tag = ""
        gradeTypeId = -1
        entryMethod = String.Empty
        ' dt is a form-level field, so this replaces whatever table it held before.
        dt = New DataTable
        Dim sql As String = "SELECT PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & cboPart.SelectedValue
        dt = mdlDatabase.getDataTable(sql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            ' Only the first matching row is read, so any further rows for the same course and
            ' part are ignored.
            cboPart.Tag = dt.Rows(0)("PartId")
            gradeTypeId = dt.Rows(0)("GradeTypeId")
            entryMethod = dt.Rows(0)("EntryMethod")
        End If
    End Sub
End Class
