' Imports marks for a sub-subject from an Excel workbook into the mark entry grid, and keeps the
' grid's derived columns in step when a mark or grade changes. Import opens the chosen file and
' takes its second sheet. checkValidExcel and validImport vet that sheet, and the check functions
' colour each offending cell as they go. When the checks pass, each sheet row from row 5 fills one
' grid row. When they fail, the marked-up sheet is saved back over the file. The other routines
' work on the same grid and read the same shared state: cboPart.Tag, entryMethod, txtMaxMark, the
' grade table dt and valueChanged.
Imports Microsoft.Office.Interop
Imports System.Reflection
Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when any attendance cell is empty or not P, A, p or a. Only column C of sheets
    ''' for the part whose tag equals gcnstPart1Id is checked. An empty cell gets a red checker
    ''' fill, and any other bad value gets a bold red font, so all problems stay visible in the
    ''' saved file.
    ''' </summary>
    Private Function AttendanceChecking(xlSheet As Excel.Worksheet)
        Dim flag = 0
        Dim xlSheet2 = xlSheet
        If cboPart.Tag = gcnstPart1Id Then
            ' Data starts at sheet row 5, and the loop runs up to the number of used rows in the
            ' sheet.
            For row As Integer = 5 To xlSheet.UsedRange.Rows.Count
                If xlSheet2.Cells(row, 3).value Is Nothing Then
                    xlSheet2.Range("C" & row).Interior.ColorIndex = 3
                    xlSheet2.Range("C" & row).Interior.Pattern = Excel.XlPattern.xlPatternChecker
                    flag = 1
                Else
                    ' The four comparisons make the allowed letters case-insensitive. For example,
                    ' "p" passes, while "Present" and "1" are flagged.
                    If Not (xlSheet2.Cells(row, 3).value.ToString = "P" _
                        Or xlSheet2.Cells(row, 3).value.ToString = "A" _
                        Or xlSheet2.Cells(row, 3).value.ToString = "a" _
                        Or xlSheet2.Cells(row, 3).value.ToString = "p") Then
                        xlSheet2.Range("C" & row).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlSheet2.Cells(row, 3).Font.Bold = True
                        flag = 1
                    End If
                End If
            Next
        End If
        xlSheet2 = Nothing

        If flag = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when any mark exceeds the maximum in txtMaxMark and marks that cell bold red.
    ''' Part 1 sheets keep marks in column D, after the attendance column. Other parts keep them in
    ''' column C, and those are checked only when entryMethod is "M". Empty cells are skipped.
    ''' </summary>
    Private Function maxMarkChecking(xlSheet As Excel.Worksheet)
        Dim flag = 0
        Dim xlSheet2 = xlSheet

        If cboPart.Tag = gcnstPart1Id Then
            For row As Integer = 5 To xlSheet.UsedRange.Rows.Count
                If (xlSheet2.Cells(row, 4).value IsNot Nothing) Then
                    ' Val reads the leading number of each value. With a maximum of 50, a cell
                    ' holding 52 is flagged, and 50 is not.
                    If Val(xlSheet2.Cells(row, 4).value) > Val(txtMaxMark.Text) Then
                        xlSheet2.Range("D" & row).Font.Color = ColorTranslator.ToOle(Color.Red)
                        xlSheet2.Cells(row, 4).Font.Bold = True
                        flag = 1
                    End If
                End If
            Next
        Else
            If entryMethod = "M" Then
                For row As Integer = 5 To xlSheet.UsedRange.Rows.Count
                    If (xlSheet2.Cells(row, 3).value IsNot Nothing) Then
                        If Val(xlSheet2.Cells(row, 3).value) > Val(txtMaxMark.Text) Then
                            xlSheet2.Range("C" & row).Font.Color = ColorTranslator.ToOle(Color.Red)
                            xlSheet2.Cells(row, 3).Font.Bold = True
                            flag = 1
                        End If
                    End If
                Next
            End If
        End If
        xlSheet2 = Nothing

        If flag = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs every check even after one fails, so every offending cell on the sheet gets marked in a
    ''' single pass. Each failed check adds one line to strError, and the combined text is shown
    ''' once. Returns True only when no check reported a problem.
    ''' </summary>
    Private Function validImport(xlSheet As Excel.Worksheet)
        Dim caption As String = "Importing violated "
        strError = String.Empty


        ' The checks return True when they find a problem, so each If adds a message on failure.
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
            strError = strError & "* Decimal place must be less than or equal to 2" & vbNewLine
        End If
        If maxMarkChecking(xlSheet) Then
            strError = strError & "* Mark " & " must be less than or equal to " & txtMaxMark.Text & vbNewLine
        End If
        If NegativeValuesChecking(xlSheet) Then
            strError = strError & "* Negative values not allowed " & vbNewLine
        End If
        If AttendanceChecking(xlSheet) Then
            strError = strError & "* Only 'P' and 'A' values allowed in attendance column " & vbNewLine
        End If
        ' strError is shared state and was reset at the top, so only this run's messages count
        ' here.
        If Not String.IsNullOrEmpty(strError) Then
            uMsgE(caption & vbNewLine & strError)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' status stays 0 unless the grid is filled from the sheet. A sheet that fails validation is
    ''' not loaded; instead, it is saved back with its bad cells highlighted.
    ''' </summary>
    Private Sub Import()
        status = 0
        Dim ofdImportTest As OpenFileDialog = New OpenFileDialog()
        ofdImportTest.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        ofdImportTest.Filter = "Excel files (*.xlsx)|*.xlsx"

        If ofdImportTest.ShowDialog(Me) = DialogResult.OK Then
            ' Nothing opens unless validReplace returns True after a file has been chosen.
            If validReplace() Then
                ' A new Excel instance is started for each import and is released through
                ' clearExcelObjects on every path that reaches the end.
                appXL = New Excel.Application
                wbXl = appXL.Workbooks.Open(ofdImportTest.FileName)
                Dim sheetno As Integer = 0
                Dim strGreatestPercentage As String
                Dim decGreatestMark As Decimal

                Dim drPercent() As DataRow
                Dim dgv As DataGridView
                ' Counts the sheets in order and stops at the second one. Its name is then used to
                ' fetch the matching worksheet from wbXl.
                For Each Sheet In appXL.Sheets()
                    sheetno += 1
                    If sheetno = 2 Then
                        wsXl = wbXl.Worksheets(Sheet.Name)
                        Exit For
                    End If
                Next
                If checkValidExcel(wsXl) Then
                    If validImport(wsXl) Then
                        ' getGrade is called before the loop because the grade lookups below all
                        ' filter dt.
                        getGrade(Nothing)
                        dgv = dgvTrialMarkEntry
                        ' Sheet row i maps to grid row i - 5, so sheet row 7 fills grid row 2. The
                        ' grid must already hold at least that many rows.
                        For i As Integer = 5 To wsXl.UsedRange.Rows.Count
                            If cboPart.Tag = gcnstPart1Id Then
                                ' The raw attendance value is written first, then replaced by a
                                ' normalized "A" or "P". Validation has already limited the values
                                ' to those letters in either case.
                                dgv.Rows(i - 5).Cells(cxAttendance).Value = wsXl.Cells(i, 3).value
                                If wsXl.Cells(i, 3).value = "A" Or wsXl.Cells(i, 3).value = "a" Then
                                    dgv.Rows(i - 5).Cells(cxAttendance).Value = "A"
                                    dgv.Rows(i - 5).Cells(cxAttendance).Style.ForeColor = Color.Red
                                    ' An absent student's mark cell is locked, and the mark,
                                    ' percentage and grade are cleared.
                                    dgv.Rows(i - 5).Cells(cxMark).ReadOnly = True
                                    dgv.Rows(i - 5).Cells(cxMark).Value = Nothing
                                    dgv.Rows(i - 5).Cells(cxPercentage).Value = Nothing
                                    dgv.Rows(i - 5).Cells(cxGrade).Value = Nothing
                                    dgv.Rows(i - 5).Cells(cxGradeId).Value = Nothing
                                Else
                                    dgv.Rows(i - 5).Cells(cxAttendance).Value = "P"
                                    dgv.Rows(i - 5).Cells(cxAttendance).Style.ForeColor = Color.Green
                                    dgv.Rows(i - 5).Cells(cxMark).ReadOnly = False
                                    If wsXl.Cells(i, 4).value IsNot Nothing Then
                                        dgv.Rows(i - 5).Cells(cxMark).Value = wsXl.Cells(i, 4).value
                                        ' Percentage is mark divided by the maximum times 100,
                                        ' rounded by ourRound. For example, 45 out of 60 gives 75.
                                        strGreatestPercentage = ourRound(Convert.ToDecimal(wsXl.Cells(i, 4).value) / txtMaxMark.Text * 100)
                                        dgv.Rows(i - 5).Cells(cxPercentage).Value = strGreatestPercentage
                                        ' Finds the grade band that contains the percentage. For
                                        ' 75 the filter reads "MinPercentage<=75 AND
                                        ' MaxPercentage>=75". The first matching row wins. With no
                                        ' match, the grade cells keep whatever they held before.
                                        drPercent = dt.Select("MinPercentage<=" & strGreatestPercentage & " AND MaxPercentage>=" & strGreatestPercentage)
                                        If drPercent.Count > 0 Then
                                            dgv.Rows(i - 5).Cells(cxGrade).Value = drPercent(0).Item("GradeName")
                                            dgv.Rows(i - 5).Cells(cxGradeId).Value = drPercent(0).Item("GradeId")
                                        End If
                                    Else
                                        dgv.Rows(i - 5).Cells(cxMark).Value = Nothing
                                        dgv.Rows(i - 5).Cells(cxPercentage).Value = Nothing
                                        dgv.Rows(i - 5).Cells(cxGrade).Value = Nothing
                                        dgv.Rows(i - 5).Cells(cxGradeId).Value = Nothing
                                    End If
                                End If

                            Else
                                ' For other parts, entryMethod "M" means column C holds a grade
                                ' point. Any other method means column C holds a grade name.
                                If entryMethod = "M" Then
                                    If wsXl.Cells(i, 3).value IsNot Nothing Then
                                        dgv.Rows(i - 5).Cells(cxMark).Value = wsXl.Cells(i, 3).value
                                        dgv.Rows(i - 5).Cells(cxPercentage).Value = Nothing
                                        decGreatestMark = wsXl.Cells(i, 3).value
                                        ' Rounds the grade point up to a whole number before the
                                        ' lookup. For example, 3.2 becomes 4, 5 stays 5, and 0 is
                                        ' treated as 1.
                                        If decGreatestMark = 0 Or decGreatestMark - Int(decGreatestMark) > 0 Then
                                            decGreatestMark = Int(decGreatestMark) + 1
                                        End If
                                        drPercent = dt.Select("GradePoint=" & decGreatestMark)
                                        If drPercent.Count > 0 Then
                                            dgv.Rows(i - 5).Cells(cxGrade).Value = drPercent(0).Item("GradeName")
                                            dgv.Rows(i - 5).Cells(cxGradeId).Value = drPercent(0).Item("GradeId")
                                        End If
                                    Else
                                        dgv.Rows(i - 5).Cells(cxMark).Value = Nothing
                                        dgv.Rows(i - 5).Cells(cxPercentage).Value = Nothing
                                        dgv.Rows(i - 5).Cells(cxGrade).Value = Nothing
                                        dgv.Rows(i - 5).Cells(cxGradeId).Value = Nothing
                                    End If
                                Else
                                    ' The new cell is replaced at once by the grid's own grade
                                    ' cell, so setting cmbGradeColumn.Value writes straight into
                                    ' the grid.
                                    Dim cmbGradeColumn As New DataGridViewComboBoxCell
                                    cmbGradeColumn = dgv.Rows(i - 5).Cells(cxGrade)
                                    If wsXl.Cells(i, 3).value IsNot Nothing Then
                                        dgv.Rows(i - 5).Cells(cxMark).Value = Nothing
                                        dgv.Rows(i - 5).Cells(cxPercentage).Value = Nothing
                                        ' Looks up the grade id by the name typed in the sheet. A
                                        ' name with no match, or an empty cell, stores -99999 in
                                        ' both the combo and the hidden id column.
                                        drPercent = dt.Select("GradeName=" & strSQL(wsXl.Cells(i, 3).value))
                                        If drPercent.Count > 0 Then
                                            cmbGradeColumn.Value = drPercent(0).Item("GradeId")
                                            dgv.Rows(i - 5).Cells(cxGradeId).Value = drPercent(0).Item("GradeId")
                                        Else
                                            cmbGradeColumn.Value = -99999
                                            dgv.Rows(i - 5).Cells(cxGradeId).Value = -99999
                                        End If
                                    Else
                                        cmbGradeColumn.Value = -99999
                                        dgv.Rows(i - 5).Cells(cxGradeId).Value = -99999
                                    End If
                                End If
                            End If
                        Next
                        dgv = Nothing
                        ' Setting valueChanged marks the grid as dirty, so closing the form will
                        ' offer to save the imported marks.
                        valueChanged = True
                        status = 1
                    Else
                        ' Missing.Value fills SaveAs's optional COM parameters. Turning
                        ' DisplayAlerts off stops Excel from asking before it overwrites the
                        ' existing file.
                        Dim misValue As Object = Missing.Value
                        appXL.DisplayAlerts = False
                        On Error GoTo L0
                        ' Saving writes the highlighting from the checks back into the chosen
                        ' file, so the user can open it and see each rejected cell.
                        wsXl.SaveAs(ofdImportTest.FileName, misValue, misValue, misValue, misValue, misValue, misValue, misValue, misValue, misValue)
                        clearExcelObjects(appXL, wbXl, wsXl, Nothing, misValue, Nothing)
