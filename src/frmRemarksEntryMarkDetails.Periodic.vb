' Loads one student's periodic-assessment marks for a term and lays them out in
' dgvRemarksMarkDetails as one row per subject, with the assessment marks, a total, a percentage
' and a grade, plus a closing Total row. PeriodicDetails runs the main mark query into the shared
' dtStudentMarkDetails. Only when that query returns rows does it call getPeriodicalAssessments,
' getSubjects and FillGridPeriodic, in that order, because the grid needs the assessment columns
' and subject rows already loaded. FillGridPeriodic also loads the student's option subjects and
' the grade tables, and collects the subject grades into a comma list that can override the
' overall grade. TermDetails follows the same load-then-fill pattern for term marks, and VALID
' records whether either of them found marks. The query filters come from AdmnNo, Ass_PeriodicID,
' TermId and CourseId, which none of these methods assign.
Imports RALLEREL.mdlGeneral
Partial Public Class frmRemarksEntryMarkDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Concatenated into the TermDetails query as the Students.DivisionId filter.
    ''' </summary>
    Dim DivisionId As String
    ''' <summary>
    ''' Comma-separated AssessmentId list rebuilt by getPeriodicalAssessments; for example, ids 3
    ''' and 5 give "3,5".
    ''' </summary>
    Dim strAssessmentId As String
    ''' <summary>
    ''' Sum of ConvertScore over the periodic assessments. It is shown in the Total(n) header and
    ''' multiplied by the subject count to get the maximum for the grand percentage.
    ''' </summary>
    Dim PTOrNBorSE_Total_Mark As Decimal
    ''' <summary>
    ''' One row per assessment column of the grid, ordered by AssessmentId; the row order decides
    ''' the column order.
    ''' </summary>
    Dim dtAssessmentPer As DataTable
    ''' <summary>
    ''' The subjects that become the grid rows, in SlOrder and then SubjectName order.
    ''' </summary>
    Dim dtSubjectsPer As DataTable
    ''' <summary>
    ''' The student's option subjects. When one matches a grid subject, its SubjectName is shown
    ''' instead of the master name.
    ''' </summary>
    Dim dtStudentOptionDetailsPer As DataTable
    ''' <summary>
    ''' Grade table from getGradeT. Only its lowest MinPercentage row is used, to decide which grade
    ''' in the subject list forces the Total row grade.
    ''' </summary>
    Dim dtGrade As DataTable
    ''' <summary>
    ''' Lowest MinPercentage in dtGrade, or 0 when dtGrade is empty.
    ''' </summary>
    Dim minPer As Integer
    ''' <summary>
    ''' Set to 1 when PeriodicDetails or TermDetails found marks and filled the grid, and to 0 when
    ''' no mark rows came back.
    ''' </summary>
    Public VALID As Integer
    ''' <summary>
    ''' When it is exactly "Internal/Terminal", each subject's grade column shows SeperateGrade; any
    ''' other value shows TotalGrade.
    ''' </summary>
    Dim promotionMethod As String
    ''' <summary>
    ''' When True, a subject holding the lowest grade gives that grade to the Total row instead of
    ''' the grade worked out from the grand percentage.
    ''' </summary>
    Dim subjectWisePromotionMethod As Boolean
    ''' <summary>
    ''' Built as a comma list of the grade shown for each subject, then overwritten with "True" or
    ''' "False" and read as a Boolean.
    ''' </summary>
    Dim subjectGrade As String
    ''' <summary>
    ''' The query returns one row per assessment mark per subject, and the subject-level totals and
    ''' grades repeat on each of that subject's rows. Grade joins are LEFT joins, so a missing grade
    ''' id gives a null grade name instead of dropping the row. Null Mark and TotalMark values come
    ''' back as empty text.
    ''' </summary>
    Private Sub PeriodicDetails()
        StrQry = ""
        StrQry = "SELECT USAPeriodicAssessmentFinalMark.AdmissionNo, USAPeriodicAssessmentFinal.CourseSubjectId, " & _
                  " USAPeriodicAssessmentFinal.PeriodicAssessmentId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, " & _
                  " USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentName & '(' & USAPeriodicAssessmentFinalMarkDet.MaxMark & ')' AS Assessment, " & _
                  " IIF( ISNULL(USAPeriodicAssessmentFinalMarkDet.Mark),""""," & _
                  "cstr(USAPeriodicAssessmentFinalMarkDet.Mark)) AS Mark, USAPeriodicAssessmentFinalMarkDet.MarkInPer, " & _
                  "IIF(ISNULL(USAPeriodicAssessmentFinalMark.TotalMark),"""",CSTR(USAPeriodicAssessmentFinalMark.TotalMark)) AS TotalMark, " & _
                  " USAPeriodicAssessmentFinalMark.TotalMarkInPer, USAPeriodicAssessmentFinalMark.TotalMaxMark, USAPeriodicAssessmentFinalMark.PTMark, " & _
                  " USAPeriodicAssessmentFinalMark.PTMarkInPer, USAPeriodicAssessmentFinalMark.PTMaxMark, USAPeriodicAssessmentFinalMark.InternalMark, " & _
                  " USAPeriodicAssessmentFinalMark.InternalMarkInPer, USAPeriodicAssessmentFinalMark.InternalMaxMark, USAGradeMaster.GradeName AS PTGrade, " & _
                  " USAGradeMaster_1.GradeName AS Internal_Grade, USAGradeMaster_2.GradeName AS PT_Internal_Grade, USAGradeMaster_3.GradeName AS SeperateGrade, USAGradeMaster_4.GradeName AS Grade, " & _
                  " USAGradeMaster_5.GradeName as TotalGrade" & _
                  " FROM ((USASubjectMaster INNER JOIN ((USACourseSubject  INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) " & _
                  " INNER JOIN ((((USAPeriodicAssessmentFinalMark  LEFT JOIN USAGradeMaster ON USAPeriodicAssessmentFinalMark.PTGradeId = USAGradeMaster.GradeId) " & _
                  " LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAPeriodicAssessmentFinalMark.InternalGradeId = USAGradeMaster_1.GradeId) " & _
                  " LEFT JOIN USAGradeMaster AS USAGradeMaster_2 ON USAPeriodicAssessmentFinalMark.PTInternalGradeId = USAGradeMaster_2.GradeId) " & _
                  " LEFT JOIN USAGradeMaster AS USAGradeMaster_3 ON USAPeriodicAssessmentFinalMark.SeparateGradeId = USAGradeMaster_3.GradeId) " & _
                  " ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) " & _
                  " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (USAAssessmentMaster " & _
                  " INNER JOIN (USAPeriodicAssessmentFinalMarkDet LEFT JOIN USAGradeMaster AS USAGradeMaster_4 " & _
                  " ON USAPeriodicAssessmentFinalMarkDet.GradeId = USAGradeMaster_4.GradeId) " & _
                  " ON USAAssessmentMaster.AssessmentId = USAPeriodicAssessmentFinalMarkDet.AssessmentId) " & _
                  " ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) " & _
                  " LEFT JOIN USAGradeMaster AS USAGradeMaster_5 ON USAPeriodicAssessmentFinalMark.TotalGradeId = USAGradeMaster_5.GradeId" & _
                  " WHERE (((USAPeriodicAssessmentFinalMark.AdmissionNo) In (" & AdmnNo & ")) And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & Ass_PeriodicID & ")  AND ((USAPeriodicAssessmentFinal.TermId)=" & TermId & "))" & _
                  " ORDER BY USASubjectMaster.SubjectId, USAAssessmentMaster.AssessmentId"
        dtStudentMarkDetails = getDataTable(StrQry, conSchool)
        ' The helpers run only after marks exist. FillGridPeriodic reads dtAssessmentPer and
        ' dtSubjectsPer, so getPeriodicalAssessments and getSubjects must run before it.
        If dtStudentMarkDetails.Rows.Count > 0 Then
            getPeriodicalAssessments()
            getSubjects()
            FillGridPeriodic()
            VALID = 1
        Else
            uMsgE("Mark Entry not generated")
            VALID = 0
        End If
    End Sub
    ''' <summary>
    ''' Resets the running total first so that a repeated call does not add to an earlier sum. For
    ''' example, ConvertScore values 20, 20 and 10 give 50, shown as the header Total(50).
    ''' </summary>
    Private Sub getPeriodicalAssessments()
        PTOrNBorSE_Total_Mark = 0
        StrQry = "SELECT DISTINCT USACoursePeriodicAssessment.PeriodicAssessmentId, USACoursePeriodicAssessment.AssessmentId, " & _
                " USAAssessmentMaster.AssessmentShort & ' (' & USACoursePeriodicAssessmentDet.ConvertScore & ')' AS Assessment, " & _
                " USAAssessmentMaster.AssessmentShort,USACoursePeriodicAssessmentDet.ConvertScore " & _
                " FROM (USAAssessmentMaster" & _
                " INNER JOIN USACoursePeriodicAssessment ON USAAssessmentMaster.AssessmentId = USACoursePeriodicAssessment.AssessmentId) " & _
                " INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId " & _
                " WHERE (((USACoursePeriodicAssessment.PeriodicAssessmentId)=" & Ass_PeriodicID & ") AND ((USACoursePeriodicAssessment.CourseId)=" & CourseId & ") AND ((USACoursePeriodicAssessment.TermId)=" & TermId & "))" & _
                " ORDER BY USACoursePeriodicAssessment.AssessmentId;"
        dtAssessmentPer = getDataTable(StrQry)
        strAssessmentId = ""
        For iRow As Integer = 0 To dtAssessmentPer.Rows.Count - 1
            PTOrNBorSE_Total_Mark += dtAssessmentPer.Rows(iRow)("ConvertScore")
            ' The first id is stored without a leading comma and later ids are appended with one,
            ' so the list never starts or ends with a comma.
            If strAssessmentId = "" Then
                strAssessmentId = dtAssessmentPer.Rows(iRow)("AssessmentId")
            Else
                strAssessmentId += ("," & dtAssessmentPer.Rows(iRow)("AssessmentId"))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Selects the subjects of part gcnstPart1Id of the course that have at least one assessment
    ''' from this periodic set, term and course. DISTINCT and GROUP BY keep one row per course
    ''' subject even when several of its assessments match.
    ''' </summary>
    Private Sub getSubjects()
        StrQry = " SELECT DISTINCT USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder,USASubjectMaster.SubjectId " & _
            " FROM USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
            " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
            " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
            " WHERE USACoursePart.CourseId = " & CourseId & " And USACoursePart.PartId = " & gcnstPart1Id & " And USACourseSubjectAssessment.AssessmentId IN( " & _
            " (SELECT DISTINCT AssessmentId FROM USACoursePeriodicAssessment " & _
            " WHERE PeriodicAssessmentId =" & Ass_PeriodicID & " And CourseId = " & CourseId & " " & _
            " And TermId =" & TermId & ") )" & _
            " GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder,USASubjectMaster.SubjectId " & _
            " ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName"
        dtSubjectsPer = getDataTable(StrQry, conSchool)
    End Sub
    ''' <summary>
    ''' Column layout: column 0 holds the subject, columns 1 to n hold the n assessments, and n+1,
    ''' n+2 and n+3 hold the total, the percentage and the grade. After each subject's inner loop,
    ''' numOfCol equals n, so the later numOfCol + k offsets land on those three columns.
    ''' </summary>
    Private Sub FillGridPeriodic()
        Dim iCol, numOfCol, rowIndex, totalMaxMark As Integer
        Dim GrandTotal, GrandTotalInPer As Decimal
        GrandTotal = 0
        GrandTotalInPer = 0
        Dim totalGrade As String
        Dim rowsubject, rowStudentMarkDetails, rowsMarkTotal As DataRow()
        Dim bStudHaveResult As Boolean = False
        Me.dgvRemarksMarkDetails.RowHeadersVisible = False
        With Me.dgvRemarksMarkDetails
            ' One width is added per header, in the same order as HeaderList, so the two arrays
            ' passed below line up column by column.
            ColumnWidth.Clear()
            ColumnWidth.Add(30)
            For i = 0 To dtAssessmentPer.Rows.Count - 1
                ColumnWidth.Add(12)
            Next
            ColumnWidth.Add(18)
            ColumnWidth.Add(10)
            ColumnWidth.Add(10)
            HeaderList.Clear()
            dgvRemarksMarkDetails.ColumnHeadersHeight = 25
            HeaderList.Add("Subject")
            For iAss As Integer = 0 To dtAssessmentPer.Rows.Count - 1
                HeaderList.Add(" " & dtAssessmentPer.Rows(iAss)("Assessment") & "")
            Next
            HeaderList.Add("Total(" & PTOrNBorSE_Total_Mark & ")")
            HeaderList.Add("%")
            HeaderList.Add("Grade")
            Dim ArrHeader() As String = HeaderList.ToArray
            Dim ArrColumnWidth As Double() = ColumnWidth.ToArray
            uDgdfillHeader(Me.dgvRemarksMarkDetails, ArrHeader)
            uDgdSetColumnWidthAuto(Me.dgvRemarksMarkDetails, ArrColumnWidth)
            .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' iCol is the header count, so iCol - iCol below is simply column 0, the subject
            ' column.
            iCol = HeaderList.Count
            For iColUnsort As Integer = 0 To iCol - 1
                udgdColumnNotSortable(Me.dgvRemarksMarkDetails, {iColUnsort})
            Next
            ' Must run before the subject loop, because each row's display name is looked up in
            ' dtStudentOptionDetailsPer.
            Call getStudOptionSubjectPer()

            subjectGrade = ""

            For iSub As Integer = 0 To dtSubjectsPer.Rows.Count - 1
                Call dgvRemarksMarkDetails.Rows.Add()
                ' A matching option row supplies the subject name the student sees; otherwise the
                ' master SubjectName is used.
                rowsubject = dtStudentOptionDetailsPer.Select("CourseSubjectId=" & dtSubjectsPer.Rows(iSub)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo)
                If rowsubject.Length > 0 Then
                    .Rows(iSub).Cells(iCol - iCol).Value = rowsubject(0)("SubjectName")
                    numOfCol = 0
                Else
                    numOfCol = 0
                    .Rows(iSub).Cells(iCol - iCol).Value = dtSubjectsPer.Rows(iSub)("SubjectName")
                End If
                ' iAss starts at 1 so that it is both the grid column and, minus one, the
                ' dtAssessmentPer row. For example, iAss 2 fills column 2 from assessment row 1.
                For iAss As Integer = 1 To dtAssessmentPer.Rows.Count
                    ' Matches on student, periodic assessment, subject and assessment; only the
                    ' first matching row is read.
                    rowStudentMarkDetails = dtStudentMarkDetails.Select("AdmissionNo=" & AdmnNo & " 
                                            And PeriodicAssessmentId=" & Ass_PeriodicID & " And SubjectId=" & dtSubjectsPer.Rows(iSub)("SubjectId") & " And AssessmentId=" & dtAssessmentPer.Rows(iAss - 1)("AssessmentId"))
                    If rowStudentMarkDetails.Length > 0 Then
                        ' bStudHaveResult is declared before the subject loop and is not reset
                        ' inside it. Once any mark is found, the total columns are filled for this
                        ' subject and every later subject that has rows.
                        bStudHaveResult = True
                        .Rows(iSub).Cells(iCol - iCol + iAss).Value = IIf(IsDBNull(rowStudentMarkDetails(0)("Mark")), "", rowStudentMarkDetails(0)("Mark"))
                    Else
                        .Rows(iSub).Cells(iCol - iCol + iAss).Value = ""
                    End If
                    .Rows(iSub).Cells(iCol - iCol + iAss).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    numOfCol = numOfCol + 1
                Next
                If bStudHaveResult Then
                    rowsMarkTotal = dtStudentMarkDetails.Select("AdmissionNo=" & AdmnNo & " 
                                            And PeriodicAssessmentId=" & Ass_PeriodicID & " And SubjectId=" & dtSubjectsPer.Rows(iSub)("SubjectId"))
                    If rowsMarkTotal.Length > 0 Then
                        ' With 3 assessments, numOfCol is 3, so the total, percentage and grade go
                        ' into cells 4, 5 and 6.
                        .Rows(iSub).Cells(numOfCol + 1).Value = IIf(IsDBNull(rowsMarkTotal(0)("TotalMark")), "", rowsMarkTotal(0)("TotalMark"))
                        .Rows(iSub).Cells(numOfCol + 2).Value = IIf(IsDBNull(rowsMarkTotal(0)("TotalMarkInPer")), "", ourRound(rowsMarkTotal(0)("TotalMarkInPer")))
                        If promotionMethod = "Internal/Terminal" Then
                            .Rows(iSub).Cells(numOfCol + 3).Value = IIf(IsDBNull(rowsMarkTotal(0)("SeperateGrade")), "", rowsMarkTotal(0)("SeperateGrade"))
                        Else
                            .Rows(iSub).Cells(numOfCol + 3).Value = IIf(IsDBNull(rowsMarkTotal(0)("TotalGrade")), "", rowsMarkTotal(0)("TotalGrade"))
                        End If

                        ' An empty grade cell appends nothing, and a comma is added only once the
                        ' list is non-empty. For example, grades A then B build "A,B,".
                        subjectGrade += .Rows(iSub).Cells(numOfCol + 3).Value
                        If subjectGrade <> "" Then
                            subjectGrade += ","
                        End If

                        ' Only non-empty totals are summed. TotalMark arrives as text from the
                        ' query and is converted when it is added to the Decimal.
                        If IsDBNull(rowsMarkTotal(0)("TotalMark")) = False AndAlso rowsMarkTotal(0)("TotalMark").ToString() <> "" Then
                            GrandTotal = GrandTotal + rowsMarkTotal(0)("TotalMark")
                        End If
                        .Rows(iSub).Cells(numOfCol + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(iSub).Cells(numOfCol + 2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(iSub).Cells(numOfCol + 3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End If
                Else
                    .Rows(iSub).Cells(numOfCol + 1).Value = ""
                    .Rows(iSub).Cells(numOfCol + 2).Value = ""
                    .Rows(iSub).Cells(numOfCol + 3).Value = ""
                End If
            Next
            ' One grid row was added per subject, so the Total row's index equals the subject
            ' count.
            rowIndex = dtSubjectsPer.Rows.Count
            Call dgvRemarksMarkDetails.Rows.Add()
            ' numOfCol - numOfCol is 0, the subject column.
            .Rows(rowIndex).Cells(numOfCol - numOfCol).Value = "Total"
            .Rows(rowIndex).Cells(numOfCol - numOfCol).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
            .Rows(rowIndex).Cells(numOfCol + 1).Value = GrandTotal
            .Rows(rowIndex).Cells(numOfCol + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Rows(rowIndex).Cells(numOfCol + 1).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
            ' Each subject counts for the full periodic total. For example, with a total of 50 and
            ' 6 subjects this is 300, and a GrandTotal of 240 gives 80%. If there are no subjects
            ' or the ConvertScore values sum to 0, this is 0 and the percentage stays at 0.
            totalMaxMark = PTOrNBorSE_Total_Mark * dtSubjectsPer.Rows.Count
            If totalMaxMark <> 0 Then GrandTotalInPer = (GrandTotal / totalMaxMark) * 100
            .Rows(rowIndex).Cells(numOfCol + 2).Value = ourRound(GrandTotalInPer)
            .Rows(rowIndex).Cells(numOfCol + 2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Rows(rowIndex).Cells(numOfCol + 2).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
            dtGrade = getGradeT()
            If dtGrade.Rows.Count > 0 Then
                ' Compute returns the smallest MinPercentage across every grade row. An empty
                ' table leaves minPer at 0 instead of calling Compute.
                minPer = dtGrade.Compute("MIN(MinPercentage)", "")
            Else
                minPer = 0
            End If

            Dim rowsGrade As DataRow()
            ' Selects the grade band or bands starting at that lowest percentage; only the first
            ' row is used below.
            rowsGrade = dtGrade.Select("MinPercentage=" & minPer)

            ' With a lowest grade of F, the list "A,F," becomes ",A,F,", which contains ",F,". The
            ' result is "True", so under the subject-wise method the Total row shows F whatever
            ' the percentage is.
            If rowsGrade.Length > 0 And subjectGrade <> "" Then
                ' The comma list is replaced by the text "True" or "False". That text is then
                ' tested as a Boolean below, so this step must stay before the check. Whole
                ' comma-separated entries are matched, so a grade name inside another does not.
                subjectGrade = ("," & subjectGrade).Contains("," & rowsGrade(0)("gradename") & ",")
                If subjectWisePromotionMethod Then

                    ' The "True" or "False" text from the line above converts to a Boolean here.
                    If subjectGrade Then
                        totalGrade = rowsGrade(0)("gradename")
                    Else
                        totalGrade = getGradePer(GrandTotalInPer)
                    End If
                Else
                    totalGrade = getGradePer(GrandTotalInPer)
                End If

            Else
                totalGrade = getGradePer(GrandTotalInPer)
            End If
            ' The grade cell of the Total row holds the lowest-grade override or the band of the
            ' grand percentage.
            .Rows(rowIndex).Cells(numOfCol + 3).Value = totalGrade
            .Rows(rowIndex).Cells(numOfCol + 3).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
            .Rows(rowIndex).Cells(numOfCol + 3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
    End Sub
    ''' <summary>
    ''' Rounds the percentage with ourRound and reloads dtGradeDetails for this course and term,
    ''' then returns the first band where MinPercentage &lt;= value &lt;= MaxPercentage. For
    ''' example, 80 with a band from 75 to 89 returns that band's GradeName.
    ''' </summary>
    Private Function getGradePer(percentage As Decimal) As String
        Dim DB_Per As Decimal = ourRound(percentage)
        Call getGradeTypePer()
        Dim rowsGradeName As DataRow()
        rowsGradeName = dtGradeDetails.Select("MinPercentage<=" & DB_Per & " AND MaxPercentage>=" & DB_Per)
        Return rowsGradeName(0)("GradeName")
    End Function
    ''' <summary>
    ''' Takes GradeTypeId from the first course-part row for part gcnstPart1Id and this term, then
    ''' loads every grade band of that type. dtGradeDetails is replaced only when such a row exists;
    ''' otherwise it keeps its earlier contents.
    ''' </summary>
    Private Sub getGradeTypePer()
        StrQry = "SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId " & _
                  " FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" & _
                  " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & _
                  " WHERE USACoursePart.CourseId=" & CourseId & " AND USACoursePart.PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId=" & TermId
        dtGradeType = getDataTable(StrQry, conSchool)
        If dtGradeType.Rows.Count > 0 Then
            StrQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId" & _
                      " FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType.Rows(0)("GradeTypeId")
            dtGradeDetails = getDataTable(StrQry, conSchool)
        End If
    End Sub
    ''' <summary>
    ''' Loads the option subjects chosen by the students in AdmnNo within this course, with both
    ''' master and short subject names.
    ''' </summary>
    Private Sub getStudOptionSubjectPer()
        StrQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId" & _
                  " FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) " & _
                  " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId " & _
                  " WHERE  USACoursePart.CourseId= " & CourseId & " AND USAStudentOptions.AdmissionNo IN (" & AdmnNo & ")"
        dtStudentOptionDetailsPer = getDataTable(StrQry, conSchool)
    End Sub

    ''' <summary>
    ''' Term-level counterpart of PeriodicDetails: one row per assessment mark per subject and
    ''' student, with the internal, terminal, term and promotion marks and grades repeated on each
    ''' row. Null marks come back as empty text, and the rows are ordered by student, subject and
    ''' assessment.
    ''' </summary>
    Private Sub TermDetails()
        StrQry = "SELECT USACourseFinalOverAll.AdmissionNo, Students.Name, USAAssessmentMaster.AssessmentId, " & _
                    " USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentType, USACourseSubject.CourseSubjectId, " & _
                    " USACourseSubject.SubjectId, IIF(ISNULL(USACourseFinalAssessment.Mark),"""",cstr(USACourseFinalAssessment.Mark)) AS Mark, USACourseFinalAssessment.MaxMark, " & _
                    " IIF(ISNULL(USACourseFinalTerm.InternalMark),"""",CSTR(USACourseFinalTerm.InternalMark)) AS InternalMark, USACourseFinalTerm.InternalMaxMark, USACourseFinalTerm.InternalMarkInPer, " & _
                   " IIF(ISNULL( USACourseFinalTerm.TerminalMark),"""",CSTR(USACourseFinalTerm.TerminalMark)) AS TerminalMark, USACourseFinalTerm.TerminalMaxMark, USACourseFinalTerm.TerminalMarkInPer, " & _
                    " IIF(ISNULL(USACourseFinalTerm.TermMark),"""",CSTR(USACourseFinalTerm.TermMark)) AS TermMark, USACourseFinalTerm.TermMaxMark, USACourseFinalTerm.TermMarkInPer, USACourseFinalAssessment.Attendance, " & _
                    " USAGradeMaster.GradeName AS InternalGrade, USAGradeMaster_1.GradeName AS TerminalGrade, USAGradeMaster_2.GradeName AS TermGrade, " & _
                    " USAGradeMaster_3.GradeName AS PromotionGrade, USACourseSubjectAssessment.ConsiderPromotion,PromotionGradeId,TermGradeId" & _
                    " FROM (USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                    " INNER JOIN (((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) " & _
                    " INNER JOIN ((((USACourseFinalTerm LEFT JOIN USAGradeMaster ON USACourseFinalTerm.InternalGradeId = USAGradeMaster.GradeId) " & _
                    " LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USACourseFinalTerm.TerminalGradeId = USAGradeMaster_1.GradeId) " & _
                    " LEFT JOIN USAGradeMaster AS USAGradeMaster_2 ON USACourseFinalTerm.TermGradeId = USAGradeMaster_2.GradeId) " & _
                    " LEFT JOIN USAGradeMaster AS USAGradeMaster_3 ON USACourseFinalTerm.PromotionGradeId = USAGradeMaster_3.GradeId) ON USACourseFinalOverAll.FinalId " & _
                    " = USACourseFinalTerm.FinalId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseFinalAssessment ON USAAssessmentMaster.AssessmentId = " & _
                    " USACourseFinalAssessment.AssessmentId) ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = " & _
                    " USACourseFinalOverAll.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USACourseSubjectAssessment " & _
                    " ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USAAssessmentMaster.AssessmentId = " & _
                    " USACourseSubjectAssessment.AssessmentId)" & _
                    " WHERE (((USACourseFinalOverAll.AdmissionNo) In (" & AdmnNo & ")) AND ((USACoursePart.CourseId)=" & CourseId & ") AND ((USACourseFinalTerm.TermId)=" & TermId & ") " & _
                    " AND ((Students.DivisionId)=" & DivisionId & "))" & _
                    " ORDER BY USACourseFinalOverAll.AdmissionNo, USACourseSubject.SubjectId, USAAssessmentMaster.AssessmentId;"
        dtStudentMarkDetails = getDataTable(StrQry, conSchool)
        ' As in PeriodicDetails, the term helpers and FillGridTerm run only after mark rows exist,
        ' and they run in this order.
        If dtStudentMarkDetails.Rows.Count > 0 Then
            getSubjectsTerm()
            getInternalTerminalAssessments()
            getStudOptionSubjectTerm()
            getSubjectsAndAssessmentsTerm()
            FillGridTerm()
            VALID = 1
        Else
            uMsgE("Mark Entry not generated")
            VALID = 0
        End If
    End Sub

End Class
