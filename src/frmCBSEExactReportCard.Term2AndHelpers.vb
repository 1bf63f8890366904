' Builds the term-2 mark sheet for the selected course and division into dtTerm2, and supplies
' helpers that format Excel output and derive grades and promotion remarks. fillDtDataTerm2 wraps
' a course-structure query and left-joins six more sub-queries to it, all keyed by student,
' subject, assessment, trial and term. setCellValues and pageSetUpSection format worksheet cells
' and print settings. getBestValue and getAvgValue turn comma-separated grade points into a grade
' name through dtGradeDetails_Co_Scholastic. getPromotionalRemarks reads dtStudentMarkDetails and
' the grand-grade fields, so those must be set before it runs. newTabulationUsedCourses sets the
' newTabulation flag for the selected course.
Imports Microsoft.Office.Interop
Imports Microsoft.Reporting.WinForms


Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills dtTerm2 with one row per student, subject, assessment and trial of part 1, term 2, for
    ''' the course and division chosen in the combo boxes. Each row carries the entered mark, the
    ''' converted mark, totals, grade and caption columns. Both combo boxes must hold a selection,
    ''' because their SelectedValue is concatenated straight into the SQL.
    ''' </summary>
    Private Sub fillDtDataTerm2()
        ' Two filters are kept because they apply at different levels. strWhere filters the outer
        ' derived table through its alias AllStudents. strWhere1 is spliced into the inner
        ' structure query and the caption query, where only base table names are in scope.
        Dim strWhere, strWhere1 As String
        strWhere = "AllStudents.PartId = " & gcnstPart1Id & " And AllStudents.CourseId = " & cboCourse.SelectedValue
        strWhere1 = "USACoursePart.PartId = " & gcnstPart1Id & " And Divisions.CourseID = " & cboCourse.SelectedValue
        strWhere = strWhere & " And AllStudents.DivisionID = " & cboDivision.SelectedValue
        ' The inner filter restricts the Divisions row only, not the students. Students are joined
        ' by course, so pupils of every division still pass the inner query. They are removed
        ' later by the outer AllStudents.DivisionID condition in strWhere.
        strWhere1 = strWhere1 & " And Divisions.DivisionID = " & cboDivision.SelectedValue
        strWhere = strWhere & " And AllStudents.TermId = " & gcnstTerm2Id

        ' Filtering on the trial's TermId keeps only trials defined for term 2. As a result,
        ' assessments with no term-2 trial produce no rows at all.
        strWhere1 = strWhere1 & " And USACourseSubjectTrial.TermId = " & gcnstTerm2Id


        'Create query to get students and their marks
        Dim strAllStudentsQry As String
        ' Produces the skeleton of the report: every student of the course crossed with each
        ' subject, assessment and trial of the part. The GROUP BY has no aggregates, so it only
        ' collapses duplicate rows that the joins create. The SlOrder, AssessmentOrder and
        ' TrialOrder columns are carried through for the final sort.
        strAllStudentsQry = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId,USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial .TrialOrder
                FROM (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN (((((Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)
                Where " & strWhere1 & "
                GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo , Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId,USACourseSubject.SlOrder,USACourseSubject.SlOrder, USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder
                "

        'Create query which gets Entered marks by teacher
        Dim strTMEntryQry As String
        ' CourseFinal returns the converted assessment mark per term, subject, assessment and
        ' student. It is later joined on AssessmentId rather than on trial, so the same converted
        ' mark repeats on every trial row of that assessment.
        Dim strCourseFinalQry As String
        ' FinalDone counts final records per subject, term, course and division. Divisions joins
        ' only on course, so every division of a course gets the same count. A non-null count
        ' shows up in ConvertStat.
        Dim strCourseFinalDoneQry As String
        ' FinalSetCaption labels how an assessment's trials are combined. The WHEN branches are
        ' tested in order, so an AvgBestSum letter wins over the best-count fields. For example,
        ' AvgBestSum empty and AvgBestCount 2 gives 'Avg of Best 2'. An assessment with no
        ' final-setting row gets NULL, and any other setting falls to 'Convert To'.
        Dim strFinalSetCaption As String
        ' CondQry yields 'eeee' for subjects that have a final term row with no TermMark, and ''
        ' otherwise. It is joined by subject only, not by student or term.
        Dim strInPermCondition As String
        ' The RIGHT JOIN to USAGradeMaster keeps term rows that have no grade assigned. Their
        ' GradeName comes back NULL while TermMark and TermMarkInPer still appear.
        Dim strTotalQry As String

        ' The absent character is embedded inside a SQL string literal in two sub-queries.
        ' Doubling single quotes keeps a quote character in the setting from ending the literal
        ' early.
        Dim absentChar As String = Replace(getParams("USA_ABSENT_CHARACTER", conReg, Nothing), "'", "''")
        ' Mark is returned as text so that numbers and the absent character share one column. A
        ' null or empty Attendance gives '', 'A' gives the absent character, and any other value
        ' gives the numeric mark converted to varchar.
        strTMEntryQry = "SELECT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId                           
                ,case when (USATrialMarkEntryDet.Attendance is null or USATrialMarkEntryDet.Attendance ='') then '' when USATrialMarkEntryDet.Attendance ='A' then '" & absentChar & "' else convert(varchar,USATrialMarkEntryDet.Mark) end as Mark
                FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId"

        'CourseFinal Query
        strCourseFinalQry = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalAssessment.AssessmentId, USACourseFinalOverAll.AdmissionNo,
                case when (USACourseFinalAssessment.Attendance is null or USACourseFinalAssessment.Attendance ='') then '' when USACourseFinalAssessment.Attendance ='A' then '" & absentChar & "' else convert(varchar,USACourseFinalAssessment.Mark) end as Mark,USACourseFinalAssessment.Attendance
                FROM (USACourseFinalOverAll INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId"

        'CourseFinalDone Query
        strCourseFinalDoneQry = "SELECT USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID, Count(USACourseFinalOverAll.AdmissionNo) AS CountFinal
                FROM ((USACoursePart LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId
                GROUP BY USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID"

        ' Reuses strWhere1, so captions and Weightage are produced only for the selected course,
        ' division, part 1 and term-2 trials. Joining on TermId and CourseSubjectAssessmentId then
        ' gives each structure row at most one caption per matching trial row.
        strFinalSetCaption = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, 
            		case when isnull(AvgBestSum,'')='A' then 'Average'
    	            when isnull(AvgBestSum,'')='B' then 'Best'
    	            when isnull(AvgBestSum,'')='S' then 'Sum'
    	            when isnull(AvgBestCount,'0')<>'0' then 'Avg of Best ' + CONVERT(varchar, isnull(AvgBestCount,'0'))
    	            when isnull(SumBestCount,'0')<>'0' then 'Sum of Best ' + CONVERT(varchar, isnull(SumBestCount,'0'))
    	            when USACourseFinalSetting.CourseSubjectAssessmentId is null then NULL
    	            else 'Convert To' end AS Convertto_caption,
    	            USACourseSubjectAssessment.Weightage
                FROM (((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment LEFT JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) 
                ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                Where " & strWhere1

        'QRY for rdlc condition field
        strInPermCondition = "SELECT DISTINCT USACourseFinalOverAll.CourseSubjectId, CASE WHEN USACourseFinalTerm.TermMark IS NULL THEN 'eeee' ELSE '' END AS rdlcCondition " &
        " FROM(USACourseFinalOverAll INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN " &
        " USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId "

        'Total Qry 
        strTotalQry = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMarkInPer, USAGradeMaster.GradeName
                                    From USACourseFinalOverAll INNER Join (USAGradeMaster RIGHT Join USACourseFinalTerm On USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId "


        'Create final query to get all students with their marks
        Dim strStudentsQry As String

        ' All six joins are LEFT JOINs, so each structure row survives even when no mark, final or
        ' total exists. Numeric text is passed through DOUBLE PRECISION to drop trailing zeros, so
        ' '40.00' becomes '40' while the absent character passes unchanged. For Total and
        ' TotalPer, any non-numeric value becomes ''. The ORDER BY groups rows per student by
        ' ClassNo and Name, then orders subjects, assessments and trials by their display order.
        strStudentsQry = "SELECT AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId
                    , case when ISNUMERIC(AllStudents.MaxMark)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,AllStudents.MaxMark))  when (AllStudents.MaxMark) is null then NULL else AllStudents.MaxMark end  as MaxMark
                    , case when ISNUMERIC(TMEntry.Mark)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,TMEntry.Mark)) when (TMEntry.Mark) is null then NULL else TMEntry.Mark end As Mark
                    , case when ISNUMERIC(CourseFinal.Mark)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,CourseFinal.Mark)) when (CourseFinal.Mark) is null then NULL else CourseFinal.Mark end As Convertto  
                    , case when ISNUMERIC(TermTotalQry.TermMark)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,TermTotalQry.TermMark)) when (TermTotalQry.TermMark) is null then NULL else '' end AS Total
                    , case when ISNUMERIC(TermTotalQry.TermMarkInPer)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,TermTotalQry.TermMarkInPer)) when (TermTotalQry.TermMarkInPer) is null then NULL else '' end AS TotalPer
                    , TermTotalQry.GradeName
                    , case when ISNUMERIC(FinalDone.CountFinal)=1 then CONVERT(VARCHAR,CONVERT(DOUBLE PRECISION,FinalDone.CountFinal)) else FinalDone.CountFinal end  AS ConvertStat
                    ,FinalSetCaption.Convertto_caption
                    ,ISNULL(FinalSetCaption.weightage,NULL) as weightage
                    ,FinalDone.CountFinal
                    ,FinalDone.CountFinal, CondQry.rdlcCondition,CourseFinal.Attendance
                FROM ((((( (" & strAllStudentsQry & ") As AllStudents LEFT JOIN (" & strTMEntryQry & ") As  TMEntry ON (AllStudents.CourseSubjectId = TMEntry.CourseSubjectId) AND (AllStudents.CourseSubjectTrialId = TMEntry.CourseSubjectTrialId) AND (AllStudents.TermId = TMEntry.TermId) AND (AllStudents.AdmissionNo = TMEntry.AdmissionNo)) LEFT JOIN (" & strCourseFinalQry & ") As  CourseFinal ON (AllStudents.TermId = CourseFinal.TermId) AND (AllStudents.AdmissionNo = CourseFinal.AdmissionNo) AND (AllStudents.AssessmentId = CourseFinal.AssessmentId) AND (AllStudents.CourseSubjectId = CourseFinal.CourseSubjectId)) LEFT JOIN (" & strCourseFinalDoneQry & ") As  FinalDone ON (AllStudents.CourseSubjectId = FinalDone.CourseSubjectId) AND (AllStudents.TermId = FinalDone.TermId) AND (AllStudents.CourseID = FinalDone.CourseId) AND (AllStudents.DivisionID = FinalDone.DivisionID)) LEFT JOIN (" & strFinalSetCaption & ") As  FinalSetCaption ON (AllStudents.TermId = FinalSetCaption.TermId) AND (AllStudents.CourseSubjectAssessmentId = FinalSetCaption.CourseSubjectAssessmentId))
                LEFT JOIN (" & strInPermCondition & ") AS CondQry ON AllStudents.CourseSubjectId = CondQry.CourseSubjectId )
                LEFT JOIN (" & strTotalQry & ") AS TermTotalQry  ON (AllStudents.AdmissionNo = TermTotalQry.AdmissionNo) AND (AllStudents.CourseSubjectId = TermTotalQry.CourseSubjectId) AND (AllStudents.TermId = TermTotalQry.TermId)
                Where " & strWhere & "
                GROUP BY AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId, AllStudents.MaxMark, TMEntry.Mark, CourseFinal.Mark, TermTotalQry.TermMark, TermTotalQry.TermMarkInPer, TermTotalQry.GradeName, FinalSetCaption.Convertto_caption, FinalDone.CountFinal,FinalSetCaption.weightage,AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder,CondQry.rdlcCondition,CourseFinal.Attendance
                ORDER BY AllStudents.ClassNo,AllStudents.Name,AllStudents.SlOrder, AllStudents.AssessmentOrder, AllStudents.TrialOrder"

        ' Replaces whatever dtTerm2 held before; the table is read by other members of this form.
        dtTerm2 = getDataTable(strStudentsQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' The two address arguments are used as the corner cells of Excel's Range(Cell1, Cell2), not
    ''' as a row and a column. For example, "A1" and "D1" select four cells that merge can join. The
    ''' value is written after merging, so it lands in the merged block.
    ''' </summary>
    Private Sub setCellValues(xlsheet As Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, ByVal wrap As Boolean, ByVal rgbColors As String, Optional ByVal italics As Boolean = False)
        Dim xlRange As Excel.Range
        xlRange = xlsheet.Range(rowNum, colNum)
        If merge Then xlRange.Merge()
        If bold Then xlRange.Font.Bold = True
        If italics Then xlRange.Font.Italic = True
        xlRange.Font.Size = fontSize
        If HAlign Then
            xlRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Else
            xlRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        End If
        xlRange.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        xlRange.Value = val
        If wrap Then xlRange.WrapText = True
        ' rgbColors must be "r,g,b" with three integer parts, for example "220,230,241". An empty
        ' string leaves the cell fill unchanged, and fewer than three parts makes the index access
        ' fail.
        If rgbColors <> "" Then
            Dim colors() As String
            colors = Split(rgbColors, ",")
            xlRange.Interior.Color = RGB(CInt(colors(0)), CInt(colors(1)), CInt(colors(2)))
        End If
        ' Dropping the local reference lets the COM range wrapper be released sooner. The
        ' worksheet itself is still owned by the caller.
        xlRange = Nothing
    End Sub

    ''' <summary>
    ''' Applies A4 paper, zero side margins, half-unit top and bottom margins, centring and hidden
    ''' gridlines to one worksheet. It should be called once per sheet before printing or export.
    ''' </summary>
    Private Sub pageSetUpSection(ByVal shXL As Excel.Worksheet)
        Dim pageSetup As Excel.PageSetup = shXL.PageSetup
        pageSetup.RightMargin = 0
        pageSetup.LeftMargin = 0
        pageSetup.TopMargin = 0.5
        pageSetup.BottomMargin = 0.5
        pageSetup.CenterHorizontally = True
        pageSetup.CenterVertically = True
        pageSetup.PaperSize = Excel.XlPaperSize.xlPaperA4
        pageSetup.PrintGridlines = False
        ' The print zoom percentage comes from the form's track bar. Excel accepts zoom values
        ' from 10 to 400, so the track bar range must stay inside that band.
        pageSetup.Zoom = trackBar.Value
    End Sub

    ''' <summary>
    ''' Picks the highest of the first tot comma-separated values and returns that grade point's
    ''' GradeName. Each value is rounded to an integer with Convert.ToInt32, which rounds halves to
    ''' even, so "2.5" becomes 2. For example, "3,5,4" with tot 3 gives 5 and looks up GradePoint=5.
    ''' For any tot other than 1 to 3, result stays 0.
    ''' </summary>
    Private Function getBestValue(ByVal val As String, ByVal tot As Integer) As String
        Dim vals() As String
        vals = Split(val, ",")
        Dim a, b, c As Integer
        Dim result As Integer
        If tot = 1 Then
            a = Convert.ToInt32(Convert.ToDecimal(vals(0)))
            result = a
        ElseIf tot = 2 Then
            a = Convert.ToInt32(Convert.ToDecimal(vals(0)))
            b = Convert.ToInt32(Convert.ToDecimal(vals(1)))
            If a > b Then
                result = a
            Else
                result = b
            End If
        ElseIf tot = 3 Then
            a = Convert.ToInt32(Convert.ToDecimal(vals(0)))
            b = Convert.ToInt32(Convert.ToDecimal(vals(1)))
            c = Convert.ToInt32(Convert.ToDecimal(vals(2)))
            If a > b Then
                If a > c Then
                    result = a
                Else
                    result = c
                End If
            Else
                If b > c Then
                    result = b
                Else
                    result = c
                End If
            End If
        End If

        Dim sRows() As DataRow
        ' Returns the first matching grade row, or an empty string when
        ' dtGradeDetails_Co_Scholastic has no row for that grade point.
        sRows = dtGradeDetails_Co_Scholastic.Select("GradePoint=" & result)
        If sRows.Length > 0 Then
            Return sRows(0).Item("GradeName")
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Averages the first tot comma-separated values, each first rounded to an integer, and maps
    ''' the rounded-up average to a GradeName. For example, "3,4" with tot 2 averages 3.5, which
    ''' becomes 4.
    ''' </summary>
    Private Function getAvgValue(ByVal val As String, ByVal tot As Integer) As String
        Dim vals() As String
        vals = Split(val, ",")
        Dim a, b, c As Integer
        Dim result As Decimal
        If tot = 1 Then
            a = Convert.ToInt32(Convert.ToDecimal(vals(0)))
            result = a
        ElseIf tot = 2 Then
            a = Convert.ToInt32(Convert.ToDecimal(vals(0)))
            b = Convert.ToInt32(Convert.ToDecimal(vals(1)))
            result = (a + b) / tot
        ElseIf tot = 3 Then
            a = Convert.ToInt32(Convert.ToDecimal(vals(0)))
            b = Convert.ToInt32(Convert.ToDecimal(vals(1)))
            c = Convert.ToInt32(Convert.ToDecimal(vals(2)))
            result = (a + b + c) / tot
        End If

        ' Rounds any fractional average up to the next whole grade point, so 3.5 becomes 4 and 3.0
        ' stays 3. An average of 0 is raised to 1, so the lookup never searches for GradePoint=0.
        If result = 0 Or result - Int(result) > 0 Then
            result = Int(result) + 1
        End If

        Dim sRows() As DataRow
        sRows = dtGradeDetails_Co_Scholastic.Select("GradePoint=" & result)
        If sRows.Length > 0 Then
            Return sRows(0).Item("GradeName")
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns a promotion remark for one admission number. Courses flagged by confirmCourse9Or10
    ''' use "Not Qualified for Promotion to Higher Class"; other courses use "Needs Improvement".
    ''' The verdict comes either from failing grade rows in dtStudentMarkDetails, when
    ''' chkShowPromotionGrade is checked, or from comparing a grade's minimum percentage with
    ''' schoolMinPer.
    ''' </summary>
    Private Function getPromotionalRemarks(ByVal admNo As String) As String
        Dim a1, b1 As String
        a1 = ""
        b1 = ""
        Dim c1 As String
        c1 = ""
        Dim schoolmininum As Integer
        schoolmininum = 0

        Dim minpercentage1 As Integer
        Dim minpercentage2 As Integer

        Dim dttempTable As DataTable
        Dim dttempTable1 As DataTable
        Dim dttempTable2 As DataTable
        dttempTable = New DataTable
        dttempTable1 = New DataTable
        dttempTable2 = New DataTable
        ' dtGrade is reloaded on every call, so the failing-grade list always reflects the current
        ' getGrade result. If it returns no rows, drowA stays Nothing and drowst is never filled.
        dtGrade = getGrade()
        Dim drowA() As DataRow
        If dtGrade.Rows.Count > 0 Then
            ' Grades whose MinPercentage is below schoolMinPer count as failing. Every such
            ' row's GradeId is used in the filters below.
            drowA = dtGrade.Select("MinPercentage<" & schoolMinPer)
        End If

        Dim drowst As DataRow()
        If drowA IsNot Nothing AndAlso drowA.Length > 0 Then
            ' Joins the failing GradeIds into a list for the IN clauses, for example "3,4". admNo
            ' is concatenated unquoted, so it must be numeric text for the filter to parse.
            Dim failGradeIds As String = String.Join(",", drowA.Select(Function(g) g.Item("GradeId").ToString()).ToArray())
            If confirmCourse9Or10 Then
                If chkShowPromotionGrade.Checked Then
                    ' The radio button picks which grade column is tested, PromotionGradeId or
                    ' TermGradeId. A null grade also counts as failing, and only rows with
                    ' ConsiderPromotion='Y' are considered.
                    If rdbPromotionGrade.Checked Then
                        drowst = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND (PromotionGradeId IS NULL OR PromotionGradeId IN (" & failGradeIds & "))" & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    Else
                        drowst = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND (TermGradeId IS NULL OR TermGradeId IN (" & failGradeIds & "))" & " AND ConsiderPromotion='Y'" & " AND TermId=" & cboTerm.SelectedValue)
                    End If
                End If
            Else
                ' Outside the flagged courses the term is fixed to term 2 instead of the term
                ' chosen in cboTerm.
                If chkShowPromotionGrade.Checked Then
                    If rdbPromotionGrade.Checked Then
                        drowst = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND (PromotionGradeId IS NULL OR PromotionGradeId IN (" & failGradeIds & "))" & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                    Else
                        drowst = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " AND (TermGradeId IS NULL OR TermGradeId IN (" & failGradeIds & "))" & " AND ConsiderPromotion='Y'" & " AND TermId=" & gcnstTerm2Id)
                    End If
                End If
            End If
        End If

        ' For flagged courses, schoolmininum is the MinPercentage of the grade named by
        ' termGrandGrade within the course's part-1 grade type. It stays 0 when no grade row
        ' matches.
        If confirmCourse9Or10 Then
            If termGrandGrade <> "" Then
                a1 = termGrandGrade
            End If

            Dim strProQry As String
            strProQry = "SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(a1, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"
            dttempTable = getDataTable(strProQry, conSchool, Nothing)
            If dttempTable.Rows.Count > 0 Then
                schoolmininum = dttempTable.Rows(0)("MinPercentage")
            End If
        Else
            ' Other courses take the larger MinPercentage of the term-1 and term-2 grand grades.
            ' For example, minimums of 41 and 33 give 41. A grade with no match contributes 0.
            If term1GrandGrade <> "" Then
                b1 = term1GrandGrade
            End If

            Dim strProQry1, strProQry2 As String
            strProQry1 = "SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(b1, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"
            dttempTable1 = getDataTable(strProQry1, conSchool, Nothing)
            If dttempTable1.Rows.Count > 0 Then
                minpercentage1 = dttempTable1.Rows(0)("MinPercentage")
            End If

            If term2GrandGrade <> "" Then
                c1 = term2GrandGrade
            End If

            strProQry2 = "SELECT USAGradeMaster.GradeId, USAGradeMaster.GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage
                    FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId
                    WHERE (((USAGradeMaster.GradeName)='" & Replace(c1, "'", "''") & "') AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))"
            dttempTable2 = getDataTable(strProQry2, conSchool, Nothing)
            If dttempTable2.Rows.Count > 0 Then
                minpercentage2 = dttempTable2.Rows(0)("MinPercentage")
            End If
            schoolmininum = Math.Max(minpercentage1, minpercentage2)
        End If

        Dim promotionRemarks As String
        If confirmCourse9Or10 Then
            ' When the check box is set, any matching failing row decides the remark. When no row
            ' matched, or drowst was never filled, the student is reported as qualified.
            If chkShowPromotionGrade.Checked Then
                If drowst IsNot Nothing AndAlso drowst.Length > 0 Then
                    promotionRemarks = "Not Qualified for Promotion to Higher Class"
                Else
                    promotionRemarks = "Qualified for Promotion to Higher Class"
                End If
            Else
                ' Without the check box, the student qualifies when the grand grade's minimum
                ' percentage reaches schoolMinPer. For example, 33 against 33 qualifies and 32
                ' does not.
                If schoolmininum >= schoolMinPer Then
                    promotionRemarks = "Qualified for Promotion to Higher Class"
                Else
                    promotionRemarks = "Not Qualified for Promotion to Higher Class"
                End If
            End If
        Else
            If chkShowPromotionGrade.Checked Then
                If drowst IsNot Nothing AndAlso drowst.Length > 0 Then
                    promotionRemarks = "Needs Improvement"
                Else
                    promotionRemarks = "Qualified for Promotion to Higher Class"
                End If
            Else
                If schoolmininum >= schoolMinPer Then
                    promotionRemarks = "Qualified for Promotion to Higher Class"
                Else
                    promotionRemarks = "Needs Improvement"
                End If
            End If
        End If
        Return promotionRemarks
    End Function

    ''' <summary>
    ''' Runs only for academic years at or above gls2019TabulationMethd. For earlier years,
    ''' newTabulation keeps whatever value it already had.
    ''' </summary>
    Private Sub newTabulationUsedCourses()
        If gAcademicYearDesc >= gls2019TabulationMethd Then
            ' OleDb binds parameters by position, so the single ? receives the one value added
            ' below whatever its name.
            strQry = "SELECT 1 FROM USATabulationMethod WHERE CourseId=?"
            cmd = New OleDb.OleDbCommand(strQry, conSchool)
            cmd.Parameters.AddWithValue("@CourseId", cboCourse.SelectedValue)
            ' ExecuteScalar returns Nothing when no USATabulationMethod row exists for the course,
            ' which leaves the flag False. The shared cmd and strQry fields are overwritten by
            ' this call, and conSchool must already be open.
            If cmd.ExecuteScalar() IsNot Nothing Then
                newTabulation = True
            Else
                newTabulation = False
            End If
        End If
    End Sub

End Class
