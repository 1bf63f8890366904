' Loads the data a final report card needs into form-level fields. It reads the co-scholastic and
' scholastic grade scales, remarks, per-subject top and average percentages for each term's chart,
' term rank lists with class sizes, attendance, and the report-card subjects and assessments. It
' also fills the print and term combo boxes. Most loaders build SQL from cboCourse and cboDivision
' selections plus term and part constants, then store the result of getDataTable in shared fields
' read elsewhere. getConfirmCourse must run before fillTerm, and getGrade(percentage) needs
' dtGradeDetails_Scholastic to be filled already.
Imports System.Data.OleDb
Imports eSSOnline.Common
Imports eSSOnline.Reports
Imports System.Drawing.Bitmap

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Finds the grade type of course part gcnstPart2Id used by term-one trials. It loads that
    ''' type's grade bands and turns them into the co-scholastic legend string.
    ''' </summary>
    Private Sub getGradeType_Co_scholasticTerm1()
        ' Reset first, so when no grade type is found the later row count sees an empty table
        ' instead of bands left over from an earlier course.
        dtGradeDetails_Co_Scholastic = New DataTable

        ' DISTINCT can still return several rows, one per trial. Only the GradeTypeId of the first
        ' row returned is used below.
        strQry = " SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, " &
         "USACoursePart.PartId, USACourseSubjectTrial.TrialId " &
         " FROM ((USACoursePart INNER JOIN USACourseSubject " &
         "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)  " &
         "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
          "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId  " &
        "WHERE (((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue &
        ") AND ((USACoursePart.PartId)=" & gcnstPart2Id & "));"

        dtGradeType_Co_scholastic = getDataTable(strQry, conSchool)

        If dtGradeType_Co_scholastic.Rows.Count > 0 Then
            ' The query has no ORDER BY, so the legend lists grades in whatever order the database
            ' returns them.
            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId,GradePoint " & vbCrLf & _
                          "                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Co_scholastic.Rows(0).Item("GradeTypeId")
            dtGradeDetails_Co_Scholastic = getDataTable(strQry, conSchool)
        End If

        ' The legend is built by appending directly after the prefix with no space. For example,
        ' bands A1/10 and A2/9 give "Co-Scholastic :-A1 : 10, A2 : 9".
        gradeValue_Co_Scholastic = "Co-Scholastic :-"
        If dtGradeDetails_Co_Scholastic.Rows.Count > 0 Then
            For l = 0 To dtGradeDetails_Co_Scholastic.Rows.Count - 1 Step 1
                gradeValue_Co_Scholastic += dtGradeDetails_Co_Scholastic.Rows(l).Item("GradeName") & " : " & dtGradeDetails_Co_Scholastic.Rows(l).Item("GradePoint")
                ' The separator is added after every entry except the last, so the string never
                ' ends with a trailing comma.
                If l <> dtGradeDetails_Co_Scholastic.Rows.Count - 1 Then gradeValue_Co_Scholastic += ", "
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads remarks of category 4 for the students in strSelStudCont. That field is pasted inside
    ''' IN ( ), so it must already hold a comma-separated list of admission numbers.
    ''' </summary>
    Private Sub getRemarks()
        strQry = "  SELECT * FROM USATrialRemarksEntry " &
                    " WHERE AdmissionNo IN (" & strSelStudCont & ") And USATrialRemarksEntry.CategoryId= " & 4

        dtRemarks = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Builds per-subject MaxMark and AvgMark for term one in the selected division. The first
    ''' SELECT covers subjects with SubjectStatus 'N' and averages with null marks counted as 0. The
    ''' UNION branch covers subjects taken through USAStudentOptions. There AVG skips nulls, and a
    ''' fully null average becomes 0 afterwards. UNION also removes rows that come out identical
    ''' from both branches.
    ''' </summary>
    Private Sub getGraphValuesTerm1()
        strQry = "SELECT USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName," &
                "USASubjectMaster.ShortName,MAX(TermMarkInPer) AS MaxMark,  CDBL(AVG(IIF(TermMarkInPer is null,0,TermMarkInPer) )) AS AvgMark   " &
                "FROM (((((USACourseFinalOverAll   INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId ) " &
                "INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId ) LEFT JOIN USAStudentOptions " &
                "ON USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId   ) INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId=USACourseSubject.CourseSubjectId ) " &
                "INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId  ) INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo " &
                " WHERE SubjectStatus='N' AND DivisionID=" & cboDivision.SelectedValue & " " &
                " GROUP BY USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId  " &
                " HAVING TermId = " & gcnstTerm1Id & " " &
                " UNION select CourseSubjectId,A.SubjectId,SubjectName,USASubjectMaster.ShortName,MaxMark,CDbl(IIF(AvgMark is null,0,AvgMark)) from (" &
                " SELECT  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,MAX(TermMarkInPer) AS MaxMark,AVG(TermMarkInPer) AS AvgMark " &
                " FROM (((USACourseFinalOverAll " &
                " LEFT JOIN USAStudentOptions ON  (USAStudentOptions.AdmissionNo = USACourseFinalOverAll.AdmissionNo) AND " &
                " (USAStudentOptions.CourseSubjectId =  USACourseFinalOverAll.CourseSubjectId ))" &
                " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId )" &
                " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )" &
                " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo WHERE Students.DivisionID=" & cboDivision.SelectedValue & " " &
                " GROUP BY  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,TermId HAVING TermId =" & gcnstTerm1Id & " " &
                " )A " &
                " INNER JOIN USASubjectMaster ON A.SubjectId=USASubjectMaster.SubjectId;"
        dtGraphValuesTerm1 = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Same query as getGraphValuesTerm2's term-one counterpart except for gcnstTerm2Id. Any change
    ''' to one query has to be copied to the other, or the two charts will disagree.
    ''' </summary>
    Private Sub getGraphValuesTerm2()
        strQry = "SELECT USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName," &
               "USASubjectMaster.ShortName,MAX(TermMarkInPer) AS MaxMark,  CDBL(AVG(IIF(TermMarkInPer is null,0,TermMarkInPer) )) AS AvgMark   " &
               "FROM (((((USACourseFinalOverAll   INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId ) " &
               "INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId ) LEFT JOIN USAStudentOptions " &
               "ON USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId   ) INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId=USACourseSubject.CourseSubjectId ) " &
               "INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId  ) INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo " &
               " WHERE SubjectStatus='N' AND DivisionID=" & cboDivision.SelectedValue & " " &
                " GROUP BY USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId  " &
                " HAVING TermId = " & gcnstTerm2Id & " " &
                " UNION select CourseSubjectId,A.SubjectId,SubjectName,USASubjectMaster.ShortName,MaxMark,CDbl(IIF(AvgMark is null,0,AvgMark)) from (" &
                " SELECT  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,MAX(TermMarkInPer) AS MaxMark,AVG(TermMarkInPer) AS AvgMark " &
                " FROM (((USACourseFinalOverAll " &
                " LEFT JOIN USAStudentOptions ON  (USAStudentOptions.AdmissionNo = USACourseFinalOverAll.AdmissionNo) AND " &
                " (USAStudentOptions.CourseSubjectId =  USACourseFinalOverAll.CourseSubjectId ))" &
                " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId )" &
                " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )" &
                " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo WHERE Students.DivisionID=" & cboDivision.SelectedValue & " " &
                " GROUP BY  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,TermId HAVING TermId =" & gcnstTerm2Id & " " &
                " )A " &
                " INNER JOIN USASubjectMaster ON A.SubjectId=USASubjectMaster.SubjectId;"

        dtGraphValuesTerm2 = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Loads the term-one rank rows for the whole course, including each student's DivisionID. It
    ''' then sets studentCountTerm1 to either the course total or the count for the selected
    ''' division, depending on the rank option chosen.
    ''' </summary>
    Private Sub getRankTerm1()
        Dim dtRankTemp As New DataTable

        Dim strRankQry As String = "SELECT USATermRankList.CourseId, USATermRankList.AdmissionNo, USATermRankList.TermId, " &
          "USATermRankList.DivisionRank, USATermRankList.CourseRank, USATermRankList.DivisionPercRank, USATermRankList.CoursePercRank, Students.DivisionID" & vbCrLf &
          "                  FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo" & vbCrLf &
           "                  WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & gcnstTerm1Id & "));"

        dtRankTerm1 = getDataTable(strRankQry, conSchool)

        If rdbCourseWiseRank.Checked Then
            studentCountTerm1 = dtRankTerm1.Rows.Count
        Else
            ' The division filter runs in memory on the loaded table. For example, division 3
            ' becomes the filter "DivisionId=3".
            Dim dr() As DataRow = dtRankTerm1.Select("DivisionId=" & cboDivision.SelectedValue)
            studentCountTerm1 = dr.Length
        End If
    End Sub
    ''' <summary>
    ''' Mirror of getRankTerm1 for term two, filling dtRankTerm2 and studentCountTerm2.
    ''' </summary>
    Private Sub getRankTerm2()
        Dim dtRankTemp As New DataTable

        Dim strRankQry As String = "SELECT USATermRankList.CourseId, USATermRankList.AdmissionNo, USATermRankList.TermId, " &
          "USATermRankList.DivisionRank, USATermRankList.CourseRank, USATermRankList.DivisionPercRank, USATermRankList.CoursePercRank, Students.DivisionID" & vbCrLf &
          "                  FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo" & vbCrLf &
           "                  WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & gcnstTerm2Id & "));"

        dtRankTerm2 = getDataTable(strRankQry, conSchool)

        If rdbCourseWiseRank.Checked Then
            studentCountTerm2 = dtRankTerm2.Rows.Count
        Else
            Dim dr() As DataRow = dtRankTerm2.Select("DivisionId=" & cboDivision.SelectedValue)
            studentCountTerm2 = dr.Length
        End If

    End Sub
    ''' <summary>
    ''' Returns the share of StudentsCount whose TotalMark is strictly below this student's, as a
    ''' percentage. For example, 24 lower out of 30 gives 24 / 30 * 100 = 80. dtRank must have
    ''' AdmissionNo and TotalMark columns and a row for ADMISSION, or dr(0) throws. The return type
    ''' is undeclared, so the result is an Object.
    ''' </summary>
    Private Function getPercentileRank(ByVal ADMISSION As Integer, ByVal StudentsCount As Integer, ByVal dtRank As DataTable)
        Dim dr() As DataRow = dtRank.Select("AdmissionNo=" & ADMISSION)

        ' Strict "<" means tied students are not counted, so the top scorer among 30 students can
        ' reach at most 29 / 30 * 100, about 96.67.
        Dim count As Integer = (From A In dtRank.Select("TotalMark < " & dr(0).Item("TotalMark")) Select A).Count

        ' "/" on two Integers gives floating-point division. A StudentsCount of 0 therefore yields
        ' NaN or infinity rather than an exception.
        getPercentileRank = getTwoDecimals(count / StudentsCount * 100)
    End Function

    ''' <summary>
    ''' Loads attendance for both terms in one table. Callers must tell the terms apart by TermId.
    ''' The TrialId Is Null condition keeps only term-level records, not per-trial ones.
    ''' </summary>
    Private Sub getStudentAttendance()
        strQry = "SELECT USAAttendanceMaster.DivisionId, USAAttendanceMaster.MaxDays, USAAttendanceMaster.TermId, " & vbCrLf & _
                        "                  USAAttendanceDet.AdmissionNo, USAAttendanceDet.NoofDays, USAAttendanceDet.AttPercentage" & vbCrLf & _
                        "                  FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId" & vbCrLf & _
                        "                  WHERE (((USAAttendanceMaster.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAAttendanceMaster.TermId) in(" & gcnstTerm1Id & " , " & gcnstTerm2Id & ")) AND ((USAAttendanceMaster.TrialId) Is Null));"

        dtAttendance = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Maps a percentage to a scholastic grade name. It rounds with ourRound and then takes the
    ''' first band whose MinPercentage..MaxPercentage contains the rounded value. For example, a
    ''' rounded 79 against a 71–80 band returns that band's GradeName. A value outside every band
    ''' makes (0) throw.
    ''' </summary>
    Private Function getGrade(percentage As Decimal) As String
        Dim rounded As Decimal = ourRound(percentage)
        getGrade = dtGradeDetails_Scholastic.Select("MinPercentage<=" & rounded & " AND MaxPercentage>=" & rounded)(0).Item("GradeName")
    End Function
    ''' <summary>
    ''' Overload that queries the scholastic (gcnstPart1Id) grade bands for the selected course and
    ''' returns them as a new table.
    ''' </summary>
    Private Function getGrade() As DataTable
        Dim dtGrade As New DataTable
        getGrade = getDataTable("SELECT USAGradeMaster.GradeId,GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage " &
                    "FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId " &
                    "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id, conSchool)
    End Function
    ''' <summary>
    ''' The column check makes this run only once. Repeated calls leave exactly the three rows with
    ''' Id 1 "All", 2 "First" and 3 "Second".
    ''' </summary>
    Private Sub filldtPrint()
        If dtPrint.Columns.Count = 0 Then
            dtPrint.Columns.Add("Id")
            dtPrint.Columns.Add("Field")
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
    ''' Binds cboPrint to dtPrint, so filldtPrint must have run first for the list to show its three
    ''' choices.
    ''' </summary>
    Private Sub fillPrint()
        cboPrint.DataSource = dtPrint
        cboPrint.DisplayMember = "Field"
        cboPrint.ValueMember = "Id"
    End Sub
    ''' <summary>
    ''' Sets confirmCourse9Or10 to True only when the course's ConfirmCourse equals gcnstCourseNine
    ''' or gcnstCourseTen. A missing course row or any other value gives False.
    ''' </summary>
    Private Sub getConfirmCourse()
        Dim dtCourse As New DataTable
        Dim dtTerm As New DataTable

        Dim strCourseQry As String
        Dim strTermQry As String
        Dim conTemp As OleDbConnection = Nothing

        strCourseQry = "SELECT ConfirmCourse FROM  Courses WHERE CourseID=" & cboCourse.SelectedValue
        dtCourse = getDataTable(strCourseQry, conTemp)

        If dtCourse.Rows.Count > 0 Then
            ' Or evaluates both comparisons, and each one reads the field again, so a DBNull value
            ' reaches the comparison either way.
            If dtCourse.Rows(0).Item("ConfirmCourse") = gcnstCourseNine Or dtCourse.Rows(0).Item("ConfirmCourse") = gcnstCourseTen Then
                confirmCourse9Or10 = True
                Exit Sub
            Else
                confirmCourse9Or10 = False
                Exit Sub
            End If
        End If

        confirmCourse9Or10 = False
    End Sub
    ''' <summary>
    ''' Rebuilds cboTerm from the current course. Unbinding it first keeps the old term list from
    ''' staying while the new one loads.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        ' Only a course value other than -99999 can get a real term list. Every other path binds
        ' an empty list and disables the box.
        If cboCourse.SelectedValue <> -99999L Then
            If confirmCourse9Or10 Then
                ' The real list is built only when the course is confirmed as 9 or 10 and
                ' showSingleTermFor9And10 is set. It contains the distinct terms that have trials
                ' defined for this course, shown by TermName.
                If showSingleTermFor9And10 Then
                    ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName",
                                              "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                                              "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                                             "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                                             "ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool,
                                              False, False, True, False, False, "2", "Asc", "", Nothing)

                    cboTerm.Enabled = True
                Else
                    ' "WHERE 1=2" matches no rows. This binds an empty term list with the same
                    ' columns, so code reading cboTerm still finds TermId/TermName members.
                    ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                    cboTerm.Enabled = False
                End If


            Else
                ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboTerm.Enabled = False
            End If


        Else
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboTerm.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Loads one row per distinct assessment and course-subject pair in the scholastic part of the
    ''' selected course. Only subjects flagged ReportCardSubject 'Y' are included, and each row
    ''' carries ConsiderPromotion.
    ''' </summary>
    Private Sub getSubjectsAndAssessments()
        dtSubjectaAndAssessments = New DataTable
        strQry = " SELECT DISTINCT AssessmentId,USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId, SubjectName,ConsiderPromotion FROM ((USACourseSubjectAssessment " &
        "INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId) " &
        "INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId) " &
        "INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y'"
        dtSubjectaAndAssessments = getDataTable(strQry, conSchool)
    End Sub

End Class
