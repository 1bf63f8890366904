Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the tools of every Part 3 trial in term 1 for the course chosen in cboCourse into the
    ''' form-level dtPart3Tools, with the subject, trial and tool names and the ShowToolInReportCard
    ''' flag. The list depends only on course and term, not on division or students. The flag is
    ''' returned rather than filtered on, so tools marked as hidden are still included. A course
    ''' must be selected before the call, because cboCourse.SelectedValue is written straight into
    ''' the SQL. The query is built in the shared strQry field, which this overwrites.
    ''' </summary>
    Private Sub getPart3Tools()

        ' Only term 1 is selected here. getPart3ToolMarks returns rows for every term and leaves
        ' the choice of term to its caller through its TermId column.
        Dim strTerm1 As String
        ' The extra closing parenthesis closes the group opened by "(((" after WHERE, so this
        ' fragment must stay last in the WHERE clause.
        strTerm1 = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"
        ' One row per tool of each Part 3 trial in term 1 for the selected course, ordered by the
        ' set tool order and then by name when orders tie.
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " _
            & " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " _
            & " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " _
            & " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " _
            & " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " _
            & " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
            & " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " _
            & " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " _
            & " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " _
            & " WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & strTerm1 _
            & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        ' Each call replaces the previous table with a fresh result, so rows from an earlier
        ' course selection do not carry over.
        dtPart3Tools = getDataTable(strQry, conSchool, Nothing)

    End Sub


    ''' <summary>
    ''' Fills dtPart3ToolMarks with Part 3 tool grades for the students in strSelStudCont within the
    ''' division chosen in cboDivision. Each row gives the tool's grade and the overall grade of the
    ''' trial entry it belongs to, with both grade points. The tool row is tied to the trial row
    ''' through both TrialEntryId and TrialEntryDetId, so each tool grade pairs with the same
    ''' student's overall grade. Every join is INNER, so a student with no graded tool entry, or
    ''' with an entry that has no grade, gets no row. There is no term filter, and TermId is
    ''' returned so callers can pick a term.
    ''' </summary>
    Private Sub getPart3ToolMarks()

        ' USAGradeMaster appears twice. The plain name gives the trial's overall grade and
        ' USAGradeMaster_1 gives the tool's grade, so the two aliases must not be swapped.
        strQry = " SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, USAGradeMaster.GradeName AS OverAllGrade, " _
        & "USAGradeMaster_1.GradeName AS ToolGrade, USACoursePart.PartId,USACourseSubjectTrial.TermId,USAGradeMaster.GradePoint as OverAllGradePoint,USAGradeMaster_1.GradePoint as ToolGradePoint " _
        & " FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN  " _
        & "(((USAGradeMaster INNER JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId)  " _
        & "INNER JOIN (((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = " _
         & " USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN (USAToolMarkEntryDet  " _
         & "INNER JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId)  " _
         & "ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON  " _
         & "(USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) And  " _
         & "(USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId))  " _
         & "INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON  " _
         & "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON  " _
         & "(USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) And (USACourseSubject.CourseSubjectId =  " _
         & "USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" _
         & " WHERE DivisionId=" & cboDivision.SelectedValue & " " _
         & " And AdmissionNo IN (" & strSelStudCont & ") And PartId=" & gcnstPart3Id

        ' The WHERE above uses the bare names DivisionId, AdmissionNo and PartId, so each must
        ' exist in only one joined table. A new join that brings in a second column with any of
        ' these names makes the query ambiguous. strSelStudCont must hold a non-empty list of
        ' admission numbers that is already formatted for an SQL IN list.
        dtPart3ToolMarks = getDataTable(strQry, conSchool, Nothing)

    End Sub


    ''' <summary>
    ''' Builds one Access query and stores its result in dtTerm1. For each selected student of the
    ''' chosen course and division, it yields one row per Part 1 trial in term 1 that belongs to a
    ''' final setting. AllStudents supplies those rows, and LEFT JOINed derived tables add the trial
    ''' mark, the converted assessment mark, the final-entry count, the caption and weightage, a
    ''' missing-term-mark flag, and the term total with its grade. Missing data therefore leaves
    ''' NULL columns instead of dropping a row. strSelStudCont, cboCourse and cboDivision must all
    ''' be set before the call.
    ''' </summary>
    Private Sub FillDTDataTerm1()

        Dim strCriteria, strCriteriaUSA As String
        ' strCriteria filters the AllStudents derived table by its aliases, and strCriteriaUSA
        ' filters the base tables inside the subqueries. Both must get the same course, division
        ' and term, or the outer filter will drop rows the inner one kept.
        strCriteria = "AllStudents.PartId = " & gcnstPart1Id & " And AllStudents.CourseId = " & cboCourse.SelectedValue
        ' strCriteriaUSA names USACoursePart, Divisions and USACourseSubjectTrial, so any subquery
        ' that uses it must join all three. strQryAllOpt and strQryFinalSetCaption both do.
        strCriteriaUSA = "USACoursePart.PartId = " & gcnstPart1Id & " And Divisions.CourseID = " & cboCourse.SelectedValue

        strCriteria = strCriteria & " And AllStudents.DivisionID = " & cboDivision.SelectedValue
        ' In strQryAllOpt, Divisions is joined to Courses by course alone and not to Students.
        ' This condition therefore only requires that the division exist in the course, and it
        ' does not narrow the students. Students of other divisions are removed by the outer
        ' AllStudents.DivisionID test, which reads Students.DivisionID.
        strCriteriaUSA = strCriteriaUSA & " And Divisions.DivisionID = " & cboDivision.SelectedValue

        strCriteria = strCriteria & " And AllStudents.TermId = " & gcnstTerm1Id
        ' Only AllStudents and FinalSetCaption are filtered by term. TMEntry, CourseFinal,
        ' FinalDone and TermTotalQry return every term and are narrowed to term 1 only by their
        ' TermId join keys. CondQry has no term key at all.
        strCriteriaUSA = strCriteriaUSA & " And USACourseSubjectTrial.TermId = " & gcnstTerm1Id


        ' This local hides the form-level strQry, so running this method leaves the field as it
        ' was.
        Dim strQry As String
        ' strQryAllOpt is the driving row set. Every other derived table is LEFT JOINed to it, so
        ' only the combinations it returns can reach dtTerm1.
        Dim strQryAllOpt As String

        ' The INNER JOINs to USACourseFinalSetting and USACourseFinalSettingDet keep only trials
        ' named in a final setting of their assessment. A term 1 trial with no such setting never
        ' appears, even if marks exist for it. Students join Courses by course only, so every
        ' student of the course is paired with every trial, and the IN list and the outer division
        ' test narrow them. The GROUP BY lists every selected column, so it acts as DISTINCT and
        ' collapses the repeats that the setting joins can produce.
        strQryAllOpt = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId, USACourseSubject.SlOrder, USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder" _
           & vbCrLf & "                                 FROM ((USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN ((((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON (USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId) AND (USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId)" _
           & vbCrLf & "                                 WHERE " & strCriteriaUSA & " AND Students.AdmissionNo IN(" & strSelStudCont & ")" _
             & vbCrLf & "                                 GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId, USACourseSubject.SlOrder, USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder"

        ' Apart from strQryFinalSetCaption, which uses strCriteriaUSA, these derived tables filter
        ' at most by the student list. strQryCondition and strQryTermTotal do not filter even by
        ' that. They are narrowed only by the outer join keys. TMEntry matches on subject, trial,
        ' term and student, so each trial row receives its own mark.
        Dim strQryTerm As String
        ' CourseFinal joins on term, student, assessment and subject but not on trial, so every
        ' trial row of one assessment repeats the same converted mark and attendance. A stored
        ' converted mark of 0 becomes ''. The outer ISNULL test treats '' as present, so Convertto
        ' is an empty string rather than NULL. A mark of 12.5 passes through as '12.5'.
        Dim strQryCourseFinal As String
        ' FinalDone counts joined final rows across all selected students, not per student. For
        ' example, if two selected students each have one final term row for subject S in term 1,
        ' every row of S in term 1 gets CountFinal 2, including the rows of students who have
        ' none. The outer query turns a missing count into ConvertStat 0.
        Dim strQryFinalDone As String
        ' FinalSetCaption joins on term and assessment, so the caption and weightage repeat on
        ' each trial row of that assessment. It joins USACourseSubjectTrial only to get TermId, so
        ' an assessment with several term 1 trials returns identical rows, which the outer GROUP
        ' BY folds together.
        Dim strQryFinalSetCaption As String
        ' CondQry joins on subject alone and counts across every student and term. For example, 10
        ' joined rows for a subject with 9 term marks give Count(*) 10 > 9, so 'eee' lands on
        ' every row of that subject for every student. Each assessment row of a term is counted,
        ' so one term with three assessments adds three rows.
        Dim strQryCondition As String
        ' TermTotalQry joins on student, subject and term, so the term total, percentage and grade
        ' repeat on every trial row of that subject.
        Dim strQryTermTotal As String
        Dim strAbsentChar As String


        ' The absent character is placed inside a quoted SQL literal and replaces the mark
        ' wherever Attendance is 'A'.
        strAbsentChar = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)

        ' Mark comes back as text. NULL or blank attendance gives '', 'A' gives the absent
        ' character, and anything else gives the number through CDbl, so a stored 45.50 reads
        ' "45.5".
        strQryTerm = "SELECT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId,                             " _
                         & vbCrLf & "            IIF(USATrialMarkEntryDet.Attendance is null,'', IIF(USATrialMarkEntryDet.Attendance ='A','" & strAbsentChar & "',  IIF(USATrialMarkEntryDet.Attendance ='','',  CStr(Cdbl(USATrialMarkEntryDet.Mark))))) AS Mark" _
                        & vbCrLf & "            FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" _
                        & " WHERE USATrialMarkEntryDet.AdmissionNo IN(" & strSelStudCont & ")"

        strQryCourseFinal = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalAssessment.AssessmentId, USACourseFinalOverAll.AdmissionNo, " _
                         & vbCrLf & "        	iif(USACourseFinalAssessment.Mark=0,'',USACourseFinalAssessment.Mark) as Mark,USACourseFinalAssessment.Attendance" _
                            & vbCrLf & "            FROM (USACourseFinalOverAll INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId" _
                            & vbCrLf & "            WHERE USACourseFinalOverAll.AdmissionNo IN(" & strSelStudCont & ")"

        ' Divisions is joined on course only, so every division of the course gets the same count
        ' for a subject and term. The outer join then picks the row for the chosen division.
        strQryFinalDone = "SELECT USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID, Count(USACourseFinalOverAll.AdmissionNo) AS CountFinal" _
             & vbCrLf & "            FROM ((USACoursePart LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" _
             & vbCrLf & "            WHERE USACourseFinalOverAll.AdmissionNo IN(" & strSelStudCont & ")" _
             & vbCrLf & "            GROUP BY USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID"

        ' The first matching rule sets the caption. For example, AvgBestCount = 2 with no A/B/S
        ' code gives "Avg of Best 2". The LEFT JOIN gives NULL when the assessment has no final
        ' setting at all.
        strQryFinalSetCaption = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, " _
                         & vbCrLf & "        		IIf([AvgBestSum]='A','Average'," _
                         & vbCrLf & "        		IIf([AvgBestSum]='B','Best'," _
                         & vbCrLf & "        		IIf([AvgBestSum]='S','Sum'," _
                         & vbCrLf & "        		IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount]," _
                         & vbCrLf & "        		IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount]," _
                         & vbCrLf & "        		IIf(USACourseFinalSetting.CourseSubjectAssessmentId IS NOT NULL ,'Convert To',NULL)))))) AS Convertto_caption," _
                         & vbCrLf & "        		USACourseSubjectAssessment.Weightage" _
                         & vbCrLf & "            FROM (((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment LEFT JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) " _
                         & vbCrLf & "            ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" _
                         & vbCrLf & "            Where " & strCriteriaUSA

        ' This has no WHERE, so it covers every student and term. It yields 'eee' for a subject
        ' when any term mark is null and '' otherwise.
        strQryCondition = "SELECT USACourseFinalOverAll.CourseSubjectId, IIF( Count(*) > Count(USACourseFinalTerm.TermMark),'eee' , '') AS rdlcCondition " _
                        & " FROM(USACourseFinalOverAll INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId)" _
                        & " INNER JOIN  USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId " _
                        & " GROUP BY USACourseFinalOverAll.CourseSubjectId"

        ' The RIGHT JOIN keeps term rows that have no grade, and those rows carry a NULL
        ' GradeName. Student and term filtering comes only from the outer join keys.
        strQryTermTotal = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMarkInPer, USAGradeMaster.GradeName" _
                                & vbCrLf & "                                From USACourseFinalOverAll INNER Join (USAGradeMaster RIGHT Join USACourseFinalTerm On USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId "

        ' Access needs each extra join nested in its own parentheses, so the opening "((((( ("
        ' must match the five LEFT JOINs that follow. Adding or removing a derived table means
        ' changing both.
        strQry = "SELECT AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, " _
                    & vbCrLf & "                  AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName," _
                    & vbCrLf & "                  AllStudents.SubjectName, AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder, " _
                    & vbCrLf & "                  AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId," _
                    & vbCrLf & "                  AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId" _
                    & vbCrLf & "        		,IIF(ISNULL(AllStudents.MaxMark),NULL, CSTR(AllStudents.MaxMark)) as MaxMark" _
                    & vbCrLf & "        		,IIF(ISNULL(TMEntry.Mark),NULL, CSTR(TMEntry.Mark))  As Mark " _
                    & vbCrLf & "        		,IIF(ISNULL(CourseFinal.Mark),NULL, CSTR(CourseFinal.Mark))  As Convertto" _
                    & vbCrLf & "        		,IIF(ISNULL(TermTotalQry.TermMark),NULL, CSTR(TermTotalQry.TermMark)) AS Total" _
                    & vbCrLf & "        		,IIF(ISNULL(TermTotalQry.TermMarkInPer),NULL, CSTR(TermTotalQry.TermMarkInPer)) AS TotalPer" _
                    & vbCrLf & "                ,CourseFinal.Attendance" _
                    & vbCrLf & "        		,TermTotalQry.GradeName" _
                    & vbCrLf & "        		,IIf(FinalDone.CountFinal Is Null,0,FinalDone.CountFinal) AS ConvertStat" _
                    & vbCrLf & "        		,FinalSetCaption.Convertto_caption" _
                    & vbCrLf & "        		,IIf(IsNull(FinalSetCaption.weightage),Null,CStr(FinalSetCaption.weightage)) AS weightage" _
                    & vbCrLf & "        		,FinalDone.CountFinal, CondQry.rdlcCondition" _
                    & vbCrLf & "            FROM ((((( (" & strQryAllOpt & ") As AllStudents " _
                    & vbCrLf & "            LEFT JOIN (" & strQryTerm & ") As  TMEntry ON (AllStudents.CourseSubjectId = TMEntry.CourseSubjectId) " _
                    & vbCrLf & "            AND (AllStudents.CourseSubjectTrialId = TMEntry.CourseSubjectTrialId) AND (AllStudents.TermId = TMEntry.TermId) " _
                    & vbCrLf & "            AND (AllStudents.AdmissionNo = TMEntry.AdmissionNo)) " _
                    & vbCrLf & "            LEFT JOIN (" & strQryCourseFinal & ") " _
                    & vbCrLf & "            As  CourseFinal ON (AllStudents.TermId = CourseFinal.TermId) AND " _
                    & vbCrLf & "            (AllStudents.AdmissionNo = CourseFinal.AdmissionNo) AND (AllStudents.AssessmentId = CourseFinal.AssessmentId)" _
                    & vbCrLf & "            AND (AllStudents.CourseSubjectId = CourseFinal.CourseSubjectId)) " _
                    & vbCrLf & "            LEFT JOIN (" & strQryFinalDone & ") As  " _
                    & vbCrLf & "            FinalDone ON (AllStudents.CourseSubjectId = FinalDone.CourseSubjectId) AND (AllStudents.TermId = FinalDone.TermId) AND (AllStudents.CourseID = FinalDone.CourseId) " _
                    & vbCrLf & "            AND (AllStudents.DivisionID = FinalDone.DivisionID)) " _
                    & vbCrLf & "            LEFT JOIN (" & strQryFinalSetCaption & ") As  FinalSetCaption ON (AllStudents.TermId = FinalSetCaption.TermId) AND (AllStudents.CourseSubjectAssessmentId = FinalSetCaption.CourseSubjectAssessmentId))" _
                    & vbCrLf & "            LEFT JOIN (" & strQryCondition & ") AS CondQry ON AllStudents.CourseSubjectId = CondQry.CourseSubjectId )" _
                    & vbCrLf & "            LEFT JOIN (" & strQryTermTotal & ") AS TermTotalQry  ON (AllStudents.AdmissionNo = TermTotalQry.AdmissionNo) AND (AllStudents.CourseSubjectId = TermTotalQry.CourseSubjectId) AND (AllStudents.TermId = TermTotalQry.TermId)" _
                    & vbCrLf & "            Where " & strCriteria & " AND AllStudents.AdmissionNo IN(" & strSelStudCont & ")" _
                    & vbCrLf & "            GROUP BY AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId, AllStudents.MaxMark, TMEntry.Mark, CourseFinal.Mark, TermTotalQry.TermMark, TermTotalQry.TermMarkInPer, TermTotalQry.GradeName, FinalSetCaption.Convertto_caption, FinalDone.CountFinal,FinalSetCaption.weightage,AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder,CondQry.rdlcCondition,CourseFinal.Attendance" _
                    & vbCrLf & "            ORDER BY AllStudents.ClassNo, AllStudents.Name, AllStudents.SlOrder, AllStudents.AssessmentOrder, AllStudents.TrialOrder "

        ' The outer query turns numeric columns into text with CSTR but keeps NULL as NULL, so
        ' missing values stay NULL rather than becoming text. Its GROUP BY covers every output
        ' column, so rows that differ only through duplicate join matches collapse into one. Rows
        ' are ordered by class number and name, then by subject, assessment and trial order, so
        ' each student's rows are contiguous in dtTerm1.
        dtTerm1 = getDataTable(strQry, conSchool, Nothing)

    End Sub

End Class
