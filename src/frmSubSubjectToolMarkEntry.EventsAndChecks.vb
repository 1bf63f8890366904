' Drives the sub-subject tool mark entry form: the selection combos cascade from course down to
' trial, and the maximum mark for the chosen sub-subject trial is then looked up. Each combo
' handler runs only when that combo is the active control, so selection changes raised while focus
' is elsewhere do nothing. The checking functions scan an imported Excel sheet, with tool names in
' row 4 and students from row 6. They mark each bad cell in red bold or a red checker fill and
' return True when anything was flagged. getPartId fills cboPart.Tag, gradeTypeId and entryMethod,
' which getMaxMark, getGrade and CheckMaxMark then read.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel

Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Interface Events"

    Private Sub frmSubSubjectToolMarkEntry_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' init runs before the button permissions are applied.
            Call init()

            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try

            ' The cascade runs only for a change made while the user is on this combo; a selection
            ' change raised while another control has focus is ignored.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboCourse" Then
                ' An empty selection leaves the dependent lists and the max mark as they were.
                If cboCourse.SelectedValue <> Nothing Then
                    ' A course change refills every dependent list in order from division down to
                    ' trial, then clears the max mark, which belonged to the previous selection.
                    Call fillDivision()
                    Call fillPart()
                    Call fillSubject()
                    Call fillSubSubject()
                    Call fillAssessment()
                    Call fillTerm()
                    Call fillTrial()
                    Call initSet()
                    Call uTxtClear(txtMaxMark)
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    ' Focus goes back to the combo after the refills, so the next change passes
                    ' the ActiveControl test again.
                    cboCourse.Focus()
                End If
            End If
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboDivision" Then
                If cboDivision.SelectedValue <> Nothing Then
                    Call initSet()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboDivision.Focus()
                End If
            End If
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSubject" Then
                If cboSubject.SelectedValue <> Nothing Then
                    ' Changing the subject clears the max mark before existSubSubject and initSet
                    ' run, because the mark only fits the old subject.
                    Call uTxtClear(txtMaxMark)
                    Call existSubSubject()
                    Call initSet()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboSubject.Focus()
                End If
            End If
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubSubject_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSubSubject.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSubSubject" Then
                If cboSubSubject.SelectedValue <> Nothing Then
                    Call uTxtClear(txtMaxMark)
                    ' The same pattern as the subject handler, one level down: clear the max mark,
                    ' check the next level, then reset with initSet.
                    Call existAssessmentId()
                    Call initSet()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboSubSubject.Focus()
                End If
            End If
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessment" Then
                If cboAssessment.SelectedValue <> Nothing Then
                    Call uTxtClear(txtMaxMark)
                    Call existTerm()
                    Call initSet()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboAssessment.Focus()
                End If
            End If
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" Then
                If cboTerm.SelectedValue <> Nothing Then
                    Call uTxtClear(txtMaxMark)
                    Call existTrial()
                    Call initSet()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboTerm.Focus()
                End If
            End If
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTrial" Then
                If cboTrial.SelectedValue <> Nothing Then
                    ' Trial is the last level of the cascade, and this is the only handler that
                    ' fills the max mark, through getMaxMark.
                    Call getMaxMark()
                    Call initSet()
                    btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    cboTrial.Focus()
                End If
            End If
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(sender As System.Object, e As System.EventArgs) Handles btnView.Click
        Try
            ' The grid is cleared only after isValidView passes, so the rows viewDetails adds
            ' never mix with earlier ones.
            If isValidView() = True Then
                dgvSubSubjectToolMarkEntry.Rows.Clear()
                viewDetails(Nothing)
            End If
        Catch ex As Exception
            ' Trap the error if any
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

#Region "GridEvents for Entry"


