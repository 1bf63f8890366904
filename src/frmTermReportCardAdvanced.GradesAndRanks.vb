' Loads the lookup tables a term report card needs from the school database into the form's shared
' fields: grade bands for the two course parts, term remarks, grade rows, chart figures, rank
' rows, subjects, attendance and assessment weightages. Each query is built from the form's
' current selections, and a combo box's Tag supplies the term ids placed inside IN (...). Helper
' functions then read those fields: getGrade reads the bands from getGradeTypeCholastic,
' getPercentileRank reads dtRank from getRank, and getPromotionalRemarks and getAssWiseMaxMark
' read confirmCourse9Or10 from getConfirmCourse. The filling routine must therefore run before the
' function that reads its result.
Imports System.Data.OleDb
Imports System.Math
Imports eSSOnline
Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the grade type of part one of the selected course for the selected terms, loads that
    ''' type's bands into dtGradeDetails_Scholastic and builds the legend text
    ''' gradeValue_Scholastic. Only the GradeTypeId of the first returned row is used, so any other
    ''' grade type found in later rows is ignored.
    ''' </summary>
    Private Sub getGradeTypeCholastic()
        ' Reset first so that bands from an earlier course do not remain when the query below
        ' finds no course part rows.
        dtGradeDetails_Scholastic = New DataTable
        'QUERY1-for getting grades
        strQry = "SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId  FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                  WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId IN(" & cboTerm.Tag & ")"
        dtGradeType_Scholastic = getDataTable(strQry, conSchool)
        ' With no matching rows the band table stays empty, and the legend below keeps just its
        ' label.
        If dtGradeType_Scholastic.Rows.Count > 0 Then

            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Scholastic.Rows(0)("GradeTypeId")

            dtGradeDetails_Scholastic = getDataTable(strQry, conSchool)
        End If


        gradeValue_Scholastic = "Scholastic :- "
        If dtGradeDetails_Scholastic.Rows.Count > 0 Then
            ' With bands A 90-100 and B 75-89 the legend becomes "Scholastic :- A : 90-100, B :
            ' 75-89". The band order is the order the query returns, since it has no ORDER BY.
            For i As Integer = 0 To dtGradeDetails_Scholastic.Rows.Count - 1
                gradeValue_Scholastic += dtGradeDetails_Scholastic.Rows(i)("GradeName") & " : " & dtGradeDetails_Scholastic.Rows(i)("MinPercentage") & "-" & dtGradeDetails_Scholastic.Rows(i)("MaxPercentage")
                ' The separator goes between entries, never after the last one.
                If i <> dtGradeDetails_Scholastic.Rows.Count - 1 Then
                    gradeValue_Scholastic += ", "
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Does the same as getGradeTypeCholastic for part two of the course. The legend shows each
    ''' grade with its GradePoint instead of a percentage range, and the grade remarks are gathered
    ''' into gradeRemarks_Co_Scholastic.
    ''' </summary>
    Private Sub getGradeType_Co_scholastic()
        dtGradeDetails_Co_Scholastic = New DataTable
        'QUERY1-for getting grades
        strQry = "SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                  WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & gcnstPart2Id & " AND USACourseSubjectTrial.TermId IN (" & cboTerm.Tag & ")"
        dtGradeType_Co_scholastic = getDataTable(strQry, conSchool)

        ' The grade type again comes from the first row only, and the band table stays empty when
        ' no rows are found.
        If dtGradeType_Co_scholastic.Rows.Count > 0 Then

            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName,USAGradeMaster.GradeRemarks ,USAGradeMaster.GradeTypeId,GradePoint 
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Co_scholastic.Rows(0)("GradeTypeId")
            dtGradeDetails_Co_Scholastic = getDataTable(strQry, conSchool)
        End If


        gradeValue_Co_Scholastic = "Co-Scholastic :-"
        If dtGradeDetails_Co_Scholastic.Rows.Count > 0 Then
            For i As Integer = 0 To dtGradeDetails_Co_Scholastic.Rows.Count - 1
                gradeValue_Co_Scholastic += dtGradeDetails_Co_Scholastic.Rows(i)("GradeName") & " : " & dtGradeDetails_Co_Scholastic.Rows(i)("GradePoint")
                If i <> dtGradeDetails_Co_Scholastic.Rows.Count - 1 Then
                    gradeValue_Co_Scholastic += ", "
                End If
            Next

            ' The remark text is cleared only inside this branch, so when no bands are found it
            ' keeps whatever value it held before.
            gradeRemarks_Co_Scholastic = ""
            For i As Integer = 0 To dtGradeDetails_Co_Scholastic.Rows.Count - 1
                If (Not dtGradeDetails_Co_Scholastic.Rows(i).IsNull("GradeRemarks")) Then
                    If (Not String.IsNullOrEmpty(dtGradeDetails_Co_Scholastic.Rows(i)("GradeRemarks").ToString)) Then
                        ' Rows with a null or empty remark are skipped, so the loop index cannot
                        ' tell which entry is last; the separator is added before every entry
                        ' after the first instead. Rows A "Excellent", B with no remark and C
                        ' "Fair" give "A : Excellent, C : Fair".
                        If gradeRemarks_Co_Scholastic <> "" Then
                            gradeRemarks_Co_Scholastic += ", "
                        End If
                        gradeRemarks_Co_Scholastic += dtGradeDetails_Co_Scholastic.Rows(i)("GradeName") & " : " & dtGradeDetails_Co_Scholastic.Rows(i)("GradeRemarks")
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the term-category remark entries for the admission numbers in strSelCont and the terms
    ''' in cboTermRemark.Tag, and joins them into termRemarks, one entry per line. Entries from
    ''' every listed student and term end up in the same string.
    ''' </summary>
    Private Sub getRemarks()

        strQry = "  SELECT * FROM USATrialRemarksEntry  WHERE AdmissionNo IN (" & strSelCont & ") And USATrialRemarksEntry.CategoryId= " & genumRemarksCategory.RmCatTerm & "  And USATrialRemarksEntry.TermId IN(" & cboTermRemark.Tag & ")"
        dtRemarks = getDataTable(strQry, conSchool)
        If dtRemarks.Rows.Count > 0 Then
            ' termRemarks is cleared only when rows are found; with no rows it keeps its earlier
            ' value.
            termRemarks = ""
            For i As Integer = 0 To dtRemarks.Rows.Count - 1
                If (Not dtRemarks.Rows(i).IsNull("TrialRemarks")) Then
                    If (Not String.IsNullOrEmpty(dtRemarks.Rows(i)("TrialRemarks").ToString)) Then
                        Dim ln As Integer = dtRemarks.Rows(i)("TrialRemarks").ToString.Length

                        ' A row with TermId 2 and remark "Good progress" adds "Term2 : Good
                        ' progress".
                        termRemarks += "Term" & dtRemarks.Rows(i)("TermId") & " : " & dtRemarks.Rows(i)("TrialRemarks")
                        ' A line break is added after every entry except the one from the final
                        ' row of the table.
                        If i <> dtRemarks.Rows.Count - 1 Then
                            termRemarks += "    " & vbCrLf
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Loads every grade of the grade type used by part one of the selected course. Because of
    ''' SELECT *, each row carries the columns of the course part, grade type and grade tables
    ''' together.
    ''' </summary>
    Private Sub getRemarksFromGrade()
        strQry = "SELECT * FROM ((USACoursePart 
                  INNER JOIN USAGradeTypeMaster on USACoursePart.GradeTypeId=USAGradeTypeMaster.GradeTypeId)
                  INNER JOIN USAGradeMaster ON USAGradeTypeMaster.GradeTypeId=USAGradeMaster.GradeTypeId)
                  WHERE CourseId=" & cboCourse.SelectedValue & " and PartId=" & gcnstPart1Id
        dtRemarksFromGrade = getDataTable(strQry, conSchool)
    End Sub

    ''' <summary>
    ''' Maps a percentage to a scholastic grade name using the bands loaded by
    ''' getGradeTypeCholastic, so that routine must have run first. The value is passed through
    ''' ourRound and the first band whose MinPercentage and MaxPercentage enclose it is taken, both
    ''' ends inclusive. For example, 83 with bands A 90-100 and B 75-89 returns "B".
    ''' </summary>
    Private Function getGrade(ByVal percentage As Decimal) As String
        Dim tmpGraceMarkPercentage As Decimal = Convert.ToDecimal(ourRound(percentage))
        ' The rounded Decimal is put into the filter text as its string form, and the filter is
        ' run on the in-memory table, not the database.
        Return dtGradeDetails_Scholastic.Select("MinPercentage<=" & tmpGraceMarkPercentage & " AND MaxPercentage>=" & tmpGraceMarkPercentage)(0)("GradeName")
    End Function

    ''' <summary>
    ''' Fills dtGraphValues with the highest and average TermMarkInPer per subject for students of
    ''' the selected division, for the terms in cboTermGraph.Tag. UNION ALL joins two parts. The
    ''' first takes the subject from the course subject itself, keeps rows with SubjectStatus 'N',
    ''' and counts missing marks as 0. The second takes the subject from each student's
    ''' USAStudentOptions row and averages only the marks that are present. For marks 80, missing
    ''' and 60, the first part gives 46.67 and the second gives 70.
    ''' </summary>
    Private Sub getGraphValues()
        ' Both parts also group by TermId, so one row is produced for each subject and term.
        ' HAVING filters the terms after the grouping.
        strQry = "SELECT USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName, 
                    MAX(TermMarkInPer) AS MaxMark,AVG(IIF(ISNULL(TermMarkInPer), 0, TermMarkInPer)) AS AvgMark
                    FROM ((((((USACourseFinalOverAll  
                    INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId )
                    INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )
                    LEFT JOIN USAStudentOptions ON USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId)   
                    INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId=USACourseSubject.CourseSubjectId )
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId  )
                    INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo) 
                    WHERE SubjectStatus ='N' AND DivisionID = " & cboDivision.SelectedValue & " 
                    GROUP BY USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId  
                    HAVING TermId IN ( " & cboTermGraph.Tag & " ) 
                    UNION ALL
                    SELECT CourseSubjectId,A.SubjectId,SubjectName,USASubjectMaster.ShortName,MaxMark,CDbl(IIF(AvgMark is null,0,AvgMark)) 
                    FROM ( 
                    SELECT  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,MAX(TermMarkInPer) AS MaxMark,AVG(TermMarkInPer) AS AvgMark  
                    FROM (((USACourseFinalOverAll  
                    LEFT JOIN USAStudentOptions ON  (USAStudentOptions.AdmissionNo = USACourseFinalOverAll.AdmissionNo)
                    AND  (USAStudentOptions.CourseSubjectId =  USACourseFinalOverAll.CourseSubjectId )) 
                    INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId ) 
                    INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId ) 
                    INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo 
                    WHERE Students.DivisionID = " & cboDivision.SelectedValue & " 
                    GROUP BY  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,TermId 
                    HAVING TermId IN ( " & cboTermGraph.Tag & " ) 
                    ) AS A   
                    INNER JOIN USASubjectMaster ON A.SubjectId = USASubjectMaster.SubjectId;"
        ' The columns are named by the first SELECT: CourseSubjectId, SubjectId, SubjectName,
        ' ShortName, MaxMark and AvgMark.
        dtGraphValues = getDataTable(strQry, conSchool)
    End Sub

    ''' <summary>
    ''' Loads the rank list rows of the selected course and terms into dtRank, each with the
    ''' student's division and term total, then sets studentCount to the number of rows being
    ''' ranked.
    ''' </summary>
    Private Sub getRank()

        Dim dtRank1 As New DataTable
        ' TotalMark, read by getPercentileRank, is the student's term total of the promotion subjects,
        ' the total the rank list was made from.
        Dim strQry1 As String = "SELECT USATermRankList.CourseId, USATermRankList.AdmissionNo, USATermRankList.TermId, USATermRankList.DivisionRank, USATermRankList.CourseRank, USATermRankList.DivisionPercRank, USATermRankList.CoursePercRank, Students.DivisionID, T.TotalMark
                  FROM (USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo)
                  LEFT JOIN (SELECT USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermId, Sum(USACourseFinalTerm.TermMark) AS TotalMark FROM USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId WHERE USACourseFinalOverAll.CourseSubjectId In (SELECT CourseSubjectId FROM USACourseSubjectAssessment WHERE ConsiderPromotion='Y') GROUP BY USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermId) AS T ON (USATermRankList.AdmissionNo = T.AdmissionNo AND USATermRankList.TermId = T.TermId)
                  WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND (USATermRankList.TermId) IN (" & cboTerm.Tag & "))"
        ' The LEFT JOIN keeps rank rows for which no marks exist, and their TotalMark is null.
        dtRank = getDataTable(strQry1, conSchool)



        ' Course-wise ranking counts every row, while the other option counts only the rows of the
        ' selected division. There is one row per student per term, so 30 students over two
        ' selected terms count as 60.
        If rdbCourseWiseRank.Checked Then
            studentCount = dtRank.Rows.Count
        Else
            Dim r() As DataRow = dtRank.Select("DivisionId=" & cboDivision.SelectedValue)
            studentCount = r.Length
        End If

    End Sub
    ''' <summary>
    ''' Returns the share of dtRank rows whose TotalMark is strictly below the student's own, as a
    ''' percentage of StudentsCount, passed through getTwoDecimals. It compares against every row of
    ''' dtRank and uses the first row found for the student. Tied totals are not counted as below.
    ''' For example, 12 lower rows out of 40 gives 30.
    ''' </summary>
    Private Function getPercentileRank(ByVal ADMISSION As Integer, StudentsCount As Integer)
        Dim dr() As DataRow = dtRank.Select("AdmissionNo=" & ADMISSION)
        ' VB's / operator divides as floating point, so 12 / 40 gives 0.3 rather than 0 before it
        ' is multiplied by 100.
        Dim perc As Decimal = dtRank.Select("TotalMark < " & dr(0)("TotalMark")).Count / StudentsCount * 100
        Return getTwoDecimals(perc)
    End Function

    ''' <summary>
    ''' Loads the distinct assessment and subject pairs of part one of the selected course that are
    ''' marked ReportCardSubject 'Y', with the ConsiderPromotion flag of each.
    ''' </summary>
    Private Sub getSubjectsAndAssessments()
        dtSubjectaAndAssessments = New DataTable

        strQry = " SELECT DISTINCT AssessmentId,USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId, SubjectName,ConsiderPromotion " &
                " FROM (((  USACourseSubjectAssessment INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" &
                " INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)" &
                " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)" &
                " WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y'"
        dtSubjectaAndAssessments = getDataTable(strQry, conSchool)

    End Sub
    ''' <summary>
    ''' Loads each student's attended days and attendance percentage, with the term's MaxDays, for
    ''' the selected division and the terms in cboAttendanceTerm.Tag. Master rows that carry a
    ''' TrialId are left out.
    ''' </summary>
    Private Sub getStudentAttendance()
        strQry = "SELECT USAAttendanceMaster.DivisionId, USAAttendanceMaster.MaxDays, USAAttendanceMaster.TermId, 
                  USAAttendanceDet.AdmissionNo, USAAttendanceDet.NoofDays, USAAttendanceDet.AttPercentage
                  FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId
                  WHERE (((USAAttendanceMaster.DivisionId)=" & cboDivision.SelectedValue & ") AND USAAttendanceMaster.TermId IN(" & cboAttendanceTerm.Tag & ") AND ((USAAttendanceMaster.TrialId) Is Null));"


        dtAttendance = getDataTable(strQry, conSchool)
    End Sub

    ''' <summary>
    ''' Returns a new table of the part-one grade bands, including GradeId, which the other getGrade
    ''' does not load. getPromotionalRemarks uses these ids to match a student's grade ids.
    ''' </summary>
    Private Function getGrade() As DataTable
        Dim dt As New DataTable
        Dim strQry As String = "SELECT USAGradeMaster.GradeId,GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage " &
                               "FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId " &
                               "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id
        dt = getDataTable(strQry, conSchool)
        Return dt
    End Function
    ''' <summary>
    ''' Sets confirmCourse9Or10 to True when the course's ConfirmCourse value equals gcnstCourseNine
    ''' or gcnstCourseTen. It is set to False otherwise, including when the course row is not found.
    ''' </summary>
    Private Sub getConfirmCourse()
        Dim dtCourse As New DataTable
        Dim dtGrade As New DataTable
        Dim strQry2 As String
        strQry2 = "SELECT ConfirmCourse FROM  Courses WHERE CourseID=" & cboCourse.SelectedValue
        dtCourse = getDataTable(strQry2)
        If dtCourse.Rows.Count > 0 Then
            If dtCourse.Rows(0).Item("ConfirmCourse") = gcnstCourseNine Or dtCourse.Rows(0).Item("ConfirmCourse") = gcnstCourseTen Then
                confirmCourse9Or10 = True
            Else
                confirmCourse9Or10 = False
            End If
        Else
            confirmCourse9Or10 = False
        End If

    End Sub

    ''' <summary>
    ''' Builds the promotion remark for one student. When chkShowPromotionGrade is checked, the
    ''' result depends on whether any promotion subject holds a grade from the failing list. When it
    ''' is unchecked, the result depends on the MinPercentage of the student's overall grade,
    ''' OverallGrandGrade. The wording depends on confirmCourse9Or10, so getConfirmCourse must run
    ''' first, and dtStudentMarkDetails must already hold the student's marks.
    ''' </summary>
    Private Function getPromotionalRemarks(admNo As String) As String
        Dim GrdRemark As String = ""
        Dim minPercentage As Integer = 0
        Dim drS() As DataRow = New DataRow() {}
        Dim drF() As DataRow = New DataRow() {}
        Dim dt As New DataTable
        dtGrade = getGrade()
        If dtGrade.Rows.Count > 0 Then
            ' Every grade below the minimum is matched by the filters below.
            drS = dtGrade.Select("MinPercentage<" & schoolMinPer)
        End If

        ' drF stays empty when the box is unchecked or no grade qualifies, and an empty drF leads
        ' to a qualified remark in the checked branches below.
        If drS.Length > 0 AndAlso chkShowPromotionGrade.Checked Then
            ' Grade rows with ids 5 and 7 give "5,7" for the IN list.
            Dim failGradeIds As String = String.Join(",", drS.Select(Function(g) g.Item("GradeId").ToString()).ToArray())
            If rdbPromotionGrade.Checked Then
                ' drF holds the subjects that count against promotion. A subject is included when
                ' its grade is below the school minimum, or when no grade is
                ' recorded for it at all.
                drF = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND (PromotionGradeId IN (" & failGradeIds & ") or PromotionGradeId IS NULL)")
            Else
                ' Same test as above, but against the term grade when rdbPromotionGrade is not
                ' selected.
                drF = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND (TermGradeId IN (" & failGradeIds & ") or TermGradeId IS NULL)")
            End If
        End If

        If OverallGrandGrade <> "" Then
            GrdRemark = OverallGrandGrade
        End If

        ' GrdRemark is used here as a grade name for the lookup before it is overwritten with the
        ' remark text. When no grade row matches, minPercentage stays 0.
        dt = getDataTable("SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & GrdRemark & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))", conSchool)


        If dt.Rows.Count > 0 Then
            minPercentage = dt.Rows(0)("MinPercentage")
        End If

        ' For example, overall grade "C" with MinPercentage 51 and schoolMinPer 33 gives
        ' "Qualified" in the unchecked branches. Courses 9 and 10 use the "Not Qualified for
        ' Promotion" wording, while others use "Needs Improvement".
        If confirmCourse9Or10 = True Then
            If chkShowPromotionGrade.Checked Then
                If drF.Length > 0 Then
                    GrdRemark = "   Not Qualified for Promotion to Higher Class"
                Else
                    GrdRemark = "   Qualified for Promotion to Higher Class"
                End If
            Else
                If minPercentage >= schoolMinPer Then
                    GrdRemark = "   Qualified for Promotion to Higher Class"
                Else
                    GrdRemark = "   Not Qualified for Promotion to Higher Class"
                End If
            End If
        Else
            If chkShowPromotionGrade.Checked Then
                If drF.Length > 0 Then
                    Dim dt1 As DataTable = drF.CopyToDataTable
                    GrdRemark = "   Needs Improvement"           'Normal remark if the student failed in any subject(Non promotion grade) or Passed in all subject but total mark is less than school minimum percentage.
                Else
                    GrdRemark = "   Qualified for Promotion to Higher Class"   'Pass with promotion grade.(Hence Passed in all subject with non promotion grade or failed in non promotion grade and scored promotion grade)
                End If
            Else
                If minPercentage >= schoolMinPer Then
                    GrdRemark = "   Qualified for Promotion to Higher Class"
                Else
                    GrdRemark = "   Needs Improvement"
                End If
            End If
        End If
        Return GrdRemark
    End Function

    ''' <summary>
    ''' Loads the weightage of each subject assessment with ConsiderPromotion 'N' in part one of the
    ''' selected course. Courses 9 and 10 are limited to the terms in cboTerm.Tag, and other courses
    ''' keep every term's settings. confirmCourse9Or10 must already be set.
    ''' </summary>
    Private Sub getAssWiseMaxMark()
        ' " and 1=1" leaves the WHERE clause unchanged, so strCond can be appended in every case.
        Dim strCond As String = " and 1=1"
        If confirmCourse9Or10 = True Then
            strCond = " And USACourseFinalSetting.TermId IN( " & cboTerm.Tag & ")"
        End If
        Dim strQry As String
        strQry = "SELECT DISTINCT USACourseSubjectAssessment.CourseSubjectId,Weightage,USAAssessmentMaster.AssessmentId,SubjectName,USAAssessmentMaster.AssessmentName,USACourseFinalSetting.TermId 
                  FROM (((((( USACourseSubjectAssessment
                  INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                  INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                  INNER JOIN USACourseSubjectTrial ON  USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                  INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                  INNER JOIN USAAssessmentMaster ON USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId)
				  INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId)
                  WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND ConsiderPromotion='N' AND PartId=" & gcnstPart1Id & strCond

        dtAssWiseMaxMark = getDataTable(strQry)
    End Sub

End Class
