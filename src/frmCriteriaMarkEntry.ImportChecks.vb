' Validates an Excel worksheet before its marks are imported into the criteria mark-entry grid,
' and asks before existing grid scores are overwritten. validImport runs every sheet check in
' turn. Each check compares the sheet with the grid, dtTools/dtCriterias or editColIndexList, and
' marks offending cells in the sheet with a red bold font, or a patterned fill when the cell is
' empty. The messages are gathered in the shared strError field and shown together in one error
' box. Sheet row 4 holds the headers, row 5 the criteria names and row 7 onward the students,
' matching grid rows from 3.
Imports System.IO
Imports System.Linq
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Editing"
    ''' <summary>
    ''' Returns True when the grid can be overwritten: either isValidEntry(0) reports no entries, or
    ''' the user answers Yes to the replace prompt. Only No returns False.
    ''' </summary>
    Private Function validReplace() As Object
        If isValidEntry(0) = True Then
            If MessageBox.Show("Some of the cells have score entry. Are you sure you want to replace it.?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function
#End Region
#Region "Import Excel"
    ''' <summary>
    ''' Accepts the sheet only when A4 and B4 hold the exact header texts; any other layout shows an
    ''' error and returns False.
    ''' </summary>
    Private Function checkValidExcel(ByVal xlSheet As Excel.Worksheet)
        If xlSheet.UsedRange.Range("A4").Value = "Class No." And xlSheet.UsedRange.Range("B4").Value = "Name" Then
            Return True
        Else
            uMsgE("Invalid excel file")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Counts grid student rows from row 3 up to the first empty admission number. The sheet's used
    ''' rows minus 6 header rows must equal that count. For example, 30 students need a used range
    ''' of 36 rows.
    ''' </summary>
    Private Function misMatchInRowCount(ByVal xlSheet As Excel.Worksheet)
        Dim xlRowCount As Integer = 0
        For i As Integer = 3 To dgvCriteriaMarkEntry.Rows.Count - 1 Step 1
            If String.IsNullOrEmpty(dgvCriteriaMarkEntry.Rows(i).Cells(cxAdmissionNo).Value) = True Then
                Exit For
            Else
                xlRowCount = xlRowCount + 1
            End If
        Next
        If xlRowCount <> xlSheet.UsedRange.Rows.Count - 6 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Part 1 sheets carry two extra non-mark columns and other parts carry one, so the expected
    ''' column count is the editable-column count plus 2 or plus 1.
    ''' </summary>
    Private Function misMatchInColumnCount(ByVal xlSheet As Excel.Worksheet)
        If cboPart.Tag = gcnstPart1Id Then
            If editColIndexList.Count + 2 <> xlSheet.UsedRange.Columns.Count Then
                Return True
            Else
                Return False
            End If
        Else
            If editColIndexList.Count + 1 <> xlSheet.UsedRange.Columns.Count Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' j tracks the sheet column, starting at C. Each tool row other than -1 is checked against row
    ''' 4 at column j. Each of its criteria other than -1 is checked against row 5 and advances j by
    ''' one. A tool with no criteria still takes one column. So a tool with three criteria spans C
    ''' to E, and its name is compared only in C.
    ''' </summary>
    Private Function misMatchInToolOrder(ByVal xlSheet As Excel.Worksheet)
        Dim expVal As Integer = 0
        Dim drCriteria() As DataRow
        With xlSheet
            Dim j As Integer = 3
            ' Any runtime error jumps to ErrHandler, which also runs after a normal finish with
            ' Err.Number 0.
            On Error GoTo ErrHandler
            For i As Integer = 0 To dtTools.Rows.Count - 1 Step 1
                If dtTools.Rows(i).Item("CourseSubjectTrialToolId") <> -1 Then
                    If dtTools.Rows(i).Item("ToolName") <> .Cells(4, j).value.ToString Then
                        expVal = 1
                        If .Cells(4, j).value IsNot Nothing Then
                            .Range(Alphabet(j - 1) + 4.ToString).Font.Color = ColorTranslator.ToOle(Color.Red)
                            'For Bold
                            .Cells(4, j).Font.Bold = True
                        Else
                            .Range(Alphabet(j - 1) + j.ToString).Interior.ColorIndex = 3
                            .Range(Alphabet(j - 1) + j.ToString).Interior.Pattern = Excel.XlPattern.xlPatternChecker
                        End If
                    End If
                    drCriteria = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(i).Item("CourseSubjectTrialToolId"))
                    If drCriteria.Count > 0 Then
                        For k As Integer = 0 To drCriteria.Count - 1 Step 1
                            If drCriteria(k).Item("CourseSubjectToolCriteriaId") <> -1 Then
                                If drCriteria(k).Item("CriteriaName") <> .Cells(5, j).value.ToString Then
                                    expVal = 1
                                    If .Cells(5, j).value IsNot Nothing Then
                                        .Range(Alphabet(j - 1) + 5.ToString).Font.Color = ColorTranslator.ToOle(Color.Red)
                                        'For Bold
                                        .Cells(5, j).Font.Bold = True
                                    Else
                                        .Range(Alphabet(j - 1) + j.ToString).Interior.ColorIndex = 3
                                        .Range(Alphabet(j - 1) + j.ToString).Interior.Pattern = Excel.XlPattern.xlPatternChecker
                                    End If
                                End If
                                j = j + 1
                            End If
                        Next
                    Else
                        j = j + 1
                    End If
                End If

            Next
        End With
ErrHandler:
        ' Error 91 is treated as a mismatch, as when a header cell is empty and its value has no
        ' ToString target.
        If Err.Number = 91 Then
            expVal = 1
        End If
        If expVal = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Grid row i pairs with sheet row i + 4. Names are compared trimmed and upper-cased, so case
    ''' and outer spaces are ignored.
    ''' </summary>
    Private Function mismatchInStudentName(ByVal xlsheet As Excel.Worksheet)
        Dim flgError As Integer = 0
        With xlsheet
            For i As Integer = 3 To dgvCriteriaMarkEntry.Rows.Count - 1 Step 1
                If UCase(Trim(dgvCriteriaMarkEntry.Rows(i).Cells(cxName).Value)) <> UCase(Trim(.Cells(i + 4, 2).value)) Then
                    flgError = 1
                    ' An empty sheet name gets a patterned fill, since a red font would not show.
                    ' A differing name is shown in red bold instead.
                    If String.IsNullOrEmpty(Trim(.Cells(i + 4, 2).value)) Then
                        .Range("B" & i + 4).Interior.ColorIndex = 3
                        .Range("B" & i + 4).Interior.Pattern = Excel.XlPattern.xlPatternChecker
                    Else
                        .Range("B" & i + 4).Font.Color = ColorTranslator.ToOle(Color.Red)
                        'For Bold
                        .Cells(i + 4, 2).Font.Bold = True
                    End If
                End If
            Next
        End With
        If flgError = 1 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Runs only when entryMethod is "M". Empty cells pass; any other cell that IsNumeric rejects
    ''' is flagged. It scans from column C to the last used column for each student row.
    ''' </summary>
    Private Function checkDecimalMark(ByVal xlsheet As Excel.Worksheet)
        Dim flgError As Integer = 0
        With xlsheet
            If entryMethod = "M" Then
                For i As Integer = 3 To dgvCriteriaMarkEntry.Rows.Count - 1 Step 1
                    For j As Integer = 3 To xlsheet.UsedRange.Columns.Count Step 1
                        If .Cells(i + 4, j).value IsNot Nothing Then
                            If IsNumeric(.Cells(i + 4, j).value) Then
                            Else
                                .Range(Alphabet(j - 1) + (i + 4).ToString).Font.Color = ColorTranslator.ToOle(Color.Red)
                                'For Bold
                                .Cells(i + 4, j).Font.Bold = True
                                flgError = 1
                            End If
                        End If
                    Next
                Next
            End If
        End With
        If flgError = 1 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Splits the cell text on '.' and flags it when the fractional part has more than two digits.
    ''' For example, "12.345" gives "12" and "345" and is flagged, "12.5" passes, and "12" has no
    ''' second part and is skipped.
    ''' </summary>
    Private Function decimalPlaceGreaterThan2(ByVal xlSheet As Excel.Worksheet)
        Dim vStrval() As String
        Dim flgError As Integer = 0
        With xlSheet
            If entryMethod = "M" Then
                For i As Integer = 3 To dgvCriteriaMarkEntry.Rows.Count - 1 Step 1
                    For j As Integer = 3 To xlSheet.UsedRange.Columns.Count Step 1
                        If .Cells(i + 4, j).value IsNot Nothing Then
                            vStrval = CStr(.Cells(i + 4, j).value).Split("."c)
                            If vStrval.Length = 2 Then
                                If vStrval(1).Length > 2 Then
                                    .Range(Alphabet(j - 1) + (i + 4).ToString).Font.Color = ColorTranslator.ToOle(Color.Red)
                                    'For Bold
                                    .Cells(i + 4, j).Font.Bold = True
                                    flgError = 1
                                End If
                            End If

                        End If

                    Next
                Next
            End If
        End With
        If flgError = 1 Then
            Return True
        End If
        Return False
    End Function
    Private Function maxMarkChecking(ByVal xlSheet As Excel.Worksheet)
        Dim flgError As Integer = 0
        Dim colIndex As Integer
        With xlSheet
            If entryMethod = "M" Then
                ' Student rows start at sheet row 7, and the scan runs to the used-range row
                ' count.
                For i As Integer = 7 To .UsedRange.Rows.Count Step 1
                    colIndex = 0
                    For j As Integer = 3 To .UsedRange.Columns.Count Step 1
                        ' colIndex advances for every column, empty or not, so sheet column j
                        ' always maps to editColIndexList(j - 3). Columns past the list's end are
                        ' not checked.
                        If .Cells(i, j).value IsNot Nothing AndAlso colIndex < editColIndexList.Count Then
                            ' Grid row 2 holds each column's maximum mark. Val turns text into its
                            ' leading number, so "abc" compares as 0 and is never above the
                            ' maximum.
                            If Val(.Cells(i, j).value) > Val(dgvCriteriaMarkEntry.Rows(2).Cells(editColIndexList.Item(colIndex)).Value) Then
                                .Range(Alphabet(j - 1) + (i).ToString).Font.Color = ColorTranslator.ToOle(Color.Red)
                                'For Bold
                                .Cells(i, j).Font.Bold = True
                                flgError = 1
                            End If
                        End If
                        colIndex = colIndex + 1
                    Next
                Next
            End If
        End With
        If flgError = 1 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Flags any filled mark cell from row 7 and column C onward whose Val is below zero. It
    ''' applies only in the "M" entry method.
    ''' </summary>
    Private Function NegativeValuesChecking(ByVal xlSheet As Excel.Worksheet)
        Dim flgError As Integer = 0
        With xlSheet
            If entryMethod = "M" Then
                For i As Integer = 7 To xlSheet.UsedRange.Rows.Count Step 1
                    For j As Integer = 3 To xlSheet.UsedRange.Columns.Count Step 1
                        If .Cells(i, j).value IsNot Nothing Then
                            If Val(.Cells(i, j).value) < 0 Then
                                .Range(Alphabet(j - 1) + (i).ToString).Font.Color = ColorTranslator.ToOle(Color.Red)
                                'For Bold
                                .Cells(i, j).Font.Bold = True
                                flgError = 1
                            End If
                        End If
                    Next
                Next
            End If
        End With
        If flgError = 1 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Every check runs even after one fails, so all offending cells are marked in the sheet at
    ''' once. The tool-order check runs last, and strError is cleared first so earlier imports add
    ''' nothing.
    ''' </summary>
    Private Function validImport(ByVal xlSheet As Excel.Worksheet)
        Dim msgHeader As String = "Importing violated "
        strError = String.Empty
        If misMatchInRowCount(xlSheet) Then
            strError = strError & "* Mismatch in Row count " & vbNewLine
        End If
        If misMatchInColumnCount(xlSheet) Then
            strError = strError & "* Mismatch in Column count " & vbNewLine
        End If
        If mismatchInStudentName(xlSheet) Then
            strError = strError & "* Mismatch in student name " & vbNewLine
        End If
        If checkDecimalMark(xlSheet) Then
            strError = strError & "* Non Numeric values not allowed " & vbNewLine
        End If
        If decimalPlaceGreaterThan2(xlSheet) Then
            strError = strError & "* Decimal place must be less than or equal to 2 " & vbNewLine
        End If

        If maxMarkChecking(xlSheet) Then
            strError = strError & "* Mark  must be less than or equal to Max Mark " & vbNewLine
        End If
        If NegativeValuesChecking(xlSheet) Then
            strError = strError & "* Negative values not allowed " & vbNewLine
        End If
        If misMatchInToolOrder(xlSheet) Then
            strError = strError & "* Tool or Criteria order different " & vbNewLine
        End If
        ' Any gathered message blocks the import. The header and the full list are shown in one
        ' error box.
        If Not String.IsNullOrEmpty(strError) Then
            uMsgE(msgHeader & vbNewLine & strError)
            Return False
        End If
        Return True
    End Function
#End Region

End Class
