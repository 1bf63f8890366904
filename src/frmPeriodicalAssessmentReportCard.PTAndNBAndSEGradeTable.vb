' Builds one student's periodical-assessment grade block on a report worksheet, while also filling
' a chart data sheet and the dtGraph table. It writes a title row and a header row first: subject,
' one column per assessment, then an overall grade column. Each subject then gets a row of grades
' looked up in dtStudentMarkDetails. Chart sheet positions are carried in the shared fields
' xGraphRow and xGraphCol. The fill colour reaches setCellValues through the shared rgbColor
' field, so it is assigned before every call.
Imports Microsoft.Office.Interop

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

#Region "Periodical Assessment Report Card (Table)"

    ''' <summary>
    ''' Returns the last row written, which is the final subject row, or the header row when
    ''' dtSubjects is empty.
    ''' </summary>
    Private Function PTAndNBAndSE_Grade_Table(ByVal shXl As Excel.Worksheet, ByVal xRow As Integer, ByVal admNo As String, ByVal shXL2 As Excel.Worksheet, ByVal studName As String) As Integer
        Dim xNewRowNo, xOldRowNo As Integer
        Dim drSu1() As DataRow
        Dim dr1() As DataRow
        Dim drGra() As DataRow, drGrad5() As DataRow
        ' Assessment columns start at column 7 (G). With three assessments they fill G, H and I,
        ' and the overall grade lands in column 10 (J), the same span as the C to J title and
        ' borders.
        Dim AssStartCol As Integer = 7
        Dim AssCurrentCol As Integer = 7
        Dim GrandTotalColumnNo As Integer

        pgbTermRC.Value = 30
        lblProgressPercentage.Text = "30 % of " + studName

        rgbColor = "204,192,218"

        setCellValues(shXl, "C" & xRow, "J" & xRow, True, True, 11, True, cboPeriodicalAssessment.Text, False, rgbColor)

        xRow = xRow + 1

        shXl.Rows.Item(xRow).RowHeight = 36.75

        rgbColor = "231,227,241"
        setCellValues(shXl, "C" & xRow, "F" & xRow, True, True, 11, False, "Subject", False, rgbColor)

        ' The header row is kept here so that each border pass covers everything from the header
        ' down to the current subject row.
        xOldRowNo = xRow


        'Assessments

        If dtAssessment.Rows.Count > 0 Then

            rgbColor = "231,227,241"
            For i = 0 To dtAssessment.Rows.Count - 1
                setCellValues(shXl, getExcelColumnChar(AssCurrentCol) & xRow, getExcelColumnChar(AssCurrentCol) & xRow, False, True, 10, True, dtAssessment.Rows(i)("AssessmentShort") & vbCrLf & "(" & dtAssessment.Rows(i)("ConvertScore") & ")", True, rgbColor)
                AssCurrentCol = AssCurrentCol + 1
                ' Assessment names go across the chart sheet's header row, and the same xGraphRow
                ' is later advanced once per subject.
                shXL2.Cells(xGraphRow, xGraphCol).Value = dtAssessment.Rows(i)("AssessmentShort")
                xGraphCol += 1
            Next

        End If

        ' The overall grade column always follows the last assessment column. With no assessments
        ' it sits at column 7.
        GrandTotalColumnNo = AssCurrentCol
        setCellValues(shXl, getExcelColumnChar(GrandTotalColumnNo) & xRow, getExcelColumnChar(GrandTotalColumnNo) & xRow, False, True, 10, True, "Over All Grade", True, rgbColor)

        pgbTermRC.Value = 35 : lblProgressPercentage.Text = "35% of " + studName

        For intI = 0 To dtSubjects.Rows.Count - 1

            ' admNo is put into the filter without quotes, so the expression reads it as a number.
            drGra = dtStudentOptionDetails.Select("CourseSubjectId=" & dtSubjects.Rows(intI)("CourseSubjectId") & " AND AdmissionNo=" & admNo)

            xRow = xRow + 1

            xGraphRow += 1

            rgbColor = "204,192,218"

            ' If the student has an option row, its subject name is used and graph values are
            ' matched on CourseSubjectId and SubjectId. Otherwise the name comes from dtSubjects
            ' and graph values are matched by SubjectName.
            If drGra.Length > 0 Then
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, drGra(0)("SubjectName"), False, rgbColor)
                shXL2.Cells(xGraphRow, 1).Value = drGra(0)("ShortName")
                drGrad5 = dtGraphValues.Select("CourseSubjectId=" + strSQL(drGra(0)("CourseSubjectId")) + " And SubjectId=" + strSQL(drGra(0)("SubjectId")))
            Else
                setCellValues(shXl, "C" & xRow, "F" & xRow, True, False, 11, False, dtSubjects.Rows(intI)("SubjectName"), False, rgbColor)
                shXL2.Cells(xGraphRow, 1).Value = dtSubjects.Rows(intI)("ShortName")
                drGrad5 = dtGraphValues.Select("SubjectName=" + strSQL(dtSubjects.Rows(intI)("SubjectName")))
            End If

            Dim xD As Integer = 0

            ' Chart column 1 holds the subject's short name, so mark values restart at column 2
            ' for each subject.
            xGraphCol = 2

            For j = AssStartCol To dtAssessment.Rows.Count + AssStartCol - 1

                ' Both branches end with Exit For, so this loop runs only once per j. Together
                ' with xD, it reads only assessment number j minus AssStartCol.
                For intIa = xD To dtAssessment.Rows.Count - 1

                    dr1 = dtStudentMarkDetails.Select("AdmissionNo=" + admNo + " 
                                            And PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " And SubjectId=" & dtSubjects.Rows(intI)("SubjectId") & " And AssessmentId=" & dtAssessment.Rows(intIa)("AssessmentId"))

                    If dr1.Length > 0 Then

                        ' A grade cell is written only for the first three assessment columns,
                        ' each with its own fill. Any later assessment still gets its chart value.
                        If j = AssStartCol Then
                            rgbColor = "250,191,143"
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(dr1(0)("Grade")), "", dr1(0)("Grade")), False, rgbColor)
                        End If
                        If j = AssStartCol + 1 Then
                            rgbColor = "216,228,188"
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(dr1(0)("Grade")), "", dr1(0)("Grade")), False, rgbColor)
                        End If
                        If j = AssStartCol + 2 Then
                            rgbColor = "146,205,220"
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, IIf(IsDBNull(dr1(0)("Grade")), "", dr1(0)("Grade")), False, rgbColor)
                        End If
                        ' The chart sheet receives the percentage mark, not the grade letter.
                        shXL2.Cells(xGraphRow, xGraphCol).Value = dr1(0)("MarkInPer")
                        Exit For

                    Else

                        If j = AssStartCol Then
                            rgbColor = "250,191,143"
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                        End If
                        If j = AssStartCol + 1 Then
                            rgbColor = "216,228,188"
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                        End If
                        If j = AssStartCol + 2 Then
                            rgbColor = "146,205,220"
                            setCellValues(shXl, getExcelColumnChar(j) & xRow, getExcelColumnChar(j) & xRow, False, False, 11, True, "", False, rgbColor)
                        End If
                        shXL2.Cells(xGraphRow, xGraphCol).Value = ""
                        Exit For
                    End If
                Next

                rgbColor = "221,217,196"

                ' This cell is rewritten on every j, so it ends up showing the SeperateGrade of
                ' the last assessment's mark row, or blank if that row is missing.
                If dr1.Length > 0 Then
                    setCellValues(shXl, getExcelColumnChar(GrandTotalColumnNo) & xRow, getExcelColumnChar(GrandTotalColumnNo) & xRow, False, False, 11, True, IIf(IsDBNull(dr1(0)("SeperateGrade")), "", dr1(0)("SeperateGrade")), False, rgbColor)
                Else
                    setCellValues(shXl, getExcelColumnChar(GrandTotalColumnNo) & xRow, getExcelColumnChar(GrandTotalColumnNo) & xRow, False, False, 11, True, "", False, rgbColor)
                End If

                xGraphCol += 1
                xD = xD + 1

            Next

            xNewRowNo = xRow

            rgbColor = "166,166,166"
            ' Borders over columns 3 to 10 are redrawn after each subject and grow with the block.
            xlDrawLines(shXl, xOldRowNo, xNewRowNo, 3, 10, 1, True, True, True, True, True, True, True, 2, rgbColor)

            ' There is no PeriodicAssessmentId condition here, so TotalMarkInPer comes from the
            ' first row for this student and subject in any periodic assessment.
            drSu1 = dtStudentMarkDetails.Select("AdmissionNo=" + admNo + " 
                                             And SubjectId=" & dtSubjects.Rows(intI)("SubjectId"))

            ' dtGraph gets exactly one new row per subject, and it is filled through the last
            ' index.
            dtGraph.Rows.Add()

            If drGrad5.Length > 0 Then
                dtGraph.Rows(dtGraph.Rows.Count - 1).Item("SubjectName") = drGrad5(0)("ShortName")
                dtGraph.Rows(dtGraph.Rows.Count - 1).Item("MaxPer") = drGrad5(0)("MaxMark")
                dtGraph.Rows(dtGraph.Rows.Count - 1).Item("AvgPer") = drGrad5(0)("AvgMark")

            Else

                If drGra.Length > 0 Then
                    dtGraph.Rows(dtGraph.Rows.Count - 1).Item("SubjectName") = drGra(0)("ShortName")
                Else
                    dtGraph.Rows(dtGraph.Rows.Count - 1).Item("SubjectName") = dtSubjects.Rows(intI)("ShortName")
                End If

                ' Without graph values, the max and average are left blank instead of zero.
                dtGraph.Rows(dtGraph.Rows.Count - 1).Item("MaxPer") = ""
                dtGraph.Rows(dtGraph.Rows.Count - 1).Item("AvgPer") = ""

            End If

            If drSu1.Length > 0 Then
                ' Val turns the stored value into a number. A subject with no mark rows is charted
                ' as 0.
                dtGraph.Rows(dtGraph.Rows.Count - 1).Item("MarkInPer") = Val(drSu1(0)("TotalMarkInPer"))
            Else
                dtGraph.Rows(dtGraph.Rows.Count - 1).Item("MarkInPer") = 0
            End If

            ' Progress rises by two points per subject: with five subjects it shows 37, 39, 41, 43
            ' and 45, then 50 below.
            pgbTermRC.Value = 35 + ((intI + 1) * 2) : lblProgressPercentage.Text = (35 + ((intI + 1) * 2)) & " % of " & studName

        Next

        ' The shared rgbColor field is left at the header shade when control returns to the
        ' caller.
        rgbColor = "231,227,241"

        pgbTermRC.Value = 50
        lblProgressPercentage.Text = "50 % of " + studName

        Return xRow

    End Function

#End Region

End Class
