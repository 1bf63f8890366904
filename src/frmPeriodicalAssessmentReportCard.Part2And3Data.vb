' Loads the report-card data for parts 2 and 3 and handles the form's selection events. Each
' loader builds a SQL string in the shared strQry, runs it on conSchool through getDataTable, and
' stores the rows in a form-level DataTable. The subject loaders also build comma-separated trial
' id lists (strPart2TrialId, strPart3TrialId). The matching trial-mark loaders splice those lists
' into their WHERE clause, so a subjects call must come before its trial-marks call. Every mark
' query is limited to the admission numbers in strSelCont, which btnSelStudents_Click updates from
' gSelectStringId. The course and term handlers refill their dependent lists only when the user is
' on that combo box.
Imports System
Imports System.Data
Imports System.data.dataTable
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets csInPeriodicAssessment. It is True only when the selected course is one of the two
    ''' course ids found through getCourseId and USACoursePeriodicAssessment has a row for that
    ''' course, term, gcnstCoScholasticId and the selected periodic assessment. Any other course
    ''' gives False without running a query.
    ''' </summary>
    Private Sub co_scho_InPeriodicAssessment()
        Dim intCourseNineId As Integer = getCourseId(conSchool, gcnstCourseNine)
        Dim intCourseTenId As Integer = getCourseId(conSchool, gcnstCourseTen)
        Dim dtStdResCnt As New DataTable
        If cboCourse.SelectedValue = intCourseNineId Or cboCourse.SelectedValue = intCourseTenId Then
            ' Only whether a row exists matters, so the query selects a constant instead of
            ' columns.
            strQry = " SELECT 1 FROM USACoursePeriodicAssessment " & _
                     " WHERE CourseId=" & cboCourse.SelectedValue & _
                     " AND TermId=" & cboTerm.SelectedValue & _
                     " AND AssessmentId=" & gcnstCoScholasticId & _
                     " AND PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue
            dtStdResCnt = getDataTable(strQry, conSchool, Nothing)
            If dtStdResCnt.Rows.Count > 0 Then
                csInPeriodicAssessment = True
            Else
                csInPeriodicAssessment = False
            End If
        Else
            ' Example: if the selected course id differs from both intCourseNineId and
            ' intCourseTenId, no lookup is made and the flag is cleared.
            csInPeriodicAssessment = False
        End If
    End Sub

