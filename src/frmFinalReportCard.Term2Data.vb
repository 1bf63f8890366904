' Assembles the term-two data table for the final report card by wrapping several SQL subqueries
' around one skeleton query. It also loads the final-setting detail tables for terms one and two,
' and provides Excel interop helpers that write formatted cells and set print layout.
' fillDtDataTerm2 reads the course and division combo boxes, the global part and term constants
' and the admission-number list strSelStudCont, and leaves its result in dtTerm2. The setting
' loaders share the strQry field. strSelStudCont is pasted into every IN(...) clause, so it must
' hold at least one admission number before fillDtDataTerm2 runs.
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces one row per selected student, subject, assessment and trial for term two, with that
    ''' row's raw trial mark, converted assessment mark, term total, grade and setting caption
    ''' attached. Every enrichment is a LEFT JOIN, so a row that has no marks yet still appears,
    ''' with NULL in those columns.
    ''' </summary>
    Private Sub fillDtDataTerm2()
        Dim strCondQry As String
        Dim strCondCourseSubject As String
        ' Two filters are built in parallel from the same values. strCondQry names columns of the
        ' AllStudents alias for the outer query, while strCondCourseSubject names base tables for
        ' use inside subqueries, where that alias does not exist.
        strCondQry = "AllStudents.PartId = " & gcnstPart1Id & " And AllStudents.CourseId = " & cboCourse.SelectedValue
        strCondCourseSubject = "USACoursePart.PartId = " & gcnstPart1Id & " And Divisions.CourseID = " & cboCourse.SelectedValue

        ' The skeleton query joins Students to Courses by course only, so it returns students of
        ' every division of the course. This outer DivisionID test is what limits the student rows
        ' to the chosen division, while the inner Divisions test only limits the Divisions rows.
        strCondQry = strCondQry & " And AllStudents.DivisionID = " & cboDivision.SelectedValue
        strCondCourseSubject = strCondCourseSubject & " And Divisions.DivisionID = " & cboDivision.SelectedValue

        ' The inner filter tests the trial's TermId, so only trials defined for term two enter the
        ' skeleton.
        strCondQry = strCondQry & " And AllStudents.TermId = " & gcnstTerm2Id
        strCondCourseSubject = strCondCourseSubject & " And USACourseSubjectTrial.TermId = " & gcnstTerm2Id

        Dim strMainCourseSub As String, strMainTMEntry As String, strMainCourseFinalEntry As String
        Dim strMainCheckFinalDone As String, strMainFinalSetDetails As String
        Dim strMainQry As String, strRdlcCondQry As String, strMainTermTotQry As String

        Dim strAbsChar As String
        strAbsChar = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        ' The absent marker is embedded below as a SQL string literal, so each single quote is
        ' doubled; a marker written O'A becomes O''A and still parses.
        strAbsChar = Replace(strAbsChar, "'", "''")
        ' Skeleton query. The inner joins to USACourseFinalSetting and USACourseFinalSettingDet
        ' keep only trials listed in a final setting for their assessment, so trials of an
        ' assessment with no final setting drop out entirely. GROUP BY over every selected column,
        ' with no aggregates, works as DISTINCT and collapses duplicate rows from join fan-out,
        ' for example when an assessment has more than one final setting naming the same trial.
        strMainCourseSub = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, " & _
                 "USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, " & _
                 "USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, " & _
                 "USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, " & _
                 "USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, " & _
                 "Students.DivisionID, USACoursePart.PartId, USACourseSubject.SlOrder, USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf & _
                 "FROM ((USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN ((((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON (USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId) AND (USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId)" & vbCrLf & _
                 "WHERE " & strCondCourseSubject & " AND Students.AdmissionNo IN(" & strSelStudCont & ")" & vbCrLf & _
                 "GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, " & _
                 "USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, " & _
                 "USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, " & _
                 "USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, " & _
                 "USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, " & _
                 "Students.DivisionID, USACoursePart.PartId, USACourseSubject.SlOrder, USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder"

        ' Raw trial marks per student, as text. NULL attendance gives '', and attendance 'A' gives
        ' the absent marker whatever the mark. Empty attendance gives '', and any other attendance
        ' gives the mark passed through CDbl then CStr, so a present student with 12.5 shows
        ' '12.5'. The main query matches these rows on subject, trial, term and student.
        strMainTMEntry = "SELECT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, " & _
                 "USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, " & _
                 "            IIF(USATrialMarkEntryDet.Attendance is null,'', IIF(USATrialMarkEntryDet.Attendance ='A','" & strAbsChar & "', " & _
                 " IIF(USATrialMarkEntryDet.Attendance ='','',  CStr(Cdbl(USATrialMarkEntryDet.Mark))))) AS Mark" & vbCrLf & _
                 "FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " & _
                 "WHERE USATrialMarkEntryDet.AdmissionNo IN(" & strSelStudCont & ")"

        ' Converted assessment marks per term, subject, assessment and student. A stored mark of 0
        ' comes out as '', so a zero is displayed exactly like a blank. The RIGHT JOIN to
        ' USAGradeMaster keeps term rows that have no grade.
        strMainCourseFinalEntry = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalAssessment.AssessmentId, USACourseFinalOverAll.AdmissionNo, " & vbCrLf & _
             "        	iif(USACourseFinalAssessment.Mark=0,'',USACourseFinalAssessment.Mark) as Mark,USACourseFinalAssessment.Attendance" & vbCrLf & _
             "FROM (USACourseFinalOverAll INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId" & vbCrLf & _
             "WHERE USACourseFinalOverAll.AdmissionNo IN(" & strSelStudCont & ")"

        ' Counts final rows for the chosen students per subject and term. Divisions is joined on
        ' course alone, so every division of a course receives the same count. A course with no
        ' division row yields a NULL DivisionID, which cannot match the main query's division
        ' test. The main query turns a missing match into ConvertStat 0.
        strMainCheckFinalDone = "SELECT USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID, " & vbCrLf & _
              "Count(USACourseFinalOverAll.AdmissionNo) AS CountFinal" & vbCrLf & _
              "FROM ((USACoursePart LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" & vbCrLf & _
              "WHERE USACourseFinalOverAll.AdmissionNo IN(" & strSelStudCont & ")" & vbCrLf & _
              "GROUP BY USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID"

        ' Caption describing how an assessment's trials combine, taken from the first test that
        ' matches. AvgBestSum 'A', 'B' or 'S' gives Average, Best or Sum. Otherwise a nonzero
        ' AvgBestCount such as 2 gives 'Avg of Best 2', then a nonzero SumBestCount gives 'Sum of
        ' Best n', and otherwise any setting row gives 'Convert To'. The LEFT JOIN keeps
        ' assessments with no setting; their caption is NULL.
        strMainFinalSetDetails = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, " & vbCrLf & _
              "		IIf([AvgBestSum]='A','Average'," & vbCrLf & _
              "		IIf([AvgBestSum]='B','Best'," & vbCrLf & _
              "		IIf([AvgBestSum]='S','Sum'," & vbCrLf & _
              "		IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount]," & vbCrLf & _
              "		IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount]," & vbCrLf & _
              "		IIf(USACourseFinalSetting.CourseSubjectAssessmentId IS NOT NULL ,'Convert To',NULL)))))) AS Convertto_caption," & vbCrLf & _
              "		USACourseSubjectAssessment.Weightage" & vbCrLf & _
              "FROM (((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment LEFT JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) " & vbCrLf & _
              "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf & _
              "Where " & strCondCourseSubject

        ' This subquery has no WHERE clause, so it covers every student and subject. GROUP BY
        ' keeps one row per subject, so a subject where any term row lacks a TermMark returns
        ' 'eee', and otherwise ''. The GROUP BY in the main query includes
        ' rdlcCondition, which has a single value per subject.
        strRdlcCondQry = "SELECT USACourseFinalOverAll.CourseSubjectId, MAX(IIF( USACourseFinalTerm.TermMark Is null,'eee' , '')) AS rdlcCondition " & _
                            " FROM(USACourseFinalOverAll INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) " & _
                            "INNER JOIN  USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId " & _
                            "GROUP BY USACourseFinalOverAll.CourseSubjectId "

        ' Term total, percentage and grade per student, subject and term. It has no WHERE clause;
        ' only the join to AllStudents on those three keys narrows it. The RIGHT JOIN keeps totals
        ' that have no grade.
        strMainTermTotQry = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMarkInPer, USAGradeMaster.GradeName" & vbCrLf & _
                                "From USACourseFinalOverAll INNER Join (USAGradeMaster RIGHT Join USACourseFinalTerm On USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId "

        ' The nested parentheses around the joins are required by Access (Jet/ACE) SQL whenever a
        ' FROM clause holds more than one join. Numeric columns are turned into text with CSTR
        ' while NULL stays NULL, so blanks, the absent marker and numbers can share the same
        ' report columns. GROUP BY across all output columns removes duplicate rows where a LEFT
        ' JOIN matched several identical rows.
        strMainQry = "SELECT AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, " & vbCrLf & _
                  "AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName," & vbCrLf & _
                  "AllStudents.SubjectName, AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder, " & vbCrLf & _
                  "AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId," & vbCrLf & _
                  "AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId" & vbCrLf & _
                  ",IIF(ISNULL(AllStudents.MaxMark),NULL, CSTR(AllStudents.MaxMark)) as MaxMark" & vbCrLf & _
                  ",IIF(ISNULL(TMEntry.Mark),NULL, CSTR(TMEntry.Mark))  As Mark " & vbCrLf & _
                  ",IIF(ISNULL(CourseFinal.Mark),NULL, CSTR(CourseFinal.Mark))  As Convertto" & vbCrLf & _
                  ",IIF(ISNULL(TermTotalQry.TermMark),NULL, CSTR(TermTotalQry.TermMark)) AS Total" & vbCrLf & _
                  ",IIF(ISNULL(TermTotalQry.TermMarkInPer),NULL, CSTR(TermTotalQry.TermMarkInPer)) AS TotalPer " & vbCrLf & _
                  ",CourseFinal.Attendance" & vbCrLf & _
                  ",TermTotalQry.GradeName" & vbCrLf & _
                  ",IIf(FinalDone.CountFinal Is Null,0,FinalDone.CountFinal) AS ConvertStat" & vbCrLf & _
                  ",FinalSetCaption.Convertto_caption" & vbCrLf & _
                  ",IIf(IsNull(FinalSetCaption.weightage),Null,CStr(FinalSetCaption.weightage)) AS weightage" & vbCrLf & _
                  ",FinalDone.CountFinal, CondQry.rdlcCondition" & vbCrLf & _
                  "FROM ((((( (" & strMainCourseSub & ") As AllStudents " & vbCrLf & _
                  "LEFT JOIN (" & strMainTMEntry & ") As  TMEntry ON (AllStudents.CourseSubjectId = TMEntry.CourseSubjectId) " & vbCrLf & _
                  "AND (AllStudents.CourseSubjectTrialId = TMEntry.CourseSubjectTrialId) AND (AllStudents.TermId = TMEntry.TermId) " & vbCrLf & _
                  "AND (AllStudents.AdmissionNo = TMEntry.AdmissionNo)) " & vbCrLf & _
                  "LEFT JOIN (" & strMainCourseFinalEntry & ") " & vbCrLf & _
                  "As  CourseFinal ON (AllStudents.TermId = CourseFinal.TermId) AND " & vbCrLf & _
                  "(AllStudents.AdmissionNo = CourseFinal.AdmissionNo) AND (AllStudents.AssessmentId = CourseFinal.AssessmentId)" & vbCrLf & _
                  "AND (AllStudents.CourseSubjectId = CourseFinal.CourseSubjectId)) " & vbCrLf & _
                  "LEFT JOIN (" & strMainCheckFinalDone & ") As  " & vbCrLf & _
                  "FinalDone ON (AllStudents.CourseSubjectId = FinalDone.CourseSubjectId) AND (AllStudents.TermId = FinalDone.TermId) AND (AllStudents.CourseID = FinalDone.CourseId) " & vbCrLf & _
                  "AND (AllStudents.DivisionID = FinalDone.DivisionID)) " & vbCrLf & _
                  "LEFT JOIN (" & strMainFinalSetDetails & ") As  FinalSetCaption ON (AllStudents.TermId = FinalSetCaption.TermId) AND (AllStudents.CourseSubjectAssessmentId = FinalSetCaption.CourseSubjectAssessmentId))" & vbCrLf & _
                  "LEFT JOIN (" & strRdlcCondQry & ") AS CondQry ON AllStudents.CourseSubjectId = CondQry.CourseSubjectId )" & vbCrLf & _
                  "LEFT JOIN (" & strMainTermTotQry & ") AS TermTotalQry  ON (AllStudents.AdmissionNo = TermTotalQry.AdmissionNo) AND (AllStudents.CourseSubjectId = TermTotalQry.CourseSubjectId) AND (AllStudents.TermId = TermTotalQry.TermId)" & vbCrLf & _
                  "Where " & strCondQry & " AND AllStudents.AdmissionNo IN(" & strSelStudCont & ")" & vbCrLf & _
                  "GROUP BY AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId, AllStudents.MaxMark, TMEntry.Mark, CourseFinal.Mark, TermTotalQry.TermMark, TermTotalQry.TermMarkInPer, TermTotalQry.GradeName, FinalSetCaption.Convertto_caption, FinalDone.CountFinal,FinalSetCaption.weightage,AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder,CondQry.rdlcCondition,CourseFinal.Attendance" & vbCrLf & _
                  "ORDER BY AllStudents.ClassNo, AllStudents.Name, AllStudents.SlOrder, AllStudents.AssessmentOrder, AllStudents.TrialOrder "

        ' Runs on conSchool, unlike the setting loaders below. Rows arrive grouped per student,
        ' ordered by class number then name, and within a student by subject, assessment and trial
        ' display order.
        dtTerm2 = getDataTable(strMainQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Loads every final-setting trial for term one and the selected course, restricted to
    ''' assessments whose AssessmentType is 'I'. Each row carries the same caption rule as the
    ''' term-two subquery, plus the trial's MaxMark and the ConsiderPromotion flag. It is not
    ''' limited by division, part or student.
    ''' </summary>
    Private Sub getFinalSettingDetailsTerm1()

        ' DISTINCT removes duplicates from the join. Ordering by subject name, assessment order
        ' and trial id lists each subject's trials together, in assessment order.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseFinalSetting.TermId, USATrialMaster.TrialName, USACourseFinalSettingDet.TrialId, USACourseSubjectAssessment.AssessmentId, " & _
                  "USAAssessmentMaster.AssessmentName, USACoursePart.CourseId, USASubjectMaster.SubjectName, USACourseSubjectAssessment.ConsiderPromotion,USACourseSubjectAssessment.AssessmentOrder," & _
                  "IIf([AvgBestSum]='A','Average',IIf([AvgBestSum]='B','Best',IIf([AvgBestSum]='S','Sum'," & _
                  "IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount]," & _
                  "IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount]," & _
                  "IIf(USACourseFinalSetting.CourseSubjectAssessmentId Is Not Null,'Convert To',Null)))))) AS Convertto_caption, " & _
                  "USACourseSubjectAssessment.Weightage, USACourseFinalSettingDet.TrialId, USACourseSubjectTrial.MaxMark" & vbCrLf & _
                  "FROM (USATrialMaster INNER JOIN (USASubjectMaster " & _
                  "INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                  "INNER JOIN (((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " & _
                  "INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) " & _
                  "INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) " & _
                  "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId) " & _
                  "INNER JOIN USACourseSubjectTrial ON (USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)" & vbCrLf & _
                  "WHERE (((USACourseFinalSetting.TermId)=" & gcnstTerm1Id & ") AND ((USACoursePart.CourseId)=" & _
                  cboCourse.SelectedValue & ") AND ((USAAssessmentMaster.AssessmentType)='I'))" & vbCrLf & _
                  "ORDER BY USASubjectMaster.SubjectName,USACourseSubjectAssessment.AssessmentOrder, USACourseFinalSettingDet.TrialId;"


        ' Writes the shared strQry field and stores the result in dtFinalSettingDetTerm1; the
        ' connection argument here is Nothing.
        dtFinalSettingDetTerm1 = getDataTable(strQry, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Same query as the term-one loader except that the TermId filter uses gcnstTerm2Id and the
    ''' result goes to dtFinalSettingDetTerm2.
    ''' </summary>
    Private Sub getFinalSettingDetailsTerm2()

        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseFinalSetting.TermId, USATrialMaster.TrialName, USACourseFinalSettingDet.TrialId, USACourseSubjectAssessment.AssessmentId, " & _
                  "USAAssessmentMaster.AssessmentName, USACoursePart.CourseId, USASubjectMaster.SubjectName, USACourseSubjectAssessment.ConsiderPromotion,USACourseSubjectAssessment.AssessmentOrder," & _
                  "IIf([AvgBestSum]='A','Average',IIf([AvgBestSum]='B','Best',IIf([AvgBestSum]='S','Sum'," & _
                  "IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount]," & _
                  "IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount]," & _
                  "IIf(USACourseFinalSetting.CourseSubjectAssessmentId Is Not Null,'Convert To',Null)))))) AS Convertto_caption, " & _
                  "USACourseSubjectAssessment.Weightage, USACourseFinalSettingDet.TrialId, USACourseSubjectTrial.MaxMark" & vbCrLf & _
                  "FROM (USATrialMaster INNER JOIN (USASubjectMaster " & _
                  "INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                  "INNER JOIN (((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " & _
                  "INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) " & _
                  "INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) " & _
                  "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId) " & _
                  "INNER JOIN USACourseSubjectTrial ON (USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)" & vbCrLf & _
                  "WHERE (((USACourseFinalSetting.TermId)=" & gcnstTerm2Id & ") AND ((USACoursePart.CourseId)=" & _
                  cboCourse.SelectedValue & ") AND ((USAAssessmentMaster.AssessmentType)='I'))" & vbCrLf & _
                  "ORDER BY USASubjectMaster.SubjectName, USACourseSubjectAssessment.AssessmentOrder,USACourseFinalSettingDet.TrialId;"


        dtFinalSettingDetTerm2 = getDataTable(strQry, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Applies a set of formatting and a value to one range in a single call. The bold, italics,
    ''' merge and wrap flags only switch formatting on; passing False leaves whatever the range
    ''' already has rather than clearing it.
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, _
                                      ByVal rowNum As String, ByVal colNum As String, _
                                      ByVal merge As Boolean, ByVal bold As Boolean, _
                                      ByVal fontSize As Integer, Optional ByVal HAlign As Boolean = False, _
                                      Optional ByVal val As String = "", Optional ByVal wrap As Boolean = False, _
                                      Optional ByVal rgbColors As String = "", Optional italics As Boolean = False)
        ' With two arguments, Worksheet.Range spans the rectangle between two cell references, so
        ' rowNum and colNum act as corner addresses. For example, "A1" and "D1" cover four cells
        ' of row 1, which merge can join into one.
        With xlsheet.Range(rowNum, colNum)
            If merge = True Then
                .Merge()
            End If
            If bold = True Then
                .Font.Bold = True
            End If
            If italics = True Then
                .Font.Italic = True
            End If
            ' Font size and both alignments are always set. HAlign True centres and False
            ' left-aligns, and vertical alignment is always centred.
            .Font.Size = fontSize

            If HAlign = True Then
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Else
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            End If
            .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

            ' The value is written every time, so a call that leaves val at its empty default
            ' clears whatever the range held.
            .Value = val

            If wrap = True Then
                .WrapText = True
            End If

            ' rgbColors is a comma-separated red,green,blue triple such as "200,200,200". Each
            ' part is converted implicitly when passed to RGB, and a string with fewer than three
            ' parts raises an index error.
            If rgbColors <> "" Then
                Dim colors() As String = Split(rgbColors, ",")
                .Interior.Color = RGB(colors(0), colors(1), colors(2))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Print layout for a report sheet: A4 paper, centred both ways, with no side margins and no
    ''' gridlines.
    ''' </summary>
    Private Sub pageSetUpSection(ByVal shXL As Microsoft.Office.Interop.Excel.Worksheet)
        With shXL.PageSetup
            .RightMargin = 0
            .LeftMargin = 0
            ' PageSetup margins are measured in points, so the top and bottom margins are half a
            ' point each.
            .TopMargin = 0.5
            .BottomMargin = 0.5
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
            ' Zoom is the print scale as a percentage, taken directly from the form's slider, so
            ' the slider's range sets the scales a user can choose.
            .Zoom = Me.trackBar.Value
        End With
    End Sub

End Class
