' Validates an Excel sheet of marks, attendance or grades before it is imported for the selected
' course, division, term and trial. validImport runs the checks in a fixed order and stops at the
' first one that fails; it adds a line to strError and usually a row to dtSubjectStatus. Student
' data starts at sheet row 5. When cboPart.Tag equals gcnstPart1Id, column 3 holds attendance and
' column 4 holds the mark; otherwise column 3 holds a mark (entryMethod "M") or a grade.
' checkDecimalMark reloads dtStud, and decimalPlaceGreaterThan2 uses its row count, so
' checkDecimalMark must run first.
Imports System.Data
Imports System.Data.OleDb
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the top-left cell of the used range holds exactly the text "Admn
    ''' No.". The match is case- and space-sensitive, so "Admn no." or a trailing space fails. The
    ''' range is relative to UsedRange, so if the used area does not start at A1, its own corner
    ''' cell is read instead.
    ''' </summary>
    Private Function checkValidExcelAdmn(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        If xlSheet.UsedRange.Range("A1").Value = "Admn No." Then
            checkValidExcelAdmn = True
        Else
            checkValidExcelAdmn = False
        End If
    End Function
    ''' <summary>
    ''' Each ElseIf runs only if every earlier check passed, so at most one failure is reported per
    ''' call. checkDecimalMark writes its own dtSubjectStatus rows, which is why its branch only
    ''' appends to strError. It also loads dtStud, which decimalPlaceGreaterThan2 relies on
    ''' afterwards.
    ''' </summary>
    Private Function validImport(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        strError = String.Empty

        If misMatchInColumnCount(xlSheet) Then
            strError += "* Mismatch In Column count " & vbCrLf
            ' Every status row has the same shape. The optional-subject id goes in the fourth
            ' value and the sub-subject id in the fifth, with DBNull in the unused slot. The
            ' message names the Sub Subject file only when there is no optional subject and
            ' SubSubjectId is positive. The same pattern repeats for each check below.
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mismatch in column count in Sub Subject file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mismatch in column count in Assessment file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Mismatch in column count in Assessment file")
            End If
        ElseIf checkDecimalMark(xlSheet, tranObj) Then
            strError += "* Non Numeric values Not allowed " & vbCrLf
        ElseIf decimalPlaceGreaterThan2(xlSheet) Then
            strError += "* Decimal place must be less than Or equal To 2" & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Decimal place must be less than or equal to 2 in Sub Subject file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Decimal place must be less than or equal to 2 in Assessment file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Decimal place must be less than or equal to 2 in Assessment file")
            End If
        ElseIf maxMarkChecking(xlSheet, tranObj) Then
            ' maxMark is read only after maxMarkChecking has run in the ElseIf condition, which
            ' calls getMaxMark or getSubSubjectMaxMark first.
            strError += "* Mark  must be less than Or equal To " & maxMark & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Marks must be less than or equal to maximum mark in Sub Subject file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Marks must be less than or equal to maximum mark in Assessment file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Marks must be less than or equal to maximum mark in Assessment file")
            End If
        ElseIf NegativeValuesChecking(xlSheet) Then
            strError += "* Negative values not allowed " & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Negative values not allowed in Sub Subject file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Negative values not allowed in Assessment file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Negative values not allowed in Assessment file")
            End If
        ElseIf AttendanceChecking(xlSheet) Then
            strError += "* Only 'P' and 'A' values allowed in attendance column " & vbCrLf
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Only 'P' and 'A' values allowed in attendance column in Sub Subject file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Only 'P' and 'A' values allowed in attendance column in Assessment file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Only 'P' and 'A' values allowed in attendance column in Assessment file")
            End If
        End If
        ' Any check that fails has already appended to strError, so a non-empty string is the
        ' single failure signal.
        If Not String.IsNullOrEmpty(strError) Then
            validImport = False
        Else
            validImport = True
        End If
    End Function
    ''' <summary>
    ''' Applies only to the part-1 layout; for any other layout it returns False without reading
    ''' cells. Each row from 5 to the used-row count must hold P or A in either case, compared as
    ''' exact text, so " P" or "Present" fails. Unlike the mark checks, a blank attendance cell also
    ''' counts as an error.
    ''' </summary>
    Private Function AttendanceChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim errorCount As Integer = 0
        With xlSheet
            If cboPart.Tag = gcnstPart1Id Then
                For iCount As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    If .Cells(iCount, 3).value IsNot Nothing Then
                        If (.Cells(iCount, 3).value.ToString() = "P" Or .Cells(iCount, 3).value.ToString() = "A" _
                            Or .Cells(iCount, 3).value.ToString() = "a" Or .Cells(iCount, 3).value.ToString() = "p") Then
                        Else
                            errorCount = 1
                        End If
                    Else
                        errorCount = 1
                    End If
                Next
            End If
        End With
        ' errorCount works as a flag that is set to 1 and never cleared, so one bad row fails the
        ' whole sheet.
        If errorCount = 1 Then
            AttendanceChecking = True
        Else
            AttendanceChecking = False
        End If
    End Function
    ''' <summary>
    ''' Val reads the leading numeric part of the cell text. "-5" gives -5 and is flagged, while
    ''' text such as "AB" gives 0 and passes here; checkDecimalMark catches non-numeric text
    ''' earlier. Blank cells are skipped. For the grade layout (neither part 1 nor entryMethod "M")
    ''' nothing is checked.
    ''' </summary>
    Private Function NegativeValuesChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim errorCount As Integer = 0
        With xlSheet
            If cboPart.Tag = gcnstPart1Id Then
                For iCount As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    If .Cells(iCount, 4).value IsNot Nothing Then
                        If Val(.Cells(iCount, 4).value) < 0 Then
                            errorCount = 1
                        End If
                    End If
                Next
            ElseIf entryMethod = "M" Then
                For iCount As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    If .Cells(iCount, 3).value IsNot Nothing Then
                        If Val(.Cells(iCount, 3).value) < 0 Then
                            errorCount = 1
                        End If
                    End If
                Next
            End If
        End With
        If errorCount = 1 Then
            NegativeValuesChecking = True
        Else
            NegativeValuesChecking = False
        End If
    End Function
    ''' <summary>
    ''' Without a sub-subject, the limit comes from getMaxMark and the column follows the layout.
    ''' With a sub-subject, getSubSubjectMaxMark is used and column 4 is always read, whatever the
    ''' part. Both sides go through Val: a cell of 45.5 against a maxMark of "40" fails 45.5 &lt;=
    ''' 40 and is flagged. Blank cells are skipped.
    ''' </summary>
    Private Function maxMarkChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        Dim errorCount As Integer = 0
        If SubSubjectId = 0 Then
            getMaxMark(tranObj)
            With xlSheet
                If cboPart.Tag = gcnstPart1Id Then
                    For iCount As Integer = 5 To xlSheet.UsedRange.Rows.Count
                        If .Cells(iCount, 4).value IsNot Nothing Then
                            If Not Val(.Cells(iCount, 4).value) <= Val(maxMark) Then
                                errorCount = 1
                            End If
                        End If
                    Next
                ElseIf entryMethod = "M" Then
                    For iCount As Integer = 5 To xlSheet.UsedRange.Rows.Count
                        If .Cells(iCount, 3).value IsNot Nothing Then
                            If Not Val(.Cells(iCount, 3).value) <= Val(maxMark) Then
                                errorCount = 1
                            End If
                        End If
                    Next
                End If
            End With
        Else
            getSubSubjectMaxMark(tranObj)
            With xlSheet
                For iCount As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    If .Cells(iCount, 4).value IsNot Nothing Then
                        If Not Val(.Cells(iCount, 4).value) <= Val(maxMark) Then
                            errorCount = 1
                        End If
                    End If
                Next
            End With
        End If
        If errorCount = 1 Then
            maxMarkChecking = True
        Else
            maxMarkChecking = False
        End If
    End Function
    ''' <summary>
    ''' Loops over dtStud's row count rather than the sheet's used rows, so it depends on the dtStud
    ''' that checkDecimalMark loaded. The cell text is split on "." and only the part after the
    ''' point is measured. For example, "12.345" becomes {"12","345"} with three decimals and is
    ''' flagged, "12.5" passes, and "12" gives one part and is skipped.
    ''' </summary>
    Private Function decimalPlaceGreaterThan2(xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim strSplit() As String
        Dim errorCount As Integer = 0
        With xlSheet
            If cboPart.Tag = gcnstPart1Id Then
                For iCount As Integer = 0 To dtStud.Rows.Count - 1
                    If .Cells(iCount + 5, 4).value IsNot Nothing Then
                        strSplit = CStr(.Cells(iCount + 5, 4).value).Split("."c)
                        If strSplit.Length = 2 Then
                            If strSplit(1).Length > 2 Then
                                errorCount = 1
                            End If
                        End If
                    End If
                Next
            ElseIf entryMethod = "M" Then
                For iCount As Integer = 0 To dtStud.Rows.Count - 1
                    If .Cells(iCount + 5, 3).value IsNot Nothing Then
                        strSplit = CStr(.Cells(iCount + 5, 3).value).Split("."c)
                        If strSplit.Length = 2 Then
                            If strSplit(1).Length > 2 Then
                                errorCount = 1
                            End If
                        End If
                    End If
                Next
            End If
        End With
        If errorCount = 1 Then
            decimalPlaceGreaterThan2 = True
        Else
            decimalPlaceGreaterThan2 = False
        End If
    End Function
    ''' <summary>
    ''' Besides testing for non-numeric values, this also detects a sheet with no entries and, for
    ''' the grade layout, grades that are not recognised. Sheet row iCount+5 is taken to belong to
    ''' dtStud row iCount. j counts rows treated as empty, and gradeCount and totGradeCount count
    ''' grade values that are unknown and present.
    ''' </summary>
    Private Function checkDecimalMark(xlsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        Dim errorCount As Integer = 0
        Dim j As Integer = 0
        Dim gradeCount As Integer = 0
        Dim totGradeCount As Integer = 0
        ' The blank aliased columns give dtStud the same shape as the query in misMatchInRowCount.
        ' The ORDER BY on ClassNo and Name fixes the row order that the sheet rows are matched
        ' against.
        Dim strStudSQL As String = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
        ' With an optional subject, only students recorded in USAStudentOptions for that course
        ' subject and subject are included.
        If optSubId > 0 Then
            strStudSQL &= " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
        End If
        strStudSQL += " ORDER BY ClassNo,Name "
        If tranObj Is Nothing Then
            dtStud = getDataTable(strStudSQL, conSchool, Nothing)
        Else
            dtStud = getDataTable(strStudSQL, conSchool, tranObj)
        End If
        With xlsheet
            If cboPart.Tag = gcnstPart1Id Then
                For iCount As Integer = 0 To dtStud.Rows.Count - 1
                    If .Cells(iCount + 5, 4).value IsNot Nothing Then
                        If Not IsNumeric(.Cells(iCount + 5, 4).value) Then
                            If optSubId = 0 Then
                                If SubSubjectId > 0 Then
                                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Sub Subject file")
                                Else
                                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Assessment file")
                                End If
                            Else
                                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Assessment file")
                            End If
                            errorCount = 1
                        End If
                    ' In the part-1 layout, a blank mark is counted only when attendance is P. For
                    ' example, with 3 students all marked P and no marks, j is 3, which equals the
                    ' student count and triggers the "no mark entry" row below. If one of them is
                    ' marked A, j is only 2 and nothing is reported.
                    ElseIf .Cells(iCount + 5, 3).value = "P" Or .Cells(iCount + 5, 3).value = "p" Then
                        j += 1
                    End If
                Next
            ElseIf entryMethod = "M" Then
                For iCount As Integer = 0 To dtStud.Rows.Count - 1
                    If .Cells(iCount + 5, 3).value IsNot Nothing Then
                        If Not IsNumeric(.Cells(iCount + 5, 3).value) Then
                            If optSubId = 0 Then
                                If SubSubjectId > 0 Then
                                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Sub Subject file")
                                Else
                                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Assessment file")
                                End If
                            Else
                                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Non numeric values not allowed in Assessment file")
                            End If
                            errorCount = 1
                        End If
                    Else
                        ' In mark entry, every blank mark cell counts towards j.
                        j += 1
                    End If
                Next
            Else
                ' Grade layout: getGrade is called for every non-blank cell, and the value is
                ' looked up by GradeName in dt. gradeCount counts the values that are not found.
                For iCount As Integer = 0 To dtStud.Rows.Count - 1
                    If .Cells(iCount + 5, 3).value IsNot Nothing Then
                        totGradeCount += 1
                        getGrade(tranObj)
                        If dt.Select("GradeName=" & strSQL(wsXl.Cells(iCount + 5, 3).value)).Count = 0 Then
                            gradeCount += 1
                        End If
                    Else
                        j += 1
                    End If
                Next
                ' The sheet fails only when every non-blank grade is unknown. For example, 4
                ' filled cells with 3 unknown gives 3 ≠ 4, so there is no error. The totGradeCount
                ' > 0 guard stops an all-blank sheet from matching 0 = 0; that case is caught by
                ' the j test below.
                If totGradeCount > 0 Then
                    If gradeCount = totGradeCount Then
                        errorCount = 1
                        If optSubId = 0 Then
                            If SubSubjectId > 0 Then
                                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Grade entry not valid in Sub Subject file")
                            Else
                                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Grade entry not valid in Assessment file")
                            End If
                        Else
                            dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "Grade entry not valid in Assessment file")
                        End If
                    End If
                End If
            End If
        End With
        ' If every student row counted as empty, the sheet has no entries. An empty dtStud also
        ' lands here, because 0 = 0.
        If dtStud.Rows.Count = j Then
            errorCount = 1
            If optSubId = 0 Then
                If SubSubjectId > 0 Then
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "No mark entry is done in Sub Subject file")
                Else
                    dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, System.DBNull.Value, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "No mark entry is done in Assessment file")
                End If
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, optSubId, System.DBNull.Value, cboTerm.SelectedValue, cboTrial.SelectedValue, "No mark entry is done in Assessment file")
            End If
        End If
        ' Returns True when a non-numeric value, invalid grades or no entries were found. The
        ' status rows were already added where each problem was detected.
        If errorCount = 1 Then
            checkDecimalMark = True
        Else
            checkDecimalMark = False
        End If
    End Function
    ''' <summary>
    ''' The part-1 layout must use exactly 4 columns and every other layout exactly 3. Any extra
    ''' used column, or a missing one, counts as a mismatch.
    ''' </summary>
    Private Function misMatchInColumnCount(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        If cboPart.Tag = gcnstPart1Id Then
            If 4 = xlSheet.UsedRange.Columns.Count Then
                misMatchInColumnCount = False
            Else
                misMatchInColumnCount = True
            End If
        ElseIf 3 = xlSheet.UsedRange.Columns.Count Then
            misMatchInColumnCount = False
        Else
            misMatchInColumnCount = True
        End If
    End Function
    ''' <summary>
    ''' Reloads dtStud with the same query as checkDecimalMark and expects four header rows above
    ''' one row per student. For example, 30 students need 34 used rows; any other count returns
    ''' True.
    ''' </summary>
    Private Function misMatchInRowCount(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal tranObj As OleDbTransaction)
        Dim strRec As String
        strRec = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS Description,'' AS TrialEntryDetId FROM Students  WHERE Students.CourseID=" & courseid & " AND Students.DivisionID=" & divisionId
        If optSubId > 0 Then
            strRec &= " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE USAStudentOptions.CourseSubjectId=" & courseSubid & " And USAStudentOptions.SubjectId=" & optSubId & ")"
        End If
        strRec += " ORDER BY ClassNo,Name "
        If tranObj Is Nothing Then
            dtStud = getDataTable(strRec, conSchool, Nothing)
        Else
            dtStud = getDataTable(strRec, conSchool, tranObj)
        End If
        If dtStud.Rows.Count = (xlSheet.UsedRange.Rows.Count - 4) Then
            misMatchInRowCount = False
        Else
            misMatchInRowCount = True
        End If
    End Function
End Class
