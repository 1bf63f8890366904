' Loads the data for a two-term report card into form-level tables and totals: subject lists split
' by the promotion flag, assessment maximum-mark totals per term, student personal details, option
' subjects, marks with grade names, and a scholastic grade legend. Each method builds a query from
' the course, division and term combo boxes and the global term and part constants, runs it
' through getDataTable on conSchool, and stores the result in a shared field that later
' report-building code reads. The student-bound queries need strSelStudCont to already hold a list
' that is valid inside an IN clause. getStudMarkDetails also sets the noData and noDataGradeOnly
' flags that tell callers whether there is anything to print.
Imports System.Math

Imports Microsoft.Reporting.WinForms

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region


#Region "Detail Retrieve of Term1"

    ''' <summary>
    ''' Runs three subject queries for part 1 of the selected course, each limited to report-card
    ''' subjects and ordered by SlOrder. The first always uses term 1 alone, whatever the
    ''' single-term setting.
    ''' </summary>
    Private Sub getSubjectsTerm1()
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' AND USACourseSubjectTrial.TermId=" & gcnstTerm1Id & " AND ConsiderPromotion='Y' " & " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & " ORDER BY USACourseSubject.SlOrder;"
        ' dtSubjects holds only subjects with ConsiderPromotion='Y' that have a term 1 trial.
        dtSubjects = getDataTable(strQry, conSchool, Nothing)

        ' The query already keeps only ConsiderPromotion='Y', so this count equals the number of
        ' rows in dtSubjects. It is kept separately in promotionalSubjectCount.
        Dim rows() As DataRow = dtSubjects.Select("ConsiderPromotion='Y'")
        promotionalSubjectCount = rows.Length

        Dim strSingleOrBothTerm As String = ""
        ' Single-term mode applies only when both flags are true. In that mode the additional and
        ' all-subject queries use cboTerm's term. Otherwise they span both term constants, unlike
        ' the first query above.
        If confirmCourse9Or10 And showSingleTermFor9And10 Then
            strSingleOrBothTerm = " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & ""
        Else
            strSingleOrBothTerm = " AND USACourseSubjectTrial.TermId in (" & gcnstTerm1Id & "," & gcnstTerm2Id & ")"
        End If

        ' Non-promotional subjects (ConsiderPromotion='N') for the chosen term scope, stored in
        ' dtSubjectAdditional.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' " & strSingleOrBothTerm & " AND ConsiderPromotion='N' " & " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & " ORDER BY USACourseSubject.SlOrder;"
        dtSubjectAdditional = getDataTable(strQry, conSchool, Nothing)

        ' TermId is both selected and grouped here. A subject with trials in both terms therefore
        ' gives two rows, one per term. ConsiderPromotion DESC puts 'Y' subjects before 'N' ones,
        ' and SlOrder orders them within each group.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder ,USACourseSubjectTrial.TermId
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' " & strSingleOrBothTerm & " " & " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder,USACourseSubjectTrial.TermId " & " ORDER BY ConsiderPromotion DESC,USACourseSubject.SlOrder;"
        dtAllSubjects = getDataTable(strQry, conSchool, Nothing)

    End Sub

    ''' <summary>
    ''' Sums maximum marks of promotional assessments into per-term totals, internal and terminal
    ''' splits, and a combined total. It also loads the non-promotional assessments for display.
    ''' </summary>
    Private Sub getInternalTerminalAssessmentsTerm1()

        ' These totals are form-level fields. Without this reset, a second call would add onto the
        ' previous run's sums.
        hfTotal = 0
        annualTotal = 0
        term1Total = 0
        term2Total = 0
        internalTotalTerm1 = 0
        internalTotalTerm2 = 0
        terminalTotalTerm1 = 0
        terminalTotalTerm2 = 0
        termTotal = 0

        ' Only assessments with ConsiderPromotion='Y' in term 1 or term 2 are returned, ordered by
        ' term and then AssessmentOrder. DISTINCT covers AssessmentId, MaxMark, TermId and
        ' AssessmentOrder among the columns. Identical assessment rows shared by several subjects
        ' therefore add their MaxMark once, while differing MaxMark values give separate rows.
        strQry = " Select DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark,USACourseFinalTerm.TermId ,USACourseSubjectAssessment.AssessmentOrder
                    FROM ((((((USACourseFinalSetting 
                    INNER JOIN USACourseSubjectAssessment On USACourseFinalSetting.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId )
                    INNER JOIN USACourseSubject On USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId  )
                    INNER JOIN USACoursePart On USACourseSubject.CoursePartId=USACoursePart.CoursePartId   )
                    INNER JOIN USACourseFinalOverAll On USACourseSubject.CourseSubjectId=USACourseFinalOverAll.CourseSubjectId  )
                    INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId =USACourseFinalTerm.FinalId  )
                    INNER JOIN USACourseFinalAssessment On USACourseFinalTerm.FinalTermId =USACourseFinalAssessment.FinalTermId    )
                    INNER JOIN USAAssessmentMaster On (USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId) 
                    AND (USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)  
                    WHERE CourseId=" & cboCourse.SelectedValue & "  And ConsiderPromotion='Y'  
                    And USACourseFinalTerm.TermId in (" & gcnstTerm1Id & "," & gcnstTerm2Id & " )
                    ORDER BY USACourseFinalTerm.TermId,USACourseSubjectAssessment.AssessmentOrder  "
        dtAssessments = getDataTable(strQry, conSchool, Nothing)


        If dtAssessments.Rows.Count > 0 Then
            For l As Integer = 0 To CInt(dtAssessments.Rows.Count) - 1

                ' The query allows only the two term constants, so any row that is not term 1 is
                ' treated as term 2.
                If dtAssessments.Rows(l)("TermId") = gcnstTerm1Id Then

                    ' Example for term 1 with an internal assessment of 20 and an exam of 80:
                    ' term1Total becomes 100, internalTotalTerm1 20, terminalTotalTerm1 and
                    ' hfTotal 80, and termTotal 100.
                    term1Total += Val(dtAssessments.Rows(l)("MaxMark"))

                    ' Assessment type "E" counts as terminal and also feeds hfTotal. Every other
                    ' type counts as internal.
                    If dtAssessments.Rows(l)("AssessmentType") = "E" Then
                        hfTotal += Val(dtAssessments.Rows(l)("MaxMark"))
                        terminalTotalTerm1 += Val(dtAssessments.Rows(l)("MaxMark"))
                    Else
                        internalTotalTerm1 += Val(dtAssessments.Rows(l)("MaxMark"))
                    End If
                    ' termTotal gathers both terms, so in the example above adding a 100-mark term
                    ' 2 would make it 200.
                    termTotal += Val(dtAssessments.Rows(l)("MaxMark"))
                Else
                    ' Term 2 mirrors term 1, with terminal marks also added to annualTotal instead
                    ' of hfTotal.
                    term2Total += Val(dtAssessments.Rows(l)("MaxMark"))

                    If dtAssessments.Rows(l)("AssessmentType") = "E" Then
                        annualTotal += Val(dtAssessments.Rows(l)("MaxMark"))
                        terminalTotalTerm2 += Val(dtAssessments.Rows(l)("MaxMark"))
                    Else
                        internalTotalTerm2 += Val(dtAssessments.Rows(l)("MaxMark"))
                    End If
                    termTotal += Val(dtAssessments.Rows(l)("MaxMark"))
                End If
            Next

        End If

        ' getTwoDecimals is applied only after all rows are summed, so it runs once on each final
        ' total rather than on each row.
        internalTotalTerm1 = getTwoDecimals(internalTotalTerm1)
        internalTotalTerm2 = getTwoDecimals(internalTotalTerm2)
        terminalTotalTerm1 = getTwoDecimals(terminalTotalTerm1)
        terminalTotalTerm2 = getTwoDecimals(terminalTotalTerm2)
        termTotal = getTwoDecimals(termTotal)

        hfTotal = getTwoDecimals(hfTotal)
        annualTotal = getTwoDecimals(annualTotal)
        term1Total = getTwoDecimals(term1Total)
        term2Total = getTwoDecimals(term2Total)

        ' Non-promotional assessments for both terms are ordered only by AssessmentOrder, so term
        ' 1 and term 2 rows can interleave. They go into dtAssessmentsAdditional without adding to
        ' any total.
        strQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark ,USACourseFinalTerm.TermId ,USACourseSubjectAssessment.AssessmentOrder
                    FROM ((((((USACourseFinalSetting 
                    INNER JOIN USACourseSubjectAssessment On USACourseFinalSetting.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId )
                    INNER JOIN USACourseSubject On USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId  )
                    INNER JOIN USACoursePart On USACourseSubject.CoursePartId=USACoursePart.CoursePartId   )
                    INNER JOIN USACourseFinalOverAll On USACourseSubject.CourseSubjectId=USACourseFinalOverAll.CourseSubjectId  )
                    INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId =USACourseFinalTerm.FinalId  )
                    INNER JOIN USACourseFinalAssessment On USACourseFinalTerm.FinalTermId =USACourseFinalAssessment.FinalTermId    )
                    INNER JOIN USAAssessmentMaster On (USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId) 
                    AND (USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)  
                    WHERE CourseId=" & cboCourse.SelectedValue & "  And ConsiderPromotion='N'  
                    And USACourseFinalTerm.TermId in (" & gcnstTerm1Id & "," & gcnstTerm2Id & " )
                    ORDER BY USACourseSubjectAssessment.AssessmentOrder "
        dtAssessmentsAdditional = getDataTable(strQry, conSchool, Nothing)

    End Sub

    ''' <summary>
    ''' Loads each selected student's admission data, class, guardian relation and registration
    ''' fields from the table or query named in dbStudentstr. Because every join is INNER, a student
    ''' missing a division, a relation or a registration row is left out. Rows are ordered by class
    ''' number and then name.
    ''' </summary>
    Private Sub getStudentDetails()
        strQry = "SELECT Students.AdmissionNo, Students.Name, Students.AdmissionNoActual, Students.ClassNo, Students.DivisionID, Divisions.Description as Class, Students.GName, Students.GRelationID, Relations.Description as Relation,reg.DOB,reg.MotherName,FatherName FROM
                  (((Students INNER JOIN Divisions ON Divisions.DivisionId=Students.DivisionID)
                  INNER JOIN Relations ON Relations.RelationID = Students.GRelationID)
                  INNER JOIN  (SELECT *  FROM " & dbStudentstr & " ) AS reg ON Students.AdmissionNo= reg.AdmissionNo) WHERE Students.AdmissionNo IN(" & strSelStudCont & ") ORDER BY Students.ClassNo,Students.Name"

        dtStudentPersonalDetails = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Lists each selected student's chosen option subjects within the selected course, with no
    ''' term or division filter.
    ''' </summary>
    Private Sub getStudOptionSubject()
        strQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                  WHERE  USACoursePart.CourseId= " & cboCourse.SelectedValue & " AND USAStudentOptions.AdmissionNo IN (" & strSelStudCont & ")"

        dtStudentOptionDetails = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Loads every assessment mark for the selected students, course and division within the term
    ''' scope. It then sets noData, and in grade-only mode noDataGradeOnly, from what came back.
    ''' </summary>
    Private Sub getStudMarkDetails()
        Dim strSingleOrBothTerm As String = ""
        ' This uses the same single-term rule as getSubjectsTerm1: cboTerm's term only when both
        ' flags are true, otherwise both terms.
        If showSingleTermFor9And10 And confirmCourse9Or10 Then
            strSingleOrBothTerm = "AND ((USACourseFinalTerm.TermId) in(" & cboTerm.SelectedValue & "))"
        Else
            strSingleOrBothTerm = "AND ((USACourseFinalTerm.TermId) in(" & gcnstTerm1Id & "," & gcnstTerm2Id & "))"
        End If

        ' The four grade-name lookups use LEFT JOIN, so a mark row is kept even when its internal,
        ' terminal, term or promotion grade id is null. The matching grade name is then null. Rows
        ' are ordered by term, admission number, subject and assessment.
        strQry = "SELECT USACourseFinalOverAll.AdmissionNo, Students.Name, USAAssessmentMaster.AssessmentId, 
                    USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentType, USACourseSubject.CourseSubjectId, 
                    USACourseSubject.SubjectId, USACourseFinalAssessment.Mark, USACourseFinalAssessment.AssessmentGradeId  , USACourseFinalAssessment.MaxMark, USACourseFinalTerm.TermId,
                    USACourseFinalTerm.InternalMark, USACourseFinalTerm.InternalMaxMark, USACourseFinalTerm.InternalMarkInPer, 
                    USACourseFinalTerm.TerminalMark, USACourseFinalTerm.TerminalMaxMark, USACourseFinalTerm.TerminalMarkInPer, 
                    USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMaxMark, USACourseFinalTerm.TermMarkInPer, USACourseFinalAssessment.Attendance, 
                    USAGradeMaster.GradeName AS InternalGrade, USAGradeMaster_1.GradeName AS TerminalGrade, USAGradeMaster_2.GradeName AS TermGrade, 
                    USAGradeMaster_3.GradeName AS PromotionGrade, USACourseSubjectAssessment.ConsiderPromotion,PromotionGradeId,TermGradeId , USACourseFinalTerm.InternalGradeId, USACourseFinalTerm.TerminalGradeId
                    FROM (USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN (((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) 
                    INNER JOIN ((((USACourseFinalTerm LEFT JOIN USAGradeMaster ON USACourseFinalTerm.InternalGradeId = USAGradeMaster.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USACourseFinalTerm.TerminalGradeId = USAGradeMaster_1.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_2 ON USACourseFinalTerm.TermGradeId = USAGradeMaster_2.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_3 ON USACourseFinalTerm.PromotionGradeId = USAGradeMaster_3.GradeId) ON USACourseFinalOverAll.FinalId 
                    = USACourseFinalTerm.FinalId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseFinalAssessment ON USAAssessmentMaster.AssessmentId = 
                    USACourseFinalAssessment.AssessmentId) ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = 
                    USACourseFinalOverAll.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USACourseSubjectAssessment 
                    ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USAAssessmentMaster.AssessmentId = 
                    USACourseSubjectAssessment.AssessmentId)
                    WHERE (((USACourseFinalOverAll.AdmissionNo) In (" & strSelStudCont & ")) AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") " & strSingleOrBothTerm & " 
                    AND ((Students.DivisionId)=" & cboDivision.SelectedValue & "))
                    ORDER BY USACourseFinalTerm.TermId,USACourseFinalOverAll.AdmissionNo, USACourseSubject.SubjectId, USAAssessmentMaster.AssessmentId;"

        dtStudentMarkDetails = getDataTable(strQry, conSchool, Nothing)

        ' An empty result sets noData. In that case and in the mark-entry case, noDataGradeOnly
        ' keeps whatever value it had before.
        If dtStudentMarkDetails.Rows.Count > 0 Then
            ' In grade-only mode, each term must have at least one row with a non-null
            ' AssessmentGradeId. Example: term 1 has a grade in one row but every term 2 row is
            ' null, so the count ends at 0 and noDataGradeOnly becomes True.
            If chkGradeOnly.Checked Then
                ' ToTable with distinct=True gives one row per TermId present in the marks.
                Dim dtTerm As DataTable = dtStudentMarkDetails.DefaultView.ToTable(True, "TermId")
                Dim rowM() As DataRow
                Dim studMarkEntryCount As Integer = 0
                For i As Integer = 0 To dtTerm.Rows.Count - 1
                    studMarkEntryCount = 0
                    ' The filter uses the term id as a bare number, which matches the numeric
                    ' TermId column.
                    rowM = dtStudentMarkDetails.Select("TermId=" & dtTerm.Rows(i)("TermId"))
                    If rowM.Length > 0 Then
                        For j As Integer = 0 To rowM.Length - 1
                            If Not IsDBNull(rowM(j)("AssessmentGradeId")) Then
                                studMarkEntryCount = studMarkEntryCount + 1
                                ' One graded row is enough to prove the term has entries, so the
                                ' scan stops there.
                                Exit For
                            End If
                        Next
                    End If
                    ' The first term with no grades decides the result, so the remaining terms are
                    ' skipped.
                    If studMarkEntryCount = 0 Then
                        Exit For
                    End If
                Next
                ' dtTerm has at least one row here because the marks table is non-empty, so the
                ' count always reflects a term that was examined.
                If studMarkEntryCount = 0 Then
                    noDataGradeOnly = True
                    noData = False
                Else
                    noDataGradeOnly = False
                    noData = False
                End If
            Else
                noData = False
            End If
        Else
            noData = True
        End If
    End Sub

    ''' <summary>
    ''' Finds the grade type used by the course's part 1 term 1 trials and builds a one-line legend
    ''' of that type's grades and percentage ranges in gradeValue_Scholastic.
    ''' </summary>
    Private Sub getGradeTypeCholasticTerm1()
        ' A fresh empty table keeps the row-count check below valid when no grade type is found
        ' and the second query never runs.
        dtGradeDetails_Scholastic = New DataTable

        strQry = " Select DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, " &
                 " USACoursePart.PartId, USACourseSubjectTrial.TrialId " &
                 " FROM ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                 " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" &
                 " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USACoursePart.PartId)=" & gcnstPart1Id & "));"

        dtGradeType_Scholastic = getDataTable(strQry, conSchool, Nothing)

        If dtGradeType_Scholastic.Rows.Count > 0 Then
            ' Only the first row's GradeTypeId is used. Any other grade type among the trial rows
            ' is ignored. No ORDER BY is given, so grades appear in the order the database returns
            ' them.
            strQry = "Select USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Scholastic.Rows(0).Item("GradeTypeId")
            dtGradeDetails_Scholastic = getDataTable(strQry, conSchool, Nothing)
        End If

        ' With two grades the result reads like "Scholastic :-A : 90-100, B : 75-89". If no grades
        ' are found, only the prefix remains.
        gradeValue_Scholastic = "Scholastic :-"
        If dtGradeDetails_Scholastic.Rows.Count > 0 Then
            For x As Integer = 0 To dtGradeDetails_Scholastic.Rows.Count - 1
                gradeValue_Scholastic += dtGradeDetails_Scholastic.Rows(x)("GradeName") & " : " & dtGradeDetails_Scholastic.Rows(x)("MinPercentage") & "-" & dtGradeDetails_Scholastic.Rows(x)("MaxPercentage")
                ' A separator is added after every entry except the last, so the legend has no
                ' trailing comma.
                If x <> dtGradeDetails_Scholastic.Rows.Count - 1 Then
                    gradeValue_Scholastic += ", "
                End If
            Next
        End If

    End Sub

#End Region

End Class