' A successful save also arrives here, with Err.Number 0, and leaves the sub after the Excel
' objects were already released. Error 1004 shows the message, and every error goes on to the cleanup below.
L0:
                        If Err.Number = 0 Then Exit Sub
                        If Err.Number = 1004 Then uMsgE("To list invalid data, close and import file again.")
                    End If
                End If
                ' Reached after a successful import, after a failed checkValidExcel, or after a
                ' save error. The Excel objects are released here.
                Dim misValue2 As Object = Missing.Value
                clearExcelObjects(appXL, wbXl, wsXl, Nothing, misValue2, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the derived columns for grid row Rowno after the mark text changes, and always
    ''' marks the form as changed. Because VB string comparison treats Nothing and "" alike, an
    ''' empty mark also hits the first case and clears the whole row. A lone "." keeps the typed
    ''' text but clears percentage and grade.
    ''' </summary>
    Private Sub CheckMaxMark(ByVal Mark As String, Rowno As Integer)

        Dim dgv As DataGridView
        dgv = dgvTrialMarkEntry
        valueChanged = True
        Select Case Mark
            Case Nothing
                dgv.Rows(Rowno).Cells(cxMark).Value = Nothing
                dgv.Rows(Rowno).Cells(cxPercentage).Value = Nothing
                dgv.Rows(Rowno).Cells(cxGrade).Value = Nothing
                dgv.Rows(Rowno).Cells(cxGradeId).Value = Nothing
            Case "."
                dgv.Rows(Rowno).Cells(cxPercentage).Value = Nothing
                dgv.Rows(Rowno).Cells(cxGrade).Value = Nothing
                dgv.Rows(Rowno).Cells(cxGradeId).Value = Nothing
            Case Else
                ' A zero mark skips the maximum check. It sets percentage 0, looks up the grade
                ' for 0 and marks the student present.
                If CDbl(Mark) = 0 Then
                    Dim decGreatestPercentage = CDec(0)
                    dgv.Rows(Rowno).Cells(cxMark).Value = Mark
                    dgv.Rows(Rowno).Cells(cxPercentage).Value = decGreatestPercentage
                    setGrade(decGreatestPercentage, Rowno)
                    dgv.Rows(Rowno).Cells(cxAttendance).Value = "P"
                    dgv.Rows(Rowno).Cells(cxAttendance).Style.ForeColor = Color.Green
                    Exit Select
                End If
                ' A mark above the maximum changes nothing in the row. Otherwise, numeric text is
                ' cut to two decimals by getTwoDecimals.
                If Val(Mark) <= Val(txtMaxMark.Text) Then
                    Mark = IIf(IsNumeric(Mark), getTwoDecimals(Mark), Mark)
                    dgv.Rows(Rowno).Cells(cxAttendance).Value = "P"
                    dgv.Rows(Rowno).Cells(cxAttendance).Style.ForeColor = Color.Green

                    If cboPart.Tag = gcnstPart1Id Then
                        Dim decGreatestPercentage As Decimal
                        ' For example, a mark of 30 with a maximum of 40 gives 75, which ourRound
                        ' then rounds before setGrade picks the grade.
                        decGreatestPercentage = (Val(Mark) / Val(txtMaxMark.Text) * 100)
                        decGreatestPercentage = ourRound(decGreatestPercentage)
                        dgv.Rows(Rowno).Cells(cxMark).Value = Mark
                        dgv.Rows(Rowno).Cells(cxPercentage).Value = decGreatestPercentage
                        setGrade(decGreatestPercentage, Rowno)

                    Else
                        If entryMethod = "M" Then
                            dgv.Rows(Rowno).Cells(cxMark).Value = Mark
                            ' Under entryMethod "M", the mark itself is passed to setGrade as the
                            ' grade value, with no percentage.
                            setGrade(CDec(Mark), Rowno)

                        End If
                    End If
                End If
        End Select
        dgv = Nothing
    End Sub

    ''' <summary>
    ''' Matches Grade against the grade names in dt, doubling single quotes so names containing one
    ''' still filter correctly. With Replace set, row R always gets a new id: the match, or -99999
    ''' when there is none or isPastable is False. Without Replace, a row is filled only when it
    ''' still holds -99999, so an existing grade is never overwritten.
    ''' </summary>
    Private Sub Check_Grade(ByVal Grade As String, ByVal R As Integer, ByVal Replace As Boolean, ByVal isPastable As Boolean)
        Dim drPercent() As DataRow
        Dim cmbGradeColumn As New DataGridViewComboBoxCell
        cmbGradeColumn = dgvTrialMarkEntry.Rows(R).Cells(cxGrade)
        ' dt is reloaded first, and the method returns early when no grade table or no grade rows
        ' are available.
        getGrade(Nothing)
        If dt Is Nothing Then Exit Sub
        If dt.Rows.Count = 0 Then Exit Sub
        drPercent = dt.Select("GradeName = '" & Strings.Replace(Grade, "'", "''") & "'")
        Dim id As Integer
        If Replace Then
            If isPastable = True And drPercent.Length <> 0 Then
                dgvTrialMarkEntry.Rows(R).Cells(cxGradeId).Value = drPercent(0).Item("GradeId")
                id = drPercent(0).Item("GradeId")
                cmbGradeColumn.Value = id
            Else
                dgvTrialMarkEntry.Rows(R).Cells(cxGradeId).Value = -99999L
                id = -99999
                cmbGradeColumn.Value = id
            End If
            Exit Sub
        End If

        If dgvTrialMarkEntry.Rows(R).Cells(cxGradeId).Value = -99999L Then
            If isPastable = True And drPercent.Length <> 0 Then
                dgvTrialMarkEntry.Rows(R).Cells(cxGradeId).Value = drPercent(0).Item("GradeId")
                id = drPercent(0).Item("GradeId")
                cmbGradeColumn.Value = id
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs init, then enables Save and Delete only when isActionAvailable allows that action for
    ''' this form's caption. Any error goes to errorTrap.
    ''' </summary>
    Private Sub frmSubSubjectMarkEntry_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub frmSubSubjectMarkEntry_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The prompt appears only when flagDelete is 1 and something has changed. Choosing Yes
            ' saves and lets the form close only if the save succeeds or no mark would be lost.
            If flagDelete = 1 And valueChanged Then
                Dim Result As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?", Me.cnstFormCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If Result = DialogResult.Yes Then
                    ' PerformClick raises the Click event synchronously, so saveSucceeded is read
                    ' after the save handler has run.
                    Me.btnSave.PerformClick()
                    e.Cancel = Not saveSucceeded AndAlso isValidEntry(0)
                ElseIf Result = DialogResult.No Then
                    e.Cancel = False
                ElseIf Result = DialogResult.Cancel Then
                    e.Cancel = True
                End If
                Exit Sub
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Acts only when cboCourse is the active control, so selection changes made while the lists
    ''' are filled in code do not trigger this cascade. A course change refills every dependent list
    ''' in order, resets the entry area, clears the maximum mark and gives focus back to the course
    ''' box.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        fillDivision()
                        fillPart()
                        fillSubject()
                        fillSubSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initSet()

                        uTxtClear(txtMaxMark)
                        cboCourse.Focus()
                    End If
                End If
            End If


        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub



End Class
