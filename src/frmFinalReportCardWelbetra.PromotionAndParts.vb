' Builds the promotion remark printed on a pupil's final report card and turns comma-separated
' co-scholastic grade points into a best or rounded-up average grade name. It also reads the
' course's promotion method and tabulation flag into form state, and loads Part 2 and Part 3
' subject, trial, tool and mark tables into form-level DataTables. getPromotionalRemarks depends
' on state set elsewhere on the form: dtStudentMarkDetails, the term grades and percentages,
' schoolMinPer and the course flags. setPromotionSetting sets the check box and radio buttons that
' choose which test that remark uses. Every loader overwrites the shared strQry and then assigns
' its own table field. The mark loaders also need strSelStudCont and the selected division.
Imports System.Data.OleDb

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one of three fixed phrases. There are three modes: the single-term 9/10 course, the
    ''' two-term 9/10 course, and every other course. In each mode, a checked chkShowPromotionGrade
    ''' selects a subject-wise test on the failing mark rows. Otherwise the pupil's percentages are
    ''' compared with schoolMinPer. Other courses report "Needs Improvement" where 9/10 courses
    ''' report "Not Qualified for Promotion to Higher Class".
    ''' </summary>
    Private Function getPromotionalRemarks(ByVal admNo As String) As String

        Dim Grand_TermgradeName As String = ""
        Dim Term1_Grand_TermgradeName As String = ""
        Dim Term2_Grand_TermgradeName As String = ""

        Dim resultNeedImprove As DataRow()
        Dim resultNeedImproveTerm() As DataRow

        Dim dtTermMinPercentage = New DataTable
        Dim dtTerm1MinPercentage = New DataTable
        Dim dtTerm2MinPercentage = New DataTable

        Dim termMinPer As Integer
        Dim term1MinPer As Integer
        Dim term2MinPer As Integer

        ' dtGrade is a form field, so this call replaces the grade table for all other code on the
        ' form. If it has no rows, resultNeedImprove stays Nothing and the subject-wise test below
        ' finds no failing rows.
        dtGrade = getGrade()
        If dtGrade.Rows.Count > 0 Then
            ' Grades whose minimum lies below the school minimum count as failing. All rows
            ' returned are used below, through their GradeIds.
            resultNeedImprove = dtGrade.Select("MinPercentage<" & schoolMinPer)
        End If

        ' Finds the MinPercentage of the grade named by the grand grade, within the grade type
        ' that the selected course uses for gcnstPart1Id. The single-term mode looks up one grade;
        ' otherwise Term 1 and Term 2 are looked up separately.
        If confirmCourse9Or10 And showSingleTermFor9And10 Then


            If term1grandgrade_CourseConfirm <> "" Then


                Grand_TermgradeName = term1grandgrade_CourseConfirm
            End If
            dtTermMinPercentage = getDataTable("SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(Grand_TermgradeName, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))")

            ' Only the first matching row is read. When no grade name matches, the minimum keeps
            ' its default of 0.
            If dtTermMinPercentage.Rows.Count > 0 Then

                termMinPer = CInt(dtTermMinPercentage.Rows(0)("MinPercentage"))

            End If

        Else

            If term1GrandGrade <> "" Then

                Term1_Grand_TermgradeName = term1GrandGrade
            End If
            ' Same lookup as the single-term branch, run once for the Term 1 grand grade and once
            ' for the Term 2 grand grade.
            dtTerm1MinPercentage = getDataTable("SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(Term1_Grand_TermgradeName, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))")
            If dtTerm1MinPercentage.Rows.Count > 0 Then

                term1MinPer = CInt(dtTerm1MinPercentage.Rows(0)("MinPercentage"))
            End If

            If term2GrandGrade <> "" Then

                Term2_Grand_TermgradeName = term2GrandGrade
            End If


            dtTerm2MinPercentage = getDataTable("SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(Term2_Grand_TermgradeName, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))")


            If dtTerm2MinPercentage.Rows.Count > 0 Then

                term2MinPer = CInt(dtTerm2MinPercentage.Rows(0)("MinPercentage"))

            End If

        End If


        '***************************************** need improve Start   *********************************************

        If resultNeedImprove IsNot Nothing AndAlso resultNeedImprove.Length > 0 Then

            ' Joins the failing GradeIds into an IN list for DataTable.Select. For example,
            ' failing rows with GradeId 5 and 6 give "5,6", so the filter becomes "IN (5,6)".
            Dim failGradeIds As String = String.Join(",", Array.ConvertAll(resultNeedImprove, Function(r As DataRow) CStr(r.Item("GradeId"))))

            ' In single-term mode the selected term's rows are tested; otherwise only Term 2 rows
            ' count. A row fails the pupil when its grade is missing or is one of the failing
            ' grades, and only subjects with ConsiderPromotion='Y' take part.
            If confirmCourse9Or10 And showSingleTermFor9And10 Then

                ' When the check box is clear, resultNeedImproveTerm stays Nothing, and the remark
                ' below falls back to the percentage test.
                If chkShowPromotionGrade.Checked Then
                    If rdbPromotionGrade.Checked Then
                        ' rdbPromotionGrade selects the PromotionGradeId column and
                        ' rdbOverAllGrade the TermGradeId column. setPromotionSetting sets those
                        ' buttons from the course's promotion method.
                        resultNeedImproveTerm = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND (PromotionGradeId IS NULL OR PromotionGradeId IN (" & failGradeIds & "))" & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    Else
                        resultNeedImproveTerm = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND (TermGradeId IS NULL OR TermGradeId IN (" & failGradeIds & "))" & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    End If
                End If
            Else
                If chkShowPromotionGrade.Checked Then
                    If rdbPromotionGrade.Checked Then
                        ' The two-term mode also filters on ConsiderPromotion, but it uses the
                        ' fixed gcnstTerm2Id instead of the term chosen in cboTerm.
                        resultNeedImproveTerm = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND (PromotionGradeId IS NULL OR PromotionGradeId IN (" & failGradeIds & "))" & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                    Else

                        resultNeedImproveTerm = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND (TermGradeId IS NULL OR TermGradeId IN (" & failGradeIds & "))" & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                    End If
                End If
            End If

        End If
        '***************************************** need improve End   *********************************************

        If confirmCourse9Or10 And showSingleTermFor9And10 Then

            If chkShowPromotionGrade.Checked Then

                ' Any single matching subject row is enough to refuse promotion. No matching rows,
                ' or no failing grades at all, gives the qualified remark.
                If resultNeedImproveTerm IsNot Nothing AndAlso resultNeedImproveTerm.Length > 0 Then
                    getPromotionalRemarks = "Not Qualified for Promotion to Higher Class"
                Else
                    getPromotionalRemarks = "Qualified for Promotion to Higher Class"
                End If

            Else

                ' The comparison is inclusive. With schoolMinPer 35, a grandTermPer of exactly 35
                ' qualifies and 34 does not.
                If grandTermPer >= schoolMinPer Then
                    getPromotionalRemarks = "Qualified for Promotion to Higher Class"
                Else
                    getPromotionalRemarks = "Not Qualified for Promotion to Higher Class"
                End If
            End If


        ElseIf confirmCourse9Or10 And Not showSingleTermFor9And10 Then


            If chkShowPromotionGrade.Checked Then
                If resultNeedImproveTerm IsNot Nothing AndAlso resultNeedImproveTerm.Length > 0 Then
                    getPromotionalRemarks = "Not Qualified for Promotion to Higher Class"
                Else
                    getPromotionalRemarks = "Qualified for Promotion to Higher Class"
                End If
            Else
                ' Promotion is refused only when both terms are below the minimum. With a minimum
                ' of 35, Term 1 at 30 and Term 2 at 40 still qualifies.
                If grandTerm1Per < schoolMinPer And grandTerm2Per < schoolMinPer Then
                    getPromotionalRemarks = "Not Qualified for Promotion to Higher Class"
                Else
                    getPromotionalRemarks = "Qualified for Promotion to Higher Class"
                End If
            End If
        Else

            ' These are the same two tests as the 9/10 branches, but with softer wording for the
            ' failing case.
            If chkShowPromotionGrade.Checked Then
                If resultNeedImproveTerm IsNot Nothing AndAlso resultNeedImproveTerm.Length > 0 Then

                    getPromotionalRemarks = "Needs Improvement"
                Else
                    getPromotionalRemarks = "Qualified for Promotion to Higher Class"

                End If

            Else
                If grandTerm1Per < schoolMinPer And grandTerm2Per < schoolMinPer Then

                    getPromotionalRemarks = "Needs Improvement"
                Else
                    getPromotionalRemarks = "Qualified for Promotion to Higher Class"
                End If
            End If


        End If

    End Function

    ''' <summary>
    ''' Gets best grade from the given grades.
    ''' </summary>
    ''' <param name="val">Grade points separated with comma</param>
    ''' <param name="tot">Count of grades passed</param>
    ''' <returns></returns>
    Private Function getBestValue(ByVal val As String, ByVal tot As Integer) As String
        ' Only the first tot entries are read, so extra entries are ignored. A tot outside 1 to 3
        ' leaves retVal at 0, and the lookup then searches for GradePoint 0.
        Dim arrVal() As String
        arrVal = Split(val, ",")

        Dim retVal As Integer

        If tot = 1 Then
            Dim no1 As Integer
            ' Convert.ToInt32 on a Decimal rounds half to even. So "3.5" becomes 4, but "2.5"
            ' becomes 2.
            no1 = Convert.ToInt32(Convert.ToDecimal(arrVal(0)))
            retVal = no1

        ElseIf tot = 2 Then
            Dim no1 As Integer
            Dim no2 As Integer
            no1 = Convert.ToInt32(Convert.ToDecimal(arrVal(0)))
            no2 = Convert.ToInt32(Convert.ToDecimal(arrVal(1)))
            ' On a tie the second value wins. Both values are equal, so the chosen point is the
            ' same either way.
            If no1 > no2 Then
                retVal = no1
            Else
                retVal = no2
            End If

        ElseIf tot = 3 Then
            Dim no1 As Integer
            Dim no2 As Integer
            Dim no3 As Integer
            no1 = Convert.ToInt32(Convert.ToDecimal(arrVal(0)))
            no2 = Convert.ToInt32(Convert.ToDecimal(arrVal(1)))
            no3 = Convert.ToInt32(Convert.ToDecimal(arrVal(2)))
            ' Takes the largest of three values. For "2,5,3" the first test fails (2 > 5 is
            ' false), then 5 > 3 picks 5.
            If no1 > no2 Then
                If no1 > no3 Then
                    retVal = no1
                Else
                    retVal = no3
                End If
            Else
                If no2 > no3 Then
                    retVal = no2
                Else
                    retVal = no3
                End If
            End If
        End If

        Dim opResults As System.Data.DataRow()

        ' Maps the winning point back to a grade name through the co-scholastic grade table. The
        ' first row with that GradePoint is used, and "" is returned when no row has it.
        opResults = dtGradeDetails_Co_Scholastic.Select("GradePoint=" & retVal)

        If opResults.Length > 0 Then
            getBestValue = CStr(opResults(0).Item("GradeName"))
        Else
            getBestValue = ""
        End If
    End Function

    ''' <summary>
    ''' Gets average grade from the given grades.
    ''' </summary>
    ''' <param name="val">Grade points separated with comma</param>
    ''' <param name="tot">count of given grades</param>
    ''' <returns></returns>
    Private Function getAvgValue(ByVal val As String, ByVal tot As Integer) As String
        Dim arrVal() As String
        ' As in getBestValue, tot decides how many entries are read. Values outside 1 to 3 leave
        ' RetVal at 0.
        arrVal = Split(val, ",") 'Grade points separated by comma, up to three grades


        Dim RetVal As Decimal
        If tot = 1 Then

            Dim no1 As Integer
            no1 = Convert.ToInt32(Convert.ToDecimal(arrVal(0)))
            RetVal = no1

        ElseIf tot = 2 Then

            Dim no1 As Integer
            Dim no2 As Integer
            no1 = Convert.ToInt32(Convert.ToDecimal(arrVal(0)))
            no2 = Convert.ToInt32(Convert.ToDecimal(arrVal(1)))
            ' The / operator gives a fractional result, which is kept in the Decimal. For example,
            ' "3,4" gives 3.5.
            RetVal = (no1 + no2) / tot
        ElseIf tot = 3 Then

            Dim no1 As Integer
            Dim no2 As Integer
            Dim no3 As Integer
            no1 = Convert.ToInt32(Convert.ToDecimal(arrVal(0)))
            no2 = Convert.ToInt32(Convert.ToDecimal(arrVal(1)))
            no3 = Convert.ToInt32(Convert.ToDecimal(arrVal(2)))
            RetVal = (no1 + no2 + no3) / tot
        End If

        ' Rounds any fractional average up to the next whole point and lifts 0 to 1. So 3.5
        ' becomes 4, 3 stays 3, and an all-zero input becomes 1.
        If RetVal = 0 Or (RetVal - Int(RetVal)) > 0 Then
            RetVal = Int(RetVal) + 1
        End If

        Dim results As System.Data.DataRow()

        ' The rounded point must equal a GradePoint exactly. Otherwise the function returns "".
        results = dtGradeDetails_Co_Scholastic.Select("GradePoint=" & RetVal)

        If results.Length > 0 Then
            getAvgValue = CStr(results(0).Item("GradeName")) 'grades needs to be in order asc as per grades master table
        Else
            getAvgValue = ""
        End If
    End Function

    ''' <summary>
    ''' Checks whether the course uses the new tabulation method.
    ''' </summary>
    Private Sub newTabulationUsedCourses()
        'Below tabulation method is implemented from 2019-20 on words
        If gAcademicYearDesc >= gls2019TabulationMethd Then
            ' A parameterised query tests whether any row exists for the selected course.
            ' ExecuteScalar returns Nothing when there are no rows, and that gives False.
            ' conSchool must already be open.
            strQry = "SELECT 1 FROM USATabulationMethod WHERE CourseId=?"
            cmd = New OleDbCommand(strQry, conSchool)
            cmd.Parameters.AddWithValue("@CourseId", cboCourse.SelectedValue)
            ' The first matching row sets the flag and leaves the sub at once.
            If Not cmd.ExecuteScalar Is Nothing Then
                newTabulation = True
                Exit Sub
            End If

            ' When the year comparison above is false, this sub does not touch newTabulation, so
            ' it keeps whatever value it already had.
            newTabulation = False 'For the year 2018-19 need to use the old tabulation method
        End If
    End Sub

    ''' <summary>
    ''' Based on promotion setting in usacoursepromotionsetting table setting will be returned
    ''' </summary>
    ''' <returns></returns>
    Private Function setPromotionSetting() As Boolean
        ' Reads the stored method code for the selected course. Only the first row is used.
        Dim dtPromotionSetting As New DataTable
        dtPromotionSetting = getDataTable("SELECT PromotionMethod FROM USACoursePromotionSetting WHERE CourseId=" & cboCourse.SelectedValue)
        If dtPromotionSetting.Rows.Count > 0 Then
            promotionMethod = CStr(dtPromotionSetting.Rows(0).Item("PromotionMethod"))

            ' The stored code is compared with the numeric value of each enum member. On a match,
            ' promotionMethod is overwritten with a display label. A code that matches no member
            ' stays as stored, leaves the controls unchanged, and still returns True.
            If promotionMethod = Val(genumPromotionMethod.proMtOverAll) Then
                promotionMethod = "OverAll"
                subjectWisePromotionMethod = False

                ' Clearing this check box makes getPromotionalRemarks use the percentage test
                ' instead of the subject-wise grade test.
                chkShowPromotionGrade.Checked = False
                rbnOverall.Checked = True


                rdbOverAllGrade.Checked = False
                rdbPromotionGrade.Checked = False

            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                promotionMethod = "Internal+Terminal"
                subjectWisePromotionMethod = True

                chkShowPromotionGrade.Checked = True
                rbnOverall.Checked = False


                ' Selecting rdbOverAllGrade makes the subject-wise test read TermGradeId.
                rdbOverAllGrade.Checked = True
                rdbPromotionGrade.Checked = False

            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                promotionMethod = "Internal/Terminal"
                subjectWisePromotionMethod = True
                chkShowPromotionGrade.Checked = True
                rbnOverall.Checked = False


                rdbOverAllGrade.Checked = False
                ' Selecting rdbPromotionGrade makes the subject-wise test read PromotionGradeId.
                rdbPromotionGrade.Checked = True
            End If

            setPromotionSetting = True
        Else
            ' With no setting row, the function returns False and leaves the promotion fields and
            ' controls as they were.
            setPromotionSetting = False
        End If
    End Function

    ''' <summary>
    ''' gets part2 subjects from the USACoursePart table
    ''' </summary>
    Private Sub getPart2Subjects()
        Dim xSortedTerm1 As String
        ' This fragment also closes the WHERE clause's opening parentheses, so it must stay
        ' balanced with the clause it is appended to. It limits the rows to gcnstTerm1Id trials.
        xSortedTerm1 = " And ((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "

        ' Lists the report-card subjects and their Term 1 trials for the selected course's Part 2.
        ' Rows are ordered by the course's SlOrder, then by subject name.
        strQry = " SELECT USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " & _
            " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " & _
            " INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & _
            " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " & _
            " ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
            " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
            " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") " & _
            " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")" & _
            " AND ((USACourseSubject.ReportCardSubject)='Y')" & xSortedTerm1 & " ORDER BY " & _
            " USACourseSubject.SlOrder,USASubjectMaster.SubjectName "

        dtPart2Subjects = getDataTable(strQry)

    End Sub

    ''' <summary>
    ''' Gets Marks for Part2 trials with students.
    ''' </summary>
    Private Sub getPart2TrialMarks()
        ' The LEFT JOIN to USAGradeMaster keeps marks that have no grade, with OverAllGrade and
        ' GradePoint left null. The rows are limited to the selected division, the students in
        ' strSelStudCont, and Part 2, and are sorted by TermId.
        strQry = " Select USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, " & _
                " USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, " & _
                " USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, " & _
                " USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, " & _
                " USATermMaster.TermName, USACourseSubjectTrial.MaxMark,USAGradeMaster.GradePoint ," & _
                "USAGradeMaster.GradeName As OverAllGrade, USACourseSubject.SlOrder " & _
                " FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart " & _
                " INNER JOIN (((((USATrialMarkEntry INNER JOIN USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = " & _
                  " USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster On USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) " & _
                    " INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " & _
                    " INNER JOIN USACourseSubjectTrial On USATrialMarkEntry.CourseSubjectTrialId = " & _
                    " USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubject On USATrialMarkEntry.CourseSubjectId = " & _
                    " USACourseSubject.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                    " On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USATermMaster.TermId = USACourseSubjectTrial.TermId) " & _
                    " On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " & _
                    " WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") And " & _
                    " ((USATrialMarkEntryDet.AdmissionNo)In(" & strSelStudCont & ")) And ((USACoursePart.PartId)=" & gcnstPart2Id & ")) order by USACourseSubjectTrial.TermId"

        ' Replaces the form's dtPart2TrialMarks. The rows are not filtered by course here, only by
        ' division, student and part.
        dtPart2TrialMarks = getDataTable(strQry)
    End Sub

    ''' <summary>
    ''' Gets Part2 tools to show the tool marks
    ''' </summary>
    Private Sub getPart2Tools()
        Dim xSortedTerm1 As String
        ' As in getPart2Subjects, this fragment ends the WHERE clause with its closing parentheses
        ' and keeps only Term 1 trials.
        xSortedTerm1 = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"


        ' Returns one row per tool attached to a Part 2 trial. Each row carries its
        ' ShowToolInReportCard flag and is ordered by ToolOrder, then ToolName.
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " & _
            " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " & _
            " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " & _
            " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " & _
            " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " & _
            " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
            " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " & _
            " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " & _
            " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " & _
            " WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & _
            xSortedTerm1 & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"

        dtPart2Tools = getDataTable(strQry)
    End Sub

    ''' <summary>
    ''' Gets part2 tools marks.
    ''' </summary>
    Private Sub getPart2ToolMarks()
        ' The INNER JOIN from USAGradeMaster to USATrialMarkEntryDet drops trial marks that have
        ' no GradeId. The outer joins keep a trial mark that has no tool marks, with null ToolId
        ' and ToolGrade. TermId appears twice in the select list.
        strQry = " Select USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TermId, USATrialMarkEntryDet.TrialEntryDetId, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.SubjectId, USACourseSubjectTrial.TrialId, " & _
                    " USAGradeMaster.GradeName As OverAllGrade, USACourseSubjectTrialTool.ToolId, " & _
                     " USAGradeMaster_1.GradeName As ToolGrade ,USACourseSubjectTrial.TermId,USAGradeMaster_1.GradePoint AS ToolGradePoint,USAGradeMaster.GradePoint as OverAllGradePoint " & _
                     " FROM ((((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                     " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry On USACourseSubjectTrial.CourseSubjectTrialId = " & _
                     " USATrialMarkEntry.CourseSubjectTrialId) On (USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                     " USACourseSubjectTrial.CourseSubjectAssessmentId) And (USACourseSubject.CourseSubjectId = " & _
                     " USATrialMarkEntry.CourseSubjectId)) INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = " & _
                     " USATrialEntryBy.TrialEntryId) INNER JOIN ((USAGradeMaster INNER JOIN USATrialMarkEntryDet On USAGradeMaster.GradeId = " & _
                     " USATrialMarkEntryDet.GradeId) LEFT JOIN (USACourseSubjectTrialTool RIGHT JOIN (USAToolMarkEntryDet " & _
                     " LEFT JOIN USAGradeMaster As USAGradeMaster_1 On USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) On " & _
                     " USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) On " & _
                     " USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) On USATrialMarkEntry.TrialEntryId = " & _
                    " USATrialMarkEntryDet.TrialEntryId WHERE (((USATrialMarkEntryDet.AdmissionNo) In (" & strSelStudCont & ")) And ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ")" & _
                     " And ((USACoursePart.PartId)=" & gcnstPart2Id & "));"

        ' The result is keyed by AdmissionNo, SubjectId, TrialId and ToolId. It pairs with
        ' dtPart2Tools, which lists the tools to show.
        dtPart2ToolMarks = getDataTable(strQry)
    End Sub

    ''' <summary>
    ''' Gets Part3 subejcts from USACoursePart table.
    ''' </summary>
    Private Sub getPart3Subjects()
        Dim xSortedTerm1 As String
        ' This fragment matches the Part 2 one, with the same parentheses and Term 1 limit.
        xSortedTerm1 = " And ((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "

        ' Same query shape as getPart2Subjects, but for gcnstPart3Id.
        strQry = " Select USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " & _
            " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " & _
            " INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & _
            " On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " & _
            " On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
            " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
            " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") " & _
            " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")" & _
            " AND ((USACourseSubject.ReportCardSubject)='Y')" & xSortedTerm1 & " ORDER BY " & _
            " USACourseSubject.SlOrder,USASubjectMaster.SubjectName "

        ' This loader passes conSchool to getDataTable explicitly; the other loaders use the
        ' single-argument overload.
        dtPart3Subjects = getDataTable(strQry, conSchool)
    End Sub

    ''' <summary>
    ''' Gets Part3 marks.
    ''' </summary>
    Private Sub getPart3TrialMarks()
        ' DISTINCT removes duplicate joined rows. The LEFT JOIN keeps ungraded marks with a null
        ' OverAllGrade. AdmissionNo is selected twice.
        strQry = "Select DISTINCT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, 
                  USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, 
                  USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, 
                  USATrialMaster.TrialName, USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USACourseSubject.SlOrder, 
                  USAGradeMaster.GradeName AS OverAllGrade, USATrialMarkEntryDet.AdmissionNo,USAGradeMaster.GradePoint
                  FROM USATrialMaster INNER JOIN ((USATermMaster INNER JOIN (USASubjectMaster 
                  INNER JOIN (USACoursePart INNER JOIN ((USATrialMarkEntry 
                  INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) 
                  INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) 
                  ON USATermMaster.TermId = USACourseSubjectTrial.TermId) INNER JOIN ((USATrialMarkEntryDet 
                  INNER JOIN USATrialEntryBy ON USATrialMarkEntryDet.TrialEntryId = USATrialEntryBy.TrialEntryId) 
                  LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = 
                  USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                  WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USATrialMarkEntryDet.AdmissionNo)in(" & strSelStudCont & ")));"

        ' Replaces the form's dtPart3TrialMarks for the selected division and students.
        dtPart3TrialMarks = getDataTable(strQry)
    End Sub

End Class
