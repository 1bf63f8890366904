' Builds the Access SQL that gathers second-term marks for the chosen course, division and
' selected students. It also loads the term-level final conversion settings for both terms, and it
' drives export, upload or printing of the final report card through Excel. fillDtDataTerm2 nests
' seven derived queries inside one outer query and stores the result in dtTerm2, while
' getFinalSettingDetailsTerm1 and getFinalSettingDetailsTerm2 fill their own settings tables.
' ExportOrPrint loads paths and address parameters, validates the form, loads data, then calls
' export with a mode flag. setCellValues and pageSetUpSection format worksheet cells and pages,
' and setProgressBar turns a running count into a percentage.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assembles one nested SELECT and runs it on conSchool, replacing dtTerm2. Each result row is
    ''' one student, subject, assessment and term-2 trial, carrying the entered mark, converted
    ''' mark, term total, grade, conversion caption and status flags. strSelStudCont must already
    ''' hold the comma-separated admission numbers, because the skeleton, entry, final-mark and
    ''' count subqueries and the outer WHERE all filter with IN on it. cboCourse and cboDivision
    ''' must have a SelectedValue, since both are concatenated into the filters.
    ''' </summary>
    Private Sub fillDtDataTerm2()
        ' Outer filter written against the AllStudents alias, so every column it names must appear
        ' in the select list of strTotalTable.
        Dim strSelection As String
        ' Filter written against base tables, used inside strTotalTable and
        ' strFinalSetCaptionTable where those tables are in scope rather than the AllStudents
        ' alias.
        Dim strTrialDatesSelection As String
        ' Row skeleton: every student of the course paired with every subject, assessment and
        ' trial of Part 1. The inner joins to USACourseFinalSetting and USACourseFinalSettingDet
        ' keep only trials listed in an assessment's final-setting details. GROUP BY over all
        ' selected columns collapses repeats that those joins can produce.
        Dim strTotalTable As String
        ' Term result per student, subject and term: mark, percentage and grade name. The RIGHT
        ' JOIN keeps term rows that have no grade, leaving GradeName null.
        Dim strTermMarkTotalTable As String
        ' Raw trial marks as text. The Mark column shows a null attendance as '', an attendance of
        ' 'A' as the configured absent character, and an empty attendance as ''. Otherwise it
        ' shows the mark passed through CDbl then CStr, so a stored "07.50" comes out as "7.5".
        Dim strEntryTmTable As String
        ' Outer query. It LEFT JOINs every derived table onto AllStudents, so a trial row survives
        ' even when no mark, conversion, caption or term total exists yet. Numeric columns are
        ' turned into strings through IIF(ISNULL(...)), so missing values stay NULL rather than
        ' becoming text. The ORDER BY sorts by class number and name, then subject, assessment and
        ' trial order, giving the order in which report rows are consumed.
        Dim strMainTable As String
        ' Converted assessment marks per term, subject, assessment and student, with attendance. A
        ' stored mark of 0 is returned as '', so an unconverted or zero result shows blank.
        Dim strFinalMarkTable As String
        ' Conversion caption per assessment and term, tested in this order: AvgBestSum 'A', 'B' or
        ' 'S', then a nonzero AvgBestCount, then a nonzero SumBestCount. A plain 'Convert To' is
        ' used when a setting row exists, and NULL when the LEFT JOIN found none. For example,
        ' AvgBestSum matching none of the letters with AvgBestCount = 2 gives "Avg of Best 2".
        Dim strFinalSetCaptionTable As String
        ' Number of final records per subject, term, course and division for the selected
        ' students. The outer query maps a missing count to 0 as ConvertStat, so ConvertStat is
        ' nonzero only when conversion has produced at least one record there.
        Dim strCountFinalTable As String
        ' Per-subject marker. Count(*) counts every joined row while Count(TermMark) skips nulls,
        ' so 'eee' appears when at least one term row has no TermMark, else ''. This subquery has
        ' no student filter.
        Dim strCdnTable As String


        ' Both filters receive the same four values (Part 1 id, selected course, selected division
        ' and term 2 id), each phrased for the scope where it is used.
        strSelection = "AllStudents.PartId = " & gcnstPart1Id & " And AllStudents.CourseId = " & cboCourse.SelectedValue
        strTrialDatesSelection = "USACoursePart.PartId = " & gcnstPart1Id & " And Divisions.CourseID = " & cboCourse.SelectedValue
        ' The division restriction on students is applied only in the outer query, because inside
        ' strTotalTable Students is joined to Courses alone and only Divisions is filtered.
        strSelection = strSelection & " And AllStudents.DivisionID = " & cboDivision.SelectedValue
        strTrialDatesSelection = strTrialDatesSelection & " And Divisions.DivisionID = " & cboDivision.SelectedValue
        strSelection = strSelection & " And AllStudents.TermId = " & gcnstTerm2Id
        ' The term is applied to USACourseSubjectTrial, so the skeleton holds only term-2 trials.
        ' The outer AllStudents.TermId test then matches that same id.
        strTrialDatesSelection = strTrialDatesSelection & " And USACourseSubjectTrial.TermId = " & gcnstTerm2Id
        '
        strTotalTable = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, " &
                            "USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, " &
                            "USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, " &
                            "USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, " &
                            "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId, USACourseSubject.SlOrder" &
                        ", USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf &
                             "FROM ((USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN ((((((Courses INNER JOIN Divisions ON " &
                        "(Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON " &
                        "Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN " &
                        "USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN " &
                        "USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject." &
                        "CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment." &
                        "CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " &
                        "ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId " &
                        "= USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON (USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId) " &
                        "AND (USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId)" & vbCrLf &
                                     "WHERE " & strTrialDatesSelection & " AND Students.AdmissionNo IN(" & strSelStudCont & ")" & vbCrLf &
                                     "GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, " &
                                     "USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, " &
                                     "USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, " &
                                     "USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, " &
                                     "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId, " &
                                     "USACourseSubject.SlOrder" & ",USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder"
        '   
        Dim AbsentChar As String = getParams("USA_ABSENT_CHARACTER", conReg)
        ' Single quotes in the absent character are doubled so that the value stays a valid SQL
        ' string literal inside the IIF.
        strEntryTmTable = "SELECT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, " &
                         "USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, " &
                         "                             " & vbCrLf &
                        "IIF(USATrialMarkEntryDet.Attendance is null,'', IIF(USATrialMarkEntryDet.Attendance ='A','" & Replace(AbsentChar, "'", "''") & "',  IIF(USATrialMarkEntryDet.Attendance ='','',  CStr(Cdbl(USATrialMarkEntryDet.Mark))))) AS Mark" & vbCrLf &
                         "FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = " &
                         "USATrialMarkEntryDet.TrialEntryId WHERE USATrialMarkEntryDet.AdmissionNo IN(" & strSelStudCont & ")"
        '

        strFinalMarkTable = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalAssessment.AssessmentId, USACourseFinalOverAll.AdmissionNo, " & vbCrLf &
                                "iif(USACourseFinalAssessment.Mark=0,'',USACourseFinalAssessment.Mark) as Mark,USACourseFinalAssessment.Attendance" & vbCrLf &
                                "FROM (USACourseFinalOverAll INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = " &
                                    "USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN " &
                                    "USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId" & vbCrLf &
                                "WHERE USACourseFinalOverAll.AdmissionNo IN(" & strSelStudCont & ")"
        '
        strCountFinalTable = "SELECT USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID, " &
                             "Count(USACourseFinalOverAll.AdmissionNo) AS CountFinal" & vbCrLf &
                                "FROM ((USACoursePart LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN " &
                                "USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN " &
                                "(USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = " &
                                "USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" & vbCrLf &
                                "WHERE USACourseFinalOverAll.AdmissionNo IN(" & strSelStudCont & ")" & vbCrLf &
                                "GROUP BY USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, " &
                                "Divisions.DivisionID"
        '
        strFinalSetCaptionTable = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, " & vbCrLf &
                                    "IIf([AvgBestSum]='A','Average', " & vbCrLf &
                                    "IIf([AvgBestSum]='B','Best', " & vbCrLf &
                                    "IIf([AvgBestSum]='S','Sum', " & vbCrLf &
                                    "IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount], " & vbCrLf &
                                    "IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount], " & vbCrLf &
                                    "IIf(USACourseFinalSetting.CourseSubjectAssessmentId IS NOT NULL ,'Convert To',NULL)))))) AS Convertto_caption, " & vbCrLf & "USACourseSubjectAssessment.Weightage" & vbCrLf &
                                    "FROM (((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = " &
                                    "Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " &
                                    "USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment LEFT JOIN " &
                                    "USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                                    "USACourseFinalSetting.CourseSubjectAssessmentId) " & vbCrLf &
                                    "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN " &
                                    "USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                                    "USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
                                    "Where " & strTrialDatesSelection
        '

        strCdnTable = "SELECT USACourseFinalOverAll.CourseSubjectId, IIF( Count(*) > Count(USACourseFinalTerm.TermMark),'eee' , '') AS rdlcCondition  FROM(USACourseFinalOverAll INNER JOIN " &
                                     "USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN " &
                                     " USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId " &
                                     " GROUP BY USACourseFinalOverAll.CourseSubjectId"

        ' Has no WHERE of its own. Its rows are narrowed only by the LEFT JOIN on admission
        ' number, subject and term in the outer query.
        strTermMarkTotalTable = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMarkInPer, USAGradeMaster.GradeName" & vbCrLf &
                                "From USACourseFinalOverAll INNER Join (USAGradeMaster RIGHT Join USACourseFinalTerm On USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId "
        ''
        strMainTable = "SELECT AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, " &
                  "AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName," &
                  "AllStudents.SubjectName, AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder, " &
                  "AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId," &
                  "AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId" & vbCrLf &
                  ",IIF(ISNULL(AllStudents.MaxMark),NULL, CSTR(AllStudents.MaxMark)) as MaxMark" & vbCrLf &
                  ",IIF(ISNULL(TMEntry.Mark),NULL, CSTR(TMEntry.Mark))  As Mark " & vbCrLf &
                  ",IIF(ISNULL(CourseFinal.Mark),NULL, CSTR(CourseFinal.Mark))  As Convertto" & vbCrLf &
                  ",IIF(ISNULL(TermTotalQry.TermMark),NULL, CSTR(TermTotalQry.TermMark)) AS Total" & vbCrLf &
                    ",IIF(ISNULL(TermTotalQry.TermMarkInPer),NULL, CSTR(TermTotalQry.TermMarkInPer)) AS TotalPer" & vbCrLf &
                    ",CourseFinal.Attendance" & vbCrLf &
                    ",TermTotalQry.GradeName" & vbCrLf &
                    ",IIf(FinalDone.CountFinal Is Null,0,FinalDone.CountFinal) AS ConvertStat" & vbCrLf &
                    ",FinalSetCaption.Convertto_caption" & vbCrLf &
                    ",IIf(IsNull(FinalSetCaption.weightage),Null,CStr(FinalSetCaption.weightage)) AS weightage" & vbCrLf &
                    ",FinalDone.CountFinal, CondQry.rdlcCondition" & vbCrLf &
                    "FROM ((((( (" & strTotalTable & ") As AllStudents " & vbCrLf &
                    "LEFT JOIN (" & strEntryTmTable & ") As  TMEntry ON (AllStudents.CourseSubjectId = TMEntry.CourseSubjectId) " &
                    "AND (AllStudents.CourseSubjectTrialId = TMEntry.CourseSubjectTrialId) AND (AllStudents.TermId = TMEntry.TermId) " &
                    "AND (AllStudents.AdmissionNo = TMEntry.AdmissionNo)) " & vbCrLf &
                    "LEFT JOIN (" & strFinalMarkTable & ") " & vbCrLf &
                    "As  CourseFinal ON (AllStudents.TermId = CourseFinal.TermId) AND " & vbCrLf &
                    "(AllStudents.AdmissionNo = CourseFinal.AdmissionNo) AND (AllStudents.AssessmentId = CourseFinal.AssessmentId)" & vbCrLf &
                    "AND (AllStudents.CourseSubjectId = CourseFinal.CourseSubjectId)) " & vbCrLf &
                    "LEFT JOIN (" & strCountFinalTable & ") As  " & vbCrLf &
                    "FinalDone ON (AllStudents.CourseSubjectId = FinalDone.CourseSubjectId) AND (AllStudents.TermId = FinalDone.TermId) AND (AllStudents.CourseID = FinalDone.CourseId) " & vbCrLf &
                    "AND (AllStudents.DivisionID = FinalDone.DivisionID)) " & vbCrLf &
                    "LEFT JOIN (" & strFinalSetCaptionTable & ") As  " &
                    "FinalSetCaption ON (AllStudents.TermId = FinalSetCaption.TermId) AND (AllStudents.CourseSubjectAssessmentId " &
                    "= FinalSetCaption.CourseSubjectAssessmentId))" & vbCrLf &
                    "LEFT JOIN (" & strCdnTable & ") AS CondQry ON AllStudents.CourseSubjectId = CondQry.CourseSubjectId )" & vbCrLf &
                    "LEFT JOIN (" & strTermMarkTotalTable & ") AS TermTotalQry  ON (AllStudents.AdmissionNo = TermTotalQry.AdmissionNo) AND " &
                    "(AllStudents.CourseSubjectId = TermTotalQry.CourseSubjectId) AND (AllStudents.TermId = TermTotalQry.TermId)" & vbCrLf &
                    "Where " & strSelection & " AND AllStudents.AdmissionNo IN(" & strSelStudCont & ")" & vbCrLf &
                    "GROUP BY AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, " &
                    "AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, " &
                    "AllStudents.SubjectName, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, " &
                    "AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId, " &
                    "AllStudents.MaxMark, TMEntry.Mark, CourseFinal.Mark, TermTotalQry.TermMark, " &
                    "TermTotalQry.TermMarkInPer, TermTotalQry.GradeName, FinalSetCaption.Convertto_caption, " &
                    "FinalDone.CountFinal,FinalSetCaption.weightage,AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder,CondQry.rdlcCondition,CourseFinal.Attendance" & vbCrLf &
                    "ORDER BY AllStudents.ClassNo, AllStudents.Name, AllStudents.SlOrder, AllStudents.AssessmentOrder, AllStudents.TrialOrder "
        ''
        dtTerm2 = getDataTable(strMainTable, conSchool)
        '
    End Sub
    ''' <summary>
    ''' Fills dtFinalSettingDetTerm1 with distinct final-setting detail rows for term 1 and the
    ''' selected course. Only assessments whose AssessmentType is 'I' are included, and rows are
    ''' sorted by subject name, assessment order and trial id. The caption expression matches the
    ''' one in fillDtDataTerm2, so both produce the same wording for a given setting.
    ''' </summary>
    Private Sub getFinalSettingDetailsTerm1()
        ' USACourseSubjectTrial is joined on both trial id and assessment id, so MaxMark comes
        ' from the exact trial named in the setting detail and not from the same trial under
        ' another assessment.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseFinalSetting.TermId, USATrialMaster.TrialName, USACourseFinalSettingDet.TrialId, USACourseSubjectAssessment.AssessmentId, " & _
                  "USAAssessmentMaster.AssessmentName, USACoursePart.CourseId, USASubjectMaster.SubjectName, USACourseSubjectAssessment.ConsiderPromotion,USACourseSubjectAssessment.AssessmentOrder," & _
                  "IIf([AvgBestSum]='A','Average',IIf([AvgBestSum]='B','Best',IIf([AvgBestSum]='S','Sum', " & _
                  "IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount], " & _
                  "IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount], " & _
                  "IIf(USACourseFinalSetting.CourseSubjectAssessmentId Is Not Null,'Convert To',Null)))))) AS Convertto_caption, " & _
                  "USACourseSubjectAssessment.Weightage, USACourseFinalSettingDet.TrialId, USACourseSubjectTrial.MaxMark" & _
                  " FROM (USATrialMaster INNER JOIN (USASubjectMaster " & _
                  "INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                  "INNER JOIN (((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " & _
                  "INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) " & _
                  "INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) " & _
                  "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId) " & _
                  "INNER JOIN USACourseSubjectTrial ON (USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)" & _
                  " WHERE (((USACourseFinalSetting.TermId)=" & gcnstTerm1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")" & _
                  " AND ((USAAssessmentMaster.AssessmentType)='I'))" & _
                  " ORDER BY USASubjectMaster.SubjectName,USACourseSubjectAssessment.AssessmentOrder, USACourseFinalSettingDet.TrialId;"
        ' Nothing is passed as the connection here, whereas fillDtDataTerm2 passes conSchool.
        dtFinalSettingDetTerm1 = getDataTable(strQry, Nothing)
    End Sub
    '
    Private Sub getFinalSettingDetailsTerm2()
        ' Same query as the term-1 version apart from gcnstTerm2Id, so a change to one should be
        ' mirrored in the other.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseFinalSetting.TermId, USATrialMaster.TrialName, USACourseFinalSettingDet.TrialId, USACourseSubjectAssessment.AssessmentId, " & _
                    "USAAssessmentMaster.AssessmentName, USACoursePart.CourseId, USASubjectMaster.SubjectName, USACourseSubjectAssessment.ConsiderPromotion,USACourseSubjectAssessment.AssessmentOrder," & _
                    "IIf([AvgBestSum]='A','Average',IIf([AvgBestSum]='B','Best',IIf([AvgBestSum]='S','Sum', " & _
                    "IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount], " & _
                    "IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount], " & _
                    "IIf(USACourseFinalSetting.CourseSubjectAssessmentId Is Not Null,'Convert To',Null)))))) AS Convertto_caption, " & _
                    "USACourseSubjectAssessment.Weightage, USACourseFinalSettingDet.TrialId, USACourseSubjectTrial.MaxMark" & _
                    " FROM (USATrialMaster INNER JOIN (USASubjectMaster " & _
                    "INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                    "INNER JOIN (((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " & _
                    "INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) " & _
                    "INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) " & _
                    "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseFinalSettingDet.TrialId) " & _
                    "INNER JOIN USACourseSubjectTrial ON (USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)" & _
                    " WHERE (((USACourseFinalSetting.TermId)=" & gcnstTerm2Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")" & _
                    " AND ((USAAssessmentMaster.AssessmentType)='I'))" & _
                    " ORDER BY USASubjectMaster.SubjectName, USACourseSubjectAssessment.AssessmentOrder,USACourseFinalSettingDet.TrialId;"
        ' Replaces dtFinalSettingDetTerm2 on every call.
        dtFinalSettingDetTerm2 = getDataTable(strQry, Nothing)
    End Sub
    '
    Private Sub setCellValues(xlsheet As Excel.Worksheet, rowNum As String, colNum As String, merge As Boolean,
                              bold As Boolean, fontSize As Integer, HAlign As Boolean, val As String, wrap As Boolean, rgbColors As String, Optional italics As Boolean = False)
        ' The two-argument Range takes two cell references, so rowNum and colNum are corner
        ' addresses such as "A1" and "D1", and every setting below applies to the whole rectangle
        ' between them.
        Dim ocell As Excel.Range = xlsheet.Range(rowNum, colNum)
        ' Merging happens first, so the alignment, value and fill that follow act on the merged
        ' block.
        If (merge) Then
            ocell.Merge()
        End If
        ' Bold and italic are set only when requested, so passing False leaves any existing bold
        ' or italic on the range as it is.
        If (bold) Then
            ocell.Font.Bold = bold
        End If
        If (italics) Then
            ocell.Font.Italic = italics
        End If
        ocell.Font.Size = fontSize
        ' True centers horizontally and False left-aligns. Vertical centering is applied in every
        ' case.
        If (HAlign) Then
            ocell.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Else
            ocell.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        End If
        ocell.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        ' The value is written as the given string, so numbers arrive as text unless Excel
        ' converts them.
        ocell.Value = val
        If (wrap) Then
            ocell.WrapText = True
        End If
        ' rgbColors must be decimal "r,g,b" text such as "255,255,0", whose three pieces are
        ' converted implicitly for RGB. An empty string leaves the fill alone, and fewer than
        ' three pieces would raise an index error.
        If (rgbColors <> "") Then
            Dim sRGB() As String
            sRGB = Split(rgbColors, ",")
            ocell.Interior.Color = RGB(sRGB(0), sRGB(1), sRGB(2))
        End If
        ' Drops the local reference to the COM range once formatting is done.
        ocell = Nothing
    End Sub
    ''' <summary>
    ''' Prepares a worksheet for A4 printing: no side margins, small top and bottom margins, content
    ''' centered both ways and gridlines off.
    ''' </summary>
    Private Sub pageSetUpSection(shXL As Excel.Worksheet)
        Dim pageSetup As Excel.PageSetup = shXL.PageSetup
        pageSetup.RightMargin = 0.0
        pageSetup.LeftMargin = 0.0
        pageSetup.TopMargin = 0.5
        pageSetup.BottomMargin = 0.5
        pageSetup.CenterHorizontally = True
        pageSetup.CenterVertically = True
        pageSetup.PaperSize = Excel.XlPaperSize.xlPaperA4
        pageSetup.PrintGridlines = False
        ' Zoom comes from the track bar, so the user's slider setting sets the print scale.
        pageSetup.Zoom = trackBar.Value
    End Sub

    ''' <summary>
    ''' val selects the mode: "E" exports, "U" exports for upload and then reports the result, and
    ''' any other value prints. Nothing happens past the shared setup unless isValidExport passes.
    ''' </summary>
    Private Sub ExportOrPrint(val As String)
        ' The logo and signature paths are built from gDataPath before getPath() reassigns it
        ' further down, so they use the data path as it stood at entry.
        CbscLogoPath = gDataPath & "LOGOS\" & "USACBSELogo"
        schoolLogoPath = gDataPath & "LOGOS\" & "USALogo"
        signaturePath = gDataPath & "LOGOS\" & "Signature"
        ' The four address lines are reread from the parameter store on every call.
        address1 = getParams("USA_ADDRESS1", conReg)
        address2 = getParams("USA_ADDRESS2", conReg)
        address3 = getParams("USA_ADDRESS3", conReg)
        address4 = getParams("USA_ADDRESS4", conReg)
        ' Class teacher details are loaded before validation runs.
        getClassTeacherDetails()
        If isValidExport() Then
            ' Form values are saved before the data path is refreshed and the data is loaded.
            saveFormValues()
            gDataPath = getPath()
            ' dbStudentstr is an Access external-table reference to studentRegister inside
            ' Register.mdb under the refreshed path, so queries can use it in a FROM clause.
            dbStudentstr = "[" & gDataPath & "Register.mdb;pwd=DB_PASSWORD].studentRegister"
            ' The branches below test noData and noDataGradeOnly, which need to reflect the data
            ' loaded here.
            getData()
            ' Co-scholastic parts 2 and 3 load their subjects before their trial marks. Tools and
            ' tool marks are loaded only when both check boxes are ticked.
            If chkShowCo_Scholastic_Subjects.Checked Then
                getPart2Subjects()
                getPart2TrialMarks()
                getPart3Subjects()
                getPart3TrialMarks()
                If chkShowTools.Checked Then
                    getPart2Tools()
                    getPart2ToolMarks()
                    getPart3Tools()
                    getPart3ToolMarks()
                End If
            End If
            '
            If chkGradeOnly.Checked Then
                ' In grade-only mode both noData and noDataGradeOnly must be False before any
                ' export happens. Each failure has its own message.
                If Not noData Then
                    If Not noDataGradeOnly Then
                        ' The first argument to export is True only for printing, while the second
                        ' passes the mode letter on.
                        If val = "E" Then
                            export(False, "E")
                        Else
                            If val = "U" Then
                                export(False, "U")
                                ' After an upload export, both local staging folders are deleted
                                ' recursively whatever the upload result.
                                If FileIO.FileSystem.DirectoryExists("C:\SCPRN\FinalReportCard") Then
                                    Directory.Delete("C:\SCPRN\FinalReportCard", True)
                                End If
                                If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard") Then
                                    Directory.Delete("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard", True)
                                End If
                                ' Any uploadStatus above zero counts as success. uploaded() sets
                                ' it to 1.
                                If uploadStatus > 0 Then
                                    uMsgI("Final Report Card uploading completed")
                                Else
                                    uMsgI("Final Report Card Upload Failed")
                                End If
                            Else
                                export(True, "P")
                            End If
                        End If
                    Else
                        ' Shown when trial data exists but no grade was produced during termly
                        ' conversion.
                        uMsgE("Grade is not Generated during Termly Conversion." & vbCrLf & " Please do it again for all the Term.")
                        btnSelStudents.Focus()
                    End If
                Else
                    uMsgE("Termly Conversion not Done")
                    btnSelStudents.Focus()
                End If
            Else
                ' Same flow as the grade-only branch minus the grade check, so the two branches
                ' need to be kept in step.
                If Not noData Then
                    If val = "E" Then
                        export(False, "E")
                    Else
                        If val = "U" Then
                            export(False, "U")
                            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\FinalReportCard") Then
                                Directory.Delete("C:\SCPRN\FinalReportCard", True)
                            End If
                            If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard") Then
                                Directory.Delete("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard", True)
                            End If
                            If uploadStatus > 0 Then
                                uMsgI("Final Report Card uploading completed")
                            Else
                                uMsgI("Final Report Card Upload Failed")
                            End If
                        Else
                            export(True, "P")
                        End If
                    End If
                Else
                    ' Returns focus to student selection so the user can pick students again.
                    uMsgE("Termly Conversion not Done")
                    btnSelStudents.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public so that code outside this method can mark the upload as succeeded, which
    ''' ExportOrPrint then reads.
    ''' </summary>
    Public Sub uploaded()
        uploadStatus = 1
    End Sub

    ''' <summary>
    ''' Percentage equals curTot / totCnt * 100, passed through ourRound. For example, 3 of 8 gives
    ''' 37.5 before rounding. A totCnt of 0 makes the Decimal division throw, and a result outside
    ''' the progress bar's Minimum to Maximum range would be rejected when assigned to Value.
    ''' </summary>
    Private Sub setProgressBar(totCnt As Long, curTot As Decimal)
        Dim prCent As Decimal
        prCent = curTot / totCnt * 100
        prCent = ourRound(prCent)
        pgbTermRC.Value = prCent
        ' The label shows the rounded percentage followed by "%".
        lblProgressPercentage.Text = ourRound(prCent) & "%"
    End Sub

End Class
