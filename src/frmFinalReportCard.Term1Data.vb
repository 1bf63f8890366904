' Loads report-card data from the school database into form-level DataTables through Access-style
' SQL. One pair of methods fills dtPart3Tools and dtPart3ToolMarks with the Part 3 tools and their
' grades, and FillDTDataTerm1 fills dtTerm1 with a Term 1 mark sheet for Part 1. Every query is a
' concatenated string run by getDataTable on conSchool. Filters come from cboCourse.SelectedValue,
' cboDivision.SelectedValue, the gcnst part and term constants and strSelStudCont. The two combo
' boxes must hold values, and strSelStudCont must hold a list usable inside IN(...), before these
' methods are called. getPart3Tools and getPart3ToolMarks both overwrite the shared strQry field.
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gets the tools set up for Part 3 of the selected course in Term 1, one row per tool per
    ''' trial per subject, with ShowToolInReportCard kept so each tool's visibility can be read from
    ''' the result. Only the course filters it, not the division or the selected students. Rows are
    ''' sorted by ToolOrder and then by ToolName, so tools with the same ToolOrder come out
    ''' alphabetically.
    ''' </summary>
    Private Sub getPart3Tools()
        Dim strTerm As String
        ' The term condition is kept as its own string and appended as the last clause of the
        ' WHERE, so it must arrive with its parentheses already balanced.
        strTerm = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " &
                 " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " &
                 " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " &
                 " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject " &
                "ON USACoursePart.CoursePartId = " &
                 " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " &
                 " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " &
                 " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " &
                 " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " &
                " WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & strTerm & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        ' The result replaces whatever dtPart3Tools held before, so each call reflects only the
        ' course selected at that moment.
        dtPart3Tools = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Gets one row per selected student per Part 3 tool mark. Each row pairs the grade recorded
    ''' for the whole trial (OverAllGrade, OverAllGradePoint) with the grade for the single tool
    ''' (ToolGrade, ToolGradePoint). USAGradeMaster is joined twice, once as USAGradeMaster_1, so
    ''' both grades can be looked up from their separate GradeId columns. The query has no term
    ''' condition, so marks from every term come back and TermId is returned as a column.
    ''' </summary>
    Private Sub getPart3ToolMarks()
        ' Every join is INNER, so a tool mark appears only when a trial entry detail, a matching
        ' tool entry detail, both grade rows and a USATrialEntryBy row all exist. A student with a
        ' trial mark but no tool grade yields no row. DivisionId, AdmissionNo and PartId in the
        ' WHERE are unqualified, so they resolve to whichever joined table holds that column.
        strQry = " SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " &
            "USAGradeMaster.GradeName AS OverAllGrade, USAGradeMaster_1.GradeName AS ToolGrade, USACoursePart.PartId,USACourseSubjectTrial.TermId,USAGradeMaster.GradePoint as OverAllGradePoint,USAGradeMaster_1.GradePoint as ToolGradePoint " &
            " FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN " &
            " (((USAGradeMaster INNER JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId) " &
            " INNER JOIN (((USACourseSubjectTrial INNER JOIN USATrialMarkEntry " &
            "ON USACourseSubjectTrial.CourseSubjectTrialId =  USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USACourseSubjectTrialTool ON " &
            "USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN (USAToolMarkEntryDet " &
            " INNER JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) " &
            " ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON " &
            " (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) And " &
            " (USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId)) " &
            " INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON " &
            " USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " &
            " (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) And (USACourseSubject.CourseSubjectId = " &
            " USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE DivisionId=" & cboDivision.SelectedValue &
              "  And AdmissionNo IN (" + strSelStudCont & ") And PartId=" & gcnstPart3Id
        ' The result replaces whatever dtPart3ToolMarks held before.
        dtPart3ToolMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Builds one large query for Term 1 of Part 1 and stores its result in dtTerm1. The query
    ''' starts from a derived table with one row per selected student per subject, assessment and
    ''' trial. It then LEFT JOINs trial marks, converted assessment marks, conversion counts,
    ''' conversion captions with weightage, a per-subject condition flag and term totals onto it.
    ''' The output is one row per student, subject, assessment and trial, sorted for the report.
    ''' </summary>
    Private Sub FillDTDataTerm1()
        ' strCond filters the outer derived table AllStudents by its column names. strCond1
        ' carries the same course, part and term limits into inner queries, where the underlying
        ' table names must be used instead.
        Dim strCond As String = "AllStudents.PartId = " & gcnstPart1Id & " And AllStudents.CourseId = " & cboCourse.SelectedValue
        Dim strCond1 As String = "USACoursePart.PartId = " & gcnstPart1Id & " And Divisions.CourseID = " & cboCourse.SelectedValue
        strCond = strCond & " And AllStudents.DivisionID = " & cboDivision.SelectedValue
        ' In strStudQry, Students is joined to Courses only by CourseID, so limiting
        ' Divisions.DivisionID does not by itself limit which students appear. The outer strCond
        ' checks AllStudents.DivisionID, and that check is what restricts the rows to the selected
        ' division.
        strCond1 = strCond1 & " And Divisions.DivisionID = " & cboDivision.SelectedValue
        strCond = strCond & " And AllStudents.TermId = " & gcnstTerm1Id
        strCond1 = strCond1 & " And USACourseSubjectTrial.TermId = " & gcnstTerm1Id
        ' Lists every selected student against every trial of the course's subjects. The INNER
        ' JOINs to USACourseFinalSetting and USACourseFinalSettingDet mean a trial appears only
        ' when it belongs to an assessment with a final setting that names that trial. The GROUP
        ' BY lists every selected column, so it acts as DISTINCT. This removes the duplicates that
        ' several matching Divisions or setting rows would otherwise produce.
        Dim strStudQry As String = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, " +
                        "USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, " +
                        "USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, " +
                        "USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, " +
                        "Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, " +
                        "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, " +
                        "USACoursePart.PartId, USACourseSubject.SlOrder, " &
                        "USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf & "                                 " &
                        "FROM ((USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN ((((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) " +
                        "INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) " +
                        "INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " +
                        "INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " +
                        "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " +
                        "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) " +
                        "INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) " +
                        "INNER JOIN USACourseFinalSettingDet ON (USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId) AND (USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId)" &
                        vbCrLf & "                                 " &
                        "WHERE " & strCond1 & " AND Students.AdmissionNo IN(" & strSelStudCont & ")" &
                        vbCrLf & "                                 " &
                        "GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, " &
                        "USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, " &
                        "USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, " &
                        "Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, " &
                        "Students.DivisionID, USACoursePart.PartId, USACourseSubject.SlOrder, " &
                        "USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder"
        ' The absent marker is read from a parameter on conReg. Its single quotes are doubled
        ' below so it can sit inside a SQL string literal.
        Dim strAbsentChar As String = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        ' Turns each raw trial mark into display text. Null attendance and empty attendance both
        ' give '', and 'A' gives the absent marker. Any other attendance value gives the mark
        ' passed through Cdbl and CStr, so a stored 7.50 shows as 7.5. Only the student list
        ' filters this query; the outer join narrows it by subject, trial, term and admission
        ' number.
        Dim strTMEntryQry As String = "SELECT USATrialMarkEntryDet.AdmissionNo, " +
                        "USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, USATrialMarkEntryDet.MarkInPer, " +
                        "USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId,                             " &
                        vbCrLf & "            " &
                        "IIF(USATrialMarkEntryDet.Attendance is null,'', IIF(USATrialMarkEntryDet.Attendance ='A','" & Replace(strAbsentChar, "'", "''") & "',  " &
                        "IIF(USATrialMarkEntryDet.Attendance ='','',  CStr(Cdbl(USATrialMarkEntryDet.Mark))))) AS Mark" &
                        vbCrLf & "            " &
                        "FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = " +
                        "USATrialMarkEntryDet.TrialEntryId WHERE USATrialMarkEntryDet.AdmissionNo IN(" & strSelStudCont & ")"
        ' Gets each student's converted assessment marks per term, with a Mark of 0 shown as ''.
        ' The RIGHT JOIN to USAGradeMaster keeps term rows that have no TermGradeId. The outer
        ' join matches these rows on term, student, assessment and subject.
        Dim strFinalQry As String = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, " +
                        "USACourseFinalAssessment.AssessmentId, USACourseFinalOverAll.AdmissionNo, " &
                        vbCrLf & "        " & vbTab &
                        "iif(USACourseFinalAssessment.Mark=0,'',USACourseFinalAssessment.Mark) as Mark,USACourseFinalAssessment.Attendance" &
                        vbCrLf & "            " &
                        "FROM (USACourseFinalOverAll INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm " +
                        "ON USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = " +
                        "USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON " +
                        "USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId" &
                        vbCrLf & "            WHERE USACourseFinalOverAll.AdmissionNo IN(" & strSelStudCont & ")"
        ' Counts the final rows for the selected students per subject, term and division.
        ' Divisions is joined only on CourseID, so each division of a course gets the same count,
        ' covering all selected students of that course. The outer query shows this count as
        ' ConvertStat, with 0 when no row matches.
        Dim strCourseFinalQry As String = "SELECT USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, " +
                        "USACoursePart.CourseId, Divisions.DivisionID, Count(USACourseFinalOverAll.AdmissionNo) AS CountFinal" &
                        vbCrLf & "            " &
                        "FROM ((USACoursePart LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON " +
                        "USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm " +
                        "ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" &
                        vbCrLf & "            " &
                        "WHERE USACourseFinalOverAll.AdmissionNo IN(" & strSelStudCont & ")" &
                        vbCrLf & "            " &
                        "GROUP BY USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID"
        ' Picks one caption per assessment and term from the final setting, testing in order:
        ' AvgBestSum 'A', 'B' or 'S'; then a nonzero AvgBestCount, for example 2 gives 'Avg of
        ' Best 2'; then a nonzero SumBestCount; then 'Convert To' when a setting row exists. With
        ' no setting row the LEFT JOIN leaves the caption null. One row is produced per trial, so
        ' an assessment with several trials repeats; the outer GROUP BY collapses the repeats.
        Dim strFinalSetCaptionWithWeightage As String = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, " &
                        vbCrLf & "        " & vbTab & vbTab & "IIf([AvgBestSum]='A','Average'," &
                        vbCrLf & "        " & vbTab & vbTab & "IIf([AvgBestSum]='B','Best'," &
                        vbCrLf & "        " & vbTab & vbTab & "IIf([AvgBestSum]='S','Sum'," &
                        vbCrLf & "        " & vbTab & vbTab & "IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount]," &
                        vbCrLf & "        " & vbTab & vbTab & "IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount]," &
                        vbCrLf & "        " & vbTab & vbTab & "IIf(USACourseFinalSetting.CourseSubjectAssessmentId IS NOT NULL ,'Convert To',NULL)))))) AS Convertto_caption," &
                        vbCrLf & "        " & vbTab & vbTab & "USACourseSubjectAssessment.Weightage" &
                        vbCrLf & "            " &
                        "FROM (((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) " &
                               "INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                               "INNER JOIN (USACourseSubjectAssessment LEFT JOIN USACourseFinalSetting ON " &
                               "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) " &
                        vbCrLf & "            " &
                               "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                               "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" &
                        vbCrLf & "            " &
                        "Where " & strCond1
        ' There is no WHERE clause, so this covers every student in the table. GROUP BY keeps one
        ' row per subject: 'eee' when any TermMark is null, '' otherwise.
        Dim strCondQry As String = "SELECT USACourseFinalOverAll.CourseSubjectId, MAX(IIF( " +
                        "USACourseFinalTerm.TermMark Is null,'eee' , '')) AS rdlcCondition  " +
                        "FROM(USACourseFinalOverAll INNER JOIN USACourseFinalTerm " +
                        "On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN  " +
                        "USACourseFinalAssessment " +
                        "On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId " +
                        "GROUP BY USACourseFinalOverAll.CourseSubjectId "
        ' Term totals, percentages and grade names for every student, since this query has no
        ' WHERE. The outer join limits them to each row's student, subject and term. The RIGHT
        ' JOIN keeps totals whose TermGradeId matches no grade, and GradeName is then null.
        Dim strTermTotalQry As String = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, " +
                        "USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMarkInPer, USAGradeMaster.GradeName" &
                        vbCrLf & "                                " &
                        "From USACourseFinalOverAll INNER Join (USAGradeMaster RIGHT Join USACourseFinalTerm On " +
                        "USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = " +
                        "USACourseFinalTerm.FinalId "

        ' Every inner query is wrapped as a named derived table, and the joins are nested in
        ' parentheses as Access SQL requires when more than two tables are joined. All joins are
        ' LEFT, so each AllStudents row survives even with no mark, total or setting. The
        ' IIF(ISNULL(x),NULL,CSTR(x)) pattern turns numeric columns into text while keeping nulls
        ' as nulls. The GROUP BY covers every output column and removes duplicates from join
        ' fan-out. Rows are sorted by ClassNo and Name, then by subject, assessment and trial
        ' order.
        Dim strRptQry As String = "SELECT AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, " & vbCrLf &
                        "                  AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName," & vbCrLf &
                        "                  AllStudents.SubjectName, AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder, " & vbCrLf &
                        "                  AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId," & vbCrLf &
                        "                  AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId" & vbCrLf &
                        "        " & vbTab & vbTab & ",IIF(ISNULL(AllStudents.MaxMark),NULL, CSTR(AllStudents.MaxMark)) as MaxMark" & vbCrLf &
                        "        " & vbTab & vbTab & ",IIF(ISNULL(TMEntry.Mark),NULL, CSTR(TMEntry.Mark))  As Mark " & vbCrLf &
                        "        " & vbTab & vbTab & ",IIF(ISNULL(CourseFinal.Mark),NULL, CSTR(CourseFinal.Mark))  As Convertto" & vbCrLf &
                        "        " & vbTab & vbTab & ",IIF(ISNULL(TermTotalQry.TermMark),NULL, CSTR(TermTotalQry.TermMark)) AS Total" & vbCrLf &
                        "        " & vbTab & vbTab & ",IIF(ISNULL(TermTotalQry.TermMarkInPer),NULL, CSTR(TermTotalQry.TermMarkInPer)) AS TotalPer" & vbCrLf &
                        "                ,CourseFinal.Attendance" & vbCrLf &
                        "        " & vbTab & vbTab & ",TermTotalQry.GradeName" & vbCrLf &
                        "        " & vbTab & vbTab & ",IIf(FinalDone.CountFinal Is Null,0,FinalDone.CountFinal) AS ConvertStat" & vbCrLf &
                        "        " & vbTab & vbTab & ",FinalSetCaption.Convertto_caption" & vbCrLf &
                        "        " & vbTab & vbTab & ",IIf(IsNull(FinalSetCaption.weightage),Null,CStr(FinalSetCaption.weightage)) AS weightage" & vbCrLf &
                        "        " & vbTab & vbTab & ",FinalDone.CountFinal, CondQry.rdlcCondition" & vbCrLf &
                        "            FROM ((((( (" & strStudQry & ") As AllStudents " & vbCrLf &
                        "            LEFT JOIN (" & strTMEntryQry & ") As  TMEntry ON (AllStudents.CourseSubjectId = TMEntry.CourseSubjectId) " & vbCrLf &
                        "            AND (AllStudents.CourseSubjectTrialId = TMEntry.CourseSubjectTrialId) AND (AllStudents.TermId = TMEntry.TermId) " & vbCrLf &
                        "            AND (AllStudents.AdmissionNo = TMEntry.AdmissionNo)) " & vbCrLf &
                        "            LEFT JOIN (" & strFinalQry & ") " & vbCrLf &
                        "            As  CourseFinal ON (AllStudents.TermId = CourseFinal.TermId) AND " & vbCrLf &
                        "            (AllStudents.AdmissionNo = CourseFinal.AdmissionNo) AND (AllStudents.AssessmentId = CourseFinal.AssessmentId)" & vbCrLf &
                        "            AND (AllStudents.CourseSubjectId = CourseFinal.CourseSubjectId)) " & vbCrLf &
                        "            LEFT JOIN (" & strCourseFinalQry & ") As  " & vbCrLf &
                        "            FinalDone ON (AllStudents.CourseSubjectId = FinalDone.CourseSubjectId) AND (AllStudents.TermId = FinalDone.TermId) AND (AllStudents.CourseID = FinalDone.CourseId) " & vbCrLf &
                        "            AND (AllStudents.DivisionID = FinalDone.DivisionID)) " & vbCrLf &
                        "            LEFT JOIN (" & strFinalSetCaptionWithWeightage & ") As  FinalSetCaption ON (AllStudents.TermId = FinalSetCaption.TermId) AND (AllStudents.CourseSubjectAssessmentId = FinalSetCaption.CourseSubjectAssessmentId))" & vbCrLf &
                        "            LEFT JOIN (" & strCondQry & ") AS CondQry ON AllStudents.CourseSubjectId = CondQry.CourseSubjectId )" & vbCrLf &
                        "            LEFT JOIN (" & strTermTotalQry & ") AS TermTotalQry  ON (AllStudents.AdmissionNo = TermTotalQry.AdmissionNo) AND (AllStudents.CourseSubjectId = TermTotalQry.CourseSubjectId) AND (AllStudents.TermId = TermTotalQry.TermId)" & vbCrLf &
                        "            Where " & strCond & " AND AllStudents.AdmissionNo IN(" & strSelStudCont & ")" & vbCrLf &
                        "            GROUP BY AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId, AllStudents.MaxMark, TMEntry.Mark, CourseFinal.Mark, TermTotalQry.TermMark, TermTotalQry.TermMarkInPer, TermTotalQry.GradeName, FinalSetCaption.Convertto_caption, FinalDone.CountFinal,FinalSetCaption.weightage,AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder,CondQry.rdlcCondition,CourseFinal.Attendance" & vbCrLf &
                        "            ORDER BY AllStudents.ClassNo, AllStudents.Name, AllStudents.SlOrder, AllStudents.AssessmentOrder, AllStudents.TrialOrder "
        ' dtTerm1 receives the full Term 1 result and replaces any earlier contents.
        dtTerm1 = getDataTable(strRptQry, conSchool, Nothing)
    End Sub
End Class
