' Loads from the school database everything a term report card needs for the course, term and
' division chosen in the combo boxes and for the admission numbers in strSelCont, and keeps each
' result in form-level tables, totals and strings that the rest of the class reads. getData runs
' the loaders in a fixed order: getInternalFullName reads dtAssessments, which
' getInternalTerminalAssessments fills earlier, and getGrade reads the scholastic grade bands
' built by getGradeTypeCholastic. Subjects and assessments are each fetched twice, once for
' ConsiderPromotion='Y' and once for 'N', so they land in a main table and an "additional" table.
' pageSetUpSection sets the print layout of an Excel worksheet, with its zoom taken from the
' form's trackBar.
Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets every print setting of the worksheet in one With block; the scale comes from
    ''' trackBar.Value, so moving the slider changes how large the printed card is. Excel accepts
    ''' Zoom values from 10 to 400 only.
    ''' </summary>
    Private Sub pageSetUpSection(ByVal shXL As Microsoft.Office.Interop.Excel.Worksheet)
        With shXL.PageSetup
            .RightMargin = 0
            .LeftMargin = 0
            .TopMargin = 0.5
            .BottomMargin = 0.5
            .CenterHorizontally = True
            .CenterVertically = True
            .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
            .PrintGridlines = False
            .Zoom = trackBar.Value
        End With
    End Sub
    ''' <summary>
    ''' The order matters. getInternalFullName uses dtAssessments and must run after
    ''' getInternalTerminalAssessments. Anything that calls getGrade needs getGradeTypeCholastic to
    ''' have run first, because that method fills dtGradeDetails_Scholastic. Each loader replaces
    ''' the shared field it fills, so calling getData again reloads all of them for the current
    ''' selections.
    ''' </summary>
    Private Sub getData()
        getSubjects()
        getInternalTerminalAssessments()
        getStudentDetails()
        getStudOptionSubject()
        getStudMarkDetails()
        getGradeTypeCholastic()
        getGradeType_Co_scholastic()
        getRemarks()
        getGraphValues()
        getRank()
        getSubjectsAndAssessments()
        getStudentAttendance()
        getInternalFullName()
    End Sub

    ''' <summary>
    ''' Fills dtSubjects and dtSubjectAdditional with report-card subjects of part gcnstPart1Id that
    ''' have a trial in the selected term. Both lists are ordered by SlOrder, and GROUP BY with
    ''' DISTINCT gives one row per CourseSubjectId.
    ''' </summary>
    Private Sub getSubjects()
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder " &
            " FROM ((((USACourseSubjectTrial" &
            " INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)" &
            " INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" &
            " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)" &
            " INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)" &
            " INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId" &
            " WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
            " AND ConsiderPromotion='Y' " &
            " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
            " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " &
            " ORDER BY USACourseSubject.SlOrder;"

        ' Holds only rows with ConsiderPromotion='Y', because the WHERE clause above filters on
        ' that value.
        dtSubjects = getDataTable(strQry, conSchool, Nothing)


        ' The query already returns only 'Y' rows, so this count is the same as
        ' dtSubjects.Rows.Count. For example, five subjects returned gives promotionalSubjectCount
        ' = 5.
        Dim rows() As DataRow = dtSubjects.Select("ConsiderPromotion='Y'")
        promotionalSubjectCount = rows.Length

        ' Same joins and grouping as the first query. Only the ConsiderPromotion filter is flipped
        ' to 'N', which gives the subjects that are shown on the card but are not counted for
        ' promotion.
        strQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder " &
                    " FROM ((((USACourseSubjectTrial" &
                    " INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)" &
                    " INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" &
                    " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)" &
                    " INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)" &
                    " INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId" &
                    " WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
                    " AND ConsiderPromotion='N' " &
                    " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                    " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " &
                    " ORDER BY USACourseSubject.SlOrder;"

        dtSubjectAdditional = getDataTable(strQry, conSchool, Nothing)

    End Sub


    'This assessments will be of consider promotion
    Private Sub getInternalTerminalAssessments()
        ' The totals are form-level fields, so they are cleared first. Without this, running the
        ' report again would add the new maximum marks on top of the old ones.
        internalTotal = 0
        terminalTotal = 0
        termTotal = 0
        ' Returns the promotion-counted assessments set up for this course and term, in
        ' AssessmentOrder. DISTINCT runs over every selected column, so the same assessment with
        ' two different MaxMark values would appear twice and be added twice.
        strQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark ,USACourseSubjectAssessment.AssessmentOrder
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
                    And USACourseFinalTerm.TermId=" & cboTerm.SelectedValue & "
                    ORDER BY USACourseSubjectAssessment.AssessmentOrder  "
        dtAssessments = getDataTable(strQry, conSchool, Nothing)
        If dtAssessments.Rows.Count > 0 Then
            'internal marks
            'terminal marks
            Dim i As Integer
            For i = 0 To dtAssessments.Rows.Count - 1
                ' Any row whose AssessmentType is "I" counts as internal. Every other type counts
                ' as terminal. For example, I=20, I=20 and T=60 give internalTotal 40,
                ' terminalTotal 60 and termTotal 100.
                If dtAssessments.Rows(i).Item("AssessmentType") = "I" Then
                    internalTotal += Val(dtAssessments.Rows(i).Item("MaxMark"))
                Else
                    terminalTotal += Val(dtAssessments.Rows(i).Item("MaxMark"))
                End If
                ' termTotal collects the maximum mark of every assessment in the loop, whatever
                ' its type, so it equals internalTotal plus terminalTotal.
                termTotal += Val(dtAssessments.Rows(i).Item("MaxMark"))
            Next
        End If
        ' When dtAssessments is empty, the totals stay 0 and still pass through getTwoDecimals.
        internalTotal = getTwoDecimals(internalTotal)
        terminalTotal = getTwoDecimals(terminalTotal)
        termTotal = getTwoDecimals(termTotal)

        ' Same query with ConsiderPromotion='N'. These assessments are kept in
        ' dtAssessmentsAdditional only and do not add to any of the three totals.
        strQry = " SELECT DISTINCT USAAssessmentMaster.AssessmentId,AssessmentShort,AssessmentName,AssessmentType,ConsiderPromotion,MaxMark ,USACourseSubjectAssessment.AssessmentOrder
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
                    And USACourseFinalTerm.TermId=" & cboTerm.SelectedValue & "
                    ORDER BY USACourseSubjectAssessment.AssessmentOrder  "
        dtAssessmentsAdditional = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Builds a legend of the internal assessments in the order of dtAssessments. Each entry is
    ''' "short : name , ". The last two characters are then cut off, so "PT : Periodic Test , "
    ''' becomes "PT : Periodic Test " with a trailing space. If there are no internal rows, the
    ''' legend stays an empty string.
    ''' </summary>
    Private Sub getInternalFullName()
        Dim rows() As DataRow = dtAssessments.Select("AssessmentType='I'")
        internalFullName = ""
        If rows.Length > 0 Then
            Dim i As Integer
            For i = 0 To rows.Length - 1
                internalFullName += rows(i).Item("AssessmentShort") & " : " & rows(i).Item("AssessmentName") & " , "
            Next
        End If
        If internalFullName.Length > 2 Then
            internalFullName = internalFullName.Substring(0, internalFullName.Length - 2)
        Else
            internalFullName = internalFullName
        End If
    End Sub

    ''' <summary>
    ''' Loads one row per selected student, with class, guardian relation, and the DOB and parent
    ''' names from the table expression in dbStudentstr. The joins are inner joins, so a student
    ''' with no matching division, relation or reg row is left out. Rows are sorted by ClassNo and
    ''' then Name.
    ''' </summary>
    Private Sub getStudentDetails()
        strQry = "SELECT Students.AdmissionNo, Students.Name, " &
              "Students.AdmissionNoActual, Students.ClassNo, Students.DivisionID, Divisions.Description as Class, Students.GName, Students.GRelationID, " &
              "Relations.Description as Relation ,reg.DOB,reg.MotherName,FatherName " &
              "FROM " &
              "(((Students INNER JOIN Divisions ON Divisions.DivisionId=Students.DivisionID) " &
              "INNER JOIN Relations ON Relations.RelationID = Students.GRelationID)" &
              "INNER JOIN  (SELECT *  FROM " & dbStudentstr & " ) AS reg ON Students.AdmissionNo= reg.AdmissionNo)" &
              " WHERE Students.AdmissionNo IN(" & strSelCont & ") ORDER BY Students.ClassNo,Students.Name"
        dtStudentPersonalDetails = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Lists the optional subjects chosen by each selected student within this course. A student
    ''' with several options has several rows.
    ''' </summary>
    Private Sub getStudOptionSubject()
        strQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, " &
                  "USASubjectMaster.SubjectName, USASubjectMaster.ShortName,USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId " &
                  "FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = " &
                  "USACourseSubject.CourseSubjectId) " &
                  "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId " &
                  "= USASubjectMaster.SubjectId " &
                  "WHERE  USACoursePart.CourseId= " & cboCourse.SelectedValue & " AND USAStudentOptions.AdmissionNo IN (" & strSelCont & ")"
        dtStudentOptionDetails = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Returns one row per student, subject and assessment for the selected course, term and
    ''' division. It carries the assessment mark together with the term-level internal, terminal and
    ''' term marks, percentages and grades. The four grade joins are LEFT JOINs, so a missing grade
    ''' id gives a null grade name and the row is still kept. Rows are sorted by AdmissionNo,
    ''' SubjectId and AssessmentId.
    ''' </summary>
    Private Sub getStudMarkDetails()
        strQry = "SELECT USACourseFinalOverAll.AdmissionNo, Students.Name, USAAssessmentMaster.AssessmentId, " &
            "USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentType, USACourseSubject.CourseSubjectId, " &
            "USACourseSubject.SubjectId, USACourseFinalAssessment.Mark, USACourseFinalAssessment.MaxMark, USACourseFinalAssessment.AssessmentGradeId," &
            "USACourseFinalTerm.InternalMark, USACourseFinalTerm.InternalMaxMark, USACourseFinalTerm.InternalMarkInPer, " &
            "USACourseFinalTerm.TerminalMark, USACourseFinalTerm.TerminalMaxMark, USACourseFinalTerm.TerminalMarkInPer, " &
            "USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMaxMark, USACourseFinalTerm.TermMarkInPer, USACourseFinalAssessment.Attendance, " &
            "USAGradeMaster.GradeName AS InternalGrade, USAGradeMaster_1.GradeName AS TerminalGrade, USAGradeMaster_2.GradeName AS TermGrade, " &
            "USAGradeMaster_3.GradeName AS PromotionGrade, USACourseSubjectAssessment.ConsiderPromotion,PromotionGradeId,TermGradeId , USACourseFinalTerm.InternalGradeId, USACourseFinalTerm.TerminalGradeId " &
            "FROM (USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
            "INNER JOIN (((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) " &
            "INNER JOIN ((((USACourseFinalTerm LEFT JOIN USAGradeMaster ON USACourseFinalTerm.InternalGradeId = USAGradeMaster.GradeId) " &
            "LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USACourseFinalTerm.TerminalGradeId = USAGradeMaster_1.GradeId) " &
            "LEFT JOIN USAGradeMaster AS USAGradeMaster_2 ON USACourseFinalTerm.TermGradeId = USAGradeMaster_2.GradeId) " &
            "LEFT JOIN USAGradeMaster AS USAGradeMaster_3 ON USACourseFinalTerm.PromotionGradeId = USAGradeMaster_3.GradeId) ON USACourseFinalOverAll.FinalId " &
            "= USACourseFinalTerm.FinalId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseFinalAssessment ON USAAssessmentMaster.AssessmentId = " &
            "USACourseFinalAssessment.AssessmentId) ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = " &
            "USACourseFinalOverAll.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USACourseSubjectAssessment " &
            "ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USAAssessmentMaster.AssessmentId = " &
            "USACourseSubjectAssessment.AssessmentId)" &
            "WHERE (((USACourseFinalOverAll.AdmissionNo) In (" & strSelCont & ")) AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") " &
            "AND ((Students.DivisionId)=" & cboDivision.SelectedValue & "))" &
            "ORDER BY USACourseFinalOverAll.AdmissionNo, USACourseSubject.SubjectId, USAAssessmentMaster.AssessmentId;"
        dtStudentMarkDetails = getDataTable(strQry, conSchool, Nothing)
        ' noData becomes True when no marks match the selections, even if student details were
        ' found.
        If dtStudentMarkDetails.Rows.Count > 0 Then
            noData = False
        Else
            noData = True
        End If
    End Sub

    ''' <summary>
    ''' The table is created empty first, so the Rows.Count check further down still works when no
    ''' grade type is found for the term.
    ''' </summary>
    Private Sub getGradeTypeCholastic()
        dtGradeDetails_Scholastic = New DataTable
        strQry = " Select DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, " &
                 " USACoursePart.PartId, USACourseSubjectTrial.TrialId " &
                 " FROM ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                 " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" &
                 " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                 " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue &
                 ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USACoursePart.PartId)=" & gcnstPart1Id & "));"
        ' Only the first row's GradeTypeId is used. If trials in this part point to different
        ' grade types, the others are ignored.
        dtGradeType_Scholastic = getDataTable(strQry, conSchool, Nothing)

        If dtGradeType_Scholastic.Rows.Count > 0 Then
            strQry = "Select USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Scholastic.Rows(0).Item("GradeTypeId")
            dtGradeDetails_Scholastic = getDataTable(strQry, conSchool, Nothing)
        End If
        ' The legend starts with "Scholastic :-" followed directly by the first band, for example
        ' "Scholastic :-A1 : 91-100, A2 : 81-90". The ", " separator is added after every band
        ' except the last. The bands keep the order of the query, which has no ORDER BY.
        gradeValue_Scholastic = "Scholastic :-"
        If dtGradeDetails_Scholastic.Rows.Count > 0 Then
            Dim i As Integer
            For i = 0 To dtGradeDetails_Scholastic.Rows.Count - 1
                gradeValue_Scholastic += dtGradeDetails_Scholastic.Rows(i).Item("GradeName") & " : " & dtGradeDetails_Scholastic.Rows(i).Item("MinPercentage") & "-" & dtGradeDetails_Scholastic.Rows(i).Item("MaxPercentage")
                If i <> dtGradeDetails_Scholastic.Rows.Count - 1 Then gradeValue_Scholastic += ", "
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works like the scholastic loader, but uses part gcnstPart2Id. It also reads GradePoint, and
    ''' its legend lists each grade with its grade point instead of a percentage range.
    ''' </summary>
    Private Sub getGradeType_Co_scholastic()
        dtGradeDetails_Co_Scholastic = New DataTable
        strQry = " SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, " &
                  "USACoursePart.PartId, USACourseSubjectTrial.TrialId " &
                  " FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                  " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" &
                  " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " &
                  " WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")" &
                  " AND ((USACoursePart.PartId)=" & gcnstPart2Id & "));"
        dtGradeType_Co_scholastic = getDataTable(strQry, conSchool, Nothing)

        If dtGradeType_Co_scholastic.Rows.Count > 0 Then
            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId,GradePoint 
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Co_scholastic.Rows(0).Item("GradeTypeId")
            dtGradeDetails_Co_Scholastic = getDataTable(strQry, conSchool, Nothing)
        End If

        ' When no grade type is found, the legend is just the "Co-Scholastic :-" prefix with
        ' nothing after it.
        gradeValue_Co_Scholastic = "Co-Scholastic :-"
        If dtGradeDetails_Co_Scholastic.Rows.Count > 0 Then
            Dim i As Integer
            For i = 0 To dtGradeDetails_Co_Scholastic.Rows.Count - 1
                gradeValue_Co_Scholastic += dtGradeDetails_Co_Scholastic.Rows(i).Item("GradeName") & " : " & dtGradeDetails_Co_Scholastic.Rows(i).Item("GradePoint")
                If i <> dtGradeDetails_Co_Scholastic.Rows.Count - 1 Then gradeValue_Co_Scholastic += ", "
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads all remark entries of category 3 for the selected students and term. A student can
    ''' have zero or several rows.
    ''' </summary>
    Private Sub getRemarks()
        strQry = "  SELECT * FROM USATrialRemarksEntry " &
                 " WHERE AdmissionNo IN (" & strSelCont & ") And USATrialRemarksEntry.CategoryId= " & 3 & "  And USATrialRemarksEntry.TermId=" & cboTerm.SelectedValue
        dtRemarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Rounds the percentage with ourRound and returns the name of the first scholastic band whose
    ''' inclusive range contains it. For example, 84.6 rounded to 85 matches an 81-90 band. If no
    ''' band covers the value, or the grade table is empty, indexing (0) throws
    ''' IndexOutOfRangeException, so the bands must cover every percentage that can occur.
    ''' </summary>
    Private Function getGrade(ByVal percentage As Decimal) As String
        Dim perct As Decimal = ourRound(percentage)
        Return dtGradeDetails_Scholastic.Select("MinPercentage<=" & perct & " AND MaxPercentage>=" & perct)(0).Item("GradeName")
    End Function

End Class
