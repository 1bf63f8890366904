' Loads, through getDataTable on conSchool, the data a report card is built from, and stores each
' result in a form-level field: subject lists, assessment lists with per-term maximum-mark totals,
' student personal details, optional subjects, marks, grade legends and remarks. Every method
' builds its SQL in the shared strQry from the current values of cboCourse, cboTerm, cboDivision
' and strSelStudCont, so those must be set before any of them runs. When confirmCourse9Or10 is
' True, the term filters follow the term chosen in cboTerm; otherwise they use the fixed term id
' constants. Each method overwrites strQry, so none depends on query text left by another, and
' getStudMarkDetails also sets noData for its callers.
Imports Microsoft.Reporting.WinForms

Imports System.Data.SqlClient

Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    'DataTables
    'End DataTables


    Private Sub getSubjectsTerm1()
        ' termcheck is a SQL fragment that starts with " AND". It is appended to all three subject
        ' queries below so they filter on the same trial term.
        Dim termcheck As String

        ' When True, the term picked in cboTerm decides the subjects. Otherwise the first-term
        ' constant is used whatever cboTerm shows.
        If confirmCourse9Or10 = True Then
            termcheck = " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue
        Else
            termcheck = " AND USACourseSubjectTrial.TermId=" & gcnstTerm1Id
        End If

        ' First query: subjects that count for promotion, limited to part gcnstPart1Id and to rows
        ' flagged ReportCardSubject. A subject joins to many trial and assessment rows, so
        ' DISTINCT plus the GROUP BY collapse them to one row per CourseSubjectId, ordered by
        ' SlOrder.
        strQry = "Select DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                        FROM ((((USACourseSubjectTrial
                        INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                        INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                        INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                        INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                        INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                        WHERE CourseId=" & cboCourse.SelectedValue


        strQry &= " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' " & termcheck & " AND ConsiderPromotion='Y' " & _
        " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & _
        " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & _
        " ORDER BY USACourseSubject.SlOrder;"

        ' dtSubjects holds only promotional subjects, because the query already filtered on
        ' ConsiderPromotion='Y'.
        dtSubjects = getDataTable(strQry, conSchool)

        Dim dtrPromotional() As DataRow
        ' Every row the query returned passed the ConsiderPromotion='Y' filter, so this count
        ' matches the number of rows in dtSubjects.
        dtrPromotional = dtSubjects.Select("ConsiderPromotion='Y'")
        promotionalSubjectCount = dtrPromotional.Length

        ' Second query: the same joins and filters, but ConsiderPromotion='N'. It gives the
        ' additional subjects that do not count toward promotion, again one row per subject in
        ' SlOrder.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                        FROM ((((USACourseSubjectTrial
                        INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                        INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                        INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                        INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                        INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                        WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' " & termcheck & " " & " And ConsiderPromotion ='N' " & _
        " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & _
        " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & _
        " ORDER BY USACourseSubject.SlOrder;"

        dtSubjectAdditional = getDataTable(strQry, conSchool)

        ' Third query: there is no ConsiderPromotion filter, so both groups come back together.
        ' ORDER BY ConsiderPromotion DESC puts 'Y' subjects before 'N' ones, each group in
        ' SlOrder. For example, 'Y' subjects with SlOrder 2 and 5 and an 'N' subject with SlOrder
        ' 1 come out in the order 2, 5, 1.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                        FROM ((((USACourseSubjectTrial
                        INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                        INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                        INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                        INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                        INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                        WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' " & termcheck & _
        " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & _
        " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & _
        " ORDER BY ConsiderPromotion DESC,USACourseSubject.SlOrder;"

        dtAllSubjects = getDataTable(strQry, conSchool)

    End Sub

    ''' <summary>
    ''' Fetches the promotional assessments and sums their MaxMark into four totals: all of term
    ''' one, type "E" of term one, all of the other term, and type "E" of the other term. It then
    ''' fetches the non-promotional assessments separately, without totals.
    ''' </summary>
    Private Sub getInternalTerminalAssessmentsTerm1()

        Dim termcheck As String

        ' Clears the four totals so a repeated call for another course or term does not add onto
        ' sums from an earlier run.
        hfTotal = Nothing
        annualTotal = Nothing
        term1Total = Nothing
        term2Total = Nothing

        If confirmCourse9Or10 = True Then
            termcheck = " AND USACourseFinalTerm.TermId=" & cboTerm.SelectedValue

        Else
            ' Outside the confirmCourse9Or10 case, assessments for both term ids are fetched
            ' together so that all four totals come from one pass over the rows.
            termcheck = " And USACourseFinalTerm.TermId in (" & gcnstTerm1Id & "," & gcnstTerm2Id & " )"
        End If

        ' DISTINCT leaves one row per assessment, order, max mark and term, however many subjects
        ' share it. The rows are ordered by TermId, then AssessmentOrder.
        strQry = " Select DISTINCT USAAssessmentMaster.AssessmentId,USACourseSubjectAssessment.AssessmentOrder,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark,USACourseFinalTerm.TermId 
                        FROM ((((((USACourseFinalSetting 
                        INNER JOIN USACourseSubjectAssessment On USACourseFinalSetting.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId )
                        INNER JOIN USACourseSubject On USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId  )
                        INNER JOIN USACoursePart On USACourseSubject.CoursePartId=USACoursePart.CoursePartId   )
                        INNER JOIN USACourseFinalOverAll On USACourseSubject.CourseSubjectId=USACourseFinalOverAll.CourseSubjectId  )
                        INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId =USACourseFinalTerm.FinalId  )
                        INNER JOIN USACourseFinalAssessment On USACourseFinalTerm.FinalTermId =USACourseFinalAssessment.FinalTermId    )
                        INNER JOIN USAAssessmentMaster On (USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId) 
                        AND (USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)  
                        WHERE CourseId=" & cboCourse.SelectedValue & "  And ConsiderPromotion='Y'  " & termcheck & "                       
                        ORDER BY USACourseFinalTerm.TermId,USACourseSubjectAssessment.AssessmentOrder  "


        dtAssessments = getDataTable(strQry, conSchool)

        If dtAssessments.Rows.Count > 0 Then
            For r = 0 To dtAssessments.Rows.Count - 1

                ' Any row whose TermId is not gcnstTerm1Id goes to the second-term totals. When
                ' only the cboTerm term is fetched, every row takes the same branch, and the other
                ' pair of totals gets nothing added.
                If dtAssessments.Rows(r)("TermId") = gcnstTerm1Id Then
                    term1Total += Val(dtAssessments.Rows(r)("MaxMark"))

                    ' Type "E" rows are counted twice: once in the term total and again in
                    ' hfTotal. So hfTotal is part of term1Total. For example, term-one rows with
                    ' MaxMark 20 of another type and 80 of type "E" give term1Total 100 and
                    ' hfTotal 80.
                    If dtAssessments.Rows(r)("AssessmentType") = "E" Then
                        hfTotal += Val(dtAssessments.Rows(r)("MaxMark"))
                    End If
                Else
                    term2Total += Val(dtAssessments.Rows(r)("MaxMark"))

                    ' Likewise, annualTotal collects only the type "E" part of term2Total.
                    If dtAssessments.Rows(r)("AssessmentType") = "E" Then
                        annualTotal += Val(dtAssessments.Rows(r)("MaxMark"))
                    End If
                End If

            Next
        End If

        ' getTwoDecimals is applied once to each finished total, not to each row's MaxMark.
        hfTotal = getTwoDecimals(hfTotal)
        annualTotal = getTwoDecimals(annualTotal)
        term1Total = getTwoDecimals(term1Total)
        term2Total = getTwoDecimals(term2Total)

        ' Same query as above with ConsiderPromotion='N'. It is ordered only by AssessmentOrder,
        ' so rows from the two terms can interleave.
        strQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,USACourseSubjectAssessment.AssessmentOrder,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark ,USACourseFinalTerm.TermId 
                        FROM ((((((USACourseFinalSetting 
                        INNER JOIN USACourseSubjectAssessment On USACourseFinalSetting.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId )
                        INNER JOIN USACourseSubject On USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId  )
                        INNER JOIN USACoursePart On USACourseSubject.CoursePartId=USACoursePart.CoursePartId   )
                        INNER JOIN USACourseFinalOverAll On USACourseSubject.CourseSubjectId=USACourseFinalOverAll.CourseSubjectId  )
                        INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId =USACourseFinalTerm.FinalId  )
                        INNER JOIN USACourseFinalAssessment On USACourseFinalTerm.FinalTermId =USACourseFinalAssessment.FinalTermId    )
                        INNER JOIN USAAssessmentMaster On (USACourseSubjectAssessment.AssessmentId=USAAssessmentMaster.AssessmentId) 
                        AND (USACourseFinalAssessment.AssessmentId = USAAssessmentMaster.AssessmentId)  
                        WHERE CourseId=" & cboCourse.SelectedValue & "  And ConsiderPromotion='N'  " & termcheck & "                       
                        ORDER BY USACourseSubjectAssessment.AssessmentOrder  "


        dtAssessmentsAdditional = getDataTable(strQry, conSchool)
    End Sub


    ''' <summary>
    ''' Reads name, admission numbers, class number, division, guardian and relation for the
    ''' selected students, plus DOB from the table or view named in dbStudentstr. All joins are
    ''' inner, so a student missing a division, relation or matching row in that source is left out.
    ''' strSelStudCont is placed inside IN(...), so it must already be a valid value list.
    ''' </summary>
    Private Sub getStudentDetails()
        strQry = "SELECT Students.AdmissionNo, Students.Name, Students.AdmissionNoActual, Students.ClassNo, Students.DivisionID, Divisions.Description as Class, Students.GName, Students.GRelationID, Relations.Description as Relation,reg.DOB FROM
                  (((Students INNER JOIN Divisions ON Divisions.DivisionId=Students.DivisionID)
                  INNER JOIN Relations ON Relations.RelationID = Students.GRelationID)
                  INNER JOIN  (SELECT *  FROM " & dbStudentstr & " ) AS reg ON Students.AdmissionNo= reg.AdmissionNo) WHERE Students.AdmissionNo IN(" & strSelStudCont & ") ORDER BY Students.ClassNo,Students.Name"

        dtStudentPersonalDetails = getDataTable(strQry, conSchool)
    End Sub

    ''' <summary>
    ''' Loads the optional subjects chosen by each selected student, limited to course parts of the
    ''' selected course. One row is returned per student and option.
    ''' </summary>
    Private Sub getStudOptionSubject()
        strQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                      FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                      ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                      WHERE  USACoursePart.CourseId= " & cboCourse.SelectedValue & " AND USAStudentOptions.AdmissionNo IN (" & strSelStudCont & ")"

        dtStudentOptionDetails = getDataTable(strQry, conSchool)

    End Sub

    Private Sub getStudMarkDetails()
        ' The fragment begins with "AND" and no leading space; the query text before it ends in a
        ' space, so the SQL still parses.
        Dim termcheck As String = ""
        If confirmCourse9Or10 = True Then
            termcheck = "AND ((USACourseFinalTerm.TermId) in(" & cboTerm.SelectedValue & "))"
        Else
            termcheck = "AND ((USACourseFinalTerm.TermId) in(" & gcnstTerm1Id & "," & gcnstTerm2Id & "))"
        End If


        ' Builds one row per student, subject, assessment and term, with assessment marks and the
        ' term's internal, terminal and overall marks and grades. The four grade lookups are LEFT
        ' JOINs, so a missing grade id gives a null grade name instead of dropping the row; every
        ' other join is inner. Rows are also restricted to the division in cboDivision and ordered
        ' by TermId first, then student, subject and assessment.
        strQry = "SELECT USACourseFinalOverAll.AdmissionNo, Students.Name, USAAssessmentMaster.AssessmentId, 
                        USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentType, USACourseSubject.CourseSubjectId, 
                        USACourseSubject.SubjectId, USACourseFinalAssessment.Mark, USACourseFinalAssessment.MaxMark, USACourseFinalTerm.TermId,
                        USACourseFinalTerm.InternalMark, USACourseFinalTerm.InternalMaxMark, USACourseFinalTerm.InternalMarkInPer, 
                        USACourseFinalTerm.TerminalMark, USACourseFinalTerm.TerminalMaxMark, USACourseFinalTerm.TerminalMarkInPer, 
                        USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMaxMark, USACourseFinalTerm.TermMarkInPer, USACourseFinalAssessment.Attendance, 
                        USAGradeMaster.GradeName AS InternalGrade, USAGradeMaster_1.GradeName AS TerminalGrade, USAGradeMaster_2.GradeName AS TermGrade, 
                        USAGradeMaster_3.GradeName AS PromotionGrade, USACourseSubjectAssessment.ConsiderPromotion,PromotionGradeId,TermGradeId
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
                        WHERE (((USACourseFinalOverAll.AdmissionNo) In (" & strSelStudCont & ")) AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") " & termcheck & "
                        And ((Students.DivisionId)=" & cboDivision.SelectedValue & "))
                        ORDER BY USACourseFinalTerm.TermId,USACourseFinalOverAll.AdmissionNo, USACourseSubject.SubjectId, USAAssessmentMaster.AssessmentId;"

        dtStudentMarkDetails = getDataTable(strQry, conSchool)

        ' noData tells callers that no marks exist for this selection. It is reset on every call,
        ' so it always reflects the latest query.
        If dtStudentMarkDetails.Rows.Count > 0 Then
            noData = False
        Else
            noData = True
        End If

    End Sub

    ''' <summary>
    ''' Builds the scholastic grade legend. It finds the grade type set on part gcnstPart1Id of the
    ''' selected course for the first term, loads that type's grade rows, and joins them into
    ''' gradeValue_Scholastic. The term here is always gcnstTerm1Id, even when confirmCourse9Or10 is
    ''' True.
    ''' </summary>
    Private Sub getGradeTypeCholasticTerm1()
        '1- Scholastic - getting Grade Type Details for Scholastic
        dtGradeDetails_Scholastic = New DataTable

        ' Several rows can come back, one per trial, but only the GradeTypeId of the first row is
        ' used below.
        strQry = " Select DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, " & _
        " USACoursePart.PartId, USACourseSubjectTrial.TrialId " & _
        " FROM ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
        " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" & _
        " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId =  USACourseSubjectTrial.CourseSubjectAssessmentId" & _
        " WHERE (((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USACoursePart.PartId)=" & gcnstPart1Id & "));"

        dtGradeType_Scholastic = getDataTable(strQry, conSchool)

        If dtGradeType_Scholastic.Rows.Count > 0 Then
            strQry = "Select USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId,USAGradeMaster.GradeRemarks
                          FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Scholastic.Rows(0).Item("GradeTypeId")
            ' If no grade type is found, this line is skipped and dtGradeDetails_Scholastic stays
            ' as the empty table created above, so the Rows.Count check below still works.
            dtGradeDetails_Scholastic = getDataTable(strQry, conSchool)
        End If

        ' The legend keeps its label even with no grade rows. With rows A1 (91 to 100) and A2 (81
        ' to 90) it becomes "Scholastic :-A1 : 91-100, A2 : 81-90". The grade query has no ORDER
        ' BY, so entries follow the order the database returns.
        gradeValue_Scholastic = "Scholastic :-"
        If dtGradeDetails_Scholastic.Rows.Count > 0 Then

            For k = 0 To dtGradeDetails_Scholastic.Rows.Count - 1
                gradeValue_Scholastic += dtGradeDetails_Scholastic.Rows(k).Item("GradeName") & " : " & _
                    dtGradeDetails_Scholastic.Rows(k).Item("MinPercentage") & "-" & _
                    dtGradeDetails_Scholastic.Rows(k).Item("MaxPercentage")
                ' The separator goes after every entry except the last, so the legend never ends
                ' in ", ".
                If k <> dtGradeDetails_Scholastic.Rows.Count - 1 Then
                    gradeValue_Scholastic += ", "
                End If

            Next

        End If
        '=========END==Scholastic - getting Grade Type Details for Scholastic

    End Sub


    ''' <summary>
    ''' Same steps as the scholastic legend, but for part gcnstPart2Id, again fixed to the first
    ''' term. Each entry shows GradePoint instead of a percentage range.
    ''' </summary>
    Private Sub getGradeType_Co_scholasticTerm1()

        '3- Co_Scholastic - getting Grade Type Details for Co_Scholastic
        dtGradeDetails_Co_Scholastic = New DataTable


        strQry = " SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId," & _
        " USACoursePart.PartId, USACourseSubjectTrial.TrialId " & _
        " FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
        " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" & _
        " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " & _
        " WHERE (((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart2Id & "));"

        dtGradeType_Co_scholastic = getDataTable(strQry, conSchool)

        If dtGradeType_Co_scholastic.Rows.Count > 0 Then

            ' This lookup selects GradePoint instead of GradeRemarks, because the legend below
            ' prints points.
            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId,GradePoint 
                          FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Co_scholastic.Rows(0)("GradeTypeId")

            dtGradeDetails_Co_Scholastic = getDataTable(strQry, conSchool)

        End If

        ' With rows A (point 3) and B (point 2), the result is "Co-Scholastic :-A : 3, B : 2". An
        ' empty grade table leaves only the label.
        gradeValue_Co_Scholastic = "Co-Scholastic :-"
        If dtGradeDetails_Co_Scholastic.Rows.Count > 0 Then

            For k = 0 To dtGradeDetails_Co_Scholastic.Rows.Count - 1
                gradeValue_Co_Scholastic += dtGradeDetails_Co_Scholastic.Rows(k).Item("GradeName") & " : " & _
                    dtGradeDetails_Co_Scholastic.Rows(k).Item("GradePoint")

                If k <> dtGradeDetails_Co_Scholastic.Rows.Count - 1 Then
                    gradeValue_Co_Scholastic += ", "
                End If

            Next

        End If
        '=========END==Co_Scholastic - getting Grade Type Details for Co_Scholastic

    End Sub


    ''' <summary>
    ''' Loads every column of USATrialRemarksEntry for the selected students, only for rows with
    ''' CategoryId 4. It applies no course or term filter.
    ''' </summary>
    Private Sub getRemarks()

        strQry = "  SELECT * FROM USATrialRemarksEntry  WHERE AdmissionNo IN (" & strSelStudCont & ") And USATrialRemarksEntry.CategoryId= " & 4

        dtRemarks = getDataTable(strQry, conSchool)


    End Sub

End Class