#Region "Part 2 Data Functions"
    ''' <summary>
    ''' Loads the Part 2 subjects and trials for the selected course and co-scholastic term, ordered
    ''' by SlOrder and then subject name. Fills dtPart2Subjects and rebuilds strPart2TrialId for
    ''' getPart2TrialMarks. The term comes from cbocoScholasticTerm, not cboTerm.
    ''' </summary>
    Private Sub getPart2Subjects()
        ' Cleared first so ids from an earlier course or term are not appended to the new list.
        strPart2TrialId = ""
        strQry = " SELECT USASubjectMaster.SubjectName, USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId " &
                 " FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN " &
                  " (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                  " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " &
                  " WHERE PartId=" & gcnstPart2Id & " AND CourseId=" & cboCourse.SelectedValue & _
                  " AND TermId=" & cbocoScholasticTerm.SelectedValue & " ORDER BY  USACourseSubject.SlOrder,USASubjectMaster.SubjectName"
        dtPart2Subjects = getDataTable(strQry, conSchool, Nothing)

        ' With no matching rows the list stays empty, and getPart2TrialMarks then adds no trial
        ' filter.
        If dtPart2Subjects.Rows.Count > 0 Then
            ' Joins each TrialId with commas in row order. Example: rows with TrialId 4, 7 and 7
            ' give "4,7,7". Repeats are kept, which an IN list tolerates.
            For i As Integer = 0 To dtPart2Subjects.Rows.Count - 1
                If strPart2TrialId = "" Then
                    strPart2TrialId = dtPart2Subjects.Rows(i).Item("TrialId")
                Else
                    strPart2TrialId += "," & dtPart2Subjects.Rows(i).Item("TrialId")
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads the trial marks for the selected division, co-scholastic term and students into
    ''' dtPart2TrialMarks. It relies on strPart2TrialId from getPart2Subjects to keep the rows to
    ''' Part 2 trials.
    ''' </summary>
    Private Sub getPart2TrialMarks()
        ' strSelCont is placed straight into the IN list. It must hold at least one admission
        ' number, or the statement cannot be parsed.
        Dim strMarkQry As String = " WHERE  USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue _
                                & " AND USACourseSubjectTrial.TermId=" & cbocoScholasticTerm.SelectedValue _
                                & " " _
                                & " AND USATrialMarkEntryDet.AdmissionNo IN(" & strSelCont & ") "

        ' If strPart2TrialId is empty, the trial condition is left out and only division, term and
        ' students limit the rows.
        If strPart2TrialId <> "" Then

            strMarkQry += " AND USACourseSubjectTrial.TrialId IN (" & strPart2TrialId & ") "

        End If

        ' Rows are grouped on every selected column, so each distinct mix of subject, student,
        ' trial and mark fields appears once. The LEFT JOIN keeps marks whose GradeId has no grade
        ' row; OverAllGrade is then null. The sort matches the subject order in getPart2Subjects.
        strQry = " SELECT DISTINCT USASubjectMaster.SubjectId,USASubjectMaster.SubjectName, " _
                & " USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " _
                & " USATrialMarkEntryDet.Mark,USATrialMarkEntryDet.MarkInPer, " _
                & " USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, " _
                & " USACourseSubjectTrial.TrialId, " _
                & " USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, " _
                & " USATermMaster.TermName, USACourseSubjectTrial.MaxMark, OverAllGrade.GradeName AS OverAllGrade,USACourseSubject.SlOrder" _
                & " FROM  (USATrialMaster INNER JOIN (((USATermMaster  INNER JOIN (USASubjectMaster " _
                & " INNER JOIN ((USATrialMarkEntry  " _
                & " INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId)  " _
                & " INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) " _
                & " ON  USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON (USATermMaster.TermId = USATrialMarkEntry.TermId) " _
                & " AND (USATermMaster.TermId = USACourseSubjectTrial.TermId))  INNER JOIN USATrialEntryBy ON " _
                & " USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId)  " _
                & " INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) " _
                & " ON  USATrialMaster.TrialId = USACourseSubjectTrial.TrialId)  " _
                & " LEFT JOIN USAGradeMaster OverAllGrade ON USATrialMarkEntryDet.GradeId = OverAllGrade.GradeId  " _
                & " " & strMarkQry & " " _
                & " GROUP BY USASubjectMaster.SubjectId,USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo," _
                & "USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, " _
                & " USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId," _
                & " USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, " _
                & " USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, USATermMaster.TermName," _
                & " USACourseSubjectTrial.MaxMark, OverAllGrade.GradeName,USACourseSubject.SlOrder ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName"

        dtPart2TrialMarks = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Loads the tools set up for each Part 2 trial of the selected course and co-scholastic term
    ''' into dtPart2Tools, with the ShowToolInReportCard flag, ordered by ToolOrder. Unlike
    ''' getPart3Tools, it builds no id list.
    ''' </summary>
    Private Sub getPart2Tools()
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, " _
               & " USATrialMaster.TrialName, USAToolMaster.ToolName, USACourseSubjectTrialTool.ShowToolInReportCard " _
                & " FROM USATrialMaster INNER JOIN (USAToolMaster INNER JOIN ((((USACoursePart INNER JOIN USACourseSubject " _
               & " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON " _
               & " USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
               & " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
               & " USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON " _
               & " USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) " _
               & " ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" _
               & " WHERE PartId=" & gcnstPart2Id & " AND CourseId=" & cboCourse.SelectedValue & " AND TermId=" & cbocoScholasticTerm.SelectedValue & " ORDER BY ToolOrder"

        dtPart2Tools = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Loads the per-student Part 2 grades into dtPart2ToolMarks: the overall trial grade plus any
    ''' tool grades. The overall grade uses an inner join, so a detail row whose GradeId matches no
    ''' grade is dropped. The tool side is outer-joined, so a detail row with no tool marks still
    ''' appears with null ToolId and ToolGrade. Rows are limited by part, term, division and
    ''' students, not by course or trial ids.
    ''' </summary>
    Private Sub getPart2ToolMarks()
        strQry = " SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TermId, USATrialMarkEntryDet.TrialEntryDetId, " _
            & "USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.SubjectId, USACourseSubjectTrial.TrialId, " _
            & " USAGradeMaster.GradeName AS OverAllGrade, USACourseSubjectTrialTool.ToolId, USAGradeMaster_1.GradeName AS ToolGrade " _
            & " FROM ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " _
            & " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" _
            & " INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = " _
            & " USATrialMarkEntry.CourseSubjectTrialId) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
            & " USACourseSubjectTrial.CourseSubjectAssessmentId) And (USACourseSubject.CourseSubjectId = " _
            & " USATrialMarkEntry.CourseSubjectId)) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = " _
            & " USATrialEntryBy.TrialEntryId) INNER JOIN ((USAGradeMaster INNER JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = " _
            & " USATrialMarkEntryDet.GradeId) LEFT JOIN (USACourseSubjectTrialTool RIGHT JOIN (USAToolMarkEntryDet  LEFT JOIN " _
            & "USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON " _
            & " USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON " _
            & " USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = " _
            & " USATrialMarkEntryDet.TrialEntryId WHERE (((USATrialMarkEntryDet.AdmissionNo) In (" & strSelCont & ")) AND ((USACourseSubjectTrial.TermId)= " _
            & cbocoScholasticTerm.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ")" _
            & " AND ((USACoursePart.PartId)=" & gcnstPart2Id & "));"
        dtPart2ToolMarks = getDataTable(strQry, conSchool, Nothing)

    End Sub

