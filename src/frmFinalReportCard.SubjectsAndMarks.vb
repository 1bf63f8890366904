' Loads, for the course chosen in cboCourse, the data a final report card is built from: the
' subject lists, the max-mark totals per term and assessment type, student personal details,
' optional subjects, per-assessment marks and the scholastic grade legend. Each method builds an
' SQL string from combo box values, the gcnstTerm1Id, gcnstTerm2Id and gcnstPart1Id constants and
' the comma-separated admission number list strSelStudCont. It runs that string through
' getDataTable on conSchool and stores the result in a form-level DataTable, total or string that
' the rest of the class reads. All of them write their query into the shared strQry field, so each
' call replaces the previous query text. When confirmCourse9Or10 and showSingleTermFor9And10 are
' both True, the term filter for additional subjects, all subjects and student marks narrows to
' cboTerm's selected term; otherwise it covers both terms.
Imports System.Data.OleDb

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form


    'Datatables Used

    Private Sub getSubjectsTerm1()
        ' Both branches below assign this, so the empty starting value is never used in a query.
        Dim additionalSubjectsCondition As String = ""

        'Getting Promotional Subjects
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' AND USACourseSubjectTrial.TermId=" & gcnstTerm1Id & " AND ConsiderPromotion='Y' " &
                    " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                    " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " &
                    " ORDER BY USACourseSubject.SlOrder;"


        ' dtSubjects holds promotional subjects that have a Term 1 trial in Part 1, ordered by
        ' SlOrder. The query groups by course subject, so several matching assessments or trials
        ' still give one row per subject. The single-term flags do not change this query.
        dtSubjects = getDataTable(strQry, conSchool, Nothing)
        ' The WHERE clause already keeps only ConsiderPromotion='Y', so this count equals the
        ' number of rows in dtSubjects.
        Dim rows As DataRow() = dtSubjects.Select("ConsiderPromotion='Y'")
        promotionalSubjectCount = rows.Length


        ' Both flags must be True to restrict to one term. cboTerm.SelectedValue is placed
        ' straight into the SQL, so it must be a numeric term id. If its value is T, the condition
        ' becomes " AND USACourseSubjectTrial.TermId=T".
        If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
            additionalSubjectsCondition = " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & ""
        Else
            ' Otherwise a subject qualifies if it has a trial in either term, which gives " AND
            ' USACourseSubjectTrial.TermId in (term1,term2)".
            additionalSubjectsCondition = " AND USACourseSubjectTrial.TermId in (" & gcnstTerm1Id & "," & gcnstTerm2Id & ")"
        End If

        'Getting Additional Subjects
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' " & additionalSubjectsCondition & " AND ConsiderPromotion='N' " &
                    " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                    " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " &
                    " ORDER BY USACourseSubject.SlOrder;"


        ' dtSubjectAdditional holds the non-promotional report-card subjects under the term
        ' condition chosen above, ordered by SlOrder.
        dtSubjectAdditional = getDataTable(strQry, conSchool, Nothing)

        ' Returns both promotional and additional subjects and includes TermId in the grouping. A
        ' subject with trials in both terms therefore appears once per term. ORDER BY
        ' ConsiderPromotion DESC puts the 'Y' rows before the 'N' rows, and SlOrder orders the
        ' rows within each group.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder ,USACourseSubjectTrial.TermId
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' " & additionalSubjectsCondition & " " &
                        " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                        " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder,USACourseSubjectTrial.TermId " &
                        " ORDER BY ConsiderPromotion DESC,USACourseSubject.SlOrder;"
        dtAllSubjects = getDataTable(strQry, conSchool, Nothing)


    End Sub

    ''' <summary>
    ''' Recomputes the form's max-mark totals from the promotional assessments of both terms, then
    ''' loads the non-promotional assessments, for which no totals are computed.
    ''' </summary>
    Private Sub getInternalTerminalAssessmentsTerm1()

        ' Every total below is built with +=, so it must start from zero here. Without these
        ' resets a second call would add onto the previous report's sums.
        hfTotal = 0
        annualTotal = 0
        term1Total = 0
        term2Total = 0
        internalTotalTerm1 = 0
        internalTotalTerm2 = 0
        terminalTotalTerm1 = 0
        terminalTotalTerm2 = 0
        termTotal = 0


        'Total of each Assessment in Term 1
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

        ' The query is DISTINCT over assessment, type, MaxMark, term and order. An assessment
        ' shared by several subjects with the same MaxMark is counted once per term, but a
        ' different MaxMark in another subject gives an extra row that is also summed.
        dtAssessments = getDataTable(strQry, conSchool, Nothing)

        If dtAssessments.Rows.Count > 0 Then
            ' A row whose TermId equals gcnstTerm1Id goes to the Term 1 totals, and any other row
            ' goes to Term 2, since the query returns only those two terms. Type "E" counts as
            ' terminal and every other type as internal. For example, Term 1 rows E/80 and I/20
            ' give term1Total=100, terminalTotalTerm1=hfTotal=80 and internalTotalTerm1=20. Adding
            ' the same rows for Term 2 gives annualTotal=80 and termTotal=200.
            For A = 0 To dtAssessments.Rows.Count - 1
                'Calculating Total for Each Assessment
                If dtAssessments.Rows(A).Item("TermId") = gcnstTerm1Id Then
                    ' Val reads the leading numeric part of MaxMark, so text that does not start
                    ' with a number adds 0 instead of raising an error.
                    term1Total += Val(dtAssessments.Rows(A).Item("MaxMark"))
                    If dtAssessments.Rows(A).Item("AssessmentType") = "E" Then
                        ' hfTotal collects the same Term 1 "E" marks as terminalTotalTerm1, so the
                        ' two always end with equal values.
                        hfTotal += Val(dtAssessments.Rows(A).Item("MaxMark"))
                        terminalTotalTerm1 += Val(dtAssessments.Rows(A).Item("MaxMark"))
                    Else
                        internalTotalTerm1 += Val(dtAssessments.Rows(A).Item("MaxMark"))
                    End If
                    termTotal += Val(dtAssessments.Rows(A).Item("MaxMark"))
                Else

                    term2Total += Val(dtAssessments.Rows(A).Item("MaxMark"))
                    If dtAssessments.Rows(A).Item("AssessmentType") = "E" Then
                        ' annualTotal mirrors terminalTotalTerm2 in the same way for Term 2 "E"
                        ' assessments.
                        annualTotal += Val(dtAssessments.Rows(A).Item("MaxMark"))
                        terminalTotalTerm2 += Val(dtAssessments.Rows(A).Item("MaxMark"))
                    Else
                        internalTotalTerm2 += Val(dtAssessments.Rows(A).Item("MaxMark"))
                    End If
                    termTotal += Val(dtAssessments.Rows(A).Item("MaxMark"))
                End If
            Next
        End If

        ' getTwoDecimals is applied once to each finished sum, not to each row's MaxMark as it is
        ' added.
        internalTotalTerm1 = getTwoDecimals(internalTotalTerm1)
        internalTotalTerm2 = getTwoDecimals(internalTotalTerm2)
        terminalTotalTerm1 = getTwoDecimals(terminalTotalTerm1)
        terminalTotalTerm2 = getTwoDecimals(terminalTotalTerm2)
        termTotal = getTwoDecimals(termTotal)
        hfTotal = getTwoDecimals(hfTotal)
        annualTotal = getTwoDecimals(annualTotal)
        term1Total = getTwoDecimals(term1Total)
        term2Total = getTwoDecimals(term2Total)

        'Getting Additional Assessments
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
        ' dtAssessmentsAdditional lists non-promotional assessments for both terms. It is ordered
        ' only by AssessmentOrder, so rows from the two terms can interleave.
        dtAssessmentsAdditional = getDataTable(strQry, conSchool, Nothing)

    End Sub

    ''' <summary>
    ''' Fills dtStudentPersonalDetails for the admission numbers in strSelStudCont, ordered by
    ''' ClassNo and then Name.
    ''' </summary>
    Private Sub getStudentDetails()
        'getting details of the student
        strQry = "SELECT Students.AdmissionNo, Students.Name, Students.AdmissionNoActual, Students.ClassNo, Students.DivisionID, Divisions.Description as Class, Students.GName, Students.GRelationID, Relations.Description as Relation,reg.DOB,reg.MotherName,FatherName FROM
                  (((Students INNER JOIN Divisions ON Divisions.DivisionId=Students.DivisionID)
                  INNER JOIN Relations ON Relations.RelationID = Students.GRelationID)
                  INNER JOIN  (SELECT *  FROM " & dbStudentstr & " ) AS reg ON Students.AdmissionNo= reg.AdmissionNo) WHERE Students.AdmissionNo IN(" & strSelStudCont & ") ORDER BY Students.ClassNo,Students.Name"
        ' The inner joins to Divisions, Relations and the dbStudentstr subquery drop any selected
        ' student who has no matching division, relation or registration row. dbStudentstr is
        ' inserted as the text of the table source.
        dtStudentPersonalDetails = getDataTable(strQry, conSchool, Nothing)

    End Sub

    Private Sub getStudOptionSubject()
        ' Each row is one optional subject a selected student has chosen in this course. A student
        ' may have several rows or none.
        strQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                  WHERE  USACoursePart.CourseId= " & cboCourse.SelectedValue & " AND USAStudentOptions.AdmissionNo IN (" & strSelStudCont & ")"
        dtStudentOptionDetails = getDataTable(strQry, conSchool, Nothing)

    End Sub

    Private Sub getStudMarkDetails()
        Dim condition As String = ""
        ' Uses the same term rule as getSubjectsTerm1: only cboTerm's term when both 9/10 flags
        ' are True, otherwise both terms.
        If showSingleTermFor9And10 = True And confirmCourse9Or10 = True Then
            condition = "AND ((USACourseFinalTerm.TermId) in(" & cboTerm.SelectedValue & "))"
        Else
            condition = "AND ((USACourseFinalTerm.TermId) in(" & gcnstTerm1Id & "," & gcnstTerm2Id & "))"
        End If


        ' Returns one row per student, subject, term and assessment. The term-level internal,
        ' terminal and term marks and grades repeat on every assessment row of that term. The four
        ' aliased LEFT JOINs to USAGradeMaster keep rows whose grade ids are null or unmatched,
        ' and those rows get null grade names. Rows are also limited to students in cboDivision's
        ' division.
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
                    WHERE (((USACourseFinalOverAll.AdmissionNo) In (" & strSelStudCont & ")) AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") " & condition & " 
                    AND ((Students.DivisionId)=" & cboDivision.SelectedValue & "))
                    ORDER BY USACourseFinalTerm.TermId,USACourseFinalOverAll.AdmissionNo, USACourseSubject.SubjectId, USAAssessmentMaster.AssessmentId;"
        dtStudentMarkDetails = getDataTable(strQry, conSchool, Nothing)
        ' An empty result sets noData. noDataGradeOnly is left as it was on that path and on the
        ' non-grade-only path.
        If dtStudentMarkDetails.Rows.Count > 0 Then
            ' In grade-only mode, each distinct term must have at least one row with a non-null
            ' AssessmentGradeId. The check stops at the first term that has none.
            If chkGradeOnly.Checked = True Then
                ' ToTable(True, "TermId") gives one row per distinct TermId in the marks.
                Dim dtTerms As DataTable = dtStudentMarkDetails.DefaultView.ToTable(True, "TermId")
                Dim gradeCount As Integer = 0
                Dim termWiseRows As DataRow()
                For A = 0 To dtTerms.Rows.Count - 1
                    gradeCount = 0
                    ' TermId is put unquoted into the filter expression, so this relies on it
                    ' being numeric.
                    termWiseRows = dtStudentMarkDetails.Select("TermId=" & dtTerms.Rows(A).Item("TermId"))
                    If termWiseRows.Length > 0 Then
                        For B = 0 To termWiseRows.Length - 1
                            If Not IsDBNull(termWiseRows(B).Item("AssessmentGradeId")) Then
                                gradeCount = gradeCount + 1
                                ' One graded row is enough for this term, so the inner loop stops
                                ' at the first one.
                                Exit For
                            End If
                        Next
                    End If
                    ' Leaving the outer loop here keeps gradeCount at 0 for the failing term. For
                    ' example, if Term 1 has graded rows and Term 2 has none, gradeCount ends at 0
                    ' and noDataGradeOnly becomes True.
                    If gradeCount = 0 Then
                        Exit For
                    End If
                Next

                ' Rows exist on this path, so noData is False in both branches. noDataGradeOnly
                ' alone records whether grades are missing.
                If gradeCount = 0 Then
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
    ''' Builds the scholastic grade legend string from the grade type of the course's Part 1, Term 1
    ''' trials.
    ''' </summary>
    Private Sub getGradeTypeCholasticTerm1()
        ' A fresh empty table makes the legend loop see zero rows when no grade type is found,
        ' instead of reusing rows from an earlier call.
        dtGradeDetails_Scholastic = New DataTable
        strQry = " Select DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, " &
                 " USACoursePart.PartId, USACourseSubjectTrial.TrialId " &
                 " FROM ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                 " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" &
                 " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USACoursePart.PartId)=" & gcnstPart1Id & "));"
        dtGradeType_Scholastic = getDataTable(strQry, conSchool, Nothing)
        ' Only the GradeTypeId of the first returned row is used. If the trials carry several
        ' grade types, the others are ignored.
        If dtGradeType_Scholastic.Rows.Count > 0 Then
            strQry = "Select USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Scholastic.Rows(0)("GradeTypeId")
            dtGradeDetails_Scholastic = getDataTable(strQry, conSchool, Nothing)
        End If

        ' Resetting to the prefix on each call stops the += below from appending to the previous
        ' legend.
        gradeValue_Scholastic = "Scholastic :-"

        If dtGradeDetails_Scholastic.Rows.Count > 0 Then
            For D = 0 To dtGradeDetails_Scholastic.Rows.Count - 1
                ' Rows keep the order the database returns them in, since there is no ORDER BY.
                ' For example, rows A 91–100 and B 81–90 produce "Scholastic :-A : 91-100, B :
                ' 81-90".
                gradeValue_Scholastic += dtGradeDetails_Scholastic.Rows(D).Item("GradeName") & " : " & dtGradeDetails_Scholastic.Rows(D).Item("MinPercentage") & "-" & dtGradeDetails_Scholastic.Rows(D).Item("MaxPercentage")
                ' The ", " separator is added after every grade except the last one.
                If Not D = dtGradeDetails_Scholastic.Rows.Count - 1 Then
                    gradeValue_Scholastic += ", "
                End If
            Next
        End If

    End Sub


End Class
