' Builds one student's periodical-assessment mark table on an Excel worksheet and writes the
' promoted subjects' percentages to a second sheet used for graphing. The function writes a title
' row and a header row whose columns follow the rows of dtAssessment. It then writes one row per
' subject flagged ConsiderPromotion 'Y', and after a separator and banner, one row per subject
' flagged 'N'. Finally it borders the block. Along the way it reads and advances the form-level
' xGraphRow and xGraphCol, appends a dtGraph row per promoted subject, and moves the progress bar
' from 30 to 50 percent.
Imports Microsoft.Office.Interop

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the last worksheet row used by the table. xRow is where the title goes, and xEndRow
    ''' is a column letter that closes the title and the Additional Subjects banner. admNo filters
    ''' the mark and option tables, and studName only feeds the progress label.
    ''' </summary>
    Private Function PTAndNBOrSE_Mark_Table(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal xEndRow As String, ByVal admNo As String, ByVal shXL2 As Excel.Worksheet, ByVal studName As String) As Integer

        ' rgbColor is a form-level "R,G,B" string that setCellValues reads at the moment of each
        ' call, so every reassignment must come before the call it is meant to colour.
        rgbColor = "204,192,218"

        ' The title row shows the selected periodical assessment's text across column C to the
        ' xEndRow column.
        Call setCellValues(shXl, "C" & xRow, xEndRow & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)

        xRow += 1
        ' The header row is made taller so the two-line assessment captions (short name, a line
        ' break, then the converted score in brackets) fit, with WrapText set on each of those
        ' cells below.
        shXl.Rows(xRow).RowHeight = 36.75

        rgbColor = "231,227,241"

        ' Columns C to F hold the subject name, both in the header and on every subject row.
        Call setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)

        Dim xCol1, xCol2, ex, ey, counter1 As Integer
        Dim maxMark() As DataRow
        Dim drM() As DataRow

        ' Column 7 is G. xCol1 stays fixed as the first mark column of every subject row, while
        ' xCol2 walks right across the header and ends one past the last assessment column.
        xCol1 = 7
        xCol2 = 7

        ' The bar reaches 30 here, rises by 2 per promoted subject and is set to 50 once the table
        ' is bordered.
        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " & studName

        '-----------------Print assessment details------------------------------------

        ex = xRow

        If dtAssessment.Rows.Count > 0 Then
            rgbColor = "231,227,241"
            For i As Integer = 0 To dtAssessment.Rows.Count - 1

                Call setCellValues(shXl, getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow, False, True, 10, True, dtAssessment.Rows(i).Item("AssessmentShort") & vbNewLine & "(" & dtAssessment.Rows(i).Item("ConvertScore") & ")", True, rgbColor)
                shXl.Range(getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow).WrapText = True

                xCol2 = xCol2 + 1

                ' Percent and grade columns are added only after the first assessment, so later
                ' assessments sit side by side.
                If i = 0 Then

                    Call setCellValues(shXl, getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow, True, True, 10, True, " %", True, rgbColor)
                    xCol2 = xCol2 + 1

                    Call setCellValues(shXl, getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow, False, True, 10, True, "Grade", True, rgbColor)
                    xCol2 = xCol2 + 1

                End If

                ' Each assessment's short name is also written along row xGraphRow of the graph
                ' sheet, starting at whatever column xGraphCol holds on entry, which is left
                ' advanced by the number of assessments.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(i).Item("AssessmentShort")
                xGraphCol += 1

            Next

        End If

        '----------------Print total----------------------------------

        counter1 = xCol2
        ' counter1 keeps the column right after the assessments for the Total, followed by xCol2,
        ' c3 and c4 for percent, grade and a two-column overall grade. With three assessments that
        ' is Total in L (12), % in M (13), Grade in N (14) and Over All Grade merged over O and P
        ' (15, 16). With no assessments the Total falls back to G.
        xCol2 = xCol2 + 1
        Dim c3 As Integer = xCol2 + 1
        Dim c4 As Integer = xCol2 + 2

        ' PTandNBorSE_Total_Mark is a form-level value shown in the Total caption, and the header
        ' colour set above is still in effect.
        Call setCellValues(shXl, getExcelColumnChar(counter1) & xRow, getExcelColumnChar(counter1) & xRow, False, True, 10, True, "Total (" & PTandNBorSE_Total_Mark & ")", True, rgbColor)
        Call setCellValues(shXl, getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow, False, True, 10, True, "%", True, rgbColor)
        Call setCellValues(shXl, getExcelColumnChar(c3) & xRow, getExcelColumnChar(c3) & xRow, False, True, 10, True, "Grade", True, rgbColor)
        ' The overall grade spans c4 and c4 + 1, which is why the border width at the end is taken
        ' from c4 + 1.
        Call setCellValues(shXl, getExcelColumnChar(c4) & xRow, getExcelColumnChar(c4 + 1) & xRow, True, True, 10, True, "Over All Grade", True, rgbColor)


        Dim drSub() As DataRow
        Dim drOption() As DataRow
        ' Promoted subjects are printed first, each with a matching row on the graph sheet and in
        ' dtGraph.
        drSub = dtSubjects.Select("ConsiderPromotion='Y'")

        '-------------Print considered subject--------------------------------------
        If drSub.Length > 0 Then
            For i As Integer = 0 To drSub.Length - 1
                rgbColor = "204,192,218"
                Dim subFound As Boolean = False

                ' When dtStudentOptionDetails has a row for this course subject and student, that
                ' row's SubjectName and ShortName are printed instead of the subject's own.
                ' dtGraphValues is then matched by CourseSubjectId and SubjectId rather than by
                ' SubjectName.
                drOption = dtStudentOptionDetails.Select("CourseSubjectId=" & drSub(i).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo)

                ' xRow and xGraphRow advance together, so the graph sheet gets one row per
                ' promoted subject, with the short name in column 1.
                xRow += 1
                xGraphRow += 1

                If drOption.Length > 0 Then
                    Call setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drOption(0).Item("SubjectName"), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = drOption(0).Item("ShortName")

                    drM = dtGraphValues.Select("CourseSubjectId=" & strSQL(drOption(0).Item("CourseSubjectId")) & " And SubjectId=" & strSQL(drOption(0).Item("SubjectId")))

                Else
                    Call setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drSub(i).Item("SubjectName"), False, rgbColor)
                    shXL2.Cells(xGraphRow, 1).Value = drSub(i).Item("ShortName")

                    drM = dtGraphValues.Select("SubjectName=" & strSQL(drSub(i).Item("SubjectName")))

                End If

                ' x is the index of the next assessment to look up. The k loop below exits on its
                ' first iteration in both branches, so each pass of the j loop checks only
                ' dtAssessment row x, and none at all once x passes the last row.
                Dim x As Integer = 0


                ' Graph-sheet marks start in column 2, right after the short name, and move one
                ' column per pass.
                xGraphCol = 2

                For j As Integer = xCol1 To dtAssessment.Rows.Count + xCol1 + 1

                    For k As Integer = x To dtAssessment.Rows.Count - 1

                        maxMark = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & drSub(i).Item("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(k).Item("AssessmentId"))

                        If maxMark.Length > 0 Then
                            subFound = True

                            ' The first assessment fills three cells from PTMark, PTMarkInPer and
                            ' PTGrade, with IIf turning DBNull into an empty cell. j is left on
                            ' the grade column so the loop's step lands on xCol1 + 3.
                            If j = xCol1 Then
                                rgbColor = "183,222,232"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("PTMark")), "", maxMark(0).Item("PTMark")), False, rgbColor)
                                j = j + 1
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, True, False, 11, True, IIf(IsDBNull(maxMark(0).Item("PTMarkInPer")), "", maxMark(0).Item("PTMarkInPer")), False, rgbColor)
                                j = j + 1
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("PTGrade")), "", maxMark(0).Item("PTGrade")), False, rgbColor)
                            End If

                            ' Later assessments' marks are written from xCol1 + 3 onwards, one
                            ' column per assessment, matching the header layout built above.
                            If j = xCol1 + 3 Then
                                rgbColor = "216,228,188"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("Mark")), "", maxMark(0).Item("Mark")), False, rgbColor)
                            End If

                            ' From here the column comes from k rather than j. xCol1 + 2 + k
                            ' places assessment k under its own header, so k = 2 gives column 11
                            ' (K).
                            If j >= xCol1 + 4 Then
                                rgbColor = "216,228,188"
                                Call setCellValues(shXl, getExcelColumnChar(xCol1 + 2 + k) & xRow, getExcelColumnChar(xCol1 + 2 + k) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("Mark")), "", maxMark(0).Item("Mark")), False, rgbColor)
                            End If

                            ' The graph cell at xGraphCol gets this assessment's MarkInPer, or
                            ' stays empty when the value is DBNull.
                            If IsDBNull(maxMark(0).Item("MarkInPer")) Then
                                shXL2.Cells(xGraphRow, xGraphCol).Value = ""
                            Else
                                shXL2.Cells(xGraphRow, xGraphCol).Value = maxMark(0).Item("MarkInPer")
                            End If

                            Exit For
                        Else
                            ' With no mark row, this branch blanks this assessment's columns and,
                            ' as on a hit, leaves j on the last of them for the next pass.
                            If j = xCol1 Then
                                rgbColor = "183,222,232"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                                j = j + 1
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, True, False, 11, True, "", False, rgbColor)
                                j = j + 1
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            If j = xCol1 + 3 Then
                                rgbColor = "216,228,188"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            ' The counter1 check keeps a blank from being written into the Total
                            ' column.
                            If j = xCol1 + 4 AndAlso j < counter1 Then
                                rgbColor = "216,228,188"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            ' A missing mark row leaves the graph cell empty rather than zero.
                            shXL2.Cells(xGraphRow, xGraphCol).Value = ""

                            Exit For
                        End If

                    Next

                    ' subFound turns True at the first assessment with a mark row and stays True
                    ' for the rest of the subject. From then on, each pass whose lookup found a
                    ' row rewrites the Total, %, Grade and overall cells. They therefore end up
                    ' holding InternalMark, InternalMarkInPer, Internal_Grade and
                    ' PT_Internal_Grade from the last assessment that had a row, and a pass with
                    ' no row leaves them unchanged.
                    If subFound = True Then

                        If maxMark.Length > 0 Then
                            If maxMark.Length > 0 Then
                                rgbColor = "216,228,188"

                                Call setCellValues(shXl, getExcelColumnChar(counter1) & xRow, getExcelColumnChar(counter1) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("InternalMark")), "", maxMark(0).Item("InternalMark")), False, rgbColor)
                                Call setCellValues(shXl, getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("InternalMarkInPer")), "", maxMark(0).Item("InternalMarkInPer")), False, rgbColor)
                                Call setCellValues(shXl, getExcelColumnChar(c3) & xRow, getExcelColumnChar(c3) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("Internal_Grade")), "", maxMark(0).Item("Internal_Grade")), False, rgbColor)

                                rgbColor = "252,213,180"
                                Call setCellValues(shXl, getExcelColumnChar(c4) & xRow, getExcelColumnChar(c4 + 1) & xRow, True, False, 11, True, IIf(IsDBNull(maxMark(0).Item("PT_Internal_Grade")), "", maxMark(0).Item("PT_Internal_Grade")), False, rgbColor)

                            End If
                        End If

                        ' Continue For skips the increments at the bottom of the loop, so
                        ' xGraphCol and x move exactly once per pass on either path.
                        xGraphCol += 1
                        x = x + 1
                        Continue For

                    Else
                        ' Until some assessment of this subject has a mark row, the summary cells
                        ' are blanked but still filled with their usual colours.
                        rgbColor = "216,228,188"


                        Call setCellValues(shXl, getExcelColumnChar(counter1) & xRow, getExcelColumnChar(counter1) & xRow, False, False, 11, True, "", False, rgbColor)
                        Call setCellValues(shXl, getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow, False, False, 11, True, "", False, rgbColor)
                        Call setCellValues(shXl, getExcelColumnChar(c3) & xRow, getExcelColumnChar(c3) & xRow, False, False, 11, True, "", False, rgbColor)

                        rgbColor = "252,213,180"
                        Call setCellValues(shXl, getExcelColumnChar(c4) & xRow, getExcelColumnChar(c4 + 1) & xRow, True, False, 11, True, "", False, rgbColor)
                    End If

                    xGraphCol += 1
                    x = x + 1
                Next

                ' TotalMarkInPer comes from the first mark row for this student and subject, and
                ' this lookup has no PeriodicAssessmentId or AssessmentId condition.
                Dim drM1() As DataRow
                drM1 = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                             And SubjectId=" & drSub(i).Item("SubjectId"))


                'Temp table for graph
                dtGraph.Rows.Add()
                ' A dtGraph row is always added for the subject and then filled through its index.
                ' MaxPer and AvgPer come from the dtGraphValues row found earlier.
                Dim graphRow As Integer = dtGraph.Rows.Count - 1
                If drM.Length > 0 Then
                    dtGraph.Rows(graphRow).Item("SubjectName") = drM(0).Item("ShortName")
                    dtGraph.Rows(graphRow).Item("MaxPer") = drM(0).Item("MaxMark")
                    dtGraph.Rows(graphRow).Item("AvgPer") = drM(0).Item("AvgMark")
                Else

                    ' Without graph values, the name follows the same choice between option and
                    ' subject as the printed row, and MaxPer and AvgPer are set to empty strings.
                    If drOption.Length > 0 Then
                        dtGraph.Rows(graphRow).Item("SubjectName") = drOption(0).Item("ShortName")

                    Else
                        dtGraph.Rows(graphRow).Item("SubjectName") = drSub(i).Item("ShortName")
                    End If

                    dtGraph.Rows(graphRow).Item("MaxPer") = ""
                    dtGraph.Rows(graphRow).Item("AvgPer") = ""
                End If

                ' Val converts the stored percentage to a number, and a subject with no mark rows
                ' at all charts as 0.
                If drM1.Length > 0 Then
                    dtGraph.Rows(graphRow).Item("MarkInPer") = Val(drM1(0).Item("TotalMarkInPer"))
                Else
                    dtGraph.Rows(graphRow).Item("MarkInPer") = 0
                End If

                ' Progress climbs 2 points per subject from 30, so the fifth subject (i = 4) shows
                ' 40 %.
                pgbTermRC.Value = 30 + ((i + 1) * 2)
                lblProgressPercentage.Text = 30 + ((i + 1) * 2) & " % of " & studName

            Next

        End If

        '------------------Print additional subject------------------------------------------
        Dim drNSub() As DataRow
        ' Non-promoted subjects get the same row layout under their own banner. Nothing is written
        ' to the graph sheet or dtGraph for them, and xGraphRow stays put, although xGraphCol
        ' still advances each pass.
        drNSub = dtSubjects.Select("ConsiderPromotion='N'")

        If drNSub.Length > 0 Then

            ' A 2.25-point row serves as a thin separator. The next row gets an orange fill in C
            ' and the Additional Subjects caption merged from D to the xEndRow column.
            xRow += 1
            shXl.Rows(xRow).RowHeight = 2.25
            xRow += 1
            shXl.Cells(xRow, 3).Interior.Color = RGB(226, 107, 10)

            rgbColor = "177,160,199"
            Call setCellValues(shXl, "D" & xRow, xEndRow & xRow, True, True, 11, False, "Additional Subjects", False, rgbColor)

            For i As Integer = 0 To drNSub.Length - 1
                rgbColor = "204,192,218"
                Dim subFound As Boolean = False

                ' The option row here only decides which subject name is printed.
                drOption = dtStudentOptionDetails.Select("CourseSubjectId=" & drNSub(i).Item("CourseSubjectId") & " AND AdmissionNo=" & admNo)

                xRow += 1

                If drOption.Length > 0 Then
                    Call setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drOption(0).Item("SubjectName"), False, rgbColor)
                Else
                    Call setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drNSub(i).Item("SubjectName"), False, rgbColor)

                End If

                Dim x As Integer = 0

                For j As Integer = xCol1 To dtAssessment.Rows.Count + xCol1 + 1

                    For k As Integer = x To dtAssessment.Rows.Count - 1

                        maxMark = dtStudentMarkDetails.Select("AdmissionNo=" & admNo & " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & drNSub(i).Item("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(k).Item("AssessmentId"))

                        If maxMark.Length > 0 Then
                            subFound = True

                            If j = xCol1 Then
                                rgbColor = "183,222,232"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("PTMark")), "", maxMark(0).Item("PTMark")), False, rgbColor)
                                j = j + 1
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, True, False, 11, True, IIf(IsDBNull(maxMark(0).Item("PTMarkInPer")), "", maxMark(0).Item("PTMarkInPer")), False, rgbColor)
                                j = j + 1
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("PTGrade")), "", maxMark(0).Item("PTGrade")), False, rgbColor)
                            End If

                            If j = xCol1 + 3 Then
                                rgbColor = "216,228,188"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("Mark")), "", maxMark(0).Item("Mark")), False, rgbColor)
                            End If

                            ' A hit at xCol1 + 4 writes at column j itself. Unlike the promoted
                            ' loop, no column here is derived from k, and no branch writes a mark
                            ' for j beyond xCol1 + 4.
                            If j = xCol1 + 4 Then
                                rgbColor = "216,228,188"

                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("Mark")), "", maxMark(0).Item("Mark")), False, rgbColor)

                            End If

                            Exit For
                        Else
                            ' A miss here advances j past each blanked cell, so the checks below
                            ' cascade within one pass. With xCol1 = 7, a miss on the first
                            ' assessment blanks columns 7 to 11 and leaves j at 11, and the step
                            ' then moves to 12 with x at 1. With three assessments that exceeds
                            ' the bound of 11, so this is the subject's only pass.
                            If j = xCol1 Then
                                rgbColor = "183,222,232"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                                j = j + 1
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, True, False, 11, True, "", False, rgbColor)
                                j = j + 1
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                                j = j + 1
                            End If

                            If j = xCol1 + 3 Then
                                rgbColor = "216,228,188"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                                j = j + 1
                            End If

                            If j = xCol1 + 4 Then
                                rgbColor = "216,228,188"
                                Call setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                            End If

                            Exit For
                        End If

                    Next

                    ' Summary cells follow the same rule as for promoted subjects: the last found
                    ' row's values once any mark exists, and blanks before that.
                    If subFound = True Then

                        If maxMark.Length > 0 Then
                            If maxMark.Length > 0 Then
                                rgbColor = "216,228,188"
                                Call setCellValues(shXl, getExcelColumnChar(counter1) & xRow, getExcelColumnChar(counter1) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("InternalMark")), "", maxMark(0).Item("InternalMark")), False, rgbColor)
                                Call setCellValues(shXl, getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("InternalMarkInPer")), "", maxMark(0).Item("InternalMarkInPer")), False, rgbColor)
                                Call setCellValues(shXl, getExcelColumnChar(c3) & xRow, getExcelColumnChar(c3) & xRow, False, False, 11, True, IIf(IsDBNull(maxMark(0).Item("Internal_Grade")), "", maxMark(0).Item("Internal_Grade")), False, rgbColor)

                                rgbColor = "252,213,180"
                                Call setCellValues(shXl, getExcelColumnChar(c4) & xRow, getExcelColumnChar(c4 + 1) & xRow, True, False, 11, True, IIf(IsDBNull(maxMark(0).Item("PT_Internal_Grade")), "", maxMark(0).Item("PT_Internal_Grade")), False, rgbColor)

                            End If
                        End If

                        xGraphCol += 1
                        x = x + 1
                        Continue For

                    Else
                        rgbColor = "216,228,188"

                        Call setCellValues(shXl, getExcelColumnChar(counter1) & xRow, getExcelColumnChar(counter1) & xRow, False, False, 11, True, "", False, rgbColor)
                        Call setCellValues(shXl, getExcelColumnChar(xCol2) & xRow, getExcelColumnChar(xCol2) & xRow, False, False, 11, True, "", False, rgbColor)
                        Call setCellValues(shXl, getExcelColumnChar(c3) & xRow, getExcelColumnChar(c3) & xRow, False, False, 11, True, "", False, rgbColor)

                        rgbColor = "252,213,180"
                        Call setCellValues(shXl, getExcelColumnChar(c4) & xRow, getExcelColumnChar(c4 + 1) & xRow, True, False, 11, True, "", False, rgbColor)
                    End If

                    xGraphCol += 1
                    x = x + 1
                Next
            Next

        End If

        '--------------------------------Drawing Lines----------------------------------------

        ey = xRow

        ' The bordered block runs from the header row ex down to the last subject row, including
        ' the additional-subjects section when there is one.
        rgbColor = "166,166,166"
        ' The border range covers columns 3 to 16 (C to P), which is where the table ends
        ' with three assessments, and reaches further when more assessments shift the totals.
        Call xlDrawLines(shXl, ex, ey, 3, Math.Max(16, c4 + 1), 1, True, True, True, True, True, True, True, 2, rgbColor)

        ' Reaching 50 marks the end of this table's share of the student's progress.
        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 % of " & studName


        ' xRow now holds the last filled row, so the caller continues below it.
        Return xRow

    End Function

End Class
