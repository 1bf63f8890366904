' Loads the data for a periodic-assessment report card into form-level DataTables, strings and
' totals. Each routine builds a query from the selected course, term and periodic assessment, and
' some also use the admission-number list in strSelCont. The query runs through getDataTable and
' the result goes into a shared field. The two mark queries set noData from their row count, so
' the value left behind belongs to whichever ran last. getGrade reads dtGradeDetails, so
' getGradeType must run first. getPeriodicalAssessments and getGradeType_Co_scholastic also turn
' their rows into running totals, an id list and a grade legend string.
Imports eSSOnline.Common
Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches one row per student, subject and assessment detail mark, with the student's final
    ''' totals, percentages and grades repeated on every detail row of that subject. Every grade
    ''' lookup except USAGradeMaster_4 is a LEFT JOIN, so a missing or unmatched grade id gives a
    ''' null grade name instead of dropping the mark row. USAGradeMaster_4 is the per-detail grade
    ''' and is also left-joined.
    ''' </summary>
    Private Sub getStudMarkDetails()

        ' The Assessment column joins name and maximum mark, so an assessment named Test with
        ' MaxMark 20 reads "Test(20)". Rows are sorted by subject and then assessment, which keeps
        ' each subject's assessments together for the report.
        strQry = "SELECT USAPeriodicAssessmentFinalMark.AdmissionNo, USAPeriodicAssessmentFinal.CourseSubjectId,  " +
                    "USAPeriodicAssessmentFinal.PeriodicAssessmentId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName,  " +
                    "USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentName & '(' & USAPeriodicAssessmentFinalMarkDet.MaxMark & ')' AS Assessment, " +
                    "USAPeriodicAssessmentFinalMarkDet.Mark, USAPeriodicAssessmentFinalMarkDet.MarkInPer, USAPeriodicAssessmentFinalMark.TotalMark,  " +
                    "USAPeriodicAssessmentFinalMark.TotalMarkInPer, USAPeriodicAssessmentFinalMark.TotalMaxMark, USAPeriodicAssessmentFinalMark.PTMark,  " +
                    "USAPeriodicAssessmentFinalMark.PTMarkInPer, USAPeriodicAssessmentFinalMark.PTMaxMark, USAPeriodicAssessmentFinalMark.InternalMark,  " +
                    "USAPeriodicAssessmentFinalMark.InternalMarkInPer, USAPeriodicAssessmentFinalMark.InternalMaxMark, USAGradeMaster.GradeName AS PTGrade,  " +
                    "USAGradeMaster_1.GradeName AS Internal_Grade, USAGradeMaster_2.GradeName AS PT_Internal_Grade, USAGradeMaster_3.GradeName AS SeperateGrade, " +
                    "USAGradeMaster_4.GradeName AS Grade,  USAGradeMaster_5.GradeName as TotalGrade " +
                    "FROM ((USASubjectMaster INNER JOIN ((USACourseSubject  " +
                    "INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId)  " +
                    "INNER JOIN ((((USAPeriodicAssessmentFinalMark  " +
                    "LEFT JOIN USAGradeMaster ON USAPeriodicAssessmentFinalMark.PTGradeId = USAGradeMaster.GradeId)  " +
                    "LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAPeriodicAssessmentFinalMark.InternalGradeId = USAGradeMaster_1.GradeId)  " +
                    "LEFT JOIN USAGradeMaster AS USAGradeMaster_2 ON USAPeriodicAssessmentFinalMark.PTInternalGradeId = USAGradeMaster_2.GradeId)  " +
                    "LEFT JOIN USAGradeMaster AS USAGradeMaster_3 ON USAPeriodicAssessmentFinalMark.SeparateGradeId = USAGradeMaster_3.GradeId)  " +
                    "ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId)  " +
                    "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (USAAssessmentMaster  " +
                    "INNER JOIN (USAPeriodicAssessmentFinalMarkDet LEFT JOIN USAGradeMaster AS USAGradeMaster_4  " +
                    "ON USAPeriodicAssessmentFinalMarkDet.GradeId = USAGradeMaster_4.GradeId)  " +
                    "ON USAAssessmentMaster.AssessmentId = USAPeriodicAssessmentFinalMarkDet.AssessmentId)  " +
                    "ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId)  " +
                    "LEFT JOIN USAGradeMaster AS USAGradeMaster_5 ON USAPeriodicAssessmentFinalMark.TotalGradeId = USAGradeMaster_5.GradeId " +
                    "WHERE (((USAPeriodicAssessmentFinalMark.AdmissionNo) In (" + strSelCont + ")) " +
                    "And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & cboPeriodicalAssessment.SelectedValue &
                    ") " +
                    " AND ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & "))" +
                    " ORDER BY USASubjectMaster.SubjectId, USAAssessmentMaster.AssessmentId"

        ' The whole result replaces dtStudentMarkDetails, and nothing from an earlier selection is
        ' kept.
        dtStudentMarkDetails = getDataTable(strQry, conSchool, Nothing)
        ' noData is shared with getStudMark_P_andN_S, so a caller that runs both sees the result
        ' of the later call only.
        If dtStudentMarkDetails.Rows.Count > 0 Then
            noData = False
        Else
            noData = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the same key columns as getStudMarkDetails but without the per-detail and total
    ''' marks. The grade lookups here are INNER JOINs, so a mark row whose PT, internal or
    ''' PT-internal grade id has no match in USAGradeMaster is left out entirely.
    ''' </summary>
    Private Sub getStudMark_P_andN_S()

        strQry = " Select USAPeriodicAssessmentFinalMark.AdmissionNo, USAPeriodicAssessmentFinal.CourseSubjectId, " +
                    " USAPeriodicAssessmentFinal.PeriodicAssessmentId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, " +
                    " USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentName & '(' & USAPeriodicAssessmentFinalMarkDet.MaxMark & ')' AS Assessment, " +
                    " USAPeriodicAssessmentFinalMark.PTMark, USAPeriodicAssessmentFinalMark.PTMarkInPer, USAPeriodicAssessmentFinalMark.PTMaxMark, " +
                    " USAPeriodicAssessmentFinalMark.InternalMark, USAPeriodicAssessmentFinalMark.InternalMarkInPer, " +
                    " USAPeriodicAssessmentFinalMark.InternalMaxMark, USAGradeMaster.GradeName As PT_Grade, " +
                    " USAGradeMaster_1.GradeName AS Internal_Grade, USAGradeMaster_2.GradeName AS PT_Internal_Grade " +
                    " FROM ((USASubjectMaster INNER JOIN ((USACourseSubject " +
                    " INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) " +
                    " INNER JOIN (USAGradeMaster INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAGradeMaster AS USAGradeMaster_1 " +
                    " ON USAPeriodicAssessmentFinalMark.InternalGradeId = USAGradeMaster_1.GradeId) ON USAGradeMaster.GradeId = USAPeriodicAssessmentFinalMark.  PTGradeId) " +
                    "ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USASubjectMaster.SubjectId = " +
                    " USACourseSubject.SubjectId) INNER JOIN (USAAssessmentMaster INNER JOIN USAPeriodicAssessmentFinalMarkDet ON " +
                    "  USAAssessmentMaster.AssessmentId = USAPeriodicAssessmentFinalMarkDet.AssessmentId) ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = " +
                    " USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USAGradeMaster AS USAGradeMaster_2 ON " +
                    " USAPeriodicAssessmentFinalMark.PTInternalGradeId = USAGradeMaster_2.GradeId " +
                    " WHERE (((USAPeriodicAssessmentFinalMark.AdmissionNo) In (" + strSelCont + ")) " +
                    " And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & cboPeriodicalAssessment.SelectedValue &
                    ") And ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ")) " +
                    " ORDER BY USASubjectMaster.SubjectId, USAAssessmentMaster.AssessmentId;"

        ' As in getStudMarkDetails, the table is replaced and noData follows its row count.
        dtStudentMark_Pand_N_S = getDataTable(strQry, conSchool, Nothing)
        If dtStudentMark_Pand_N_S.Rows.Count > 0 Then
            noData = False
        Else
            noData = True
        End If
    End Sub

    ''' <summary>
    ''' Lists the assessments set up for the selected course, term and periodic assessment in their
    ''' configured order. It then sums their converted scores into three totals and records their
    ''' ids as a comma list.
    ''' </summary>
    Private Sub getPeriodicalAssessments()

        ' The totals are built with += in the loop below, so they must start at zero here, or a
        ' second run would add onto the previous selection.
        PTOrNBorSE_Total_Mark = 0
        PTandNBorSE_Total_Mark = 0
        PPTandMAorPForSE_Total_Mark = 0

        ' The Assessment label pairs the short name with the converted score, for example a short
        ' name X with ConvertScore 20 reads "X (20)". The course filter is applied to both
        ' USACoursePart and USACoursePeriodicAssessment, so only rows where both belong to the
        ' selected course are kept.
        strQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentOrder, 
                      USAAssessmentMaster.AssessmentShort & ' (' & USACoursePeriodicAssessmentDet.ConvertScore & ')' AS Assessment, 
                      USACoursePart.CourseId, USAAssessmentMaster.AssessmentShort, USACoursePeriodicAssessmentDet.ConvertScore, 
                      USACourseSubjectAssessment.AssessmentId, USACoursePeriodicAssessment.PeriodicAssessmentId, 
                      USACoursePeriodicAssessment.TermId
                        FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                        INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON 
                        USAAssessmentMaster.AssessmentId= USACourseSubjectAssessment.AssessmentId) 
                        INNER JOIN USACoursePeriodicAssessment ON USAAssessmentMaster.AssessmentId = USACoursePeriodicAssessment.AssessmentId)
                        ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                        INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                        WHERE (((USACoursePeriodicAssessment.TermId)=" & cboTerm.SelectedValue & ") AND 
                        ((USACoursePeriodicAssessment.PeriodicAssessmentId)=" & cboPeriodicalAssessment.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") 
                        AND ((USACoursePeriodicAssessment.CourseId)=" & cboCourse.SelectedValue & "))
                        ORDER BY USACourseSubjectAssessment.AssessmentOrder;"

        ' Unlike the other queries here, this one passes Nothing in place of conSchool.
        dtAssessment = getDataTable(strQry, Nothing, Nothing)

        strAssessmentId = ""
        ' Every row adds to the first total, and only listed assessment ids add to the other two.
        ' With rows scoring 10, 5 and 5 where only the second matches gcnstNoteBookSubmissionId,
        ' the totals are 20, 5 and 0. An id equal to gcnstSubjectEnrichmentActivityId adds to all
        ' three.
        For i As Integer = 0 To dtAssessment.Rows.Count - 1
            PTOrNBorSE_Total_Mark += dtAssessment.Rows(i)("ConvertScore")
            If dtAssessment.Rows(i)("AssessmentId") = gcnstNoteBookSubmissionId Or dtAssessment.Rows(i)("AssessmentId") = gcnstSubjectEnrichmentActivityId Then
                PTandNBorSE_Total_Mark += dtAssessment.Rows(i)("ConvertScore")
            End If
            If dtAssessment.Rows(i)("AssessmentId") = gcnstMultipleAssessmentId Or dtAssessment.Rows(i)("AssessmentId") = gcnstSubjectEnrichmentActivityId Or dtAssessment.Rows(i)("AssessmentId") = gcnstPortfolioId Then
                PPTandMAorPForSE_Total_Mark += dtAssessment.Rows(i)("ConvertScore")
            End If
            ' Builds the id list without a leading comma, so ids 3, 7 and 9 give "3,7,9". With no
            ' rows the string stays empty and all three totals stay zero.
            If strAssessmentId = "" Then
                strAssessmentId = dtAssessment.Rows(i)("AssessmentId")
            Else
                strAssessmentId += "," & dtAssessment.Rows(i)("AssessmentId")
            End If
        Next

    End Sub
    ''' <summary>
    ''' Lists the report-card subjects (ReportCardSubject 'Y') in part gcnstPart1Id of the course
    ''' that have an assessment in the selected periodic assessment and term. ConsiderPromotion is
    ''' grouped and sorted first, descending, so those subjects lead before SlOrder and name. A
    ''' subject with more than one ConsiderPromotion value appears once per value.
    ''' </summary>
    Private Sub getSubjects()

        strQry = " SELECT DISTINCT USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder,USASubjectMaster.SubjectId,USACourseSubjectAssessment.ConsiderPromotion " &
                 " FROM USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                 " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                 " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " &
                 " WHERE USACoursePart.CourseId = " & cboCourse.SelectedValue & " And USACoursePart.PartId = " & gcnstPart1Id & " And USACourseSubject.ReportCardSubject ='Y' " &
                 " And USACourseSubjectAssessment.AssessmentId IN( " &
                 " (SELECT DISTINCT AssessmentId FROM USACoursePeriodicAssessment " &
                 " WHERE PeriodicAssessmentId =" & cboPeriodicalAssessment.SelectedValue & " And CourseId = " & cboCourse.SelectedValue & "  And TermId =" & cboTerm.SelectedValue & ") ) " &
                 " GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder,USASubjectMaster.SubjectId,USACourseSubjectAssessment.ConsiderPromotion " &
                 " ORDER BY USACourseSubjectAssessment.ConsiderPromotion DESC,USACourseSubject.SlOrder,USASubjectMaster.SubjectName"

        ' The result replaces dtSubjects and is not checked for emptiness here.
        dtSubjects = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Gets each selected student's optional subject choices in the course. The subject name comes
    ''' from the SubjectId stored on USAStudentOptions, not from the course subject's own subject.
    ''' </summary>
    Private Sub getStudOptionSubject()

        strQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                  WHERE  USACoursePart.CourseId= " & cboCourse.SelectedValue & " AND USAStudentOptions.AdmissionNo IN (" & strSelCont & ")"

        dtStudentOptionDetails = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Finds the grade type used by part gcnstPart1Id of the course in the selected term, reached
    ''' through the trial rows, and then loads that type's percentage bands for getGrade.
    ''' </summary>
    Private Sub getGradeType()

        strQry = "SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId " +
                  " FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                  WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue

        dtGradeType = getDataTable(strQry, conSchool, Nothing)
        ' Only the first row's GradeTypeId is used. If there are no rows, dtGradeDetails is not
        ' reassigned and keeps whatever it held before.
        If dtGradeType.Rows.Count > 0 Then
            ' Each band has a minimum and maximum percentage, and getGrade picks the band that
            ' contains a rounded value.
            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType.Rows(0)("GradeTypeId")
            dtGradeDetails = getDataTable(strQry, conSchool, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Loads remarks for the selected students in category 2 for the selected periodic assessment.
    ''' There is no term filter, so a remark's term is not checked.
    ''' </summary>
    Private Sub getRemarks()

        strQry = "  SELECT * FROM USATrialRemarksEntry  WHERE AdmissionNo IN (" + strSelCont + ") And USATrialRemarksEntry.CategoryId= " & 2 & "  And USATrialRemarksEntry.PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue
        dtRemarks = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Computes, per subject, the highest and average TotalMarkInPer across the course for the
    ''' selected periodic assessment and term, for the graph. The first half covers rows with
    ''' SubjectStatus 'N' and takes the subject from the course subject. The second half covers
    ''' optional subjects matched through USAStudentOptions on both admission number and course
    ''' subject. UNION ALL keeps both sets, and neither half is limited to the students in
    ''' strSelCont.
    ''' </summary>
    Private Sub getGraphDetails()

        strQry = " SELECT USAPeriodicAssessmentFinal.CourseSubjectId,USACourseSubject.SubjectId, 
                   USASubjectMaster.SubjectName ,USASubjectMaster.ShortName,MAX(TotalMarkInPer) AS MaxMark,AVG(TotalMarkInPer) AS AvgMark 
                   FROM (((USAPeriodicAssessmentFinal  
                   INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId=USAPeriodicAssessmentFinalMark.PAFinalId )
                   INNER JOIN USACourseSubject ON USAPeriodicAssessmentFinal.CourseSubjectId=USACourseSubject.CourseSubjectId )
                   INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId )
                   INNER JOIN Students ON USAPeriodicAssessmentFinalMark.AdmissionNo=Students.AdmissionNo 
                   WHERE SubjectStatus='N' AND CourseID=" & cboCourse.SelectedValue &
                  " AND PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue &
                  " AND TermId =" & cboTerm.SelectedValue &
                 "
                   GROUP BY USAPeriodicAssessmentFinal.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId                       
                   UNION ALL
                   SELECT  USAPeriodicAssessmentFinal.CourseSubjectId,USAStudentOptions.SubjectId,SubjectName,USASubjectMaster.ShortName, 
                   MAX(TotalMarkInPer) AS MaxMark,AVG(TotalMarkInPer) AS AvgMark 
                   FROM (((USAPeriodicAssessmentFinal 
                   INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId=USAPeriodicAssessmentFinalMark.PAFinalId )
                   INNER JOIN USAStudentOptions ON  USAPeriodicAssessmentFinalMark.AdmissionNo =USAStudentOptions.AdmissionNo AND USAPeriodicAssessmentFinal.CourseSubjectId      =USAStudentOptions.CourseSubjectId )
                   INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId=USASubjectMaster.SubjectId  )
                   INNER JOIN Students ON USAPeriodicAssessmentFinalMark.AdmissionNo=Students.AdmissionNo 
                   WHERE CourseID= " & cboCourse.SelectedValue &
                  " AND PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue &
                  " AND TermId =" & cboTerm.SelectedValue &
                 "
                   GROUP BY  USAPeriodicAssessmentFinal.CourseSubjectId,USAStudentOptions.SubjectId,SubjectName,USASubjectMaster.ShortName,TermId "

        ' The graph rows replace dtGraphValues. Because TermId is both filtered and grouped, each
        ' half gives at most one row per course subject and subject.
        dtGraphValues = getDataTable(strQry, conSchool, Nothing)

    End Sub

    ''' <summary>
    ''' Maps a percentage to a grade name using the bands loaded by getGradeType. The value is first
    ''' passed through ourRound, and the band whose minimum is at most and whose maximum is at least
    ''' that value is chosen. For example, a rounded 79 falls in a band with MinPercentage 71 and
    ''' MaxPercentage 80. If bands overlap, the first match wins. If none match, Select returns an
    ''' empty array and indexing it throws.
    ''' </summary>
    Private Function getGrade(percentage As Decimal) As String
        Dim filterString As String
        Dim percentageTemp As Decimal

        percentageTemp = ourRound(percentage)
        filterString = "MinPercentage<=" & percentageTemp & " AND MaxPercentage>=" & percentageTemp
        Return dtGradeDetails.Select(filterString)(0)("GradeName")
    End Function

    ''' <summary>
    ''' Does the grade-type lookup for part gcnstPart2Id, then formats that type's grades and grade
    ''' points as one legend string.
    ''' </summary>
    Private Sub getGradeType_Co_scholastic()

        ' A fresh empty table is set up first, so when no grade type is found the Rows.Count check
        ' below sees zero rows and the legend keeps only its prefix.
        dtGradeDetails_Co_Scholastic = New DataTable

        strQry = " SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId " &
                 " FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                 " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" &
                 " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " &
                 " WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart2Id & "));"

        dtGradeType_Co_scholastic = getDataTable(strQry, conSchool, Nothing)

        ' As in getGradeType, only the first row's GradeTypeId is used. GradePoint is fetched here
        ' because the legend prints it.
        If dtGradeType_Co_scholastic.Rows.Count > 0 Then
            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId,GradePoint 
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Co_scholastic.Rows(0)("GradeTypeId")
            dtGradeDetails_Co_Scholastic = getDataTable(strQry, conSchool, Nothing)
        End If
        ' The prefix is reset on each call, so repeated calls do not stack legends.
        gradeValue_Co_Scholastic = "Co-Scholastic :-"

        If dtGradeDetails_Co_Scholastic.Rows.Count > 0 Then
            For i As Integer = 0 To dtGradeDetails_Co_Scholastic.Rows.Count - 1
                ' Each grade is written as name and point. Grades A with point 3 and B with point
                ' 2 give "Co-Scholastic :-A : 3, B : 2", in the order the rows were returned.
                gradeValue_Co_Scholastic += dtGradeDetails_Co_Scholastic.Rows(i)("GradeName") & " : " & dtGradeDetails_Co_Scholastic.Rows(i)("GradePoint")
                ' The separator is only added between entries, so the string never ends with a
                ' trailing comma.
                If Not i = dtGradeDetails_Co_Scholastic.Rows.Count - 1 Then
                    gradeValue_Co_Scholastic += ", "
                End If
            Next
        End If
    End Sub


End Class
