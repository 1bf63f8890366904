' Builds a promotion list report for a chosen course, term and optional division. Each student
' gets a pass or a failed/needs-improvement status, and the filtered student table goes to an RDLC
' report viewer. Loading the form and Refresh fill the course, division and term combos, read the
' school pass percentage and restore the default radio choices; choosing a course refills the
' division and term lists and relabels the failed option. View checks that a course and term are
' chosen, then viewReport queries marks, students and weighted percentages and sets each status by
' one of three modes. The grade table loaded by getGrade is shared through the field dt, and the
' mark-detail, subject and option loaders fill the tables that
' term1_term2_Scholastic_ConfirmCourse reads, so they must run before it.
Imports System.Math
Imports System.Data.OleDb

Public Class frmPromotionList

    ' The StatusId values viewReport stores for a failed and a passed student.
    Enum statusEnum
        Failed = 0
        passed = 1
    End Enum

    Dim reportPath As String
    Dim strstud As String
    ''' <summary>
    ''' Lowest MinPercentage in the course's grade table; the grade holding this minimum is treated
    ''' as the failing grade by viewReport and term1_term2_Scholastic_ConfirmCourse.
    ''' </summary>
    Dim minPer As Integer
    ''' <summary>
    ''' Holds the latest table loaded by getGrade(); viewReport calls getGrade() without keeping its
    ''' return value and then reads this field, so the call must come first.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Pass mark in percent, read from the USA_INTERNAL_PROMOTION_MINPER parameter on every
    ''' refresh; in the rbnOveralli mode a student whose overall percentage is below it is not
    ''' passed.
    ''' </summary>
    Dim schoolMinPer As Integer
    Dim term1GrandGrade As String = ""
    Dim confirmCourse9Or10 As Boolean = False
    Private strQry As String
    ''' <summary>
    ''' Set by getStudMarkDetails: True when the mark-detail query for the selected course, term and
    ''' division returns no rows, False otherwise.
    ''' </summary>
    Dim noData As Boolean = False
    ''' <summary>
    ''' One row per student, subject and assessment with the term's marks and grade names; filled by
    ''' getStudMarkDetails and filtered many times with Select in
    ''' term1_term2_Scholastic_ConfirmCourse.
    ''' </summary>
    Dim dtStudentMarkDetails As DataTable
    Dim dtAssessments As New DataTable
    Dim dtAssessmentsAdditional As New DataTable
    Dim term2GrandGrade As String = ""
    Dim dtGradeDetails_Scholastic As New DataTable
    ''' <summary>
    ''' promotionalSubjectCount is the number of promotional subjects found by getSubjectsTerm; it
    ''' multiplies the per-subject maximums to give the grand totals behind each percentage.
    ''' </summary>
    Dim promotionalSubjectCount, studentCountTerm1, studentCountTerm2 As Integer
    ''' <summary>
    ''' term1Total and term2Total, like the internal and terminal pairs below, are per-subject
    ''' maximums; the term1 value is used when the selected term is gcnstTerm1Id and the term2 value
    ''' for any other term.
    ''' </summary>
    Dim hfTotal, annualTotal, term1Total, term2Total As Decimal
    Dim internalTotalTerm1, internalTotalTerm2 As Decimal
    Dim terminalTotalTerm1, terminalTotalTerm2, termTotal As Decimal
    Dim gradeValue_Scholastic As String
    Dim term1grandgrade_CourseConfirm As String
    Dim dtSubjects, dtSubjectAdditional As New DataTable
    Dim dtStudentOptionDetails As New DataTable
    Dim dtAllSubjects, dtSubjectaAndAssessments As New DataTable
    Dim dtGrade As New DataTable
    Dim internalGrandPer As Decimal = 0
    Dim dtStud, dtstudentmarklist As New DataTable
    Dim dtGradeType_Scholastic As New DataTable
    Dim drm As DataRow

    ''' <summary>
    ''' Runs the one-time form setup, then refreshForm, which the Refresh button also calls on its
    ''' own.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Resets the criteria: refills the combos (division and term follow whatever course is
    ''' selected), restores the radio buttons through rbnChecked, reloads schoolMinPer and puts
    ''' focus on the course combo.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        rbnChecked(True, rbnAll, rbnOverall)
        rbnChecked(False, rbnPassed, rbnFailed)
        ' Read once per refresh, so a changed parameter takes effect only after Refresh or
        ' reopening the form.
        schoolMinPer = getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing)
        cboCourse.Focus()
    End Sub

    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
    End Sub

    ''' <summary>
    ''' Loads the courses ordered by CourseOrder and resets the failed option label to the combined
    ''' text, since no course type has been chosen yet.
    ''' </summary>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        rbnFailed.Text = "Failed/Needs Improvement"
    End Sub

    ''' <summary>
    ''' -99999 is the value these combos hold when nothing is chosen; isValidView treats it the same
    ''' way.
    ''' </summary>
    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' With no course, the always-false condition 1=2 yields an empty division list instead of
        ' every division.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
            Exit Sub
        End If
        ' Only divisions of the chosen course, ordered by SlOrder.
        ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        ' With no course the term list is emptied the same way, through the always-false 1=2.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ' Lists each term that has at least one trial entry for an assessment of a subject in the
        ' course's part gcnstPart1Id; DISTINCT collapses the many trial rows of a term into one
        ' entry.
        ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", " USATermMaster INNER JOIN ((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId
                            WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ")) ", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub


    ''' <summary>
    ''' Returns the grade bands (id, name, minimum and maximum percent) of the grade type assigned
    ''' to the selected course's part gcnstPart1Id.
    ''' </summary>
    Private Function getGrade() As DataTable
        Dim qry As String = "Select USAGradeMaster.GradeId,USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage" &
                                    " FROM USACoursePart INNER JOIN USAGradeMaster On USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId" &
                                    " WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id
        ' Stored in the shared field dt as well as returned; viewReport reads dt after calling
        ' this.
        dt = getDataTable(qry, conSchool, Nothing)
        Return dt
    End Function

    ''' <summary>
    ''' Maps a percentage to a grade name: the value is rounded with ourRound, and the first row of
    ''' dtGradeDetails_Scholastic whose MinPercentage and MaxPercentage enclose it wins. With bands
    ''' 60–75 and 75–90, a value of 75 matches both and the earlier row is used. If no band encloses
    ''' the value, indexing the empty result with (0) throws.
    ''' </summary>
    Private Function getGrade(ByVal percentage As Decimal) As String
        Dim per As Decimal = Convert.ToDecimal(ourRound(percentage))
        Return (dtGradeDetails_Scholastic.Select("MinPercentage<=" & per & " AND MaxPercentage>=" & per)(0)("GradeName"))
    End Function

    ''' <summary>
    ''' Returns True only when both a course and a term are chosen. On the first missing one it
    ''' moves focus there, shows a message and returns False. Division is not checked here.
    ''' </summary>
    Private Function isValidView() As Object
        If cboCourse.SelectedValue = -99999 Then cboCourse.Select() : uMsgE("Select Course") : Return False
        If cboTerm.SelectedValue = -99999 Then cboTerm.Select() : uMsgE("Select Term") : Return False
        Return True
    End Function

    ''' <summary>
    ''' Keeps the first row for each value of DistinctColumn and removes later rows with the same
    ''' value from the passed table itself, which is also returned. ArrayList.Contains compares with
    ''' Equals, so boxed values match by value; values 5, 7, 5 leave the first two rows. Any
    ''' exception returns Nothing instead of the table.
    ''' </summary>
    Public Function RemoveDuplicateRows(table As DataTable, DistinctColumn As String) As DataTable
        Try
            Dim arrUniqueRows As New ArrayList()
            Dim arrDuplicateRows As New ArrayList()

            ' Duplicates are only collected here and removed in a second loop, because removing
            ' rows from table.Rows while For Each walks it would break the enumeration.
            For Each drRow As DataRow In table.Rows
                If arrUniqueRows.Contains(drRow(DistinctColumn)) Then
                    arrDuplicateRows.Add(drRow)
                Else
                    arrUniqueRows.Add(drRow(DistinctColumn))
                End If
            Next
            ' Remove duplicate rows from DataTable added to ArrayList.
            For Each drRow As DataRow In arrDuplicateRows
                table.Rows.Remove(drRow)
            Next

            Return table
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Loads every assessment row of the selected course, term and division into
    ''' dtStudentMarkDetails and sets noData. Each row repeats the term-level marks and grades of
    ''' USACourseFinalTerm for every assessment of that term, so term values must be taken once per
    ''' subject, not summed over rows.
    ''' </summary>
    Private Sub getStudMarkDetails()
        Dim strTerm As String = ""
        If confirmCourse9Or10 Then
            strTerm = "AND ((USACourseFinalTerm.TermId) in(" & cboTerm.SelectedValue & "))"
        Else
            strTerm = "AND ((USACourseFinalTerm.TermId) in(" & cboTerm.SelectedValue & "))"
        End If
        ' The four LEFT JOINs to USAGradeMaster turn the internal, terminal, term and promotion
        ' grade ids into names; a missing id gives a null name rather than dropping the row. Rows
        ' come sorted by term, student, subject and assessment.
        strQry = "SELECT USACourseFinalOverAll.AdmissionNo, Students.Name, USAAssessmentMaster.AssessmentId, 
                    USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentType, USACourseSubject.CourseSubjectId, 
                    USACourseSubject.SubjectId, USACourseFinalAssessment.Mark, USACourseFinalAssessment.MaxMark, USACourseFinalTerm.TermId,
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
                    WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") " & strTerm & " 
                    AND ((Students.DivisionId)=" & cboDivision.SelectedValue & "))
                    ORDER BY USACourseFinalTerm.TermId,USACourseFinalOverAll.AdmissionNo, USACourseSubject.SubjectId, USAAssessmentMaster.AssessmentId;"

        dtStudentMarkDetails = getDataTable(strQry, conSchool, Nothing)
        If dtStudentMarkDetails.Rows.Count > 0 Then
            noData = False
        Else
            noData = True
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Fills three subject tables for the selected course part and term: dtSubjects with subjects
    ''' that have promotional assessments, dtSubjectAdditional with those that have non-promotional
    ''' ones, and dtAllSubjects with both. ConsiderPromotion is part of the grouping, so a subject
    ''' whose assessments carry both flags appears in the first two tables.
    ''' </summary>
    Private Sub getSubjectsTerm()
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND ConsiderPromotion='Y' " &
                    " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                    " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " &
                    " ORDER BY USACourseSubject.SlOrder;"
        dtSubjects = getDataTable(strQry, conSchool, Nothing)

        ' The first query already keeps only 'Y' rows, so this count equals the number of rows in
        ' dtSubjects.
        Dim drPromotion() As DataRow = dtSubjects.Select("ConsiderPromotion='Y'")
        promotionalSubjectCount = drPromotion.Length

        Dim strTerm As String = ""
        If confirmCourse9Or10 Then
            strTerm = " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & ""
        Else
            strTerm = " AND USACourseSubjectTrial.TermId in (" & cboTerm.SelectedValue & ")"
        End If

        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & "  " & strTerm & " AND ConsiderPromotion='N' " &
                    " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                    " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " &
                    " ORDER BY USACourseSubject.SlOrder;"

        dtSubjectAdditional = getDataTable(strQry, conSchool, Nothing)

        ' Adds TermId and orders by ConsiderPromotion DESC, so 'Y' subjects come before 'N' ones,
        ' then by SlOrder.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder ,USACourseSubjectTrial.TermId
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & "  " & strTerm & " " &
                    " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                    " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder,USACourseSubjectTrial.TermId " &
                    " ORDER BY ConsiderPromotion DESC,USACourseSubject.SlOrder;"

        dtAllSubjects = getDataTable(strQry, conSchool, Nothing)


    End Sub

    ''' <summary>
    ''' Loads the optional subjects chosen by the listed students in the selected course. strstud
    ''' goes straight into the IN list, so it must be a non-empty, comma-separated list of admission
    ''' numbers.
    ''' </summary>
    Private Sub getStudOptionSubject(strstud As String)
        strQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                  WHERE  USACoursePart.CourseId= " & cboCourse.SelectedValue & " AND USAStudentOptions.AdmissionNo IN (" & strstud & ")"
        dtStudentOptionDetails = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' For one student and the selected term, totals the internal and terminal marks of the
    ''' promotional subjects, turns them into percentages of the grand maximum and looks up grades.
    ''' It then walks the student's additional subjects assessment by assessment. dtAssessments,
    ''' dtSubjectaAndAssessments, dtSubjects, dtSubjectAdditional, dtAssessmentsAdditional,
    ''' dtStudentMarkDetails, dtStudentOptionDetails and the per-term maximum fields must be filled
    ''' before it runs.
    ''' </summary>
    Private Sub term1_term2_Scholastic_ConfirmCourse(name As String, admNo As String)
        Dim drS() As DataRow
        Dim drSubject() As DataRow
        Dim intTotal As Decimal = 0
        Dim internalTotal As Decimal
        Dim internalGrade As String = ""
        Dim terminalGrade As String = ""
        Dim terminalTotal As Decimal = 0
        Dim drCount As Integer
        Dim ra() As DataRow
        Dim ra2() As DataRow
        Dim per As Decimal
        Dim considerPromotion As String
        ' j starts at 5 and grows by 2 for each new assessment met in the additional-subject walk
        ' below.
        Dim j As Integer = 5
        Dim i As Integer
        Dim cp As String
        Dim drPassCount, drAddCount As Integer
        Dim assessInternal() As DataRow
        Dim assessTerminal() As DataRow

        ' AssessmentType 'I' marks internal assessments and 'E' terminal ones, each taken for the
        ' selected term only.
        If dtAssessments.Rows.Count > 0 Then
            assessInternal = dtAssessments.Select("AssessmentType='I' AND TermId=" & cboTerm.SelectedValue)
            If assessInternal.Length > 0 Then
                drCount = assessInternal.Length
                If cboTerm.SelectedValue = gcnstTerm1Id Then
                    internalTotal = internalTotalTerm1
                    termTotal = term1Total
                Else
                    internalTotal = internalTotalTerm2
                    termTotal = term2Total
                End If
            End If
            assessTerminal = dtAssessments.Select("AssessmentType='E' AND TermId=" & cboTerm.SelectedValue)
            If assessTerminal.Length > 0 Then
                drCount = assessTerminal.Length
            End If
        End If


        ' Only the promotional subjects in dtSubjects add to intTotal and terminalTotal.
        For i = 0 To dtSubjects.Rows.Count - 1
            Dim drso() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(i)("CourseSubjectId") & " AND AdmissionNo=" & admNo)
            internalGrade = ""
            terminalGrade = ""
            If Not (IsNothing(assessInternal)) Then
                If assessInternal.Length > 0 Then
                    internalGrade = ""
                    For k = 0 To assessInternal.Length - 1 'first getting the assessment wise marks in int and term
                        ' considerPromotion keeps its previous value when no matching
                        ' subject-assessment row is found.
                        ra = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " And AssessmentId=" & assessInternal(k)("AssessmentId") & " And  ConsiderPromotion='Y'")
                        If ra.Length > 0 Then
                            considerPromotion = ra(0)("ConsiderPromotion")
                        End If
                        drS = dtStudentMarkDetails.Select("AssessmentId=" & assessInternal(k)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                        If drS.Length > 0 Then
                            ' InternalMark is a term-level value repeated on every assessment row.
                            ' Once a non-null mark has been taken, internalGrade is no longer
                            ' empty and later internal assessments of this subject add nothing:
                            ' two internal assessments both showing InternalMark 18 add 18, not
                            ' 36. A null mark adds 0 and leaves internalGrade empty, so the next
                            ' assessment is tried.
                            If internalGrade = "" Then
                                If considerPromotion = "Y" Then
                                    If IsDBNull(drS(0)("InternalMark")) Then
                                        intTotal += 0
                                    Else
                                        intTotal += Val(drS(0)("InternalMark"))
                                    End If
                                End If
                                If IsDBNull(drS(0)("InternalMark")) Then
                                    internalGrade = ""
                                Else
                                    internalGrade = getOriginalVal(drS(0)("InternalMark"))
                                End If
                                If Not (IsDBNull(drS(0)("InternalMarkInPer"))) Then
                                    per = ourRound(drS(0)("InternalMarkInPer"))
                                End If
                                If Not (IsDBNull(drS(0)("InternalGrade"))) Then
                                    Dim gradeInternal As String = drS(0)("InternalGrade")
                                End If
                            End If
                            If Not (IsDBNull(drS(0)("Attendance"))) Then
                                If drS(0)("Attendance") = "A" Then
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            'for terminal exam
            If Not (IsNothing(assessTerminal)) Then
                If assessTerminal.Length > 0 Then
                    terminalGrade = ""
                    For k = 0 To assessTerminal.Length - 1
                        ra2 = dtSubjectaAndAssessments.Select("SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " And AssessmentId=" & assessTerminal(k)("AssessmentId") & " And ConsiderPromotion='Y'")
                        If ra2.Length > 0 Then
                            cp = ra2(0)("ConsiderPromotion")
                        End If
                        drSubject = dtStudentMarkDetails.Select("AssessmentId=" & assessTerminal(k)("AssessmentId") & " AND SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " AND AdmissionNo=" & admNo & " And ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                        If drSubject.Length > 0 Then
                            ' The same once-per-subject guard applies, but it is keyed on the
                            ' TerminalGrade name: while that name is null the guard stays open and
                            ' the next terminal assessment's TerminalMark is added as well.
                            If terminalGrade = "" Then
                                If cp = "Y" Then
                                    If IsDBNull(drSubject(0)("TerminalMark")) Then
                                        terminalTotal += 0
                                    Else
                                        terminalTotal += Val(drSubject(0)("TerminalMark"))
                                    End If
                                End If
                                If IsDBNull(drSubject(0)("TerminalGrade")) Then
                                    terminalGrade = ""
                                Else
                                    terminalGrade = drSubject(0)("TerminalGrade")
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            'term total
            drSubject = dtStudentMarkDetails.Select("SubjectId=" & dtSubjects.Rows(i)("SubjectId") & " AND AdmissionNo=" & admNo & " AND TermId=" & cboTerm.SelectedValue)
            ' The term mark, percentage and grades are read from the student's first row for the
            ' subject, whatever its assessment.
            If drSubject.Length > 0 Then
                If Not (IsDBNull(drSubject(0)("TermMark"))) Then
                    Dim termMark As String = getOriginalVal(drSubject(0)("TermMark"))
                End If
                If Not (IsDBNull(drSubject(0)("TermMarkInPer"))) Then
                    per = ourRound(drSubject(0)("TermMarkInPer"))
                End If
                If Not (IsDBNull(drSubject(0)("TermGrade"))) Then
                    Dim termGrade As String = drSubject(0)("TermGrade")
                End If
                If Not (IsDBNull(drSubject(0)("PromotionGrade"))) Then
                    Dim promotionGrade As String = drSubject(0)("PromotionGrade")
                End If
            End If
        Next

        'internal grand total
        If rbnOveralli.Checked Then
            ' In the rbnOveralli mode the totals become percentages. Internal grand total =
            ' promotionalSubjectCount × per-subject internal maximum: 4 subjects × 20 = 80, and an
            ' intTotal of 60 gives 75%, which getGrade then maps to a band.
            Dim intSubjTotal As Decimal
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                intSubjTotal = internalTotalTerm1
            Else
                intSubjTotal = internalTotalTerm2
            End If
            Dim intGrandTotal As Decimal = 0
            intGrandTotal = promotionalSubjectCount * intSubjTotal
            Dim intPer As Decimal = 0
            ' A zero grand total, from no promotional subjects or a zero maximum, skips the
            ' division rather than dividing by zero.
            If intGrandTotal <> 0 Then
                intPer = (intTotal / intGrandTotal) * 100
                intPer = ourRound(intPer)
                internalGrade = getGrade(intPer)
                'next get the grade as well
                dtGrade = getGrade()
                If dtGrade.Rows.Count > 0 Then
                    ' The grade with the lowest MinPercentage is the failing grade; the student's
                    ' promotional rows for this term holding that InternalGradeId are then
                    ' selected. An empty grade table leaves minPer at 0.
                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                Else
                    minPer = 0
                End If
                Dim resultArr() As DataRow = dtGrade.Select("MinPercentage=" & minPer)
                If resultArr.Length > 0 Then
                    drS = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND InternalGradeId=" & resultArr(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                    If drS.Length > 0 Then
                        Dim dtResult As DataTable = drS.CopyToDataTable
                        Dim grade As String = resultArr(0)("GradeName")
                    End If
                End If
            End If
            'terminal grand total
            Dim ttTotal As Decimal
            ' The terminal percentage follows the same steps: 4 subjects × 80 = 320, and a
            ' terminalTotal of 240 gives 75%.
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                ttTotal = terminalTotalTerm1
            Else
                ttTotal = terminalTotalTerm2
            End If
            Dim ttGrandTotal As Decimal = 0
            ttGrandTotal = promotionalSubjectCount * ttTotal
            Dim ttPer As Decimal = 0
            If ttGrandTotal <> 0 Then
                ttPer = ourRound((terminalTotal / ttGrandTotal) * 100)
                dtGrade = getGrade()
                If dtGrade.Rows.Count > 0 Then
                    minPer = dtGrade.Compute("MIN(MinPercentage)", "")
                Else
                    minPer = 0
                End If
                Dim resultArr() As DataRow = dtGrade.Select("MinPercentage=" & minPer)
                If resultArr.Length > 0 Then
                    drS = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y' AND TerminalGradeId=" & resultArr(0)("GradeId") & " AND TermId=" & cboTerm.SelectedValue)
                    If drS.Length > 0 Then
                        Dim dtResult As DataTable = drS.CopyToDataTable
                        Dim grade As String = resultArr(0)("GradeName")
                    End If
                End If
            End If

            'term grand total
            If cboTerm.SelectedValue = gcnstTerm1Id Then
                termTotal = term1Total
            Else
                termTotal = term2Total
            End If
            Dim tGrandTotal As Decimal = 0
            If Not (promotionalSubjectCount = 0) Then
                ' The term percentage combines both parts as (intTotal + terminalTotal) /
                ' (promotionalSubjectCount × termTotal) × 100, so (60 + 240) / (4 × 100) × 100 =
                ' 75.
                tGrandTotal = promotionalSubjectCount * termTotal
                Dim tPer As Decimal = 0
                If tGrandTotal <> 0 Then
                    tPer = ourRound(((intTotal + terminalTotal) / tGrandTotal) * 100)
                    If tPer <> 0 Then
                    End If
                End If
            Else
                tGrandTotal = 0
            End If
        End If


        ' Additional subjects are handled only when both their subject list and their assessment
        ' list are non-empty.
        If dtSubjectAdditional.Rows.Count > 0 Then
            If dtAssessmentsAdditional.Rows.Count > 0 Then
                Dim assessID As String = ""
                drSubject = dtAssessmentsAdditional.Select("TermId=" & cboTerm.SelectedValue)
                If drSubject.Length > 0 Then
                    ' The term's additional assessment rows are walked in order. j grows by 2 at
                    ' the first row and whenever AssessmentId differs from the row before it, so
                    ' ids 3, 3, 4 give 5 → 7 → 7 → 9. Only adjacent repeats are merged, so ids 3,
                    ' 4, 3 count three times.
                    j = 5
                    assessID = drSubject(0)("AssessmentId")
                    For l = 0 To drSubject.Length - 1
                        If l = 0 Then
                            j = j + 2
                        Else
                            If assessID <> drSubject(l)("AssessmentId") Then
                                assessID = drSubject(l)("AssessmentId")
                                j = j + 2
                            End If
                        End If
                    Next
                End If

                Dim drAdd() As DataRow
                Dim assessIdA As String = ""
                ' drPassCount is not assigned in this method and so is 0, which makes drAddCount
                ' the number of additional subjects.
                drAddCount = dtSubjectAdditional.Rows.Count + drPassCount
                For aj = 0 To dtSubjectAdditional.Rows.Count - 1
                    Dim drso() As DataRow = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjectAdditional.Rows(aj)("CourseSubjectId") & " And AdmissionNo=" & admNo)
                    ' For each additional subject the same assessment walk is repeated, looking up
                    ' the student's non-promotional row once per distinct assessment.
                    j = 5
                    If drSubject.Length > 0 Then
                        j = 5
                        assessIdA = drSubject(0)("AssessmentId")
                        For l = 0 To drSubject.Length - 1
                            If l = 0 Then
                                drAdd = dtStudentMarkDetails.Select("AssessmentId=" & assessIdA & " And CourseSubjectId=" & dtSubjectAdditional.Rows(aj)("CourseSubjectId") & " AND AdmissionNo=" & admNo & " AND ConsiderPromotion='N'" & "  And TermId=" & cboTerm.SelectedValue)
                                If drAdd.Length > 0 Then
                                    ' A mark is read when Attendance is null or anything other
                                    ' than "A". An "A" skips the mark, and so does a null mark
                                    ' with null attendance.
                                    If IsDBNull(drAdd(0)("Attendance")) Then
                                        If IsDBNull(drAdd(0)("Mark")) Then
                                        Else
                                            Dim adjMark As Double = drAdd(0)("Mark")
                                        End If
                                    Else
                                        If Not (drAdd(0)("Attendance") = "A") Then
                                            Dim adjMark As Double = drAdd(0)("Mark")
                                        End If
                                    End If
                                End If
                                j = j + 2
                            Else
                                If assessIdA <> drSubject(l)("AssessmentId") Then
                                    assessIdA = drSubject(l)("AssessmentId")
                                    drAdd = dtStudentMarkDetails.Select("AssessmentId=" & assessIdA & " And CourseSubjectId=" & dtSubjectAdditional.Rows(aj)("CourseSubjectId") & " And AdmissionNo=" & admNo & " And ConsiderPromotion='N'" & " And TermId=" & cboTerm.SelectedValue)
                                    If drAdd.Length > 0 Then
                                        If IsDBNull(drAdd(0)("Attendance")) Then
                                            If IsDBNull(drAdd(0)("Mark")) Then
                                            Else
                                                Dim adjMark As Double = drAdd(0)("Mark")
                                            End If
                                        Else
                                            If Not (drAdd(0)("Attendance") = "A") Then
                                                Dim adjMark As Double = drAdd(0)("Mark")
                                            End If
                                        End If
                                    End If
                                    j = j + 2
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the promotion list for the chosen course, term and optional division. It loads the
    ''' students' term assessment rows (dtMarks), the student list with empty Status and StatusId
    ''' columns (dtStud) and each student's weighted overall percentage (dtInfo). It then sets each
    ''' student's status by the selected mode, filters by the Passed or Failed choice and renders
    ''' rdlcPromotionList.rdlc.
    ''' </summary>
    Private Sub viewReport()
        Dim dtMarks, dtFinal, dtInfo As DataTable
        Dim dr, dt1, dt2 As DataRow()
        Dim DicParam As Hashtable
        Dim qry, conditionStr, condition2Str, condition3Str As String
        Dim per As Integer
        Dim i As Int32

        'getting data for a particular subject only
        Dim subjectCondition As String = "0 as CourseSubjectId  ,'' as SubjectName, '' as ShortName, 0 as SlOrder"
        ' These placeholder constants fill the subject columns of the aggregate query, so it
        ' groups by student and term only and returns one overall row per student and term rather
        ' than one per subject.
        Dim subjectCondition2 As String = " 0,'' , '' ,0 "
        dtGrade = getGrade()
        If dtGrade.Rows.Count > 0 Then
            'for promotion only
            dtGrade.Select("MinPercentage<" & schoolMinPer)
        End If
        ' dtMarks holds one distinct row per student, course subject, term and assessment, with
        ' the term and promotion grade ids and the promotion flag.
        qry = "SELECT DISTINCT USACourseFinalOverAll.AdmissionNo, USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACourseFinalTerm.PromotionGradeId, USACourseFinalAssessment.AssessmentId, USACourseSubjectAssessment.ConsiderPromotion,TermGradeId
                  FROM (((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) INNER JOIN 
                  USACourseSubjectAssessment ON (USACourseFinalOverAll.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USACourseFinalAssessment.AssessmentId = USACourseSubjectAssessment.AssessmentId)) INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo
                  WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((Students.CourseID)=" & cboCourse.SelectedValue & ") "

        ' The division filter is added only when the division value is not -9999. The closing
        ' parenthesis appended next balances the opening one of the WHERE clause whether or not
        ' the filter was added.
        If cboDivision.SelectedValue <> -9999 Then qry = qry & " AND ((Students.DivisionID)=" & cboDivision.SelectedValue & ")"
        qry = qry & ")" : dtMarks = getDataTable(qry, conSchool, Nothing)

        ' Status and StatusId start as empty text columns that the status loop below fills.
        qry = "SELECT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.AdmissionNoActual, '' AS Status, '' AS StatusId, Courses.ConfirmCourse, Divisions.DivisionID, Divisions.Description, Divisions.SlOrder
                  FROM Divisions INNER JOIN (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)
                  WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") "
        If cboDivision.SelectedValue <> -9999 Then qry = qry & " AND ((Students.DivisionID) =" & cboDivision.SelectedValue & ")"
        qry = qry & ")" : dtStud = getDataTable(qry, conSchool, Nothing)


        'getting the final total marks of all subjects and asssessments based on course,division and term selected
        conditionStr = " 1 = 1 "
        ' Each condition starts with the always-true 1 = 1, so optional filters can be appended
        ' with AND.
        condition2Str = " 1 = 1 "
        If cboCourse.SelectedValue <> -9999 Then conditionStr = conditionStr & " AND Students.CourseID = " & cboCourse.SelectedValue
        If cboDivision.SelectedValue <> -9999 Then conditionStr = conditionStr & " AND Students.DivisionID = " & cboDivision.SelectedValue
        If cboTerm.SelectedValue <> -99999 Then condition2Str = condition2Str & " AND Term_usastudents.TermId = " & cboTerm.SelectedValue

        condition3Str = " 1 = 1 "
        ' Only promotional assessments count toward the weighted maximum, in both the max-mark and
        ' the course sub-queries.
        condition3Str = " USACourseSubjectAssessment.ConsiderPromotion = 'Y' "

        Dim qryStudents, qryCourse, qryMark As String
        ' qryMaxMark lists each promotional course-subject assessment with its weightage and term
        ' from the final settings; GROUP BY removes the duplicates that the join to
        ' USACourseFinalSettingDet creates.
        Dim qryMaxMark As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalSetting.CourseSubjectAssessmentId, USACourseSubjectAssessment.Weightage, USACourseFinalSetting.TermId, USACourseSubjectAssessment.AssessmentId
                    FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                    WHERE " & condition3Str & "
                    GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalSetting.CourseSubjectAssessmentId, USACourseSubjectAssessment.Weightage, USACourseFinalSetting.TermId, USACourseSubjectAssessment.AssessmentId"
        ' qryCourse narrows this to course, course subject, term, assessment and weightage.
        qryCourse = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, Term_maxmark.TermId, Term_maxmark.AssessmentId, Term_maxmark.Weightage
                    FROM USACourseSubjectAssessment INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (" & qryMaxMark & ") As Term_maxmark ON USACourseSubject.CourseSubjectId = Term_maxmark.CourseSubjectId) ON (USACoursePart.CoursePartId = USACourseSubject.CoursePartId) AND (USACoursePart.CourseId = Term_maxmark.CourseId)) ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USACourseSubjectAssessment.AssessmentId = Term_maxmark.AssessmentId)
                    WHERE " & condition3Str & "
                    GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, Term_maxmark.TermId, Term_maxmark.AssessmentId, Term_maxmark.Weightage"
        ' qryStudents pairs every student with every assessment slot of the student's course, so a
        ' slot with no mark still adds its weightage.
        qryStudents = "SELECT Students.AdmissionNo, Term_usaCourse.CourseId, Term_usaCourse.CourseSubjectId, Term_usaCourse.AssessmentId, Term_usaCourse.Weightage, Term_usaCourse.TermId
                    FROM Students INNER JOIN (" & qryCourse & ") as Term_usaCourse ON Students.CourseID = Term_usaCourse.CourseId"
        ' qryMark returns the marks actually recorded per student, course subject, assessment and
        ' term.
        qryMark = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalAssessment.Mark, USACourseFinalAssessment.AssessmentId, USACourseFinalTerm.TermId
                    FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId
                    GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalAssessment.Mark, USACourseFinalAssessment.AssessmentId, USACourseFinalTerm.TermId"

        ' Marks are left-joined onto the slots and summed per student and term: Perc = Sum(Mark) /
        ' Sum(Weightage) × 100. Sum skips nulls, so a missing mark counts as 0 while its weightage
        ' stays. Weightages 50, 50 and 100 with marks 40, 35 and none give 75 / 200 = 37.5%. The
        ' outer LEFT JOIN keeps students without slots, with a null Perc.
        qry = "SELECT students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description AS Course, students.DivisionID, Divisions.Description AS Division, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0) AS Perc, A.SubjectName, A.ShortName, A.SlOrder,A.TotalMaxMark AS TotalScore
                    FROM Divisions INNER JOIN (Courses INNER JOIN (students LEFT JOIN (
                            SELECT Term_usastudents.AdmissionNo, Term_usastudents.TermId, Sum(Term_mark.Mark) AS Score, Sum(Term_usastudents.Weightage) AS TotalMaxMark, (Sum([Term_mark].[Mark])/Sum([Term_usastudents].[Weightage]))*100 AS Perc, " & subjectCondition & "
                            From USASubjectMaster INNER JOIN (((
                            " & qryStudents & "
                            ) As Term_usastudents LEFT JOIN (
                            " & qryMark & "
                            ) As Term_mark On (Term_usastudents.AdmissionNo = Term_mark.AdmissionNo) And (Term_usastudents.CourseSubjectId = Term_mark.CourseSubjectId) And (Term_usastudents.AssessmentId = Term_mark.AssessmentId) And (Term_usastudents.TermId = Term_mark.TermId)) INNER JOIN USACourseSubject On Term_usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                            WHERE " & condition2Str & "
                            GROUP BY Term_usastudents.AdmissionNo, Term_usastudents.TermId, " & subjectCondition2 & "
                            )As A  
                    ON students.AdmissionNo = A.AdmissionNo) ON Courses.CourseID = students.CourseID) ON Divisions.DivisionId = students.DivisionId
                    WHERE " & conditionStr & "
                    GROUP BY students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description, students.DivisionID, Divisions.Description, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0), A.SubjectName, A.ShortName, A.SlOrder, students.classNo, Courses.SectionID
                    ORDER BY students.CourseID, students.DivisionID, students.classNo"
        dtInfo = getDataTable(qry, conSchool, Nothing)

        ' With no students the report shows no data; with students but no term marks it reports
        ' that mark entry is not generated.
        If dtStud.Rows.Count > 0 Then
            If dtMarks.Rows.Count > 0 Then

                ' getGrade() refreshes the field dt, which the next lines read. The grade table
                ' must not be empty: MIN over no rows cannot be stored in the Integer minPer, and
                ' dt1(0) is used below.
                getGrade()
                ' dt1 holds the failing grade, the one with the lowest MinPercentage.
                minPer = dt.Compute("MIN(MinPercentage)", "")
                'For failed
                dt1 = dt.Select("MinPercentage =" & minPer)

                For i = 0 To dtStud.Rows.Count - 1
                    ' A student with no rows in dtMarks gets StatusId 2, which is neither
                    ' statusEnum value. The Passed and Failed filters therefore drop that student,
                    ' while All keeps them with an empty Status.
                    dr = dtMarks.Select("AdmissionNo=" & dtStud.Rows(i)("AdmissionNo"))
                    If dr.Count > 0 Then
                        dtFinal = dr.CopyToDataTable 'we get only filtered data based on particular studentname
                        ' rbnOverall mode: the student fails if any promotional row has the
                        ' failing grade as TermGradeId.
                        If rbnOverall.Checked Then
                            dt2 = dtFinal.Select("ConsiderPromotion='Y' AND TermGradeId=" & dt1(0)("GradeId"))
                        Else
                            ' rbnOveralli mode compares dtInfo's Perc, with null read as 0,
                            ' against schoolMinPer. Any other mode fails the student when a
                            ' promotional row's PromotionGradeId is the failing grade or is null.
                            If rbnOveralli.Checked Then
                                dr = dtInfo.Select("AdmissionNo=" & dtStud.Rows(i)("AdmissionNo"))
                                If dr.Count > 0 Then
                                    If IsDBNull(dr(0)("Perc")) Then per = 0 Else per = dr(0)("Perc")
                                End If
                            Else
                                'For seperate for internal and terminal
                                dt2 = dtFinal.Select("ConsiderPromotion='Y' AND (PromotionGradeId=" & dt1(0)("GradeId") & " OR PromotionGradeId Is Null)")
                            End If
                        End If

                        ' A failing result is worded Failed for courses whose ConfirmCourse is
                        ' gcnstCourseNine or gcnstCourseTen, and Needs Improvement otherwise. Both
                        ' store StatusId 0; a pass stores 1.
                        If rbnOveralli.Checked = False Then
                            If dt2.Count > 0 Then
                                If dtStud.Rows(i)("ConfirmCourse") = gcnstCourseNine Or dtStud.Rows(i)("ConfirmCourse") = gcnstCourseTen Then
                                    dtStud.Rows(i)("Status") = "Failed"
                                    dtStud.Rows(i)("StatusId") = 0
                                Else
                                    dtStud.Rows(i)("Status") = "Needs Improvement"
                                    dtStud.Rows(i)("StatusId") = 0
                                End If
                            Else
                                dtStud.Rows(i)("Status") = "Passed"
                                dtStud.Rows(i)("StatusId") = 1
                            End If
                        Else
                            ' A Perc of 39 with schoolMinPer 40 is below the pass mark; exactly 40
                            ' passes.
                            If per < schoolMinPer Then
                                If dtStud.Rows(i)("ConfirmCourse") = gcnstCourseNine Or dtStud.Rows(i)("ConfirmCourse") = gcnstCourseTen Then
                                    dtStud.Rows(i)("Status") = "Failed"
                                    dtStud.Rows(i)("StatusId") = 0
                                Else
                                    dtStud.Rows(i)("Status") = "Needs Improvement"
                                    dtStud.Rows(i)("StatusId") = 0
                                End If
                            Else
                                dtStud.Rows(i)("Status") = "Passed"
                                dtStud.Rows(i)("StatusId") = 1
                            End If
                        End If

                    Else
                        dtStud.Rows(i)("StatusId") = 2
                    End If
                Next
                ' Passed and Failed replace dtStud with a copy of the matching rows; when none
                ' match, the viewer is hidden and nothing is shown. All keeps every row, including
                ' those with StatusId 2.
                If rbnPassed.Checked Then
                    dr = dtStud.Select("StatusId=" & statusEnum.passed)
                    If dr.Count > 0 Then
                        dtStud = dr.CopyToDataTable
                    Else
                        uMsgE("No Data For Specified Condition") : rvPromotionList.Visible = False : Exit Sub
                    End If
                Else
                    If rbnFailed.Checked Then
                        dr = dtStud.Select("StatusId=" & statusEnum.Failed)
                        If dr.Count > 0 Then
                            dtStud = dr.CopyToDataTable
                        Else
                            uMsgE("No Data For Specified Condition") : rvPromotionList.Visible = False : Exit Sub
                        End If
                    End If
                End If


                ' Report parameters are the school name, the place, the course and term texts and
                ' the label of the chosen status filter.
                DicParam = New Hashtable
                DicParam.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
                DicParam.Add("StrPlace", gSchoolPlace)
                DicParam.Add("StrCourse", cboCourse.Text)
                DicParam.Add("StrTerm", cboTerm.Text)
                If rbnAll.Checked Then
                    DicParam.Add("Status", rbnAll.Text)
                ElseIf rbnPassed.Checked Then
                    DicParam.Add("Status", rbnPassed.Text)
                Else
                    DicParam.Add("Status", rbnFailed.Text)
                End If

                rvPromotionList.Visible = True
                ' The student table is bound under the dataset name dtPromotionList.
                ViewRpt(rvPromotionList, dtStud, "dtPromotionList", "rdlcPromotionList.rdlc", DicParam)
                Exit Sub
            End If
            uMsgE("Mark Entry not generated")
            rvPromotionList.Visible = False
            Exit Sub
        End If

        uMsgE("No Data For Specified Condition")
        rvPromotionList.Visible = False

    End Sub

    ''' <summary>
    ''' Relabels the failed option to match the wording viewReport uses for this course: Failed for
    ''' ConfirmCourse gcnstCourseNine or gcnstCourseTen, Needs Improvement otherwise, and the
    ''' combined label when no course is chosen.
    ''' </summary>
    Private Sub changeRbName()
        If cboCourse.SelectedValue <> -99999 Then
            Dim strcourse As String
            strcourse = "SELECT Courses.ConfirmCourse FROM Courses WHERE (((Courses.CourseID)=" & cboCourse.SelectedValue & "))"
            Dim cmdCourse As OleDbCommand = New OleDbCommand()
            cmdCourse = New OleDbCommand(strcourse, conSchool)
            ' Or does not short-circuit, so ExecuteScalar runs the query once for each side of the
            ' comparison.
            If cmdCourse.ExecuteScalar = gcnstCourseNine Or cmdCourse.ExecuteScalar = gcnstCourseTen Then
                rbnFailed.Text = "Failed"
            Else
                rbnFailed.Text = "Needs Improvement"
            End If
        Else
            rbnFailed.Text = "Failed/Needs Improvement"
        End If
    End Sub

    ''' <summary>
    ''' Errors during setup go to errorTrap instead of stopping the form load.
    ''' </summary>
    Private Sub frmPromotionList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            init()
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    'Start Of View Change Events ********************************************************************************************************************


    Private Sub rbnOveralli_CheckedChanged(sender As Object, e As EventArgs) Handles rbnOveralli.CheckedChanged
        ' Each mode button bolds itself and unbolds the other two when checked. Every change hides
        ' the report, so a report for the old criteria is not left on screen.
        If rbnOveralli.Checked Then
            rbnOveralli.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            rbnOverall.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbnSeperate.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbnOveralli.Focus()
        End If
        rvPromotionList.Visible = False
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Reacts only when the course combo is the active control, so selection changes raised
            ' while another control is active leave the division and term lists alone.
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboCourse" Then
                    ' After a course change the failed label, divisions and terms are refreshed
                    ' together, so all of them match the new course.
                    If cboCourse.SelectedValue <> Nothing Then
                        changeRbName()
                        fillDivision()
                        fillTerm()
                        cboCourse.Focus()
                        rvPromotionList.Visible = False

                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is reset in both the normal and the error path, so a failure does not leave the
    ''' wait cursor showing.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The report is built only after isValidView confirms that a course and a term are chosen.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                Cursor = Cursors.WaitCursor
                viewReport()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' The status filter buttons only change their font and hide the current report; the filter
    ''' itself is applied when View is clicked.
    ''' </summary>
    Private Sub rbnAll_CheckedChanged(sender As Object, e As EventArgs) Handles rbnAll.CheckedChanged
        Try
            If rbnAll.Checked Then
                rbnAll.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnAll.Focus()
            Else
                rbnAll.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            rvPromotionList.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbnPassed_CheckedChanged(sender As Object, e As EventArgs) Handles rbnPassed.CheckedChanged
        Try
            If rbnPassed.Checked Then
                rbnPassed.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnPassed.Focus()
            Else
                rbnPassed.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            rvPromotionList.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbnFailed_CheckedChanged(sender As Object, e As EventArgs) Handles rbnFailed.CheckedChanged
        Try
            If rbnFailed.Checked Then
                rbnFailed.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbnFailed.Focus()
            Else
                rbnFailed.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            rvPromotionList.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Changing the division hides the report; the other lists do not depend on it and need no
    ''' refill.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        rvPromotionList.Visible = False
    End Sub

    ''' <summary>
    ''' Changing the term likewise only hides the report.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        rvPromotionList.Visible = False
    End Sub


    ''' <summary>
    ''' Overall mode; viewReport then judges each student by TermGradeId.
    ''' </summary>
    Private Sub rbnOverall_CheckedChanged(sender As Object, e As EventArgs) Handles rbnOverall.CheckedChanged
        If rbnOverall.Checked Then
            rbnOverall.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            rbnSeperate.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbnOveralli.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbnOverall.Focus()
        End If
        rvPromotionList.Visible = False
    End Sub

    ''' <summary>
    ''' When checked, viewReport judges students by PromotionGradeId, because neither rbnOverall nor
    ''' rbnOveralli is checked.
    ''' </summary>
    Private Sub rbnSeperate_CheckedChanged(sender As Object, e As EventArgs) Handles rbnSeperate.CheckedChanged
        If rbnSeperate.Checked Then
            rbnSeperate.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            rbnOverall.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbnOveralli.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbnSeperate.Focus()
        End If
        rvPromotionList.Visible = False
    End Sub

    'End Of View Change Events ********************************************************************************************************************

End Class
