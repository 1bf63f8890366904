' Keeps the computed columns of the criteria mark grid in step with typed marks, and reads back
' saved tool and criteria entry ids. A typed mark goes through findGrandMarks, which checks it
' against the maximum in grid row 2 and may set a per-cell grade. It then calls calculateSubTotal
' for the tool's total column and calculateGrandTotal for the four result columns after colIndex.
' When cboPart.Tag equals gcnstPart1Id marks are summed, and when entryMethod is "M" marks sit
' three columns apart and are averaged into a grade point. Row 0 holds tool ids and row 2 maximum
' marks, and student rows start at row 3.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Interaction
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver


    ''' <summary>
    ''' Fills the total column of the tool owning column Colno, for one row. total is the value just
    ''' entered in Colno; that cell is skipped in the loops so total stands in for it. valNothing
    ''' lets a row with no other values clear the result instead of writing zero. A Rowno or Colno
    ''' of 9999 means the current cell.
    ''' </summary>
    Private Sub calculateSubTotal(ByVal total As Decimal, ByVal valNothing As Boolean, Optional ByVal Rowno As Integer = 9999, Optional ByVal Colno As Integer = 9999)

        Dim subTotal As Decimal = 0
        Dim children As Integer = 0
        Dim avgMarks As Decimal
        Dim averMarks As Decimal = 0
        Dim dtTemp As New DataTable
        Dim gdr As DataRow() = Nothing
        Dim fnd As Integer

        If Colno = 9999 Then
            Colno = dgvCriteriaMarkEntry.CurrentCell.ColumnIndex
        End If

        If Rowno = 9999 Then
            Rowno = dgvCriteriaMarkEntry.CurrentCell.RowIndex
        End If

        subTotal = total
        fnd = 0
        With dgvCriteriaMarkEntry
            ' The tool's total column is the dtCriterias row for this tool id with criteria id -1;
            ' if there is no such row, nothing below runs.
            gdr = dtCriterias.Select("CourseSubjectTrialToolId=" & .Rows(0).Cells(Colno).Value & " And CourseSubjectToolCriteriaId=" & -1L)

            Dim FirstCol As Integer
            Dim HasCriteriaCol As Integer
            Dim str As String
            If gdr.Count > 0 Then
                HasCriteriaCol = CInt(gdr(0)("ColIndex"))
                ' The tool's first column comes from dtTools, so its criteria span FirstCol up to
                ' the column before HasCriteriaCol.
                gdr = dtTools.Select("CourseSubjectTrialToolId=" & .Rows(0).Cells(Colno).Value)
                FirstCol = CInt(gdr(0)("ColIndex"))
                If cboPart.Tag = gcnstPart1Id Then
                    For k = FirstCol To HasCriteriaCol - 1
                        str = .Rows(Rowno).Cells(k).Value
                        ' Blank cells add nothing and leave fnd at 0.
                        If Not (IsDBNull(str) Or str Is Nothing Or str = "") Then
                            If k <> Colno Then
                                subTotal = subTotal + Val(.Rows(Rowno).Cells(k).Value)
                                fnd = 1
                            End If
                        End If
                    Next
                ElseIf entryMethod = "M" Then
                    ' Steps by 3 because each criterion mark is followed by its grade id and grade
                    ' name columns, as findGrandMarks writes them at Colno+1 and Colno+2.
                    For indx = FirstCol To HasCriteriaCol - 1 Step 3
                        str = .Rows(Rowno).Cells(indx).Value
                        If Not (IsDBNull(str) Or str Is Nothing Or str = "") Then
                            If indx <> Colno Then
                                subTotal = subTotal + Val(.Rows(Rowno).Cells(indx).Value)
                                fnd = 1
                            End If
                        End If
                        ' Every criterion is counted, blank or not, so blanks lower the average:
                        ' marks 4 and blank give 4 / 2 = 2.
                        children = children + 1
                    Next
                End If

                valueChanged = True
                ' fnd is 0 when no other cell in the span holds a value; with valNothing the
                ' total, and in "M" mode its grade cells, are cleared.
                If fnd = 0 And valNothing = True Then
                    .Rows(Rowno).Cells(HasCriteriaCol).Value = Nothing
                    If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                        .Rows(Rowno).Cells(HasCriteriaCol + 1).Value = Nothing
                        .Rows(Rowno).Cells(HasCriteriaCol + 2).Value = Nothing
                    End If
                Else
                    If cboPart.Tag = gcnstPart1Id Then
                        subTotal = getTwoDecimals(subTotal)
                        .Rows(Rowno).Cells(HasCriteriaCol).Value = subTotal
                    ElseIf entryMethod = "M" Then
                        ' The shown average keeps two decimals, but the grade point rounds up and
                        ' a zero average maps to 1: 7 over 2 criteria shows 3.5 and is graded at
                        ' point 4.
                        avgMarks = subTotal / children
                        If avgMarks = 0 Or avgMarks - Int(avgMarks) > 0 Then
                            averMarks = Int(avgMarks) + 1
                        Else
                            averMarks = avgMarks
                        End If
                        avgMarks = getTwoDecimals(avgMarks)
                        .Rows(Rowno).Cells(HasCriteriaCol).Value = avgMarks
                        Call getGrade(Nothing)
                        ' dt is read right after getGrade(Nothing); the first row with this exact
                        ' GradePoint gives the grade id and name.
                        gdr = dt.Select("GradePoint=" & averMarks)
                        .Rows(Rowno).Cells(HasCriteriaCol + 1).Value = gdr(0)("GradeId")
                        .Rows(Rowno).Cells(HasCriteriaCol + 2).Value = gdr(0)("GradeName")
                    End If
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Fills the grand result columns colIndex+1 to colIndex+4 for one row: total or average,
    ''' percentage, grade id and grade name. Arguments work as in calculateSubTotal, with 9999
    ''' meaning the current cell.
    ''' </summary>
    Private Sub calculateGrandTotal(ByVal total As Decimal, ByVal valNothing As Boolean, Optional ByVal Rowno As Integer = 9999, Optional ByVal Colno As Integer = 9999)

        Dim subTotal As Decimal = 0
        Dim subPercentage As Decimal = 0
        Dim studentTrialIds As New List(Of Long)
        Dim dtTemp As New DataTable
        Dim gdr As DataRow() = Nothing
        Dim gradeName As String
        Dim children As Integer = 0
        Dim fnd As Integer = 0
        Dim avgMarks As Decimal
        Dim averMarks As Decimal = 0

        If Colno = 9999 Then
            Colno = dgvCriteriaMarkEntry.CurrentCell.ColumnIndex
        End If

        If Rowno = 9999 Then
            Rowno = dgvCriteriaMarkEntry.CurrentCell.RowIndex
        End If

        With dgvCriteriaMarkEntry
            If cboPart.Tag = gcnstPart1Id Then
                subTotal = total
                ' In part 1 only columns from 4 to colIndex that appear in editColIndexList are
                ' summed.
                For indx = 4 To colIndex
                    gradeName = .Rows(Rowno).Cells(indx).Value
                    If Not (IsDBNull(gradeName) Or gradeName Is Nothing Or gradeName = "") Then
                        If editColIndexList.Contains(indx) Then
                            If indx <> Colno Then
                                subTotal = subTotal + Val(.Rows(Rowno).Cells(indx).Value)
                                fnd = 1
                            End If
                        End If
                    End If
                Next
            ElseIf entryMethod = "M" Then
                ' total is added only when the edited column is itself a grand column; other
                ' columns count through their grid values.
                If grandColIndexList.Contains(Colno) Then
                    subTotal = total
                End If
                For indx = 4 To colIndex Step 3
                    If grandColIndexList.Contains(indx) Then

                        gradeName = .Rows(Rowno).Cells(indx).Value
                        If Not (IsDBNull(gradeName) Or gradeName Is Nothing Or gradeName = "") Then
                            If indx <> Colno Then
                                subTotal = subTotal + Val(.Rows(Rowno).Cells(indx).Value)
                                fnd = 1
                            End If
                        End If
                        ' As in calculateSubTotal, blank grand columns still count toward the
                        ' divisor.
                        children = children + 1
                    End If
                Next
            End If

            valueChanged = True
            ' With no other values and valNothing set, all four result columns are cleared.
            If fnd = 0 And valNothing = True Then
                .Rows(Rowno).Cells(colIndex + 1).Value = Nothing
                .Rows(Rowno).Cells(colIndex + 2).Value = Nothing
                .Rows(Rowno).Cells(colIndex + 3).Value = Nothing
                .Rows(Rowno).Cells(colIndex + 4).Value = Nothing
            Else
                If cboPart.Tag = gcnstPart1Id Then
                    subTotal = getTwoDecimals(subTotal)
                    .Rows(Rowno).Cells(colIndex + 1).Value = subTotal
                    If Not subTotal = 0 Then
                        ' Percentage is against the maximum in row 2: a total of 45 with maximum
                        ' 60 gives 75. A zero total skips the division.
                        subPercentage = subTotal / .Rows(2).Cells(colIndex + 1).Value * 100
                    Else
                        subPercentage = 0
                    End If
                    subPercentage = ourRound(subPercentage)
                    .Rows(Rowno).Cells(colIndex + 2).Value = subPercentage
                    ' The grade is the band whose MinPercentage to MaxPercentage range holds the
                    ' rounded percentage.
                    gdr = getGrade(Nothing).Select("MinPercentage<=" & subPercentage & " And MaxPercentage>=" & subPercentage)
                ElseIf entryMethod = "M" Then
                    ' Here subPercentage holds the rounded-up grade point, not a percentage, and
                    ' is matched against GradePoint.
                    avgMarks = subTotal / children
                    If avgMarks = 0 Or avgMarks - Int(avgMarks) > 0 Then
                        subPercentage = Int(avgMarks) + 1
                    Else
                        subPercentage = avgMarks
                    End If
                    avgMarks = getTwoDecimals(avgMarks)
                    .Rows(Rowno).Cells(colIndex + 1).Value = avgMarks
                    Call getGrade(Nothing)
                    gdr = dt.Select("GradePoint=" & subPercentage)
                End If

                ' Grade cells change only when a grade matched; otherwise earlier values stay.
                If gdr IsNot Nothing AndAlso gdr.Count > 0 Then
                    .Rows(Rowno).Cells(colIndex + 3).Value = gdr(0)("GradeId")
                    .Rows(Rowno).Cells(colIndex + 4).Value = gdr(0)("GradeName")
                End If
            End If

        End With
    End Sub


    ''' <summary>
    ''' Checks a typed mark against the column maximum in row 2, then recalculates the tool total
    ''' and grand total for the row. Returns True when the mark is within the maximum.
    ''' </summary>
    Private Function findGrandMarks(ByVal currentCellVal As Decimal, Optional ByVal Rowno As Integer = 9999, Optional ByVal Colno As Integer = 9999) As Boolean
        Dim marks As Decimal
        Dim gds As DataRow()
        Dim grd As Integer
        Dim dtTemp As New DataTable

        If Colno = 9999 Then
            Colno = dgvCriteriaMarkEntry.CurrentCell.ColumnIndex
        End If

        If Rowno = 9999 Then
            Rowno = dgvCriteriaMarkEntry.CurrentCell.RowIndex
        End If

        ' Over the maximum, e.g. 12 where row 2 holds 10, the totals are recalculated with 0 in
        ' place of the mark and False is returned; the cell itself is not changed here.
        If Val(currentCellVal) <= Val(dgvCriteriaMarkEntry.Rows(2).Cells(Colno).Value) Then ' Total Value >= Max. Marks
            marks = Val(currentCellVal)
            ' Per-criterion grade cells are set only outside part 1 in "M" mode, using the same
            ' round-up rule as the averages: 2.4 becomes point 3.
            If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                If marks = 0 Or marks - Int(marks) > 0 Then
                    grd = Int(marks) + 1
                Else
                    grd = marks
                End If

                Call getGrade(Nothing)

                gds = dt.Select("GradePoint=" & grd)
                If gds.Count > 0 Then
                    dgvCriteriaMarkEntry.Rows(Rowno).Cells(Colno + 1).Value = gds(0)("GradeId")
                    dgvCriteriaMarkEntry.Rows(Rowno).Cells(Colno + 2).Value = gds(0)("GradeName")
                End If
            End If
            Call calculateSubTotal(marks, False, Rowno, Colno)
            Call calculateGrandTotal(marks, False, Rowno, Colno)
            findGrandMarks = True
        Else
            marks = 0
            Call calculateSubTotal(marks, False, Rowno, Colno)
            Call calculateGrandTotal(marks, False, Rowno, Colno)
            findGrandMarks = False
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as any student row has a grand result. In "M" mode that is the average
    ''' column colIndex+1, otherwise the grade id column colIndex+3.
    ''' </summary>
    Private Function isValidEntry(ByVal dataExistCheck As Integer) As Boolean

        With dgvCriteriaMarkEntry
            ' Rows 0 to 2 are header rows, so the scan starts at row 3.
            For i = 3 To .Rows.Count - 1
                If entryMethod = "M" Then
                    If .Rows(i).Cells(colIndex + 1).Value Is Nothing Then

                    Else
                        isValidEntry = True
                        Exit Function
                    End If
                Else
                    If Not IsNothing(.Rows(i).Cells(colIndex + 3).Value) Then
                        isValidEntry = True
                        Exit Function
                    End If
                End If
            Next
        End With
        ' The message and focus move happen only when dataExistCheck is 1; any other value returns
        ' False silently.
        If dataExistCheck = 1 Then
            uMsgE("No data to save")
            btnSave.Focus()
            isValidEntry = False
        Else
            isValidEntry = False
        End If
    End Function

    ''' <summary>
    ''' Returns the saved tool entry rows for the selected trial, subject, division and, when
    ''' cboOption is enabled, option. The query runs inside tranObj.
    ''' </summary>
    Private Function getToolMarkDetails(ByVal tranObj As OleDbTransaction) As DataTable
        ' Runs before the query text is built, since the WHERE clause reads courseSubjectTrialId.
        Call getCourseSubjectTrialId(tranObj)

        ' Joins trial entries to their entered-by rows, trial details and tool details, so each
        ' row links a tool detail id to its trial detail and tool.
        Dim str As String = "Select USAToolMarkEntryDet.ToolEntryDetId, USAToolMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.CourseSubjectTrialToolId " _
         & " FROM USATrialMarkEntry INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet On USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)" _
         & " INNER JOIN  USAToolMarkEntryDet On USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId)" _
         & " On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId " _
         & " WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId _
         & " And USATrialMarkEntry.CourseSubjectId=" & cboSubject.SelectedValue & " And USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue

        If cboOption.Enabled Then
            str = str & " And USATrialEntryBy.SubjectId =" & cboOption.SelectedValue
        End If

        ' The query runs on conSchool under the same transaction.
        getToolMarkDetails = getDataTable(str, conSchool, tranObj)
    End Function
    ''' <summary>
    ''' Same filters as getToolMarkDetails, one level deeper: returns trial, tool and criteria entry
    ''' ids, one row per saved criteria entry.
    ''' </summary>
    Private Function getCriteriaMarkDetails(ByVal tranObj As OleDbTransaction) As DataTable

        Call getCourseSubjectTrialId(tranObj)

        ' The WHERE clause opens an outer parenthesis that is left unclosed so the optional option
        ' filter can be placed inside it.
        Dim str As String = "Select USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USAToolMarkEntryDet.CourseSubjectTrialToolId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId " _
             & " FROM(USATrialMarkEntry INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN " _
              & " (USATrialMarkEntryDet INNER JOIN (USAToolMarkEntryDet INNER JOIN USACriteriaMarkEntryDet On USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) On " _
            & " USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " _
            & " WHERE(((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USATrialMarkEntry.CourseSubjectId) =" & cboSubject.SelectedValue _
            & ") And " _
            & " ((USATrialEntryBy.DivisionId) =" & cboDivision.SelectedValue & ")"

        If cboOption.Enabled Then
            str = str & " And ((USATrialEntryBy.SubjectId) =" & cboOption.SelectedValue & ")"
        End If

        ' Closes the outer WHERE parenthesis, whether or not the option filter was added.
        str = str & ")"

        getCriteriaMarkDetails = getDataTable(str, conSchool, tranObj)
    End Function

End Class