#Region "CheckingGrid"

    ''' <summary>
    ''' The text of each cell is split on "." and a fractional part longer than two characters is
    ''' flagged; for example, "12.345" gives {"12","345"} and is flagged, "12.5" passes, and "12"
    ''' has a single part and is skipped.
    ''' </summary>
    Private Function decimalPlaceGreaterThan2(xlSheet As Worksheet)

        decimalPlaceGreaterThan2 = False
        Dim i = 0

        With xlSheet
            ' Loop index r is checked against sheet row r + 5, so index 1 is sheet row 6, the
            ' first student row. One pass is made for each grid row after the two header rows.
            For row As Integer = 1 To dgvSubSubjectToolMarkEntry.Rows.Count - 2

                'Checking the Decimal Place
                For Col As Integer = 4 To xlSheet.UsedRange.Columns.Count
                    If .Cells(row + 5, Col).value IsNot Nothing Then
                        Dim data() As String = .Cells(row + 5, Col).value.ToString.Split(".")
                        If data.Length = 2 Then
                            If data(1).Length > 2 Then
                                ' The address is built from Alphabet(Col - 1) plus the sheet row,
                                ' so column 4 with row 6 addresses that column's cell in row 6.
                                xlSheet.Range(Alphabet(Col - 1) & row + 5).Font.Color = ColorTranslator.ToOle(Drawing.Color.Red)
                                .Cells(row + 5, Col).Font.Bold = True
                                i = 1
                            End If
                        End If
                    End If
                Next
            Next
        End With

        ' The function has no declared type, so it returns Object: True when any cell was flagged,
        ' otherwise the False assigned at the start.
        If i = 1 Then Return True
    End Function

    ''' <summary>
    ''' Each sheet value from row 6 is compared with the max marks in grid row 1, with sheet column
    ''' 4 matched to grid column 5, column 5 to column 6, and so on.
    ''' </summary>
    Private Function maxMarkChecking(ByVal xlSheet As Worksheet)

        maxMarkChecking = False
        Dim count = 0
        Dim colum As Integer
        With xlSheet
            'UsedRange gives the total count of rows and coloumns used in the excel sheet
            For row As Integer = 6 To .UsedRange.Rows.Count
                ' The grid column pointer restarts at 5 for each sheet row, keeping it in step
                ' with Col.
                colum = 5
                For Col As Integer = 4 To .UsedRange.Columns.Count
                    If .Cells(row, Col).value IsNot Nothing Then
                        ' Val turns text into a number, so "27" against a max of "25" fails 27 <=
                        ' 25 and is flagged; non-numeric text becomes 0 and passes.
                        If Not Val(.Cells(row, Col).value) <= Val(dgvSubSubjectToolMarkEntry.Rows(1).Cells(colum).Value) Then
                            xlSheet.Range(Alphabet(Col - 1) & row).Font.Color = ColorTranslator.ToOle(Drawing.Color.Red)
                            .Cells(row, Col).Font.Bold = True
                            count = 1
                        End If
                    End If
                    colum = colum + 1
                Next
            Next
        End With

        If count = 1 Then Return True

    End Function

    ''' <summary>
    ''' NegativeValuesChecking
    ''' To check if the values entered is less than 0(Negative values)
    ''' </summary>
    ''' <param name="xlSheet"></param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Private Function NegativeValuesChecking(xlSheet As Worksheet)
        NegativeValuesChecking = False
        Dim count = 0
        With xlSheet
            ' This scan starts at row 5 rather than 6, so row 5 is also checked for values below
            ' zero.
            For row As Integer = 5 To xlSheet.UsedRange.Rows.Count
                For Col As Integer = 4 To xlSheet.UsedRange.Columns.Count
                    If .Cells(row, Col).value IsNot Nothing Then
                        ' Val("-3") gives -3, which is flagged; blank cells were skipped by the
                        ' Nothing test above.
                        If Val(.Cells(row, Col).value) < 0 Then
                            xlSheet.Range(Alphabet(Col - 1) & row).Font.Color = ColorTranslator.ToOle(Drawing.Color.Red)
                            .Cells(row, Col).Font.Bold = True
                            count = 1
                        End If
                    End If
                Next

            Next
        End With
        If count = 1 Then Return True
    End Function

    ''' <summary>
    ''' AttendanceChecking
    ''' To Check if Attendance contains Starting with P/A/p/a 
    ''' </summary>
    ''' <param name="xlSheet"></param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Private Function AttendanceChecking(xlSheet As Worksheet)
        AttendanceChecking = False
        Dim count = 0
        Dim i As Integer = 0

        With xlSheet
            ' Column 3 (C) holds attendance for each student row from 6 up to the last used row.
            For row As Integer = 6 To xlSheet.UsedRange.Rows.Count
                'Checking the Number is entered or not
                If .Cells(row, 3).value IsNot Nothing Then
                    ' Only the exact values P, A, p or a are accepted; any other text, such as
                    ' "Present", is marked red bold.
                    If .Cells(row, 3).value.ToString = "P" Or .Cells(row, 3).value.ToString = "A" Or .Cells(row, 3).value.ToString = "a" Or .Cells(row, 3).value.ToString = "p" Then
                    Else
                        xlSheet.Range("C" & row).Font.Color = ColorTranslator.ToOle(Drawing.Color.Red)
                        .Cells(row, 3).Font.Bold = True
                        count = 1
                    End If
                Else
                    ' An empty attendance cell gets a red checker fill instead of red text, so a
                    ' missing entry looks different from a wrong one.
                    xlSheet.Range("C" & row).Interior.ColorIndex = 3
                    xlSheet.Range("C" & row).Interior.Pattern = XlPattern.xlPatternChecker
                    count = 1
                End If
            Next
        End With
        If count = 1 Then Return True
    End Function

    ''' <summary>
    ''' Row 4 headers from column 4 (D) are compared as strings with maxList entries 0 to Count - 2,
    ''' so maxList(0) is matched with column 4.
    ''' </summary>
    Private Function misMatchInToolOrder(xlSheet As Worksheet)
        misMatchInToolOrder = False
        Dim count = 0
        Dim Col As Integer
        Col = 4
        For i = 0 To maxList.Count - 2
            'Checking the Number is entered in MaxList or not
            If xlSheet.Cells(4, Col).value IsNot Nothing Then
                If maxList(i).ToString <> xlSheet.Cells(4, Col).value.ToString Then
                    count = 1
                    If xlSheet.Cells(4, Col).value IsNot Nothing Then
                        xlSheet.Range(Alphabet(Col - 1) & 4).Font.Color = ColorTranslator.ToOle(Drawing.Color.Red)
                        xlSheet.Cells(4, Col).Font.Bold = True
                    Else
                        xlSheet.Range(Alphabet(Col - 1) & 4).Interior.ColorIndex = 3
                        xlSheet.Range(Alphabet(Col - 1) & 4).Interior.Pattern = XlPattern.xlPatternChecker
                    End If

                End If
            Else
                ' A missing header counts as a mismatch and gets the red checker fill.
                count = 1
                xlSheet.Range(Alphabet(Col - 1) & 4).Interior.ColorIndex = 3
                xlSheet.Range(Alphabet(Col - 1) & 4).Interior.Pattern = XlPattern.xlPatternChecker
            End If
            Col = Col + 1
        Next
        If count = 1 Then Return True
    End Function

#End Region

    Private Sub getPartId(Optional ByVal tranObj As OleDbTransaction = Nothing)
        ' The three shared values are reset first, so if no part row is found they stay empty, -1
        ' and empty rather than keeping the previous part's values.
        cboPart.Tag = ""
        gradeTypeId = -1
        entryMethod = String.Empty
        Dim strSQL As String = "Select PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE CoursePartId=" & cboPart.SelectedValue

        ' The optional transaction lets the lookup run inside a caller's open transaction; the
        ' result goes into the shared dt field.
        dt = getDataTable(strSQL, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            cboPart.Tag = dt.Rows(0)("PartId")
            gradeTypeId = dt.Rows(0)("GradeTypeId")
            entryMethod = dt.Rows(0)("EntryMethod")
        End If

    End Sub

#Region "Find Max Value"

    ''' <summary>
    ''' Used for fetching maximum Value in subject trial
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getMaxMark()

        ' The part is looked up again here so the Part 1 test below uses the part currently
        ' selected.
        getPartId()

        If cboPart.Tag <> Nothing Then
            ' Only Part 1 has a max mark lookup; for other parts txtMaxMark is left as it is.
            If cboPart.Tag = gcnstPart1Id Then
                Dim strSQL As String
                strSQL = "SELECT USACourseSubSubjectTrial.MaxScore, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId
                            FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId
                            WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & "))"

                ' All five selections (assessment, term, trial, subject, sub-subject) must match a
                ' sub-subject trial row for a score to be found.
                dt = getDataTable(strSQL, conSchool)

                If dt.Rows.Count > 0 Then
                    ' When several rows match, the first row's MaxScore is used; with no match the
                    ' box is cleared.
                    txtMaxMark.Text = dt.Rows(0)("MaxScore")

                Else
                    Call uTxtClear(txtMaxMark)
                End If
            End If
        End If
    End Sub

#End Region

    Private Function getGrade(Optional ByVal tranObj As OleDbTransaction = Nothing) As System.Data.DataTable

        ' gradeTypeId is refreshed first, because the grade query filters on it; if no part row
        ' exists, the filter uses -1.
        getPartId(tranObj)

        Dim strSQL As String = "SELECT GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage " & _
                         " FROM USAGradeMaster" & _
                         " WHERE USAGradeMaster.GradeTypeId=" & gradeTypeId

        ' The grade bands carry min and max percentages and are returned through the shared dt
        ' field, which later lookups overwrite.
        dt = getDataTable(strSQL, conSchool, tranObj)
        Return dt

    End Function

#Region "Checking Record was entered or not"

    Private Function SubSubjectAssessmentMarkEntryDone() As Boolean
        Dim strSQL As String
        ' getIds is called first; the query and the final test both read SubSubjectTrialEntryId
        ' and SubSubjectTrialEntryById afterwards.
        getIds(Nothing)
        Dim count = 0
        ' Grid rows 0 and 1 are header rows, so students start at index 2.
        For i = 2 To dgvSubSubjectToolMarkEntry.Rows.Count - 1
            If dgvSubSubjectToolMarkEntry.Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                strSQL = "SELECT 1 FROM USASubSubjectToolMarkEntryDet
                            WHERE (((USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId) In (SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId 
                            FROM USASubSubjectTrialMarkEntryDet
                            WHERE (((USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId)=" & SubSubjectTrialEntryId & ") AND ((USASubSubjectTrialMarkEntryDet.AdmissionNo)= ?)))))"

                Dim cmdBy As New OleDbCommand(strSQL, conSchool)
                cmdBy.Parameters.AddWithValue("?", dgvSubSubjectToolMarkEntry.Rows(i).Cells(cxAdmissionNo).Value)

                ' ExecuteScalar returns 1 when a tool mark detail row exists for the admission
                ' number, and Nothing when none does, so the first student with saved marks ends
                ' the scan with False.
                If cmdBy.ExecuteScalar = 1 Then
                    count = 1
                    Return False
                End If
            End If
        Next
        ' True is returned only when no student has saved tool marks and SubSubjectTrialEntryById
        ' is not -1; otherwise the Boolean function falls through and returns False.
        If (count = 0) And (SubSubjectTrialEntryById <> -1) Then Return True

    End Function

#End Region

    ''' <summary>
    ''' Checking Max Mark
    ''' </summary>
    ''' <param name="Mark, Rowno , ColNo"> Paramter</param>
    ''' <remarks></remarks>
    Private Sub CheckMaxMark(ByVal Mark As String, ByVal Rowno As Integer, ByVal ColNo As Integer)

        With dgvSubSubjectToolMarkEntry
            ' A lone "." is treated as empty, so a half-typed decimal is not converted.
            If Mark <> "" And Mark <> "." Then
                ' A numeric mark is stored to two decimals through getTwoDecimals, and other text
                ' is stored unchanged.
                .Rows(Rowno).Cells(ColNo).Value = IIf(IsNumeric(Mark), getTwoDecimals(CDec(Mark)), Mark)
                For j = 5 To colIndex
                    ' Columns 5 to colIndex are unlocked on CurrentRow, which is the row being
                    ' edited when Rowno comes from it.
                    .CurrentRow.Cells(j).ReadOnly = False
                Next
                ' Entering a mark sets the student's attendance to "P" in green.
                .Rows(Rowno).Cells(cxAttendance).Value = "P"

                .Rows(Rowno).Cells(cxAttendance).Style.ForeColor = Color.Green
                valueChanged = True
                ' If findGrandMarks rejects the mark, the cell is emptied and selected so the user
                ' can type it again.
                If findGrandMarks(CDec(Mark), Rowno, ColNo) = False Then
                    Mark = Nothing
                    .Rows(Rowno).Cells(ColNo).Value = Nothing
                    .Rows(Rowno).Cells(ColNo).Selected = True
                End If
            Else
                .Rows(Rowno).Cells(ColNo).Value = Mark
                'If Part other than part 1 and method=M (manual) assign value to null
                If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                    .Rows(Rowno).Cells(ColNo + 1).Value = Nothing
                    .Rows(Rowno).Cells(ColNo + 2).Value = Nothing

                End If

                ' The totals are recalculated with a mark of 0 after a clear, so they do not keep
                ' the old value.
                calculateGrandTotal(0, True, Rowno, ColNo)
            End If
        End With

    End Sub

#End Region
End Class
