' Loads the data tables behind one report card section. Each method builds an SQL string from the
' form's current course, division and selected-student list, then runs it through getDataTable
' against conSchool. The Part 3 methods fetch per-subject trial marks and grades, the tools
' configured for term 1, and per-tool grades, and each fills its own dtPart3 table.
' FillDTDataTerm1 builds one nested query for Part 1, term 1. It starts from every student,
' subject, assessment and trial combination and left-joins entered marks, converted finals, term
' totals and captions onto it. All methods reuse the strQry field as scratch space and read
' cboCourse, cboDivision and strSelStudCont, so those must hold valid values before any of them
' runs.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports eSSOnline.Customers.CustomerEncrypt
Imports System.Drawing.Printing
Imports Microsoft.Reporting.WinForms

Partial Public Class frmCBSEExactReportCard
    Inherits Form


#Region "PART 3"

    ''' <summary>
    ''' Reads Part 3 trial-level results for the selected students: subject, attendance, raw mark,
    ''' percentage, grade and grade point, plus term, trial and max mark. It filters only by part,
    ''' division and admission numbers, with no course or term condition. The grade master is
    ''' left-joined, so a mark row with no matching GradeId still comes back, with OverAllGrade and
    ''' GradePoint null.
    ''' </summary>
    Private Sub getPart3TrialMarks()
        ' strSelStudCont is pasted inside IN ( ... ), so it must already be a comma-separated list
        ' of admission numbers written as SQL literals. The division's SelectedValue is
        ' concatenated as a bare value.
        strQry = "Select DISTINCT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, 
                      USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, 
                      USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, 
                      USATrialMaster.TrialName, USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USACourseSubject.SlOrder, 
                      USAGradeMaster.GradeName AS OverAllGrade, USATrialMarkEntryDet.AdmissionNo,USAGradeMaster.GradePoint
                      FROM USATrialMaster INNER JOIN ((USATermMaster INNER JOIN (USASubjectMaster 
                      INNER JOIN (USACoursePart INNER JOIN ((USATrialMarkEntry 
                      INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) 
                      INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                      ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) 
                      ON USATermMaster.TermId = USACourseSubjectTrial.TermId) INNER JOIN ((USATrialMarkEntryDet 
                      INNER JOIN USATrialEntryBy ON USATrialMarkEntryDet.TrialEntryId = USATrialEntryBy.TrialEntryId) 
                      LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = 
                      USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                      WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USATrialMarkEntryDet.AdmissionNo)in(" & strSelStudCont & ")));"
        ' The result replaces dtPart3TrialMarks, so calling again after the division or selection
        ' changes refreshes it.
        dtPart3TrialMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Lists the tools set up for Part 3 trials of the selected course in term 1, with trial,
    ''' subject and the ShowToolInReportCard flag. Unlike the two mark queries, it filters by course
    ''' rather than division and does not depend on the student selection. Rows come back ordered by
    ''' ToolOrder, then ToolName.
    ''' </summary>
    Private Sub getPart3Tools()
        Dim fTerm1, strFilTerm As String
        ' The fragment ends with two closing parentheses. One closes its own condition and the
        ' other closes the outer group opened by the triple parenthesis after WHERE, so this term
        ' condition must stay last in that group.
        fTerm1 = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"
        ' strFilTerm is the slot spliced into the WHERE clause; any replacement fragment must keep
        ' the same trailing parenthesis for the clause to balance.
        strFilTerm = fTerm1
        ' The inner joins run part, course subject, assessment, trial, trial tool, tool master, so
        ' a tool appears only when every link exists. A subject without an assessment or trial for
        ' term 1 yields no tool rows.
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId,  USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " &
                 " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " &
                 " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                 " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " &
                 " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " &
                 " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " &
                 " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " &
                 " WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & strFilTerm & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        ' The result replaces dtPart3Tools.
        dtPart3Tools = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Fetches, for each selected student, the grade and grade point of every Part 3 tool,
    ''' alongside the overall grade and point of the trial it belongs to. Both grades come through
    ''' inner joins to the grade master, the second copy aliased USAGradeMaster_1. A trial or tool
    ''' entry without a grade is therefore dropped rather than returned with nulls, unlike
    ''' getPart3TrialMarks. Each tool mark is tied to its trial mark through TrialEntryDetId, so a
    ''' tool grade is paired with the same student's trial row.
    ''' </summary>
    Private Sub getPart3ToolMarks()
        ' No term condition is applied, so rows for every term come back and are distinguished
        ' only by the TermId column.
        strQry = " SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, USAGradeMaster.GradeName AS OverAllGrade, USAGradeMaster_1.GradeName AS ToolGrade, USACoursePart.PartId,USACourseSubjectTrial.TermId,USAGradeMaster.GradePoint as OverAllGradePoint,USAGradeMaster_1.GradePoint as ToolGradePoint " &
                 " FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN " &
                 " (((USAGradeMaster INNER JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId) " &
                 " INNER JOIN (((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = " &
                 " USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN (USAToolMarkEntryDet " &
                 " INNER JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) " &
                 " ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON " &
                 " (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) And " &
                 " (USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId)) " &
                 " INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON " &
                 " USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " &
                 " (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) And (USACourseSubject.CourseSubjectId = " &
                 " USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE DivisionId=" & cboDivision.SelectedValue & "  And AdmissionNo IN (" & strSelStudCont & ") And PartId=" & gcnstPart3Id
        ' The result replaces dtPart3ToolMarks.
        dtPart3ToolMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

#End Region
#Region "Part1"
    ''' <summary>
    ''' Builds a Part 1, term 1 grid with one row per student, subject, assessment and trial of the
    ''' selected course and division, then attaches whatever marks exist. The AllStudents subquery
    ''' supplies the full skeleton, and every other subquery is LEFT JOINed onto it. A student with
    ''' nothing entered still gets a row, with Mark, Convertto, Total and GradeName null. Each
    ''' subquery is built as a standalone SELECT string and nested into strTerm1Qry by
    ''' concatenation.
    ''' </summary>
    Private Sub FillDTDataTerm1()

        Dim strStud As String

        ' strStud filters the outer query, so it must use AllStudents column names. strStudSubType
        ' carries the same part, course, division and term conditions in base-table names, for use
        ' inside the AllStudents and FinalSetCaption subqueries.
        strStud = "AllStudents.PartId = " & gcnstPart1Id & " And AllStudents.CourseId = " & cboCourse.SelectedValue
        Dim strStudSubType As String = "USACoursePart.PartId = " & gcnstPart1Id & " And Divisions.CourseID = " & cboCourse.SelectedValue
        strStud = strStud & " And AllStudents.DivisionID = " & cboDivision.SelectedValue

        strStudSubType = strStudSubType & " And Divisions.DivisionID = " & cboDivision.SelectedValue

        'For calculating with filter TermId

        strStud = strStud & " And AllStudents.TermId = " & gcnstTerm1Id
        ' The skeleton's term comes from USACourseSubjectTrial.TermId, which AllStudents exposes
        ' as TermId, so the outer term condition matches what the subquery already kept.
        strStudSubType = strStudSubType & " And USACourseSubjectTrial.TermId = " & gcnstTerm1Id

        Dim strTerm1Qry, strAllStud, strTrialMarksMain, strFinalMain, strFinalDoneMain, strFinalSetCaptionMain, strCondMain, strTermTotalMain As String

        ' Students is joined to Courses only on CourseID, so every student of the course is paired
        ' with every trial of the course. Divisions is also joined only on course, and the WHERE
        ' picks one division row from it. This subquery therefore still returns students from all
        ' divisions of the course; the outer strStud condition on AllStudents.DivisionID is what
        ' narrows students to the selected division. GROUP BY over every selected column makes the
        ' rows distinct.
        strAllStud = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId,USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial .TrialOrder
                FROM (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN (((((Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)
                Where " & strStudSubType & "
                GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo , Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId,USACourseSubject.SlOrder,USACourseSubject.SlOrder, USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder
                "

        ' The absent marker is read from the USA_ABSENT_CHARACTER parameter over conReg and
        ' embedded as a literal in the trial-mark and final-mark subqueries.
        Dim StrAbsentCharacter As String = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)

        ' Mark is turned into text here. Blank or null attendance gives an empty string, 'A' gives
        ' the absent marker, and anything else gives the numeric mark as varchar, or null if no
        ' mark is stored. The outer ISNUMERIC check then normalizes numeric text, e.g. 45.50
        ' becomes '45.50' here and '45.5' outside.
        strTrialMarksMain = "SELECT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId                           
                ,case when (USATrialMarkEntryDet.Attendance is null or USATrialMarkEntryDet.Attendance ='') then '' when USATrialMarkEntryDet.Attendance ='A' then '" & StrAbsentCharacter & "' else convert(varchar,USATrialMarkEntryDet.Mark) end as Mark
                FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId"

        ' Uses the same attendance-to-text rule for converted assessment marks. This subquery is
        ' matched on term, student, assessment and course subject but not trial, so one
        ' assessment's converted value repeats on every trial row of that assessment. The grade
        ' master RIGHT JOIN keeps final-term rows even when TermGradeId has no match.
        strFinalMain = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalAssessment.AssessmentId, USACourseFinalOverAll.AdmissionNo,
                case when (USACourseFinalAssessment.Attendance is null or USACourseFinalAssessment.Attendance ='') then '' when USACourseFinalAssessment.Attendance ='A' then '" & StrAbsentCharacter & "' else convert(varchar,USACourseFinalAssessment.Mark) end as Mark,USACourseFinalAssessment.Attendance
                FROM (USACourseFinalOverAll INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId"

        ' Counts final-overall records per course subject, term, course and division. Divisions is
        ' LEFT JOINed on course alone, so every division of a course carries the same count for a
        ' subject and term. In the outer query a null CountFinal means no final record exists for
        ' that subject and term.
        strFinalDoneMain = "SELECT USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID, Count(USACourseFinalOverAll.AdmissionNo) AS CountFinal
                FROM ((USACoursePart LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId
                GROUP BY USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID"

        ' Derives a caption for each assessment and term from USACourseFinalSetting. AvgBestSum
        ' 'A', 'B' or 'S' gives Average, Best or Sum. Otherwise a non-zero AvgBestCount of 2 gives
        ' 'Avg of Best 2', or a non-zero SumBestCount of 3 gives 'Sum of Best 3'. With no setting
        ' row the caption is null, and a setting row matching none of these gives 'Convert To'.
        ' The checks run in that order, so AvgBestSum takes precedence over the counts.
        strFinalSetCaptionMain = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, 
            		case when isnull(AvgBestSum,'')='A' then 'Average'
    	            when isnull(AvgBestSum,'')='B' then 'Best'
    	            when isnull(AvgBestSum,'')='S' then 'Sum'
    	            when isnull(AvgBestCount,'0')<>'0' then 'Avg of Best ' + CONVERT(varchar, isnull(AvgBestCount,'0'))
    	            when isnull(SumBestCount,'0')<>'0' then 'Sum of Best ' + CONVERT(varchar, isnull(SumBestCount,'0'))
    	            when USACourseFinalSetting.CourseSubjectAssessmentId is null then NULL
    	            else 'Convert To' end AS Convertto_caption,
    	            USACourseSubjectAssessment.Weightage
                FROM (((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment LEFT JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) 
                ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                Where " & strStudSubType

        ' Returns 'eeee' as rdlcCondition for a course subject whose final-term row has a null
        ' TermMark, and an empty string otherwise. It is not limited by student or term. If a
        ' subject has both kinds of rows, DISTINCT keeps both values and the outer join gives that
        ' subject two rows per trial.
        strCondMain = "SELECT DISTINCT USACourseFinalOverAll.CourseSubjectId, CASE WHEN USACourseFinalTerm.TermMark IS NULL THEN 'eeee' ELSE '' END AS rdlcCondition  FROM(USACourseFinalOverAll INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN  USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId "

        ' Supplies the stored term mark, its percentage and the grade name for each student,
        ' subject and term. The RIGHT JOIN keeps terms with no matching grade, leaving GradeName
        ' null.
        strTermTotalMain = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMarkInPer, USAGradeMaster.GradeName
                                    From USACourseFinalOverAll INNER Join (USAGradeMaster RIGHT Join USACourseFinalTerm On USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId "

        ' Numeric strings are normalized by converting through DOUBLE PRECISION and back to
        ' varchar, while non-numeric text such as the absent marker passes through unchanged. For
        ' Total and TotalPer, a non-numeric value becomes an empty string instead. The final GROUP
        ' BY covers every output column and acts as DISTINCT. ORDER BY ClassNo and Name, then
        ' subject, assessment and trial order, puts rows in report order.
        strTerm1Qry = "SELECT AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId
                    , case when ISNUMERIC(AllStudents.MaxMark)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,AllStudents.MaxMark))  when (AllStudents.MaxMark) is null then NULL else AllStudents.MaxMark end  as MaxMark
                    , case when ISNUMERIC(TMEntry.Mark)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,TMEntry.Mark)) when (TMEntry.Mark) is null then NULL else TMEntry.Mark end As Mark
                    , case when ISNUMERIC(CourseFinal.Mark)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,CourseFinal.Mark)) when (CourseFinal.Mark) is null then NULL else CourseFinal.Mark end As Convertto  
                    , case when ISNUMERIC(TermTotalQry.TermMark)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,TermTotalQry.TermMark)) when (TermTotalQry.TermMark) is null then NULL else '' end AS Total
                    , case when ISNUMERIC(TermTotalQry.TermMarkInPer)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,TermTotalQry.TermMarkInPer)) when (TermTotalQry.TermMarkInPer) is null then NULL else '' end AS TotalPer
                    , TermTotalQry.GradeName
                    , case when ISNUMERIC(FinalDone.CountFinal)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,FinalDone.CountFinal)) else FinalDone.CountFinal end  AS ConvertStat
                    ,FinalSetCaption.Convertto_caption
                    ,ISNULL(FinalSetCaption.weightage,NULL) as weightage
                    ,FinalDone.CountFinal
                    ,FinalDone.CountFinal, CondQry.rdlcCondition,CourseFinal.Attendance
                FROM ((((( (" & strAllStud & ") As AllStudents LEFT JOIN (" & strTrialMarksMain & ") As  TMEntry ON (AllStudents.CourseSubjectId = TMEntry.CourseSubjectId) AND (AllStudents.CourseSubjectTrialId = TMEntry.CourseSubjectTrialId) AND (AllStudents.TermId = TMEntry.TermId) AND (AllStudents.AdmissionNo = TMEntry.AdmissionNo)) LEFT JOIN (" & strFinalMain & ") As  CourseFinal ON (AllStudents.TermId = CourseFinal.TermId) AND (AllStudents.AdmissionNo = CourseFinal.AdmissionNo) AND (AllStudents.AssessmentId = CourseFinal.AssessmentId) AND (AllStudents.CourseSubjectId = CourseFinal.CourseSubjectId)) LEFT JOIN (" & strFinalDoneMain & ") As  FinalDone ON (AllStudents.CourseSubjectId = FinalDone.CourseSubjectId) AND (AllStudents.TermId = FinalDone.TermId) AND (AllStudents.CourseID = FinalDone.CourseId) AND (AllStudents.DivisionID = FinalDone.DivisionID)) LEFT JOIN (" & strFinalSetCaptionMain & ") As  FinalSetCaption ON (AllStudents.TermId = FinalSetCaption.TermId) AND (AllStudents.CourseSubjectAssessmentId = FinalSetCaption.CourseSubjectAssessmentId))
                LEFT JOIN (" & strCondMain & ") AS CondQry ON AllStudents.CourseSubjectId = CondQry.CourseSubjectId )
                LEFT JOIN (" & strTermTotalMain & ") AS TermTotalQry  ON (AllStudents.AdmissionNo = TermTotalQry.AdmissionNo) AND (AllStudents.CourseSubjectId = TermTotalQry.CourseSubjectId) AND (AllStudents.TermId = TermTotalQry.TermId)
                Where " & strStud & "
                GROUP BY AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId, AllStudents.MaxMark, TMEntry.Mark, CourseFinal.Mark, TermTotalQry.TermMark, TermTotalQry.TermMarkInPer, TermTotalQry.GradeName, FinalSetCaption.Convertto_caption, FinalDone.CountFinal,FinalSetCaption.weightage,AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder,CondQry.rdlcCondition,CourseFinal.Attendance
                ORDER BY AllStudents.ClassNo,AllStudents.Name,AllStudents.SlOrder, AllStudents.AssessmentOrder, AllStudents.TrialOrder"

        ' The result replaces dtTerm1.
        dtTerm1 = getDataTable(strTerm1Qry, conSchool, Nothing)
    End Sub
#End Region

End Class
