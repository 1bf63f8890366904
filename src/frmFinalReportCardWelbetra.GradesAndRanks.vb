' Loads the lookup data for a final report card and keeps it in form-level tables and strings:
' grade scales, remarks, per-subject maximum and average marks for two terms, term rank lists,
' attendance, and the subjects shown on the card. Each query is built from the selected course or
' division combo values and the term and part constants, then run through getDataTable on
' conSchool. getGrade(Decimal) can only run after dtGradeDetails_Scholastic is loaded, and
' getPercentileRank needs a rank table with AdmissionNo and TotalMark columns. filldtPrint must
' run before fillPrint so the print combo has rows to bind.
Option Explicit On
Option Infer Off

Imports System.Data.OleDb
Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the grade type used by part-2 subjects that have Term 1 trials in the selected course,
    ''' loads that grade scale, and builds a one-line legend from it.
    ''' </summary>
    Private Sub getGradeType_Co_scholasticTerm1()
        ' Reset here so that when no grade type is found, the count check below sees an empty
        ' table and the legend keeps only its prefix.
        dtGradeDetails_Co_Scholastic = New DataTable

        strQry = " SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId  " & _
                 "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                 " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " & _
                 " WHERE (((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart2Id & "));"
        dtGradeType_Co_scholastic = getDataTable(strQry, conSchool, Nothing)

        If dtGradeType_Co_scholastic.Rows.Count > 0 Then

            ' Only the first row's GradeTypeId is used; DISTINCT can return several rows if the
            ' part's subjects span more than one trial.
            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId,GradePoint " & vbCrLf & _
                      "                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Co_scholastic.Rows(0).Item("GradeTypeId")
            dtGradeDetails_Co_Scholastic = getDataTable(strQry, conSchool, Nothing)
        End If

        ' Example: scale rows A/4 and B/3 give "Co-Scholastic :-A : 4, B : 3".
        gradeValue_Co_Scholastic = "Co-Scholastic :-"

        If dtGradeDetails_Co_Scholastic.Rows.Count > 0 Then
            For intR As Integer = 0 To dtGradeDetails_Co_Scholastic.Rows.Count - 1
                gradeValue_Co_Scholastic += dtGradeDetails_Co_Scholastic.Rows(intR).Item("GradeName") & " : " & dtGradeDetails_Co_Scholastic.Rows(intR).Item("GradePoint")
                ' Adds the separator after every entry except the last, so the legend has no
                ' trailing comma.
                If intR <> dtGradeDetails_Co_Scholastic.Rows.Count - 1 Then
                    gradeValue_Co_Scholastic += ", "
                End If
            Next
        End If
    End Sub

    Private Sub getRemarks()
        ' The category is fixed at 4, and strSelStudCont must already hold a comma-separated list
        ' of admission numbers for the IN clause.
        strQry = "  SELECT * FROM USATrialRemarksEntry  WHERE AdmissionNo IN (" & strSelStudCont & ") And USATrialRemarksEntry.CategoryId= " & 4
        dtRemarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    Private Sub getGraphValuesTerm1()

        ' Union of two groupings. The first covers regular subjects (SubjectStatus 'N') through
        ' USACourseSubject and counts null marks as 0 in the average. The second takes the subject
        ' from each student's USAStudentOptions row, averages only non-null marks, then turns a
        ' null average into 0. TermId is in GROUP BY, so the HAVING filter works as a row filter.
        ' UNION also drops rows that come out identical in both halves.
        strQry = "SELECT USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,MAX(TermMarkInPer) AS MaxMark, " & _
                " CDBL(AVG(IIF(TermMarkInPer is null,0,TermMarkInPer) )) AS AvgMark  " & _
                " FROM (((((USACourseFinalOverAll  " & _
                " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId )" & _
                " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )" & _
                " LEFT JOIN USAStudentOptions ON USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId   )" & _
                " INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId=USACourseSubject.CourseSubjectId )" & _
                " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId  )" & _
                " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo " & _
                " WHERE SubjectStatus='N' AND DivisionID=" & cboDivision.SelectedValue & " " & _
                " GROUP BY USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId  " & _
                " HAVING TermId = " & gcnstTerm1Id & " " & _
                " UNION select CourseSubjectId,A.SubjectId,SubjectName,USASubjectMaster.ShortName,MaxMark,CDbl(IIF(AvgMark is null,0,AvgMark)) from (" & _
                " SELECT  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,MAX(TermMarkInPer) AS MaxMark,AVG(TermMarkInPer) AS AvgMark " & _
                " FROM (((USACourseFinalOverAll " & _
                " LEFT JOIN USAStudentOptions ON  (USAStudentOptions.AdmissionNo = USACourseFinalOverAll.AdmissionNo) AND  (USAStudentOptions.CourseSubjectId =  USACourseFinalOverAll.CourseSubjectId ))" & _
                " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId )" & _
                " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )" & _
                " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo WHERE Students.DivisionID=" & cboDivision.SelectedValue & " " & _
                " GROUP BY  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,TermId HAVING TermId =" & gcnstTerm1Id & " " & _
                " )A " & _
                " INNER JOIN USASubjectMaster ON A.SubjectId=USASubjectMaster.SubjectId;"

        ' Columns come out as CourseSubjectId, SubjectId, SubjectName, ShortName, MaxMark,
        ' AvgMark, with the names taken from the first SELECT.
        dtGraphValuesTerm1 = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Same query as the Term 1 version, but with the Term 2 id in both HAVING clauses.
    ''' </summary>
    Private Sub getGraphValuesTerm2()

        strQry = "SELECT USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,MAX(TermMarkInPer) AS MaxMark, " & _
                " CDBL(AVG(IIF(TermMarkInPer is null,0,TermMarkInPer) )) AS AvgMark  " & _
                " FROM (((((USACourseFinalOverAll  " & _
                " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId )" & _
                " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )" & _
                " LEFT JOIN USAStudentOptions ON USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId   )" & _
                " INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId=USACourseSubject.CourseSubjectId )" & _
                " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId  )" & _
                " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo " & _
                " WHERE SubjectStatus='N' AND DivisionID=" & cboDivision.SelectedValue & " " & _
                " GROUP BY USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId  " & _
                " HAVING TermId = " & gcnstTerm2Id & " " & _
                " UNION select CourseSubjectId,A.SubjectId,SubjectName,USASubjectMaster.ShortName,MaxMark,CDbl(IIF(AvgMark is null,0,AvgMark)) from (" & _
                " SELECT  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,MAX(TermMarkInPer) AS MaxMark,AVG(TermMarkInPer) AS AvgMark " & _
                " FROM (((USACourseFinalOverAll " & _
                " LEFT JOIN USAStudentOptions ON  (USAStudentOptions.AdmissionNo = USACourseFinalOverAll.AdmissionNo) AND  (USAStudentOptions.CourseSubjectId =  USACourseFinalOverAll.CourseSubjectId ))" & _
                " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId )" & _
                " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )" & _
                " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo WHERE Students.DivisionID=" & cboDivision.SelectedValue & " " & _
                " GROUP BY  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,TermId HAVING TermId =" & gcnstTerm2Id & " " & _
                " )A " & _
                " INNER JOIN USASubjectMaster ON A.SubjectId=USASubjectMaster.SubjectId;"

        dtGraphValuesTerm2 = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Loads the Term 1 rank rows for every division of the selected course, then sets the student
    ''' count for the whole course or for the selected division only, depending on the rank radio
    ''' button.
    ''' </summary>
    Private Sub getRankTerm1()
        Dim dt As New DataTable
        Dim strQry As String = "SELECT USATermRankList.CourseId, USATermRankList.AdmissionNo, USATermRankList.TermId, USATermRankList.DivisionRank, USATermRankList.CourseRank, USATermRankList.DivisionPercRank, USATermRankList.CoursePercRank, Students.DivisionID" & vbCrLf & _
                  "                  FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo" & vbCrLf & _
            "                  WHERE (((USATermRankList.CourseId)=" & Me.cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & gcnstTerm1Id & "));"
        dtRankTerm1 = getDataTable(strQry, conSchool, Nothing)
        If rdbCourseWiseRank.Checked = True Then
            studentCountTerm1 = dtRankTerm1.Rows.Count
        Else
            ' DataTable.Select filters the rows already in memory by the joined DivisionID column,
            ' so no second query is needed.
            Dim drRank1() As DataRow = dtRankTerm1.Select("DivisionId=" & Me.cboDivision.SelectedValue)
            studentCountTerm1 = drRank1.Length
        End If

    End Sub

    ''' <summary>
    ''' Term 2 counterpart of getRankTerm1, filling dtRankTerm2 and studentCountTerm2.
    ''' </summary>
    Private Sub getRankTerm2()
        Dim dt As New DataTable
        Dim strQry As String = "SELECT USATermRankList.CourseId, USATermRankList.AdmissionNo, USATermRankList.TermId, USATermRankList.DivisionRank, USATermRankList.CourseRank, USATermRankList.DivisionPercRank, USATermRankList.CoursePercRank, Students.DivisionID" & vbCrLf & _
                  "                  FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo" & vbCrLf & _
            "                  WHERE (((USATermRankList.CourseId)=" & Me.cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & gcnstTerm2Id & "));"
        dtRankTerm2 = getDataTable(strQry, conSchool, Nothing)
        If rdbCourseWiseRank.Checked = True Then
            studentCountTerm2 = dtRankTerm2.Rows.Count
        Else
            Dim drRank2() As DataRow = dtRankTerm2.Select("DivisionId=" & Me.cboDivision.SelectedValue)
            studentCountTerm2 = drRank2.Length
        End If

    End Sub

    ''' <summary>
    ''' Percentile is the share of students whose TotalMark is strictly lower than this student's.
    ''' Example: 30 of 40 below gives 75. Tied students get the same value. The admission number
    ''' must exist in dtRank, or dr(0) fails. The return type is undeclared, so the Decimal is
    ''' returned as Object.
    ''' </summary>
    Private Function getPercentileRank(ADMISSION As Integer, StudentsCount As Integer, dtRank As DataTable)
        Dim dr() As DataRow = dtRank.Select("AdmissionNo=" & ADMISSION)
        Dim ranklst As Integer = (dtRank.Select("TotalMark < " & dr(0).Item("TotalMark"))).Count
        ' VB's "/" divides as Double. A StudentsCount of 0 gives Infinity or NaN, and converting
        ' that to Decimal throws an OverflowException.
        Dim PercentRank As Decimal = (ranklst / StudentsCount) * 100
        PercentRank = getTwoDecimals(PercentRank)
        Return PercentRank
    End Function

    ''' <summary>
    ''' Holds both terms' attendance for the selected division in one table, with rows told apart by
    ''' TermId. Only records with no TrialId are included.
    ''' </summary>
    Private Sub getStudentAttendance()

        strQry = "SELECT USAAttendanceMaster.DivisionId, USAAttendanceMaster.MaxDays, USAAttendanceMaster.TermId, " & vbCrLf & _
        "                  USAAttendanceDet.AdmissionNo, USAAttendanceDet.NoofDays, USAAttendanceDet.AttPercentage" & vbCrLf & _
        "                  FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId" & vbCrLf & _
        "                  WHERE (((USAAttendanceMaster.DivisionId)=" & Me.cboDivision.SelectedValue & ") AND ((USAAttendanceMaster.TermId) in(" & gcnstTerm1Id & " , " & gcnstTerm2Id & ")) AND ((USAAttendanceMaster.TrialId) Is Null));"
        dtAttendance = getDataTable(strQry, conSchool, Nothing)

    End Sub

    ''' <summary>
    ''' Rounds the percentage with ourRound, then returns the name of the first grade band whose
    ''' MinPercentage to MaxPercentage range contains the rounded mark. Example: a mark of 85 with a
    ''' band from 81 to 90 returns that band's name.
    ''' </summary>
    Private Function getGrade(percentage As Decimal) As String

        Dim strGrade As String
        Dim Mark As Decimal
        Mark = ourRound(percentage)
        ' Both bounds are inclusive. If no band contains the mark, drReport is empty and reading
        ' drReport(0) throws.
        Dim drReport() As DataRow = dtGradeDetails_Scholastic.Select("MinPercentage<=" & Mark & " AND MaxPercentage>=" & Mark)
        strGrade = drReport(0).Item("GradeName")

        Return strGrade

    End Function

    ''' <summary>
    ''' This overload returns the part-1 grade scale for the selected course as a new table instead
    ''' of storing it in a form field.
    ''' </summary>
    Private Function getGrade() As DataTable
        Dim dt As New DataTable

        Dim strQry = "SELECT USAGradeMaster.GradeId,GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id
        dt = getDataTable(strQry, conSchool, Nothing)
        Return dt
    End Function

    ''' <summary>
    ''' Builds the print-choice table only once. The column check makes later calls do nothing, so
    ''' the three rows are never added twice.
    ''' </summary>
    Private Sub filldtPrint()
        If dtPrint.Columns.Count = 0 Then
            dtPrint.Columns.Add("Id")
            dtPrint.Columns.Add("Field")

            ' Ids 1, 2 and 3 map to All, First and Second, which are the values cboPrint reports
            ' through ValueMember.
            dtPrint.Rows.Add()
            dtPrint.Rows(0).Item("Id") = 1
            dtPrint.Rows(0).Item("Field") = "All"

            dtPrint.Rows.Add()
            dtPrint.Rows(1).Item("Id") = 2
            dtPrint.Rows(1).Item("Field") = "First"

            dtPrint.Rows.Add()
            dtPrint.Rows(2).Item("Id") = 3
            dtPrint.Rows(2).Item("Field") = "Second"
        End If
    End Sub

    ''' <summary>
    ''' Binds the combo to dtPrint, showing Field and returning Id as SelectedValue.
    ''' </summary>
    Private Sub fillPrint()
        cboPrint.DataSource = dtPrint
        cboPrint.DisplayMember = "Field"
        cboPrint.ValueMember = "Id"
    End Sub

    ''' <summary>
    ''' Sets confirmCourse9Or10 to True only when the course's ConfirmCourse equals either course
    ''' constant. If the course has no row, it is False.
    ''' </summary>
    Private Sub getConfirmCourse()

        Dim Conn As OleDbConnection = Nothing

        Dim dtTable As New DataTable
        Dim dt As New DataTable
        Dim strQry As String = "SELECT ConfirmCourse FROM  Courses WHERE CourseID=" & Me.cboCourse.SelectedValue

        dtTable = getDataTable(strQry, Conn, Nothing)

        If dtTable.Rows.Count > 0 Then

            ' Or does not short-circuit, so both comparisons are always evaluated.
            If dtTable.Rows(0).Item("ConfirmCourse") = gcnstCourseNine Or dtTable.Rows(0).Item("ConfirmCourse") = gcnstCourseTen Then
                confirmCourse9Or10 = True
            Else
                confirmCourse9Or10 = False
            End If
        Else
            confirmCourse9Or10 = False
        End If

    End Sub

    ''' <summary>
    ''' Clears the old binding first so the term list is rebuilt from scratch for the current
    ''' course.
    ''' </summary>
    Private Sub fillTerm()
        Me.cboTerm.DataSource = Nothing
        ' -99999 marks "no course selected".
        If cboCourse.SelectedValue <> -99999L Then

            ' Lists only the terms that have trials defined for the selected course's subjects.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Me.cboTerm.Enabled = True
        Else
            ' The WHERE 1=2 query returns no rows, so the combo stays bound with the same columns
            ' but is empty.
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Me.cboTerm.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the distinct assessment and subject pairs for part-1 subjects flagged for the report
    ''' card, along with each subject's ConsiderPromotion flag.
    ''' </summary>
    Private Sub getSubjectsAndAssessments()
        ' Reset here so the field never keeps rows from a previously selected course while the new
        ' query runs.
        dtSubjectaAndAssessments = New DataTable

        strQry = " SELECT DISTINCT AssessmentId,USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId, SubjectName,ConsiderPromotion FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId) INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId) INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y'"
        dtSubjectaAndAssessments = getDataTable(strQry, conSchool, Nothing)
    End Sub
End Class
