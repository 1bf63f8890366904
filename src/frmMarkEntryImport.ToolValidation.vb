' Validates a worksheet of tool marks before import, for the course, division, subject, term and
' trial selected on the form. validToolImport runs a fixed series of checks and stops at the first
' one that fails. That failure adds one line to strError and one status row to dtSubjectStatus.
' The checks read the sheet by position: tool names are in row 4, criteria names in row 5, and
' students start at row 6. For Part 1, column 3 holds attendance and marks start at column 4; for
' entry method "M", marks start at column 3. The checks share form state: checkDecimalToolMark
' reloads dtStud, which the later checks use as their student count, and ToolMaxMarkChecking
' leaves maxMark for the error text.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop


Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    Private Function validToolImport(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        ' strError is reset so the return value reflects only this run. Because the checks form
        ' one ElseIf chain, at most one failure is recorded per call.
        strError = String.Empty
        ' Each branch adds a status row with the fields user, division, course subject, optional
        ' subject, sub subject, term, trial and message. A non-zero optSubId fills the optional
        ' subject field. Otherwise a positive SubSubjectId fills the sub subject field and gets
        ' the "Sub Subject" wording.
        If misMatchInToolColumnCount(xlSheet) Then
            strError = strError & "* Mismatch In Column count " & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mismatch in column count in Sub Subject Tool file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mismatch in column count in Tool file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mismatch in column count in Tool file")
            End If
        ElseIf checkDecimalToolMark(xlSheet, tranObj) Then
            strError = strError & "* Non Numeric values Not allowed " & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Sub Subject Tool file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Tool file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Tool file")
            End If
        ElseIf ValidateGradeEntry(xlSheet, tranObj) Then
            strError = strError & "* Grade Entry not valid " & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Grade entry not valid in Sub Subject Tool file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Grade entry not valid in Tool file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Grade entry not valid in Tool file")
            End If
        ElseIf checkToolMarkEntryIsDone(xlSheet) Then
            strError = strError & "* No Mark Entry is Done " & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "No mark entry is done in Sub Subject Tool file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "No mark entry is done in Tool file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "No mark entry is done in Tool file")
            End If
        ElseIf ToolDecimalPlaceGreaterThan2(xlSheet) Then
            strError = strError & "* Decimal place must be less than or equal to 2" & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Decimal place must be less than or equal to 2 in Sub Subject Tool file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Decimal place must be less than or equal to 2 in Tool file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Decimal place must be less than or equal to 2 in Tool file")
            End If
        ElseIf ToolMaxMarkChecking(xlSheet, tranObj) Then
            strError = strError & "* Mark  must be less than or equal to " & maxMark & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mark  must be less than or equal to maximum mark in Sub Subject Tool file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mark  must be less than or equal to maximum mark in Tool file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mark  must be less than or equal to maximum mark in Tool file")
            End If
        ElseIf ToolNegativeValuesChecking(xlSheet) Then
            strError = strError & "* Negative values not allowed " & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Negative values not allowed in Sub Subject Tool file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Negative values not allowed in Tool file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Negative values not allowed in Tool file")
            End If
        ElseIf ToolAttendanceChecking(xlSheet) Then
            strError = strError & "* Only 'P' and 'A' values allowed in attendance column " & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Only 'P' and 'A' values allowed in attendance column in Sub Subject Tool file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Only 'P' and 'A' values allowed in attendance column in Tool file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Only 'P' and 'A' values allowed in attendance column in Tool file")
            End If
        End If
        ' The result is True only when no check failed.
        If Not String.IsNullOrEmpty(strError) Then
            Return False
        Else
            Return True
        End If
    End Function
    Private Function ToolAttendanceChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' Only Part 1 sheets have an attendance column, so for any other part this always returns
        ' False.
        Dim isTrue As Integer = 0

        With xlSheet
            If cboPart.Tag = gcnstPart1Id Then
                ' UsedRange.Rows.Count is used as the last row index, so data is read from row 6
                ' to that row.
                For rowValue As Integer = 6 To xlSheet.UsedRange.Rows.Count
                    ' An empty attendance cell also fails. Only P or A in either case passes; for
                    ' example, "L" or a blank cell sets the flag.
                    If .Cells(rowValue, 3).value IsNot Nothing Then
                        If .Cells(rowValue, 3).value.ToString = "P" Or .Cells(rowValue, 3).value.ToString = "A" Or .Cells(rowValue, 3).value.ToString = "a" Or .Cells(rowValue, 3).value.ToString = "p" Then

                        Else
                            isTrue = 1
                        End If
                    Else
                        isTrue = 1
                    End If
                Next
            End If
        End With
        If isTrue = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function ToolNegativeValuesChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' Part 1 scans from column 4 and entry method "M" from column 3. For any other case
        ' nothing is scanned and the result is False.
        Dim isTrue As Integer = 0
        With xlSheet
            If cboPart.Tag = gcnstPart1Id Then
                ' The scan starts at row 5, the criteria-name row, as well as covering the student
                ' rows. Val reads the leading number of a cell, so "-2" or "-2abc" both count as
                ' negative.
                For rowValue As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    For colvalue As Integer = 4 To xlSheet.UsedRange.Columns.Count
                        If (.Cells(rowValue, colvalue).value IsNot Nothing) Then
                            If (Val(.Cells(rowValue, colvalue).value) < 0) Then
                                isTrue = 1
                            End If
                        End If
                    Next
                Next
            ElseIf entryMethod = "M" Then
                For rowValue As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    For colvalue As Integer = 3 To xlSheet.UsedRange.Columns.Count
                        If (.Cells(rowValue, colvalue).value IsNot Nothing) Then
                            If (Val(.Cells(rowValue, colvalue).value) < 0) Then
                                isTrue = 1
                            End If
                        End If
                    Next
                Next
            End If
        End With
        If isTrue = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Part 1 compares each mark with the MaxMark of the tool in the same position: column 4 uses
    ''' dtToolDet row 0 and column 6 uses row 2. Entry method "M" compares with the highest
    ''' GradePoint for gradeTypeId. maxMark is shared form state and is zeroed on entry; on exit it
    ''' holds the first maximum that a mark exceeded, or 0 when every mark passes.
    ''' </summary>
    Private Function ToolMaxMarkChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        ' exceededMax keeps only the first limit that was broken, so later failures do not change
        ' the value reported to the caller.
        Dim isTrue As Integer = 0
        Dim exceededMax As Integer = 0
        maxMark = 0
        ' The row count comes from xlSheet, while the cells are read from the form's wsXl
        ' worksheet.
        For rowValue As Integer = 6 To xlSheet.UsedRange.Rows.Count
            If cboPart.Tag = gcnstPart1Id Then
                For colvalue As Integer = 4 To wsXl.UsedRange.Columns.Count
                    If wsXl.Cells(rowValue, colvalue).value IsNot Nothing Then
                        ' This search finds the dtToolDet row whose index is colvalue - 4. If the
                        ' column has no matching tool row, maxMark keeps the previous value.
                        For toolIndex As Integer = 0 To dtToolDet.Rows.Count - 1
                            If toolIndex = colvalue - 4 Then
                                maxMark = dtToolDet.Rows(toolIndex)("MaxMark")
                                Exit For
                            End If
                        Next

                        ' Example: a mark of 12 in column 5, where dtToolDet row 1 has MaxMark 10,
                        ' sets exceededMax to 10 and marks the sheet as failing.
                        mark = Val(wsXl.Cells(rowValue, colvalue).value)
                        If mark > maxMark Then
                            If isTrue = 0 Then exceededMax = maxMark
                            isTrue = 1
                        End If
                    End If
                Next
            ElseIf entryMethod = "M" Then
                For colvalue As Integer = 3 To wsXl.UsedRange.Columns.Count
                    If wsXl.Cells(rowValue, colvalue).value IsNot Nothing Then
                        ' The highest GradePoint is queried again for every non-empty cell, inside
                        ' the active transaction. Example: with a highest grade point of 4, a cell
                        ' value of 4.5 fails.
                        Dim sqlStr As String = "Select MAX(GradePoint) FROM USAGradeMaster WHERE GradeTypeId =" & gradeTypeId
                        dt = getDataTable(sqlStr, conSchool, tranObj)
                        maxMark = dt.Rows(0)(0).ToString
                        mark = Val(wsXl.Cells(rowValue, colvalue).value)
                        If mark > maxMark Then
                            If isTrue = 0 Then exceededMax = maxMark
                            isTrue = 1
                        End If
                    End If
                Next
            End If
        Next
        ' maxMark is overwritten here with the first exceeded limit, or 0 when nothing failed.
        maxMark = exceededMax
        If isTrue = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function ToolDecimalPlaceGreaterThan2(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' The loop bound comes from dtStud, so dtStud must already be loaded by
        ' checkDecimalToolMark. Student i maps to sheet row i + 6.
        Dim checkWith2 As Integer = 0
        Dim decimalValue() As String
        With xlSheet
            If cboPart.Tag = gcnstPart1Id Then
                For i As Integer = 0 To dtStud.Rows.Count - 1
                    For col As Integer = 4 To xlSheet.UsedRange.Columns.Count
                        If (.Cells(i + 6, col).value IsNot Nothing) Then
                            ' The cell text is split on "." and the fraction part is measured. For
                            ' example, "7.125" gives a fraction of "125", which is 3 digits and
                            ' fails. "7.5" passes, and "8" has no fraction part.
                            decimalValue = CStr(.Cells(i + 6, col).value).Split(".")
                            If decimalValue.Length = 2 Then
                                If (decimalValue(1).Length > 2) Then
                                    checkWith2 = 1
                                End If
                            End If
                        End If
                    Next
                Next
            ElseIf entryMethod = "M" Then
                For i As Integer = 0 To dtStud.Rows.Count - 1
                    For col As Integer = 3 To xlSheet.UsedRange.Columns.Count
                        If (.Cells(i + 6, col).value IsNot Nothing) Then
                            decimalValue = CStr(.Cells(i + 6, col).value).Split(".")
                            If decimalValue.Length = 2 Then
                                If (decimalValue(1).Length > 2) Then
                                    checkWith2 = 1
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        End With
        If checkWith2 = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function misMatchInToolOrder(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' The walk starts at column 3 and moves one column for each criterion, or one column for a
        ' tool that has no criteria. Tool names are compared with row 4 and criteria names with
        ' row 5.
        Dim isDifferentOrder As Integer = 0
        Dim drCriteria() As DataRow
        Dim xlColumn As Integer
        With xlSheet
            xlColumn = 3
            ' Reading an empty header cell calls ToString on Nothing and raises error 91. That
            ' error jumps to ExitLoop and counts as a mismatch.
            On Error GoTo ExitLoop
            For index As Integer = 0 To dtToolDet.Rows.Count - 1
                ' Rows with CourseSubjectTrialToolId -1 are skipped and use up no sheet column.
                If dtToolDet.Rows(index)("CourseSubjectTrialToolId") <> -1 Then
                    ' The tool name is checked against the column where its first criterion
                    ' starts. Example: tool A has criteria X and Y, and tool B has none. A and X
                    ' are at column 3, Y is at column 4, and B is at column 5.
                    If dtToolDet.Rows(index)("ToolName") <> .Cells(4, xlColumn).value.ToString Then
                        isDifferentOrder = 1
                    End If
                    ' The criteria for this tool are taken from dtCriteriaDet in the order that
                    ' Select returns them, and that order must match the sheet columns.
                    drCriteria = dtCriteriaDet.Select("CourseSubjectTrialToolId=" & dtToolDet.Rows(index)("CourseSubjectTrialToolId"))
                    If drCriteria.Count > 0 Then
                        For findex As Integer = 0 To drCriteria.Count - 1
                            If drCriteria(findex)("CourseSubjectToolCriteriaId") <> -1 Then
                                If drCriteria(findex)("CriteriaName") <> .Cells(5, xlColumn).value.ToString Then
                                    isDifferentOrder = 1
                                End If
                                xlColumn = xlColumn + 1
                            End If
                        Next
                    Else
                        xlColumn = xlColumn + 1
                    End If
                End If
            Next
        End With
ExitLoop:
        ' Errors other than 91 also jump here, but they leave the flag as it was.
        If Err.Number = 91 Then
            isDifferentOrder = 1
        End If
        If isDifferentOrder = 1 Then
            Return True
        Else
            Return False
        End If

    End Function
    Private Function checkToolMarkEntryIsDone(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' This returns True only when every expected mark cell is empty, meaning nothing has been
        ' entered yet.
        Dim markEntry As Integer = 0
        Dim emptyCellCount As Integer = 0
        With xlsheet
            If cboPart.Tag = gcnstPart1Id Then
                For admNo As Integer = 0 To dtStud.Rows.Count - 1
                    For col As Integer = 4 To xlsheet.UsedRange.Columns.Count
                        If .Cells(admNo + 6, col).value Is Nothing Then
                            ' For Part 1, an empty cell is counted only when that student's
                            ' attendance in column 3 is "P" or "p". Cells of absent students are
                            ' not counted.
                            If (.Cells(admNo + 6, 3).value = "P" Or .Cells(admNo + 6, 3).value = "p") Then
                                emptyCellCount = emptyCellCount + 1
                            End If
                        End If
                    Next
                Next
            ElseIf entryMethod = "M" Then
                For admNo As Integer = 0 To dtStud.Rows.Count - 1
                    For col As Integer = 3 To xlsheet.UsedRange.Columns.Count
                        If .Cells(admNo + 6, col).value Is Nothing Then
                            emptyCellCount = emptyCellCount + 1
                        End If
                    Next
                Next
            End If
        End With
        ' The expected total is students times tools. Example: 30 students and 4 tools need
        ' exactly 120 counted empty cells to report that no entry was made.
        If dtStud.Rows.Count * dtToolDet.Rows.Count = (emptyCellCount) Then
            markEntry = 1
        End If
        If markEntry = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function checkDecimalToolMark(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        Dim IsDecimal As Integer = 0
        Dim sqlStr As String
        ' The blank columns only give dtStud its shape. Students are filtered by course and
        ' division and ordered by ClassNo then Name, so the order matches the sheet rows.
        sqlStr = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId FROM Students " & _
                                     " WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
        ' When an optional subject is selected, only students enrolled in it through
        ' USAStudentOptions are included.
        If optSubId > 0 Then
            sqlStr = sqlStr + " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
        End If
        sqlStr = sqlStr + " ORDER BY ClassNo,Name "
        If tranObj Is Nothing Then
            ' dtStud is shared form state. Replacing it here changes the row count used by the
            ' checks that run after this one.
            dtStud = getDataTable(sqlStr, conSchool, Nothing)
        Else
            dtStud = getDataTable(sqlStr, conSchool, tranObj)
        End If
        With xlsheet
            If cboPart.Tag = gcnstPart1Id Then
                For admNo As Integer = 0 To dtStud.Rows.Count - 1
                    For col As Integer = 4 To xlsheet.UsedRange.Columns.Count
                        ' An empty cell passes. Any other value that IsNumeric rejects, such as
                        ' "AB", fails.
                        If .Cells(admNo + 6, col).value IsNot Nothing AndAlso Not IsNumeric(.Cells(admNo + 6, col).value) Then
                            IsDecimal = 1
                        End If

                    Next
                Next
            ElseIf entryMethod = "M" Then
                For admNo As Integer = 0 To dtStud.Rows.Count - 1
                    For col As Integer = 3 To xlsheet.UsedRange.Columns.Count
                        If .Cells(admNo + 6, col).value IsNot Nothing AndAlso Not IsNumeric(.Cells(admNo + 6, col).value) Then
                            IsDecimal = 1
                        End If

                    Next
                Next
            End If
        End With
        If IsDecimal = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function misMatchInToolColumnCount(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        ' Part 1 sheets have three leading columns before the tool columns, and other parts have
        ' two. Example: 4 tools on a Part 1 sheet need exactly 7 used columns.
        If cboPart.Tag = gcnstPart1Id Then
            If dtToolDet.Rows.Count + 3 <> xlSheet.UsedRange.Columns.Count Then
                Return True
            Else
                Return False
            End If
        Else
            If dtToolDet.Rows.Count + 2 <> xlSheet.UsedRange.Columns.Count Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    Private Function misMatchInToolRowCount(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        Dim sqlStr As String
        ' This uses the same student query and filters as checkDecimalToolMark, and it also
        ' replaces the shared dtStud.
        sqlStr = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId FROM Students " & _
                                      " WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
        If optSubId > 0 Then
            sqlStr = sqlStr + " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
        End If
        sqlStr = sqlStr + " ORDER BY ClassNo,Name "
        If tranObj Is Nothing Then
            dtStud = getDataTable(sqlStr, conSchool, Nothing)
        Else
            dtStud = getDataTable(sqlStr, conSchool, tranObj)
        End If

        ' The first 5 sheet rows are headers. Example: 30 students need exactly 35 used rows, and
        ' any other count is a mismatch.
        If dtStud.Rows.Count <> xlSheet.UsedRange.Rows.Count - 5 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
