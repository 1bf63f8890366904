' Loads the data a CBSE report card form needs: per-subject highest and average term percentages
' for two terms, attendance for both terms, grade bands, current and next class names, and Part 2
' and Part 3 subject, trial, tool and mark tables. Each loader builds SQL in the shared strQry by
' joining the selected course or division and the term and part constants into the text. It runs
' that SQL through getDataTable and stores the result in a form-level DataTable for other code to
' read. cboCourse and cboDivision must hold selections before any loader runs, and strSelStudCont
' must be filled before the two Part 2 mark loaders. getGrade(Decimal) only works after
' dtGradeDetails_Scholastic has been filled.
Imports Microsoft.Reporting.WinForms
Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds per-subject graph figures for the first term as a UNION ALL of two grouped queries.
    ''' AvgMark wraps each mark in ISNULL(...,0), so a missing mark counts as zero while MAX skips
    ''' it. For example, marks 80, NULL and 70 give MaxMark 80 and AvgMark (80+0+70)/3 = 50.
    ''' </summary>
    Private Sub getGraphValuesTerm1()
        ' First branch: regular subjects (SubjectStatus='N'), whose subject id and names come
        ' through USACourseSubject for the selected division.
        strQry = " SELECT USACourseFinalOverAll.CourseSubjectId," & _
              "USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName," & _
              "MAX(TermMarkInPer) AS MaxMark,(AVG(ISNULL(TermMarkInPer,0))) AS AvgMark" & _
              " FROM USACourseFinalOverAll  INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId" & _
              " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId" & _
              " LEFT JOIN USAStudentOptions ON USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId  " & _
              " INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId=USACourseSubject.CourseSubjectId" & _
              " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId " &
              " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo" &
              " WHERE SubjectStatus='N' AND DivisionID=" & cboDivision.SelectedValue & " "
        ' TermId is a grouping column, so the HAVING filter keeps only term-1 groups. The second
        ' branch takes the subject id from USAStudentOptions, matched on both admission number and
        ' course subject, and its INNER JOIN to USASubjectMaster drops any row without a matching
        ' option.
        strQry = strQry & " GROUP BY USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId," &
              "USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId " &
              " HAVING TermId = " & gcnstTerm1Id & " " &
              " UNION ALL" &
              " SELECT " &
              " USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,SubjectName,USASubjectMaster.ShortName, MAX(TermMarkInPer) AS MaxMark,AVG(isnull(TermMarkInPer,0)) AS AvgMark" &
              " FROM USACourseFinalOverAll" &
              " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId" &
              " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId" &
              " LEFT JOIN USAStudentOptions ON " & _
              " USACourseFinalOverAll.AdmissionNo =USAStudentOptions.AdmissionNo AND   " &
              " USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId" &
              " INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId=USASubjectMaster.SubjectId " &
              " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo" &
              " WHERE DivisionID= " & cboDivision.SelectedValue & " " &
              " GROUP BY  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,SubjectName,USASubjectMaster.ShortName,TermId" &
              " HAVING TermId =" & gcnstTerm1Id
        ' The result is held in dtGraphValuesTerm1 for the chart code. Both branches return
        ' columns in the same order, which UNION ALL requires.
        dtGraphValuesTerm1 = getDataTable(strQry, conSchool)

    End Sub
    ''' <summary>
    ''' Same query as getGraphValuesTerm1 but filtered on gcnstTerm2Id and stored in
    ''' dtGraphValuesTerm2. Any change to one of the two must be repeated in the other, or the two
    ''' terms' graphs will be built on different rules.
    ''' </summary>
    Private Sub getGraphValuesTerm2()
        strQry = " SELECT USACourseFinalOverAll.CourseSubjectId," & _
              "USACourseSubject.SubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName," & _
              "MAX(TermMarkInPer) AS MaxMark,(AVG(ISNULL(TermMarkInPer,0))) AS AvgMark" & _
              " FROM USACourseFinalOverAll  INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId" & _
              " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId" & _
              " LEFT JOIN USAStudentOptions ON USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId  " & _
              " INNER JOIN USACourseSubject ON USACourseFinalOverAll.CourseSubjectId=USACourseSubject.CourseSubjectId" & _
              " INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId " &
              " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo" &
              " WHERE SubjectStatus='N' AND DivisionID=" & cboDivision.SelectedValue & " "
        strQry = strQry & " GROUP BY USACourseFinalOverAll.CourseSubjectId,USACourseSubject.SubjectId," &
              "USASubjectMaster.SubjectName,USASubjectMaster.ShortName,TermId " &
              " HAVING TermId = " & gcnstTerm2Id & " " &
              " UNION ALL" &
              " SELECT " &
              " USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,SubjectName,USASubjectMaster.ShortName, MAX(TermMarkInPer) AS MaxMark,AVG(isnull(TermMarkInPer,0)) AS AvgMark" &
              " FROM USACourseFinalOverAll" &
              " INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId=USACourseFinalTerm.FinalId" &
              " INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId=USACourseFinalAssessment.FinalTermId" &
              " LEFT JOIN USAStudentOptions ON " & _
              " USACourseFinalOverAll.AdmissionNo =USAStudentOptions.AdmissionNo AND   " &
              " USACourseFinalOverAll.CourseSubjectId =USAStudentOptions.CourseSubjectId" &
              " INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId=USASubjectMaster.SubjectId " &
              " INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo=Students.AdmissionNo" &
              " WHERE DivisionID= " & cboDivision.SelectedValue & " " &
              " GROUP BY  USACourseFinalOverAll.CourseSubjectId,USAStudentOptions.SubjectId,SubjectName,USASubjectMaster.ShortName,TermId" &
              " HAVING TermId =" & gcnstTerm2Id
        dtGraphValuesTerm2 = getDataTable(strQry, conSchool)

    End Sub
    ''' <summary>
    ''' Loads attendance for the selected division in both terms at once, so a student can have one
    ''' row per term. The caller tells the terms apart by the TermId column.
    ''' </summary>
    Private Sub getStudentAttendance()

        ' Only master rows with a NULL TrialId are read, which excludes attendance recorded
        ' against a trial.
        strQry = "SELECT USAAttendanceMaster.DivisionId, USAAttendanceMaster.MaxDays, USAAttendanceMaster.TermId, 
                      USAAttendanceDet.AdmissionNo, USAAttendanceDet.NoofDays, USAAttendanceDet.AttPercentage
                      FROM USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId
                      WHERE (((USAAttendanceMaster.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAAttendanceMaster.TermId) in(" & gcnstTerm1Id & " , " & gcnstTerm2Id & ")) " &
                      "AND ((USAAttendanceMaster.TrialId) Is Null));"

        ' Rows carry MaxDays from the master and NoofDays and AttPercentage from the detail, ready
        ' for the report.
        dtAttendance = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Returns the grade name whose band holds the rounded percentage, with both band edges
    ''' inclusive. For example, if ourRound gives 85 and a band runs from 81 to 90, that band's
    ''' GradeName is returned. Indexing (0) takes the first matching row, so overlapping bands
    ''' resolve to whichever comes first, and a value outside every band raises an index error.
    ''' </summary>
    Private Function getGrade(ByVal percentage As Decimal) As String
        Dim ourMark As Decimal
        ourMark = ourRound(percentage)
        Return dtGradeDetails_Scholastic.Select("MinPercentage<=" & ourMark & " AND MaxPercentage>=" & ourMark)(0)("GradeName")
    End Function
    ''' <summary>
    ''' Overload with no argument: returns the grade bands (id, name, min and max percentage) of the
    ''' grade type set on Part 1 of the selected course.
    ''' </summary>
    Private Function getGrade() As DataTable
        Dim dtGrades As New DataTable
        dtGrades = getDataTable("SELECT USAGradeMaster.GradeId,GradeName, " _
            & "USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage FROM " _
            & "USACoursePart INNER JOIN USAGradeMaster ON " _
            & "USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId WHERE " _
            & "USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " _
            & "USACoursePart.PartId=" & gcnstPart1Id, conSchool)
        Return dtGrades
    End Function
    ''' <summary>
    ''' Sets currentClass and promotedClass to Roman-numeral class names from the ConfirmCourse code
    ''' of the selected course.
    ''' </summary>
    Private Sub getConfirmCourseName()
        Dim drCConfirmCourse() As DataRow

        ' Every course is loaded, and the selected one is then found in memory with
        ' DataTable.Select.
        dtConfirmCourses = getDataTable("SELECT * FROM  Courses")
        If cboCourse.SelectedValue <> -99999L Then 'if mbox is in stop it throws an error.As the session is expired
            drCConfirmCourse = dtConfirmCourses.Select("CourseId=" & cboCourse.SelectedValue)
            ' If no course row matches, currentClass and promotedClass keep whatever values they
            ' already held.
            If drCConfirmCourse.Length > 0 Then
                ' Each code is tested by its own If rather than ElseIf, so every comparison runs.
                ' Only the branch whose constant equals the code changes the two names.
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseLKG Then
                    currentClass = "L.K.G"
                    promotedClass = "U.K.G"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseUKG Then
                    currentClass = "U.K.G"
                    promotedClass = "I"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseONE Then
                    currentClass = "I"
                    promotedClass = "II"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseTwo Then
                    currentClass = "II"
                    promotedClass = "III"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseThree Then
                    currentClass = "III"
                    promotedClass = "IV"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseFour Then
                    currentClass = "IV"
                    promotedClass = "V"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseFive Then
                    currentClass = "V"
                    promotedClass = "VI"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseSix Then
                    currentClass = "VI"
                    promotedClass = "VII"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseSeven Then
                    currentClass = "VII"
                    promotedClass = "VIII"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseEight Then
                    currentClass = "VIII"
                    promotedClass = "IX"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseNine Then
                    currentClass = "IX"
                    promotedClass = "X"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCourseTen Then
                    currentClass = "X"
                    promotedClass = "XI"
                End If
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCoursePlusOne Then
                    currentClass = "XI"
                    promotedClass = "XII"
                End If
                ' Class XII is the last class, so its promoted class is an empty string.
                If drCConfirmCourse(0)("ConfirmCourse") = gcnstCoursePlusTwo Then
                    currentClass = "XII"
                    promotedClass = ""
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Sets confirmCourse9Or10 to whether the selected course's ConfirmCourse code is class IX or
    ''' X, then enables or clears the best/average options to match.
    ''' </summary>
    Private Sub getConfirmCourse()
        Dim dtConfirmCourse As New DataTable
        Dim dtCourseSeq As New DataTable
        dtConfirmCourse = getDataTable("SELECT ConfirmCourse FROM  Courses WHERE CourseID=" & cboCourse.SelectedValue)
        ' When no course row is found, the flag is set to False, the same as for any class other
        ' than IX or X.
        If dtConfirmCourse.Rows.Count > 0 Then
            ' VB's Or does not short-circuit, so both comparisons are evaluated. The flag is True
            ' if either matches.
            If dtConfirmCourse.Rows(0)("ConfirmCourse") = gcnstCourseNine Or dtConfirmCourse.Rows(0)("ConfirmCourse") = gcnstCourseTen Then
                confirmCourse9Or10 = True
            Else
                confirmCourse9Or10 = False
            End If
        Else
            confirmCourse9Or10 = False
        End If
        If confirmCourse9Or10 Then
            ' For class IX or X, chkBest is ticked and both options enabled only while
            ' co-scholastic subjects are shown. Otherwise the two checkboxes are left as they
            ' were.
            If chkShowCo_Scholastic_Subjects.Checked Then
                chkBest.Checked = True
                chkBest.Enabled = True
                chkAvg.Enabled = True
            End If
        Else
            ' The chkAvg handler is detached while its box is cleared, so clearing it does not run
            ' chkAvg_CheckedChanged. It is attached again straight after, and this order must be
            ' kept.
            RemoveHandler chkAvg.CheckedChanged, AddressOf chkAvg_CheckedChanged
            chkBest.Checked = False
            chkAvg.Checked = False
            AddHandler chkAvg.CheckedChanged, AddressOf chkAvg_CheckedChanged
            chkBest.Enabled = False
            chkAvg.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Loads the Part 2 subjects of the selected course that are flagged for the report card, one
    ''' row per subject and term-1 trial, ordered by SlOrder and then subject name, into
    ''' dtPart2Subjects.
    ''' </summary>
    Private Sub getPart2Subjects()
        Dim strTermCont As String
        ' The term condition ends with an extra closing parenthesis that closes the WHERE group
        ' opened earlier. It must therefore remain the last condition appended before ORDER BY.
        strTermCont = " And ((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "
        strQry = " SELECT USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " & _
                    " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " & _
                    " INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & _
                    " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " & _
                    " ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                    " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                    " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") " & _
                    " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & _
                    ") AND ((USACourseSubject.ReportCardSubject)='Y')" & strTermCont & _
                    " ORDER BY  USACourseSubject.SlOrder,USASubjectMaster.SubjectName"
        dtPart2Subjects = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Loads Part 2 trial marks for the students listed in strSelStudCont within the selected
    ''' division, across all terms and ordered by TermId. strSelStudCont must be a comma-separated
    ''' list with at least one admission number for the IN clause to parse.
    ''' </summary>
    Private Sub getPart2TrialMarks()
        ' USAGradeMaster is LEFT JOINed, so a mark entry with no grade is still returned, with
        ' NULL OverAllGrade and GradePoint. Each row also carries trial, term, max mark and
        ' SlOrder for layout.
        strQry = " Select USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, " & _
                " USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, " & _
                " USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, " & _
                " USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, " & _
                " USATermMaster.TermName, USACourseSubjectTrial.MaxMark,USAGradeMaster.GradePoint ,USAGradeMaster.GradeName As OverAllGrade, USACourseSubject.SlOrder " & _
                " FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart " & _
                " INNER JOIN (((((USATrialMarkEntry INNER JOIN USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = " & _
                " USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster On USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) " & _
                " INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " & _
                " INNER JOIN USACourseSubjectTrial On USATrialMarkEntry.CourseSubjectTrialId = " & _
                " USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubject On USATrialMarkEntry.CourseSubjectId = " & _
                " USACourseSubject.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                " On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USATermMaster.TermId = USACourseSubjectTrial.TermId) " & _
                " On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId  WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") " & _
                " And " & _
                " ((USATrialMarkEntryDet.AdmissionNo)In(" & strSelStudCont & ")) And ((USACoursePart.PartId)=" & gcnstPart2Id & "))" & _
                " order by USACourseSubjectTrial.TermId"
        ' Stored in dtPart2TrialMarks and read together with dtPart2Subjects and dtPart2ToolMarks.
        dtPart2TrialMarks = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Loads the tools defined for the selected course's Part 2 trials in term 1, with the
    ''' ShowToolInReportCard flag, ordered by ToolOrder and then tool name.
    ''' </summary>
    Private Sub getPart2Tools()
        Dim strTermCont As String
        ' Unlike the subject loaders, this condition has no leading And because the main string
        ' supplies it. Its final parenthesis closes the WHERE group, so it must stay last.
        strTermCont = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " & _
                " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " & _
                " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " & _
                " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " & _
                " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " & _
                " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " & _
                " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " & _
                " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " & _
                " WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & _
                ") And " & strTermCont & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        dtPart2Tools = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Loads Part 2 mark details for the selected students and division across all terms. Each
    ''' detail comes with its overall grade and grade point and, through outer joins, any per-tool
    ''' grades.
    ''' </summary>
    Private Sub getPart2ToolMarks()
        ' The INNER JOIN from USAGradeMaster to USATrialMarkEntryDet keeps only details that have
        ' a GradeId. The RIGHT/LEFT joins let tool marks without a defined tool, or without a tool
        ' grade, still appear, with NULL ToolId or ToolGrade.
        strQry = " Select USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TermId, USATrialMarkEntryDet.TrialEntryDetId, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.SubjectId, USACourseSubjectTrial.TrialId, " & _
                 " USAGradeMaster.GradeName As OverAllGrade, USACourseSubjectTrialTool.ToolId, USAGradeMaster_1.GradeName As ToolGrade ,USACourseSubjectTrial.TermId,USAGradeMaster.GradePoint " & _
                 " FROM ((((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                 " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" & _
                 " INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry On USACourseSubjectTrial.CourseSubjectTrialId = " & _
                 " USATrialMarkEntry.CourseSubjectTrialId) On (USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                 " USACourseSubjectTrial.CourseSubjectAssessmentId) And (USACourseSubject.CourseSubjectId = " & _
                 " USATrialMarkEntry.CourseSubjectId)) INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = " & _
                 " USATrialEntryBy.TrialEntryId) INNER JOIN ((USAGradeMaster INNER JOIN USATrialMarkEntryDet On USAGradeMaster.GradeId = " & _
                 " USATrialMarkEntryDet.GradeId) LEFT JOIN (USACourseSubjectTrialTool RIGHT JOIN (USAToolMarkEntryDet " & _
                 " LEFT JOIN USAGradeMaster As USAGradeMaster_1 On USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) On " & _
                 " USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) On " & _
                 " USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) On USATrialMarkEntry.TrialEntryId = " & _
                 " USATrialMarkEntryDet.TrialEntryId" & _
                 " WHERE (((USATrialMarkEntryDet.AdmissionNo) In (" & strSelStudCont & ")) And ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ")" & _
                 " And ((USACoursePart.PartId)=" & gcnstPart2Id & "));"

        ' Stored in dtPart2ToolMarks. strSelStudCont must already be filled, as for
        ' getPart2TrialMarks.
        dtPart2ToolMarks = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Same query shape as getPart2Subjects but for gcnstPart3Id: report-card subjects of Part 3
    ''' for the selected course with their term-1 trials, stored in dtPart3Subjects.
    ''' </summary>
    Private Sub getPart3Subjects()
        Dim strTermCont As String
        ' As in getPart2Subjects, this condition carries the parenthesis that closes the WHERE
        ' group, so it must stay the last condition appended.
        strTermCont = " And ((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "
        strQry = " Select USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " & _
                 " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " & _
                 " INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & _
                 " On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " & _
                 " On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                 " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                 " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") " & _
                 " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & _
                 ") AND ((USACourseSubject.ReportCardSubject)='Y')" & strTermCont & _
                 " ORDER BY  USACourseSubject.SlOrder,USASubjectMaster.SubjectName"
        ' Ordered by SlOrder and then subject name, so the report shows subjects in the course's
        ' configured sequence.
        dtPart3Subjects = getDataTable(strQry, conSchool)
    End Sub


End Class