#End Region


#Region "Part 3 Data Functions"
    ''' <summary>
    ''' Same as getPart2Subjects but for gcnstPart3Id. DISTINCT over subject, trial and SlOrder
    ''' collapses repeated subject/trial rows before strPart3TrialId is built. Fills
    ''' dtPart3Subjects.
    ''' </summary>
    Private Sub getPart3Subjects()
        ' Reset so a new course or term starts a fresh list instead of extending the previous one.
        strPart3TrialId = ""
        strQry = " SELECT DISTINCT USASubjectMaster.SubjectName, USACourseSubject.SubjectId, USACourseSubjectTrial.TrialId,USACourseSubject.SlOrder " _
                & " FROM USASubjectMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN " _
                & " (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId " _
                & " = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId =" _
                & " USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON" _
                & " USASubjectMaster.SubjectId = USACourseSubject.SubjectId " _
                & " WHERE PartId=" & gcnstPart3Id & " AND CourseId=" & cboCourse.SelectedValue _
                & " AND TermId=" & cbocoScholasticTerm.SelectedValue & " ORDER BY  USACourseSubject.SlOrder,USASubjectMaster.SubjectName"
        dtPart3Subjects = getDataTable(strQry, conSchool, Nothing)

        If dtPart3Subjects.Rows.Count > 0 Then
            ' Builds the comma list the same way as Part 2. Example: TrialIds 3 and 9 give "3,9".
            ' An empty table leaves the list empty.
            For i As Integer = 0 To dtPart3Subjects.Rows.Count - 1
                If strPart3TrialId = "" Then
                    strPart3TrialId = dtPart3Subjects.Rows(i).Item("TrialId")
                Else
                    strPart3TrialId += "," & dtPart3Subjects.Rows(i).Item("TrialId")
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Part 3 counterpart of getPart2TrialMarks, filled into dtPart3TrialMarks. Call it after
    ''' getPart3Subjects, or strPart3TrialId may be empty or left from an earlier selection.
    ''' </summary>
    Private Sub getPart3TrialMarks()

        Dim strMarkQry As String = " WHERE  USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue _
                                 & " And USACourseSubjectTrial.TermId=" & cbocoScholasticTerm.SelectedValue _
                                 & " " _
                                 & " And USATrialMarkEntryDet.AdmissionNo In(" & strSelCont & ") "

        ' When no Part 3 trials were found, no trial filter is added, and the rows are not limited
        ' to Part 3.
        If strPart3TrialId <> "" Then

            strMarkQry += " And USACourseSubjectTrial.TrialId In (" & strPart3TrialId & ") "

        End If

        ' Same column list, grouping and ordering as the Part 2 trial-mark query, so code reading
        ' either table can rely on the same columns.
        strQry = " SELECT DISTINCT USASubjectMaster.SubjectId,USASubjectMaster.SubjectName, " _
                & " USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " _
                & " USATrialMarkEntryDet.Mark,USATrialMarkEntryDet.MarkInPer, " _
                & " USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, " _
                & " USACourseSubjectTrial.TrialId, " _
                & " USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, " _
                & " USATermMaster.TermName, USACourseSubjectTrial.MaxMark, OverAllGrade.GradeName AS OverAllGrade,USACourseSubject.SlOrder" _
                & " FROM  (USATrialMaster INNER JOIN (((USATermMaster  INNER JOIN (USASubjectMaster " _
                & " INNER JOIN ((USATrialMarkEntry  " _
                & " INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId)  " _
                & " INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) " _
                & " ON  USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON (USATermMaster.TermId = USATrialMarkEntry.TermId) " _
                & " AND (USATermMaster.TermId = USACourseSubjectTrial.TermId))  INNER JOIN USATrialEntryBy ON " _
                & " USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId)  " _
                & " INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) " _
                & " ON  USATrialMaster.TrialId = USACourseSubjectTrial.TrialId)  " _
                & " LEFT JOIN USAGradeMaster OverAllGrade ON USATrialMarkEntryDet.GradeId = OverAllGrade.GradeId  " _
                & " " & strMarkQry & " " _
                & " GROUP BY USASubjectMaster.SubjectId,USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo," _
                & "USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, " _
                & " USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId," _
                & " USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, " _
                & " USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, USATermMaster.TermName," _
                & " USACourseSubjectTrial.MaxMark, OverAllGrade.GradeName,USACourseSubject.SlOrder ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName"

        dtPart3TrialMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Loads the Part 3 tools for the selected course and co-scholastic term, ordered by ToolOrder,
    ''' into dtPart3Tools. It also rebuilds strPart3ToolId as a comma-separated ToolId list.
    ''' </summary>
    Private Sub getPart3Tools()
        ' Cleared before the query so tool ids from an earlier selection never remain in the list.
        strPart3ToolId = ""
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, " _
                & " USAToolMaster.ToolName, USACourseSubjectTrialTool.ShowToolInReportCard " _
                & " FROM USATrialMaster INNER JOIN (USAToolMaster INNER JOIN (USACoursePart INNER JOIN " _
                & " (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial " _
                & " INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " _
                & " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
                & " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = " _
                & " USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " _
                & " ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " _
                & " WHERE PartId=" & gcnstPart3Id & " AND CourseId=" & cboCourse.SelectedValue & " AND TermId=" & cbocoScholasticTerm.SelectedValue & " ORDER BY ToolOrder"
        dtPart3Tools = getDataTable(strQry, conSchool, Nothing)

        ' Example: tool rows with ToolId 2 and 5 give "2,5". No rows leave the list empty.
        If dtPart3Tools.Rows.Count > 0 Then
            For i As Integer = 0 To dtPart3Tools.Rows.Count - 1
                If strPart3ToolId = "" Then
                    strPart3ToolId = dtPart3Tools.Rows(i).Item("ToolId")
                Else
                    strPart3ToolId += "," & dtPart3Tools.Rows(i).Item("ToolId")
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Loads the Part 3 overall and tool grades into dtPart3ToolMarks. Unlike the Part 2 version,
    ''' every join is inner. A student's trial entry appears only when it has an overall grade and
    ''' at least one tool mark whose GradeId matches a grade row.
    ''' </summary>
    Private Sub getPart3ToolMarks()
        strQry = " SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId," _
                & " USAGradeMaster.GradeName AS OverAllGrade, USAGradeMaster_1.GradeName AS ToolGrade, USACoursePart.PartId " _
                & " FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN " _
                & " (((USAGradeMaster INNER JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId) " _
                & " INNER JOIN (((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = " _
                & " USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId =" _
                & " USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN (USAToolMarkEntryDet  INNER JOIN USAGradeMaster" _
                & " AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId)  ON" _
                & " USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON " _
                & " (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) And  (USATrialMarkEntryDet.TrialEntryDetId =" _
                & " USAToolMarkEntryDet.TrialEntryDetId))  INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId)" _
                & " ON  USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " _
                & " (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) And (USACourseSubject.CourseSubjectId = " _
                & " USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE" _
                & " USACourseSubjectTrial.TermId=" & cbocoScholasticTerm.SelectedValue & " AND DivisionId=" & cboDivision.SelectedValue & " " _
                & " AND AdmissionNo IN (" & strSelCont & ") AND PartId=" & gcnstPart3Id

        dtPart3ToolMarks = getDataTable(strQry, conSchool, Nothing)

    End Sub
