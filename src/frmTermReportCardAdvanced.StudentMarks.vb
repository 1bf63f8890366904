' Loads the data behind a term report card into form-level fields. It gathers assessment
' definitions and their maximum-mark totals per term, an internal-assessment legend, student
' personal details, optional subjects and per-term mark rows. Each method builds SQL from the
' selected course, division, term list (cboTerm.Tag, termArray) and the admission-number list
' strSelCont, then runs it through getDataTable on conSchool. getInternalFullName reads
' dtAssessments, so getInternalTerminalAssessments must run before it. getStudMarkDetails merges
' into dtStudentMarkDetails, which must already be a non-null table, and sets noData to report
' whether mark rows were found.
Imports eSSOnline.Common
Imports Microsoft.Reporting.WinForms
Imports System.Data.Common
Imports Newtonsoft.Json
Imports RALLEREL.Common
Imports System.Math

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    Private Sub getInternalTerminalAssessments()

        ' Every per-term, count and running total is zeroed first, so a term absent from termArray
        ' contributes 0 to the overall sums instead of a value left from an earlier run.
        internalTotal1 = 0
        terminalTotal1 = 0
        termTotal1 = 0
        internalTotal2 = 0
        terminalTotal2 = 0
        termTotal2 = 0
        internalTotal3 = 0
        terminalTotal3 = 0
        termTotal3 = 0
        t1InternalCount = 0
        t2InternalCount = 0
        t3InternalCount = 0
        t1TerminalCount = 0
        t2TerminalCount = 0
        t3TerminalCount = 0
        internalTotal = 0
        terminalTotal = 0
        termTotal = 0

        '*******For Overall Assessments*******

        strQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark,USACourseFinalTerm.TermId " &
                    ",USACourseSubjectAssessment.AssessmentOrder" &
                    " FROM ((((((USACourseFinalSetting " &
                    " INNER JOIN USACourseSubjectAssessment On USACourseFinalSetting.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId )" &
                    " INNER JOIN USACourseSubject On USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId  )" &
                    " INNER JOIN USACoursePart On USACourseSubject.CoursePartId=USACoursePart.CoursePartId   )" &
                    " INNER JOIN USACourseFinalOverAll On USACourseSubject.CourseSubjectId=USACourseFinalOverAll.CourseSubjectId  )" &
                    " INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId =USACourseFinalTerm.FinalId  )" &
                    " INNER JOIN USACourseFinalAssessment On USACourseFinalTerm.FinalTermId =USACourseFinalAssessment.FinalTermId    )" &
                    " INNER JOIN USAAssessmentMaster On (USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId) " &
                    " AND (USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)  " &
                    " WHERE CourseId=" & cboCourse.SelectedValue & "  And ConsiderPromotion='Y'  " &
                    " And USACourseFinalTerm.TermId in (" & cboTerm.Tag & " )" &
                    " ORDER BY USACourseFinalTerm.TermId,USACourseSubjectAssessment.AssessmentOrder  "

        ' DISTINCT spans MaxMark and AssessmentOrder as well as AssessmentId, so one assessment
        ' can yield several rows when subjects give it different max marks or orders. Rows come
        ' ordered by term, then assessment order.
        dtAssessments = getDataTable(strQry, conSchool)

        ' The running totals are reset per term because they are reused as scratch values before
        ' being copied into the term's own slot below.
        For pindex As Integer = 0 To termArray.Length - 1
            internalTotal = 0
            terminalTotal = 0
            termTotal = 0

            Dim tId As Long = termArray(pindex)
            Dim resultsTerm() As DataRow = dtAssessments.Select("TermId = " & termArray(pindex) & "")

            If resultsTerm.Length > 0 Then
                ' Rows are grouped by AssessmentId and the first of each group is kept, which is
                ' the one with the lowest assessment order because of the query's ORDER BY.
                Dim resultsTermD = From row In resultsTerm
                                   Group By GroupKey = row.Field(Of Integer)("AssessmentId") Into group
                                   Select group.First()

                ' A count mismatch means some assessment had duplicate rows. Example: assessment 5
                ' listed with MaxMark 20 in one subject and 25 in another gives 2 rows but 1
                ' group, so diffWeightageP1 becomes True and only the first row's 20 is totalled.
                If resultsTerm.Count <> resultsTermD.Count Then
                    diffWeightageP1 = True
                    resultsTerm = resultsTermD.ToArray()

                End If

            End If
            ' Internal (type 'I') rows for this term are de-duplicated by AssessmentId the same
            ' way, so the counts below are distinct assessments, not subject rows.
            Dim resultsInternal() As DataRow = dtAssessments.Select("TermId =" & termArray(pindex) & "And AssessmentType ='I'")
            If resultsInternal.Length > 0 Then
                Dim resultsInternalD = From row In resultsInternal
                                       Group By GroupKey = row.Field(Of Integer)("AssessmentId") Into group
                                       Select group.First()
                resultsInternal = resultsInternalD.ToArray()
            End If

            Dim resultsTerminal() As DataRow = dtAssessments.Select("TermId =" & termArray(pindex) & "And AssessmentType ='E'")
            If resultsTerminal.Length > 0 Then
                Dim resultsTerminalD = From row In resultsTerminal
                                       Group By GroupKey = row.Field(Of Integer)("AssessmentId") Into group
                                       Select group.First()
                resultsTerminal = resultsTerminalD.ToArray()
            End If

            ' Counts land in the slot whose term constant matches. A term id equal to none of
            ' gcnstTerm1Id, gcnstTerm2Id or gcnstTerm3Id leaves every slot at zero.
            If termArray(pindex) = gcnstTerm1Id Then
                t1InternalCount = resultsInternal.Length
            End If
            If termArray(pindex) = gcnstTerm2Id Then
                t2InternalCount = resultsInternal.Length
            End If
            If termArray(pindex) = gcnstTerm3Id Then
                t3InternalCount = resultsInternal.Length
            End If
            If termArray(pindex) = gcnstTerm1Id Then
                t1TerminalCount = resultsTerminal.Length
            End If
            If termArray(pindex) = gcnstTerm2Id Then
                t2TerminalCount = resultsTerminal.Length
            End If
            If termArray(pindex) = gcnstTerm3Id Then
                t3TerminalCount = resultsTerminal.Length
            End If

            If resultsTerm.Length > 0 Then

                Dim i As Integer

                ' Any type other than "I" is added to the terminal total. Example: internals of 10
                ' and 10 plus an 'E' of 80 give internal 20, terminal 80 and term 100.
                For i = 0 To resultsTerm.Length - 1
                    'Total internal and terminal
                    If resultsTerm(i)("AssessmentType") = "I" Then
                        internalTotal += Val(resultsTerm(i)("MaxMark"))

                    Else
                        terminalTotal += Val(resultsTerm(i)("MaxMark"))
                    End If
                    'Total Mark
                    termTotal += Val(resultsTerm(i)("MaxMark"))
                Next
            End If

            ' The term's totals are rounded through getTwoDecimals into its numbered fields.
            ' Totals for a term id outside the three constants are computed but discarded.
            If tId = gcnstTerm1Id Then
                internalTotal1 = getTwoDecimals(internalTotal)
                terminalTotal1 = getTwoDecimals(terminalTotal)
                termTotal1 = getTwoDecimals(termTotal)
            ElseIf tId = gcnstTerm2Id Then
                internalTotal2 = getTwoDecimals(internalTotal)
                terminalTotal2 = getTwoDecimals(terminalTotal)
                termTotal2 = getTwoDecimals(termTotal)
            ElseIf tId = gcnstTerm3Id Then
                internalTotal3 = getTwoDecimals(internalTotal)
                terminalTotal3 = getTwoDecimals(terminalTotal)
                termTotal3 = getTwoDecimals(termTotal)
            End If

        Next

        ' Overall totals are the sums of the three term slots; unselected terms add 0 because of
        ' the reset at the top.
        OverallinternalTotal = internalTotal1 + internalTotal2 + internalTotal3
        OveralterminallTotal = terminalTotal1 + terminalTotal2 + terminalTotal3
        OveralltermTotal = termTotal1 + termTotal2 + termTotal3

        '*******For Additional (Not Considering In Promotion) Assessments*******

        strQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark" &
                    ",USACourseSubjectAssessment.AssessmentOrder,USACourseFinalTerm.TermId" &
                    " FROM ((((((( USACourseFinalSetting " &
                    " INNER JOIN USACourseSubjectAssessment On USACourseFinalSetting.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId )" &
                    " INNER JOIN USACourseSubject On USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId  )" &
                    " INNER JOIN USACoursePart On USACourseSubject.CoursePartId=USACoursePart.CoursePartId   )" &
                    " INNER JOIN USACourseFinalOverAll On USACourseSubject.CourseSubjectId=USACourseFinalOverAll.CourseSubjectId  )" &
                    " INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId =USACourseFinalTerm.FinalId  )" &
                    " INNER JOIN USACourseFinalAssessment On USACourseFinalTerm.FinalTermId =USACourseFinalAssessment.FinalTermId    )" &
                    " INNER JOIN USAAssessmentMaster On (USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId) " &
                    " AND (USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)  )" &
                    " WHERE CourseId=" & cboCourse.SelectedValue & "  And ConsiderPromotion='N'  " &
                    " And USACourseFinalTerm.TermId IN(" & cboTerm.Tag & ")" &
                    " ORDER BY USACourseSubjectAssessment.AssessmentOrder; "

        ' Assessments not counted for promotion (ConsiderPromotion='N') are only loaded here,
        ' ordered by assessment order across all selected terms. They are neither de-duplicated
        ' nor totalled in this method.
        dtAssessmentsAdditional = getDataTable(strQry, conSchool)

    End Sub

    ''' <summary>
    ''' Builds internalFullName as a legend of "Short : Name" pairs for every distinct internal
    ''' assessment across all terms in dtAssessments.
    ''' </summary>
    Private Sub getInternalFullName()
        Dim dtTemp As New DataTable
        Dim resultsInternal() As DataRow
        Dim dtInternalDistinct As New DataTable

        resultsInternal = dtAssessments.Select("AssessmentType='I'")
        ' With no internal assessments the method returns early, leaving internalFullName as it
        ' was rather than clearing it.
        If IsNothing(resultsInternal) Or resultsInternal.Length = 0 Then
            Exit Sub
        End If

        'Distinct
        Dim resultsInternalD = From row In resultsInternal
                               Group By GroupKey = row.Field(Of Integer)("AssessmentId") Into group
                               Select group.First()
        ' CopyToDataTable needs at least one row, which the early exit above guarantees.
        dtInternalDistinct = resultsInternalD.CopyToDataTable()

        internalFullName = ""

        If dtInternalDistinct.Rows.Count > 0 Then
            For i As Integer = 0 To dtInternalDistinct.Rows.Count - 1
                internalFullName += dtInternalDistinct.Rows(i)("AssessmentShort") & " : " & dtInternalDistinct.Rows(i)("AssessmentName") & " , "
            Next
        End If

        ' Each pair ends with " , ", and removing the last two characters drops only the comma and
        ' its leading space. For example, "T1 : Test1 , " becomes "T1 : Test1 " with a trailing
        ' space.
        If internalFullName.Length > 2 Then
            internalFullName = internalFullName.Substring(0, internalFullName.Length - 2)
        End If

    End Sub

    ''' <summary>
    ''' Fetches personal details for the selected students. The registration data comes from the
    ''' source named in dbStudentstr, and Divisions and Relations are joined in. Because all three
    ''' joins are inner joins, a student missing a division, relation or registration row is left
    ''' out. Rows are ordered by class number, then name.
    ''' </summary>
    Private Sub getStudentDetails()
        strQry = "SELECT Students.AdmissionNo, Students.Name, Students.AdmissionNoActual, Students.ClassNo, " &
                  "Students.DivisionID, Divisions.Description as Class, Students.GName, Students.GRelationID, " &
                  "Relations.Description as Relation,reg.DOB,reg.MotherName,FatherName " &
                  "FROM (((Students " &
                  "INNER JOIN Divisions ON Divisions.DivisionId=Students.DivisionID)" &
                  "INNER JOIN Relations ON Relations.RelationID = Students.GRelationID)" &
                  "INNER JOIN  (SELECT *  FROM " & dbStudentstr & " ) AS reg ON Students.AdmissionNo= reg.AdmissionNo) " &
                  "WHERE Students.AdmissionNo IN(" & strSelCont & ") " &
                  "ORDER BY Students.ClassNo,Students.Name"

        ' strSelCont is inserted directly into the IN list, so it must be a non-empty,
        ' comma-separated list of admission numbers.
        dtStudentPersonalDetails = getDataTable(strQry, conSchool)

    End Sub

    ''' <summary>
    ''' Loads each selected student's chosen optional subjects for the current course, giving one
    ''' row per student option with the subject's name and short name.
    ''' </summary>
    Private Sub getStudOptionSubject()

        strQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName," &
                  "USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId" &
                  " FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) " &
                  " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId " &
                  " WHERE  USACoursePart.CourseId= " & cboCourse.SelectedValue & " AND USAStudentOptions.AdmissionNo IN (" & strSelCont & ")"


        dtStudentOptionDetails = getDataTable(strQry, conSchool)

    End Sub

    ''' <summary>
    ''' Gathers mark rows term by term into one table per term, then merges them into
    ''' dtStudentMarkDetails.
    ''' </summary>
    Private Sub getStudMarkDetails()
        Dim dtTerm As List(Of DataTable) = New List(Of DataTable)

        ' Each query is filtered by course, a single term, division and the selected students. The
        ' grade tables are left-joined, so a missing grade id yields a null grade name instead of
        ' dropping the mark row.
        For i As Integer = 0 To termArray.Length - 1

            strQry = " SELECT USACourseFinalOverAll.AdmissionNo,Name,USAAssessmentMaster.AssessmentId,AssessmentName,AssessmentType," &
                        "USACourseFinalAssessment.AssessmentGradeId,USACourseSubject.CourseSubjectId," &
                        "USACourseSubject.SubjectId,SubjectName,Mark,MaxMark,InternalMark,InternalMarkInPer,InternalMaxMark,TerminalMark," &
                        "TerminalMarkInPer,TerminalMaxMark,TermMark,TermMarkInPer,TermMaxMark,ConsiderPromotion,InternalGrade.GradeName AS InternalGrade," &
                        "TerminalGrade.GradeName AS TerminalGrade, TermGrade.GradeName AS  TermGrade,PromotionGrade.GradeName AS PromotionGrade," &
                        "Attendance,PromotionGradeId,TermGradeId,USACourseFinalTerm.InternalGradeId, USACourseFinalTerm.TerminalGradeId," &
                        "USACourseFinalTerm.TermId" &
                        " FROM ((((((((((( USACourseFinalOverAll " &
                        " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) " &
                        " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId)" &
                        " INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId = USACourseSubject.CourseSubjectId)" &
                        " INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)" &
                        " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo)" &
                        " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)" &
                        " INNER JOIN USAAssessmentMaster ON USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)" &
                        " INNER JOIN USACourseSubjectAssessment ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                        " AND (USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId))" &
                        " LEFT JOIN USAGradeMaster AS InternalGrade ON USACourseFinalTerm.InternalGradeId=InternalGrade.GradeId)" &
                        " LEFT JOIN USAGradeMaster AS TerminalGrade ON USACourseFinalTerm.TerminalGradeId=TerminalGrade.GradeId)" &
                        " LEFT JOIN USAGradeMaster AS TermGrade ON USACourseFinalTerm.TermGradeId=TermGrade.GradeId)" &
                        " LEFT JOIN USAGradeMaster AS  PromotionGrade ON USACourseFinalTerm.PromotionGradeId=PromotionGrade.GradeId" &
                        " WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND TermId = (" & termArray(i) & ")" &
                        " AND DivisionID = " & cboDivision.SelectedValue & " AND USACourseFinalOverAll.AdmissionNo IN (" & strSelCont & ") " &
                        " ORDER BY USACourseFinalOverAll.AdmissionNo,USACourseSubject.SubjectId,USAAssessmentMaster.AssessmentId ;"

            ' Naming each table after its term id keeps the per-term tables distinct before they
            ' are merged.
            Dim dtT = New DataTable("DataTable_" & termArray(i))
            dtT.Merge(getDataTable(strQry, conSchool))
            ' The first term with no mark rows sets noData, shows a message and stops the loop.
            ' Later terms are not queried, so noData reflects only the last term examined.
            If dtT.Rows.Count > 0 Then
                noData = False
                dtTerm.Add(dtT)
            Else
                noData = True
                uMsgE("Mark Entry not generated for Term-" & termArray(i) & "")
                Exit For
            End If
        Next
        ' Merging happens after the loop, so terms collected before an empty one are still merged
        ' even when noData is True. Callers must check noData rather than the row count.
        For Each dtT In dtTerm
            dtStudentMarkDetails.Merge(dtT)
        Next
    End Sub


End Class
