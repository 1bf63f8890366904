' Checks an Excel worksheet of marks before it is imported into dgvToolMarkEntry, and marks every
' offending cell in the sheet itself. Each check scans one rule, colours bad cells red and bold,
' or fills empty required cells with a red checker pattern, and returns True if it found any
' fault. validImport runs all the checks in a fixed order, builds strError from their results and
' shows a single message. The sheet layout follows the form's state: when cboPart.Tag equals
' gcnstPart1Id, marks start in column D; when entryMethod is "M", they start in column C. In both
' layouts tool headers sit in row 4 and student rows start at row 6.
Imports System.Reflection
Imports Microsoft.Office.Interop

Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Returns True when any mark has more than two digits after the point, for example "12.345"
    ''' splits into "12" and "345", and 3 &gt; 2 flags it, while "12.5" passes. A value with no
    ''' point, or with several points, is not flagged here. When neither layout branch applies,
    ''' nothing is scanned and the result is False.
    ''' </summary>
    Private Function decimalPlaceGreaterThan2(ByVal xlSheet As Excel.Worksheet)
        Dim iRow, iCol As Integer

        Dim k As Integer = 0
        Dim xlWorkSheet As Excel.Worksheet = xlSheet
        Dim xlList As String()
        If cboPart.Tag = gcnstPart1Id Then

            ' Index i is checked at sheet row i + 5, so index 1 maps to the first student row 6.
            For iRow = 1 To dgvToolMarkEntry.Rows.Count - 1
                For iCol = 4 To xlSheet.UsedRange.Columns.Count
                    If xlWorkSheet.Cells(iRow + 5, iCol).value IsNot Nothing Then

                        xlList = CStr(xlWorkSheet.Cells(iRow + 5,
                                                   iCol).value).Split(".")

                        If xlList.Length = 2 AndAlso
                           xlList(1).Length > 2 Then

                            ' Arithmetic binds tighter than &, so iRow + 5 is added before it is
                            ' joined to the column text, for example "D" & 6 rather than "D" &
                            ' "15".
                            xlWorkSheet.Range(Alphabet(iCol - 1) & iRow + 5,
                                              Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                            xlWorkSheet.Cells(iRow + 5, iCol).Font.Bold = True
                            k = 1
                        End If

                    End If
                Next
            Next
        ElseIf entryMethod = "M" Then

            ' Same scan as the first branch, but the marks start one column earlier, at column C.
            For iRow = 1 To dgvToolMarkEntry.Rows.Count - 1
                For iCol = 3 To xlSheet.UsedRange.Columns.Count
                    If xlWorkSheet.Cells(iRow + 5, iCol).value IsNot Nothing Then
                        xlList = CStr(xlWorkSheet.Cells(iRow + 5,
                                                   iCol).value).Split(".")

                        If xlList.Length = 2 AndAlso
                           xlList(1).Length > 2 Then

                            xlWorkSheet.Range(Alphabet(iCol - 1) & iRow + 5,
                                              Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                            xlWorkSheet.Cells(iRow + 5, iCol).Font.Bold = True
                            k = 1

                        End If

                    End If
                Next
            Next

        End If
        xlWorkSheet = Nothing

        If k = 1 Then
            decimalPlaceGreaterThan2 = True
        Else
            decimalPlaceGreaterThan2 = False
        End If
    End Function
    ''' <summary>
    ''' Returns True when a mark is greater than the limit in row 1 of the grid for its tool. Val
    ''' turns text that does not start with a number into 0, so such cells never exceed a limit
    ''' here. The scan covers every sheet row from 6 to the last row of the used range.
    ''' </summary>
    Private Function maxMarkChecking(ByVal xlSheet As Excel.Worksheet)

        Dim k As Integer = 0
        Dim xlWorkSheet As Excel.Worksheet = xlSheet
        Dim iRow, iCol, ik As Integer
        If cboPart.Tag = gcnstPart1Id Then

            For iRow = 6 To xlWorkSheet.UsedRange.Rows.Count
                ' ik is the grid column that holds the limit for the current sheet column, and it
                ' is reset for each sheet row. Here sheet column 4 pairs with grid column 5,
                ' column 5 with grid column 6, and so on.
                ik = 5
                For iCol = 4 To xlSheet.UsedRange.Columns.Count
                    If xlWorkSheet.Cells(iRow, iCol).value IsNot Nothing AndAlso
                       Val(xlWorkSheet.Cells(iRow, iCol).value) > Val(dgvToolMarkEntry.Rows(1).Cells(ik).Value) Then
                        xlWorkSheet.Range(Alphabet(iCol - 1) & iRow,
                                          Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlWorkSheet.Cells(iRow, iCol).Font.Bold = True


                        k = 1
                    End If
                    ik = ik + 1
                Next
            Next
        ElseIf entryMethod = "M" Then
            For iRow = 6 To xlSheet.UsedRange.Rows.Count
                ' In this layout each tool takes three grid columns, so sheet column 3 pairs with
                ' grid column 5, column 4 with grid column 8, and so on.
                ik = 5
                For iCol = 3 To xlWorkSheet.UsedRange.Columns.Count
                    If xlWorkSheet.Cells(iRow, iCol).value IsNot Nothing AndAlso
                        Val(xlWorkSheet.Cells(iRow, iCol).value) > Val(dgvToolMarkEntry.Rows(1).Cells(ik).Value) Then

                        xlWorkSheet.Range(Alphabet(iCol - 1) & iRow,
                                          Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlWorkSheet.Cells(iRow, iCol).Font.Bold = True


                        k = 1
                    End If
                    ik = ik + 3
                Next
            Next

        End If
        xlWorkSheet = Nothing
        If k = 1 Then
            maxMarkChecking = True
        Else
            maxMarkChecking = False
        End If
    End Function
    ''' <summary>
    ''' Returns True when any cell's Val is below zero, for example "-2" gives -2 and is flagged.
    ''' The scan starts at row 5, one row earlier than the other mark checks.
    ''' </summary>
    Private Function NegativeValuesChecking(ByVal xlSheet As Excel.Worksheet)

        Dim k As Integer = 0
        Dim xlWorksheet As Excel.Worksheet = xlSheet
        Dim iRow, iCol As Integer
        If cboPart.Tag = gcnstPart1Id Then

            For iRow = 5 To xlSheet.UsedRange.Rows.Count
                For iCol = 4 To xlSheet.UsedRange.Columns.Count
                    If xlWorksheet.Cells(iRow, iCol).value IsNot Nothing Then
                        If Val(xlWorksheet.Cells(iRow, iCol).value) < 0 Then
                            xlWorksheet.Range(Alphabet(iCol - 1) & iRow,
                                              Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                            xlWorksheet.Cells(iRow, iCol).Font.Bold = True
                            k = 1
                        End If

                    End If
                Next
            Next
        ElseIf entryMethod = "M" Then
            For iRow = 5 To xlSheet.UsedRange.Rows.Count
                For iCol = 3 To xlSheet.UsedRange.Columns.Count
                    If xlWorksheet.Cells(iRow, iCol).value IsNot Nothing Then
                        If Val(xlWorksheet.Cells(iRow, iCol).value) < 0 Then
                            xlWorksheet.Range(Alphabet(iCol - 1) & iRow,
                                              Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                            xlWorksheet.Cells(iRow, iCol).Font.Bold = True
                            k = 1

                        End If

                    End If
                Next
            Next
        End If
        xlWorksheet = Nothing

        If k = 1 Then

            NegativeValuesChecking = True
        Else
            NegativeValuesChecking = False
        End If

    End Function
    ''' <summary>
    ''' Column C holds attendance and is checked only for the gcnstPart1Id layout; every other
    ''' layout returns False. "P", "A", "p" and "a" are accepted. Any other value is made red and
    ''' bold, and an empty cell gets a red checker fill, because a blank has no font colour to show.
    ''' </summary>
    Private Function AttendanceChecking(ByVal xlSheet As Excel.Worksheet)

        Dim k As Integer = 0
        Dim xlWorksheet As Excel.Worksheet = xlSheet
        If cboPart.Tag = gcnstPart1Id Then

            For iRow = 6 To xlSheet.UsedRange.Rows.Count
                If xlWorksheet.Cells(iRow, 3).value IsNot Nothing Then
                    If Not (xlWorksheet.Cells(iRow, 3).value.ToString = "P" Or xlWorksheet.Cells(iRow, 3).value.ToString = "A" Or xlWorksheet.Cells(iRow, 3).value.ToString = "a" Or xlWorksheet.Cells(iRow, 3).value.ToString = "p") Then
                        xlWorksheet.Range("C" & iRow,
                                              Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlWorksheet.Cells(iRow, 3).Font.Bold = True
                        k = 1
                    End If
                Else
                    xlWorksheet.Range("C" & iRow,
                                        Missing.Value).Interior.ColorIndex = 3
                    xlWorksheet.Range("C" & iRow,
                                        Missing.Value).Interior.Pattern = Excel.XlPattern.xlPatternChecker
                    k = 1
                End If
            Next
        End If
        xlWorksheet = Nothing
        If k = 1 Then

            AttendanceChecking = True
        Else
            AttendanceChecking = False
        End If

    End Function
    ''' <summary>
    ''' Every check runs even after an earlier one fails, so all faulty cells are highlighted in one
    ''' pass and every message line is listed. strError is a form field, and it is cleared first so
    ''' that lines from an earlier import do not carry over.
    ''' </summary>
    Private Function validImport(ByVal xlSheet As Excel.Worksheet)
        Dim errString1 As String = "Importing violated "
        strError = String.Empty

        If misMatchInRowCount(xlSheet) Then

            strError = strError & "* Mismatch in Row count " & ControlChars.CrLf

        End If
        If misMatchInColumnCount(xlSheet) Then

            strError = strError & "* Mismatch in Column count " & ControlChars.CrLf

        End If
        If mismatchInStudentName(xlSheet) Then

            strError = strError & "* Mismatch in student name " & ControlChars.CrLf

        End If

        ' A True result from checkDecimalMark is reported as non-numeric values.
        If checkDecimalMark(xlSheet) Then

            strError = strError & "* Non Numeric values not allowed " & ControlChars.CrLf

        End If

        If decimalPlaceGreaterThan2(xlSheet) Then

            strError = strError & "* Decimal place must be less than or equal to 2" & ControlChars.CrLf
        End If
        If maxMarkChecking(xlSheet) Then


            strError = strError & "* Mark  must be less than or equal to Max Mark of tool" & ControlChars.CrLf
        End If
        If NegativeValuesChecking(xlSheet) Then


            strError = strError & "* Negative values not allowed " & ControlChars.CrLf
        End If
        If AttendanceChecking(xlSheet) Then

            strError = strError & "* Only 'P' and 'A' values allowed in attendance column " & ControlChars.CrLf

        End If
        If misMatchInToolOrder(xlSheet) Then
            strError = strError & "* Tool order different " & ControlChars.CrLf

        End If
        ' An empty strError means no check found a fault. Otherwise the header and all collected
        ' lines go out in one uMsgE call.
        If Not String.IsNullOrEmpty(strError) Then
            uMsgE(errString1 & ControlChars.CrLf & strError)
            validImport = False
        Else
            validImport = True
        End If


    End Function
    ''' <summary>
    ''' Counts grid rows from index 2 up to the first row with an empty column 2, then compares that
    ''' count with the sheet's rows below its 5 header rows. For example, 30 filled grid rows match
    ''' a used range of 35 rows.
    ''' </summary>
    Private Function misMatchInRowCount(ByVal xlSheet As Excel.Worksheet)
        Dim mkCount As Integer = 0

        For i = 2 To dgvToolMarkEntry.Rows.Count - 1
            If String.IsNullOrEmpty(dgvToolMarkEntry.Rows(i).Cells(2).Value) Then
                Exit For
            Else
                mkCount = mkCount + 1
            End If

        Next

        ' UsedRange.Rows.Count counts from the first used row, so the subtraction assumes the used
        ' range starts in row 1.
        If mkCount <> xlSheet.UsedRange.Rows.Count - 5 Then
            misMatchInRowCount = True
        Else
            misMatchInRowCount = False
        End If

    End Function
    ''' <summary>
    ''' Compares the sheet's used column count with the column count the grid implies for the
    ''' current layout.
    ''' </summary>
    Private Function misMatchInColumnCount(ByVal xlSheet As Excel.Worksheet)
        If cboPart.Tag = gcnstPart1Id Then

            If dgvToolMarkEntry.Columns.Count - 6 <> xlSheet.UsedRange.Columns.Count Then
                misMatchInColumnCount = True
            Else
                misMatchInColumnCount = False
            End If
        ElseIf entryMethod = "M" Then
            ' Each tool takes three grid columns and the sheet has two leading columns, so 21 grid
            ' columns give (21 - 9) / 3 + 2 = 6 sheet columns. Int drops any fraction.
            If Int((dgvToolMarkEntry.Columns.Count - 9) / 3 + 2) <> xlSheet.UsedRange.Columns.Count Then
                misMatchInColumnCount = True
            Else
                misMatchInColumnCount = False
            End If
        Else
            If dgvToolMarkEntry.Columns.Count - 8 <> xlSheet.UsedRange.Columns.Count Then
                misMatchInColumnCount = True
            Else
                misMatchInColumnCount = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Compares the tool headers in sheet row 4 with the expected names, one column at a time. A
    ''' wrong header is made red and bold, and a missing one gets a red checker fill.
    ''' </summary>
    Private Function misMatchInToolOrder(ByVal xlSheet As Excel.Worksheet)

        Dim k As Integer = 0
        Dim xlWorksheet As Excel.Worksheet = xlSheet
        Dim iRow, cno As Integer
        If cboPart.Tag = gcnstPart1Id Then

            cno = 4
            ' The loop stops at maxList.Count - 2, so the last entry of maxList is not compared in
            ' this layout.
            For iRow = 0 To maxList.Count - 2

                If maxList(iRow).ToString <> CStr(xlWorksheet.Cells(4, cno).value) Then
                    k = 1
                    If xlWorksheet.Cells(4, cno).value IsNot Nothing Then

                        xlWorksheet.Range(Alphabet(cno - 1) & 4,
                                                   Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlWorksheet.Cells(4, cno).Font.Bold = True
                    Else
                        xlWorksheet.Range(Alphabet(cno - 1) & 4,
                                           Missing.Value).Interior.ColorIndex = 3
                        xlWorksheet.Range(Alphabet(cno - 1) & 4,
                                           Missing.Value).Interior.Pattern = Excel.XlPattern.xlPatternChecker


                    End If

                End If
                cno = cno + 1
            Next
        ElseIf entryMethod = "M" Then
            cno = 3
            For iRow = 0 To maxList.Count - 1

                If maxList(iRow).ToString <> CStr(xlWorksheet.Cells(4, cno).value) Then
                    k = 1
                    If xlWorksheet.Cells(4, cno).value IsNot Nothing Then

                        xlWorksheet.Range(Alphabet(cno - 1) & 4,
                                                   Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlWorksheet.Cells(4, cno).Font.Bold = True
                    Else
                        xlWorksheet.Range(Alphabet(cno - 1) & 4,
                                           Missing.Value).Interior.ColorIndex = 3
                        xlWorksheet.Range(Alphabet(cno - 1) & 4, Missing.Value).Interior.Pattern = Excel.XlPattern.xlPatternChecker

                    End If

                    k = 1
                End If
                cno = cno + 1
            Next
        Else

            cno = 3
            ' With no layout flag set, the expected names are the grid's header texts from column
            ' 5 to colIndex, matched against row 4 from column C.
            For i = 5 To colIndex
                If dgvToolMarkEntry.Columns(i).HeaderText <> CStr(xlWorksheet.Cells(4, cno).value) Then
                    If xlWorksheet.Cells(4, cno).value IsNot Nothing Then

                        xlWorksheet.Range(Alphabet(cno - 1) & 4,
                                                   Missing.Value).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlWorksheet.Cells(4, cno).Font.Bold = True
                    Else
                        xlWorksheet.Range(Alphabet(cno - 1) & 4,
                                           Missing.Value).Interior.ColorIndex = 3
                        xlWorksheet.Range(Alphabet(cno - 1) & 4, Missing.Value).Interior.Pattern = Excel.XlPattern.xlPatternChecker
                    End If

                    k = 1
                End If
                cno = cno + 1
            Next

        End If

        xlWorksheet = Nothing
        If k = 1 Then
            misMatchInToolOrder = True
        Else
            misMatchInToolOrder = False
        End If
    End Function
    ''' <summary>
    ''' The addresses are relative to the used range, so they equal sheet cells A4 and B4 only when
    ''' the used range starts at A1. And evaluates both comparisons, unlike AndAlso.
    ''' </summary>
    Private Function checkValidExcel(ByVal xlSheet As Excel.Worksheet)
        If xlSheet.UsedRange.Range("A4").Value = "Class No." And
            xlSheet.UsedRange.Range("B4").Value = "Name" Then
            checkValidExcel = True
        Else
            uMsgE("Invalid excel file")
            checkValidExcel = False
            Exit Function
        End If
    End Function

End Class
