' Loads the data that the term report card form needs for ranks, promotion remarks and the
' co-scholastic Part 2 section, and stores it in shared form fields. Each loader builds an SQL
' string from the selected course, division and term combo values, then runs it through
' getDataTable and fills fields such as dtGraphValues, dtRank, dtAttendance, dtPart2Subjects and
' dtPart2ToolMarks. Order matters: getRank must fill dtRank before getPercentileRank reads it.
' setPromotionSetting and getConfirmCourse must set promotionMethod, subjectWisePromotionMethod
' and confirmCourse9Or10 before getPromotionalRemarks uses them. The Part 2 mark queries also
' depend on strSelCont and on cbocoScholasticTerm.Tag holding comma-separated id lists.
Imports eSSOnline
Imports Microsoft.Reporting.WinForms


Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds per-subject MaxMark and AvgMark for the selected division and term as one UNION of
    ''' two result sets. The first half groups by course subject and counts a null TermMarkInPer as
    ''' 0 in the average. The second half takes SubjectId from each student's USAStudentOptions row,
    ''' averages only non-null marks, and turns a null average into 0 afterwards. UNION drops rows
    ''' that are identical in both halves.
    ''' </summary>
    Private Sub getGraphValues()
        strQry = "SELECT USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,MAX(TermMarkInPer) AS MaxMark," &
            "  CDBL(AVG(IIF(TermMarkInPer is null,0,TermMarkInPer) )) AS AvgMark  " &
            " FROM (((((USACourseFinalOverAll  " &
       " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId ) " &
       "INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )" &
       " LEFT JOIN USAStudentOptions ON USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId   )" &
       " INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId=USACourseSubject.CourseSubjectId )" &
       " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId  )" &
       " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo  WHERE SubjectStatus='N' AND DivisionID=" & cboDivision.SelectedValue & " " &
       " GROUP BY USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId  " &
       " HAVING TermId = " & cboTerm.SelectedValue & " " &
       " UNION select CourseSubjectId,A.SubjectId,SubjectName,USASubjectMaster.ShortName,MaxMark,CDbl(IIF(AvgMark is null,0,AvgMark)) from (" &
       " SELECT  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,MAX(TermMarkInPer) AS MaxMark,AVG(TermMarkInPer) AS AvgMark " &
       " FROM (((USACourseFinalOverAll " &
       " LEFT JOIN USAStudentOptions ON  (USAStudentOptions.AdmissionNo = USACourseFinalOverAll.AdmissionNo) AND  (USAStudentOptions.CourseSubjectId =  USACourseFinalOverAll.CourseSubjectId ))" &
       " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId )" &
       " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId )" &
       " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo WHERE Students.DivisionID=" & cboDivision.SelectedValue & " " &
       " GROUP BY  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,TermId HAVING TermId =" & cboTerm.SelectedValue & " " &
       " )A " &
       " INNER JOIN USASubjectMaster ON A.SubjectId=USASubjectMaster.SubjectId;"

        ' Replaces dtGraphValues on every call, so earlier graph data is not kept.
        dtGraphValues = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Returns False when the course has no promotion setting row, and the promotion fields keep
    ''' whatever values they held before.
    ''' </summary>
    Private Function setPromotionSetting() As Boolean
        Dim dtPromotionSetting As New DataTable
        dtPromotionSetting = getDataTable("SELECT PromotionMethod FROM USACoursePromotionSetting WHERE CourseId=" & cboCourse.SelectedValue, conSchool)
        If dtPromotionSetting.Rows.Count > 0 Then
            ' promotionMethod first holds the stored code and is then overwritten with a display
            ' label. If the code matches none of the three cases, the raw value stays and the
            ' function still returns True.
            promotionMethod = dtPromotionSetting.Rows(0).Item("PromotionMethod")

            If promotionMethod = Val(genumPromotionMethod.proMtOverAll) Then
                promotionMethod = "OverAll"
                subjectWisePromotionMethod = False
                chkShowOnlyGrade.Enabled = True
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                promotionMethod = "Internal+Terminal"
                subjectWisePromotionMethod = True
                chkShowOnlyGrade.Enabled = True
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                promotionMethod = "Internal/Terminal"
                subjectWisePromotionMethod = True
                ' When the method is Internal/Terminal, chkShowOnlyGrade is unchecked before it is
                ' disabled, so a checked state cannot persist while the user cannot change it.
                chkShowOnlyGrade.Checked = False
                chkShowOnlyGrade.Enabled = False
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Fills dtRank with every ranked student of the course for the term, across all divisions, and
    ''' sets studentCount for the chosen rank scope.
    ''' </summary>
    Private Sub getRank()
        Dim dtStudentRank As New DataTable
        Dim qryStudentRank As String
        ' TotalMark, read by getPercentileRank, is the student's term total of the promotion subjects,
        ' the total the rank list was made from.
        qryStudentRank = "SELECT USATermRankList.CourseId, USATermRankList.AdmissionNo, USATermRankList.TermId, USATermRankList.DivisionRank, USATermRankList.CourseRank, " &
            "USATermRankList.DivisionPercRank, USATermRankList.CoursePercRank, Students.DivisionID, T.TotalMark" & vbCrLf &
            "                  FROM (USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo)" & vbCrLf &
            "                  LEFT JOIN (SELECT USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermId, Sum(USACourseFinalTerm.TermMark) AS TotalMark FROM USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId WHERE USACourseFinalOverAll.CourseSubjectId In (SELECT CourseSubjectId FROM USACourseSubjectAssessment WHERE ConsiderPromotion='Y') GROUP BY USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermId) AS T ON (USATermRankList.AdmissionNo = T.AdmissionNo AND USATermRankList.TermId = T.TermId)" & vbCrLf &
            "                  WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & "));"
        ' TotalMark comes from a LEFT JOIN, so a ranked student with no promotion-subject marks
        ' gets a null TotalMark.
        dtRank = getDataTable(qryStudentRank, conSchool)

        ' For course-wise ranking the count covers all divisions. Otherwise only rows of the
        ' selected division are counted, though dtRank itself still holds the whole course.
        If rdbCourseWiseRank.Checked = True Then
            studentCount = dtRank.Rows.Count
        Else
            Dim dr() As DataRow = dtRank.Select("DivisionId=" & cboDivision.SelectedValue)
            studentCount = dr.Length
        End If
    End Sub
    ''' <summary>
    ''' Lists the Part 1 assessments of report-card subjects that count for promotion. DISTINCT
    ''' gives one row per assessment and subject pair.
    ''' </summary>
    Private Sub getSubjectsAndAssessments()

        dtSubjectaAndAssessments = New DataTable
        strQry = " SELECT DISTINCT AssessmentId,USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ConsiderPromotion FROM ((USACourseSubjectAssessment                 
                     INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                     INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                     INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId
                     WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & "  AND ReportCardSubject='Y' AND ConsiderPromotion='Y'"

        dtSubjectaAndAssessments = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Only attendance records with a null TrialId are read, which gives one master row per
    ''' division and term.
    ''' </summary>
    Private Sub getStudentAttendance()
        strQry = "SELECT USAAttendanceMaster.DivisionId, USAAttendanceMaster.MaxDays, USAAttendanceMaster.TermId, 
                  USAAttendanceDet.AdmissionNo, USAAttendanceDet.NoofDays, USAAttendanceDet.AttPercentage
                  FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId
                  WHERE (((USAAttendanceMaster.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAAttendanceMaster.TermId)=" & cboTerm.SelectedValue & ") AND ((USAAttendanceMaster.TrialId) Is Null));"
        dtAttendance = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' The grade bands come from the grade type linked to the course's Part 1. They are returned to
    ''' the caller and are not stored by this function.
    ''' </summary>
    Private Function getGrade() As DataTable
        Dim dtGrade As New DataTable
        dtGrade = getDataTable("SELECT USAGradeMaster.GradeId,GradeName," &
      " USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId WHERE USACoursePart.CourseId=" & _
                cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id, conSchool)
        Return dtGrade
    End Function
    ''' <summary>
    ''' Returns the percentage of rows in dtRank whose TotalMark is strictly below this student's.
    ''' For example, 30 lower totals and StudentsCount 40 give 30/40*100 = 75. The lower totals are
    ''' counted over the whole course in dtRank, while the divisor is whatever count the caller
    ''' passes. A matching row for ADMISSION must exist.
    ''' </summary>
    Private Function getPercentileRank(ADMISSION As Integer, StudentsCount As Integer)
        Dim ADetails() As DataRow = dtRank.Select("AdmissionNo=" & ADMISSION)
        ' Strict less-than means students who share a total do not count each other.
        Dim studlessrank As Integer = dtRank.Select("TotalMark < " & ADetails(0).Item("TotalMark")).Count
        Return getTwoDecimals((studlessrank / StudentsCount) * 100)
    End Function

    Private Sub getConfirmCourse()
        Dim dtconfirmCourse As New DataTable
        Dim confirmCourseQry As String
        Dim dtAdmissionCourse As New DataTable

        ' getDataTable is called here without conSchool, unlike the other queries in this class.
        confirmCourseQry = "SELECT ConfirmCourse FROM  Courses WHERE CourseID=" & cboCourse.SelectedValue
        dtconfirmCourse = getDataTable(confirmCourseQry)
        If dtconfirmCourse.Rows.Count > 0 Then
            ' confirmCourse9Or10 is True only when ConfirmCourse equals gcnstCourseNine or
            ' gcnstCourseTen. It is False when the value differs or the course row is missing.
            If dtconfirmCourse.Rows(0).Item("ConfirmCourse") = gcnstCourseNine Or dtconfirmCourse.Rows(0).Item("ConfirmCourse") = gcnstCourseTen Then
                confirmCourse9Or10 = True
            Else
                confirmCourse9Or10 = False
            End If
        Else
            confirmCourse9Or10 = False
        End If

    End Sub

    ''' <summary>
    ''' Picks the promotion remark text for one student. It reads promotionMethod,
    ''' subjectWisePromotionMethod, confirmCourse9Or10, schoolMinPer, OverallGrandGrade and
    ''' dtStudentMarkDetails, which earlier steps must have set.
    ''' </summary>
    Private Function getPromotionalRemarks(admNo As String) As String
        Dim strAns, strGradeName As String
        strGradeName = ""
        Dim gradeMinPer As Integer = 0
        Dim pendingdr() As DataRow = New DataRow() {}
        Dim overAllGrade() As DataRow = New DataRow() {}
        Dim dtSchoolMinMarks As New DataTable
        ' The result is also stored in the shared dtGrade field, which replaces its previous
        ' contents.
        dtGrade = getGrade()
        If dtGrade.Rows.Count > 0 Then
            ' Every grade whose MinPercentage is below schoolMinPer supplies a GradeId that
            ' marks a subject as pending.
            overAllGrade = dtGrade.Select("MinPercentage<" & schoolMinPer)

        End If

        ' Builds a comma list of failing GradeIds for an IN filter. For example, with schoolMinPer
        ' 35 and bands whose MinPercentage is 0 and 20 with GradeIds 7 and 8, failGradeIds is
        ' "7,8". A promotion subject graded 7 or 8, or with no grade at all, is then pending.
        If overAllGrade.Length > 0 Then
            Dim failGradeIds As String = String.Join(",", overAllGrade.Select(Function(g) g.Item("GradeId").ToString()).ToArray())
            ' pendingdr stays empty unless the method is subject-wise and at least one grade lies
            ' below schoolMinPer. In that empty case a subject-wise student is always judged
            ' qualified.
            If subjectWisePromotionMethod = True Then
                ' Internal/Terminal checks PromotionGradeId. Every other subject-wise method
                ' checks TermGradeId.
                If promotionMethod = "Internal/Terminal" Then
                    pendingdr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND (PromotionGradeId IN (" & failGradeIds & ") or PromotionGradeId IS NULL)")
                Else
                    pendingdr = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND ConsiderPromotion='Y'" & " AND (TermGradeId IN (" & failGradeIds & ") or TermGradeId IS NULL)")
                End If
            End If
        End If
        If OverallGrandGrade <> "" Then
            strGradeName = OverallGrandGrade
        End If
        ' Looks up the MinPercentage of the student's overall grade by name within the Part 1
        ' grade type. Single quotes in the name are doubled so the name stays one SQL literal.
        dtSchoolMinMarks = getDataTable("SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage" & vbCrLf &
                    "                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId" & vbCrLf &
                    "                    WHERE (((USAGradeMaster.GradeName)='" + Replace(strGradeName, "'", "''") + "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))", conSchool)
        ' If no grade row matches, gradeMinPer stays 0, so the overall check fails whenever
        ' schoolMinPer is positive.
        If dtSchoolMinMarks.Rows.Count > 0 Then

            gradeMinPer = dtSchoolMinMarks.Rows(0).Item("MinPercentage")
        End If

        ' The 9/10 branch and the other branch make the same decisions but use different failing
        ' text. Confirm courses 9 and 10 say "Not Qualified for Promotion to Higher Class", while
        ' other courses say "Needs Improvement".
        If confirmCourse9Or10 = True Then
            If subjectWisePromotionMethod = True Then
                If pendingdr.Length > 0 Then
                    strAns = "Not Qualified for Promotion to Higher Class"
                Else
                    strAns = "Qualified for Promotion to Higher Class"
                End If
            Else
                ' For the overall method, the student qualifies when the lower bound of their
                ' overall grade band reaches schoolMinPer. For example, a band starting at 40
                ' against a schoolMinPer of 35 qualifies.
                If gradeMinPer >= schoolMinPer Then
                    strAns = "Qualified for Promotion to Higher Class"
                Else
                    strAns = "Not Qualified for Promotion to Higher Class"
                End If
            End If
        Else
            If subjectWisePromotionMethod = True Then
                If pendingdr.Length > 0 Then
                    Dim dtFailedSubs As DataTable = pendingdr.CopyToDataTable
                    strAns = "Needs Improvement"
                Else
                    strAns = "Qualified for Promotion to Higher Class"
                End If
            Else
                If gradeMinPer >= schoolMinPer Then
                    strAns = "Qualified for Promotion to Higher Class"
                Else
                    strAns = "Needs Improvement"
                End If
            End If

        End If

        Return strAns

    End Function
    ''' <summary>
    ''' Loads the Part 2 report-card subjects and their trials for a single term, ordered by SlOrder
    ''' and then by subject name.
    ''' </summary>
    Private Sub getPart2Subjects()
        Dim strTerms As String
        ' A selected value of -9998 or -9999 makes the query use gcnstTerm1Id instead of the combo
        ' value.
        If cbocoScholasticTerm.SelectedValue = -9998 Or cbocoScholasticTerm.SelectedValue = -9999 Then
            ' strTerms ends with two closing parentheses, which close the grouping opened in the
            ' WHERE clause.
            strTerms = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "
        Else
            strTerms = "((USACourseSubjectTrial.TermId)=" & cbocoScholasticTerm.SelectedValue & ")) "
        End If
        strQry = " SELECT USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " & _
                " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " & _
                " INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & _
                " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " & _
                " ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") " & _
                " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseSubject.ReportCardSubject)='Y') And  " & _
                strTerms & " ORDER BY  USACourseSubject.SlOrder,USASubjectMaster.SubjectName "

        dtPart2Subjects = getDataTable(strQry, conSchool)
    End Sub

    ''' <summary>
    ''' Part 2 trial marks for the selected division. cbocoScholasticTerm.Tag supplies the term ids
    ''' and strSelCont supplies the admission numbers, both as comma lists placed inside IN clauses.
    ''' </summary>
    Private Sub getPart2TrialMarks()
        strQry = " SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, " & _
               " USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, " & _
             " USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, " & _
          " USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, " & _
               " USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USAGradeMaster.GradeName AS OverAllGrade, USACourseSubject.SlOrder " & _
                " FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart " & _
                " INNER JOIN (((((USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = " & _
                " USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) " & _
           " INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " & _
           " INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = " & _
           " USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = " & _
           " USACourseSubject.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
            " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) " & _
            " ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " & _
                 " WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") And ((USACourseSubjectTrial.TermId) in (" & cbocoScholasticTerm.Tag & ")) And " & _
                " ((USATrialMarkEntryDet.AdmissionNo)in(" & strSelCont & ")) And ((USACoursePart.PartId)=" & gcnstPart2Id & ")) order by USACourseSubjectTrial.TermId"
        ' Rows are ordered by TermId so that consumers see each term's marks together.
        dtPart2TrialMarks = getDataTable(strQry, conSchool)
    End Sub

    ''' <summary>
    ''' Reads the tool list, meaning the tool names and whether to show them, from one term only. If
    ''' the Tag lists several terms, or -9999 is selected, Term 1's setup is used for all of them.
    ''' </summary>
    Private Sub getPart2Tools()
        Dim strTerms As String
        If Split(cbocoScholasticTerm.Tag, ",").Length > 1 Or cbocoScholasticTerm.SelectedValue = -9999 Then

            strTerms = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"
        Else
            strTerms = "((USACourseSubjectTrial.TermId)=" & cbocoScholasticTerm.Tag & "))"
        End If

        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " & _
              " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " & _
             " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " & _
             " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " & _
             " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " & _
             " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
             " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " & _
             " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " & _
             " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " & _
             " WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & strTerms & _
                " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        ' Ordered by ToolOrder and then by ToolName, which fixes the order of the tool columns.
        dtPart2Tools = getDataTable(strQry, conSchool)
    End Sub

    ''' <summary>
    ''' Loads per-student tool grades under each Part 2 trial entry for the Tag terms and the
    ''' selected division.
    ''' </summary>
    Private Sub getPart2ToolMarks()
        strQry = " Select USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TermId, USATrialMarkEntryDet.TrialEntryDetId, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.SubjectId," &
           " USACourseSubjectTrial.TrialId,  USAGradeMaster.GradeName As OverAllGrade, USACourseSubjectTrialTool.ToolId, USAGradeMaster_1.GradeName As ToolGrade ,USACourseSubjectTrial.TermId " &
                 " FROM ((((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" &
                " INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry On USACourseSubjectTrial.CourseSubjectTrialId = " &
             " USATrialMarkEntry.CourseSubjectTrialId) On (USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
                " USACourseSubjectTrial.CourseSubjectAssessmentId) And (USACourseSubject.CourseSubjectId = " &
                " USATrialMarkEntry.CourseSubjectId)) INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = " &
                " USATrialEntryBy.TrialEntryId) INNER JOIN ((USAGradeMaster INNER JOIN USATrialMarkEntryDet On USAGradeMaster.GradeId = " &
                " USATrialMarkEntryDet.GradeId) LEFT JOIN (USACourseSubjectTrialTool RIGHT JOIN (USAToolMarkEntryDet " &
                " LEFT JOIN USAGradeMaster As USAGradeMaster_1 On USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) On " &
                " USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) On " &
                " USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) On USATrialMarkEntry.TrialEntryId = " &
                 " USATrialMarkEntryDet.TrialEntryId WHERE (((USATrialMarkEntryDet.AdmissionNo) In (" + strSelCont & ")) And ((USACourseSubjectTrial.TermId) In (" & cbocoScholasticTerm.Tag & ")) And ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") And ((USACoursePart.PartId)=" & gcnstPart2Id & "));"
        ' USACourseSubjectTrial.TermId is selected twice, so the result holds that column two
        ' times.
        dtPart2ToolMarks = getDataTable(strQry, conSchool)
    End Sub

End Class
