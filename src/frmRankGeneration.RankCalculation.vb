' Computes course and division ranks for the students of the selected course, term and divisions.
' getCourseDivisionRank calls getFailedStudents, which loads each student's totals through one of
' three routines chosen by the rbnTerm and rbnPeriAssess radio buttons. It then sets a Failed flag
' from the grade table, using either the overall grade or the per-subject grades returned by
' subjectwiseInternalTerminal. Passing students get dense ranks course-wide and per division, and
' failed students are appended without ranks. All queries run on conSchool inside the caller's
' transaction and share form state such as AvoidAdmnNo, CboDivison.Tag, dtSubject, dtDivision and
' schoolMinPer, while pgbRank is advanced at fixed stages.
Imports System.Data.OleDb
Partial Public Class frmRankGeneration
    Inherits System.Windows.Forms.Form

#Region "Assessment Rank Calculation"

    ''' <summary>
    ''' Returns one row per student of the course and divisions, with TotalMarks, TotalMaxMark,
    ''' TotalPer and TotalGrade, sorted by TotalMarks descending. Each subject mark is scaled to the
    ''' conversion mark and the results are summed. Example: conversion mark 10 with 5 subject rows
    ''' gives a maximum of 50; marks 18/20 and 30/50 give 9 + 6 = 15, so TotalPer is 30.
    ''' </summary>
    Private Function getTotalMarkForAssesment(ByVal tranObj As OleDbTransaction) As DataTable
        Dim AvoidQry, strMarkQry, strQryOverAll As String
        Dim dtMarks As New DataTable
        ' Held as a String, so it is concatenated into the SQL text as-is and converted implicitly
        ' where it is multiplied.
        Dim intMarksPercentage As String = getParams("UASASSESSMENTCONVERTIONMARK", conReg, Nothing)
        Dim decTotalAssessMark As Decimal = CDec(0)
        ' Every subject is scaled to the same conversion mark, so the maximum is the subject count
        ' times that mark.
        decTotalAssessMark = dtSubject.Rows.Count * intMarksPercentage


        ' AvoidAdmnNo is dropped straight into a NOT IN list; when it is empty, "1=1" keeps the
        ' trailing AND in the WHERE clause valid.
        If AvoidAdmnNo = "" Then
            AvoidQry = "1=1"
        Else
            AvoidQry = "Students.AdmissionNo Not in (" & AvoidAdmnNo & ")"
        End If


        ' Base list of every student in the course and the divisions held in CboDivison.Tag, so
        ' students without marks still appear after the left join below.
        strQryOverAll = " SELECT Students.AdmissionNo, Students.CourseID, Students.Name, Students.DivisionID FROM Students
                     WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID In (" & CboDivison.Tag & ") And Students.DivisionID Is Not Null and " & AvoidQry

        ' Per-student sum of mark divided by max mark times the conversion mark, counting only
        ' assessments flagged ConsiderPromotion='Y' for the chosen term and trial.
        strMarkQry = "SELECT USATrialMarkEntryDet.AdmissionNo, Students.Name, Students.DivisionId, Students.CourseId, 
                    Sum(([USATrialMarkEntryDet].[Mark]/[USACourseSubjectTrial].[MaxMark])*" & intMarksPercentage & ") AS TotalMark
                    FROM (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON 
                    USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial 
                    INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) 
                    ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (USATrialMarkEntryDet INNER JOIN Students 
                    ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                    WHERE (((Students.[DivisionId]) In (" & CboDivison.Tag & ")) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND 
                    ((USACourseSubjectTrial.TrialId)=(" & CboAssessType.SelectedValue & ")) AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y')) and " & AvoidQry & " GROUP BY USATrialMarkEntryDet.AdmissionNo, Students.Name, Students.DivisionId, Students.CourseId"

        ' The LEFT JOIN keeps unmarked students, and the Access Switch turns their null total into
        ' 0, so TotalMarks starts non-null for every row.
        dtMarks = getDataTable(" Select  A.AdmissionNo, A.Name, A.CourseID, A.DivisionID,
                   Switch( TotalMark is null, 0,TotalMark is not null, TotalMark ) AS TotalMarks                         
                   From (" & strQryOverAll & ") as A LEFT Join (" & strMarkQry & ") as B On A.AdmissionNo = B.AdmissionNo", conSchool, tranObj)

        ' With As New on a multi-variable Dim, each of the three names gets its own new DataTable.
        Dim dtSubjectWiseMark, dtTemp, dtTemp1 As New DataTable
        Dim drRow() As DataRow
        Dim decOverallTot As Decimal = CDec(0)
        Dim decSubTotMark As Double = CDec(0)

        ' Same exclusion filter as above, rebuilt for the subject-wise query.
        If AvoidAdmnNo = "" Then
            AvoidQry = " 1=1"
        Else
            AvoidQry = " Students.AdmissionNo not in (" & AvoidAdmnNo & ")"
        End If

        ' Raw per-subject marks for the same term and trial. TotalMark is selected as an empty
        ' string so the loop below can fill it with the scaled value.
        dtSubjectWiseMark = getDataTable(" SELECT USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialMarkEntryDet.Mark, USACourseSubjectTrial.MaxMark AS TotalMaxMark, '' AS TotalMark,Students.DivisionID, USASubjectMaster.SubjectStatus, Students.CourseID
                 FROM (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                 INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) 
                 ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) 
                 INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                 WHERE  DivisionId in(" & CboDivison.Tag & ") AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId = (" & CboAssessType.SelectedValue & ") 
			     AND USACourseSubjectAssessment.ConsiderPromotion='Y'  AND ((Students.DivisionID) Is Not Null) AND " & AvoidQry, conSchool, tranObj)

        ' These columns are added without a type, so the values assigned later are held in string
        ' columns.
        dtMarks.Columns.Add("TotalMaxMark")
        dtMarks.Columns.Add("TotalPer")
        dtMarks.Columns.Add("TotalGrade")

        ' Converts each raw mark to its scaled share; for example, 18 of 20 with conversion mark
        ' 10 stores 9.
        If dtSubjectWiseMark.Rows.Count > 0 Then
            For intR As Integer = 0 To dtSubjectWiseMark.Rows.Count - 1
                If IsDBNull(dtSubjectWiseMark.Rows(intR)("Mark")) = False Then
                    decSubTotMark = (dtSubjectWiseMark.Rows(intR)("Mark") / dtSubjectWiseMark.Rows(intR)("TotalMaxMark")) * intMarksPercentage
                    dtSubjectWiseMark.Rows(intR)("TotalMark") = decSubTotMark
                Else
                    ' A missing mark is stored as an empty string so the summing loop below can
                    ' recognise and skip it.
                    dtSubjectWiseMark.Rows(intR)("TotalMark") = ""
                End If
            Next
            ' Resetting here has no effect on later sums, which use decOverallTot.
            decSubTotMark = 0
        End If

        If dtSubjectWiseMark.Rows.Count > 0 Then
            ' Distinct admission numbers taken from dtMarks, giving the students whose totals are
            ' rebuilt from the subject-wise rows.
            dtTemp1 = dtMarks.DefaultView.ToTable(True, "AdmissionNo")
            dtTemp1 = dtTemp1.DefaultView.ToTable
            If dtTemp1.Rows.Count > 0 Then
                For intR As Integer = 0 To dtTemp1.Rows.Count - 1
                    ' The admission number is compared without quotes, so the filter treats it as
                    ' a number.
                    drRow = dtSubjectWiseMark.Select("AdmissionNo=" & dtTemp1.Rows(intR)("AdmissionNo"))

                    If drRow.Count > 0 Then
                        dtTemp = drRow.CopyToDataTable
                        decOverallTot = 0
                        For I As Integer = 0 To dtTemp.Rows.Count - 1
                            ' Skips the empty-string placeholders for missing marks, so an absent
                            ' mark adds nothing rather than failing the conversion.
                            If dtTemp.Rows(I)("TotalMark") <> "" Then
                                decOverallTot += getTwoDecimals(dtTemp.Rows(I)("TotalMark"))
                            End If
                        Next

                        ' Row intR of dtMarks is paired with row intR of dtTemp1. This lines up
                        ' only while each admission number occurs once in dtMarks, because the
                        ' distinct copy then keeps the same order and count.
                        If IsDBNull(dtMarks.Rows(intR)("TotalMarks")) = False Then
                            dtMarks.Rows(intR)("TotalMarks") = decOverallTot
                            ' Students with no subject-wise rows skip this block and keep
                            ' TotalMarks 0 with no TotalPer or TotalGrade, which getFailedStudents
                            ' later treats as failed in overall mode.
                            dtMarks.Rows(intR)("TotalMaxMark") = decTotalAssessMark
                            dtMarks.Rows(intR)("TotalPer") = (decOverallTot / decTotalAssessMark) * 100
                            dtMarks.Rows(intR)("TotalGrade") = getGradeId(dtMarks.Rows(intR)("TotalPer"))
                        End If
                    End If
                    decOverallTot = 0
                Next

            End If
        End If

        ' Sorting the view and materialising it gives a table physically ordered by TotalMarks,
        ' highest first.
        dtMarks.DefaultView.Sort = "TotalMarks DESC"
        dtMarks = dtMarks.DefaultView.ToTable
        pgbRank.Value = 50
        Return dtMarks
    End Function
    ''' <summary>
    ''' Returns one row per student and subject, with the two grade columns aliased to
    ''' InternalPlusTerminal and InternalSlashTerminal. getFailedStudents can therefore read the
    ''' same names whichever source is selected.
    ''' </summary>
    Private Function subjectwiseInternalTerminal(ByVal tranObj As OleDbTransaction) As DataTable
        Dim strQuery, strAdmnNoQuery As String
        strQuery = ""
        ' Always excludes students without a division, and adds the AvoidAdmnNo exclusion only
        ' when that list is non-empty.
        strAdmnNoQuery = " Students.DivisionID Is Not NULL "
        If AvoidAdmnNo <> "" Then
            strAdmnNoQuery = strAdmnNoQuery & "AND ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & "))"
        End If

        Dim dtTemp As New DataTable
        ' Term mode reads the final term mark and its two grades; DISTINCT removes duplicate rows
        ' the joins may produce.
        If rbnTerm.Checked = True Then
            strQuery = "SELECT DISTINCT USACourseFinalOverAll.AdmissionNo, USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermMark AS TotalMark, 
                        USACourseFinalTerm.TermGradeId AS InternalPlusTerminal, USACourseFinalTerm.PromotionGradeId AS InternalSlashTerminal, 
                        USACourseSubjectAssessment.ConsiderPromotion, Students.CourseID, Students.DivisionID, USACourseFinalTerm.TermId, 
                        USASubjectMaster.SubjectStatus FROM USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN ((USACourseFinalOverAll 
                        INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) INNER JOIN USACourseFinalTerm 
                        ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = 
                        USACourseFinalOverAll.CourseSubjectId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = 
                        USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (((USACourseSubjectAssessment.ConsiderPromotion)='Y') AND ((Students.CourseID)=" & cboCourse.SelectedValue & ") AND 
                        ((Students.DivisionID) Is Not Null And (Students.DivisionID) In (" & CboDivison.Tag & ")) AND ((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") and 
                        " & strAdmnNoQuery & ") ORDER BY USACourseFinalOverAll.AdmissionNo;"


        ElseIf rbnPeriAssess.Checked = True Then
            ' Periodic-assessment mode reads the final periodic mark, with the internal grade and
            ' the total grade as the two grade columns.
            strQuery = "SELECT DISTINCT USAPeriodicAssessmentFinalMark.AdmissionNo, USAPeriodicAssessmentFinal.CourseSubjectId, 
                     Students.CourseID, Students.DivisionID, USACourseSubjectAssessment.ConsiderPromotion, USAPeriodicAssessmentFinalMark.PTInternalGradeId AS InternalSlashTerminal,
                     USAPeriodicAssessmentFinalMark.TotalGradeId AS InternalPlusTerminal, USASubjectMaster.SubjectStatus,USAPeriodicAssessmentFinalMark.TotalMark
                     FROM USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN ((USAPeriodicAssessmentFinal 
                     INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) 
                     INNER JOIN Students ON USAPeriodicAssessmentFinalMark.AdmissionNo = Students.AdmissionNo) ON USACourseSubject.CourseSubjectId = 
                     USAPeriodicAssessmentFinal.CourseSubjectId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = 
                     USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                     WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y')) AND Students.DivisionId in(" & CboDivison.Tag & ")
                     and " & strAdmnNoQuery


        Else
            ' Trial mode exposes the same GradeId under both aliases, so both promotion methods
            ' judge the same grade here.
            strQuery = "SELECT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark AS TotalMark, USACourseSubjectTrial.MaxMark AS TotalMaxMark, Students.DivisionID, USASubjectMaster.SubjectStatus, Students.CourseID, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntryDet.GradeId AS InternalPlusTerminal, USATrialMarkEntryDet.GradeId as InternalSlashTerminal
                      FROM (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                      WHERE (((Students.DivisionID) Is Not Null) AND ((Students.[DivisionId]) In (" & CboDivison.Tag & ")) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=(" & CboAssessType.SelectedValue & ")) AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y') AND " & strAdmnNoQuery & ");"
        End If
        dtTemp = getDataTable(strQuery, conSchool, tranObj)
        Return dtTemp
    End Function
    ''' <summary>
    ''' Loads totals with the routine matching the selected mode, then adds a Failed column set to
    ''' "Y" or "N". How that flag is decided depends on strPromotionSetting: the overall grade, or
    ''' every subject's grade under one of the two grade columns.
    ''' </summary>
    Private Function getFailedStudents(ByVal tranObj As OleDbTransaction) As DataTable
        Dim dtStud, dtTemp As New DataTable
        If rbnTerm.Checked = True Then
            dtStud = getTotalMarksForTerm(tranObj)
        ElseIf rbnPeriAssess.Checked = True Then
            dtStud = getTotalMarkForPeriodicAssessment(tranObj)
        Else
            dtStud = getTotalMarkForAssesment(tranObj)
        End If

        dtStud.Columns.Add("Failed")
        ' Assigns the shared dtGrade field, which is also read by grade helpers outside this
        ' method.
        dtGrade = getGrade(tranObj)
        ' Overall method: a student fails when TotalGrade is missing or falls among the grades
        ' below schoolMinPer. If dtGrade has no rows, Failed is left empty for every student.
        If CDbl(strPromotionSetting) = CDbl(Val(genumPromotionMethod.proMtOverAll)) Then
            If dtGrade.Rows.Count > 0 Then
                Dim drGrade() As DataRow
                ' Every grade whose MinPercentage is below schoolMinPer is a failing grade.
                drGrade = dtGrade.Select("MinPercentage<" & schoolMinPer)
                For I As Integer = 0 To dtStud.Rows.Count - 1
                    If IsDBNull(dtStud.Rows(I)("TotalGrade")) = False Then
                        If isFailingGrade(dtStud.Rows(I)("TotalGrade"), drGrade) Then
                            dtStud.Rows(I)("Failed") = "Y"
                        Else
                            dtStud.Rows(I)("Failed") = "N"
                        End If
                    Else
                        dtStud.Rows(I)("Failed") = "Y"
                    End If
                Next
            End If
            Return dtStud
        ElseIf CDbl(strPromotionSetting) = CDbl(Val(genumPromotionMethod.proMtInternalandTerminal)) Then
            '--------if find some faiulre record in Subject wise Grade table then fail the student
            dtTemp = subjectwiseInternalTerminal(tranObj)
            dtTemp.Columns.Add("Failed")

            If dtGrade.Rows.Count > 0 Then
                Dim drGrade() As DataRow
                ' Failing grades are those whose MinPercentage is below schoolMinPer, the same
                ' rule as in overall mode.
                drGrade = dtGrade.Select("MinPercentage<" & schoolMinPer)
                ' Sorting by admission number only orders the output; matching to subject rows is
                ' done by Select on each admission number.
                dtStud.DefaultView.Sort = "AdmissionNo ASC"
                dtStud = dtStud.DefaultView.ToTable
                For I As Integer = 0 To dtStud.Rows.Count - 1
                    Dim dr() As DataRow = dtTemp.Select("AdmissionNo=" & dtStud.Rows(I)("AdmissionNo"))
                    ' A student passes only with exactly one row per configured subject and no
                    ' null or failing InternalPlusTerminal grade. A missing or extra subject row
                    ' fails the student outright.
                    If dr.Length = dtSubject.Rows.Count Then
                        ' Guards the case where both dtSubject and the student's rows are empty;
                        ' such a student is failed.
                        If dr.Length > 0 Then
                            If dr.Any(Function(x) IsDBNull(x("InternalPlusTerminal")) OrElse isFailingGrade(x("InternalPlusTerminal"), drGrade)) Then
                                dtStud.Rows(I)("Failed") = "Y"
                            Else
                                dtStud.Rows(I)("Failed") = "N"
                            End If
                        Else
                            dtStud.Rows(I)("Failed") = "Y"
                        End If
                    Else
                        dtStud.Rows(I)("Failed") = "Y"
                    End If
                Next
            End If
            Return dtStud
        Else
            ' Any other promotion setting uses the same per-subject rule, but judged on
            ' InternalSlashTerminal.
            dtTemp = subjectwiseInternalTerminal(tranObj)
            dtTemp.Columns.Add("Failed")

            If dtGrade.Rows.Count > 0 Then
                Dim drGrade() As DataRow
                drGrade = dtGrade.Select("MinPercentage<" & schoolMinPer)
                dtStud.DefaultView.Sort = "AdmissionNo ASC"
                dtStud = dtStud.DefaultView.ToTable
                For I As Integer = 0 To dtStud.Rows.Count - 1
                    Dim dr() As DataRow = dtTemp.Select("AdmissionNo=" & dtStud.Rows(I)("AdmissionNo"))
                    If dr.Length = dtSubject.Rows.Count Then
                        If dr.Length > 0 Then
                            ' One null or failing grade in any subject is enough to fail the
                            ' student.
                            If dr.Any(Function(x) IsDBNull(x("InternalSlashTerminal")) OrElse isFailingGrade(x("InternalSlashTerminal"), drGrade)) Then
                                dtStud.Rows(I)("Failed") = "Y"
                            Else
                                dtStud.Rows(I)("Failed") = "N"
                            End If
                        Else
                            dtStud.Rows(I)("Failed") = "Y"
                        End If
                    Else
                        dtStud.Rows(I)("Failed") = "Y"
                    End If
                Next
            End If
            ' The progress bar is advanced only on this branch.
            pgbRank.Value = 65
            Return dtStud
        End If
    End Function
    ''' <summary>
    ''' Returns passing students with CourseRank and DivisionRank, followed by failed students
    ''' without ranks. Ranks are dense: tied totals share a rank and the next lower total gets the
    ''' next number, so totals 90, 90, 85 rank 1, 1, 2.
    ''' </summary>
    Private Function getCourseDivisionRank(ByVal tranObj As OleDbTransaction) As DataTable
        Dim dtRank As New DataTable
        dtRank = getFailedStudents(tranObj)
        ' Descending TotalMarks order is what the rank loops rely on, since a rank only rises when
        ' the total changes.
        dtRank.DefaultView.Sort = "TotalMarks DESC,Failed DESC"
        dtRank = dtRank.DefaultView.ToTable
        dtRank.Columns.Add("CourseRank")
        dtRank.Columns.Add("DivisionRank")
        Dim intRank As Integer = 1
        Dim decMark As Decimal
        Dim dtFail, dtNoFail As New DataTable
        Dim drFail() As DataRow
        ' Failed and passing rows are split into separate tables; a row whose Failed value is
        ' neither "Y" nor "N" goes into neither.
        drFail = dtRank.Select("Failed='Y'")
        If drFail.Length > 0 Then
            dtFail = drFail.CopyToDataTable
        End If
        Dim drNoFail() As DataRow = dtRank.Select("Failed='N'")
        If drNoFail.Length > 0 Then
            dtNoFail = drNoFail.CopyToDataTable
        End If
        If dtNoFail.Rows.Count > 0 Then
            ' The first and highest total seeds the comparison, so the first passing row gets rank
            ' 1.
            If IsDBNull(dtNoFail.Rows(0)("TotalMarks")) = False Then
                decMark = dtNoFail.Rows(0)("TotalMarks")
            End If
            For I As Integer = 0 To dtNoFail.Rows.Count - 1
                If IsDBNull(dtNoFail.Rows(I)("TotalMarks")) = False Then
                    ' An equal total keeps the current rank, and a different total raises it by
                    ' one, giving dense ranks without gaps.
                    If decMark = dtNoFail.Rows(I)("TotalMarks") Then
                        If dtNoFail.Rows(I)("Failed") = "N" Then
                            dtNoFail.Rows(I)("CourseRank") = intRank
                        End If
                    Else
                        decMark = dtNoFail.Rows(I)("TotalMarks")
                        If dtNoFail.Rows(I)("Failed") = "N" Then
                            intRank += 1
                            dtNoFail.Rows(I)("CourseRank") = intRank
                        End If
                    End If
                End If
            Next
        End If
        pgbRank.Value = 70
        'division rank generation start here
        Dim dtFailStend As New DataTable
        ' Starts as an empty copy of the passing table's columns and collects each division's
        ' ranked rows, before the failed rows are appended at the end.
        dtFailStend = dtNoFail.Clone
        ' Division ranks are computed over passing students only, and these rows already carry
        ' their CourseRank values.
        dtRank = dtNoFail
        Dim dtTempDiv As New DataTable
        dtTempDiv = dtRank.Clone
        Dim drTemp() As DataRow
        Dim decMarks As Decimal
        If dtRank.Rows.Count > 0 Then
            Dim intRank1 As Integer = 1
            dtRank.Merge(dtTempDiv)
            For intR As Integer = 0 To dtDivision.Rows.Count - 1
                ' Only divisions listed in dtDivision are ranked, so passing students in any other
                ' division are not carried into the result.
                drTemp = dtRank.Select("DivisionId=" & dtDivision.Rows(intR)("DivisionId"))

                If drTemp.Count > 0 Then
                    dtTempDiv = drTemp.CopyToDataTable

                    ' Each division's rows are re-sorted by total so the same dense-ranking loop
                    ' used course-wide can be applied.
                    dtTempDiv.DefaultView.Sort = "TotalMarks DESC"
                    dtTempDiv = dtTempDiv.DefaultView.ToTable
                    If IsDBNull(dtTempDiv.Rows(0)("TotalMarks")) = False Then
                        decMarks = dtTempDiv.Rows(0)("TotalMarks")
                    End If

                    For I As Integer = 0 To dtTempDiv.Rows.Count - 1
                        If IsDBNull(dtTempDiv.Rows(I)("TotalMarks")) = False Then
                            If decMarks = dtTempDiv.Rows(I)("TotalMarks") Then
                                If dtTempDiv.Rows(I)("Failed") = "N" Then
                                    dtTempDiv.Rows(I)("DivisionRank") = intRank1
                                End If
                            Else
                                decMarks = dtTempDiv.Rows(I)("TotalMarks")
                                If dtTempDiv.Rows(I)("Failed") = "N" Then
                                    intRank1 += 1
                                    dtTempDiv.Rows(I)("DivisionRank") = intRank1
                                End If
                            End If
                        End If
                    Next
                    ' Ranks restart at 1 for the next division.
                    intRank1 = 1
                    dtFailStend.Merge(dtTempDiv)
                End If
            Next
        End If
        pgbRank.Value = 75

        ' Failed students are appended last with empty rank columns, after every division's ranked
        ' rows.
        dtFailStend.Merge(dtFail)
        Return dtFailStend
    End Function
#End Region

End Class
