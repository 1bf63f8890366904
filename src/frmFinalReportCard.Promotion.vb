' Supports the final report card form. It turns grade bands and a student's mark rows into a
' promotion remark, and it turns co-scholastic grade points into a grade name, using either the
' best value or a rounded-up average. It also reads course settings that set form flags and option
' buttons, and it loads Part 2 and Part 3 subject, trial, tool and mark tables into form-level
' DataTables. All methods share form state: cboCourse, cboDivision, strSelStudCont, strQry and
' conSchool. setPromotionSetting sets chkShowPromotionGrade and rdbPromotionGrade, which
' getPromotionalRemarks later reads. dtStudentMarkDetails and dtGradeDetails_Co_Scholastic are
' only read here, so they must be filled before the remark and grade functions run.
Imports System.Data.OleDb

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the remark from one of two tests. When chkShowPromotionGrade is checked, the student
    ''' fails if any promotion-counted subject row has a missing or failing grade. Otherwise it
    ''' compares the overall term percentages with schoolMinPer. Courses flagged by
    ''' confirmCourse9Or10 get "Not Qualified" wording, and all other courses get "Needs
    ''' Improvement".
    ''' </summary>
    Private Function getPromotionalRemarks(admNo As String) As String
        Dim promotionalRemarks As String
        Dim term1GrandGradeId As Integer
        Dim term2GrandGradeId As Integer
        Dim term1grandgradeId_rcconfirm As Integer
        Dim term1GradeName As String = ""
        Dim term2GradeName As String = ""
        Dim term1GradeName_CourseConfirm As String = ""
        Dim drPromotionGrade() As DataRow = New DataRow() {}
        Dim drPromotionGrade_NI() As DataRow = New DataRow() {}
        Dim dtTerm1Grade As New DataTable
        Dim dtTerm2Grade As New DataTable
        Dim dtTerm1Grade_CourseConfirm As New DataTable

        ' dtGrade is a form field and is reloaded on every call, so the failing-band list always
        ' reflects the current grade master.
        dtGrade = getGrade()

        If dtGrade.Rows.Count > 0 Then
            ' Grades whose band starts below the school minimum count as failing grades. Every
            ' such row's GradeId is used in the filters below.
            drPromotionGrade = dtGrade.Select("MinPercentage<" & schoolMinPer)
        End If

        If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
            If term1grandgrade_CourseConfirm <> "" Then
                term1GradeName_CourseConfirm = term1grandgrade_CourseConfirm
            End If
            dtTerm1Grade_CourseConfirm = getDataTable("SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(term1GradeName_CourseConfirm, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))", conSchool, Nothing)

            If dtTerm1Grade_CourseConfirm.Rows.Count > 0 Then
                term1grandgradeId_rcconfirm = dtTerm1Grade_CourseConfirm.Rows(0)("MinPercentage")
            End If
        Else
            If term1GrandGrade <> "" Then
                term1GradeName = term1GrandGrade
            End If
            dtTerm1Grade = getDataTable("SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(term1GradeName, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))", conSchool, Nothing)

            If dtTerm1Grade.Rows.Count > 0 Then
                term1GrandGradeId = dtTerm1Grade.Rows(0)("MinPercentage")
            End If

            If term2GrandGrade <> "" Then
                term2GradeName = term2GrandGrade
            End If
            dtTerm2Grade = getDataTable("SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(term2GradeName, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))", conSchool, Nothing)

            If dtTerm2Grade.Rows.Count > 0 Then
                term2GrandGradeId = dtTerm2Grade.Rows(0)("MinPercentage")
            End If
        End If


        ' failGradeIds is built only when some band starts below schoolMinPer. With no such band,
        ' drPromotionGrade_NI stays an empty array, and every checked-checkbox path below reports
        ' the student as qualified. Example: if schoolMinPer is 33 and the bands starting at 0 and
        ' 20 have GradeIds 5 and 6, failGradeIds is "5,6".
        If drPromotionGrade.Length > 0 Then
            Dim failGradeIds As String = String.Join(",", Array.ConvertAll(drPromotionGrade, Function(r As DataRow) CStr(r.Item("GradeId"))))
            ' In single-term mode the rows are taken from the term chosen in cboTerm. In every
            ' other mode only the Term 2 rows (gcnstTerm2Id) are checked.
            If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
                If chkShowPromotionGrade.Checked = True Then
                    If rdbPromotionGrade.Checked = True Then
                        ' Finds this student's promotion-counted rows in the chosen term that have
                        ' no grade or a failing grade. Any match makes the student not
                        ' qualified. admNo is inserted without quotes, so it must be a numeric
                        ' admission number.
                        drPromotionGrade_NI = dtStudentMarkDetails.Select("AdmissionNo=" + admNo + " AND (PromotionGradeId IS NULL OR PromotionGradeId IN (" & failGradeIds & "))" _
                                                                       & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    Else
                        ' When rdbPromotionGrade is not checked, the test uses the TermGradeId
                        ' column instead of PromotionGradeId. The numeric admNo rule from the
                        ' comment above still applies.
                        drPromotionGrade_NI = dtStudentMarkDetails.Select("AdmissionNo=" + admNo + " AND (TermGradeId IS NULL OR TermGradeId IN (" & failGradeIds & "))" _
                                                                       & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    End If
                End If
            Else
                If chkShowPromotionGrade.Checked = True Then
                    If rdbPromotionGrade.Checked = True Then
                        ' Same filter as the single-term branch, but fixed to Term 2, so a failing
                        ' grade that appears only in Term 1 does not count here.
                        drPromotionGrade_NI = dtStudentMarkDetails.Select("AdmissionNo=" + admNo + " AND (PromotionGradeId IS NULL OR PromotionGradeId IN (" & failGradeIds & "))" _
                                               & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                    Else
                        drPromotionGrade_NI = dtStudentMarkDetails.Select("AdmissionNo=" + admNo + " AND (TermGradeId IS NULL OR TermGradeId IN (" & failGradeIds & "))" _
                                                   & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                    End If

                End If
            End If
        End If

        ' The three branches differ only in wording and in the percentage test. The first two
        ' branches (confirmCourse9Or10 true) say "Not Qualified". The last branch covers every
        ' other course and says "Needs Improvement".
        If confirmCourse9Or10 = True And showSingleTermFor9And10 = True Then
            If chkShowPromotionGrade.Checked = True Then
                If drPromotionGrade_NI.Length > 0 Then
                    promotionalRemarks = "Not Qualified for Promotion to Higher Class"
                Else
                    promotionalRemarks = "Qualified for Promotion to Higher Class"
                End If
            Else
                ' Single-term comparison is inclusive. A grandTermPer exactly equal to
                ' schoolMinPer qualifies.
                If grandTermPer >= schoolMinPer Then
                    promotionalRemarks = "Qualified for Promotion to Higher Class"
                Else
                    promotionalRemarks = "Not Qualified for Promotion to Higher Class"
                End If
            End If
        ElseIf confirmCourse9Or10 = True And showSingleTermFor9And10 = False Then
            If chkShowPromotionGrade.Checked = True Then
                If drPromotionGrade_NI.Length > 0 Then
                    promotionalRemarks = "Not Qualified for Promotion to Higher Class"
                Else
                    promotionalRemarks = "Qualified for Promotion to Higher Class"
                End If
            Else
                ' Here the student fails only when both terms are below the minimum. Example: with
                ' schoolMinPer 33, term percentages of 30 and 40 give "Qualified", and 30 and 32
                ' give "Not Qualified".
                If grandTerm1Per < schoolMinPer And grandTerm2Per < schoolMinPer Then
                    promotionalRemarks = "Not Qualified for Promotion to Higher Class"
                Else
                    promotionalRemarks = "Qualified for Promotion to Higher Class"
                End If

            End If
        Else
            If chkShowPromotionGrade.Checked = True Then
                If drPromotionGrade_NI.Length > 0 Then
                    promotionalRemarks = "Needs Improvement"
                Else
                    promotionalRemarks = "Qualified for Promotion to Higher Class"
                End If
            Else
                ' Same both-terms rule as the course 9/10 branch. Only the failing wording
                ' changes.
                If grandTerm1Per < schoolMinPer And grandTerm2Per < schoolMinPer Then
                    promotionalRemarks = "Needs Improvement"
                Else
                    promotionalRemarks = "Qualified for Promotion to Higher Class"
                End If

            End If
        End If
        Return promotionalRemarks
    End Function


    ''' <summary>
    ''' Takes up to three comma-separated grade points, rounds each to an integer, keeps the largest
    ''' and returns the GradeName whose GradePoint equals it in dtGradeDetails_Co_Scholastic. It
    ''' returns "" when no grade row matches. tot must not exceed the number of items in val, or the
    ''' array index throws.
    ''' </summary>
    Private Function getBestValue(val As String, tot As Integer) As String
        Dim resultVal As String
        Dim strArray() = Split(val, ",")
        Dim max As Integer
        Dim value1 As Integer
        Dim value2 As Integer
        Dim value3 As Integer

        If tot = 1 Then
            ' Convert.ToInt32 on a Decimal rounds half to even, so "2.5" becomes 2 and "3.5"
            ' becomes 4 before any comparison.
            value1 = Convert.ToInt32(Convert.ToDecimal(strArray(0)))
            max = value1
        ElseIf tot = 2 Then
            value1 = Convert.ToInt32(Convert.ToDecimal(strArray(0)))
            value2 = Convert.ToInt32(Convert.ToDecimal(strArray(1)))
            If value1 > value2 Then
                max = value1
            Else
                max = value2
            End If
        ElseIf tot = 3 Then
            value1 = Convert.ToInt32(Convert.ToDecimal(strArray(0)))
            value2 = Convert.ToInt32(Convert.ToDecimal(strArray(1)))
            value3 = Convert.ToInt32(Convert.ToDecimal(strArray(2)))

            ' Ties resolve to an equal value, so the result is correct. Example: "3,5,5" gives
            ' value1 = 3, value2 = 5 and value3 = 5; the first test fails, value2 > value3 fails,
            ' and max = 5.
            If (value1 > value2) Then
                If (value1 > value3) Then
                    max = value1
                Else
                    max = value3
                End If
            ElseIf (value2 > value3) Then
                max = value2
            Else
                max = value3
            End If
        End If

        ' If tot is not 1, 2 or 3, max stays 0 and the lookup asks for GradePoint 0.
        Dim drGrade = dtGradeDetails_Co_Scholastic.Select("GradePoint=" & max & "")

        If drGrade.Length > 0 Then
            resultVal = drGrade(0)("GradeName")
        Else
            resultVal = ""
        End If
        Return resultVal
    End Function

    ''' <summary>
    ''' Averages up to three comma-separated grade points after rounding each to an integer. It
    ''' rounds the average up to a whole grade point and returns the matching GradeName from
    ''' dtGradeDetails_Co_Scholastic, or "" when none matches.
    ''' </summary>
    Private Function getAvgValue(val As String, tot As Integer) As String
        Dim resultVal As String
        Dim strArray() = Split(val, ",")
        Dim percent As Decimal
        Dim value1 As Integer
        Dim value2 As Integer
        Dim value3 As Integer

        If tot = 1 Then
            value1 = Convert.ToInt32(Convert.ToDecimal(strArray(0)))
            percent = value1
        ElseIf tot = 2 Then
            value1 = Convert.ToInt32(Convert.ToDecimal(strArray(0)))
            value2 = Convert.ToInt32(Convert.ToDecimal(strArray(1)))
            ' The integers are summed and then divided with "/", so the fraction is kept. Example:
            ' 3 and 4 give 3.5.
            percent = (value1 + value2) / tot
        ElseIf tot = 3 Then
            value1 = Convert.ToInt32(Convert.ToDecimal(strArray(0)))
            value2 = Convert.ToInt32(Convert.ToDecimal(strArray(1)))
            value3 = Convert.ToInt32(Convert.ToDecimal(strArray(2)))

            percent = (value1 + value2 + value3) / tot
        End If

        ' Any fractional average is raised to the next integer, and an average of 0 is raised to
        ' 1. Examples: 3.5 becomes 4, "3,3,4" gives 3.33 and becomes 4, and "0,0" becomes 1. This
        ' also means a tot outside 1 to 3 looks up GradePoint 1.
        If percent = 0 Or percent - Int(percent) > 0 Then
            percent = Int(percent) + 1
        End If
        ' After the rounding above, percent is a whole number, so the filter compares GradePoint
        ' with an integer literal.
        Dim drGrade = dtGradeDetails_Co_Scholastic.Select("GradePoint=" & percent & "")

        If drGrade.Length > 0 Then
            resultVal = drGrade(0)("GradeName")
        Else
            resultVal = ""
        End If

        Return resultVal
    End Function
    ''' <summary>
    ''' Sets newTabulation to True when the selected course has any row in USATabulationMethod, and
    ''' to False otherwise. The check runs only when gAcademicYearDesc is at or past
    ''' gls2019TabulationMethd; for earlier years newTabulation keeps whatever value it already had.
    ''' </summary>
    Private Sub newTabulationUsedCourses()
        If gAcademicYearDesc >= gls2019TabulationMethd Then
            strQry = "SELECT 1 FROM USATabulationMethod WHERE CourseId=" & cboCourse.SelectedValue
            cmd = New OleDbCommand(strQry, conSchool)
            ' ExecuteScalar returns Nothing when the query yields no rows, which is how "course
            ' not configured" is detected. conSchool must already be open, because the command
            ' does not open it.
            If cmd.ExecuteScalar IsNot Nothing Then
                newTabulation = True
            Else
                newTabulation = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the course's promotion method and applies it to the form. It returns False and leaves
    ''' all flags and controls untouched when the course has no setting row.
    ''' </summary>
    Private Function setPromotionSetting() As Boolean
        Dim dtPromotionSetting As New DataTable

        dtPromotionSetting = getDataTable("SELECT PromotionMethod FROM USACoursePromotionSetting WHERE CourseId=" & cboCourse.SelectedValue, conSchool, Nothing)

        If dtPromotionSetting.Rows.Count > 0 Then
            ' promotionMethod first holds the stored code. Each matched branch then overwrites it
            ' with a display label, so after this call it holds either a label or, if no branch
            ' matched, the raw code.
            promotionMethod = dtPromotionSetting.Rows(0)("PromotionMethod")
            ' Each method sets the form controls that getPromotionalRemarks reads. "OverAll"
            ' clears chkShowPromotionGrade, so the remark uses term percentages.
            ' "Internal+Terminal" checks the box with rdbOverAllGrade, so the remark tests the
            ' TermGradeId column. "Internal/Terminal" checks the box with rdbPromotionGrade, so
            ' the remark tests the PromotionGradeId column.
            If promotionMethod = Val(genumPromotionMethod.proMtOverAll) Then
                promotionMethod = "OverAll"
                subjectWisePromotionMethod = False
                chkShowPromotionGrade.Checked = False
                rbnOverall.Checked = True
                rdbOverAllGrade.Checked = False
                rdbPromotionGrade.Checked = False
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                promotionMethod = "Internal+Terminal"
                subjectWisePromotionMethod = True
                chkShowPromotionGrade.Checked = True
                rbnOverall.Checked = False
                rdbOverAllGrade.Checked = True
                rdbPromotionGrade.Checked = False
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                promotionMethod = "Internal/Terminal"
                subjectWisePromotionMethod = True
                chkShowPromotionGrade.Checked = True
                rbnOverall.Checked = False
                rdbOverAllGrade.Checked = False
                rdbPromotionGrade.Checked = True
            End If
            ' True is returned whenever a setting row exists, even if its code matched none of the
            ' three methods and no control was changed.
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the report-card subjects of Part 2 for the selected course into dtPart2Subjects. There
    ''' is one row per subject and trial, limited to Term 1 trials and ordered by SlOrder and then
    ''' SubjectName.
    ''' </summary>
    Private Sub getPart2Subjects()
        ' termVal also supplies the closing parenthesis of the WHERE clause, so it must stay the
        ' last condition added before ORDER BY.
        Dim termVal As String = " And ((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "

        strQry = " SELECT USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " _
            & " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " _
            & " INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " _
            & " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " _
            & " ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
            & " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
            & " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") " _
            & " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")" _
            & " AND ((USACourseSubject.ReportCardSubject)='Y')" & termVal
        strQry = strQry & " ORDER BY  USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
        dtPart2Subjects = getDataTable(strQry, conSchool, Nothing)
    End Sub

    Private Sub getPart2TrialMarks()
        ' Loads Part 2 trial marks for every term for the selected division and students, ordered
        ' by TermId. The LEFT JOIN to USAGradeMaster keeps marks that have no grade, with
        ' OverAllGrade and GradePoint left null. strSelStudCont is placed inside IN(...), so it
        ' must be a non-empty comma-separated list of admission numbers.
        strQry = " Select USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, " _
          & " USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, " _
          & " USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, " _
          & " USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, " _
          & " USATermMaster.TermName, USACourseSubjectTrial.MaxMark,USAGradeMaster.GradePoint ,USAGradeMaster.GradeName As OverAllGrade, USACourseSubject.SlOrder " _
          & " FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart " _
          & " INNER JOIN (((((USATrialMarkEntry INNER JOIN USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = " _
          & " USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster On USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) " _
          & " INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " _
          & " INNER JOIN USACourseSubjectTrial On USATrialMarkEntry.CourseSubjectTrialId = " _
          & " USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubject On USATrialMarkEntry.CourseSubjectId = " _
          & " USACourseSubject.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " _
          & " On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USATermMaster.TermId = USACourseSubjectTrial.TermId) " _
          & " On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " _
          & " WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") And " _
          & " ((USATrialMarkEntryDet.AdmissionNo)In(" & strSelStudCont & ")) And ((USACoursePart.PartId)=" & gcnstPart2Id & ")) order by USACourseSubjectTrial.TermId"
        dtPart2TrialMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Loads the tools attached to Part 2 trials of Term 1 for the selected course into
    ''' dtPart2Tools, ordered by ToolOrder and then ToolName. The ShowToolInReportCard flag is
    ''' included with each tool.
    ''' </summary>
    Private Sub getPart2Tools()
        ' As in getPart2Subjects, termVal closes the outer WHERE parenthesis and is appended last.
        Dim termVal = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"

        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, "
        strQry = strQry & " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, "
        strQry = strQry & " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster "
        strQry = strQry & " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = "
        strQry = strQry & " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = "
        strQry = strQry & " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = "
        strQry = strQry & " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = "
        strQry = strQry & " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = "
        strQry = strQry & " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId "
        strQry = strQry & " WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")"
        strQry = strQry & " And " & termVal
        strQry = strQry & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"

        dtPart2Tools = getDataTable(strQry, conSchool, Nothing)
    End Sub

    Private Sub getPart2ToolMarks()
        ' Loads each selected student's Part 2 trial grade together with any tool grades for the
        ' selected division, across all terms. The trial-level grade uses an INNER JOIN, so trial
        ' rows without a GradeId are dropped. The tool side uses LEFT and RIGHT joins, so a trial
        ' entry with no tool marks still appears with null ToolId, ToolGrade and ToolGradePoint.
        strQry = " Select USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TermId, USATrialMarkEntryDet.TrialEntryDetId, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.SubjectId, USACourseSubjectTrial.TrialId, " _
            & " USAGradeMaster.GradeName As OverAllGrade, USACourseSubjectTrialTool.ToolId, " _
            & " USAGradeMaster_1.GradeName As ToolGrade ,USACourseSubjectTrial.TermId,USAGradeMaster_1.GradePoint AS ToolGradePoint,USAGradeMaster.GradePoint as OverAllGradePoint " _
            & " FROM ((((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " _
            & " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" _
            & " INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry On USACourseSubjectTrial.CourseSubjectTrialId = " _
            & " USATrialMarkEntry.CourseSubjectTrialId) On (USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
            & " USACourseSubjectTrial.CourseSubjectAssessmentId) And (USACourseSubject.CourseSubjectId = " _
            & " USATrialMarkEntry.CourseSubjectId)) INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = " _
            & " USATrialEntryBy.TrialEntryId) INNER JOIN ((USAGradeMaster INNER JOIN USATrialMarkEntryDet On USAGradeMaster.GradeId = " _
            & " USATrialMarkEntryDet.GradeId) LEFT JOIN (USACourseSubjectTrialTool RIGHT JOIN (USAToolMarkEntryDet " _
            & " LEFT JOIN USAGradeMaster As USAGradeMaster_1 On USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) On " _
            & " USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) On " _
            & " USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) On USATrialMarkEntry.TrialEntryId = " _
            & " USATrialMarkEntryDet.TrialEntryId" _
            & " WHERE (((USATrialMarkEntryDet.AdmissionNo) In (" & strSelStudCont & ")) And ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ")" _
            & " And ((USACoursePart.PartId)=" & gcnstPart2Id & "));"
        dtPart2ToolMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Same query shape as getPart2Subjects, but for Part 3. It fills dtPart3Subjects with Term 1
    ''' report-card subjects in SlOrder and SubjectName order.
    ''' </summary>
    Private Sub getPart3Subjects()
        Dim termVal As String = " And ((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "

        strQry = " Select USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " _
            & " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " _
            & " INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " _
            & " On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " _
            & " On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
            & " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " _
            & " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") " _
            & " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")" _
            & " AND ((USACourseSubject.ReportCardSubject)='Y')" & termVal
        strQry = strQry & " ORDER BY  USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
        dtPart3Subjects = getDataTable(strQry, conSchool, Nothing)
    End Sub
    Private Sub getPart3TrialMarks()
        ' Loads Part 3 trial marks for the selected division and students across all terms into
        ' dtPart3TrialMarks. DISTINCT removes repeated rows produced by the joins, and the LEFT
        ' JOIN keeps marks without a grade. Unlike the Part 2 query, no ORDER BY is applied, and
        ' strSelStudCont must again be a non-empty list.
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
        dtPart3TrialMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub


End Class
