' Computes subject-wise ranks and percentile ranks for the selected course inside one OleDb
' transaction, working on in-memory DataTables. getTermSubjectWiseData drives the subject path.
' getFailedStudentSubjectWise first flags each mark row as passed or failed by grade. Dense ranks
' are then given per course subject and per division, and, through MergeTwoTables and
' getStudOptionSubject, per chosen optional subject within the course and within each division.
' getPercentileRank separately turns total marks into course and division percentiles, both passes
' leaning on form state such as dtDivision, dtGrade and the selected course, while rankGeneration
' picks which delete-and-generate pair runs.
Imports System.Data.OleDb
Partial Public Class frmRankGeneration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the rows of getCourseDivisionRank that belong to a division listed in dtDivision,
    ''' with CoursePerRank and DivisionPerRank filled for passed rows and the whole result sorted by
    ''' TotalMarks descending.
    ''' </summary>
    Private Function getPercentileRank(ByVal tranObj As OleDbTransaction) As DataTable
        Dim dtCourseClassDataDivision As New DataTable
        Dim dtCombineCourseClassDivison As New DataTable
        Dim drSelect() As DataRow

        dtCourseClassDataDivision = getCourseDivisionRank(tranObj) ' get course/class wise data
        ' Added without a type, so both columns store the getTwoDecimals results as strings;
        ' failed rows leave them DBNull.
        dtCourseClassDataDivision.Columns.Add("CoursePerRank")
        dtCourseClassDataDivision.Columns.Add("DivisionPerRank")
        'get course percentile ranking
        For p As Integer = 0 To dtCourseClassDataDivision.Rows.Count - 1
            ' Only passed rows get a percentile, but the count and the denominator on the next
            ' line include every row, failed ones too.
            If dtCourseClassDataDivision.Rows(p)("Failed") = "N" Then
                If IsDBNull(dtCourseClassDataDivision.Rows(p)("TotalMarks")) Then
                    dtCourseClassDataDivision.Rows(p)("TotalMarks") = 0
                End If
                ' The percentile is the share of rows with a strictly lower total. With totals 90,
                ' 80, 80, 70 the row at 80 has one lower row out of four, so 1 / 4 * 100 = 25; the
                ' top row gets 75 and the bottom row 0. The total is concatenated into the filter
                ' text, so it must render as a number the filter parser reads.
                Dim intCoursePerder As Double = (dtCourseClassDataDivision.Select("TotalMarks < " & dtCourseClassDataDivision.Rows(p)("TotalMarks")).Length / dtCourseClassDataDivision.Rows.Count) * 100
                dtCourseClassDataDivision.Rows(p)("CoursePerRank") = mdlGeneral.getTwoDecimals(intCoursePerder)
            End If
        Next


        '/get division percentile ranking
        Dim dtdivisionPer As New DataTable
        For i As Integer = 0 To dtDivision.Rows.Count - 1
            ' Rows whose DivisionId is not in dtDivision match no pass of this loop, so they are
            ' left out of the returned table.
            drSelect = dtCourseClassDataDivision.Select("DivisionId=" & dtDivision.Rows(i)("DivisionId"))
            If drSelect.Count > 0 Then
                ' CopyToDataTable copies the CoursePerRank values already set above, so each
                ' division copy carries both percentiles.
                dtdivisionPer = drSelect.CopyToDataTable()
                dtdivisionPer.DefaultView.Sort = "TotalMarks DESC"
                dtdivisionPer = dtdivisionPer.DefaultView.ToTable()
                For k As Integer = 0 To dtdivisionPer.Rows.Count - 1
                    If dtdivisionPer.Rows(k)("Failed") = "N" Then
                        ' Same rule within the division: lower totals in the division over the
                        ' division's row count, failed rows included. In a division of 5 rows with
                        ' 3 lower totals the result is 3 / 5 * 100 = 60.
                        Dim drDivisionStud As DataRow() = dtdivisionPer.Select("TotalMarks < " & dtdivisionPer.Rows(k)("TotalMarks") & " AND DivisionId=" & dtDivision.Rows(i)("DivisionId"))
                        Dim drDivisionAll As DataRow() = dtdivisionPer.Select("DivisionId=" & dtDivision.Rows(i)("DivisionId"))
                        Dim intDivisionPer As Double = (drDivisionStud.Count / drDivisionAll.Length) * 100
                        dtdivisionPer.Rows(k)("DivisionPerRank") = mdlGeneral.getTwoDecimals(intDivisionPer)
                    End If
                Next
            End If
            ' When a division had no rows, dtdivisionPer is still an empty new table here, so the
            ' merge adds nothing; the reset after it keeps one division's rows from being merged
            ' again on the next pass.
            dtCombineCourseClassDivison.Merge(dtdivisionPer)
            dtdivisionPer = New DataTable
        Next


        ' When no division matched, the result stays the empty table with no columns and is
        ' returned unsorted.
        If dtCombineCourseClassDivison.Rows.Count > 0 Then
            dtCombineCourseClassDivison.DefaultView.Sort = "TotalMarks DESC"
            dtCombineCourseClassDivison = dtCombineCourseClassDivison.DefaultView.ToTable()
        End If

        Return dtCombineCourseClassDivison
    End Function

  
    ''' <summary>
    ''' Lists, per student, the subject chosen for each course subject of the selected course whose
    ''' assessment counts toward promotion, one row per distinct combination thanks to DISTINCT.
    ''' Students without a division and admission numbers in AvoidAdmnNo are left out.
    ''' MergeTwoTables uses it to look up each student's option.
    ''' </summary>
    Private Function getStudOptionSubject(ByVal tranObj As OleDbTransaction) As DataTable
        Dim strExt As String
        If AvoidAdmnNo <> "" Then
            ' AvoidAdmnNo is pasted inside an IN list, so it must already be a comma-separated
            ' list that is valid in SQL.
            strExt = "And Students.AdmissionNo Not In (" & AvoidAdmnNo & ")"
        End If
        Dim strCondition As String = "Select DISTINCT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId, USASubjectMaster.SubjectId,Students.DivisionId
                  FROM (USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                  WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")" &
                        " AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y')) and Students.DivisionId is not null " & strExt & " ;"
        ' The query runs on conSchool within the caller's transaction tranObj.
        Return getDataTable(strCondition, conSchool, tranObj)
    End Function

    ''' <summary>
    ''' Returns the rows of subjectwiseInternalTerminal with a Failed column of "Y" or "N". The
    ''' promotion setting picks the column compared with grade ids: InternalPlusTerminal for the
    ''' overall and internal-and-terminal methods, InternalSlashTerminal otherwise. A row fails when
    ''' that column is null or holds one of the failing grades.
    ''' </summary>
    Private Function getFailedStudentSubjectWise(ByVal tranObj As OleDbTransaction) As DataTable
        Dim dtStudentFailed As DataTable
        Dim drSelect() As DataRow
        'Fill Failed Column
        Dim dtStud As DataTable = subjectwiseInternalTerminal(tranObj) ' getting student internal marks
        dtStud.Columns.Add("Failed")
        ' dtGrade is a form field, so the grade list loaded here stays visible to the rest of the
        ' form after this call.
        dtGrade = getGrade(tranObj)
        If strPromotionSetting = Val(genumPromotionMethod.proMtOverAll) Or strPromotionSetting = Val(genumPromotionMethod.proMtInternalandTerminal) Then
            ' With no grades defined, Failed stays DBNull on every row; a run on such a course
            ' has already stopped at getGradeId, which finds no grade band for the totals.
            If dtGrade.Rows.Count > 0 Then
                ' Failing grades are those whose MinPercentage is strictly below schoolMinPer.
                ' With schoolMinPer 35 and bands starting at 0, 20 and 35, the first two grade ids
                ' fail and the 35 band passes.
                drSelect = dtGrade.Select("MinPercentage<" & schoolMinPer)
                For r As Integer = 0 To dtStud.Rows.Count - 1
                    If IsDBNull(dtStud.Rows(r)("InternalPlusTerminal")) Then
                        dtStud.Rows(r)("Failed") = "Y"
                    ElseIf isFailingGrade(dtStud.Rows(r)("InternalPlusTerminal"), drSelect) Then
                        dtStud.Rows(r)("Failed") = "Y"
                    Else
                        dtStud.Rows(r)("Failed") = "N"
                    End If
                Next
            End If
            dtStudentFailed = dtStud
        Else
            If dtGrade.Rows.Count > 0 Then
                drSelect = dtGrade.Select("MinPercentage<" & schoolMinPer)
                For r As Integer = 0 To dtStud.Rows.Count - 1
                    ' A null grade counts as failed here too, the same outcome as the other
                    ' branch, only tested in the opposite order.
                    If Not IsDBNull(dtStud.Rows(r)("InternalSlashTerminal")) Then
                        If isFailingGrade(dtStud.Rows(r)("InternalSlashTerminal"), drSelect) Then
                            dtStud.Rows(r)("Failed") = "Y"
                        Else
                            dtStud.Rows(r)("Failed") = "N"
                        End If
                    Else
                        dtStud.Rows(r)("Failed") = "Y"
                    End If
                Next
            End If
            dtStudentFailed = dtStud
        End If
        Return dtStudentFailed
    End Function

    ''' <summary>
    ''' Linear scan of the failing grade rows; an empty array means no grade fails. The ids are
    ''' compared as Object values, so VB's late-bound equality rules decide how the two sides are
    ''' converted.
    ''' </summary>
    Private Function isFailingGrade(ByVal gradeId As Object, ByVal failGrades() As DataRow) As Boolean
        For Each dr As DataRow In failGrades
            If gradeId = dr("GradeId") Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first row, in the table's current order, that has a mark and Failed "N". Callers
    ''' sort by TotalMark descending first, so this is the highest passed mark. With no passed mark
    ''' the caller's current value comes back unchanged, so a group whose rows all failed keeps the
    ''' seed left by the previous group.
    ''' </summary>
    Private Function firstPassedMark(ByVal dt As DataTable, ByVal defaultMark As Decimal) As Decimal
        For Each dr As DataRow In dt.Rows
            If Not IsDBNull(dr("TotalMark")) AndAlso dr("Failed") = "N" Then Return dr("TotalMark")
        Next
        Return defaultMark
    End Function

    ''' <summary>
    ''' Adds OptionSubjectId to the input table itself, since dtcolumslist is the same object, and
    ''' returns a new table built group by group per CourseSubjectId. For each row with
    ''' SubjectStatus "O" the student's chosen SubjectId from getStudOptionSubject is copied into
    ''' OptionSubjectId, which the later option ranking groups on.
    ''' </summary>
    Private Function MergeTwoTables(ByVal dtStudentMarkDetails As DataTable, ByVal tranObj As OleDbTransaction) As DataTable
        Dim dtcolumslist As DataTable = dtStudentMarkDetails
        Dim FinalMarksTable As DataTable = getStudOptionSubject(tranObj) 'Final Marks Table
        Dim FinalExamTable As New DataTable
        dtcolumslist.Columns.Add("OptionSubjectId", GetType(Int64))
        Dim opTable As New DataTable
        If dtcolumslist.Rows.Count > 0 Then
            ' Distinct CourseSubjectId values drive the grouping; every value comes from this
            ' table, so each Select below returns at least one row.
            Dim dtCourseData2 As DataTable = dtcolumslist.DefaultView.ToTable(True, "CourseSubjectId")
            dtCourseData2 = dtCourseData2.DefaultView.ToTable

            For j As Integer = 0 To dtCourseData2.Rows.Count - 1
                Dim dataRow As DataRow() = dtcolumslist.Select("CourseSubjectId=" & dtCourseData2.Rows(j)("CourseSubjectId"))
                If dataRow.Length > 0 Then
                    ' Declared as Object, so the member calls on mainTable below are late bound.
                    Dim mainTable As Object = dataRow.CopyToDataTable
                    Dim opFilter() As DataRow = FinalMarksTable.Select("CourseSubjectId=" & dtCourseData2.Rows(j)("CourseSubjectId"))
                    If opFilter.Length > 0 Then
                        opTable = opFilter.CopyToDataTable()
                    Else
                        ' A clone gives an empty table with the same columns, so a course subject
                        ' with no recorded options still yields a table to search.
                        opTable = FinalMarksTable.Clone()
                    End If

                    ' Scanning stops at the first row of the group whose SubjectStatus is not "O",
                    ' and rows after it keep OptionSubjectId null. Each "O" row expects its
                    ' AdmissionNo in opTable, since the first match is read directly.
                    For k = 0 To mainTable.Rows.Count - 1
                        If mainTable.Rows(k)("SubjectStatus") = "O" Then
                            Dim lvFilter() As DataRow = opTable.Select("AdmissionNo=" & mainTable.Rows(k)("AdmissionNo"))
                            mainTable.Rows(k)("OptionSubjectId") = lvFilter(0)("SubjectId")
                        Else
                            Exit For
                        End If
                    Next
                    ' Every group is merged whether or not it was optional, so the result holds
                    ' the input rows in CourseSubjectId-group order.
                    FinalExamTable.Merge(mainTable)
                    mainTable = New DataTable
                End If
            Next
        End If
        Return FinalExamTable
    End Function

    ''' <summary>
    ''' Builds the subject-wise rank table. After the failed flags it runs four dense ranking
    ''' passes, each over rows sorted by TotalMark descending. They give CourseRank per course
    ''' subject, DivisionRank per course subject in each division, OptionCRank per chosen option
    ''' within an optional course subject, and OptionDRank per chosen option in each division. Each
    ''' pass rebuilds its table from filtered copies of the previous pass's output.
    ''' </summary>
    Private Function getTermSubjectWiseData(ByVal tranObj As OleDbTransaction) As DataTable
        Dim dtCoursewise As New DataTable
        Dim dtAllCourseMarks As New DataTable
        Dim dtDivisionwise As New DataTable
        Dim dtAllCourseDivision As New DataTable
        Dim dtCourseSelect As New DataTable
        Dim dtDivisionSelect As New DataTable
        Dim dtAllStudentDetails As New DataTable
        Dim iRankInteger As Integer
        ' Holds the last passed mark while rows are ranked; it is never reset between groups, only
        ' replaced by firstPassedMark or by a lower passed mark.
        Dim dcCurrentTotMark As Decimal
        dtAllStudentDetails = getFailedStudentSubjectWise(tranObj)
        dtAllStudentDetails.Columns.Add("CourseRank") ' Add CourseRank Column 
        dtAllStudentDetails.Columns.Add("DivisionRank") ' Add DivisionRank Column 
        Dim drConditionFilter() As DataRow
        'Collect Course Subject Wise Records
        Dim dtCourseData2 As New DataTable
        dtCourseData2 = dtAllStudentDetails.DefaultView.ToTable(True, "CourseSubjectId")
        dtCourseData2 = dtCourseData2.DefaultView.ToTable
        iRankInteger = 1
        For j As Integer = 0 To dtCourseData2.Rows.Count - 1
            ' One group per course subject; the ids come from this table, so CopyToDataTable
            ' always gets at least one row.
            drConditionFilter = dtAllStudentDetails.Select("CourseSubjectId=" & dtCourseData2.Rows(j)("CourseSubjectId"))
            dtCourseSelect = drConditionFilter.CopyToDataTable()
            dtCourseSelect.DefaultView.Sort = "TotalMark DESC"
            dtCourseSelect = dtCourseSelect.DefaultView.ToTable()
            If dtCourseSelect.Rows.Count > 0 Then
                ' The seed is the group's highest passed mark, so the first passed row matches it
                ' and takes rank 1 without an increment.
                If (Not IsDBNull(dtCourseSelect.Rows(0)("TotalMark"))) Then
                    dcCurrentTotMark = firstPassedMark(dtCourseSelect, dcCurrentTotMark)
                End If
            End If
            For k = 0 To dtCourseSelect.Rows.Count - 1
                If Not IsDBNull(dtCourseSelect.Rows(k)("TotalMark")) Then
                    ' Rows with a null mark get no rank, and failed rows that share the current
                    ' mark are skipped too.
                    If dcCurrentTotMark = dtCourseSelect.Rows(k)("TotalMark") Then
                        If dtCourseSelect.Rows(k)("Failed") = "N" Then
                            dtCourseSelect.Rows(k)("CourseRank") = iRankInteger
                        End If
                    Else
                        If dtCourseSelect.Rows(k)("Failed") = "N" Then
                            dcCurrentTotMark = dtCourseSelect.Rows(k)("TotalMark")
                            ' Ranks are dense and only passed rows get one. The rank goes up only
                            ' when a passed student has a lower mark than the last passed mark. Marks
                            ' 95, 95, 90 (failed), 88 give ranks 1, 1, none, 2.
                            iRankInteger = iRankInteger + 1
                            dtCourseSelect.Rows(k)("CourseRank") = iRankInteger
                        End If
                    End If
                End If
            Next
            ' Reset for the next group, so every course subject starts again at rank 1.
            iRankInteger = 1
            dtAllCourseMarks.Merge(dtCourseSelect)
        Next
        iRankInteger = 1
        '' Collect Course-Division Wise Records
        For y As Integer = 0 To dtDivision.Rows.Count - 1
            For k As Integer = 0 To dtCourseData2.Rows.Count - 1
                ' Filtered from dtAllCourseMarks, so each row keeps its CourseRank while
                ' DivisionRank is added.
                drConditionFilter = dtAllCourseMarks.Select("CourseSubjectId=" & dtCourseData2.Rows(k)("CourseSubjectId") & " AND DivisionId=" & dtDivision.Rows(y)("DivisionId"))
                If drConditionFilter.Length > 0 Then
                    dtDivisionSelect = drConditionFilter.CopyToDataTable()
                    dtDivisionSelect.DefaultView.Sort = "TotalMark DESC"
                    dtDivisionSelect = dtDivisionSelect.DefaultView.ToTable()
                    If dtDivisionSelect.Rows.Count > 0 Then
                        If (Not IsDBNull(dtDivisionSelect.Rows(0)("TotalMark"))) Then
                            dcCurrentTotMark = firstPassedMark(dtDivisionSelect, dcCurrentTotMark)
                        End If
                    End If
                    For x = 0 To dtDivisionSelect.Rows.Count - 1
                        If Not IsDBNull(dtDivisionSelect.Rows(x)("TotalMark")) Then
                            If dcCurrentTotMark = dtDivisionSelect.Rows(x)("TotalMark") Then
                                If dtDivisionSelect.Rows(x)("Failed") = "N" Then
                                    dtDivisionSelect.Rows(x)("DivisionRank") = iRankInteger
                                End If
                            Else
                                If dtDivisionSelect.Rows(x)("Failed") = "N" Then
                                    dcCurrentTotMark = dtDivisionSelect.Rows(x)("TotalMark")
                                    iRankInteger = iRankInteger + 1
                                    dtDivisionSelect.Rows(x)("DivisionRank") = iRankInteger
                                End If
                            End If
                        End If
                    Next
                    iRankInteger = 1
                    dtAllCourseDivision.Merge(dtDivisionSelect) ' merge with all course data table
                End If
            Next
            ' dtAllCourseDivision gathers one division's groups and is replaced after this merge,
            ' so no group is merged twice.
            dtDivisionwise.Merge(dtAllCourseDivision)
            dtAllCourseDivision = New DataTable
        Next
        'merge student optional subject marks and general subject table
        Dim dtAllStudentMarks As New DataTable
        ' MergeTwoTables adds OptionSubjectId and returns a regrouped table; the two option rank
        ' columns are added to that result.
        dtAllStudentMarks = MergeTwoTables(dtDivisionwise, tranObj)
        dtAllStudentMarks.Columns.Add("OptionCRank")
        dtAllStudentMarks.Columns.Add("OptionDRank")
        '' Course option rank
        dtAllCourseDivision = New DataTable
        dtDivisionwise = New DataTable
        Dim dtAllStudentOptionCourse As New DataTable
        Dim dtAllStudentOptionDivision As New DataTable
        For k As Integer = 0 To dtCourseData2.Rows.Count - 1
            drConditionFilter = dtAllStudentMarks.Select("CourseSubjectId=" & dtCourseData2.Rows(k)("CourseSubjectId"))
            If drConditionFilter.Length > 0 Then
                dtDivisionwise = drConditionFilter.CopyToDataTable()
                ' Only the group's first row is checked; its SubjectStatus decides whether the
                ' whole course subject is ranked per chosen option.
                If dtDivisionwise.Rows(0)("SubjectStatus") = "O" Then
                    ' The distinct chosen subjects among the group's students each become their
                    ' own ranking group for OptionCRank.
                    dtAllStudentOptionCourse = dtDivisionwise.DefaultView.ToTable(True, "OptionSubjectId")
                    dtAllStudentOptionCourse = dtAllStudentOptionCourse.DefaultView.ToTable
                    For p = 0 To dtAllStudentOptionCourse.Rows.Count - 1
                        dtAllStudentOptionDivision = dtDivisionwise.Select("OptionSubjectId=" & dtAllStudentOptionCourse.Rows(p)("OptionSubjectId")).CopyToDataTable()
                        dtAllStudentOptionDivision.DefaultView.Sort = "TotalMark DESC"
                        dtAllStudentOptionDivision = dtAllStudentOptionDivision.DefaultView.ToTable()
                        If dtAllStudentOptionDivision.Rows.Count > 0 Then
                            ' Seeded without the null check used in the course pass;
                            ' firstPassedMark itself skips null marks.
                            dcCurrentTotMark = firstPassedMark(dtAllStudentOptionDivision, dcCurrentTotMark)
                        End If
                        For q = 0 To dtAllStudentOptionDivision.Rows.Count - 1
                            If Not IsDBNull(dtAllStudentOptionDivision.Rows(q)("TotalMark")) Then
                                If dcCurrentTotMark = dtAllStudentOptionDivision.Rows(q)("TotalMark") Then
                                    If dtAllStudentOptionDivision.Rows(q)("Failed") = "N" Then
                                        dtAllStudentOptionDivision.Rows(q)("OptionCRank") = iRankInteger
                                    End If
                                Else
                                    If dtAllStudentOptionDivision.Rows(q)("Failed") = "N" Then
                                        dcCurrentTotMark = dtAllStudentOptionDivision.Rows(q)("TotalMark")
                                        iRankInteger = iRankInteger + 1
                                        dtAllStudentOptionDivision.Rows(q)("OptionCRank") = iRankInteger
                                    End If
                                End If
                            End If
                        Next
                        iRankInteger = 1
                        dtAllCourseDivision.Merge(dtAllStudentOptionDivision)
                        dtAllStudentOptionDivision = New DataTable
                    Next
                    ' Emptied so the merge after the If adds nothing for an optional group: its
                    ' rows were already merged per option, and merging them again would append
                    ' duplicates because these tables have no primary key.
                    dtDivisionwise = New DataTable
                End If
                ' For a non-optional group this merges its rows unchanged, with both option rank
                ' columns left null.
                dtAllCourseDivision.Merge(dtDivisionwise)
                dtDivisionwise = New DataTable
            End If
        Next
        ''Course-Division Wise
        dtAllCourseMarks = New DataTable
        ' The option-course output becomes the input of the last pass, which adds OptionDRank the
        ' same way but splits each option further by division.
        dtAllCourseMarks = dtAllCourseDivision
        dtAllCourseDivision = New DataTable
        dtDivisionwise = New DataTable
        dtAllStudentOptionDivision = New DataTable
        dtAllStudentOptionCourse = New DataTable
        dtDivisionSelect = New DataTable
        For k As Integer = 0 To dtCourseData2.Rows.Count - 1
            drConditionFilter = dtAllCourseMarks.Select("CourseSubjectId=" & dtCourseData2.Rows(k)("CourseSubjectId"))
            If drConditionFilter.Length > 0 Then
                dtDivisionwise = drConditionFilter.CopyToDataTable()
                If dtDivisionwise.Rows(0)("SubjectStatus") = "O" Then
                    dtAllStudentOptionCourse = dtDivisionwise.DefaultView.ToTable(True, "OptionSubjectId")
                    dtAllStudentOptionCourse = dtAllStudentOptionCourse.DefaultView.ToTable
                    For p = 0 To dtAllStudentOptionCourse.Rows.Count - 1
                        dtDivisionSelect = dtDivisionwise.Select("OptionSubjectId=" & dtAllStudentOptionCourse.Rows(p)("OptionSubjectId")).CopyToDataTable()
                        ' Within one chosen option each division is ranked on its own, starting
                        ' again at rank 1.
                        For z = 0 To dtDivision.Rows.Count - 1
                            drConditionFilter = dtDivisionSelect.Select("DivisionId=" & dtDivision.Rows(z)("DivisionId"))
                            If drConditionFilter.Length > 0 Then
                                dtAllStudentOptionDivision = drConditionFilter.CopyToDataTable()
                                dtAllStudentOptionDivision.DefaultView.Sort = "TotalMark DESC"
                                dtAllStudentOptionDivision = dtAllStudentOptionDivision.DefaultView.ToTable()
                                If dtDivisionSelect.Rows.Count > 0 Then
                                    dcCurrentTotMark = firstPassedMark(dtAllStudentOptionDivision, dcCurrentTotMark)
                                End If
                                For q = 0 To dtAllStudentOptionDivision.Rows.Count - 1
                                    If Not IsDBNull(dtAllStudentOptionDivision.Rows(q)("TotalMark")) Then
                                        If dcCurrentTotMark = dtAllStudentOptionDivision.Rows(q)("TotalMark") Then
                                            If dtAllStudentOptionDivision.Rows(q)("Failed") = "N" Then
                                                dtAllStudentOptionDivision.Rows(q)("OptionDRank") = iRankInteger
                                            End If
                                        Else
                                            If dtAllStudentOptionDivision.Rows(q)("Failed") = "N" Then
                                                dcCurrentTotMark = dtAllStudentOptionDivision.Rows(q)("TotalMark")
                                                iRankInteger = iRankInteger + 1
                                                dtAllStudentOptionDivision.Rows(q)("OptionDRank") = iRankInteger
                                            End If
                                        End If
                                    End If
                                Next
                                iRankInteger = 1
                                dtAllCourseDivision.Merge(dtAllStudentOptionDivision)
                                Dim rowno = dtAllCourseDivision.Rows.Count
                                dtAllStudentOptionDivision = New DataTable
                            End If
                        Next
                        iRankInteger = 1
                    Next
                    dtDivisionwise = New DataTable
                End If
                ' As in the previous pass, non-optional groups are merged here once, and optional
                ' groups add nothing more because dtDivisionwise was just emptied.
                dtAllCourseDivision.Merge(dtDivisionwise)
                Dim kRowNo = dtAllCourseDivision.Rows.Count
                dtDivisionwise = New DataTable
            End If
        Next
        ' Row order follows the course subject groups, then option and division where these apply;
        ' no final sort is applied.
        Return dtAllCourseDivision
    End Function

    ''' <summary>
    ''' Chooses the rank mode from the radio buttons: term, periodic assessment, or otherwise the
    ''' assessment branch. Each branch calls its delete routine before its generation routine on the
    ''' same transaction tranObj, with pgbRank moving from 20 to 30 between them.
    ''' </summary>
    Private Sub rankGeneration(ByVal tranObj As OleDbTransaction)
        If rbnTerm.Checked = True Then
            pgbRank.Value = 20
            deleteTermGeneration(tranObj)
            pgbRank.Value = 30
            termRankGeneration(tranObj)
            cboTerm.SelectedValue = -99999
        ElseIf rbnPeriAssess.Checked Then
            pgbRank.Value = 20
            deletePeriodicGeneration(tranObj)
            pgbRank.Value = 30
            periodicRankGeneration(tranObj)
            CboAssessType.SelectedValue = -99999
        Else
            pgbRank.Value = 20
            deleteTrialGeneration(tranObj)
            pgbRank.Value = 30
            assessmentRankGeneration(tranObj)
            CboAssessType.SelectedValue = -99999
        End If
    End Sub
End Class
