Imports System.Data.SqlClient

Partial Public Class frmRemarksEntryMarkDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid that shows one row per subject with its mark, converted mark, percentage and grade.
    ''' After those come a total row and, when there are any, an additional-subject block.
    ''' FillGridAss writes every cell by row and column index.
    ''' </summary>
    Friend WithEvents dgvRemarksMarkDetails As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Relative widths for the five grid columns in header order. They are rebuilt on each
    ''' FillGridAss call and passed to uDgdSetColumnWidthAuto as an array.
    ''' </summary>
    Private ColumnWidth As New List(Of Double)
    ''' <summary>
    ''' Header captions for the five columns. Their Count is stored in TotalColCount, so adding a
    ''' caption here changes the column count used throughout the fill.
    ''' </summary>
    Private HeaderList As New List(Of String)

    ''' <summary>
    ''' Course, term and admission number are placed unquoted into SQL text and into DataTable
    ''' filter strings, so they must hold values that read as plain numbers there.
    ''' </summary>
    Private CourseId As String
    Private TermId As String
    Private AdmnNo As String
    ''' <summary>
    ''' Always placed inside IN (...) in the queries, so it may carry one trial id or a
    ''' comma-separated list of them.
    ''' </summary>
    Private Ass_PeriodicID As String
    ''' <summary>
    ''' Shared buffer for SQL text. Each query method overwrites it before calling getDataTable, so
    ''' its value only means something inside the method that just set it.
    ''' </summary>
    Private StrQry As String

    ''' <summary>
    ''' Per-subject mark rows for the student. FillGridAss filters them by CourseSubjectId and reads
    ''' Attendance, Mark, MaxMark, GradeName and ConsiderPromotion, so this table must already be
    ''' filled when FillGridAss runs.
    ''' </summary>
    Dim dtStudentMarkDetails As DataTable
    ''' <summary>
    ''' Subjects with ConsiderPromotion 'Y' and 'N' for the selected course, part, term and trials.
    ''' getSubjectsAss fills both, and FillGridAss builds the main block from the first and the
    ''' additional-subject block from the second.
    ''' </summary>
    Dim dtPromotedSubjectAss As DataTable
    Dim dtNotPromotedSubjectAss As DataTable
    ''' <summary>
    ''' One row per promoted subject and trial, carrying the trial name and id next to the subject
    ''' columns.
    ''' </summary>
    Dim dtPromotedSubjectAssessment As DataTable
    Dim dtStudentOptionDetailsAss As DataTable
    ''' <summary>
    ''' Grade lookup state: dtGradeType yields the course part's GradeTypeId and dtGradeDetails
    ''' holds the percentage bands for that type. Both are reloaded on every getGradeAss call.
    ''' </summary>
    Dim dtGradeType As DataTable
    Dim dtGradeDetails As DataTable

    ''' <summary>
    ''' Loads the subject lists that FillGridAss iterates, so it must run before FillGridAss and
    ''' after CourseId, TermId and Ass_PeriodicID are set. The first two queries differ only in the
    ''' ConsiderPromotion filter, and both order by SlOrder then SubjectName, which fixes the grid's
    ''' row order.
    ''' </summary>
    Private Sub getSubjectsAss()
        StrQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USACourseSubject.SlOrder   FROM (USASubjectMaster INNER JOIN ((USACoursePart  INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster  INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON  USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId =  USACourseSubject.SubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =  USACourseSubjectTrial.CourseSubjectAssessmentId WHERE USACoursePart.CourseId=" & CourseId & " AND USACoursePart.PartId= " & gcnstPart1Id & " And TrialId in(" & Ass_PeriodicID & ") And TermId=" & TermId & " and ConsiderPromotion='Y'  GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "

        dtPromotedSubjectAss = getDataTable(StrQry, conSchool, Nothing)

        StrQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USACourseSubject.SlOrder   FROM (USASubjectMaster INNER JOIN ((USACoursePart  INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster  INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON  USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId =  USACourseSubject.SubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =  USACourseSubjectTrial.CourseSubjectAssessmentId WHERE USACoursePart.CourseId=" & CourseId & " AND USACoursePart.PartId= " & gcnstPart1Id & " And TrialId in(" & Ass_PeriodicID & ") And TermId=" & TermId & " and ConsiderPromotion='N'  GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
        dtNotPromotedSubjectAss = getDataTable(StrQry, conSchool, Nothing)

        ' Uses the same joins plus USATrialMaster and also groups by trial, so a subject assessed
        ' in two of the listed trials appears here twice, once per TrialName.
        StrQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, 
                  USASubjectMaster.ShortName, USACourseSubject.SlOrder, USATrialMaster.TrialName, USATrialMaster.TrialId
                  FROM USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster 
                  INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) 
                  ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                  INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                  ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                  WHERE (((USACoursePart.CourseId)=" & CourseId & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ")  
                  AND ((USACourseSubjectTrial.[TrialId]) In (" & Ass_PeriodicID & ")) AND ((USACourseSubjectTrial.[TermId])=" & TermId & ")) AND ConsiderPromotion='Y'
                  GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, 
                  USACourseSubject.SlOrder, USATrialMaster.TrialName, USATrialMaster.TrialId
                  ORDER BY USACourseSubject.SlOrder, USASubjectMaster.SubjectName;"
        dtPromotedSubjectAssessment = getDataTable(StrQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Builds the whole grid: headers, one row per promoted subject, a bold total row over those
    ''' subjects, then a red heading and rows for subjects not counted toward promotion. It needs
    ''' getSubjectsAss and dtStudentMarkDetails ready beforehand, and loads the student's option
    ''' subjects itself.
    ''' </summary>
    Private Sub FillGridAss()
        Dim ConversionMark As Integer = 0
        Dim TotalColCount As Integer = 0
        Dim TotalMaxMark As Double = 0
        Dim SubPercent As Double = 0
        Dim RowCount As Integer = 0
        Dim Percentage As Decimal = 0
        Dim TotalPercentages As Integer = 0
        Dim Grade As String = ""

        ' Absent_Rep_Char fills all four value cells of an absent subject. ConversionMark is the
        ' scale every mark is converted to, and its parameter must parse as an integer for CInt to
        ' succeed.
        Dim Absent_Rep_Char As String = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        ConversionMark = CInt(getParams("UASASSESSMENTCONVERTIONMARK", conReg, Nothing))
        dgvRemarksMarkDetails.RowHeadersVisible = False

        With dgvRemarksMarkDetails
            ' Clearing both lists first stops repeated calls from appending a second set of widths
            ' and captions.
            ColumnWidth.Clear()
            ColumnWidth.Add(35)
            ColumnWidth.Add(15)
            ColumnWidth.Add(15)
            ColumnWidth.Add(10)
            ColumnWidth.Add(10)

            HeaderList.Clear()
            dgvRemarksMarkDetails.ColumnHeadersHeight = 35
            HeaderList.Add("Subject")
            HeaderList.Add("Mark")
            ' The converted column caption shows the scale, for example "Mark(50)" when the
            ' parameter is 50.
            HeaderList.Add("Mark(" & ConversionMark & ")")
            HeaderList.Add("%")
            HeaderList.Add("Grade")

            Dim fillColumnHeader As String() = HeaderList.ToArray()
            Dim fillColumnWidth As Double() = ColumnWidth.ToArray()

            uDgdfillHeader(dgvRemarksMarkDetails, fillColumnHeader)
            uDgdSetColumnWidthAuto(dgvRemarksMarkDetails, fillColumnWidth)
            .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            TotalColCount = HeaderList.Count
            ' Each of the five columns is made unsortable, so clicking a header cannot reorder
            ' rows that the code below addresses by position.
            For ivCol = 0 To TotalColCount - 1
                udgdColumnNotSortable(dgvRemarksMarkDetails, ivCol)
            Next ivCol

            Dim drMarks As DataRow()
            Dim drOptionsCdts As DataRow()
            Dim drStudOptionSubjectRows As DataRow()

            ' Option subjects must be loaded before the loops. Each subject is looked up in
            ' dtStudentOptionDetailsAss so the student's chosen subject name is shown instead of
            ' the course subject name.
            getStudOptionSubjectAss()
            ' Grid row intRowLoop matches row intRowLoop of dtPromotedSubjectAss, which holds only
            ' if the grid has no rows when this loop starts. Throughout, Cells(TotalColCount -
            ' TotalColCount + n) is simply column n: 0 subject, 1 raw mark, 2 converted mark, 3
            ' percentage, 4 grade.
            For intRowLoop = 0 To dtPromotedSubjectAss.Rows.Count - 1
                .Rows.Add()
                ' Only mark rows flagged ConsiderPromotion='Y' count here, and when several match,
                ' the first is used.
                drMarks = dtStudentMarkDetails.Select(" CourseSubjectId=" & dtPromotedSubjectAss.Rows(intRowLoop)("CourseSubjectId") & " And ConsiderPromotion='Y'")
                If drMarks.Length > 0 Then
                    drStudOptionSubjectRows = dtStudentOptionDetailsAss.Select("CourseSubjectId=" & dtPromotedSubjectAss.Rows(intRowLoop)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo)
                    If drStudOptionSubjectRows.Length > 0 Then
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount).Value = drStudOptionSubjectRows(0)("SubjectName")
                    Else
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount).Value = dtPromotedSubjectAss.Rows(intRowLoop)("SubjectName")
                    End If
                    ' An absent subject shows Absent_Rep_Char in every value column and adds
                    ' nothing to TotalMaxMark. It still counts in the total's denominator below.
                    If drMarks(0)("Attendance") = "A" Then
                        TotalMaxMark += 0
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 1).Value = Absent_Rep_Char
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 2).Value = Absent_Rep_Char
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 3).Value = Absent_Rep_Char
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 4).Value = Absent_Rep_Char

                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 4).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Else
                        ' The raw column shows Mark/MaxMark, e.g. "18/25", or stays blank when
                        ' Mark is null.
                        If Not IsDBNull(drMarks(0)("Mark")) Then
                            .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 1).Value = drMarks(0)("Mark") & "/" & drMarks(0)("MaxMark")
                        Else
                            .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 1).Value = ""
                        End If

                        ' Converts the mark to the ConversionMark scale. With Mark 18, MaxMark 25
                        ' and ConversionMark 50, SubPercent is 18/25*50 = 36 and the percentage is
                        ' 36/50*100 = 72 before ourRound. A null Mark gives ToString "" and Val 0,
                        ' so its converted value is 0.
                        SubPercent = (Val(drMarks(0)("Mark").ToString()) / Val(drMarks(0)("MaxMark"))) * Val(ConversionMark)
                        ' FinalPercentage is computed from the unrounded SubPercent, before
                        ' twoDecimal is applied on the next line.
                        Dim FinalPercentage As Decimal = Convert.ToDecimal(ourRound(CDec((SubPercent / Val(ConversionMark)) * 100)))
                        SubPercent = Convert.ToDecimal(twoDecimal(SubPercent))
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 2).Value = SubPercent
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 3).Value = FinalPercentage
                        ' The grade comes straight from the mark row's GradeName, not from
                        ' getGradeAss. Only the total row uses the grade bands.
                        If Not IsDBNull(drMarks(0)("GradeName")) Then
                            .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 4).Value = drMarks(0)("GradeName")
                        Else
                            .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 4).Value = ""
                        End If

                        ' The value added to the running total is the twoDecimal result, so the
                        ' total sums the converted marks as they are displayed.
                        TotalMaxMark += SubPercent

                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 4).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End If
                Else
                    ' With no mark row, the subject name is still shown and all value cells are
                    ' blank. Nothing is added to TotalMaxMark, but the subject still counts in the
                    ' denominator.
                    drStudOptionSubjectRows = dtStudentOptionDetailsAss.Select("CourseSubjectId=" & dtPromotedSubjectAss.Rows(intRowLoop)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo)
                    If drStudOptionSubjectRows.Length > 0 Then
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount).Value = drStudOptionSubjectRows(0)("SubjectName")
                    Else
                        .Rows(intRowLoop).Cells(TotalColCount - TotalColCount).Value = dtPromotedSubjectAss.Rows(intRowLoop)("SubjectName")
                    End If

                    .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 1).Value = ""
                    .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 2).Value = ""
                    .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 3).Value = ""
                    .Rows(intRowLoop).Cells(TotalColCount - TotalColCount + 4).Value = ""
                End If
            Next

            ' The total row is added only when there are promoted subjects, and it lands at index
            ' RowCount, right after the subject rows.
            If dtPromotedSubjectAss.Rows.Count > 0 Then
                RowCount = dtPromotedSubjectAss.Rows.Count
                ' The denominator is the full scale for every promoted subject, absent or unmarked
                ' ones included. Four subjects at 50 give 200, and a TotalMaxMark of 150 then
                ' yields 150/200*100 = 75.
                TotalPercentages = (dtPromotedSubjectAss.Rows.Count * Val(ConversionMark))
                dgvRemarksMarkDetails.Rows.Add()
                ' TotalPercentages is zero only when ConversionMark is zero, and then the total
                ' row shows just its label.
                If TotalPercentages <> 0 Then
                    Percentage = (TotalMaxMark / TotalPercentages) * 100
                    Dim Final_Percentage As Decimal = Convert.ToDecimal(ourRound(Percentage))
                    ' TotalMaxMark is rounded for display only after Percentage is taken, so the
                    ' percentage uses the unrounded sum.
                    TotalMaxMark = Convert.ToDecimal(twoDecimal(TotalMaxMark))
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount).Value = "Total"
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 2).Value = TotalMaxMark
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 2).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 3).Value = Final_Percentage
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 3).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
                    ' The unrounded Percentage goes to getGradeAss, which rounds it with ourRound
                    ' before matching a band.
                    Grade = getGradeAss(Percentage)
                    If Not IsDBNull(Grade) Then
                        .Rows(RowCount).Cells(TotalColCount - TotalColCount + 4).Value = Grade
                        .Rows(RowCount).Cells(TotalColCount - TotalColCount + 4).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
                    End If
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 4).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Else
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount).Value = "Total"
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 2).Value = ""
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 3).Value = ""
                    .Rows(RowCount).Cells(TotalColCount - TotalColCount + 4).Value = ""
                End If
            End If
            ' Subjects with ConsiderPromotion='N' are listed after the total and never add to
            ' TotalMaxMark, so they do not change the total percentage.
            If dtNotPromotedSubjectAss.Rows.Count > 0 Then
                ' RowCount is read before the heading row is added, so it is the heading's index.
                RowCount = dgvRemarksMarkDetails.RowCount
                dgvRemarksMarkDetails.Rows.Add()
                .Rows(RowCount).Cells(TotalColCount - TotalColCount).Value = "Additional Subject"
                .Rows(RowCount).Cells(TotalColCount - TotalColCount + 1).Value = ""
                .Rows(RowCount).Cells(TotalColCount - TotalColCount + 2).Value = ""
                .Rows(RowCount).Cells(TotalColCount - TotalColCount + 3).Value = ""
                .Rows(RowCount).Cells(TotalColCount - TotalColCount + 4).Value = ""
                .Rows(RowCount).Cells(TotalColCount - TotalColCount).Style.ForeColor = Color.Red
                .Rows(RowCount).Cells(TotalColCount - TotalColCount).Style.Font = New Font(New FontFamily("Microsoft Sans Serif"), 10, FontStyle.Bold)

                ' Read again after the heading, so subject intRowLoop of this block is grid row
                ' RowCount + intRowLoop.
                RowCount = dgvRemarksMarkDetails.RowCount
                For intRowLoop = 0 To dtNotPromotedSubjectAss.Rows.Count - 1
                    dgvRemarksMarkDetails.Rows.Add()
                    ' Unlike the promoted loop, this filter does not check ConsiderPromotion, so
                    ' any mark row for the subject is taken.
                    drOptionsCdts = dtStudentMarkDetails.Select("CourseSubjectId=" & dtNotPromotedSubjectAss.Rows(intRowLoop)("CourseSubjectId"))
                    If drOptionsCdts.Length > 0 Then
                        drStudOptionSubjectRows = dtStudentOptionDetailsAss.Select("CourseSubjectId=" & dtNotPromotedSubjectAss.Rows(intRowLoop)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo)
                        If drStudOptionSubjectRows.Length > 0 Then
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount).Value = drStudOptionSubjectRows(0)("SubjectName")
                        Else
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount).Value = dtNotPromotedSubjectAss.Rows(intRowLoop)("SubjectName")
                        End If
                        If drOptionsCdts(0)("Attendance") = "A" Then
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 1).Value = Absent_Rep_Char
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 2).Value = Absent_Rep_Char
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 3).Value = Absent_Rep_Char
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 4).Value = Absent_Rep_Char

                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 4).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Else
                            If (Not IsDBNull(drOptionsCdts(0)("Mark"))) Then
                                .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 1).Value = drOptionsCdts(0)("Mark") & "/" & drOptionsCdts(0)("MaxMark")
                            Else
                                .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 1).Value = ""
                            End If
                            ' Same conversion as the promoted loop: Mark 9 of 20 on a scale of 50
                            ' gives 22.5 and 45 percent. The result is shown but not totalled.
                            SubPercent = (Val(drOptionsCdts(0)("Mark").ToString()) / Val(drOptionsCdts(0)("MaxMark"))) * Val(ConversionMark)
                            Dim FinalPercentage As Decimal = Convert.ToDecimal(ourRound(CDec((SubPercent / Val(ConversionMark)) * 100)))
                            SubPercent = Convert.ToDecimal(twoDecimal(SubPercent))
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 2).Value = SubPercent
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 3).Value = FinalPercentage
                            If Not IsDBNull(drOptionsCdts(0)("GradeName")) Then
                                .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 4).Value = drOptionsCdts(0)("GradeName")
                            Else
                                .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 4).Value = ""
                            End If

                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 1).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 2).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 4).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        End If
                    Else
                        drStudOptionSubjectRows = dtStudentOptionDetailsAss.Select("CourseSubjectId=" & dtNotPromotedSubjectAss.Rows(intRowLoop)("CourseSubjectId") & " AND AdmissionNo=" & AdmnNo)
                        If drStudOptionSubjectRows.Length > 0 Then
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount).Value = drStudOptionSubjectRows(0)("SubjectName")
                        Else
                            .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount).Value = dtNotPromotedSubjectAss.Rows(intRowLoop)("SubjectName")
                        End If
                        .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 1).Value = ""
                        .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 2).Value = ""
                        .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 3).Value = ""
                        .Rows(RowCount + intRowLoop).Cells(TotalColCount - TotalColCount + 4).Value = ""
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads the option subjects chosen by the student or students in AdmnNo for the course. AdmnNo
    ''' sits in an IN list here but is compared with '=' in FillGridAss's filters, so there it must
    ''' be a single value.
    ''' </summary>
    Private Sub getStudOptionSubjectAss()
        StrQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                  WHERE  USACoursePart.CourseId= " & CourseId & " AND USAStudentOptions.AdmissionNo IN (" & AdmnNo & ")"

        ' SubjectName, CourseSubjectId and AdmissionNo are the result columns that FillGridAss
        ' filters and reads.
        dtStudentOptionDetailsAss = getDataTable(StrQry, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Maps a percentage to a grade name. It rounds the value with ourRound, reloads the grade
    ''' bands, and returns GradeName of the first band where MinPercentage &lt;= value &lt;=
    ''' MaxPercentage; with bands 60-79 and 80-100, a rounded 75 selects 60-79. It relies on
    ''' getGradeTypeAss finding a grade type and on some band covering the value.
    ''' </summary>
    Private Function getGradeAss(percentage As Decimal) As String
        Dim percent As Decimal
        percent = Convert.ToDecimal(ourRound(percentage))
        getGradeTypeAss()

        Dim drGrades As DataRow()
        ' Bands are inclusive at both ends, so a value equal to a boundary matches a band that
        ' starts or ends there. If two bands match, the first returned row wins.
        drGrades = dtGradeDetails.Select("MinPercentage<=" & percent & " AND MaxPercentage>=" & percent)
        getGradeAss = drGrades(0)("GradeName")
    End Function

    ''' <summary>
    ''' Finds the grade type of the course part used for the selected term and trials, then loads
    ''' that type's percentage bands. Only the first row's GradeTypeId is used, so other types among
    ''' the matching rows are ignored. When no row matches, dtGradeDetails keeps whatever it held
    ''' before.
    ''' </summary>
    Private Sub getGradeTypeAss()
        StrQry = "SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId
                  FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                  WHERE USACoursePart.CourseId=" & CourseId & " AND USACourseSubjectTrial.TrialId in(" & Ass_PeriodicID & ") AND USACoursePart.PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId=" & TermId
        dtGradeType = getDataTable(StrQry, conSchool, Nothing)
        If dtGradeType.Rows.Count > 0 Then
            StrQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType.Rows(0)("GradeTypeId")
            dtGradeDetails = getDataTable(StrQry, conSchool, Nothing)
        End If
    End Sub
End Class
