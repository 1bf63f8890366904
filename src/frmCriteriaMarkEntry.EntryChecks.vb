' Helper routines for the criteria mark-entry grid: confirming deletion of conversion marks,
' reacting to an edited mark or grade, checking the grid for blanks, repainting rows and writing
' formatted Excel cells. delConversionChecking queries the school database for periodic and term
' conversion records matching the selected course, assessment, term and trial, then asks the user
' whether to go on. CheckMaxMark handles one numeric mark cell and Check_Grade handles one grade
' cell, and both recompute the derived average and total columns on that row. isAllDataEntered
' scans the editable cells and, when the user answers No, moves focus to the blank cell and calls
' rowDefaultColor to repaint the row that was current. The routines share grid layout state held
' on the form, such as colIndex, editColIndexList, grandColIndexList and entryMethod.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when deletion may go ahead. This happens for any part other than gcnstPart1Id,
    ''' or when no conversion records exist, or when the user answers Yes. As a side effect it sets
    ''' PexistConvert and TexistConvert for callers to read.
    ''' </summary>
    Private Function delConversionChecking() As Boolean
        Dim strSQL, trmSql As String
        Dim cmd As New OleDbCommand
        ' Both flags are reset first so a result from an earlier call cannot survive into this
        ' one.
        PexistConvert = False
        TexistConvert = False

        If cboPart.Tag = gcnstPart1Id Then
            Dim dtPerdiodic As New DataTable
            PValues = String.Empty
            Dim listValues As String = String.Empty
            ' Collects the periodic assessment ids for the selected course, term and trial, and
            ' for the AssessmentId behind the selected course-subject assessment; the combo values
            ' are placed straight into the SQL text.
            strSQL = "SELECT USACoursePeriodicAssessment.PeriodicAssessmentId From USACoursePeriodicAssessment INNER Join USACoursePeriodicAssessmentDet On USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId" &
                            vbCrLf & "                            Where (((USACoursePeriodicAssessment.CourseId) =" & cboCourse.SelectedValue & ") And ((USACoursePeriodicAssessment.AssessmentId) =  " &
                            vbCrLf & "                            (SELECT USACourseSubjectAssessment.AssessmentId FROM USACourseSubjectAssessment WHERE (((USACourseSubjectAssessment.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))) )" &
                            vbCrLf & "                            And ((USACoursePeriodicAssessment.TermId) =" & cboTerm.SelectedValue & ") And ((USACoursePeriodicAssessmentDet.TrialId) =" & cboTrial.SelectedValue & ")) "
            dtPerdiodic = mdlDatabase.getDataTable(strSQL, conSchool, Nothing)
            If dtPerdiodic.Rows.Count > 0 Then
                For i As Integer = 0 To dtPerdiodic.Rows.Count - 1
                    ' Builds a comma list, e.g. ids 4 and 7 give "4,7,", which is trimmed to "4,7"
                    ' below for use in the IN clause.
                    PValues = PValues & dtPerdiodic.Rows(i)("PeriodicAssessmentId") & ","
                Next
                PValues = PValues.TrimEnd(",")
                ' SELECT DISTINCT 1 returns a row only when a matching final periodic record
                ' exists; ExecuteScalar gives Nothing when there are no rows, so IsNot Nothing
                ' means the record exists.
                strSQL = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
                                 vbCrLf & "                                 WHERE (((USAPeriodicAssessmentFinal.TermId)=?) AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")) And ((USACoursePart.CourseId)=?)) "
                cmd = New OleDbCommand(strSQL, conSchool)
                ' OleDb binds parameters by position, so TermId must be added before CourseId to
                ' match the order of the ? markers.
                cmd.Parameters.AddWithValue("@TermId", cboTerm.SelectedValue)
                cmd.Parameters.AddWithValue("@CourseId", cboCourse.SelectedValue)
                If cmd.ExecuteScalar IsNot Nothing Then
                    PexistConvert = True
                End If
            End If

            ' The term-level check runs only when a final setting with a detail row for this
            ' assessment, trial and term exists; the query that follows filters only by term and
            ' course.
            strSQL = "Select USACourseFinalSetting.FinalSettingId From USACourseFinalSetting INNER Join USACourseFinalSettingDet On USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId " &
                            vbCrLf & "                            Where (((USACourseFinalSetting.CourseSubjectAssessmentId) =" & cboAssessment.SelectedValue & ") And ((USACourseFinalSettingDet.TrialId) =" & cboTrial.SelectedValue & ") And ((USACourseFinalSetting.TermId) =" & cboTerm.SelectedValue & ")) "
            dtPerdiodic = mdlDatabase.getDataTable(strSQL, conSchool, Nothing)
            If dtPerdiodic.Rows.Count > 0 Then
                trmSql = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
                        vbCrLf & "                        WHERE (((USACourseFinalTerm.TermId)=?) AND ((USACoursePart.CourseId)=?)) "
                cmd = New OleDbCommand(trmSql, conSchool)
                cmd.Parameters.AddWithValue("@TermId", cboTerm.SelectedValue)
                cmd.Parameters.AddWithValue("@CourseId", cboCourse.SelectedValue)
                If cmd.ExecuteScalar IsNot Nothing Then
                    TexistConvert = True
                End If
            End If

            ' A single prompt covers both kinds of conversion data.
            If PexistConvert Or TexistConvert Then
                Dim ans As DialogResult
                ans = MessageBox.Show("Corresponding conversion mark details will be deleted. Do you want continue ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If ans = DialogResult.Yes Then
                    delConversionChecking = True
                Else
                    delConversionChecking = False
                End If
            Else
                delConversionChecking = True
            End If
        Else
            delConversionChecking = True

        End If

    End Function


    ''' <summary>
    ''' Blank or "." input clears the two cells to the right, but only outside gcnstPart1Id in "M"
    ''' mode, then refreshes the totals and exits. Any other input is stored in the cell and checked
    ''' by findGrandMarks.
    ''' </summary>
    Private Sub CheckMaxMark(ByVal Mark As String, ByVal Rowno As Integer, ByVal ColNo As Integer)

        If Mark = "" Then
            If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                dgvCriteriaMarkEntry.Rows(Rowno).Cells(ColNo + 1).Value = Nothing
                dgvCriteriaMarkEntry.Rows(Rowno).Cells(ColNo + 2).Value = Nothing
            End If
            ' Totals are recomputed so that a cleared mark drops out of the sub and grand totals.
            calculateSubTotal(0, True, 9999, 9999)
            calculateGrandTotal(0, True, 9999, 9999)
            Exit Sub
        ElseIf Mark = "." Then
            If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                dgvCriteriaMarkEntry.Rows(Rowno).Cells(ColNo + 1).Value = Nothing
                dgvCriteriaMarkEntry.Rows(Rowno).Cells(ColNo + 2).Value = Nothing
            End If
            calculateSubTotal(0, True, 9999, 9999)
            calculateGrandTotal(0, True, 9999, 9999)
            Exit Sub
        End If
        ' Numeric input is stored through getTwoDecimals; non-numeric text is stored unchanged and
        ' gets no further check.
        dgvCriteriaMarkEntry.Rows(Rowno).Cells(ColNo).Value = If(IsNumeric(Mark), CObj(getTwoDecimals(CDec(Mark))), Mark)
        valueChanged = True
        ' When findGrandMarks returns False the cell is emptied; setting Mark to Nothing only
        ' changes the local copy.
        If IsNumeric(Mark) AndAlso Not findGrandMarks(CDec(Mark), Rowno, ColNo) Then
            Mark = Nothing
            dgvCriteriaMarkEntry.Rows(Rowno).Cells(ColNo).Value = Nothing
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Scans rows from index 3 and columns 4 through colIndex, looking only at editable columns. In
    ''' "M" mode a blank is Nothing or DBNull; in "G" mode it is the -99999 value that Check_Grade
    ''' writes. The first blank prompts the user: Yes returns True at once without checking the
    ''' rest, and No selects the blank cell and returns False. CurrentCell must be set before the
    ''' call.
    ''' </summary>
    Private Function isAllDataEntered() As Boolean
        Dim ReturnStatus As Boolean = True
        Dim msgResult As Object
        Dim ColNo As Integer = 0
        With dgvCriteriaMarkEntry
            Dim grid As DataGridView = dgvCriteriaMarkEntry

            ' The current row is captured before the scan so it can be repainted if focus moves
            ' elsewhere.
            Dim RowIndex As Integer = .CurrentCell.RowIndex
            Dim r, c As Integer
            For r = 3 To .Rows.Count - 1
                For c = 4 To colIndex
                    If editColIndexList.Contains(c) Then
                        If entryMethod = "M" Then
                            If .Rows(r).Cells(c).Value Is Nothing Then
                                ColNo = c
                                msgResult = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                            ElseIf IsDBNull(.Rows(r).Cells(c).Value) Then
                                ColNo = c
                                msgResult = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                            End If
                        ElseIf entryMethod = "G" Then
                            If .Rows(r).Cells(c).Value = -99999L Then
                                ColNo = c
                                msgResult = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                            End If
                        End If
                    End If
                    ' msgResult stays Nothing until a prompt is shown, and Nothing compares equal
                    ' to neither Yes nor No, so the scan continues until the first blank.
                    If msgResult = MsgBoxResult.Yes Then Return True
                    If msgResult = MsgBoxResult.No Then
                        grid.ClearSelection()
                        grid.CurrentCell = grid.Rows(r).Cells(ColNo)
                        grid.CurrentCell.Selected = True
                        grid.Focus()
                        rowDefaultColor(RowIndex)
                        SetSelectionColor(r)
                        Return False
                    End If
                Next
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Rows 0 and 1, and -1 when there is no row, keep their own styling. Other rows get a white
    ''' background on even indexes and a tinted one on odd indexes, e.g. row 4 white and row 5
    ''' tinted. When flagDelete is set and a part is chosen, extra highlight colours are painted on
    ''' top.
    ''' </summary>
    Private Sub rowDefaultColor(ByVal currRowIndex As Integer)
        Dim i As Integer
        Dim grid As DataGridView = dgvCriteriaMarkEntry

        Select Case currRowIndex  'Common row colouring for all subjects
            Case -1, 0, 1
            Case Else
                If currRowIndex Mod 2 = 0 Then
                    For i = 0 To grid.Columns.Count - 1
                        grid.Rows(currRowIndex).Cells(i).Style.BackColor = Color.White
                    Next
                Else
                    For i = 0 To grid.Columns.Count - 1
                        grid.Rows(currRowIndex).Cells(i).Style.BackColor = Color.FromArgb(234, 239, 238)
                    Next
                End If

                ' The editable columns are highlighted. Outside gcnstPart1Id, column colIndex + 5
                ' is highlighted too, in a different colour when the id in column 1 is in
                ' htdesList.
                If CBool(flagDelete) And cboPart.Tag <> Nothing Then
                    For j As Integer = 4 To colIndex
                        If editColIndexList.Contains(j) Then
                            grid.Rows(currRowIndex).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
                        End If
                    Next
                    If cboPart.Tag <> gcnstPart1Id Then
                        grid.Rows(currRowIndex).Cells(colIndex + 5).Style.BackColor = Color.FromArgb(251, 240, 230)
                        Dim stud As Long = grid.Rows(currRowIndex).Cells(1).Value
                        If htdesList.Contains(stud) Then
                            grid.Rows(currRowIndex).Cells(colIndex + 5).Style.BackColor = Color.FromArgb(185, 173, 220)
                        End If
                    End If
                End If
        End Select
        grid = Nothing
    End Sub

    ''' <summary>
    ''' Looks up the typed grade by name in dt, which getGrade reloads. With Replace set, a pastable
    ''' grade writes its GradeId and anything else writes -99999. Without Replace, only a cell that
    ''' holds -99999 is filled, and any other cell makes the routine exit. After that it recomputes
    ''' the tool average and the overall average for row R.
    ''' </summary>
    Private Sub Check_Grade(ByVal Grade As String, ByVal R As Integer, ByVal Colno As Integer, ByVal Replace As Boolean, ByVal isPastable As Boolean)
        Dim marks As Integer
        Dim dr As DataRow()
        Dim icount As Integer = 0
        Dim Totmarks As Integer
        Dim grandCount As Integer = 0
        Dim avgGrade As Decimal
        Dim autoCombo As DataGridViewComboBoxCell = New DataGridViewComboBoxCell
        Dim j As Integer
        Dim avgFirstTool As Decimal
        avgFirstTool = 0
        dt = getGrade(Nothing)
        With dgvCriteriaMarkEntry
            Dim grid As DataGridView = dgvCriteriaMarkEntry
            ' A lone apostrophe exits before any cell or average is touched.
            If Grade = "'" Then Exit Sub
            dr = dt.Select("GradeName=" & strSQL(Grade))
            autoCombo = .Rows(R).Cells(Colno)
            getGrade(Nothing)
            ' When the name matches no grade, nothing is written to the cell, but the averages
            ' below are still recomputed without this column's point.
            If dr.Count > 0 Then
                If Replace Then
                    If isPastable = True And dr.Length <> 0 Then
                        ' The new grade's point is added here because the averaging loops below
                        ' skip Colno.
                        marks = (dr(0)("GradeId"))
                        autoCombo.Value = marks
                        If grandColIndexList.Contains(Colno) Then
                            grandCount = grandCount + dr(0)("GradePoint")
                        End If
                        avgFirstTool = avgFirstTool + dr(0)("GradePoint")

                    Else
                        .Rows(R).Cells(Colno).Value = -99999L
                        marks = -99999
                        autoCombo.Value = marks
                    End If
                Else
                    If .Rows(R).Cells(Colno).Value = -99999L Then
                        If isPastable = True And dr.Length <> 0 Then
                            marks = (dr(0)("GradeId"))
                            .Rows(R).Cells(Colno).Value = marks
                            autoCombo.Value = marks
                            If grandColIndexList.Contains(Colno) Then
                                grandCount = grandCount + dr(0)("GradePoint")
                            End If
                            avgFirstTool = avgFirstTool + dr(0)("GradePoint")
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            End If
            'calculating total and average grades
            dr = dtCriterias.Select("CourseSubjectTrialToolId=" & .Rows(0).Cells(Colno).Value & " And CourseSubjectToolCriteriaId=" & -1)
            If dr.Count > 0 Then
                Dim xAvgcolindex, xRowindex, xColCount, xColIndex As Integer
                xAvgcolindex = dr(0)("ColIndex")
                dr = dtTools.Select("CourseSubjectTrialToolId=" & .Rows(0).Cells(Colno).Value)
                xColIndex = dr(0)("ColIndex")
                ' Walks the tool's columns from its first ColIndex up to the column before its
                ' average. xColCount counts every column, including Colno and empty ones, but
                ' points are summed only for other columns that hold a grade.
                For x As Integer = xColIndex To xAvgcolindex - 1
                    If x <> Colno Then
                        autoCombo = .Rows(R).Cells(x)
                        xRowindex = autoCombo.Value
                        If xRowindex <> -99999 Then
                            dr = dt.Select("GradeId=" & xRowindex)
                            If dr.Count > 0 Then
                                avgFirstTool = avgFirstTool + dr(0)("GradePoint")
                            End If
                        End If
                    End If
                    xColCount = xColCount + 1
                Next
                If avgFirstTool <> 0 Then
                    ' Any fraction rounds up, e.g. points 3 and 4 over 2 columns give 3.5, which
                    ' becomes 4; an exact 3 stays 3. The result must equal some GradePoint for a
                    ' name to be written.
                    avgGrade = avgFirstTool / xColCount
                    If avgGrade = 0 Or avgGrade - Int(avgGrade) > 0 Then
                        avgGrade = Int(avgGrade) + 1
                    End If
                    dr = dt.Select("GradePoint=" & avgGrade)
                    If dr.Count > 0 Then
                        ' The tool average is stored as a name followed by its GradeId in the next
                        ' column.
                        .Rows(R).Cells(xAvgcolindex).Value = dr(0)("GradeName")
                        .Rows(R).Cells(xAvgcolindex + 1).Value = dr(0)("GradeId")
                    End If
                Else
                    ' With no points, the average name is cleared and its id column gets -99999.
                    If xAvgcolindex <> 0 And avgFirstTool = 0 Then
                        .Rows(R).Cells(xAvgcolindex).Value = Nothing
                        .Rows(R).Cells(xAvgcolindex + 1).Value = -99999
                    End If
                End If
            End If

            ' Overall average over the grand columns, where icount counts every grand column
            ' including Colno. Editable columns read the GradeId from the combo cell itself; other
            ' grand columns read it from the column to their right, matching the name-then-id
            ' layout written above.
            For j = 4 To colIndex
                If grandColIndexList.Contains(j) Then
                    icount = icount + 1 'To find total count for average.
                    If j <> Colno Then
                        If editColIndexList.Contains(j) Then
                            autoCombo = .Rows(R).Cells(j)
                            Totmarks = autoCombo.Value
                            If Totmarks <> -99999 Then
                                dr = dt.Select("GradeId=" & Totmarks)
                                If dr.Count > 0 Then
                                    grandCount = grandCount + dr(0)("GradePoint")
                                End If
                            End If
                        Else
                            If .Rows(R).Cells(j + 1).Value <> -99999 Then
                                Totmarks = .Rows(R).Cells(j + 1).Value
                                dr = dt.Select("GradeId=" & Totmarks)
                                If dr.Count > 0 Then
                                    grandCount = grandCount + dr(0)("GradePoint")
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Uses the same round-up rule as the tool average, but stores the id in colIndex + 3
            ' and the name in colIndex + 4, the reverse of the tool average order.
            If grandCount <> 0 Then
                avgGrade = grandCount / icount
                If avgGrade = 0 Or avgGrade - Int(avgGrade) > 0 Then
                    avgGrade = Int(avgGrade) + 1
                End If
                dr = dt.Select("GradePoint=" & avgGrade)
                If dr.Count > 0 Then
                    .Rows(R).Cells(colIndex + 3).Value = dr(0)("GradeId")
                    .Rows(R).Cells(colIndex + 4).Value = dr(0)("GradeName")
                End If

            Else
                .Rows(R).Cells(colIndex + 3).Value = Nothing
                .Rows(R).Cells(colIndex + 4).Value = Nothing
            End If
            grid = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Formats one range of the worksheet. rowNum and colNum are joined into a single address, so
    ''' together they must form a valid reference, e.g. "B" and "3" give "B3".
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean,
        ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, ByVal wrap As Boolean, Optional ByVal italics As Boolean = False)
        Dim mRange As Excel.Range
        mRange = xlsheet.Range(rowNum & colNum)
        ' Merging happens before the value is written, so the value lands in the merged area.
        If merge = True Then
            mRange.Merge()
        End If
        If bold = True Then
            mRange.Font.Bold = True
        End If
        If italics = True Then
            mRange.Font.Italic = True
        End If
        mRange.Font.Size = fontSize
        ' HAlign True centres the text and False aligns it left; vertical centring is always
        ' applied.
        If HAlign = True Then
            mRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Else
            mRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        End If
        mRange.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        ' A Nothing value is written as an empty string so the cell is cleared rather than left as
        ' it was.
        If val Is Nothing Then
            mRange.Value() = ""
        Else
            mRange.Value() = val
        End If
        If wrap = True Then
            mRange.WrapText = True
        End If
        mRange = Nothing
    End Sub

End Class