#End Region

    ''' <summary>
    ''' Any exception raised by init is reported through errorTrap instead of stopping the form from
    ''' opening.
    ''' </summary>
    Private Sub frmPeriodicalAssessmentReportCard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The ActiveControl check makes the refills run only when the user changes the course on this
    ''' combo box. Index changes raised while the lists are being bound or set in code are ignored.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' Skips the refills when no course is selected. All lists that depend on the
                    ' course are then rebuilt in turn, ending with newTabulationUsedCourses.
                    If cboCourse.SelectedValue <> Nothing Then
                        fillDivision()
                        fillTerm()
                        fillPeriodicalAssessment()
                        fillco_Scholastic_Term()
                        fillSavedCo_Scholastic_Term()
                        newTabulationUsedCourses()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every division change, including ones made in code, because there is no
    ''' ActiveControl check. clearStdents runs each time.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            clearStdents()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same user-only guard as the course handler. A term change refreshes only the
    ''' periodical assessment list and the saved co-scholastic terms, not division or course data.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        fillPeriodicalAssessment()
                        fillSavedCo_Scholastic_Term()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Brings the selection panel forward and calls showStudents. Afterwards, gSelectStringId holds
    ''' the chosen admission numbers.
    ''' </summary>
    Private Sub btnSelStudents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelStudents.Click
        Try
            Cursor = Cursors.WaitCursor
            frmSelectPanel1.BringToFront()
            frmSelectPanel1.pnlSms.Visible = True
            showStudents()
            ' Students are reloaded only when the selection differs from strSelCont. Picking the
            ' same set again skips loadStudents, and the mark queries keep using the same IN list.
            If strSelCont <> gSelectStringId Then
                strSelCont = gSelectStringId
                loadStudents(strSelCont)
            End If
            Cursor = Cursors.Default

        Catch ex As Exception
            ' Puts the normal cursor back before reporting the error, so a failure does not leave
            ' the wait cursor showing.
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The four logo size and position boxes are enabled only while chkCBSELogo is checked, and
    ''' disabled again when it is cleared.
    ''' </summary>
    Private Sub chkCBSELogo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCBSELogo.CheckedChanged
        Try

            If chkCBSELogo.Checked = True Then
                txtCbseLogoHeight.Enabled = True
                txtCbseLogoLeft.Enabled = True
                txtCbseLogoTop.Enabled = True
                txtCbseLogoWidth.Enabled = True
            Else
                txtCbseLogoHeight.Enabled = False
                txtCbseLogoLeft.Enabled = False
                txtCbseLogoTop.Enabled = False
                txtCbseLogoWidth.Enabled = False
            End If

        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enables the four logo size and position boxes only while chkLogo is checked. This handler
    ''' has no error trap, unlike chkCBSELogo_CheckedChanged.
    ''' </summary>
    Private Sub chkLogo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogo.CheckedChanged
        If chkLogo.Checked = True Then
            txtLogoHeight.Enabled = True
            txtLogoWidth.Enabled = True
            txtLogoLeft.Enabled = True
            txtLogoTop.Enabled = True
        Else
            txtLogoHeight.Enabled = False
            txtLogoWidth.Enabled = False
            txtLogoLeft.Enabled = False
            txtLogoTop.Enabled = False
        End If
    End Sub


End Class
