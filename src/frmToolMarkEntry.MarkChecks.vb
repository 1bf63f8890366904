' Keeps the subject, assessment, term and trial selectors of the mark-entry form in line with the
' rows returned by getSubjectDetails, and recomputes per-row grade and mark values in
' dgvToolMarkEntry. The three exist routines share one cascade: each checks the current selection
' against the table one level deeper at a time. Each calls getMaxMark only when the full subject,
' assessment, term and trial combination exists; otherwise it refills the first level that fails
' and every level below it, and clears txtMaxMark. Check_Grade and CheckMaxMark process an edited
' grid cell, and setCellValues formats and fills one Excel worksheet cell.
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlTextbox

Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used when the subject changes, to keep the same kind of assessment selected if the new
    ''' subject offers it. The row for the selected CourseSubjectAssessmentId gives its
    ''' AssessmentId, which is then looked up under the new CourseSubjectId. Nothing happens when
    ''' cboSubject has one item or fewer, or when the table is empty.
    ''' </summary>
    Private Sub existAssessmentId()
        Dim dtTable As New DataTable
        If cboSubject.Items.Count > 1 Then
            dtTable = getSubjectDetails()
            If dtTable.Rows.Count > 0 Then
                Dim rowSubjects() As DataRow = dtTable.Select("CourseSubjectAssessmentId=" & cboAssessment.SelectedValue)
                If rowSubjects.Count > 0 Then
                    Dim rows() As DataRow = dtTable.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & rowSubjects(0)("AssessmentId"))
                    If rows.Count > 0 Then
                        ' Refilling comes before reselecting so that the new subject's
                        ' CourseSubjectAssessmentId is among cboAssessment's values when it is
                        ' assigned.
                        fillAssessment()
                        cboAssessment.SelectedValue = rows(0)("CourseSubjectAssessmentId")
                        ' From here it runs the same term-then-trial cascade as existTerm, keyed
                        ' on the remapped CourseSubjectAssessmentId.
                        If dtTable.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & rows(0)("CourseSubjectAssessmentId") & " AND TermId=" & cboTerm.SelectedValue).Count > 0 Then

                            If dtTable.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & rows(0)("CourseSubjectAssessmentId") & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count > 0 Then
                                getMaxMark()
                            Else
                                fillTrial()
                                uTxtClear(txtMaxMark)
                            End If
                        Else
                            fillTerm()
                            fillTrial()
                            uTxtClear(txtMaxMark)
                        End If
                    Else
                        ' The assessment kind has no row under the new subject, so all three
                        ' dependent lists are refilled and the maximum mark is cleared.
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts the cascade at the term level and takes the current subject and assessment selections
    ''' as given. Unlike existAssessmentId, an empty table still refills term and trial.
    ''' </summary>
    Private Sub existTerm()
        Dim dtTable As New DataTable
        If cboSubject.Items.Count > 1 Then
            dtTable = getSubjectDetails()
            If dtTable.Rows.Count > 0 Then

                If dtTable.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue).Count > 0 Then

                    If dtTable.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count > 0 Then
                        getMaxMark()
                    Else
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            Else
                fillTerm()
                fillTrial()
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks only whether the full combination including the selected trial exists; the other
    ''' selections are taken as they stand.
    ''' </summary>
    Private Sub existTrial()
        Dim dtTable As New DataTable
        If cboSubject.Items.Count > 1 Then
            dtTable = getSubjectDetails()
            If dtTable.Rows.Count > 0 Then

                If dtTable.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count > 0 Then
                    getMaxMark()
                Else
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            Else
                fillTrial()
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub


    Private Sub Check_Grade(ByVal Grade As String, ByVal R As Integer, ByVal Colno As Integer, ByVal Replace As Boolean, ByVal isPastable As Boolean)
        Dim Filtered_rows() As DataRow
        With dgvToolMarkEntry
            ' A lone apostrophe as the grade skips all processing, including the row's average.
            If Grade <> "'" Then
                Dim cell As New DataGridViewComboBoxCell
                cell = .Rows(R).Cells(Colno)
                Dim value As Integer
                Dim colCount As Integer
                colCount = 0
                Dim GradePointSum As Integer
                GradePointSum = 0

                ' getGrade is called before dt is read; the filters below expect dt to have
                ' GradeName, GradeId and GradePoint columns.
                getGrade(Nothing)
                If Not dt Is Nothing Then
                    If dt.Rows.Count <> 0 Then
                        ' Single quotes are doubled so the grade name can sit inside the quoted
                        ' literal of the DataTable filter expression.
                        Filtered_rows = dt.Select("GradeName = '" & Strings.Replace(Grade, "'", "''") & "'")

                        If Replace = True Then 'If Grade is typed
                            If isPastable = True And Filtered_rows.Length <> 0 Then
                                value = Filtered_rows(0).Item("GradeId")
                                .Rows(R).Cells(Colno).Value = value
                                cell.Value = value
                                GradePointSum = GradePointSum + Filtered_rows(0).Item("GradePoint")
                            Else
                                ' -99999 marks a cell holding an unrecognised grade; the summing
                                ' loop below skips such cells.
                                .Rows(R).Cells(Colno).Value = -99999L
                                value = -99999
                                cell.Value = value
                            End If
                        Else 'If Grade is not typed but dt has the value
                            ' When nothing was typed, only a cell currently marked -99999 is
                            ' re-evaluated. For any other cell the method exits, and the row's
                            ' result columns are left untouched.
                            If .Rows(R).Cells(Colno).Value = -99999L Then
                                If isPastable = True And Filtered_rows.Length <> 0 Then
                                    value = Filtered_rows(0).Item("GradeId")
                                    .Rows(R).Cells(Colno).Value = value
                                    cell.Value = value


                                    GradePointSum = GradePointSum + Filtered_rows(0).Item("GradePoint")
                                End If
                            Else
                                Exit Sub
                            End If
                        End If

                    End If
                End If



                ' Adds the grade points of the other grade columns. colCount counts every column
                ' from 5 to colIndex, including the edited one and those marked -99999, so an
                ' unrecognised grade counts as zero in the average.
                For i As Integer = 5 To colIndex Step 1
                    If i <> Colno Then
                        ' Each of these cells is assigned to a variable typed
                        ' DataGridViewComboBoxCell, so columns 5 to colIndex must hold combo box
                        ' cells.
                        cell = .Rows(R).Cells(i)
                        value = CInt(cell.Value)
                        If value <> -99999 Then
                            Filtered_rows = dt.Select("GradeId=" & value)
                            If Filtered_rows.Count > 0 Then
                                GradePointSum += Filtered_rows(0).Item("GradePoint")
                            End If
                        End If
                    End If

                    colCount += 1
                Next

                If GradePointSum <> 0 Then
                    Dim averageGradePoint As Decimal
                    averageGradePoint = GradePointSum / colCount

                    ' Rounds up to the next whole point. Example: grade points 3, 4 and 4 over
                    ' three columns give 11 / 3 = 3.67, which becomes 4.
                    If averageGradePoint = 0 Or (averageGradePoint - Int(averageGradePoint)) > 0 Then
                        averageGradePoint = Int(averageGradePoint) + 1
                    End If

                    ' If no grade has exactly this point value, the result cells keep their
                    ' previous contents.
                    Filtered_rows = dt.Select("GradePoint=" & averageGradePoint)

                    If Filtered_rows.Count > 0 Then
                        .Rows(R).Cells(colIndex + 3).Value = Filtered_rows(0).Item("GradeId")
                        .Rows(R).Cells(colIndex + 4).Value = Filtered_rows(0).Item("GradeName")
                    End If
                Else
                    ' When no column has a recognised grade, the derived GradeId and GradeName are
                    ' blanked.
                    .Rows(R).Cells(colIndex + 3).Value = Nothing
                    .Rows(R).Cells(colIndex + 4).Value = Nothing
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Blank and "." are treated as "no mark yet": they are stored as typed, and the grand total is
    ''' recalculated without the grand-marks check.
    ''' </summary>
    Private Sub CheckMaxMark(ByVal Mark As String, ByVal Rowno As Integer, ByVal ColNo As Integer)

        With dgvToolMarkEntry
            If Mark <> "" And Mark <> "." Then
                ' Numeric text is stored through getTwoDecimals; other text is kept as entered,
                ' although CDec is applied to it further down.
                .Rows(Rowno).Cells(ColNo).Value = IIf(IsNumeric(Mark), getTwoDecimals(CDec(Mark)), Mark)

                ' Unlocks the grade columns on the grid's current row, not necessarily on Rowno.
                For cI As Integer = 5 To colIndex Step 1
                    .CurrentRow.Cells(cI).ReadOnly = False
                Next

                ' Column 4 receives a green "P" as soon as a mark is entered.
                .Rows(Rowno).Cells(4).Value = "P"
                .Rows(Rowno).Cells(4).Style.ForeColor = Color.Green

                valueChanged = True

                ' If findGrandMarks rejects the mark, the cell is emptied and selected again so
                ' the user can re-enter it.
                If findGrandMarks(CDec(Mark), Rowno, ColNo) = False Then
                    Mark = Nothing
                    .Rows(Rowno).Cells(ColNo).Value = Nothing
                    .Rows(Rowno).Cells(ColNo).Selected = True
                End If
            Else
                .Rows(Rowno).Cells(ColNo).Value = Mark

                ' Outside part one and only when entryMethod is "M", the two cells to the right of
                ' the mark are cleared along with it.
                If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                    .Rows(Rowno).Cells(ColNo + 1).Value = Nothing
                    .Rows(Rowno).Cells(ColNo + 2).Value = Nothing
                End If

                calculateGrandTotal(0, True, Rowno, ColNo)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes one cell addressed by rowNum and colNum. HAlign chooses centred versus left
    ''' alignment, and vertical alignment is always centred.
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, ByVal wrap As Boolean, Optional ByVal italics As Boolean = False)

        Dim range As Microsoft.Office.Interop.Excel.Range
        range = xlsheet.Cells(rowNum, colNum)
        If merge = True Then
            range.Merge()
        End If

        If bold = True Then
            range.Font.Bold = True
        End If

        If italics = True Then
            range.Font.Italic = True
        End If

        range.Font.Size = fontSize

        If HAlign Then
            range.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Else
            range.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        End If
        range.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        ' A Nothing value is written as an empty string rather than left unassigned.
        If val Is Nothing Then
            range.Value = ""
        Else
            range.Value = val
        End If

        If wrap Then
            range.WrapText = True
        End If

        ' Drops the local reference to the range once formatting is done.
        range = Nothing
    End Sub

End Class
