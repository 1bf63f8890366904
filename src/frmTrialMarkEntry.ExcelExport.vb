' Handles part of the trial mark entry grid: row highlighting and striping, looking up a grade
' from a percentage, and writing the grid to a new Excel worksheet for print preview. export lays
' out the title rows 1 to 3 and the column headings on row 4, with student rows from row 5. It
' formats every cell through setCellValues, then draws borders and hands the workbook to xlSave
' and clearExcelObjects. Shared form state decides the layout: cboPart.Tag (part 1 or not),
' entryMethod ("M" or "G") and the grade table dt. checkValidExcel checks the heading cells that
' this layout places at A4 and B4.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Stores the index in ColourRow and paints columns 1, 3, 4, 5, 6, 8 and 9 with one fixed
    ''' highlight colour. These are the same columns that SetRowDefaultColor repaints, so the two
    ''' methods stay in step only while their column lists match.
    ''' </summary>
    Private Sub SetSelectionColor(ByVal rowIndex As Integer)

        ColourRow = rowIndex

        With dgvTrialMarkEntry
            .Rows(rowIndex).Cells(1).Style.BackColor = Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(229, Byte), Integer))
            .Rows(rowIndex).Cells(3).Style.BackColor = Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(229, Byte), Integer))
            .Rows(rowIndex).Cells(4).Style.BackColor = Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(229, Byte), Integer))
            .Rows(rowIndex).Cells(8).Style.BackColor = Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(229, Byte), Integer))
            .Rows(rowIndex).Cells(5).Style.BackColor = Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(229, Byte), Integer))
            .Rows(rowIndex).Cells(6).Style.BackColor = Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(229, Byte), Integer))
            .Rows(rowIndex).Cells(9).Style.BackColor = Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(229, Byte), Integer))
        End With

    End Sub

    ''' <summary>
    ''' Calls getGrade before dt is queried, then writes the first matching GradeId and GradeName
    ''' into cells 7 and 8 of the target row.
    ''' </summary>
    Private Sub setGrade(percent As Decimal, Optional rowno As Integer = 0)
        Dim drow() As DataRow

        getGrade(Nothing)

        ' For part 1 the percentage is matched against a band, for example 63.5 matches a row with
        ' MinPercentage 60 and MaxPercentage 70. Other parts match an exact GradePoint instead.
        If cboPart.Tag = gcnstPart1Id Then
            drow = dt.Select("MinPercentage<=" & percent & " AND MaxPercentage>=" & percent)
        Else
            ' Any fraction rounds up and zero becomes one, for example 7.2 becomes 8, 7 stays 7
            ' and 0 becomes 1, so GradePoint is compared against a whole number.
            If percent = 0 Or (percent - Int(percent)) > 0 Then
                percent = Int(percent) + 1
            End If
            drow = dt.Select("GradePoint=" & percent)
        End If

        ' When no grade row matches, the grid is left unchanged.
        If drow.Count > 0 Then
            ' A rowno of 0 is the default, so it always means the current row, and grid row 0 can
            ' only be set while it is the current row.
            If rowno <> 0 Then
                dgvTrialMarkEntry.Rows(rowno).Cells(7).Value = drow(0)("GradeId")
                dgvTrialMarkEntry.Rows(rowno).Cells(8).Value = drow(0)("GradeName")
            Else
                dgvTrialMarkEntry.CurrentRow.Cells(7).Value = drow(0)("GradeId")
                dgvTrialMarkEntry.CurrentRow.Cells(8).Value = drow(0)("GradeName")
            End If
        End If
    End Sub

    ''' <summary>
    ''' An index of -1 is ignored. Otherwise even rows get white and odd rows a light tint, across
    ''' the same columns that SetSelectionColor highlights.
    ''' </summary>
    Private Sub SetRowDefaultColor(ByVal rowIndex As Integer)
        With dgvTrialMarkEntry
            If rowIndex <> -1 Then
                If rowIndex Mod 2 = 0 Then  'Even numbers
                    .Rows(rowIndex).Cells(1).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(3).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(4).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(8).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(5).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(6).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(9).Style.BackColor = Color.White
                Else
                    .Rows(rowIndex).Cells(1).Style.BackColor = Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
                    .Rows(rowIndex).Cells(3).Style.BackColor = Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
                    .Rows(rowIndex).Cells(4).Style.BackColor = Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
                    .Rows(rowIndex).Cells(8).Style.BackColor = Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
                    .Rows(rowIndex).Cells(5).Style.BackColor = Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
                    .Rows(rowIndex).Cells(6).Style.BackColor = Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
                    .Rows(rowIndex).Cells(9).Style.BackColor = Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(238, Byte), Integer))
                End If
                ' When flagDelete is set, the editable cells 4, 5 and 9 get a separate tint, and
                ' later steps override cell 9 and cell 8.
                If flagDelete Then
                    .Rows(rowIndex).Cells(4).Style.BackColor = Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(230, Byte), Integer))
                    .Rows(rowIndex).Cells(5).Style.BackColor = Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(230, Byte), Integer))
                    .Rows(rowIndex).Cells(9).Style.BackColor = Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(230, Byte), Integer))
                    Dim admno As Long
                    ' The value in column 2 is converted to Long so that it can be looked up in
                    ' htdesList. A row whose number is in that list gets its own colour on cell 9.
                    admno = .Rows(rowIndex).Cells(2).Value
                    If htdesList.Contains(admno) Then
                        .Rows(rowIndex).Cells(9).Style.BackColor = Color.FromArgb(CType(CType(185, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(220, Byte), Integer))
                    End If
                    ' In grade entry mode the grade column (cell 8) gets the same tint as the
                    ' other editable cells.
                    If entryMethod = "G" Then
                        .Rows(rowIndex).Cells(8).Style.BackColor = Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(230, Byte), Integer))
                    End If
                End If
            End If
        End With

    End Sub

    Private Sub export()

        Dim xlSheet As Excel.Worksheet
        Dim xlSheetD As Excel.Worksheet
        Dim rowCount As Integer = 0

        Dim oMissing As Object = System.Reflection.Missing.Value

        appXL = CreateObject("Excel.Application")
        Try
        wbXl = appXL.Workbooks.Add()
        With wbXl.Worksheets
            ' Each Add(.Item(1)) inserts a new sheet before the current first one. xlSheetD
            ' therefore ends up first and xlSheet second, and only xlSheet is filled and saved.
            xlSheet = .Add(.Item(1))
            xlSheetD = .Add(.Item(1))
        End With

        'Set Headers
        xlSheet.Cells.Font.Name = "Cambria"
        xlSheet.Columns.WrapText = True
        ' The title block takes rows 1 to 3 and is merged across A to D for part 1 or A to C
        ' otherwise. Row 3 is left as a blank merged spacer.
        xRow = 1

        If cboPart.Tag = gcnstPart1Id Then
            setCellValues(xlSheet, "A" & xRow, "D" & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True)
            setCellValues(xlSheet, "A" & xRow + 1, "D" & xRow + 1, True, True, 13, True, cboSubject.Text & " -" & cboTrial.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc, True)
            setCellValues(xlSheet, "A" & xRow + 2, "D" & xRow + 2, True, True, 13, True, "", True)
            ' Column widths are given from column 1 onward, one entry for each exported column.
            xlSetColumnWidth(xlSheet, _
                             1, _
                             New Double() _
                                    {10, _
                                     48.29, _
                                     13.71, _
                                     14.43})
        Else
            setCellValues(xlSheet, "A" & xRow, "C" & xRow, True, True, 13, True, gSchoolFirstName & " " & gSchoolSecondName, True)
            setCellValues(xlSheet, "A" & xRow + 1, "C" & xRow + 1, True, True, 13, True, cboTrial.Text & " (" & cboDivision.Text & ") " & gAcademicYearDesc, True)
            setCellValues(xlSheet, "A" & xRow + 2, "C" & xRow + 2, True, True, 13, True, "", True)
            xlSetColumnWidth(xlSheet, _
                             1, _
                             New Double() _
                                    {10, _
                                     48.29, _
                                     14.43})

            ' In grade mode dt is loaded here so that the grade names can be looked up by GradeId
            ' in the row loop.
            If entryMethod = "G" Then
                getGrade(Nothing)
            End If
        End If

        'Set Column Names
        setCellValues(xlSheet, "A" & xRow + 3, "A" & xRow + 3, True, True, 11, True, "Class No.", True)
        setCellValues(xlSheet, "B" & xRow + 3, "B" & xRow + 3, True, True, 11, False, "Name", True)
        If cboPart.Tag = gcnstPart1Id Then
            setCellValues(xlSheet, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Attendance", True)
            setCellValues(xlSheet, "D" & xRow + 3, "D" & xRow + 3, True, True, 11, True, "Mark (" & txtMaxMark.Text & ")", True)
        ElseIf entryMethod = "M" Then
            setCellValues(xlSheet, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Mark (" & txtMaxMark.Text & ")", True)
        Else
            setCellValues(xlSheet, "C" & xRow + 3, "C" & xRow + 3, True, True, 11, True, "Grade", True)
        End If

        With dgvTrialMarkEntry

            ' Each grid row lnCtr goes to sheet row 5 + lnCtr, for example grid row 0 goes to row
            ' 5 and grid row 3 to row 8.
            xRow = 5
            For lnCtr As Integer = 0 To .Rows.Count - 1
                ' Rows with no value in column 2 are skipped but still use up their sheet row,
                ' because the sheet row comes from lnCtr. rowCount counts only the rows that are
                ' written.
                If .Rows(lnCtr).Cells(2).Value IsNot Nothing Then
                    rowCount += 1
                    setCellValues(xlSheet, "A" & xRow + lnCtr, "A" & xRow + lnCtr, False, False, 11, True, .Rows(lnCtr).Cells(1).Value.ToString, True)
                    setCellValues(xlSheet, "B" & xRow + lnCtr, "B" & xRow + lnCtr, False, False, 11, False, .Rows(lnCtr).Cells(3).Value.ToString, True)
                    ' A blank report writes only the class number and name. For part 1 it also
                    ' writes "P" in the attendance column.
                    If chkBlankRpt.Checked = False Then
                        If cboPart.Tag = gcnstPart1Id Then
                            setCellValues(xlSheet, "C" & xRow + lnCtr, "C" & xRow + lnCtr, False, False, 11, True, .Rows(lnCtr).Cells(4).Value.ToString, True)
                            If .Rows(lnCtr).Cells(5).Value IsNot Nothing Then
                                setCellValues(xlSheet, "D" & xRow + lnCtr, "D" & xRow + lnCtr, False, False, 11, True, .Rows(lnCtr).Cells(5).Value.ToString, True)
                            End If
                        ElseIf entryMethod = "M" Then
                            ' Convert.ToString turns an empty mark cell into an empty string
                            ' instead of throwing.
                            setCellValues(xlSheet, "C" & xRow + lnCtr, "C" & xRow + lnCtr, False, False, 11, True, Convert.ToString(.Rows(lnCtr).Cells(5).Value), True)
                        Else
                            Dim dgvccTempComboBoxCell As New DataGridViewComboBoxCell
                            dgvccTempComboBoxCell = CType(.Rows(lnCtr).Cells(8), DataGridViewComboBoxCell)
                            ' The value -99999 means that no grade is chosen and leaves the cell
                            ' empty. Any other value is turned into its GradeName through the
                            ' first matching row of dt.
                            If dgvccTempComboBoxCell.Value <> -99999 Then
                                setCellValues(xlSheet, "C" & xRow + lnCtr, "C" & xRow + lnCtr, False, False, 11, True, dt.Select("GradeId=" & dgvccTempComboBoxCell.Value)(0)("GradeName").ToString, True)
                            Else
                                setCellValues(xlSheet, "C" & xRow + lnCtr, "C" & xRow + lnCtr, False, False, 11, True, Nothing, True)
                            End If
                        End If
                    Else
                        If cboPart.Tag = gcnstPart1Id Then
                            setCellValues(xlSheet, "C" & xRow + lnCtr, "C" & xRow + lnCtr, False, False, 11, True, "P", True)
                        End If
                    End If
                End If

            Next
            ' Borders run from the heading row (4) down to the last written row. For example, 30
            ' written rows give rows 4 to 34, over columns 1 to 4 for part 1 or 1 to 3 otherwise.
            If cboPart.Tag = gcnstPart1Id Then
                xlDrawLines(xlSheet, _
                            xRow - 1, _
                            xRow + rowCount - 1, _
                            1, _
                            4, _
                            1, _
                            True, _
                            True, _
                            True, _
                            True, _
                            True, _
                            True, _
                            True, _
                            2, _
                            "0, 0, 0")
            Else
                xlDrawLines(xlSheet, _
                            xRow - 1, _
                            xRow + rowCount - 1, _
                            1, _
                            3, _
                            1, _
                            True, _
                            True, _
                            True, _
                            True, _
                            True, _
                            True, _
                            True, _
                            2, _
                            "0, 0, 0")
            End If
        End With


        xlSave(appXL, wbXl, xlSheet, False, "Print Preview", False)

        ' The Excel objects, including the second added sheet, are handed to clearExcelObjects
        ' once the workbook has been saved for preview, or when the export fails.
        Finally
            ' Runs after the save and also when any step inside Try throws, so both added sheets
            ' and the workbook objects are always passed to clearExcelObjects.
            clearExcelObjects(appXL, wbXl, xlSheet, xlSheetD, oMissing, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' rowNum and colNum are really the start and end cell addresses, such as "A1" and "D1", and
    ''' they are passed to Range as its two corners. Font size and vertical centring are always set.
    ''' Bold, italic and wrap are only ever switched on, never cleared. A val of Nothing writes an
    ''' empty string.
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, ByVal wrap As Boolean, Optional ByVal italics As Boolean = False)
        Dim rng As Excel.Range = xlsheet.Range(rowNum, colNum)
        If merge Then
            rng.Merge()
        End If
        If bold Then
            rng.Font.Bold = True
        End If
        If italics Then
            rng.Font.Italic = True
        End If
        rng.Font.Size = fontSize
        If HAlign Then
            rng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Else
            rng.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        End If
        rng.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        If val Is Nothing Then
            rng.Value = ""
        Else
            rng.Value = val
        End If
        If wrap Then
            rng.WrapText = True
        End If
        rng = Nothing
    End Sub

    ''' <summary>
    ''' Returns a Boolean through an Object result. Because Range is called on UsedRange, "A4" is
    ''' counted from the used range's top-left cell. It only matches the sheet's A4 when the used
    ''' range starts at A1. On a mismatch it reports through uMsgE before returning False.
    ''' </summary>
    Private Function checkValidExcel(ByVal xlSheet As Excel.Worksheet)
        If xlSheet.UsedRange.Range("A4").Value = "Class No." And _
           xlSheet.UsedRange.Range("B4").Value = "Name" Then

            Return True
        Else
            uMsgE("Invalid excel file")
            Return False
        End If
    End Function
End Class
