' Keeps each row's grade and summary cells in the mark-entry grid up to date as marks are entered.
' findGrandMarks checks a mark against the maximum held in grid row 1 and, outside part 1 under
' entry method "M", writes that subject's grade; it then hands the mark to calculateGrandTotal to
' refresh the row's summary cells. That routine either sums the marks into a percentage (part 1)
' or averages every third column (method "M"), and then matches a grade from the table getGrade
' loads into the shared field dt. The value 9999 for a row or column means "use the grid's current
' cell".
Imports System.Data.OleDb
Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Records the row in ColourRow and paints every cell of it with one fixed highlight colour.
    ''' </summary>
    Private Sub SetSelectionColor(rowIndex As Integer)
        With dgvToolMarkEntry
            ColourRow = rowIndex

            For j As Integer = 0 To .Columns.Count - 1
                .Rows(rowIndex).Cells(j).Style.BackColor = System.Drawing.Color.FromArgb(174, 242, 229)
            Next j
        End With
    End Sub

    ''' <summary>
    ''' Calls getPartId with the same transaction first, then loads the grade bands for gradeTypeId
    ''' into the shared field dt, which callers filter afterwards with Select.
    ''' </summary>
    Private Function getGrade(Optional tranObj As OleDbTransaction = Nothing) As DataTable
        getPartId(tranObj)
        Dim sql As String = "SELECT GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, " _
                    & "USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage " _
                    & " FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & gradeTypeId
        dt = getDataTable(sql, conSchool, tranObj)
        Return dt
    End Function
    ''' <summary>
    ''' Returns True when the mark is accepted; the summary cells are recalculated either way.
    ''' </summary>
    Private Function findGrandMarks(currentCellVal As Decimal, Optional Rowno As Integer = 9999, Optional Colno As Integer = 9999) As Boolean
        Dim dtItem As New DataTable
        Dim currentMark As Decimal

        If Colno = 9999 Then
            Colno = dgvToolMarkEntry.CurrentCell.ColumnIndex
        End If

        If Rowno = 9999 Then
            Rowno = dgvToolMarkEntry.CurrentCell.RowIndex
        End If

        ' Row 1 of the grid holds each column's maximum mark, so a mark above it is rejected.
        If Val(currentCellVal) <= Val(dgvToolMarkEntry.Rows(1).Cells(Colno).Value) Then
            currentMark = Val(currentCellVal)
            'PART 01 EXAM CHECK FOR THE GRADE
            If (cboPart.Tag <> gcnstPart1Id And entryMethod = "M") Then
                Dim gradePoint As Integer
                ' Int floors, so any fraction rounds up to the next grade point: 3.2 gives 4, 3
                ' gives 3, and 0 gives 1.
                If currentMark = 0 Or currentMark - Int(currentMark) > 0 Then 'got to give the upper mark
                    gradePoint = CInt(Int(currentMark) + 1)

                Else
                    gradePoint = currentMark
                End If

                getGrade()
                'check the current mark against the Grade point
                Dim dr() As DataRow = dt.Select("GradePoint=" & gradePoint)
                If dr.Count > 0 Then
                    If Rowno.ToString IsNot Nothing Then 'ADD THE GRADE BY GETTING CORRECT ROW NO
                        ' Each subject occupies three columns: the mark, then the grade name, then
                        ' the grade id.
                        dgvToolMarkEntry.Rows(Rowno).Cells(Colno + 1).Value = dr(0)("GradeName")
                        dgvToolMarkEntry.Rows(Rowno).Cells(Colno + 2).Value = dr(0)("GradeId")
                    Else
                        dgvToolMarkEntry.CurrentRow.Cells(Colno + 1).Value = dr(0)("GradeName")
                        dgvToolMarkEntry.CurrentRow.Cells(Colno + 2).Value = dr(0)("GradeId")
                    End If
                End If
            End If
            ' The new mark is passed in as the starting total because the edited cell is skipped
            ' when the row is summed.
            calculateGrandTotal(currentMark, False, Rowno, Colno)
            Return True
        Else
            ' Nothing for a Decimal is 0, so the rejected mark adds nothing to the total.
            currentMark = Nothing
            calculateGrandTotal(currentMark, IIf(Colno = 9999, False, True), Rowno, Colno)
            Return False
        End If
    End Function


    ''' <summary>
    ''' total is the mark being entered; valNothing allows the summary cells to be cleared when no
    ''' other mark is present in the row.
    ''' </summary>
    Private Sub calculateGrandTotal(total As Decimal, valNothing As Boolean, Optional Rowno As Integer = 9999, Optional ColNo As Integer = 9999)
        Dim grandTotal, percentage As Decimal
        grandTotal = 0
        percentage = 0
        Dim dtItem As New DataTable
        Dim gradeRecord() As DataRow
        grandTotal = total

        Dim markRowCount As Integer = 0
        Dim noOfIems As Integer = 0

        With dgvToolMarkEntry
            Dim avgMark, midPointMark As Decimal

            If Rowno = 9999 Then Rowno = .CurrentRow.Index
            If ColNo = 9999 Then ColNo = .CurrentCell.ColumnIndex

            If cboPart.Tag = gcnstPart1Id Then
                ' In part 1, every column from 5 up to colIndex is a mark column.
                For i As Integer = 5 To colIndex
                    'check whether the particular cell is empty or not
                    If Not (IsDBNull(dgvToolMarkEntry.Rows(Rowno).Cells(i).Value) _
                            Or dgvToolMarkEntry.Rows(Rowno).Cells(i).Value Is Nothing) Then
                        If dgvToolMarkEntry.Rows(Rowno).Cells(i).Value.ToString <> "" Then
                            ' The edited column is left out because its value already arrived
                            ' through total.
                            If i <> ColNo Then
                                grandTotal += Val(dgvToolMarkEntry.Rows(Rowno).Cells(i).Value)
                                markRowCount = 1
                            End If
                        End If
                    End If

                Next
            ElseIf entryMethod = "M" Then
                ' Here marks sit in every third column, and noOfIems counts each subject slot,
                ' including empty ones. For example, with colIndex 11 the columns are 5, 8 and 11;
                ' marks of 4 and 5 with one empty slot average to 3.
                For i As Integer = 5 To colIndex Step 3
                    'check whether the particular cell is empty or not
                    If Not (IsDBNull(dgvToolMarkEntry.Rows(Rowno).Cells(i).Value) _
                            Or dgvToolMarkEntry.Rows(Rowno).Cells(i).Value Is Nothing) Then
                        If dgvToolMarkEntry.Rows(Rowno).Cells(i).Value.ToString <> "" Then
                            If i <> ColNo Then
                                grandTotal += Val(dgvToolMarkEntry.Rows(Rowno).Cells(i).Value)
                                markRowCount = 1
                            End If
                        End If
                    End If
                    noOfIems += 1

                Next
            End If

            valueChanged = True
            ' markRowCount is set only when some other column holds a mark; otherwise the four
            ' summary cells after colIndex are emptied.
            If markRowCount = 0 And valNothing Then
                dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 1).Value = Nothing
                dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 2).Value = Nothing
                dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 3).Value = Nothing
                dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 4).Value = Nothing
            Else
                If cboPart.Tag = gcnstPart1Id Then
                    dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 1).Value = grandTotal

                    If grandTotal <> 0 Then
                        ' Row 1 of the total column holds the maximum total: 45 out of 60 gives
                        ' 75.
                        percentage = (grandTotal / dgvToolMarkEntry.Rows(1).Cells(colIndex + 1).Value) * 100
                    Else
                        percentage = Nothing
                    End If
                    percentage = ourRound(CDbl(percentage))
                    dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 2).Value = percentage

                    'Find Gradepoint and the grade of the percentage
                    getGrade()
                    ' Chooses the band whose percentage range contains the rounded percentage.
                    gradeRecord = dt.Select("MinPercentage<=" & percentage & " And MaxPercentage>=" & percentage)
                ElseIf entryMethod = "M" Then
                    avgMark = grandTotal / noOfIems

                    ' Same rounding up as in findGrandMarks, so an average of 3.5 is graded as
                    ' point 4 while 3.5 is still shown.
                    If avgMark = 0 Or avgMark - Int(avgMark) > 0 Then 'got to give the upper mark
                        midPointMark = Int(avgMark) + 1
                    Else
                        midPointMark = avgMark
                    End If

                    avgMark = getTwoDecimals(avgMark)
                    dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 1).Value = avgMark

                    getGrade()
                    'check the current mark against the Grade point
                    gradeRecord = dt.Select("GradePoint=" & midPointMark)
                End If

                If gradeRecord.Count > 0 Then
                    ' In the summary cells the id comes before the name, which is the reverse of
                    ' the per-subject columns.
                    dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 3).Value = gradeRecord(0)("GradeId")
                    dgvToolMarkEntry.Rows(Rowno).Cells(colIndex + 4).Value = gradeRecord(0)("GradeName")
                End If
            End If

        End With

    End Sub
End Class
